Partial Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can Be modified using the Windows Form Designer.  
    'Do Not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OptionsForm))
        Me.pnlButtons = New DevComponents.DotNetBar.PanelEx()
        Me.chkVerifyPaths = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnCancel = New DevComponents.DotNetBar.ButtonX()
        Me.btnSave = New DevComponents.DotNetBar.ButtonX()
        Me.btnOK = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTabControl1 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.pnlAppearance = New System.Windows.Forms.Panel()
        Me.chkUseOverLookTab = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoRedEntUseEditOnly = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoRedEntUseRedOn = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkExplorerSort = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkEnableBanner = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseSymbolsTab = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseRedlineEntitiesTab = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnThemeTintColor = New DevComponents.DotNetBar.ColorPickerButton()
        Me.chkUseThemeTint = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboTheme = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.chkEnableGlass = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseLayersTab = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseViewsTab = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUsePreviewTab = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseGroupsTab = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseLastViewedTab = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseFilesTab = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.PanelEx9 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx8 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx7 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx6 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx5 = New DevComponents.DotNetBar.PanelEx()
        Me.btnRemoveToolbarSettings = New DevComponents.DotNetBar.ButtonX()
        Me.chkUseLinkToolBar = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseRedEntityToolbar = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseRedlineToolBar = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseFunctionToolBar = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.txtMaxNumWindows = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.chkShowCoords = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkStatusBarOn = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkAutoTile = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnSGBrowse = New DevComponents.DotNetBar.ButtonX()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSmartGroups = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.chkPreserveCase = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.GroupPanel2 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.chkUseImageBackgroundColor = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnBGExeptions = New DevComponents.DotNetBar.ButtonX()
        Me.cboBackgroundColor = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.chkUseGasGauge = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseLayoutTabs = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseMDITabs = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseScrollBars = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSmartListOn = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkAutoHideNavPnl = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseNavPanel = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.tbAppearance = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.pnlGeneral = New System.Windows.Forms.Panel()
        Me.txtMeasureDecimalPlaces = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCreateUserSettingsTemplate = New DevComponents.DotNetBar.ButtonX()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelEx27 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx4 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx3 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx2 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.chkStandyEnabled = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkAutoRunEnabled = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.grpRightClickAction = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.btnConfigureRightClick = New DevComponents.DotNetBar.ButtonX()
        Me.cboRightClick = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.chkRightClickMenu = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkRightClickCmd = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkRightClickNone = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSaveLastDirectory = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkDoNotAllowSecondInstance = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkOpenInNewWindow = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.GroupPanel6 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.txtDGNMultiplier = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.rdoDesignUnits = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoSubUnits = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoMasterUnits = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.GroupPanel5 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.txtMultiplier = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.rdoMeters = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoCentimeters = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoUserUnits = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoFeet = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoInches = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.GroupPanel4 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.slPickBox = New DevComponents.DotNetBar.Controls.Slider()
        Me.pnlPickBox = New System.Windows.Forms.Panel()
        Me.chkUseDynamicPan = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.tbGeneral = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel4 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.pnlAccuracy = New System.Windows.Forms.Panel()
        Me.PanelEx18 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx17 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx16 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx15 = New DevComponents.DotNetBar.PanelEx()
        Me.chkPromptForMissingFiles = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnRemoveXrefPath = New DevComponents.DotNetBar.ButtonX()
        Me.lstXrefPath = New System.Windows.Forms.ListBox()
        Me.btnRemoveFontPath = New DevComponents.DotNetBar.ButtonX()
        Me.lstFontPath = New System.Windows.Forms.ListBox()
        Me.btnXrefPath = New DevComponents.DotNetBar.ButtonX()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.chkDisplayXrefs = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkDisplayAllAttributes = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkDisplayFills = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseLineTypes = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.btnDGNFontLibrary = New DevComponents.DotNetBar.ButtonX()
        Me.txtFontLibrary = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.btnCadFontPath = New DevComponents.DotNetBar.ButtonX()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.chkUseCadFonts = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cboDefaultfont = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtMaxSpline = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtMaxHatch = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtMaxSegments = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtCircleSmoothness = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.tbAccuracy = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel5 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.pnlRedLink = New System.Windows.Forms.Panel()
        Me.PanelEx21 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx20 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx19 = New DevComponents.DotNetBar.PanelEx()
        Me.chkShowViewMarks = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkRestoreLinkZmState = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseDefaultLinkSymbol = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnDefaultLinkSymbol = New DevComponents.DotNetBar.ButtonX()
        Me.txtDefaultLinkSymbol = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.chkUseLinkFileFolder = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnLinkFileFolder = New DevComponents.DotNetBar.ButtonX()
        Me.txtLinkFileFolder = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.chkUseDefaultRedSymbol = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnDefaultRedSymbol = New DevComponents.DotNetBar.ButtonX()
        Me.txtDefaultRedSymbol = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.chkApplyGlobalDefaults = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUseRedOptionsFolder = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnRedOptionsFolder = New DevComponents.DotNetBar.ButtonX()
        Me.txtRedOptionsFolder = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.chkUseRedFileFolder = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnRedFileFolder = New DevComponents.DotNetBar.ButtonX()
        Me.txtRedFileFolder = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.tbRedLink = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel9 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.pnlDBMS = New System.Windows.Forms.Panel()
        Me.PanelEx28 = New DevComponents.DotNetBar.PanelEx()
        Me.tbDBMS = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel7 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.pnlPrinting = New System.Windows.Forms.Panel()
        Me.PanelEx26 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx25 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx24 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx23 = New DevComponents.DotNetBar.PanelEx()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtMaxTileSize = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.rdoACADCTB = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkForceVector = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkPrintBW = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.pnlMask = New System.Windows.Forms.Panel()
        Me.cboStampPosition = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.chkEnableStamping = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnFLPCPSettings = New DevComponents.DotNetBar.ButtonX()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtPenWidth = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.rdoACADPCP = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoFLPCP = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnPCPFile = New DevComponents.DotNetBar.ButtonX()
        Me.txtPCPFile = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.rdoNoPCP = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.GroupPanel8 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.ButtonX3 = New DevComponents.DotNetBar.ButtonX()
        Me.btnSV_Date = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSV_Time = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSV_Path = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSV_FileName = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSV_FLuser = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSV_WinUser = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSV_Return = New DevComponents.DotNetBar.ButtonItem()
        Me.rdoOpaque = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoTransparent = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txtStamp = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.btnStampFont = New DevComponents.DotNetBar.ButtonX()
        Me.txtStampFont = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.tbPrinting = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel6 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.pnlMail = New System.Windows.Forms.Panel()
        Me.PanelEx22 = New DevComponents.DotNetBar.PanelEx()
        Me.txtNote = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtSubject = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtCC = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtTo = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.GroupPanel1 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.chkLink = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkXrefs = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkRedline = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkDrawing = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tbMail = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel3 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.pnlViewConfig = New System.Windows.Forms.Panel()
        Me.lbl3DDispMode = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx14 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx13 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx12 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx11 = New DevComponents.DotNetBar.PanelEx()
        Me.PanelEx10 = New DevComponents.DotNetBar.PanelEx()
        Me.btnLayerConfigFolder = New DevComponents.DotNetBar.ButtonX()
        Me.txtLayerConfigFolder = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.chkLayerConfigFolder = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.gpnl3DDispMode = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.rdoShadeWOutline = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoShade = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoHide = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoWireframe = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.txtDGNView = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.GroupPanel7 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.rdoVMModelSpace = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoVMPaperSpace = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoVMLastSaved = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkMonoVector = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.GroupPanel3 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.rdoDarkest = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoDark = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoLight = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoLightest = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkAutoMaximize = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoLastSaved = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkGrayScaleV = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkGrayScaleCR = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkGrayScaleBWR = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.rdoZoomExtents = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUsePhotometricFlag = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.tbViewConfig = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel8 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.tbData = New DevComponents.DotNetBar.SuperTabItem()
        Me.chkDisplayCADLineWeights = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.pnlButtons.SuspendLayout()
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl1.SuspendLayout()
        Me.SuperTabControlPanel2.SuspendLayout()
        Me.pnlAppearance.SuspendLayout()
        Me.GroupPanel2.SuspendLayout()
        Me.SuperTabControlPanel1.SuspendLayout()
        Me.pnlGeneral.SuspendLayout()
        Me.grpRightClickAction.SuspendLayout()
        Me.GroupPanel6.SuspendLayout()
        Me.GroupPanel5.SuspendLayout()
        Me.GroupPanel4.SuspendLayout()
        Me.SuperTabControlPanel4.SuspendLayout()
        Me.pnlAccuracy.SuspendLayout()
        Me.SuperTabControlPanel5.SuspendLayout()
        Me.pnlRedLink.SuspendLayout()
        Me.SuperTabControlPanel9.SuspendLayout()
        Me.pnlDBMS.SuspendLayout()
        Me.SuperTabControlPanel7.SuspendLayout()
        Me.pnlPrinting.SuspendLayout()
        Me.pnlMask.SuspendLayout()
        Me.GroupPanel8.SuspendLayout()
        Me.SuperTabControlPanel6.SuspendLayout()
        Me.pnlMail.SuspendLayout()
        Me.GroupPanel1.SuspendLayout()
        Me.SuperTabControlPanel3.SuspendLayout()
        Me.pnlViewConfig.SuspendLayout()
        Me.gpnl3DDispMode.SuspendLayout()
        Me.GroupPanel7.SuspendLayout()
        Me.GroupPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.pnlButtons.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlButtons.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.pnlButtons.Controls.Add(Me.chkVerifyPaths)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnSave)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.DisabledBackColor = System.Drawing.Color.Empty
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 825)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(686, 34)
        Me.pnlButtons.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlButtons.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlButtons.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.pnlButtons.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlButtons.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlButtons.Style.GradientAngle = 90
        Me.pnlButtons.TabIndex = 2
        '
        'chkVerifyPaths
        '
        Me.chkVerifyPaths.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.chkVerifyPaths.BackgroundStyle.BorderGradientAngle = 180
        Me.chkVerifyPaths.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkVerifyPaths.Location = New System.Drawing.Point(12, 5)
        Me.chkVerifyPaths.Name = "chkVerifyPaths"
        Me.chkVerifyPaths.Size = New System.Drawing.Size(106, 26)
        Me.chkVerifyPaths.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.chkVerifyPaths.TabIndex = 3
        Me.chkVerifyPaths.Text = "Verify All Paths"
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnCancel.Location = New System.Drawing.Point(559, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(78, 24)
        Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnSave.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnSave.Location = New System.Drawing.Point(467, 5)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(87, 24)
        Me.btnSave.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save Options"
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnOK.Location = New System.Drawing.Point(380, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(78, 24)
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'SuperTabControl1
        '
        Me.SuperTabControl1.CloseButtonOnTabsAlwaysDisplayed = False
        '
        '
        '
        Me.SuperTabControl1.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.SuperTabControl1.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl1.ControlBox.Name = ""
        Me.SuperTabControl1.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl1.ControlBox.MenuBox, Me.SuperTabControl1.ControlBox.CloseBox})
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel4)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel1)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel2)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel5)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel9)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel7)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel6)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel3)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel8)
        Me.SuperTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControl1.FixedTabSize = New System.Drawing.Size(115, 0)
        Me.SuperTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControl1.Name = "SuperTabControl1"
        Me.SuperTabControl1.ReorderTabsEnabled = False
        Me.SuperTabControl1.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.SuperTabControl1.SelectedTabIndex = 0
        Me.SuperTabControl1.Size = New System.Drawing.Size(686, 825)
        Me.SuperTabControl1.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Left
        Me.SuperTabControl1.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SuperTabControl1.TabIndex = 3
        Me.SuperTabControl1.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tbGeneral, Me.tbAppearance, Me.tbViewConfig, Me.tbAccuracy, Me.tbRedLink, Me.tbMail, Me.tbPrinting, Me.tbData, Me.tbDBMS})
        Me.SuperTabControl1.Text = "SuperTabControl1"
        '
        'SuperTabControlPanel2
        '
        Me.SuperTabControlPanel2.AutoScroll = True
        Me.SuperTabControlPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SuperTabControlPanel2.Controls.Add(Me.pnlAppearance)
        Me.SuperTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel2.Location = New System.Drawing.Point(117, 0)
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(569, 825)
        Me.SuperTabControlPanel2.TabIndex = 0
        Me.SuperTabControlPanel2.TabItem = Me.tbAppearance
        Me.SuperTabControlPanel2.Visible = False
        '
        'pnlAppearance
        '
        Me.pnlAppearance.BackColor = System.Drawing.Color.White
        Me.pnlAppearance.Controls.Add(Me.chkUseOverLookTab)
        Me.pnlAppearance.Controls.Add(Me.rdoRedEntUseEditOnly)
        Me.pnlAppearance.Controls.Add(Me.rdoRedEntUseRedOn)
        Me.pnlAppearance.Controls.Add(Me.chkExplorerSort)
        Me.pnlAppearance.Controls.Add(Me.chkEnableBanner)
        Me.pnlAppearance.Controls.Add(Me.chkUseSymbolsTab)
        Me.pnlAppearance.Controls.Add(Me.chkUseRedlineEntitiesTab)
        Me.pnlAppearance.Controls.Add(Me.btnThemeTintColor)
        Me.pnlAppearance.Controls.Add(Me.chkUseThemeTint)
        Me.pnlAppearance.Controls.Add(Me.Label1)
        Me.pnlAppearance.Controls.Add(Me.cboTheme)
        Me.pnlAppearance.Controls.Add(Me.chkEnableGlass)
        Me.pnlAppearance.Controls.Add(Me.chkUseLayersTab)
        Me.pnlAppearance.Controls.Add(Me.chkUseViewsTab)
        Me.pnlAppearance.Controls.Add(Me.chkUsePreviewTab)
        Me.pnlAppearance.Controls.Add(Me.chkUseGroupsTab)
        Me.pnlAppearance.Controls.Add(Me.chkUseLastViewedTab)
        Me.pnlAppearance.Controls.Add(Me.chkUseFilesTab)
        Me.pnlAppearance.Controls.Add(Me.PanelEx9)
        Me.pnlAppearance.Controls.Add(Me.PanelEx8)
        Me.pnlAppearance.Controls.Add(Me.PanelEx7)
        Me.pnlAppearance.Controls.Add(Me.PanelEx6)
        Me.pnlAppearance.Controls.Add(Me.PanelEx5)
        Me.pnlAppearance.Controls.Add(Me.btnRemoveToolbarSettings)
        Me.pnlAppearance.Controls.Add(Me.chkUseLinkToolBar)
        Me.pnlAppearance.Controls.Add(Me.chkUseRedEntityToolbar)
        Me.pnlAppearance.Controls.Add(Me.chkUseRedlineToolBar)
        Me.pnlAppearance.Controls.Add(Me.chkUseFunctionToolBar)
        Me.pnlAppearance.Controls.Add(Me.txtMaxNumWindows)
        Me.pnlAppearance.Controls.Add(Me.Label17)
        Me.pnlAppearance.Controls.Add(Me.chkShowCoords)
        Me.pnlAppearance.Controls.Add(Me.chkStatusBarOn)
        Me.pnlAppearance.Controls.Add(Me.chkAutoTile)
        Me.pnlAppearance.Controls.Add(Me.btnSGBrowse)
        Me.pnlAppearance.Controls.Add(Me.Label3)
        Me.pnlAppearance.Controls.Add(Me.txtSmartGroups)
        Me.pnlAppearance.Controls.Add(Me.chkPreserveCase)
        Me.pnlAppearance.Controls.Add(Me.GroupPanel2)
        Me.pnlAppearance.Controls.Add(Me.chkUseGasGauge)
        Me.pnlAppearance.Controls.Add(Me.chkUseLayoutTabs)
        Me.pnlAppearance.Controls.Add(Me.chkUseMDITabs)
        Me.pnlAppearance.Controls.Add(Me.chkUseScrollBars)
        Me.pnlAppearance.Controls.Add(Me.chkSmartListOn)
        Me.pnlAppearance.Controls.Add(Me.chkAutoHideNavPnl)
        Me.pnlAppearance.Controls.Add(Me.chkUseNavPanel)
        Me.pnlAppearance.Location = New System.Drawing.Point(0, 0)
        Me.pnlAppearance.Name = "pnlAppearance"
        Me.pnlAppearance.Size = New System.Drawing.Size(530, 1328)
        Me.pnlAppearance.TabIndex = 10
        '
        'chkUseOverLookTab
        '
        '
        '
        '
        Me.chkUseOverLookTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseOverLookTab.Location = New System.Drawing.Point(60, 712)
        Me.chkUseOverLookTab.Name = "chkUseOverLookTab"
        Me.chkUseOverLookTab.Size = New System.Drawing.Size(148, 16)
        Me.chkUseOverLookTab.TabIndex = 81
        Me.chkUseOverLookTab.Text = "Use OverLook Tab"
        '
        'rdoRedEntUseEditOnly
        '
        '
        '
        '
        Me.rdoRedEntUseEditOnly.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.rdoRedEntUseEditOnly.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoRedEntUseEditOnly.Location = New System.Drawing.Point(189, 657)
        Me.rdoRedEntUseEditOnly.Name = "rdoRedEntUseEditOnly"
        Me.rdoRedEntUseEditOnly.Size = New System.Drawing.Size(100, 21)
        Me.rdoRedEntUseEditOnly.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rdoRedEntUseEditOnly.TabIndex = 80
        Me.rdoRedEntUseEditOnly.Text = "Only for Edit"
        '
        'rdoRedEntUseRedOn
        '
        '
        '
        '
        Me.rdoRedEntUseRedOn.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.rdoRedEntUseRedOn.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.rdoRedEntUseRedOn.Location = New System.Drawing.Point(95, 657)
        Me.rdoRedEntUseRedOn.Name = "rdoRedEntUseRedOn"
        Me.rdoRedEntUseRedOn.Size = New System.Drawing.Size(76, 21)
        Me.rdoRedEntUseRedOn.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.rdoRedEntUseRedOn.TabIndex = 79
        Me.rdoRedEntUseRedOn.Text = "Redline On"
        '
        'chkExplorerSort
        '
        '
        '
        '
        Me.chkExplorerSort.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkExplorerSort.Location = New System.Drawing.Point(88, 432)
        Me.chkExplorerSort.Name = "chkExplorerSort"
        Me.chkExplorerSort.Size = New System.Drawing.Size(264, 24)
        Me.chkExplorerSort.TabIndex = 78
        Me.chkExplorerSort.Text = "Use Explorer Style Sort"
        '
        'chkEnableBanner
        '
        '
        '
        '
        Me.chkEnableBanner.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkEnableBanner.Location = New System.Drawing.Point(64, 156)
        Me.chkEnableBanner.Name = "chkEnableBanner"
        Me.chkEnableBanner.Size = New System.Drawing.Size(260, 21)
        Me.chkEnableBanner.TabIndex = 77
        Me.chkEnableBanner.Text = "Enable Startup Banner"
        '
        'chkUseSymbolsTab
        '
        '
        '
        '
        Me.chkUseSymbolsTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseSymbolsTab.Location = New System.Drawing.Point(60, 687)
        Me.chkUseSymbolsTab.Name = "chkUseSymbolsTab"
        Me.chkUseSymbolsTab.Size = New System.Drawing.Size(148, 16)
        Me.chkUseSymbolsTab.TabIndex = 76
        Me.chkUseSymbolsTab.Text = "Use Symbols Tab"
        '
        'chkUseRedlineEntitiesTab
        '
        '
        '
        '
        Me.chkUseRedlineEntitiesTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseRedlineEntitiesTab.Location = New System.Drawing.Point(60, 641)
        Me.chkUseRedlineEntitiesTab.Name = "chkUseRedlineEntitiesTab"
        Me.chkUseRedlineEntitiesTab.Size = New System.Drawing.Size(148, 16)
        Me.chkUseRedlineEntitiesTab.TabIndex = 75
        Me.chkUseRedlineEntitiesTab.Text = "Use Redline Entities Tab"
        '
        'btnThemeTintColor
        '
        Me.btnThemeTintColor.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnThemeTintColor.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnThemeTintColor.Image = CType(resources.GetObject("btnThemeTintColor.Image"), System.Drawing.Image)
        Me.btnThemeTintColor.Location = New System.Drawing.Point(191, 267)
        Me.btnThemeTintColor.Name = "btnThemeTintColor"
        Me.btnThemeTintColor.SelectedColorImageRectangle = New System.Drawing.Rectangle(2, 2, 12, 12)
        Me.btnThemeTintColor.Size = New System.Drawing.Size(37, 23)
        Me.btnThemeTintColor.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnThemeTintColor.TabIndex = 74
        '
        'chkUseThemeTint
        '
        '
        '
        '
        Me.chkUseThemeTint.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseThemeTint.Location = New System.Drawing.Point(78, 266)
        Me.chkUseThemeTint.Name = "chkUseThemeTint"
        Me.chkUseThemeTint.Size = New System.Drawing.Size(114, 21)
        Me.chkUseThemeTint.TabIndex = 73
        Me.chkUseThemeTint.Text = "Use Theme Tint:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(64, 220)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 72
        Me.Label1.Text = "Theme:"
        '
        'cboTheme
        '
        Me.cboTheme.DisplayMember = "Text"
        Me.cboTheme.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboTheme.FormattingEnabled = True
        Me.cboTheme.ItemHeight = 14
        Me.cboTheme.Location = New System.Drawing.Point(67, 237)
        Me.cboTheme.Name = "cboTheme"
        Me.cboTheme.Size = New System.Drawing.Size(201, 20)
        Me.cboTheme.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.cboTheme.TabIndex = 71
        '
        'chkEnableGlass
        '
        '
        '
        '
        Me.chkEnableGlass.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkEnableGlass.Location = New System.Drawing.Point(64, 185)
        Me.chkEnableGlass.Name = "chkEnableGlass"
        Me.chkEnableGlass.Size = New System.Drawing.Size(260, 21)
        Me.chkEnableGlass.TabIndex = 70
        Me.chkEnableGlass.Text = "Enable Windows 7 Glass for Form Border"
        '
        'chkUseLayersTab
        '
        '
        '
        '
        Me.chkUseLayersTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseLayersTab.Location = New System.Drawing.Point(60, 616)
        Me.chkUseLayersTab.Name = "chkUseLayersTab"
        Me.chkUseLayersTab.Size = New System.Drawing.Size(148, 16)
        Me.chkUseLayersTab.TabIndex = 69
        Me.chkUseLayersTab.Text = "Use Layers Tab"
        '
        'chkUseViewsTab
        '
        '
        '
        '
        Me.chkUseViewsTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseViewsTab.Location = New System.Drawing.Point(60, 591)
        Me.chkUseViewsTab.Name = "chkUseViewsTab"
        Me.chkUseViewsTab.Size = New System.Drawing.Size(148, 16)
        Me.chkUseViewsTab.TabIndex = 68
        Me.chkUseViewsTab.Text = "Use Views Tab"
        '
        'chkUsePreviewTab
        '
        '
        '
        '
        Me.chkUsePreviewTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUsePreviewTab.Location = New System.Drawing.Point(60, 566)
        Me.chkUsePreviewTab.Name = "chkUsePreviewTab"
        Me.chkUsePreviewTab.Size = New System.Drawing.Size(148, 16)
        Me.chkUsePreviewTab.TabIndex = 67
        Me.chkUsePreviewTab.Text = "Use Preview Tab"
        '
        'chkUseGroupsTab
        '
        '
        '
        '
        Me.chkUseGroupsTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseGroupsTab.Location = New System.Drawing.Point(60, 496)
        Me.chkUseGroupsTab.Name = "chkUseGroupsTab"
        Me.chkUseGroupsTab.Size = New System.Drawing.Size(148, 16)
        Me.chkUseGroupsTab.TabIndex = 66
        Me.chkUseGroupsTab.Text = "Use Groups Tab"
        '
        'chkUseLastViewedTab
        '
        '
        '
        '
        Me.chkUseLastViewedTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseLastViewedTab.Location = New System.Drawing.Point(60, 469)
        Me.chkUseLastViewedTab.Name = "chkUseLastViewedTab"
        Me.chkUseLastViewedTab.Size = New System.Drawing.Size(148, 16)
        Me.chkUseLastViewedTab.TabIndex = 65
        Me.chkUseLastViewedTab.Text = "Use Last Viewed Tab"
        '
        'chkUseFilesTab
        '
        '
        '
        '
        Me.chkUseFilesTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseFilesTab.Location = New System.Drawing.Point(60, 365)
        Me.chkUseFilesTab.Name = "chkUseFilesTab"
        Me.chkUseFilesTab.Size = New System.Drawing.Size(148, 16)
        Me.chkUseFilesTab.TabIndex = 64
        Me.chkUseFilesTab.Text = "Use Files Tab"
        '
        'PanelEx9
        '
        Me.PanelEx9.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx9.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx9.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx9.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx9.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx9.Name = "PanelEx9"
        Me.PanelEx9.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PanelEx9.Size = New System.Drawing.Size(530, 53)
        Me.PanelEx9.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx9.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx9.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx9.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx9.Style.GradientAngle = 90
        Me.PanelEx9.TabIndex = 63
        Me.PanelEx9.Text = "Set the Appearance Options..."
        '
        'PanelEx8
        '
        Me.PanelEx8.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx8.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx8.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx8.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx8.Location = New System.Drawing.Point(8, 959)
        Me.PanelEx8.Name = "PanelEx8"
        Me.PanelEx8.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx8.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx8.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx8.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx8.Style.CornerDiameter = 4
        Me.PanelEx8.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx8.Style.GradientAngle = 90
        Me.PanelEx8.TabIndex = 62
        Me.PanelEx8.Text = "View Window settings..."
        '
        'PanelEx7
        '
        Me.PanelEx7.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx7.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx7.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx7.Location = New System.Drawing.Point(8, 754)
        Me.PanelEx7.Name = "PanelEx7"
        Me.PanelEx7.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx7.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx7.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx7.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx7.Style.CornerDiameter = 4
        Me.PanelEx7.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx7.Style.GradientAngle = 90
        Me.PanelEx7.TabIndex = 61
        Me.PanelEx7.Text = "Tool Bars..."
        '
        'PanelEx6
        '
        Me.PanelEx6.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx6.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx6.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx6.Location = New System.Drawing.Point(8, 322)
        Me.PanelEx6.Name = "PanelEx6"
        Me.PanelEx6.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx6.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx6.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx6.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx6.Style.CornerDiameter = 4
        Me.PanelEx6.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx6.Style.GradientAngle = 90
        Me.PanelEx6.TabIndex = 60
        Me.PanelEx6.Text = "Dockable Tabs..."
        Me.PanelEx6.TextDockConstrained = False
        '
        'PanelEx5
        '
        Me.PanelEx5.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx5.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx5.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelEx5.Location = New System.Drawing.Point(8, 72)
        Me.PanelEx5.Name = "PanelEx5"
        Me.PanelEx5.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.PanelEx5.Size = New System.Drawing.Size(444, 24)
        Me.PanelEx5.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx5.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx5.Style.CornerDiameter = 4
        Me.PanelEx5.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx5.Style.GradientAngle = 90
        Me.PanelEx5.TabIndex = 59
        Me.PanelEx5.Text = "General..."
        '
        'btnRemoveToolbarSettings
        '
        Me.btnRemoveToolbarSettings.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnRemoveToolbarSettings.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnRemoveToolbarSettings.Location = New System.Drawing.Point(102, 910)
        Me.btnRemoveToolbarSettings.Name = "btnRemoveToolbarSettings"
        Me.btnRemoveToolbarSettings.Size = New System.Drawing.Size(136, 20)
        Me.btnRemoveToolbarSettings.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnRemoveToolbarSettings.TabIndex = 53
        Me.btnRemoveToolbarSettings.Text = "Return to Default Tools"
        '
        'chkUseLinkToolBar
        '
        '
        '
        '
        Me.chkUseLinkToolBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseLinkToolBar.Location = New System.Drawing.Point(60, 878)
        Me.chkUseLinkToolBar.Name = "chkUseLinkToolBar"
        Me.chkUseLinkToolBar.Size = New System.Drawing.Size(264, 24)
        Me.chkUseLinkToolBar.TabIndex = 52
        Me.chkUseLinkToolBar.Text = "Use Linking ToolBar"
        '
        'chkUseRedEntityToolbar
        '
        '
        '
        '
        Me.chkUseRedEntityToolbar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseRedEntityToolbar.Location = New System.Drawing.Point(60, 850)
        Me.chkUseRedEntityToolbar.Name = "chkUseRedEntityToolbar"
        Me.chkUseRedEntityToolbar.Size = New System.Drawing.Size(264, 24)
        Me.chkUseRedEntityToolbar.TabIndex = 51
        Me.chkUseRedEntityToolbar.Text = "Use Redline Entity ToolBar"
        '
        'chkUseRedlineToolBar
        '
        '
        '
        '
        Me.chkUseRedlineToolBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseRedlineToolBar.Location = New System.Drawing.Point(60, 826)
        Me.chkUseRedlineToolBar.Name = "chkUseRedlineToolBar"
        Me.chkUseRedlineToolBar.Size = New System.Drawing.Size(148, 16)
        Me.chkUseRedlineToolBar.TabIndex = 50
        Me.chkUseRedlineToolBar.Text = "Use Redline ToolBar"
        '
        'chkUseFunctionToolBar
        '
        '
        '
        '
        Me.chkUseFunctionToolBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkUseFunctionToolBar.Location = New System.Drawing.Point(60, 798)
        Me.chkUseFunctionToolBar.Name = "chkUseFunctionToolBar"
        Me.chkUseFunctionToolBar.Size = New System.Drawing.Size(148, 16)
        Me.chkUseFunctionToolBar.TabIndex = 49
        Me.chkUseFunctionToolBar.Text = "Use Function ToolBar"
        '
        'txtMaxNumWindows
        '
        '
        '
        '
        Me.txtMaxNumWindows.Border.Class = "TextBoxBorder"
        Me.txtMaxNumWindows.Border.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.txtMaxNumWindows.Location = New System.Drawing.Point(200, 1290)
        Me.txtMaxNumWindows.Name = "txtMaxNumWindows"
        Me.txtMaxNumWindows.Size = New System.Drawing.Size(52, 20)
        Me.txtMaxNumWindows.TabIndex = 47
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(64, 1293)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(129, 13)
        Me.Label17.TabIndex = 46
        Me.Label17.Text = "Max Number of Windows:"
        '
        'chkShowCoords
        '
        '
        '
        '
        Me.chkShowCoords.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkShowCoords.Location = New System.Drawing.Point(92, 134)
        Me.chkShowCoords.Name = "chkShowCoords"
        Me.chkShowCoords.Size = New System.Drawing.Size(148, 16)
        Me.chkShowCoords.TabIndex = 45
        Me.chkShowCoords.Text = "Show Coordinates"
        '
        'chkStatusBarOn
        '
        '
        '
        '
        Me.chkStatusBarOn.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkStatusBarOn.Location = New System.Drawing.Point(64, 112)
        Me.chkStatusBarOn.Name = "chkStatusBarOn"
        Me.chkStatusBarOn.Size = New System.Drawing.Size(148, 16)
        Me.chkStatusBarOn.TabIndex = 44
        Me.chkStatusBarOn.Text = "Use Status Bar"
        '
        'chkAutoTile
        '
        '
        '
        '
        Me.chkAutoTile.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkAutoTile.Location = New System.Drawing.Point(60, 1231)
        Me.chkAutoTile.Name = "chkAutoTile"
        Me.chkAutoTile.Size = New System.Drawing.Size(200, 16)
        Me.chkAutoTile.TabIndex = 43
        Me.chkAutoTile.Text = "Automatically Tile New Windows"
        '
        'btnSGBrowse
        '
        Me.btnSGBrowse.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnSGBrowse.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnSGBrowse.Location = New System.Drawing.Point(408, 534)
        Me.btnSGBrowse.Name = "btnSGBrowse"
        Me.btnSGBrowse.Size = New System.Drawing.Size(28, 20)
        Me.btnSGBrowse.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.btnSGBrowse.TabIndex = 42
        Me.btnSGBrowse.Text = "..."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(89, 517)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 13)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "SmartGroups Folder:"
        '
        'txtSmartGroups
        '
        '
        '
        '
        Me.txtSmartGroups.Border.Class = "TextBoxBorder"
        Me.txtSmartGroups.Border.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.txtSmartGroups.Location = New System.Drawing.Point(91, 534)
        Me.txtSmartGroups.Name = "txtSmartGroups"
        Me.txtSmartGroups.Size = New System.Drawing.Size(308, 20)
        Me.txtSmartGroups.TabIndex = 40
        '
        'chkPreserveCase
        '
        '
        '
        '
        Me.chkPreserveCase.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Rectangular
        Me.chkPreserveCase.Location = New System.Drawing.Point(88, 409)
        Me.chkPreserveCase.Name = "chkPreserveCase"
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub

End Class
