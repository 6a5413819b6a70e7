Partial Class MainForm
    Inherits DevComponents.DotNetBar.Office2007Form
#Region "Designer Code"

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.Ilist_Buttons = New System.Windows.Forms.ImageList(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FilesPanelMenu = New System.Windows.Forms.ContextMenu
        Me.tmrStartupDelay = New System.Windows.Forms.Timer(Me.components)
        Me.tmrProcedureDelay = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite
        Me.DockSite9 = New DevComponents.DotNetBar.DockSite
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite
        Me.barNavigation = New DevComponents.DotNetBar.Bar
        Me.PanelDockContainer_Files = New DevComponents.DotNetBar.PanelDockContainer
        Me.PanelDockContainer_LastViewed = New DevComponents.DotNetBar.PanelDockContainer
        Me.PanelDockContainer_Groups = New DevComponents.DotNetBar.PanelDockContainer
        Me.PanelDockContainer_Preview = New DevComponents.DotNetBar.PanelDockContainer
        Me.PanelDockContainer_Views = New DevComponents.DotNetBar.PanelDockContainer
        Me.PanelDockContainer_Layers = New DevComponents.DotNetBar.PanelDockContainer
        Me.tbFiles = New DevComponents.DotNetBar.DockContainerItem
        Me.tbLastViewed = New DevComponents.DotNetBar.DockContainerItem
        Me.tbGroups = New DevComponents.DotNetBar.DockContainerItem
        Me.tbPreview = New DevComponents.DotNetBar.DockContainerItem
        Me.tbViews = New DevComponents.DotNetBar.DockContainerItem
        Me.tbLayers = New DevComponents.DotNetBar.DockContainerItem
        Me.Bar1 = New DevComponents.DotNetBar.Bar
        Me.PanelDockContainer_OverLook = New DevComponents.DotNetBar.PanelDockContainer
        Me.tbOverLook = New DevComponents.DotNetBar.DockContainerItem
        Me.DockSite2 = New DevComponents.DotNetBar.DockSite
        Me.Bar2 = New DevComponents.DotNetBar.Bar
        Me.PanelDockContainer_RedlineEntities = New DevComponents.DotNetBar.PanelDockContainer
        Me.PanelDockContainer_Symbols = New DevComponents.DotNetBar.PanelDockContainer
        Me.tbRedlineEntities = New DevComponents.DotNetBar.DockContainerItem
        Me.tbSymbols = New DevComponents.DotNetBar.DockContainerItem
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite
        Me.MainMenu = New DevComponents.DotNetBar.Bar
        Me.mFile = New DevComponents.DotNetBar.ButtonItem
        Me.mEdit = New DevComponents.DotNetBar.ButtonItem
        Me.mDisplay = New DevComponents.DotNetBar.ButtonItem
        Me.mRedline = New DevComponents.DotNetBar.ButtonItem
        Me.mRedlineEdit = New DevComponents.DotNetBar.ButtonItem
        Me.mLinks = New DevComponents.DotNetBar.ButtonItem
        Me.mInfo = New DevComponents.DotNetBar.ButtonItem
        Me.mOptions = New DevComponents.DotNetBar.ButtonItem
        Me.mWindow = New DevComponents.DotNetBar.ButtonItem
        Me.mHelp = New DevComponents.DotNetBar.ButtonItem
        Me.mTest = New DevComponents.DotNetBar.ButtonItem
        Me.FunctionBar = New DevComponents.DotNetBar.Bar
        Me.LinkBar = New DevComponents.DotNetBar.Bar
        Me.RedEntity = New DevComponents.DotNetBar.Bar
        Me.ID_RE_LineStyle = New DevComponents.DotNetBar.ComboBoxItem
        Me.ID_RE_FontStyle = New DevComponents.DotNetBar.ComboBoxItem
        Me.ID_RE_Scale = New DevComponents.DotNetBar.TextBoxItem
        Me.ID_RE_TextHeight = New DevComponents.DotNetBar.TextBoxItem
        Me.ID_RE_Rotation = New DevComponents.DotNetBar.ComboBoxItem
        Me.ID_RE_LineWidth = New DevComponents.DotNetBar.ComboBoxItem
        Me.ID_RE_Color = New DevComponents.DotNetBar.ComboBoxItem
        Me.ID_RE_Layer = New DevComponents.DotNetBar.ComboBoxItem
        Me.ID_RE_FillType = New DevComponents.DotNetBar.ComboBoxItem
        Me.RedlineBar = New DevComponents.DotNetBar.Bar
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.StatusBar1 = New DevComponents.DotNetBar.Bar
        Me.DockSite1.SuspendLayout()
        CType(Me.barNavigation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.barNavigation.SuspendLayout()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Bar1.SuspendLayout()
        Me.DockSite2.SuspendLayout()
        CType(Me.Bar2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Bar2.SuspendLayout()
        Me.DockSite7.SuspendLayout()
        CType(Me.MainMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FunctionBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LinkBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RedEntity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RedlineBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Ilist_Buttons
        '
        Me.Ilist_Buttons.ImageStream = CType(resources.GetObject("Ilist_Buttons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Ilist_Buttons.TransparentColor = System.Drawing.Color.White
        Me.Ilist_Buttons.Images.SetKeyName(0, "")
        Me.Ilist_Buttons.Images.SetKeyName(1, "")
        Me.Ilist_Buttons.Images.SetKeyName(2, "")
        Me.Ilist_Buttons.Images.SetKeyName(3, "")
        Me.Ilist_Buttons.Images.SetKeyName(4, "")
        Me.Ilist_Buttons.Images.SetKeyName(5, "")
        Me.Ilist_Buttons.Images.SetKeyName(6, "")
        Me.Ilist_Buttons.Images.SetKeyName(7, "")
        Me.Ilist_Buttons.Images.SetKeyName(8, "")
        Me.Ilist_Buttons.Images.SetKeyName(9, "")
        Me.Ilist_Buttons.Images.SetKeyName(10, "")
        Me.Ilist_Buttons.Images.SetKeyName(11, "")
        Me.Ilist_Buttons.Images.SetKeyName(12, "")
        Me.Ilist_Buttons.Images.SetKeyName(13, "")
        Me.Ilist_Buttons.Images.SetKeyName(14, "")
        Me.Ilist_Buttons.Images.SetKeyName(15, "")
        Me.Ilist_Buttons.Images.SetKeyName(16, "")
        Me.Ilist_Buttons.Images.SetKeyName(17, "")
        Me.Ilist_Buttons.Images.SetKeyName(18, "")
        Me.Ilist_Buttons.Images.SetKeyName(19, "")
        Me.Ilist_Buttons.Images.SetKeyName(20, "")
        Me.Ilist_Buttons.Images.SetKeyName(21, "")
        Me.Ilist_Buttons.Images.SetKeyName(22, "")
        Me.Ilist_Buttons.Images.SetKeyName(23, "")
        Me.Ilist_Buttons.Images.SetKeyName(24, "")
        Me.Ilist_Buttons.Images.SetKeyName(25, "")
        Me.Ilist_Buttons.Images.SetKeyName(26, "")
        Me.Ilist_Buttons.Images.SetKeyName(27, "")
        Me.Ilist_Buttons.Images.SetKeyName(28, "")
        Me.Ilist_Buttons.Images.SetKeyName(29, "")
        Me.Ilist_Buttons.Images.SetKeyName(30, "")
        Me.Ilist_Buttons.Images.SetKeyName(31, "")
        Me.Ilist_Buttons.Images.SetKeyName(32, "")
        Me.Ilist_Buttons.Images.SetKeyName(33, "")
        Me.Ilist_Buttons.Images.SetKeyName(34, "")
        Me.Ilist_Buttons.Images.SetKeyName(35, "")
        Me.Ilist_Buttons.Images.SetKeyName(36, "")
        Me.Ilist_Buttons.Images.SetKeyName(37, "")
        Me.Ilist_Buttons.Images.SetKeyName(38, "")
        Me.Ilist_Buttons.Images.SetKeyName(39, "")
        Me.Ilist_Buttons.Images.SetKeyName(40, "")
        Me.Ilist_Buttons.Images.SetKeyName(41, "")
        Me.Ilist_Buttons.Images.SetKeyName(42, "")
        Me.Ilist_Buttons.Images.SetKeyName(43, "")
        Me.Ilist_Buttons.Images.SetKeyName(44, "")
        Me.Ilist_Buttons.Images.SetKeyName(45, "")
        Me.Ilist_Buttons.Images.SetKeyName(46, "")
        Me.Ilist_Buttons.Images.SetKeyName(47, "")
        Me.Ilist_Buttons.Images.SetKeyName(48, "")
        Me.Ilist_Buttons.Images.SetKeyName(49, "")
        Me.Ilist_Buttons.Images.SetKeyName(50, "")
        Me.Ilist_Buttons.Images.SetKeyName(51, "")
        Me.Ilist_Buttons.Images.SetKeyName(52, "")
        Me.Ilist_Buttons.Images.SetKeyName(53, "")
        Me.Ilist_Buttons.Images.SetKeyName(54, "")
        Me.Ilist_Buttons.Images.SetKeyName(55, "")
        Me.Ilist_Buttons.Images.SetKeyName(56, "")
        Me.Ilist_Buttons.Images.SetKeyName(57, "")
        Me.Ilist_Buttons.Images.SetKeyName(58, "")
        Me.Ilist_Buttons.Images.SetKeyName(59, "")
        Me.Ilist_Buttons.Images.SetKeyName(60, "")
        Me.Ilist_Buttons.Images.SetKeyName(61, "")
        Me.Ilist_Buttons.Images.SetKeyName(62, "")
        Me.Ilist_Buttons.Images.SetKeyName(63, "")
        Me.Ilist_Buttons.Images.SetKeyName(64, "")
        Me.Ilist_Buttons.Images.SetKeyName(65, "")
        Me.Ilist_Buttons.Images.SetKeyName(66, "")
        Me.Ilist_Buttons.Images.SetKeyName(67, "")
        Me.Ilist_Buttons.Images.SetKeyName(68, "")
        Me.Ilist_Buttons.Images.SetKeyName(69, "")
        Me.Ilist_Buttons.Images.SetKeyName(70, "")
        Me.Ilist_Buttons.Images.SetKeyName(71, "")
        Me.Ilist_Buttons.Images.SetKeyName(72, "")
        Me.Ilist_Buttons.Images.SetKeyName(73, "")
        Me.Ilist_Buttons.Images.SetKeyName(74, "")
        Me.Ilist_Buttons.Images.SetKeyName(75, "")
        Me.Ilist_Buttons.Images.SetKeyName(76, "")
        Me.Ilist_Buttons.Images.SetKeyName(77, "")
        Me.Ilist_Buttons.Images.SetKeyName(78, "")
        Me.Ilist_Buttons.Images.SetKeyName(79, "")
        Me.Ilist_Buttons.Images.SetKeyName(80, "")
        Me.Ilist_Buttons.Images.SetKeyName(81, "")
        Me.Ilist_Buttons.Images.SetKeyName(82, "")
        Me.Ilist_Buttons.Images.SetKeyName(83, "")
        Me.Ilist_Buttons.Images.SetKeyName(84, "")
        Me.Ilist_Buttons.Images.SetKeyName(85, "")
        Me.Ilist_Buttons.Images.SetKeyName(86, "")
        Me.Ilist_Buttons.Images.SetKeyName(87, "")
        Me.Ilist_Buttons.Images.SetKeyName(88, "")
        Me.Ilist_Buttons.Images.SetKeyName(89, "")
        Me.Ilist_Buttons.Images.SetKeyName(90, "")
        Me.Ilist_Buttons.Images.SetKeyName(91, "")
        Me.Ilist_Buttons.Images.SetKeyName(92, "")
        Me.Ilist_Buttons.Images.SetKeyName(93, "")
        Me.Ilist_Buttons.Images.SetKeyName(94, "")
        Me.Ilist_Buttons.Images.SetKeyName(95, "")
        Me.Ilist_Buttons.Images.SetKeyName(96, "")
        Me.Ilist_Buttons.Images.SetKeyName(97, "")
        Me.Ilist_Buttons.Images.SetKeyName(98, "")
        Me.Ilist_Buttons.Images.SetKeyName(99, "")
        Me.Ilist_Buttons.Images.SetKeyName(100, "")
        Me.Ilist_Buttons.Images.SetKeyName(101, "")
        Me.Ilist_Buttons.Images.SetKeyName(102, "")
        Me.Ilist_Buttons.Images.SetKeyName(103, "")
        Me.Ilist_Buttons.Images.SetKeyName(104, "")
        Me.Ilist_Buttons.Images.SetKeyName(105, "")
        Me.Ilist_Buttons.Images.SetKeyName(106, "")
        Me.Ilist_Buttons.Images.SetKeyName(107, "")
        Me.Ilist_Buttons.Images.SetKeyName(108, "")
        Me.Ilist_Buttons.Images.SetKeyName(109, "")
        Me.Ilist_Buttons.Images.SetKeyName(110, "")
        Me.Ilist_Buttons.Images.SetKeyName(111, "")
        Me.Ilist_Buttons.Images.SetKeyName(112, "")
        Me.Ilist_Buttons.Images.SetKeyName(113, "")
        Me.Ilist_Buttons.Images.SetKeyName(114, "Acorn special icon-16x16.png")
        Me.Ilist_Buttons.Images.SetKeyName(115, "help.png")
        Me.Ilist_Buttons.Images.SetKeyName(116, "tile_vertical_windows.png")
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "GalriNex in Standby Mode"
        '
        'tmrStartupDelay
        '
        Me.tmrStartupDelay.Interval = 40
        '
        'tmrProcedureDelay
        '
        Me.tmrProcedureDelay.Interval = 120
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        '
        'DotNetBarManager1
        '
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlY)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.DotNetBarManager1.BottomDockSite = Me.DockSite4
        Me.DotNetBarManager1.EnableFullSizeDock = False
        Me.DotNetBarManager1.FillDockSite = Me.DockSite9
        Me.DotNetBarManager1.Images = Me.Ilist_Buttons
        Me.DotNetBarManager1.LeftDockSite = Me.DockSite1
        Me.DotNetBarManager1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.DotNetBarManager1.ParentForm = Me
        Me.DotNetBarManager1.RightDockSite = Me.DockSite2
        Me.DotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DotNetBarManager1.ToolbarBottomDockSite = Me.DockSite8
        Me.DotNetBarManager1.ToolbarLeftDockSite = Me.DockSite5
        Me.DotNetBarManager1.ToolbarRightDockSite = Me.DockSite6
        Me.DotNetBarManager1.ToolbarTopDockSite = Me.DockSite7
        Me.DotNetBarManager1.TopDockSite = Me.DockSite3
        Me.DotNetBarManager1.UseGlobalColorScheme = True
        '
        'DockSite4
        '
        Me.DockSite4.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite4.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite4.Location = New System.Drawing.Point(0, 722)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.Size = New System.Drawing.Size(1008, 0)
        Me.DockSite4.TabIndex = 4
        Me.DockSite4.TabStop = False
        '
        'DockSite9
        '
        Me.DockSite9.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockSite9.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite9.Location = New System.Drawing.Point(235, 77)
        Me.DockSite9.Name = "DockSite9"
        Me.DockSite9.Size = New System.Drawing.Size(556, 619)
        Me.DockSite9.TabIndex = 20
        Me.DockSite9.TabStop = False
        '
        'DockSite1
        '
        Me.DockSite1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite1.Controls.Add(Me.barNavigation)
        Me.DockSite1.Controls.Add(Me.Bar1)
        Me.DockSite1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite1.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.barNavigation, 232, 466), New DevComponents.DotNetBar.DocumentBarContainer(Me.Bar1, 232, 176)}, DevComponents.DotNetBar.eOrientation.Vertical)
        Me.DockSite1.Location = New System.Drawing.Point(0, 77)
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.Size = New System.Drawing.Size(235, 645)
        Me.DockSite1.TabIndex = 1
        Me.DockSite1.TabStop = False
        '
        'barNavigation
        '
        Me.barNavigation.AccessibleDescription = "DotNetBar Bar (barNavigation)"
        Me.barNavigation.AccessibleName = "DotNetBar Bar"
        Me.barNavigation.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.barNavigation.AutoSyncBarCaption = True
        Me.barNavigation.BarType = DevComponents.DotNetBar.eBarType.DockWindow
        Me.barNavigation.CanCustomize = False
        Me.barNavigation.CloseSingleTab = True
        Me.barNavigation.Controls.Add(Me.PanelDockContainer_Files)
        Me.barNavigation.Controls.Add(Me.PanelDockContainer_LastViewed)
        Me.barNavigation.Controls.Add(Me.PanelDockContainer_Groups)
        Me.barNavigation.Controls.Add(Me.PanelDockContainer_Preview)
        Me.barNavigation.Controls.Add(Me.PanelDockContainer_Views)
        Me.barNavigation.Controls.Add(Me.PanelDockContainer_Layers)
        Me.barNavigation.DockTabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Top
        Me.barNavigation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barNavigation.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Office2003
        Me.barNavigation.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tbFiles, Me.tbLastViewed, Me.tbGroups, Me.tbPreview, Me.tbViews, Me.tbLayers})
        Me.barNavigation.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.barNavigation.Location = New System.Drawing.Point(0, 0)
        Me.barNavigation.Name = "barNavigation"
        Me.barNavigation.SelectedDockTab = 0
        Me.barNavigation.Size = New System.Drawing.Size(232, 466)
        Me.barNavigation.Stretch = True
        Me.barNavigation.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.barNavigation.TabIndex = 0
        Me.barNavigation.TabNavigation = True
        Me.barNavigation.TabStop = False
        Me.barNavigation.Text = "Files"
        '
        'PanelDockContainer_Files
        '
        Me.PanelDockContainer_Files.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer_Files.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer_Files.Location = New System.Drawing.Point(28, 23)
        Me.PanelDockContainer_Files.Name = "PanelDockContainer_Files"
        Me.PanelDockContainer_Files.Size = New System.Drawing.Size(201, 440)
        Me.PanelDockContainer_Files.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer_Files.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDockContainer_Files.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDockContainer_Files.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer_Files.Style.GradientAngle = 90
        Me.PanelDockContainer_Files.TabIndex = 0
        '
        'PanelDockContainer_LastViewed
        '
        Me.PanelDockContainer_LastViewed.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer_LastViewed.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer_LastViewed.Location = New System.Drawing.Point(28, 23)
        Me.PanelDockContainer_LastViewed.Name = "PanelDockContainer_LastViewed"
        Me.PanelDockContainer_LastViewed.Size = New System.Drawing.Size(201, 440)
        Me.PanelDockContainer_LastViewed.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer_LastViewed.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDockContainer_LastViewed.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDockContainer_LastViewed.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer_LastViewed.Style.GradientAngle = 90
        Me.PanelDockContainer_LastViewed.TabIndex = 2
        '
        'PanelDockContainer_Groups
        '
        Me.PanelDockContainer_Groups.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer_Groups.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer_Groups.Location = New System.Drawing.Point(28, 23)
        Me.PanelDockContainer_Groups.Name = "PanelDockContainer_Groups"
        Me.PanelDockContainer_Groups.Size = New System.Drawing.Size(201, 440)
        Me.PanelDockContainer_Groups.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer_Groups.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDockContainer_Groups.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDockContainer_Groups.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer_Groups.Style.GradientAngle = 90
        Me.PanelDockContainer_Groups.TabIndex = 3
        '
        'PanelDockContainer_Preview
        '
        Me.PanelDockContainer_Preview.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer_Preview.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer_Preview.Location = New System.Drawing.Point(28, 23)
        Me.PanelDockContainer_Preview.Name = "PanelDockContainer_Preview"
        Me.PanelDockContainer_Preview.Size = New System.Drawing.Size(201, 440)
        Me.PanelDockContainer_Preview.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer_Preview.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDockContainer_Preview.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDockContainer_Preview.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer_Preview.Style.GradientAngle = 90
        Me.PanelDockContainer_Preview.TabIndex = 4
        '
        'PanelDockContainer_Views
        '
        Me.PanelDockContainer_Views.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer_Views.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer_Views.Location = New System.Drawing.Point(28, 23)
        Me.PanelDockContainer_Views.Name = "PanelDockContainer_Views"
        Me.PanelDockContainer_Views.Size = New System.Drawing.Size(201, 440)
        Me.PanelDockContainer_Views.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer_Views.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDockContainer_Views.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDockContainer_Views.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer_Views.Style.GradientAngle = 90
        Me.PanelDockContainer_Views.TabIndex = 5
        '
        'PanelDockContainer_Layers
        '
        Me.PanelDockContainer_Layers.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer_Layers.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer_Layers.Location = New System.Drawing.Point(28, 23)
        Me.PanelDockContainer_Layers.Name = "PanelDockContainer_Layers"
        Me.PanelDockContainer_Layers.Size = New System.Drawing.Size(201, 440)
        Me.PanelDockContainer_Layers.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer_Layers.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDockContainer_Layers.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDockContainer_Layers.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer_Layers.Style.GradientAngle = 90
        Me.PanelDockContainer_Layers.TabIndex = 6
        '
        'tbFiles
        '
        Me.tbFiles.CanClose = DevComponents.DotNetBar.eDockContainerClose.Yes
        Me.tbFiles.Control = Me.PanelDockContainer_Files
        Me.tbFiles.GlobalItem = True
        Me.tbFiles.GlobalName = "tbFiles"
        Me.tbFiles.Name = "tbFiles"
        Me.tbFiles.Text = "Files"
        '
        'tbLastViewed
        '
        Me.tbLastViewed.CanClose = DevComponents.DotNetBar.eDockContainerClose.Yes
        Me.tbLastViewed.Control = Me.PanelDockContainer_LastViewed
        Me.tbLastViewed.Name = "tbLastViewed"
        Me.tbLastViewed.Text = "Last Viewed"
        '
        'tbGroups
        '
        Me.tbGroups.CanClose = DevComponents.DotNetBar.eDockContainerClose.Yes
        Me.tbGroups.Control = Me.PanelDockContainer_Groups
        Me.tbGroups.Name = "tbGroups"
        Me.tbGroups.Text = "Groups"
        '
        'tbPreview
        '
        Me.tbPreview.CanClose = DevComponents.DotNetBar.eDockContainerClose.Yes
        Me.tbPreview.Control = Me.PanelDockContainer_Preview
        Me.tbPreview.Name = "tbPreview"
        Me.tbPreview.Text = "Preview"
        '
        'tbViews
        '
        Me.tbViews.CanClose = DevComponents.DotNetBar.eDockContainerClose.Yes
        Me.tbViews.Control = Me.PanelDockContainer_Views
        Me.tbViews.Name = "tbViews"
        Me.tbViews.Text = "Views"
        '
        'tbLayers
        '
        Me.tbLayers.CanClose = DevComponents.DotNetBar.eDockContainerClose.Yes
        Me.tbLayers.Control = Me.PanelDockContainer_Layers
        Me.tbLayers.Name = "tbLayers"
        Me.tbLayers.Text = "Layers"
        '
        'Bar1
        '
        Me.Bar1.AccessibleDescription = "DotNetBar Bar (Bar1)"
        Me.Bar1.AccessibleName = "DotNetBar Bar"
        Me.Bar1.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.Bar1.AutoSyncBarCaption = True
        Me.Bar1.CloseSingleTab = True
        Me.Bar1.Controls.Add(Me.PanelDockContainer_OverLook)
        Me.Bar1.DockTabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Top
        Me.Bar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar1.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Office2003
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tbOverLook})
        Me.Bar1.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.Bar1.Location = New System.Drawing.Point(0, 469)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(232, 176)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Bar1.TabIndex = 1
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "OverLook"
        '
        'PanelDockContainer_OverLook
        '
        Me.PanelDockContainer_OverLook.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer_OverLook.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer_OverLook.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer_OverLook.Name = "PanelDockContainer_OverLook"
        Me.PanelDockContainer_OverLook.Size = New System.Drawing.Size(226, 150)
        Me.PanelDockContainer_OverLook.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer_OverLook.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDockContainer_OverLook.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDockContainer_OverLook.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer_OverLook.Style.GradientAngle = 90
        Me.PanelDockContainer_OverLook.TabIndex = 12
        '
        'tbOverLook
        '
        Me.tbOverLook.CanClose = DevComponents.DotNetBar.eDockContainerClose.Yes
        Me.tbOverLook.Control = Me.PanelDockContainer_OverLook
        Me.tbOverLook.Name = "tbOverLook"
        Me.tbOverLook.Text = "OverLook"
        '
        'DockSite2
        '
        Me.DockSite2.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite2.Controls.Add(Me.Bar2)
        Me.DockSite2.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite2.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.Bar2, 214, 645)}, DevComponents.DotNetBar.eOrientation.Horizontal)
        Me.DockSite2.Location = New System.Drawing.Point(791, 77)
        Me.DockSite2.Name = "DockSite2"
        Me.DockSite2.Size = New System.Drawing.Size(217, 645)
        Me.DockSite2.TabIndex = 2
        Me.DockSite2.TabStop = False
        '
        'Bar2
        '
        Me.Bar2.AccessibleDescription = "DotNetBar Bar (Bar2)"
        Me.Bar2.AccessibleName = "DotNetBar Bar"
        Me.Bar2.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me.Bar2.AutoSyncBarCaption = True
        Me.Bar2.CanCustomize = False
        Me.Bar2.CloseSingleTab = True
        Me.Bar2.Controls.Add(Me.PanelDockContainer_RedlineEntities)
        Me.Bar2.Controls.Add(Me.PanelDockContainer_Symbols)
        Me.Bar2.DockTabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Bottom
        Me.Bar2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar2.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Office2003
        Me.Bar2.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tbRedlineEntities, Me.tbSymbols})
        Me.Bar2.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.Bar2.Location = New System.Drawing.Point(3, 0)
        Me.Bar2.Name = "Bar2"
        Me.Bar2.SelectedDockTab = 0
        Me.Bar2.Size = New System.Drawing.Size(214, 645)
        Me.Bar2.Stretch = True
        Me.Bar2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Bar2.TabIndex = 0
        Me.Bar2.TabStop = False
        Me.Bar2.Text = "Redline Entities"
        '
        'PanelDockContainer_RedlineEntities
        '
        Me.PanelDockContainer_RedlineEntities.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer_RedlineEntities.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer_RedlineEntities.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer_RedlineEntities.Name = "PanelDockContainer_RedlineEntities"
        Me.PanelDockContainer_RedlineEntities.Size = New System.Drawing.Size(183, 619)
        Me.PanelDockContainer_RedlineEntities.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer_RedlineEntities.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDockContainer_RedlineEntities.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDockContainer_RedlineEntities.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer_RedlineEntities.Style.GradientAngle = 90
        Me.PanelDockContainer_RedlineEntities.TabIndex = 8
        '
        'PanelDockContainer_Symbols
        '
        Me.PanelDockContainer_Symbols.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelDockContainer_Symbols.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelDockContainer_Symbols.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer_Symbols.Name = "PanelDockContainer_Symbols"
        Me.PanelDockContainer_Symbols.Size = New System.Drawing.Size(183, 619)
        Me.PanelDockContainer_Symbols.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer_Symbols.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelDockContainer_Symbols.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelDockContainer_Symbols.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer_Symbols.Style.GradientAngle = 90
        Me.PanelDockContainer_Symbols.TabIndex = 10
        '
        'tbRedlineEntities
        '
        Me.tbRedlineEntities.CanClose = DevComponents.DotNetBar.eDockContainerClose.Yes
        Me.tbRedlineEntities.Control = Me.PanelDockContainer_RedlineEntities
        Me.tbRedlineEntities.Name = "tbRedlineEntities"
        Me.tbRedlineEntities.Text = "Redline Entities"
        '
        'tbSymbols
        '
        Me.tbSymbols.CanClose = DevComponents.DotNetBar.eDockContainerClose.Yes
        Me.tbSymbols.Control = Me.PanelDockContainer_Symbols
        Me.tbSymbols.Name = "tbSymbols"
        Me.tbSymbols.Text = "Symbols"
        '
        'DockSite8
        '
        Me.DockSite8.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite8.Location = New System.Drawing.Point(0, 722)
        Me.DockSite8.Name = "DockSite8"
        Me.DockSite8.Size = New System.Drawing.Size(1008, 0)
        Me.DockSite8.TabIndex = 8
        Me.DockSite8.TabStop = False
        '
        'DockSite5
        '
        Me.DockSite5.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite5.Location = New System.Drawing.Point(0, 77)
        Me.DockSite5.Name = "DockSite5"
        Me.DockSite5.Size = New System.Drawing.Size(0, 645)
        Me.DockSite5.TabIndex = 5
        Me.DockSite5.TabStop = False
        '
        'DockSite6
        '
        Me.DockSite6.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite6.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite6.Location = New System.Drawing.Point(1008, 77)
        Me.DockSite6.Name = "DockSite6"
        Me.DockSite6.Size = New System.Drawing.Size(0, 645)
        Me.DockSite6.TabIndex = 6
        Me.DockSite6.TabStop = False
        '
        'DockSite7
        '
        Me.DockSite7.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite7.Controls.Add(Me.MainMenu)
        Me.DockSite7.Controls.Add(Me.FunctionBar)
        Me.DockSite7.Controls.Add(Me.LinkBar)
        Me.DockSite7.Controls.Add(Me.RedEntity)
        Me.DockSite7.Controls.Add(Me.RedlineBar)
        Me.DockSite7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite7.Location = New System.Drawing.Point(0, 0)
        Me.DockSite7.Name = "DockSite7"
        Me.DockSite7.Size = New System.Drawing.Size(1008, 77)
        Me.DockSite7.TabIndex = 7
        Me.DockSite7.TabStop = False
        '
        'MainMenu
        '
        Me.MainMenu.AccessibleDescription = "DotNetBar Bar (MainMenu)"
        Me.MainMenu.AccessibleName = "DotNetBar Bar"
        Me.MainMenu.AccessibleRole = System.Windows.Forms.AccessibleRole.MenuBar
        Me.MainMenu.BarType = DevComponents.DotNetBar.eBarType.MenuBar
        Me.MainMenu.CanCustomize = False
        Me.MainMenu.CanHide = True
        Me.MainMenu.CanMove = False
        Me.MainMenu.CanUndock = False
        Me.MainMenu.DockSide = DevComponents.DotNetBar.eDockSide.Top
        Me.MainMenu.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MainMenu.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mFile, Me.mEdit, Me.mDisplay, Me.mRedline, Me.mRedlineEdit, Me.mLinks, Me.mInfo, Me.mOptions, Me.mWindow, Me.mHelp, Me.mTest})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.MenuBar = True
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.SaveLayoutChanges = False
        Me.MainMenu.Size = New System.Drawing.Size(1008, 24)
        Me.MainMenu.Stretch = True
        Me.MainMenu.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MainMenu.TabIndex = 0
        Me.MainMenu.TabStop = False
        Me.MainMenu.Text = "MainMenu"
        '
        'mFile
        '
        Me.mFile.GlobalItem = False
        Me.mFile.Name = "mFile"
        Me.mFile.Text = "File"
        '
        'mEdit
        '
        Me.mEdit.GlobalItem = False
        Me.mEdit.Name = "mEdit"
        Me.mEdit.Text = "Edit"
        '
        'mDisplay
        '
        Me.mDisplay.GlobalItem = False
        Me.mDisplay.Name = "mDisplay"
        Me.mDisplay.Text = "Display"
        '
        'mRedline
        '
        Me.mRedline.GlobalItem = False
        Me.mRedline.Name = "mRedline"
        Me.mRedline.Text = "Redline"
        '
        'mRedlineEdit
        '
        Me.mRedlineEdit.GlobalItem = False
        Me.mRedlineEdit.Name = "mRedlineEdit"
        Me.mRedlineEdit.Text = "RedlineEdit"
        '
        'mLinks
        '
        Me.mLinks.GlobalItem = False
        Me.mLinks.Name = "mLinks"
        Me.mLinks.Text = "Links"
        '
        'mInfo
        '
        Me.mInfo.GlobalItem = False
        Me.mInfo.Name = "mInfo"
        Me.mInfo.Text = "Info"
        '
        'mOptions
        '
        Me.mOptions.GlobalItem = False
        Me.mOptions.Name = "mOptions"
        Me.mOptions.Text = "Options"
        '
        'mWindow
        '
        Me.mWindow.GlobalItem = False
        Me.mWindow.Name = "mWindow"
        Me.mWindow.Text = "Window"
        '
        'mHelp
        '
        Me.mHelp.GlobalItem = False
        Me.mHelp.Name = "mHelp"
        Me.mHelp.Text = "Help"
        '
        'mTest
        '
        Me.mTest.Name = "mTest"
        Me.mTest.Text = "Test"
        '
        'FunctionBar
        '
        Me.FunctionBar.AccessibleDescription = "DotNetBar Bar (FunctionBar)"
        Me.FunctionBar.AccessibleName = "DotNetBar Bar"
        Me.FunctionBar.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.FunctionBar.CanHide = True
        Me.FunctionBar.DockLine = 1
        Me.FunctionBar.DockSide = DevComponents.DotNetBar.eDockSide.Top
        Me.FunctionBar.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.FunctionBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.FunctionBar.Location = New System.Drawing.Point(0, 25)
        Me.FunctionBar.Name = "FunctionBar"
        Me.FunctionBar.Size = New System.Drawing.Size(43, 25)
        Me.FunctionBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.FunctionBar.TabIndex = 1
        Me.FunctionBar.TabStop = False
        Me.FunctionBar.Text = "Function Bar"
        '
        'LinkBar
        '
        Me.LinkBar.AccessibleDescription = "DotNetBar Bar (LinkBar)"
        Me.LinkBar.AccessibleName = "DotNetBar Bar"
        Me.LinkBar.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.LinkBar.CanHide = True
        Me.LinkBar.DockLine = 1
        Me.LinkBar.DockOffset = 49
        Me.LinkBar.DockSide = DevComponents.DotNetBar.eDockSide.Top
        Me.LinkBar.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.LinkBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.LinkBar.Location = New System.Drawing.Point(49, 25)
        Me.LinkBar.Name = "LinkBar"
        Me.LinkBar.Size = New System.Drawing.Size(43, 25)
        Me.LinkBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.LinkBar.TabIndex = 3
        Me.LinkBar.TabStop = False
        Me.LinkBar.Text = "Link Bar"
        '
        'RedEntity
        '
        Me.RedEntity.AccessibleDescription = "DotNetBar Bar (RedEntity)"
        Me.RedEntity.AccessibleName = "DotNetBar Bar"
        Me.RedEntity.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.RedEntity.CanHide = True
        Me.RedEntity.DockLine = 2
        Me.RedEntity.DockSide = DevComponents.DotNetBar.eDockSide.Top
        Me.RedEntity.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.RedEntity.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.RedEntity.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ID_RE_LineStyle, Me.ID_RE_FontStyle, Me.ID_RE_Scale, Me.ID_RE_TextHeight, Me.ID_RE_Rotation, Me.ID_RE_LineWidth, Me.ID_RE_Color, Me.ID_RE_Layer, Me.ID_RE_FillType})
        Me.RedEntity.Location = New System.Drawing.Point(0, 51)
        Me.RedEntity.Name = "RedEntity"
        Me.RedEntity.PaddingBottom = 0
        Me.RedEntity.PaddingLeft = 0
        Me.RedEntity.PaddingRight = 0
        Me.RedEntity.PaddingTop = 0
        Me.RedEntity.Size = New System.Drawing.Size(619, 26)
        Me.RedEntity.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RedEntity.TabIndex = 4
        Me.RedEntity.TabStop = False
        Me.RedEntity.Text = "Redline Entity Bar"
        '
        'ID_RE_LineStyle
        '
        Me.ID_RE_LineStyle.DropDownHeight = 106
        Me.ID_RE_LineStyle.GlobalName = "ID_RE_LineStyle"
        Me.ID_RE_LineStyle.ItemHeight = 17
        Me.ID_RE_LineStyle.Name = "ID_RE_LineStyle"
        Me.ID_RE_LineStyle.Tooltip = "Line Style"
        '
        'ID_RE_FontStyle
        '
        Me.ID_RE_FontStyle.DropDownHeight = 106
        Me.ID_RE_FontStyle.GlobalName = "ID_RE_FontStyle"
        Me.ID_RE_FontStyle.ItemHeight = 17
        Me.ID_RE_FontStyle.Name = "ID_RE_FontStyle"
        Me.ID_RE_FontStyle.Tooltip = "Font Style"
        '
        'ID_RE_Scale
        '
        Me.ID_RE_Scale.GlobalName = "ID_RE_Scale"
        Me.ID_RE_Scale.Name = "ID_RE_Scale"
        Me.ID_RE_Scale.Tooltip = "Scale"
        Me.ID_RE_Scale.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'ID_RE_TextHeight
        '
        Me.ID_RE_TextHeight.GlobalName = "ID_RE_TextHeight"
        Me.ID_RE_TextHeight.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.ID_RE_TextHeight.Name = "ID_RE_TextHeight"
        Me.ID_RE_TextHeight.Tooltip = "Text Height"
        Me.ID_RE_TextHeight.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'ID_RE_Rotation
        '
        Me.ID_RE_Rotation.DropDownHeight = 106
        Me.ID_RE_Rotation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.ID_RE_Rotation.GlobalName = "ID_RE_Rotation"
        Me.ID_RE_Rotation.ItemHeight = 17
        Me.ID_RE_Rotation.Name = "ID_RE_Rotation"
        Me.ID_RE_Rotation.Tooltip = "Rotation"
        '
        'ID_RE_LineWidth
        '
        Me.ID_RE_LineWidth.DropDownHeight = 106
        Me.ID_RE_LineWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.ID_RE_LineWidth.GlobalName = "ID_RE_LineWidth"
        Me.ID_RE_LineWidth.ItemHeight = 17
        Me.ID_RE_LineWidth.Name = "ID_RE_LineWidth"
        Me.ID_RE_LineWidth.Tooltip = "Line Width"
        '
        'ID_RE_Color
        '
        Me.ID_RE_Color.DropDownHeight = 106
        Me.ID_RE_Color.GlobalName = "ID_RE_Color"
        Me.ID_RE_Color.ItemHeight = 17
        Me.ID_RE_Color.Name = "ID_RE_Color"
        Me.ID_RE_Color.Tooltip = "Color"
        '
        'ID_RE_Layer
        '
        Me.ID_RE_Layer.DropDownHeight = 106
        Me.ID_RE_Layer.GlobalName = "ID_RE_Layer"
        Me.ID_RE_Layer.ItemHeight = 17
        Me.ID_RE_Layer.Name = "ID_RE_Layer"
        Me.ID_RE_Layer.Tooltip = "Layer"
        '
        'ID_RE_FillType
        '
        Me.ID_RE_FillType.DropDownHeight = 106
        Me.ID_RE_FillType.GlobalName = "ID_RE_FillType"
        Me.ID_RE_FillType.ItemHeight = 17
        Me.ID_RE_FillType.Name = "ID_RE_FillType"
        Me.ID_RE_FillType.Tooltip = "Fill Type"
        '
        'RedlineBar
        '
        Me.RedlineBar.AccessibleDescription = "DotNetBar Bar (RedlineBar)"
        Me.RedlineBar.AccessibleName = "DotNetBar Bar"
        Me.RedlineBar.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.RedlineBar.CanHide = True
        Me.RedlineBar.DockLine = 2
        Me.RedlineBar.DockOffset = 623
        Me.RedlineBar.DockSide = DevComponents.DotNetBar.eDockSide.Top
        Me.RedlineBar.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.RedlineBar.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.RedlineBar.Location = New System.Drawing.Point(623, 51)
        Me.RedlineBar.Name = "RedlineBar"
        Me.RedlineBar.Size = New System.Drawing.Size(43, 25)
        Me.RedlineBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RedlineBar.TabIndex = 2
        Me.RedlineBar.TabStop = False
        Me.RedlineBar.Text = "Redline Bar"
        '
        'DockSite3
        '
        Me.DockSite3.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite3.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite3.Location = New System.Drawing.Point(0, 77)
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.Size = New System.Drawing.Size(1008, 0)
        Me.DockSite3.TabIndex = 3
        Me.DockSite3.TabStop = False
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2010Black
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(26, Byte), Integer)))
        '
        'StatusBar1
        '
        Me.StatusBar1.AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
        Me.StatusBar1.AntiAlias = True
        Me.StatusBar1.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.StatusBar1.CanAutoHide = False
        Me.StatusBar1.CanCustomize = False
        Me.StatusBar1.CanDockBottom = False
        Me.StatusBar1.CanDockLeft = False
        Me.StatusBar1.CanDockRight = False
        Me.StatusBar1.CanDockTab = False
        Me.StatusBar1.CanDockTop = False
        Me.StatusBar1.CanReorderTabs = False
        Me.StatusBar1.CanUndock = False
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusBar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.StatusBar1.Location = New System.Drawing.Point(235, 696)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(556, 26)
        Me.StatusBar1.Stretch = True
        Me.StatusBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.StatusBar1.TabIndex = 12
        Me.StatusBar1.TabStop = False
        Me.StatusBar1.Text = "Bar1"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 722)
        Me.Controls.Add(Me.DockSite9)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite2)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = "MainForm"
        Me.Text = "MainForm"
        Me.DockSite1.ResumeLayout(False)
        CType(Me.barNavigation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.barNavigation.ResumeLayout(False)
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Bar1.ResumeLayout(False)
        Me.DockSite2.ResumeLayout(False)
        CType(Me.Bar2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Bar2.ResumeLayout(False)
        Me.DockSite7.ResumeLayout(False)
        CType(Me.MainMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FunctionBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LinkBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RedEntity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RedlineBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

#End Region

End Class
