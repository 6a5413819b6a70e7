Partial Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Me.GroupPanel8.Controls.Add(Me.rdoOpaque)
        Me.GroupPanel8.Controls.Add(Me.rdoTransparent)
        Me.GroupPanel8.Controls.Add(Me.Label38)
        Me.GroupPanel8.Controls.Add(Me.txtStamp)
        Me.GroupPanel8.Controls.Add(Me.Label37)
        Me.GroupPanel8.Controls.Add(Me.btnStampFont)
        Me.GroupPanel8.Controls.Add(Me.txtStampFont)
        Me.GroupPanel8.Controls.Add(Me.Label36)
        Me.GroupPanel8.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel8.DrawTitleBox = False
        Me.GroupPanel8.Location = New System.Drawing.Point(36, 556)
        Me.GroupPanel8.Name = "GroupPanel8"
        Me.GroupPanel8.Size = New System.Drawing.Size(408, 264)
        Me.GroupPanel8.Style.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel8.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.GroupPanel8.Style.BackColorGradientAngle = 90
        Me.GroupPanel8.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel8.Style.BorderBottomWidth = 1
        Me.GroupPanel8.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel8.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel8.Style.BorderLeftWidth = 1
        Me.GroupPanel8.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel8.Style.BorderRightWidth = 1
        Me.GroupPanel8.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel8.Style.BorderTopWidth = 1
        Me.GroupPanel8.Style.CornerDiameter = 4
        Me.GroupPanel8.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel8.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel8.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.GroupPanel8.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel8.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel8.TabIndex = 67
        Me.GroupPanel8.Text = "Text Stamping on"
        '
        'ButtonX3
        '
        Me.ButtonX3.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX3.AutoExpandOnClick = True
        Me.ButtonX3.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonX3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonX3.Location = New System.Drawing.Point(224, 121)
        Me.ButtonX3.Name = "ButtonX3"
        Me.ButtonX3.Size = New System.Drawing.Size(144, 20)
        Me.ButtonX3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonX3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnSV_Date, Me.btnSV_Time, Me.btnSV_Path, Me.btnSV_FileName, Me.btnSV_FLuser, Me.btnSV_WinUser, Me.btnSV_Return})
        Me.ButtonX3.TabIndex = 68
        Me.ButtonX3.Text = "Insert Stamping Variable"
        '
        'btnSV_Date
        '
        Me.btnSV_Date.GlobalItem = False
        Me.btnSV_Date.Name = "btnSV_Date"
        Me.btnSV_Date.Text = "Date"
        '
        'btnSV_Time
        '
        Me.btnSV_Time.GlobalItem = False
        Me.btnSV_Time.Name = "btnSV_Time"
        Me.btnSV_Time.Text = "Time"
        '
        'btnSV_Path
        '
        Me.btnSV_Path.GlobalItem = False
        Me.btnSV_Path.Name = "btnSV_Path"
        Me.btnSV_Path.Text = "Path"
        '
        'btnSV_FileName
        '
        Me.btnSV_FileName.GlobalItem = False
        Me.btnSV_FileName.Name = "btnSV_FileName"
        Me.btnSV_FileName.Text = "File Name"
        '
        'btnSV_FLuser
        '
        Me.btnSV_FLuser.GlobalItem = False
        Me.btnSV_FLuser.Name = "btnSV_FLuser"
        Me.btnSV_FLuser.Text = "GalriNex User Name"
        '
        'btnSV_WinUser
        '
        Me.btnSV_WinUser.GlobalItem = False
        Me.btnSV_WinUser.Name = "btnSV_WinUser"
        Me.btnSV_WinUser.Text = "Windows User Name"
        '
        'btnSV_Return
        '
        Me.btnSV_Return.GlobalItem = False
        Me.btnSV_Return.Name = "btnSV_Return"
        Me.btnSV_Return.Text = "Return"
        '
        'rdoOpaque
        '
        Me.rdoOpaque.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoOpaque.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoOpaque.Location = New System.Drawing.Point(96, 95)
        Me.rdoOpaque.Name = "rdoOpaque"
        Me.rdoOpaque.Size = New System.Drawing.Size(107, 16)
        Me.rdoOpaque.TabIndex = 67
        Me.rdoOpaque.Text = "Opaque"
        '
        'rdoTransparent
        '
        Me.rdoTransparent.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoTransparent.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoTransparent.Checked = True
        Me.rdoTransparent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.rdoTransparent.CheckValue = "Y"
        Me.rdoTransparent.Location = New System.Drawing.Point(96, 75)
        Me.rdoTransparent.Name = "rdoTransparent"
        Me.rdoTransparent.Size = New System.Drawing.Size(92, 16)
        Me.rdoTransparent.TabIndex = 66
        Me.rdoTransparent.Text = "Transparent"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Location = New System.Drawing.Point(16, 75)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(68, 13)
        Me.Label38.TabIndex = 65
        Me.Label38.Text = "Background:"
        '
        'txtStamp
        '
        Me.txtStamp.Border.Class = "TextBoxBorder"
        Me.txtStamp.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtStamp.Location = New System.Drawing.Point(16, 142)
        Me.txtStamp.Multiline = True
        Me.txtStamp.Name = "txtStamp"
        Me.txtStamp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtStamp.Size = New System.Drawing.Size(372, 95)
        Me.txtStamp.TabIndex = 64
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Location = New System.Drawing.Point(16, 126)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(78, 13)
        Me.Label37.TabIndex = 63
        Me.Label37.Text = "Stamping Text:"
        '
        'btnStampFont
        '
        Me.btnStampFont.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnStampFont.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnStampFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStampFont.Location = New System.Drawing.Point(215, 38)
        Me.btnStampFont.Name = "btnStampFont"
        Me.btnStampFont.Size = New System.Drawing.Size(80, 20)
        Me.btnStampFont.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnStampFont.TabIndex = 62
        Me.btnStampFont.Text = "Choose Font"
        '
        'txtStampFont
        '
        Me.txtStampFont.Border.Class = "TextBoxBorder"
        Me.txtStampFont.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtStampFont.Location = New System.Drawing.Point(15, 38)
        Me.txtStampFont.Name = "txtStampFont"
        Me.txtStampFont.Size = New System.Drawing.Size(196, 20)
        Me.txtStampFont.TabIndex = 61
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Location = New System.Drawing.Point(13, 22)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(68, 13)
        Me.Label36.TabIndex = 60
        Me.Label36.Text = "Current Font:"
        '
        'tbPrinting
        '
        Me.tbPrinting.AttachedControl = Me.SuperTabControlPanel7
        Me.tbPrinting.GlobalItem = False
        Me.tbPrinting.Name = "tbPrinting"
        Me.tbPrinting.Text = "Printing"
        Me.tbPrinting.Tooltip = "Printing"
        '
        'SuperTabControlPanel6
        '
        Me.SuperTabControlPanel6.AutoScroll = True
        Me.SuperTabControlPanel6.Controls.Add(Me.pnlMail)
        Me.SuperTabControlPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel6.Location = New System.Drawing.Point(117, 0)
        Me.SuperTabControlPanel6.Name = "SuperTabControlPanel6"
        Me.SuperTabControlPanel6.Size = New System.Drawing.Size(569, 825)
        Me.SuperTabControlPanel6.TabIndex = 0
        Me.SuperTabControlPanel6.TabItem = Me.tbMail
        Me.SuperTabControlPanel6.Visible = False
        '
        'pnlMail
        '
        Me.pnlMail.BackColor = System.Drawing.Color.White
        Me.pnlMail.Controls.Add(Me.PanelEx22)
        Me.pnlMail.Controls.Add(Me.txtNote)
        Me.pnlMail.Controls.Add(Me.txtSubject)
        Me.pnlMail.Controls.Add(Me.txtCC)
        Me.pnlMail.Controls.Add(Me.txtTo)
        Me.pnlMail.Controls.Add(Me.GroupPanel1)
        Me.pnlMail.Controls.Add(Me.Label9)
        Me.pnlMail.Controls.Add(Me.Label10)
        Me.pnlMail.Controls.Add(Me.Label11)
        Me.pnlMail.Controls.Add(Me.Label12)
        Me.pnlMail.Location = New System.Drawing.Point(0, 0)
        Me.pnlMail.Name = "pnlMail"
        Me.pnlMail.Size = New System.Drawing.Size(530, 446)
        Me.pnlMail.TabIndex = 12
        '
        'PanelEx22
        '
        Me.PanelEx22.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx22.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx22.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx22.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx22.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx22.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx22.Name = "PanelEx22"
        Me.PanelEx22.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PanelEx22.Size = New System.Drawing.Size(530, 53)
        Me.PanelEx22.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx22.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx22.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx22.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx22.Style.GradientAngle = 90
        Me.PanelEx22.TabIndex = 85
        Me.PanelEx22.Text = "Set the defaults for sending Mail..."
        '
        'txtNote
        '
        Me.txtNote.AcceptsReturn = True
        Me.txtNote.Border.Class = "TextBoxBorder"
        Me.txtNote.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtNote.Location = New System.Drawing.Point(81, 200)
        Me.txtNote.MaxLength = 256
        Me.txtNote.Multiline = True
        Me.txtNote.Name = "txtNote"
        Me.txtNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNote.Size = New System.Drawing.Size(332, 88)
        Me.txtNote.TabIndex = 25
        Me.txtNote.Text = "txtNote"
        '
        'txtSubject
        '
        Me.txtSubject.Border.Class = "TextBoxBorder"
        Me.txtSubject.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtSubject.Location = New System.Drawing.Point(81, 164)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(332, 20)
        Me.txtSubject.TabIndex = 24
        Me.txtSubject.Text = "txtSubject"
        '
        'txtCC
        '
        Me.txtCC.Border.Class = "TextBoxBorder"
        Me.txtCC.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtCC.Location = New System.Drawing.Point(81, 128)
        Me.txtCC.Name = "txtCC"
        Me.txtCC.Size = New System.Drawing.Size(332, 20)
        Me.txtCC.TabIndex = 23
        Me.txtCC.Text = "txtCC"
        '
        'txtTo
        '
        Me.txtTo.Border.Class = "TextBoxBorder"
        Me.txtTo.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtTo.Location = New System.Drawing.Point(81, 92)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(332, 20)
        Me.txtTo.TabIndex = 22
        Me.txtTo.Text = "txtTo"
        '
        'GroupPanel1
        '
        Me.GroupPanel1.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel1.CanvasColor = System.Drawing.Color.Transparent
        Me.GroupPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.GroupPanel1.Controls.Add(Me.chkLink)
        Me.GroupPanel1.Controls.Add(Me.chkXrefs)
        Me.GroupPanel1.Controls.Add(Me.chkRedline)
        Me.GroupPanel1.Controls.Add(Me.chkDrawing)
        Me.GroupPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel1.DrawTitleBox = False
        Me.GroupPanel1.Location = New System.Drawing.Point(64, 308)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(352, 108)
        Me.GroupPanel1.Style.BackColor = System.Drawing.Color.White
        Me.GroupPanel1.Style.BackColor2 = System.Drawing.Color.White
        Me.GroupPanel1.Style.BackColorGradientAngle = 90
        Me.GroupPanel1.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderBottomWidth = 1
        Me.GroupPanel1.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel1.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderLeftWidth = 1
        Me.GroupPanel1.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderRightWidth = 1
        Me.GroupPanel1.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderTopWidth = 1
        Me.GroupPanel1.Style.CornerDiameter = 4
        Me.GroupPanel1.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel1.Style.TextColor = System.Drawing.Color.Black
        Me.GroupPanel1.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.GroupPanel1.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel1.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel1.TabIndex = 21
        Me.GroupPanel1.Text = "Files to Attach"
        '
        'chkLink
        '
        Me.chkLink.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.chkLink.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkLink.Location = New System.Drawing.Point(160, 53)
        Me.chkLink.Name = "chkLink"
        Me.chkLink.Size = New System.Drawing.Size(116, 16)
        Me.chkLink.TabIndex = 3
        Me.chkLink.Text = "Link File"
        '
        'chkXrefs
        '
        Me.chkXrefs.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.chkXrefs.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkXrefs.Location = New System.Drawing.Point(160, 20)
        Me.chkXrefs.Name = "chkXrefs"
        Me.chkXrefs.Size = New System.Drawing.Size(156, 16)
        Me.chkXrefs.TabIndex = 2
        Me.chkXrefs.Text = "External Referenced File(s)"
        '
        'chkRedline
        '
        Me.chkRedline.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.chkRedline.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkRedline.Location = New System.Drawing.Point(13, 52)
        Me.chkRedline.Name = "chkRedline"
        Me.chkRedline.Size = New System.Drawing.Size(116, 16)
        Me.chkRedline.TabIndex = 1
        Me.chkRedline.Text = "Redline File(s)"
        '
        'chkDrawing
        '
        Me.chkDrawing.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.chkDrawing.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkDrawing.Location = New System.Drawing.Point(13, 20)
        Me.chkDrawing.Name = "chkDrawing"
        Me.chkDrawing.Size = New System.Drawing.Size(116, 16)
        Me.chkDrawing.TabIndex = 0
        Me.chkDrawing.Text = "Current Drawing"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(21, 203)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Note Text:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(33, 166)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 13)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "Subject:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(57, 131)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 13)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "CC:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(58, 95)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "To:"
        '
        'tbMail
        '
        Me.tbMail.AttachedControl = Me.SuperTabControlPanel6
        Me.tbMail.GlobalItem = False
        Me.tbMail.Name = "tbMail"
        Me.tbMail.Text = "Mail Defaults"
        Me.tbMail.Tooltip = "Mail Defaults"
        '
        'SuperTabControlPanel3
        '
        Me.SuperTabControlPanel3.AutoScroll = True
        Me.SuperTabControlPanel3.Controls.Add(Me.pnlViewConfig)
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(117, 0)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(569, 825)
        Me.SuperTabControlPanel3.TabIndex = 0
        Me.SuperTabControlPanel3.TabItem = Me.tbViewConfig
        Me.SuperTabControlPanel3.Visible = False
        '
        'pnlViewConfig
        '
        Me.pnlViewConfig.BackColor = System.Drawing.Color.White
        Me.pnlViewConfig.Controls.Add(Me.lbl3DDispMode)
        Me.pnlViewConfig.Controls.Add(Me.PanelEx14)
        Me.pnlViewConfig.Controls.Add(Me.PanelEx13)
        Me.pnlViewConfig.Controls.Add(Me.PanelEx12)
        Me.pnlViewConfig.Controls.Add(Me.PanelEx11)
        Me.pnlViewConfig.Controls.Add(Me.PanelEx10)
        Me.pnlViewConfig.Controls.Add(Me.btnLayerConfigFolder)
        Me.pnlViewConfig.Controls.Add(Me.txtLayerConfigFolder)
        Me.pnlViewConfig.Controls.Add(Me.chkLayerConfigFolder)
        Me.pnlViewConfig.Controls.Add(Me.gpnl3DDispMode)
        Me.pnlViewConfig.Controls.Add(Me.txtDGNView)
        Me.pnlViewConfig.Controls.Add(Me.Label29)
        Me.pnlViewConfig.Controls.Add(Me.GroupPanel7)
        Me.pnlViewConfig.Controls.Add(Me.chkMonoVector)
        Me.pnlViewConfig.Controls.Add(Me.GroupPanel3)
        Me.pnlViewConfig.Controls.Add(Me.chkAutoMaximize)
        Me.pnlViewConfig.Controls.Add(Me.rdoLastSaved)
        Me.pnlViewConfig.Controls.Add(Me.chkGrayScaleV)
        Me.pnlViewConfig.Controls.Add(Me.chkGrayScaleCR)
        Me.pnlViewConfig.Controls.Add(Me.chkGrayScaleBWR)
        Me.pnlViewConfig.Controls.Add(Me.rdoZoomExtents)
        Me.pnlViewConfig.Controls.Add(Me.chkUsePhotometricFlag)
        Me.pnlViewConfig.Location = New System.Drawing.Point(0, 0)
        Me.pnlViewConfig.Name = "pnlViewConfig"
        Me.pnlViewConfig.Size = New System.Drawing.Size(530, 1044)
        Me.pnlViewConfig.TabIndex = 11
        '
        'lbl3DDispMode
        '
        Me.lbl3DDispMode.CanvasColor = System.Drawing.SystemColors.Control
        Me.lbl3DDispMode.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.lbl3DDispMode.DisabledBackColor = System.Drawing.Color.Empty
        Me.lbl3DDispMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl3DDispMode.Location = New System.Drawing.Point(8, 864)
        Me.lbl3DDispMode.Name = "lbl3DDispMode"
        Me.lbl3DDispMode.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lbl3DDispMode.Size = New System.Drawing.Size(444, 24)
        Me.lbl3DDispMode.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.lbl3DDispMode.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.lbl3DDispMode.Style.CornerDiameter = 4
        Me.lbl3DDispMode.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.lbl3DDispMode.Style.GradientAngle = 90
        Me.lbl3DDispMode.TabIndex = 71
        Me.lbl3DDispMode.Text = "3D Display Mode..."
        '
        'PanelEx14
        '
        Me.PanelEx14.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx14.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx14.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx14.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx14.Location = New System.Drawing.Point(8, 629)
        Me.PanelEx14.Name = "PanelEx14"
        Me.PanelEx14.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx14.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx14.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx14.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx14.Style.CornerDiameter = 4
        Me.PanelEx14.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx14.Style.GradientAngle = 90
        Me.PanelEx14.TabIndex = 70
        Me.PanelEx14.Text = "Black and White Raster..."
        '
        'PanelEx13
        '
        Me.PanelEx13.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx13.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx13.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx13.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx13.Location = New System.Drawing.Point(8, 420)
        Me.PanelEx13.Name = "PanelEx13"
        Me.PanelEx13.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx13.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx13.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx13.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx13.Style.CornerDiameter = 4
        Me.PanelEx13.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx13.Style.GradientAngle = 90
        Me.PanelEx13.TabIndex = 69
        Me.PanelEx13.Text = "Initial View settings..."
        '
        'PanelEx12
        '
        Me.PanelEx12.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx12.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx12.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx12.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx12.Location = New System.Drawing.Point(8, 308)
        Me.PanelEx12.Name = "PanelEx12"
        Me.PanelEx12.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx12.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx12.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx12.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx12.Style.CornerDiameter = 4
        Me.PanelEx12.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx12.Style.GradientAngle = 90
        Me.PanelEx12.TabIndex = 68
        Me.PanelEx12.Text = "Initial Zoom State..."
        '
        'PanelEx11
        '
        Me.PanelEx11.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx11.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx11.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx11.Location = New System.Drawing.Point(8, 80)
        Me.PanelEx11.Name = "PanelEx11"
        Me.PanelEx11.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx11.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx11.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx11.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx11.Style.CornerDiameter = 4
        Me.PanelEx11.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx11.Style.GradientAngle = 90
        Me.PanelEx11.TabIndex = 67
        Me.PanelEx11.Text = "General..."
        '
        'PanelEx10
        '
        Me.PanelEx10.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx10.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx10.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx10.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx10.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx10.Name = "PanelEx10"
        Me.PanelEx10.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PanelEx10.Size = New System.Drawing.Size(530, 53)
        Me.PanelEx10.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx10.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx10.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx10.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx10.Style.GradientAngle = 90
        Me.PanelEx10.TabIndex = 66
        Me.PanelEx10.Text = "Set the the options for Displaying Files..."
        '
        'btnLayerConfigFolder
        '
        Me.btnLayerConfigFolder.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnLayerConfigFolder.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnLayerConfigFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLayerConfigFolder.Location = New System.Drawing.Point(432, 254)
        Me.btnLayerConfigFolder.Name = "btnLayerConfigFolder"
        Me.btnLayerConfigFolder.Size = New System.Drawing.Size(28, 20)
        Me.btnLayerConfigFolder.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnLayerConfigFolder.TabIndex = 64
        Me.btnLayerConfigFolder.Text = "..."
        '
        'txtLayerConfigFolder
        '
        Me.txtLayerConfigFolder.Border.Class = "TextBoxBorder"
        Me.txtLayerConfigFolder.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtLayerConfigFolder.Location = New System.Drawing.Point(48, 254)
        Me.txtLayerConfigFolder.Name = "txtLayerConfigFolder"
        Me.txtLayerConfigFolder.Size = New System.Drawing.Size(380, 20)
        Me.txtLayerConfigFolder.TabIndex = 63
        '
        'chkLayerConfigFolder
        '
        Me.chkLayerConfigFolder.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkLayerConfigFolder.Location = New System.Drawing.Point(40, 230)
        Me.chkLayerConfigFolder.Name = "chkLayerConfigFolder"
        Me.chkLayerConfigFolder.Size = New System.Drawing.Size(253, 16)
        Me.chkLayerConfigFolder.TabIndex = 45
        Me.chkLayerConfigFolder.Text = "Use this folder for Layer Configuration file:"
        '
        'gpnl3DDispMode
        '
        Me.gpnl3DDispMode.CanvasColor = System.Drawing.SystemColors.Control
        Me.gpnl3DDispMode.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.gpnl3DDispMode.Controls.Add(Me.rdoShadeWOutline)
        Me.gpnl3DDispMode.Controls.Add(Me.rdoShade)
        Me.gpnl3DDispMode.Controls.Add(Me.rdoHide)
        Me.gpnl3DDispMode.Controls.Add(Me.rdoWireframe)
        Me.gpnl3DDispMode.DisabledBackColor = System.Drawing.Color.Empty
        Me.gpnl3DDispMode.Location = New System.Drawing.Point(24, 896)
        Me.gpnl3DDispMode.Name = "gpnl3DDispMode"
        Me.gpnl3DDispMode.Size = New System.Drawing.Size(392, 113)
        Me.gpnl3DDispMode.Style.BackColor = System.Drawing.Color.Transparent
        Me.gpnl3DDispMode.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.gpnl3DDispMode.Style.BackColorGradientAngle = 90
        Me.gpnl3DDispMode.Style.BorderBottomWidth = 1
        Me.gpnl3DDispMode.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.gpnl3DDispMode.Style.BorderLeftWidth = 1
        Me.gpnl3DDispMode.Style.BorderRightWidth = 1
        Me.gpnl3DDispMode.Style.BorderTopWidth = 1
        Me.gpnl3DDispMode.Style.CornerDiameter = 4
        Me.gpnl3DDispMode.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.gpnl3DDispMode.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.gpnl3DDispMode.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.gpnl3DDispMode.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.gpnl3DDispMode.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.gpnl3DDispMode.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.gpnl3DDispMode.TabIndex = 44
        '
        'rdoShadeWOutline
        '
        Me.rdoShadeWOutline.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoShadeWOutline.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoShadeWOutline.Location = New System.Drawing.Point(36, 83)
        Me.rdoShadeWOutline.Name = "rdoShadeWOutline"
        Me.rdoShadeWOutline.Size = New System.Drawing.Size(203, 16)
        Me.rdoShadeWOutline.TabIndex = 39
        Me.rdoShadeWOutline.Text = "Shade With Outline"
        '
        'rdoShade
        '
        Me.rdoShade.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoShade.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoShade.Location = New System.Drawing.Point(36, 60)
        Me.rdoShade.Name = "rdoShade"
        Me.rdoShade.Size = New System.Drawing.Size(203, 16)
        Me.rdoShade.TabIndex = 37
        Me.rdoShade.Text = "Shade"
        '
        'rdoHide
        '
        Me.rdoHide.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoHide.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoHide.Location = New System.Drawing.Point(36, 36)
        Me.rdoHide.Name = "rdoHide"
        Me.rdoHide.Size = New System.Drawing.Size(203, 16)
        Me.rdoHide.TabIndex = 36
        Me.rdoHide.Text = "Hide"
        '
        'rdoWireframe
        '
        Me.rdoWireframe.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoWireframe.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoWireframe.Location = New System.Drawing.Point(36, 12)
        Me.rdoWireframe.Name = "rdoWireframe"
        Me.rdoWireframe.Size = New System.Drawing.Size(203, 16)
        Me.rdoWireframe.TabIndex = 35
        Me.rdoWireframe.Text = "Wire Frame"
        '
        'txtDGNView
        '
        Me.txtDGNView.Border.Class = "TextBoxBorder"
        Me.txtDGNView.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtDGNView.Location = New System.Drawing.Point(170, 458)
        Me.txtDGNView.Name = "txtDGNView"
        Me.txtDGNView.Size = New System.Drawing.Size(40, 20)
        Me.txtDGNView.TabIndex = 42
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(18, 460)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(136, 13)
        Me.Label29.TabIndex = 41
        Me.Label29.Text = "Default View for DGN Files:"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupPanel7
        '
        Me.GroupPanel7.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel7.CanvasColor = System.Drawing.Color.Transparent
        Me.GroupPanel7.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel7.Controls.Add(Me.rdoVMModelSpace)
        Me.GroupPanel7.Controls.Add(Me.rdoVMPaperSpace)
        Me.GroupPanel7.Controls.Add(Me.rdoVMLastSaved)
        Me.GroupPanel7.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel7.DrawTitleBox = False
        Me.GroupPanel7.Location = New System.Drawing.Point(30, 486)
        Me.GroupPanel7.Name = "GroupPanel7"
        Me.GroupPanel7.Size = New System.Drawing.Size(392, 105)
        Me.GroupPanel7.Style.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel7.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.GroupPanel7.Style.BackColorGradientAngle = 90
        Me.GroupPanel7.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel7.Style.BorderBottomWidth = 1
        Me.GroupPanel7.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel7.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel7.Style.BorderLeftWidth = 1
        Me.GroupPanel7.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel7.Style.BorderRightWidth = 1
        Me.GroupPanel7.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel7.Style.BorderTopWidth = 1
        Me.GroupPanel7.Style.CornerDiameter = 4
        Me.GroupPanel7.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel7.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel7.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.GroupPanel7.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel7.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel7.TabIndex = 40
        Me.GroupPanel7.Text = "For AutoCad Files "
        '
        'rdoVMModelSpace
        '
        Me.rdoVMModelSpace.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoVMModelSpace.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoVMModelSpace.Location = New System.Drawing.Point(36, 60)
        Me.rdoVMModelSpace.Name = "rdoVMModelSpace"
        Me.rdoVMModelSpace.Size = New System.Drawing.Size(203, 16)
        Me.rdoVMModelSpace.TabIndex = 36
        Me.rdoVMModelSpace.Text = "Force Model Space"
        '
        'rdoVMPaperSpace
        '
        Me.rdoVMPaperSpace.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoVMPaperSpace.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoVMPaperSpace.Location = New System.Drawing.Point(36, 35)
        Me.rdoVMPaperSpace.Name = "rdoVMPaperSpace"
        Me.rdoVMPaperSpace.Size = New System.Drawing.Size(203, 16)
        Me.rdoVMPaperSpace.TabIndex = 35
        Me.rdoVMPaperSpace.Text = "Force Paper Space"
        '
        'rdoVMLastSaved
        '
        Me.rdoVMLastSaved.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoVMLastSaved.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoVMLastSaved.Location = New System.Drawing.Point(36, 10)
        Me.rdoVMLastSaved.Name = "rdoVMLastSaved"
        Me.rdoVMLastSaved.Size = New System.Drawing.Size(203, 16)
        Me.rdoVMLastSaved.TabIndex = 38
        Me.rdoVMLastSaved.Text = "As Last Saved"
        '
        'chkMonoVector
        '
        Me.chkMonoVector.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkMonoVector.Location = New System.Drawing.Point(40, 114)
        Me.chkMonoVector.Name = "chkMonoVector"
        Me.chkMonoVector.Size = New System.Drawing.Size(203, 16)
        Me.chkMonoVector.TabIndex = 38
        Me.chkMonoVector.Text = "Monochrome Vector"
        '
        'GroupPanel3
        '
        Me.GroupPanel3.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel3.CanvasColor = System.Drawing.Color.Transparent
        Me.GroupPanel3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel3.Controls.Add(Me.rdoDarkest)
        Me.GroupPanel3.Controls.Add(Me.rdoDark)
        Me.GroupPanel3.Controls.Add(Me.rdoLight)
        Me.GroupPanel3.Controls.Add(Me.rdoLightest)
    End Sub
    
End Class
