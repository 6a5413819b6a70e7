Partial Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponentPart3()
        Me.PanelEx16.Style.CornerDiameter = 4
        Me.PanelEx16.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx16.Style.GradientAngle = 90
        Me.PanelEx16.TabIndex = 73
        Me.PanelEx16.Text = "General..."
        '
        'PanelEx15
        '
        Me.PanelEx15.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx15.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelEx15.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx15.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx15.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx15.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx15.Name = "PanelEx15"
        Me.PanelEx15.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PanelEx15.Size = New System.Drawing.Size(530, 53)
        Me.PanelEx15.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx15.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx15.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx15.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx15.Style.GradientAngle = 90
        Me.PanelEx15.TabIndex = 72
        Me.PanelEx15.Text = "Set the Accuracy Options..."
        '
        'chkPromptForMissingFiles
        '
        '
        '
        '
        Me.chkPromptForMissingFiles.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkPromptForMissingFiles.Location = New System.Drawing.Point(40, 109)
        Me.chkPromptForMissingFiles.Name = "chkPromptForMissingFiles"
        Me.chkPromptForMissingFiles.Size = New System.Drawing.Size(200, 16)
        Me.chkPromptForMissingFiles.TabIndex = 71
        Me.chkPromptForMissingFiles.Text = "Prompt for Missing Files/Fonts"
        '
        'btnRemoveXrefPath
        '
        Me.btnRemoveXrefPath.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnRemoveXrefPath.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnRemoveXrefPath.Enabled = False
        Me.btnRemoveXrefPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveXrefPath.Location = New System.Drawing.Point(449, 302)
        Me.btnRemoveXrefPath.Name = "btnRemoveXrefPath"
        Me.btnRemoveXrefPath.Size = New System.Drawing.Size(59, 20)
        Me.btnRemoveXrefPath.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnRemoveXrefPath.TabIndex = 70
        Me.btnRemoveXrefPath.Text = "Remove"
        '
        'lstXrefPath
        '
        Me.lstXrefPath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstXrefPath.HorizontalScrollbar = True
        Me.lstXrefPath.Location = New System.Drawing.Point(64, 275)
        Me.lstXrefPath.Name = "lstXrefPath"
        Me.lstXrefPath.Size = New System.Drawing.Size(380, 52)
        Me.lstXrefPath.TabIndex = 69
        '
        'btnRemoveFontPath
        '
        Me.btnRemoveFontPath.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnRemoveFontPath.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnRemoveFontPath.Enabled = False
        Me.btnRemoveFontPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveFontPath.Location = New System.Drawing.Point(429, 470)
        Me.btnRemoveFontPath.Name = "btnRemoveFontPath"
        Me.btnRemoveFontPath.Size = New System.Drawing.Size(59, 20)
        Me.btnRemoveFontPath.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnRemoveFontPath.TabIndex = 68
        Me.btnRemoveFontPath.Text = "Remove"
        '
        'lstFontPath
        '
        Me.lstFontPath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstFontPath.HorizontalScrollbar = True
        Me.lstFontPath.Location = New System.Drawing.Point(44, 443)
        Me.lstFontPath.Name = "lstFontPath"
        Me.lstFontPath.Size = New System.Drawing.Size(380, 52)
        Me.lstFontPath.TabIndex = 67
        '
        'btnXrefPath
        '
        Me.btnXrefPath.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXrefPath.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnXrefPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnXrefPath.Location = New System.Drawing.Point(449, 274)
        Me.btnXrefPath.Name = "btnXrefPath"
        Me.btnXrefPath.Size = New System.Drawing.Size(59, 20)
        Me.btnXrefPath.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnXrefPath.TabIndex = 66
        Me.btnXrefPath.Text = "Add"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Location = New System.Drawing.Point(62, 258)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(109, 13)
        Me.Label30.TabIndex = 64
        Me.Label30.Text = "Reference File Paths:"
        '
        'chkDisplayXrefs
        '
        '
        '
        '
        Me.chkDisplayXrefs.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkDisplayXrefs.Location = New System.Drawing.Point(40, 235)
        Me.chkDisplayXrefs.Name = "chkDisplayXrefs"
        Me.chkDisplayXrefs.Size = New System.Drawing.Size(192, 16)
        Me.chkDisplayXrefs.TabIndex = 63
        Me.chkDisplayXrefs.Text = "Display Externally Referenced files"
        '
        'chkDisplayAllAttributes
        '
        '
        '
        '
        Me.chkDisplayAllAttributes.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkDisplayAllAttributes.Location = New System.Drawing.Point(40, 185)
        Me.chkDisplayAllAttributes.Name = "chkDisplayAllAttributes"
        Me.chkDisplayAllAttributes.Size = New System.Drawing.Size(192, 16)
        Me.chkDisplayAllAttributes.TabIndex = 62
        Me.chkDisplayAllAttributes.Text = "Display All CAD Attributes"
        '
        'chkDisplayFills
        '
        '
        '
        '
        Me.chkDisplayFills.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkDisplayFills.Location = New System.Drawing.Point(40, 159)
        Me.chkDisplayFills.Name = "chkDisplayFills"
        Me.chkDisplayFills.Size = New System.Drawing.Size(148, 16)
        Me.chkDisplayFills.TabIndex = 61
        Me.chkDisplayFills.Text = "Display Fills"
        '
        'chkUseLineTypes
        '
        '
        '
        '
        Me.chkUseLineTypes.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseLineTypes.Location = New System.Drawing.Point(40, 134)
        Me.chkUseLineTypes.Name = "chkUseLineTypes"
        Me.chkUseLineTypes.Size = New System.Drawing.Size(148, 16)
        Me.chkUseLineTypes.TabIndex = 60
        Me.chkUseLineTypes.Text = "Use CAD Line Types"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Location = New System.Drawing.Point(43, 556)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(68, 13)
        Me.Label28.TabIndex = 59
        Me.Label28.Text = "Default Font:"
        '
        'btnDGNFontLibrary
        '
        Me.btnDGNFontLibrary.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnDGNFontLibrary.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnDGNFontLibrary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDGNFontLibrary.Location = New System.Drawing.Point(429, 524)
        Me.btnDGNFontLibrary.Name = "btnDGNFontLibrary"
        Me.btnDGNFontLibrary.Size = New System.Drawing.Size(28, 20)
        Me.btnDGNFontLibrary.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnDGNFontLibrary.TabIndex = 58
        Me.btnDGNFontLibrary.Text = "..."
        '
        'txtFontLibrary
        '
        '
        '
        '
        Me.txtFontLibrary.Border.Class = "TextBoxBorder"
        Me.txtFontLibrary.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtFontLibrary.Location = New System.Drawing.Point(44, 524)
        Me.txtFontLibrary.Name = "txtFontLibrary"
        Me.txtFontLibrary.Size = New System.Drawing.Size(380, 20)
        Me.txtFontLibrary.TabIndex = 57
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Location = New System.Drawing.Point(42, 508)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(92, 13)
        Me.Label27.TabIndex = 56
        Me.Label27.Text = "DGN Font Library:"
        '
        'btnCadFontPath
        '
        Me.btnCadFontPath.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCadFontPath.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnCadFontPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCadFontPath.Location = New System.Drawing.Point(429, 442)
        Me.btnCadFontPath.Name = "btnCadFontPath"
        Me.btnCadFontPath.Size = New System.Drawing.Size(59, 20)
        Me.btnCadFontPath.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnCadFontPath.TabIndex = 55
        Me.btnCadFontPath.Text = "Add"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Location = New System.Drawing.Point(42, 426)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(86, 13)
        Me.Label26.TabIndex = 53
        Me.Label26.Text = "CAD Font Paths:"
        '
        'chkUseCadFonts
        '
        '
        '
        '
        Me.chkUseCadFonts.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseCadFonts.Location = New System.Drawing.Point(40, 390)
        Me.chkUseCadFonts.Name = "chkUseCadFonts"
        Me.chkUseCadFonts.Size = New System.Drawing.Size(148, 16)
        Me.chkUseCadFonts.TabIndex = 52
        Me.chkUseCadFonts.Text = "Use CAD Fonts"
        '
        'cboDefaultfont
        '
        Me.cboDefaultfont.DisplayMember = "Text"
        Me.cboDefaultfont.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDefaultfont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefaultfont.ItemHeight = 14
        Me.cboDefaultfont.Location = New System.Drawing.Point(44, 573)
        Me.cboDefaultfont.Name = "cboDefaultfont"
        Me.cboDefaultfont.Size = New System.Drawing.Size(259, 20)
        Me.cboDefaultfont.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.cboDefaultfont.TabIndex = 51
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(60, 745)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(94, 13)
        Me.Label24.TabIndex = 49
        Me.Label24.Text = "Max Spline Points:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMaxSpline
        '
        '
        '
        '
        Me.txtMaxSpline.Border.Class = "TextBoxBorder"
        Me.txtMaxSpline.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtMaxSpline.Location = New System.Drawing.Point(169, 743)
        Me.txtMaxSpline.Name = "txtMaxSpline"
        Me.txtMaxSpline.Size = New System.Drawing.Size(48, 20)
        Me.txtMaxSpline.TabIndex = 48
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(60, 717)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(94, 13)
        Me.Label23.TabIndex = 47
        Me.Label23.Text = "Max Hatch Points:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMaxHatch
        '
        '
        '
        '
        Me.txtMaxHatch.Border.Class = "TextBoxBorder"
        Me.txtMaxHatch.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtMaxHatch.Location = New System.Drawing.Point(169, 715)
        Me.txtMaxHatch.Name = "txtMaxHatch"
        Me.txtMaxHatch.Size = New System.Drawing.Size(48, 20)
        Me.txtMaxHatch.TabIndex = 46
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(44, 689)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(109, 13)
        Me.Label22.TabIndex = 45
        Me.Label22.Text = "Max Entity Segments:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMaxSegments
        '
        '
        '
        '
        Me.txtMaxSegments.Border.Class = "TextBoxBorder"
        Me.txtMaxSegments.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtMaxSegments.Location = New System.Drawing.Point(169, 687)
        Me.txtMaxSegments.Name = "txtMaxSegments"
        Me.txtMaxSegments.Size = New System.Drawing.Size(48, 20)
        Me.txtMaxSegments.TabIndex = 44
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(56, 661)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(97, 13)
        Me.Label15.TabIndex = 42
        Me.Label15.Text = "Circle Smoothness:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCircleSmoothness
        '
        '
        '
        '
        Me.txtCircleSmoothness.Border.Class = "TextBoxBorder"
        Me.txtCircleSmoothness.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtCircleSmoothness.Location = New System.Drawing.Point(169, 659)
        Me.txtCircleSmoothness.Name = "txtCircleSmoothness"
        Me.txtCircleSmoothness.Size = New System.Drawing.Size(48, 20)
        Me.txtCircleSmoothness.TabIndex = 41
        '
        'tbAccuracy
        '
        Me.tbAccuracy.AttachedControl = Me.SuperTabControlPanel4
        Me.tbAccuracy.GlobalItem = False
        Me.tbAccuracy.Name = "tbAccuracy"
        Me.tbAccuracy.Text = "Accuracy"
        Me.tbAccuracy.Tooltip = "Accuracy"
        '
        'SuperTabControlPanel5
        '
        Me.SuperTabControlPanel5.AutoScroll = True
        Me.SuperTabControlPanel5.Controls.Add(Me.pnlRedLink)
        Me.SuperTabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel5.Location = New System.Drawing.Point(117, 0)
        Me.SuperTabControlPanel5.Name = "SuperTabControlPanel5"
        Me.SuperTabControlPanel5.Size = New System.Drawing.Size(569, 825)
        Me.SuperTabControlPanel5.TabIndex = 0
        Me.SuperTabControlPanel5.TabItem = Me.tbRedLink
        Me.SuperTabControlPanel5.Visible = False
        '
        'pnlRedLink
        '
        Me.pnlRedLink.BackColor = System.Drawing.Color.White
        Me.pnlRedLink.Controls.Add(Me.PanelEx21)
        Me.pnlRedLink.Controls.Add(Me.PanelEx20)
        Me.pnlRedLink.Controls.Add(Me.PanelEx19)
        Me.pnlRedLink.Controls.Add(Me.chkShowViewMarks)
        Me.pnlRedLink.Controls.Add(Me.chkRestoreLinkZmState)
        Me.pnlRedLink.Controls.Add(Me.chkUseDefaultLinkSymbol)
        Me.pnlRedLink.Controls.Add(Me.btnDefaultLinkSymbol)
        Me.pnlRedLink.Controls.Add(Me.txtDefaultLinkSymbol)
        Me.pnlRedLink.Controls.Add(Me.chkUseLinkFileFolder)
        Me.pnlRedLink.Controls.Add(Me.btnLinkFileFolder)
        Me.pnlRedLink.Controls.Add(Me.txtLinkFileFolder)
        Me.pnlRedLink.Controls.Add(Me.chkUseDefaultRedSymbol)
        Me.pnlRedLink.Controls.Add(Me.btnDefaultRedSymbol)
        Me.pnlRedLink.Controls.Add(Me.txtDefaultRedSymbol)
        Me.pnlRedLink.Controls.Add(Me.chkApplyGlobalDefaults)
        Me.pnlRedLink.Controls.Add(Me.chkUseRedOptionsFolder)
        Me.pnlRedLink.Controls.Add(Me.btnRedOptionsFolder)
        Me.pnlRedLink.Controls.Add(Me.txtRedOptionsFolder)
        Me.pnlRedLink.Controls.Add(Me.chkUseRedFileFolder)
        Me.pnlRedLink.Controls.Add(Me.btnRedFileFolder)
        Me.pnlRedLink.Controls.Add(Me.txtRedFileFolder)
        Me.pnlRedLink.Location = New System.Drawing.Point(0, 0)
        Me.pnlRedLink.Name = "pnlRedLink"
        Me.pnlRedLink.Size = New System.Drawing.Size(530, 596)
        Me.pnlRedLink.TabIndex = 18
        '
        'PanelEx21
        '
        Me.PanelEx21.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx21.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelEx21.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx21.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx21.Location = New System.Drawing.Point(8, 384)
        Me.PanelEx21.Name = "PanelEx21"
        Me.PanelEx21.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx21.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx21.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx21.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx21.Style.CornerDiameter = 4
        Me.PanelEx21.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx21.Style.GradientAngle = 90
        Me.PanelEx21.TabIndex = 86
        Me.PanelEx21.Text = "Linking settings..."
        '
        'PanelEx20
        '
        Me.PanelEx20.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx20.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelEx20.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx20.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx20.Location = New System.Drawing.Point(8, 72)
        Me.PanelEx20.Name = "PanelEx20"
        Me.PanelEx20.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx20.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx20.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx20.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx20.Style.CornerDiameter = 4
        Me.PanelEx20.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx20.Style.GradientAngle = 90
        Me.PanelEx20.TabIndex = 85
        Me.PanelEx20.Text = "Redline settings..."
        '
        'PanelEx19
        '
        Me.PanelEx19.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx19.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelEx19.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx19.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx19.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx19.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx19.Name = "PanelEx19"
        Me.PanelEx19.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PanelEx19.Size = New System.Drawing.Size(530, 53)
        Me.PanelEx19.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx19.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx19.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx19.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx19.Style.GradientAngle = 90
        Me.PanelEx19.TabIndex = 84
        Me.PanelEx19.Text = "Set the Redline and Linking Options..."
        '
        'chkShowViewMarks
        '
        '
        '
        '
        Me.chkShowViewMarks.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkShowViewMarks.Location = New System.Drawing.Point(30, 320)
        Me.chkShowViewMarks.Name = "chkShowViewMarks"
        Me.chkShowViewMarks.Size = New System.Drawing.Size(264, 16)
        Me.chkShowViewMarks.TabIndex = 83
        Me.chkShowViewMarks.Text = "Show Redline ViewMarks"
        '
        'chkRestoreLinkZmState
        '
        '
        '
        '
        Me.chkRestoreLinkZmState.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkRestoreLinkZmState.Location = New System.Drawing.Point(30, 546)
        Me.chkRestoreLinkZmState.Name = "chkRestoreLinkZmState"
        Me.chkRestoreLinkZmState.Size = New System.Drawing.Size(264, 16)
        Me.chkRestoreLinkZmState.TabIndex = 82
        Me.chkRestoreLinkZmState.Text = "Restore Previous Link Zoom State"
        '
        'chkUseDefaultLinkSymbol
        '
        '
        '
        '
        Me.chkUseDefaultLinkSymbol.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseDefaultLinkSymbol.Location = New System.Drawing.Point(30, 484)
        Me.chkUseDefaultLinkSymbol.Name = "chkUseDefaultLinkSymbol"
        Me.chkUseDefaultLinkSymbol.Size = New System.Drawing.Size(264, 16)
        Me.chkUseDefaultLinkSymbol.TabIndex = 81
        Me.chkUseDefaultLinkSymbol.Text = "Use this as the Default Link Symbol File"
        '
        'btnDefaultLinkSymbol
        '
        Me.btnDefaultLinkSymbol.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnDefaultLinkSymbol.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnDefaultLinkSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDefaultLinkSymbol.Location = New System.Drawing.Point(440, 504)
        Me.btnDefaultLinkSymbol.Name = "btnDefaultLinkSymbol"
        Me.btnDefaultLinkSymbol.Size = New System.Drawing.Size(28, 20)
        Me.btnDefaultLinkSymbol.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnDefaultLinkSymbol.TabIndex = 80
        Me.btnDefaultLinkSymbol.Text = "..."
        '
        'txtDefaultLinkSymbol
        '
        '
        '
        '
        Me.txtDefaultLinkSymbol.Border.Class = "TextBoxBorder"
        Me.txtDefaultLinkSymbol.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtDefaultLinkSymbol.Location = New System.Drawing.Point(56, 504)
        Me.txtDefaultLinkSymbol.Name = "txtDefaultLinkSymbol"
        Me.txtDefaultLinkSymbol.Size = New System.Drawing.Size(380, 20)
        Me.txtDefaultLinkSymbol.TabIndex = 79
        '
        'chkUseLinkFileFolder
        '
        '
        '
        '
        Me.chkUseLinkFileFolder.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseLinkFileFolder.Location = New System.Drawing.Point(30, 424)
        Me.chkUseLinkFileFolder.Name = "chkUseLinkFileFolder"
        Me.chkUseLinkFileFolder.Size = New System.Drawing.Size(264, 16)
        Me.chkUseLinkFileFolder.TabIndex = 78
        Me.chkUseLinkFileFolder.Text = "Use This Folder for Link Files"
        '
        'btnLinkFileFolder
        '
        Me.btnLinkFileFolder.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnLinkFileFolder.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnLinkFileFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLinkFileFolder.Location = New System.Drawing.Point(440, 444)
        Me.btnLinkFileFolder.Name = "btnLinkFileFolder"
        Me.btnLinkFileFolder.Size = New System.Drawing.Size(28, 20)
        Me.btnLinkFileFolder.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnLinkFileFolder.TabIndex = 77
        Me.btnLinkFileFolder.Text = "..."
        '
        'txtLinkFileFolder
        '
        '
        '
        '
        Me.txtLinkFileFolder.Border.Class = "TextBoxBorder"
        Me.txtLinkFileFolder.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtLinkFileFolder.Location = New System.Drawing.Point(56, 444)
        Me.txtLinkFileFolder.Name = "txtLinkFileFolder"
        Me.txtLinkFileFolder.Size = New System.Drawing.Size(380, 20)
        Me.txtLinkFileFolder.TabIndex = 76
        '
        'chkUseDefaultRedSymbol
        '
        '
        '
        '
        Me.chkUseDefaultRedSymbol.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseDefaultRedSymbol.Location = New System.Drawing.Point(30, 257)
        Me.chkUseDefaultRedSymbol.Name = "chkUseDefaultRedSymbol"
        Me.chkUseDefaultRedSymbol.Size = New System.Drawing.Size(264, 16)
        Me.chkUseDefaultRedSymbol.TabIndex = 74
        Me.chkUseDefaultRedSymbol.Text = "Use this as the Default Redline Symbol File"
        '
        'btnDefaultRedSymbol
        '
        Me.btnDefaultRedSymbol.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnDefaultRedSymbol.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnDefaultRedSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDefaultRedSymbol.Location = New System.Drawing.Point(440, 277)
        Me.btnDefaultRedSymbol.Name = "btnDefaultRedSymbol"
        Me.btnDefaultRedSymbol.Size = New System.Drawing.Size(28, 20)
        Me.btnDefaultRedSymbol.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnDefaultRedSymbol.TabIndex = 73
        Me.btnDefaultRedSymbol.Text = "..."
        '
        'txtDefaultRedSymbol
        '
        '
        '
        '
        Me.txtDefaultRedSymbol.Border.Class = "TextBoxBorder"
        Me.txtDefaultRedSymbol.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtDefaultRedSymbol.Location = New System.Drawing.Point(56, 277)
        Me.txtDefaultRedSymbol.Name = "txtDefaultRedSymbol"
        Me.txtDefaultRedSymbol.Size = New System.Drawing.Size(380, 20)
        Me.txtDefaultRedSymbol.TabIndex = 72
        '
        'chkApplyGlobalDefaults
        '
        '
        '
        '
        Me.chkApplyGlobalDefaults.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkApplyGlobalDefaults.Location = New System.Drawing.Point(80, 225)
        Me.chkApplyGlobalDefaults.Name = "chkApplyGlobalDefaults"
        Me.chkApplyGlobalDefaults.Size = New System.Drawing.Size(264, 16)
        Me.chkApplyGlobalDefaults.TabIndex = 71
        Me.chkApplyGlobalDefaults.Text = "Apply Global defaults to New Redline Files"
        '
        'chkUseRedOptionsFolder
        '
        '
        '
        '
        Me.chkUseRedOptionsFolder.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseRedOptionsFolder.Location = New System.Drawing.Point(30, 174)
        Me.chkUseRedOptionsFolder.Name = "chkUseRedOptionsFolder"
        Me.chkUseRedOptionsFolder.Size = New System.Drawing.Size(264, 16)
        Me.chkUseRedOptionsFolder.TabIndex = 70
        Me.chkUseRedOptionsFolder.Text = "Use This Folder for Redline Options"
        '
        'btnRedOptionsFolder
        '
        Me.btnRedOptionsFolder.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnRedOptionsFolder.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnRedOptionsFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRedOptionsFolder.Location = New System.Drawing.Point(440, 194)
        Me.btnRedOptionsFolder.Name = "btnRedOptionsFolder"
        Me.btnRedOptionsFolder.Size = New System.Drawing.Size(28, 20)
        Me.btnRedOptionsFolder.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnRedOptionsFolder.TabIndex = 69
        Me.btnRedOptionsFolder.Text = "..."
        '
        'txtRedOptionsFolder
        '
        '
        '
        '
        Me.txtRedOptionsFolder.Border.Class = "TextBoxBorder"
        Me.txtRedOptionsFolder.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtRedOptionsFolder.Location = New System.Drawing.Point(56, 194)
        Me.txtRedOptionsFolder.Name = "txtRedOptionsFolder"
        Me.txtRedOptionsFolder.Size = New System.Drawing.Size(380, 20)
        Me.txtRedOptionsFolder.TabIndex = 68
        '
        'chkUseRedFileFolder
        '
        '
        '
        '
        Me.chkUseRedFileFolder.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseRedFileFolder.Location = New System.Drawing.Point(30, 112)
        Me.chkUseRedFileFolder.Name = "chkUseRedFileFolder"
        Me.chkUseRedFileFolder.Size = New System.Drawing.Size(264, 16)
        Me.chkUseRedFileFolder.TabIndex = 67
        Me.chkUseRedFileFolder.Text = "Use This Folder for Redline Files"
        '
        'btnRedFileFolder
        '
        Me.btnRedFileFolder.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnRedFileFolder.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnRedFileFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRedFileFolder.Location = New System.Drawing.Point(440, 132)
        Me.btnRedFileFolder.Name = "btnRedFileFolder"
        Me.btnRedFileFolder.Size = New System.Drawing.Size(28, 20)
        Me.btnRedFileFolder.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnRedFileFolder.TabIndex = 62
        Me.btnRedFileFolder.Text = "..."
        '
        'txtRedFileFolder
        '
        '
        '
        '
        Me.txtRedFileFolder.Border.Class = "TextBoxBorder"
        Me.txtRedFileFolder.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtRedFileFolder.Location = New System.Drawing.Point(56, 132)
        Me.txtRedFileFolder.Name = "txtRedFileFolder"
        Me.txtRedFileFolder.Size = New System.Drawing.Size(380, 20)
        Me.txtRedFileFolder.TabIndex = 61
        '
        'tbRedLink
        '
        Me.tbRedLink.AttachedControl = Me.SuperTabControlPanel5
        Me.tbRedLink.GlobalItem = False
        Me.tbRedLink.Name = "tbRedLink"
        Me.tbRedLink.Text = "Redline/Linking"
        Me.tbRedLink.Tooltip = "Redline/Linking"
        '
        'SuperTabControlPanel9
        '
        Me.SuperTabControlPanel9.AutoScroll = True
        Me.SuperTabControlPanel9.Controls.Add(Me.pnlDBMS)
        Me.SuperTabControlPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel9.Location = New System.Drawing.Point(117, 0)
        Me.SuperTabControlPanel9.Name = "SuperTabControlPanel9"
        Me.SuperTabControlPanel9.Size = New System.Drawing.Size(569, 825)
        Me.SuperTabControlPanel9.TabIndex = 0
        Me.SuperTabControlPanel9.TabItem = Me.tbDBMS
        Me.SuperTabControlPanel9.Visible = False
        '
        'pnlDBMS
        '
        Me.pnlDBMS.BackColor = System.Drawing.Color.White
        Me.pnlDBMS.Controls.Add(Me.PanelEx28)
        Me.pnlDBMS.Location = New System.Drawing.Point(0, 0)
        Me.pnlDBMS.Name = "pnlDBMS"
        Me.pnlDBMS.Size = New System.Drawing.Size(520, 508)
        Me.pnlDBMS.TabIndex = 2
        '
        'PanelEx28
        '
        Me.PanelEx28.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx28.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelEx28.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx28.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx28.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx28.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx28.Name = "PanelEx28"
        Me.PanelEx28.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PanelEx28.Size = New System.Drawing.Size(520, 53)
        Me.PanelEx28.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx28.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx28.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx28.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx28.Style.GradientAngle = 90
        Me.PanelEx28.TabIndex = 64
        Me.PanelEx28.Text = "Set the Data Options..."
        '
        'tbDBMS
        '
        Me.tbDBMS.AttachedControl = Me.SuperTabControlPanel9
        Me.tbDBMS.GlobalItem = False
        Me.tbDBMS.Name = "tbDBMS"
        Me.tbDBMS.Text = "DBMS Data"
        '
        'SuperTabControlPanel7
        '
        Me.SuperTabControlPanel7.AutoScroll = True
        Me.SuperTabControlPanel7.Controls.Add(Me.pnlPrinting)
        Me.SuperTabControlPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel7.Location = New System.Drawing.Point(117, 0)
        Me.SuperTabControlPanel7.Name = "SuperTabControlPanel7"
        Me.SuperTabControlPanel7.Size = New System.Drawing.Size(569, 825)
        Me.SuperTabControlPanel7.TabIndex = 0
        Me.SuperTabControlPanel7.TabItem = Me.tbPrinting
        Me.SuperTabControlPanel7.Visible = False
        '
        'pnlPrinting
        '
        Me.pnlPrinting.BackColor = System.Drawing.Color.White
        Me.pnlPrinting.Controls.Add(Me.PanelEx26)
        Me.pnlPrinting.Controls.Add(Me.PanelEx25)
        Me.pnlPrinting.Controls.Add(Me.PanelEx24)
        Me.pnlPrinting.Controls.Add(Me.PanelEx23)
        Me.pnlPrinting.Controls.Add(Me.Label46)
        Me.pnlPrinting.Controls.Add(Me.txtMaxTileSize)
        Me.pnlPrinting.Controls.Add(Me.Label45)
        Me.pnlPrinting.Controls.Add(Me.rdoACADCTB)
        Me.pnlPrinting.Controls.Add(Me.chkForceVector)
        Me.pnlPrinting.Controls.Add(Me.chkPrintBW)
        Me.pnlPrinting.Controls.Add(Me.pnlMask)
        Me.pnlPrinting.Controls.Add(Me.chkEnableStamping)
        Me.pnlPrinting.Controls.Add(Me.btnFLPCPSettings)
        Me.pnlPrinting.Controls.Add(Me.Label35)
        Me.pnlPrinting.Controls.Add(Me.txtPenWidth)
        Me.pnlPrinting.Controls.Add(Me.Label34)
        Me.pnlPrinting.Controls.Add(Me.rdoACADPCP)
        Me.pnlPrinting.Controls.Add(Me.rdoFLPCP)
        Me.pnlPrinting.Controls.Add(Me.btnPCPFile)
        Me.pnlPrinting.Controls.Add(Me.txtPCPFile)
        Me.pnlPrinting.Controls.Add(Me.Label33)
        Me.pnlPrinting.Controls.Add(Me.rdoNoPCP)
        Me.pnlPrinting.Controls.Add(Me.GroupPanel8)
        Me.pnlPrinting.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrinting.Name = "pnlPrinting"
        Me.pnlPrinting.Size = New System.Drawing.Size(530, 904)
        Me.pnlPrinting.TabIndex = 19
        '
        'PanelEx26
        '
        Me.PanelEx26.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx26.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelEx26.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx26.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx26.Location = New System.Drawing.Point(8, 476)
        Me.PanelEx26.Name = "PanelEx26"
        Me.PanelEx26.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx26.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx26.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx26.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx26.Style.CornerDiameter = 4
        Me.PanelEx26.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx26.Style.GradientAngle = 90
        Me.PanelEx26.TabIndex = 89
        Me.PanelEx26.Text = "Stamping..."
        '
        'PanelEx25
        '
        Me.PanelEx25.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx25.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelEx25.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx25.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx25.Location = New System.Drawing.Point(8, 215)
        Me.PanelEx25.Name = "PanelEx25"
        Me.PanelEx25.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx25.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx25.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx25.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx25.Style.CornerDiameter = 4
        Me.PanelEx25.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx25.Style.GradientAngle = 90
        Me.PanelEx25.TabIndex = 88
        Me.PanelEx25.Text = "Pen Color to Line Width settings..."
        '
        'PanelEx24
        '
        Me.PanelEx24.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx24.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelEx24.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx24.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx24.Location = New System.Drawing.Point(8, 72)
        Me.PanelEx24.Name = "PanelEx24"
        Me.PanelEx24.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx24.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx24.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx24.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx24.Style.CornerDiameter = 4
        Me.PanelEx24.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx24.Style.GradientAngle = 90
        Me.PanelEx24.TabIndex = 87
        Me.PanelEx24.Text = "General..."
        '
        'PanelEx23
        '
        Me.PanelEx23.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx23.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelEx23.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx23.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx23.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx23.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx23.Name = "PanelEx23"
        Me.PanelEx23.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PanelEx23.Size = New System.Drawing.Size(530, 53)
        Me.PanelEx23.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx23.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx23.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx23.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx23.Style.GradientAngle = 90
        Me.PanelEx23.TabIndex = 86
        Me.PanelEx23.Text = "Set the defaults for Printing..."
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.BackColor = System.Drawing.Color.Transparent
        Me.Label46.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label46.Location = New System.Drawing.Point(322, 173)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(23, 13)
        Me.Label46.TabIndex = 74
        Me.Label46.Text = "MB"
        '
        'txtMaxTileSize
        '
        '
        '
        '
        Me.txtMaxTileSize.Border.Class = "TextBoxBorder"
        Me.txtMaxTileSize.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtMaxTileSize.Location = New System.Drawing.Point(283, 169)
        Me.txtMaxTileSize.Name = "txtMaxTileSize"
        Me.txtMaxTileSize.Size = New System.Drawing.Size(36, 20)
        Me.txtMaxTileSize.TabIndex = 73
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.BackColor = System.Drawing.Color.Transparent
        Me.Label45.Location = New System.Drawing.Point(30, 171)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(234, 13)
        Me.Label45.TabIndex = 72
        Me.Label45.Text = "Maximum Memory Size for Raster Mode Printing:"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rdoACADCTB
        '
        '
        '
        '
        Me.rdoACADCTB.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoACADCTB.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoACADCTB.Location = New System.Drawing.Point(41, 342)
        Me.rdoACADCTB.Name = "rdoACADCTB"
        Me.rdoACADCTB.Size = New System.Drawing.Size(139, 16)
        Me.rdoACADCTB.TabIndex = 71
        Me.rdoACADCTB.Text = "Use AutoCAD CTB file"
        '
        'chkForceVector
        '
        '
        '
        '
        Me.chkForceVector.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkForceVector.Location = New System.Drawing.Point(40, 141)
        Me.chkForceVector.Name = "chkForceVector"
        Me.chkForceVector.Size = New System.Drawing.Size(264, 16)
        Me.chkForceVector.TabIndex = 70
        Me.chkForceVector.Text = "Force Vector"
        '
        'chkPrintBW
        '
        '
        '
        '
        Me.chkPrintBW.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkPrintBW.Location = New System.Drawing.Point(40, 115)
        Me.chkPrintBW.Name = "chkPrintBW"
        Me.chkPrintBW.Size = New System.Drawing.Size(264, 16)
        Me.chkPrintBW.TabIndex = 69
        Me.chkPrintBW.Text = "Print Black and White"
        '
        'pnlMask
        '
        Me.pnlMask.Controls.Add(Me.cboStampPosition)
        Me.pnlMask.Location = New System.Drawing.Point(131, 549)
        Me.pnlMask.Name = "pnlMask"
        Me.pnlMask.Size = New System.Drawing.Size(265, 32)
        Me.pnlMask.TabIndex = 68
        '
        'cboStampPosition
        '
        Me.cboStampPosition.DisplayMember = "Text"
        Me.cboStampPosition.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStampPosition.ItemHeight = 14
        Me.cboStampPosition.Location = New System.Drawing.Point(12, 5)
        Me.cboStampPosition.Name = "cboStampPosition"
        Me.cboStampPosition.Size = New System.Drawing.Size(246, 20)
        Me.cboStampPosition.TabIndex = 0
        '
        'chkEnableStamping
        '
        '
        '
        '
        Me.chkEnableStamping.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkEnableStamping.Location = New System.Drawing.Point(40, 520)
        Me.chkEnableStamping.Name = "chkEnableStamping"
        Me.chkEnableStamping.Size = New System.Drawing.Size(264, 16)
        Me.chkEnableStamping.TabIndex = 66
        Me.chkEnableStamping.Text = "Enable Text Stamping (All Positions)"
        '
        'btnFLPCPSettings
        '
        Me.btnFLPCPSettings.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnFLPCPSettings.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnFLPCPSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFLPCPSettings.Location = New System.Drawing.Point(148, 372)
        Me.btnFLPCPSettings.Name = "btnFLPCPSettings"
        Me.btnFLPCPSettings.Size = New System.Drawing.Size(100, 20)
        Me.btnFLPCPSettings.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnFLPCPSettings.TabIndex = 65
        Me.btnFLPCPSettings.Text = "FLPCP Settings"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Location = New System.Drawing.Point(232, 279)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(38, 13)
        Me.Label35.TabIndex = 64
        Me.Label35.Text = "inches"
        '
        'txtPenWidth
        '
        '
        '
        '
        Me.txtPenWidth.Border.Class = "TextBoxBorder"
        Me.txtPenWidth.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtPenWidth.Location = New System.Drawing.Point(168, 276)
        Me.txtPenWidth.Name = "txtPenWidth"
        Me.txtPenWidth.Size = New System.Drawing.Size(60, 20)
        Me.txtPenWidth.TabIndex = 63
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Location = New System.Drawing.Point(68, 279)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(97, 13)
        Me.Label34.TabIndex = 62
        Me.Label34.Text = "Default Pen Width:"
        '
        'rdoACADPCP
        '
        '
        '
        '
        Me.rdoACADPCP.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoACADPCP.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoACADPCP.Location = New System.Drawing.Point(41, 311)
        Me.rdoACADPCP.Name = "rdoACADPCP"
        Me.rdoACADPCP.Size = New System.Drawing.Size(147, 16)
        Me.rdoACADPCP.TabIndex = 61
        Me.rdoACADPCP.Text = "Use AutoCAD PCP file"
        '
        'rdoFLPCP
        '
        '
        '
        '
        Me.rdoFLPCP.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoFLPCP.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoFLPCP.Location = New System.Drawing.Point(41, 373)
        Me.rdoFLPCP.Name = "rdoFLPCP"
        Me.rdoFLPCP.Size = New System.Drawing.Size(99, 16)
        Me.rdoFLPCP.TabIndex = 60
        Me.rdoFLPCP.Text = "Use FL.PCP"
        '
        'btnPCPFile
        '
        Me.btnPCPFile.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnPCPFile.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnPCPFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPCPFile.Location = New System.Drawing.Point(424, 427)
        Me.btnPCPFile.Name = "btnPCPFile"
        Me.btnPCPFile.Size = New System.Drawing.Size(28, 20)
        Me.btnPCPFile.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.btnPCPFile.TabIndex = 59
        Me.btnPCPFile.Text = "..."
        '
        'txtPCPFile
        '
        '
        '
        '
        Me.txtPCPFile.Border.Class = "TextBoxBorder"
        Me.txtPCPFile.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtPCPFile.Location = New System.Drawing.Point(40, 427)
        Me.txtPCPFile.Name = "txtPCPFile"
        Me.txtPCPFile.Size = New System.Drawing.Size(380, 20)
        Me.txtPCPFile.TabIndex = 58
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Location = New System.Drawing.Point(40, 410)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(86, 13)
        Me.Label33.TabIndex = 57
        Me.Label33.Text = "PCP or CTB File:"
        '
        'rdoNoPCP
        '
        '
        '
        '
        Me.rdoNoPCP.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoNoPCP.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoNoPCP.Location = New System.Drawing.Point(40, 259)
        Me.rdoNoPCP.Name = "rdoNoPCP"
        Me.rdoNoPCP.Size = New System.Drawing.Size(68, 16)
        Me.rdoNoPCP.TabIndex = 56
        Me.rdoNoPCP.Text = "None"
        '
        'GroupPanel8
        '
        Me.GroupPanel8.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.GroupPanel8.CanvasColor = System.Drawing.Color.Transparent
        Me.GroupPanel8.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.GroupPanel8.Controls.Add(Me.ButtonX3)
    End Sub

End Class
