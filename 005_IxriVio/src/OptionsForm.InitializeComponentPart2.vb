Partial Public Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Me.chkPreserveCase.Size = New System.Drawing.Size(264, 24)
        Me.chkPreserveCase.TabIndex = 39
        Me.chkPreserveCase.Text = "Preserve Case for File/Folder Lists"
        '
        'GroupPanel2
        '
        Me.GroupPanel2.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel2.Controls.Add(Me.chkUseImageBackgroundColor)
        Me.GroupPanel2.Controls.Add(Me.Label13)
        Me.GroupPanel2.Controls.Add(Me.btnBGExeptions)
        Me.GroupPanel2.Controls.Add(Me.cboBackgroundColor)
        Me.GroupPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel2.DrawTitleBox = False
        Me.GroupPanel2.Location = New System.Drawing.Point(41, 1001)
        Me.GroupPanel2.Name = "GroupPanel2"
        Me.GroupPanel2.Size = New System.Drawing.Size(368, 130)
        '
        '
        '
        Me.GroupPanel2.Style.BackColorGradientAngle = 90
        Me.GroupPanel2.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderBottomWidth = 1
        Me.GroupPanel2.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel2.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderLeftWidth = 1
        Me.GroupPanel2.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderRightWidth = 1
        Me.GroupPanel2.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderTopWidth = 1
        Me.GroupPanel2.Style.CornerDiameter = 4
        Me.GroupPanel2.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel2.Style.TextColor = System.Drawing.Color.Black
        Me.GroupPanel2.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.GroupPanel2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel2.TabIndex = 38
        Me.GroupPanel2.Text = "Background Color"
        '
        'chkUseImageBackgroundColor
        '
        '
        '
        '
        Me.chkUseImageBackgroundColor.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseImageBackgroundColor.Location = New System.Drawing.Point(25, 71)
        Me.chkUseImageBackgroundColor.Name = "chkUseImageBackgroundColor"
        Me.chkUseImageBackgroundColor.Size = New System.Drawing.Size(332, 33)
        Me.chkUseImageBackgroundColor.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkUseImageBackgroundColor.TabIndex = 32
        Me.chkUseImageBackgroundColor.Text = "Override these selections with the background stored in the image, if the image h" & _
            "as a stored background color."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(22, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(71, 13)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "Default Color:"
        '
        'btnBGExeptions
        '
        Me.btnBGExeptions.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnBGExeptions.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnBGExeptions.Location = New System.Drawing.Point(24, 40)
        Me.btnBGExeptions.Name = "btnBGExeptions"
        Me.btnBGExeptions.Size = New System.Drawing.Size(272, 16)
        Me.btnBGExeptions.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnBGExeptions.TabIndex = 31
        Me.btnBGExeptions.Text = "Exceptions for file types"
        '
        'cboBackgroundColor
        '
        Me.cboBackgroundColor.DisplayMember = "Text"
        Me.cboBackgroundColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboBackgroundColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBackgroundColor.ItemHeight = 14
        Me.cboBackgroundColor.Location = New System.Drawing.Point(103, 13)
        Me.cboBackgroundColor.Name = "cboBackgroundColor"
        Me.cboBackgroundColor.Size = New System.Drawing.Size(192, 20)
        Me.cboBackgroundColor.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cboBackgroundColor.TabIndex = 26
        '
        'chkUseGasGauge
        '
        '
        '
        '
        Me.chkUseGasGauge.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseGasGauge.Location = New System.Drawing.Point(60, 1202)
        Me.chkUseGasGauge.Name = "chkUseGasGauge"
        Me.chkUseGasGauge.Size = New System.Drawing.Size(200, 16)
        Me.chkUseGasGauge.TabIndex = 36
        Me.chkUseGasGauge.Text = "Use Gas Gauge"
        '
        'chkUseLayoutTabs
        '
        '
        '
        '
        Me.chkUseLayoutTabs.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseLayoutTabs.Location = New System.Drawing.Point(60, 1174)
        Me.chkUseLayoutTabs.Name = "chkUseLayoutTabs"
        Me.chkUseLayoutTabs.Size = New System.Drawing.Size(200, 16)
        Me.chkUseLayoutTabs.TabIndex = 35
        Me.chkUseLayoutTabs.Text = "Use Layout/Sheet/Page Tabs"
        '
        'chkUseMDITabs
        '
        '
        '
        '
        Me.chkUseMDITabs.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseMDITabs.Location = New System.Drawing.Point(60, 1259)
        Me.chkUseMDITabs.Name = "chkUseMDITabs"
        Me.chkUseMDITabs.Size = New System.Drawing.Size(200, 16)
        Me.chkUseMDITabs.TabIndex = 34
        Me.chkUseMDITabs.Text = "Use Tabs for Multiple Windows"
        '
        'chkUseScrollBars
        '
        Me.chkUseScrollBars.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.chkUseScrollBars.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseScrollBars.Location = New System.Drawing.Point(60, 1146)
        Me.chkUseScrollBars.Name = "chkUseScrollBars"
        Me.chkUseScrollBars.Size = New System.Drawing.Size(200, 16)
        Me.chkUseScrollBars.TabIndex = 33
        Me.chkUseScrollBars.Text = "Use Scroll Bars"
        '
        'chkSmartListOn
        '
        '
        '
        '
        Me.chkSmartListOn.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSmartListOn.Location = New System.Drawing.Point(88, 386)
        Me.chkSmartListOn.Name = "chkSmartListOn"
        Me.chkSmartListOn.Size = New System.Drawing.Size(264, 24)
        Me.chkSmartListOn.TabIndex = 28
        Me.chkSmartListOn.Text = "Represent Current Drawing Window"
        '
        'chkAutoHideNavPnl
        '
        '
        '
        '
        Me.chkAutoHideNavPnl.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkAutoHideNavPnl.Location = New System.Drawing.Point(388, 383)
        Me.chkAutoHideNavPnl.Name = "chkAutoHideNavPnl"
        Me.chkAutoHideNavPnl.Size = New System.Drawing.Size(148, 16)
        Me.chkAutoHideNavPnl.TabIndex = 27
        Me.chkAutoHideNavPnl.Text = "Auto Hide"
        Me.chkAutoHideNavPnl.Visible = False
        '
        'chkUseNavPanel
        '
        '
        '
        '
        Me.chkUseNavPanel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseNavPanel.Location = New System.Drawing.Point(388, 364)
        Me.chkUseNavPanel.Name = "chkUseNavPanel"
        Me.chkUseNavPanel.Size = New System.Drawing.Size(148, 16)
        Me.chkUseNavPanel.TabIndex = 26
        Me.chkUseNavPanel.Text = "Use Navigation Panel"
        Me.chkUseNavPanel.Visible = False
        '
        'tbAppearance
        '
        Me.tbAppearance.AttachedControl = Me.SuperTabControlPanel2
        Me.tbAppearance.GlobalItem = False
        Me.tbAppearance.Name = "tbAppearance"
        Me.tbAppearance.Text = "Appearance"
        Me.tbAppearance.Tooltip = "Appearance"
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.AutoScroll = True
        Me.SuperTabControlPanel1.Controls.Add(Me.pnlGeneral)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(117, 0)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(569, 825)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.tbGeneral
        '
        'pnlGeneral
        '
        Me.pnlGeneral.BackColor = System.Drawing.Color.White
        Me.pnlGeneral.Controls.Add(Me.txtMeasureDecimalPlaces)
        Me.pnlGeneral.Controls.Add(Me.Label4)
        Me.pnlGeneral.Controls.Add(Me.btnCreateUserSettingsTemplate)
        Me.pnlGeneral.Controls.Add(Me.Label2)
        Me.pnlGeneral.Controls.Add(Me.PanelEx27)
        Me.pnlGeneral.Controls.Add(Me.PanelEx4)
        Me.pnlGeneral.Controls.Add(Me.PanelEx3)
        Me.pnlGeneral.Controls.Add(Me.PanelEx2)
        Me.pnlGeneral.Controls.Add(Me.PanelEx1)
        Me.pnlGeneral.Controls.Add(Me.Label44)
        Me.pnlGeneral.Controls.Add(Me.chkStandyEnabled)
        Me.pnlGeneral.Controls.Add(Me.chkAutoRunEnabled)
        Me.pnlGeneral.Controls.Add(Me.grpRightClickAction)
        Me.pnlGeneral.Controls.Add(Me.chkSaveLastDirectory)
        Me.pnlGeneral.Controls.Add(Me.chkDoNotAllowSecondInstance)
        Me.pnlGeneral.Controls.Add(Me.chkOpenInNewWindow)
        Me.pnlGeneral.Controls.Add(Me.GroupPanel6)
        Me.pnlGeneral.Controls.Add(Me.GroupPanel5)
        Me.pnlGeneral.Controls.Add(Me.GroupPanel4)
        Me.pnlGeneral.Controls.Add(Me.chkUseDynamicPan)
        Me.pnlGeneral.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlGeneral.Location = New System.Drawing.Point(0, 0)
        Me.pnlGeneral.Name = "pnlGeneral"
        Me.pnlGeneral.Size = New System.Drawing.Size(530, 1262)
        Me.pnlGeneral.TabIndex = 16
        Me.pnlGeneral.TabStop = True
        '
        'txtMeasureDecimalPlaces
        '
        '
        '
        '
        Me.txtMeasureDecimalPlaces.Border.Class = "TextBoxBorder"
        Me.txtMeasureDecimalPlaces.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtMeasureDecimalPlaces.Location = New System.Drawing.Point(215, 998)
        Me.txtMeasureDecimalPlaces.Name = "txtMeasureDecimalPlaces"
        Me.txtMeasureDecimalPlaces.Size = New System.Drawing.Size(52, 20)
        Me.txtMeasureDecimalPlaces.TabIndex = 81
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 1001)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(179, 13)
        Me.Label4.TabIndex = 80
        Me.Label4.Text = "Number of decimal places to display:"
        '
        'btnCreateUserSettingsTemplate
        '
        Me.btnCreateUserSettingsTemplate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCreateUserSettingsTemplate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnCreateUserSettingsTemplate.Location = New System.Drawing.Point(95, 1183)
        Me.btnCreateUserSettingsTemplate.Name = "btnCreateUserSettingsTemplate"
        Me.btnCreateUserSettingsTemplate.Size = New System.Drawing.Size(226, 21)
        Me.btnCreateUserSettingsTemplate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnCreateUserSettingsTemplate.TabIndex = 64
        Me.btnCreateUserSettingsTemplate.Text = "Create User Settings Template"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(30, 1130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(394, 50)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = "Admin: This utility will use your current GalriNex settings to create a template " & _
            "FLUSER.INI file, for the purposes of forcing settings to your users when they ru" & _
            "n the GalriNex user setup (USER32.EXE)."
        '
        'PanelEx27
        '
        Me.PanelEx27.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx27.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx27.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx27.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx27.Location = New System.Drawing.Point(8, 1077)
        Me.PanelEx27.Name = "PanelEx27"
        Me.PanelEx27.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx27.Size = New System.Drawing.Size(444, 24)
        '
        '
        '
        Me.PanelEx27.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx27.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx27.Style.CornerDiameter = 4
        Me.PanelEx27.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx27.Style.GradientAngle = 90
        Me.PanelEx27.TabIndex = 62
        Me.PanelEx27.Text = "Create User Settings Template..."
        '
        'PanelEx4
        '
        Me.PanelEx4.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx4.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx4.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx4.Location = New System.Drawing.Point(8, 679)
        Me.PanelEx4.Name = "PanelEx4"
        Me.PanelEx4.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx4.Size = New System.Drawing.Size(444, 24)
        '
        '
        '
        Me.PanelEx4.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx4.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx4.Style.CornerDiameter = 4
        Me.PanelEx4.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx4.Style.GradientAngle = 90
        Me.PanelEx4.TabIndex = 61
        Me.PanelEx4.Text = "Measure settings..."
        '
        'PanelEx3
        '
        Me.PanelEx3.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx3.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx3.Location = New System.Drawing.Point(8, 479)
        Me.PanelEx3.Name = "PanelEx3"
        Me.PanelEx3.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx3.Size = New System.Drawing.Size(444, 24)
        '
        '
        '
        Me.PanelEx3.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx3.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx3.Style.CornerDiameter = 4
        Me.PanelEx3.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx3.Style.GradientAngle = 90
        Me.PanelEx3.TabIndex = 60
        Me.PanelEx3.Text = "Right-Click Action..."
        '
        'PanelEx2
        '
        Me.PanelEx2.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx2.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx2.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PanelEx2.Size = New System.Drawing.Size(530, 53)
        '
        '
        '
        Me.PanelEx2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx2.Style.GradientAngle = 90
        Me.PanelEx2.TabIndex = 59
        Me.PanelEx2.Text = "Set the General Options..."
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx1.Location = New System.Drawing.Point(8, 335)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx1.Size = New System.Drawing.Size(444, 24)
        '
        '
        '
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.CornerDiameter = 4
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 58
        Me.PanelEx1.Text = "Instant Response Settings..."
        '
        'Label44
        '
        Me.Label44.ForeColor = System.Drawing.Color.SteelBlue
        Me.Label44.Location = New System.Drawing.Point(52, 422)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(356, 28)
        Me.Label44.TabIndex = 57
        Me.Label44.Text = "Note: When GalriNex is in Standby mode, it is not taking a license from the serve" & _
            "r on a network version."
        '
        'chkStandyEnabled
        '
        '
        '
        '
        Me.chkStandyEnabled.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkStandyEnabled.Location = New System.Drawing.Point(30, 396)
        Me.chkStandyEnabled.Name = "chkStandyEnabled"
        Me.chkStandyEnabled.Size = New System.Drawing.Size(203, 16)
        Me.chkStandyEnabled.TabIndex = 56
        Me.chkStandyEnabled.Text = "Enable Standby Mode"
        '
        'chkAutoRunEnabled
        '
        '
        '
        '
        Me.chkAutoRunEnabled.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkAutoRunEnabled.Location = New System.Drawing.Point(30, 368)
        Me.chkAutoRunEnabled.Name = "chkAutoRunEnabled"
        Me.chkAutoRunEnabled.Size = New System.Drawing.Size(200, 16)
        Me.chkAutoRunEnabled.TabIndex = 55
        Me.chkAutoRunEnabled.Text = "Enable Auto-Run Feature"
        '
        'grpRightClickAction
        '
        Me.grpRightClickAction.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.grpRightClickAction.CanvasColor = System.Drawing.Color.Transparent
        Me.grpRightClickAction.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.grpRightClickAction.Controls.Add(Me.btnConfigureRightClick)
        Me.grpRightClickAction.Controls.Add(Me.cboRightClick)
        Me.grpRightClickAction.Controls.Add(Me.chkRightClickMenu)
        Me.grpRightClickAction.Controls.Add(Me.chkRightClickCmd)
        Me.grpRightClickAction.Controls.Add(Me.chkRightClickNone)
        Me.grpRightClickAction.DisabledBackColor = System.Drawing.Color.Empty
        Me.grpRightClickAction.DrawTitleBox = False
        Me.grpRightClickAction.Location = New System.Drawing.Point(20, 522)
        Me.grpRightClickAction.Name = "grpRightClickAction"
        Me.grpRightClickAction.Size = New System.Drawing.Size(416, 117)
        '
        '
        '
        Me.grpRightClickAction.Style.BackColor = System.Drawing.Color.Transparent
        Me.grpRightClickAction.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.grpRightClickAction.Style.BackColorGradientAngle = 90
        Me.grpRightClickAction.Style.BorderBottomWidth = 1
        Me.grpRightClickAction.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.grpRightClickAction.Style.BorderLeftWidth = 1
        Me.grpRightClickAction.Style.BorderRightWidth = 1
        Me.grpRightClickAction.Style.BorderTopWidth = 1
        Me.grpRightClickAction.Style.CornerDiameter = 4
        Me.grpRightClickAction.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.grpRightClickAction.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.grpRightClickAction.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.grpRightClickAction.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.grpRightClickAction.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.grpRightClickAction.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.grpRightClickAction.TabIndex = 53
        '
        'btnConfigureRightClick
        '
        Me.btnConfigureRightClick.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnConfigureRightClick.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnConfigureRightClick.Location = New System.Drawing.Point(128, 75)
        Me.btnConfigureRightClick.Name = "btnConfigureRightClick"
        Me.btnConfigureRightClick.Size = New System.Drawing.Size(84, 22)
        Me.btnConfigureRightClick.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnConfigureRightClick.TabIndex = 44
        Me.btnConfigureRightClick.Text = "Configure"
        '
        'cboRightClick
        '
        Me.cboRightClick.DisplayMember = "Text"
        Me.cboRightClick.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cboRightClick.Location = New System.Drawing.Point(144, 40)
        Me.cboRightClick.Name = "cboRightClick"
        Me.cboRightClick.Size = New System.Drawing.Size(228, 21)
        Me.cboRightClick.TabIndex = 43
        '
        'chkRightClickMenu
        '
        '
        '
        '
        Me.chkRightClickMenu.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkRightClickMenu.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.chkRightClickMenu.Location = New System.Drawing.Point(20, 76)
        Me.chkRightClickMenu.Name = "chkRightClickMenu"
        Me.chkRightClickMenu.Size = New System.Drawing.Size(92, 16)
        Me.chkRightClickMenu.TabIndex = 42
        Me.chkRightClickMenu.Text = "Pop-up Menu"
        '
        'chkRightClickCmd
        '
        '
        '
        '
        Me.chkRightClickCmd.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkRightClickCmd.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.chkRightClickCmd.Location = New System.Drawing.Point(20, 42)
        Me.chkRightClickCmd.Name = "chkRightClickCmd"
        Me.chkRightClickCmd.Size = New System.Drawing.Size(116, 16)
        Me.chkRightClickCmd.TabIndex = 41
        Me.chkRightClickCmd.Text = "Issue a Command:"
        '
        'chkRightClickNone
        '
        '
        '
        '
        Me.chkRightClickNone.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkRightClickNone.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.chkRightClickNone.Location = New System.Drawing.Point(20, 8)
        Me.chkRightClickNone.Name = "chkRightClickNone"
        Me.chkRightClickNone.Size = New System.Drawing.Size(116, 16)
        Me.chkRightClickNone.TabIndex = 40
        Me.chkRightClickNone.Text = "No Action"
        '
        'chkSaveLastDirectory
        '
        '
        '
        '
        Me.chkSaveLastDirectory.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSaveLastDirectory.Location = New System.Drawing.Point(30, 176)
        Me.chkSaveLastDirectory.Name = "chkSaveLastDirectory"
        Me.chkSaveLastDirectory.Size = New System.Drawing.Size(203, 16)
        Me.chkSaveLastDirectory.TabIndex = 51
        Me.chkSaveLastDirectory.Text = "Save Last Directory Used"
        '
        'chkDoNotAllowSecondInstance
        '
        '
        '
        '
        Me.chkDoNotAllowSecondInstance.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkDoNotAllowSecondInstance.Location = New System.Drawing.Point(30, 148)
        Me.chkDoNotAllowSecondInstance.Name = "chkDoNotAllowSecondInstance"
        Me.chkDoNotAllowSecondInstance.Size = New System.Drawing.Size(203, 16)
        Me.chkDoNotAllowSecondInstance.TabIndex = 50
        Me.chkDoNotAllowSecondInstance.Text = "Do not Allow a Second Instance"
        '
        'chkOpenInNewWindow
        '
        '
        '
        '
        Me.chkOpenInNewWindow.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkOpenInNewWindow.Location = New System.Drawing.Point(30, 120)
        Me.chkOpenInNewWindow.Name = "chkOpenInNewWindow"
        Me.chkOpenInNewWindow.Size = New System.Drawing.Size(203, 16)
        Me.chkOpenInNewWindow.TabIndex = 47
        Me.chkOpenInNewWindow.Text = "Open Files in New Window"
        '
        'GroupPanel6
        '
        Me.GroupPanel6.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.GroupPanel6.CanvasColor = System.Drawing.Color.Transparent
        Me.GroupPanel6.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel6.Controls.Add(Me.txtDGNMultiplier)
        Me.GroupPanel6.Controls.Add(Me.Label19)
        Me.GroupPanel6.Controls.Add(Me.rdoDesignUnits)
        Me.GroupPanel6.Controls.Add(Me.rdoSubUnits)
        Me.GroupPanel6.Controls.Add(Me.rdoMasterUnits)
        Me.GroupPanel6.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel6.DrawTitleBox = False
        Me.GroupPanel6.Location = New System.Drawing.Point(30, 889)
        Me.GroupPanel6.Name = "GroupPanel6"
        Me.GroupPanel6.Size = New System.Drawing.Size(400, 96)
        '
        '
        '
        Me.GroupPanel6.Style.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel6.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.GroupPanel6.Style.BackColorGradientAngle = 90
        Me.GroupPanel6.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel6.Style.BorderBottomWidth = 1
        Me.GroupPanel6.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel6.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel6.Style.BorderLeftWidth = 1
        Me.GroupPanel6.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel6.Style.BorderRightWidth = 1
        Me.GroupPanel6.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel6.Style.BorderTopWidth = 1
        Me.GroupPanel6.Style.CornerDiameter = 4
        Me.GroupPanel6.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel6.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel6.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.GroupPanel6.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel6.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel6.TabIndex = 41
        Me.GroupPanel6.Text = "Measure Command Units (DGN Format)"
        '
        'txtDGNMultiplier
        '
        '
        '
        '
        Me.txtDGNMultiplier.Border.Class = "TextBoxBorder"
        Me.txtDGNMultiplier.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtDGNMultiplier.Location = New System.Drawing.Point(241, 46)
        Me.txtDGNMultiplier.Name = "txtDGNMultiplier"
        Me.txtDGNMultiplier.Size = New System.Drawing.Size(52, 20)
        Me.txtDGNMultiplier.TabIndex = 45
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(182, 48)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(51, 13)
        Me.Label19.TabIndex = 44
        Me.Label19.Text = "Multiplier:"
        '
        'rdoDesignUnits
        '
        '
        '
        '
        Me.rdoDesignUnits.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoDesignUnits.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoDesignUnits.Location = New System.Drawing.Point(176, 16)
        Me.rdoDesignUnits.Name = "rdoDesignUnits"
        Me.rdoDesignUnits.Size = New System.Drawing.Size(116, 16)
        Me.rdoDesignUnits.TabIndex = 42
        Me.rdoDesignUnits.Text = "Design Units"
        '
        'rdoSubUnits
        '
        '
        '
        '
        Me.rdoSubUnits.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoSubUnits.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoSubUnits.Location = New System.Drawing.Point(20, 48)
        Me.rdoSubUnits.Name = "rdoSubUnits"
        Me.rdoSubUnits.Size = New System.Drawing.Size(116, 16)
        Me.rdoSubUnits.TabIndex = 40
        Me.rdoSubUnits.Text = "Sub Units"
        '
        'rdoMasterUnits
        '
        '
        '
        '
        Me.rdoMasterUnits.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoMasterUnits.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoMasterUnits.Location = New System.Drawing.Point(20, 16)
        Me.rdoMasterUnits.Name = "rdoMasterUnits"
        Me.rdoMasterUnits.Size = New System.Drawing.Size(116, 16)
        Me.rdoMasterUnits.TabIndex = 39
        Me.rdoMasterUnits.Text = "Master Units"
        '
        'GroupPanel5
        '
        Me.GroupPanel5.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.GroupPanel5.CanvasColor = System.Drawing.Color.Transparent
        Me.GroupPanel5.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel5.Controls.Add(Me.txtMultiplier)
        Me.GroupPanel5.Controls.Add(Me.Label18)
        Me.GroupPanel5.Controls.Add(Me.rdoMeters)
        Me.GroupPanel5.Controls.Add(Me.rdoCentimeters)
        Me.GroupPanel5.Controls.Add(Me.rdoUserUnits)
        Me.GroupPanel5.Controls.Add(Me.rdoFeet)
        Me.GroupPanel5.Controls.Add(Me.rdoInches)
        Me.GroupPanel5.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel5.DrawTitleBox = False
        Me.GroupPanel5.Location = New System.Drawing.Point(30, 721)
        Me.GroupPanel5.Name = "GroupPanel5"
        Me.GroupPanel5.Size = New System.Drawing.Size(400, 148)
        '
        '
        '
        Me.GroupPanel5.Style.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel5.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.GroupPanel5.Style.BackColorGradientAngle = 90
        Me.GroupPanel5.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel5.Style.BorderBottomWidth = 1
        Me.GroupPanel5.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel5.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel5.Style.BorderLeftWidth = 1
        Me.GroupPanel5.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel5.Style.BorderRightWidth = 1
        Me.GroupPanel5.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel5.Style.BorderTopWidth = 1
        Me.GroupPanel5.Style.CornerDiameter = 4
        Me.GroupPanel5.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel5.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel5.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.GroupPanel5.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel5.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel5.TabIndex = 40
        Me.GroupPanel5.Text = "Measure Command Units (Most Formats)"
        '
        'txtMultiplier
        '
        '
        '
        '
        Me.txtMultiplier.Border.Class = "TextBoxBorder"
        Me.txtMultiplier.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtMultiplier.Location = New System.Drawing.Point(225, 78)
        Me.txtMultiplier.Name = "txtMultiplier"
        Me.txtMultiplier.Size = New System.Drawing.Size(52, 20)
        Me.txtMultiplier.TabIndex = 45
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(166, 80)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(51, 13)
        Me.Label18.TabIndex = 44
        Me.Label18.Text = "Multiplier:"
        '
        'rdoMeters
        '
        '
        '
        '
        Me.rdoMeters.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoMeters.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoMeters.Location = New System.Drawing.Point(196, 43)
        Me.rdoMeters.Name = "rdoMeters"
        Me.rdoMeters.Size = New System.Drawing.Size(116, 16)
        Me.rdoMeters.TabIndex = 43
        Me.rdoMeters.Text = "Meters"
        '
        'rdoCentimeters
        '
        '
        '
        '
        Me.rdoCentimeters.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoCentimeters.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoCentimeters.Location = New System.Drawing.Point(196, 16)
        Me.rdoCentimeters.Name = "rdoCentimeters"
        Me.rdoCentimeters.Size = New System.Drawing.Size(116, 16)
        Me.rdoCentimeters.TabIndex = 42
        Me.rdoCentimeters.Text = "Centimeters"
        '
        'rdoUserUnits
        '
        '
        '
        '
        Me.rdoUserUnits.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoUserUnits.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoUserUnits.Location = New System.Drawing.Point(67, 78)
        Me.rdoUserUnits.Name = "rdoUserUnits"
        Me.rdoUserUnits.Size = New System.Drawing.Size(84, 16)
        Me.rdoUserUnits.TabIndex = 41
        Me.rdoUserUnits.Text = "User Units"
        '
        'rdoFeet
        '
        '
        '
        '
        Me.rdoFeet.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoFeet.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoFeet.Location = New System.Drawing.Point(20, 44)
        Me.rdoFeet.Name = "rdoFeet"
        Me.rdoFeet.Size = New System.Drawing.Size(116, 16)
        Me.rdoFeet.TabIndex = 40
        Me.rdoFeet.Text = "Feet - Inches"
        '
        'rdoInches
        '
        '
        '
        '
        Me.rdoInches.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rdoInches.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoInches.Location = New System.Drawing.Point(20, 16)
        Me.rdoInches.Name = "rdoInches"
        Me.rdoInches.Size = New System.Drawing.Size(116, 16)
        Me.rdoInches.TabIndex = 39
        Me.rdoInches.Text = "Inches"
        '
        'GroupPanel4
        '
        Me.GroupPanel4.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.GroupPanel4.CanvasColor = System.Drawing.Color.Transparent
        Me.GroupPanel4.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.GroupPanel4.Controls.Add(Me.slPickBox)
        Me.GroupPanel4.Controls.Add(Me.pnlPickBox)
        Me.GroupPanel4.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel4.DrawTitleBox = False
        Me.GroupPanel4.Location = New System.Drawing.Point(30, 208)
        Me.GroupPanel4.Name = "GroupPanel4"
        Me.GroupPanel4.Size = New System.Drawing.Size(286, 96)
        '
        '
        '
        Me.GroupPanel4.Style.BackColor = System.Drawing.Color.Transparent
        Me.GroupPanel4.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.GroupPanel4.Style.BackColorGradientAngle = 90
        Me.GroupPanel4.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel4.Style.BorderBottomWidth = 1
        Me.GroupPanel4.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel4.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel4.Style.BorderLeftWidth = 1
        Me.GroupPanel4.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel4.Style.BorderRightWidth = 1
        Me.GroupPanel4.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel4.Style.BorderTopWidth = 1
        Me.GroupPanel4.Style.CornerDiameter = 4
        Me.GroupPanel4.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel4.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel4.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.GroupPanel4.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel4.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel4.TabIndex = 39
        Me.GroupPanel4.Text = "Selection Box Size"
        '
        'slPickBox
        '
        Me.slPickBox.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.slPickBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.slPickBox.LabelVisible = False
        Me.slPickBox.Location = New System.Drawing.Point(27, 25)
        Me.slPickBox.Maximum = 15
        Me.slPickBox.Minimum = 1
        Me.slPickBox.Name = "slPickBox"
        Me.slPickBox.Size = New System.Drawing.Size(138, 23)
        Me.slPickBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.slPickBox.TabIndex = 59
        Me.slPickBox.Text = "slPickBox"
        Me.slPickBox.Value = 0
        '
        'pnlPickBox
        '
        Me.pnlPickBox.BackColor = System.Drawing.Color.Black
        Me.pnlPickBox.Location = New System.Drawing.Point(196, 4)
        Me.pnlPickBox.Name = "pnlPickBox"
        Me.pnlPickBox.Size = New System.Drawing.Size(72, 64)
        Me.pnlPickBox.TabIndex = 1
        '
        'chkUseDynamicPan
        '
        '
        '
        '
        Me.chkUseDynamicPan.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUseDynamicPan.Location = New System.Drawing.Point(30, 92)
        Me.chkUseDynamicPan.Name = "chkUseDynamicPan"
        Me.chkUseDynamicPan.Size = New System.Drawing.Size(200, 16)
        Me.chkUseDynamicPan.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkUseDynamicPan.TabIndex = 38
        Me.chkUseDynamicPan.Text = "Use Dynamic Pan"
        '
        'tbGeneral
        '
        Me.tbGeneral.AttachedControl = Me.SuperTabControlPanel1
        Me.tbGeneral.GlobalItem = False
        Me.tbGeneral.Name = "tbGeneral"
        Me.tbGeneral.Text = "General"
        Me.tbGeneral.Tooltip = "General"
        '
        'SuperTabControlPanel4
        '
        Me.SuperTabControlPanel4.AutoScroll = True
        Me.SuperTabControlPanel4.Controls.Add(Me.pnlAccuracy)
        Me.SuperTabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel4.Location = New System.Drawing.Point(117, 0)
        Me.SuperTabControlPanel4.Name = "SuperTabControlPanel4"
        Me.SuperTabControlPanel4.Size = New System.Drawing.Size(569, 825)
        Me.SuperTabControlPanel4.TabIndex = 0
        Me.SuperTabControlPanel4.TabItem = Me.tbAccuracy
        Me.SuperTabControlPanel4.Visible = False
        '
        'pnlAccuracy
        '
        Me.pnlAccuracy.BackColor = System.Drawing.Color.White
        Me.pnlAccuracy.Controls.Add(Me.chkDisplayCADLineWeights)
        Me.pnlAccuracy.Controls.Add(Me.PanelEx18)
        Me.pnlAccuracy.Controls.Add(Me.PanelEx17)
        Me.pnlAccuracy.Controls.Add(Me.PanelEx16)
        Me.pnlAccuracy.Controls.Add(Me.PanelEx15)
        Me.pnlAccuracy.Controls.Add(Me.chkPromptForMissingFiles)
        Me.pnlAccuracy.Controls.Add(Me.btnRemoveXrefPath)
        Me.pnlAccuracy.Controls.Add(Me.lstXrefPath)
        Me.pnlAccuracy.Controls.Add(Me.btnRemoveFontPath)
        Me.pnlAccuracy.Controls.Add(Me.lstFontPath)
        Me.pnlAccuracy.Controls.Add(Me.btnXrefPath)
        Me.pnlAccuracy.Controls.Add(Me.Label30)
        Me.pnlAccuracy.Controls.Add(Me.chkDisplayXrefs)
        Me.pnlAccuracy.Controls.Add(Me.chkDisplayAllAttributes)
        Me.pnlAccuracy.Controls.Add(Me.chkDisplayFills)
        Me.pnlAccuracy.Controls.Add(Me.chkUseLineTypes)
        Me.pnlAccuracy.Controls.Add(Me.Label28)
        Me.pnlAccuracy.Controls.Add(Me.btnDGNFontLibrary)
        Me.pnlAccuracy.Controls.Add(Me.txtFontLibrary)
        Me.pnlAccuracy.Controls.Add(Me.Label27)
        Me.pnlAccuracy.Controls.Add(Me.btnCadFontPath)
        Me.pnlAccuracy.Controls.Add(Me.Label26)
        Me.pnlAccuracy.Controls.Add(Me.chkUseCadFonts)
        Me.pnlAccuracy.Controls.Add(Me.cboDefaultfont)
        Me.pnlAccuracy.Controls.Add(Me.Label24)
        Me.pnlAccuracy.Controls.Add(Me.txtMaxSpline)
        Me.pnlAccuracy.Controls.Add(Me.Label23)
        Me.pnlAccuracy.Controls.Add(Me.txtMaxHatch)
        Me.pnlAccuracy.Controls.Add(Me.Label22)
        Me.pnlAccuracy.Controls.Add(Me.txtMaxSegments)
        Me.pnlAccuracy.Controls.Add(Me.Label15)
        Me.pnlAccuracy.Controls.Add(Me.txtCircleSmoothness)
        Me.pnlAccuracy.Location = New System.Drawing.Point(0, 0)
        Me.pnlAccuracy.Name = "pnlAccuracy"
        Me.pnlAccuracy.Size = New System.Drawing.Size(530, 794)
        Me.pnlAccuracy.TabIndex = 17
        '
        'PanelEx18
        '
        Me.PanelEx18.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx18.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx18.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx18.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx18.Location = New System.Drawing.Point(8, 627)
        Me.PanelEx18.Name = "PanelEx18"
        Me.PanelEx18.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx18.Size = New System.Drawing.Size(444, 24)
        '
        '
        '
        Me.PanelEx18.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx18.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx18.Style.CornerDiameter = 4
        Me.PanelEx18.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx18.Style.GradientAngle = 90
        Me.PanelEx18.TabIndex = 75
        Me.PanelEx18.Text = "Rendering..."
        '
        'PanelEx17
        '
        Me.PanelEx17.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx17.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx17.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx17.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx17.Location = New System.Drawing.Point(8, 354)
        Me.PanelEx17.Name = "PanelEx17"
        Me.PanelEx17.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx17.Size = New System.Drawing.Size(444, 24)
        '
        '
        '
        Me.PanelEx17.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx17.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx17.Style.CornerDiameter = 4
        Me.PanelEx17.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx17.Style.GradientAngle = 90
        Me.PanelEx17.TabIndex = 74
        Me.PanelEx17.Text = "Fonts..."
        '
        'PanelEx16
        '
        Me.PanelEx16.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx16.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx16.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx16.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx16.Location = New System.Drawing.Point(8, 72)
        Me.PanelEx16.Name = "PanelEx16"
        Me.PanelEx16.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx16.Size = New System.Drawing.Size(444, 24)
        '
        '
        '
        Me.PanelEx16.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx16.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
    End Sub

End Class
