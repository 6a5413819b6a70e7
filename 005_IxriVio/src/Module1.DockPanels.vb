' Builds the main form's docked side panels on demand and wires their events back into handlers in
' this module. Each Create routine does nothing once its module-level object exists. Otherwise it
' finds its dock item in frmMain.DotNetBarManager1 by tab name, widens a narrow bar and adds a
' fill-docked PanelDockContainer when the item has none. It then builds the panel object on it and
' applies settings from gVars, flPerm or FLUser. CreatePreviewObject builds the directory panel
' first, and directory changes push the file list to the preview only when its tab can be seen.
Option Strict Off
Option Explicit On
Imports DevComponents.DotNetBar

Partial Module Module1

#If False Then ' also declared in Module1.vb, whose copy is built
    Public LastViewedObj As LastViewedClass

    Public LayerObj As LayersClass
    Public LayoutViewsObj As LayoutViewsClass

    Public SymbolObj As FLSymbolControl.FLSymbolControl
    Public RedlineEntitiesObj As RedlineEntityControl.RedlineEntityControl

    ''' <summary>
    ''' Read and set only by CreatePreviewObject in this file, where it blocks re-entry while the
    ''' preview is being built.
    ''' </summary>
    Private InCreatePreviewObject As Boolean
#End If

    ''' <summary>
    ''' Builds the file browser on the tbFiles dock tab once. If the tab item is missing nothing is
    ''' created and DirPanel stays Nothing, so a later call tries again. Any exception goes to
    ''' HandleError and is not rethrown.
    ''' </summary>
    Public Sub CreateDirPanel()
        Try

            If DirPanel Is Nothing Then

                Dim DockItem As DockContainerItem = frmMain.DotNetBarManager1.GetItem("tbFiles")
                If DockItem Is Nothing = False Then

                    Dim TheBar As Bar
                    Dim PanelToHost As PanelDockContainer

                    If DockItem.ContainerControl IsNot Nothing Then
                        TheBar = DockItem.ContainerControl
                        ' A bar narrower than the configured minimum is reset to a fixed 200
                        ' pixels, not to the minimum itself, so with a minimum of 150 a 120-pixel
                        ' bar becomes 200.
                        If TheBar.Width < gVars.MinDockContainerWidth Then
                            TheBar.Width = 200
                        End If
                    End If
                    '
                    If DockItem.Control Is Nothing = True Then
                        ' The dock item hosts no control yet, so a new panel is made to fill the
                        ' dock area and stored on frmMain, where the code below reads it.
                        frmMain.PanelDockContainer_Files = New PanelDockContainer
                        frmMain.PanelDockContainer_Files.Dock = Windows.Forms.DockStyle.Fill
                        DockItem.Control = frmMain.PanelDockContainer_Files
                    End If

                    PanelToHost = frmMain.PanelDockContainer_Files
                    ' The directory panel gets the host panel's current location and size as its
                    ' bounds.
                    DirPanel = New Directory_Panel(frmMain.PanelDockContainer_Files, PanelToHost.Location.X, PanelToHost.Location.Y, PanelToHost.Width, PanelToHost.Height, True)

                    DirPanel.IsSmartList = gVars.UseSmartFileList
                    DirPanel.UseExplorerSort = gVars.UseExplorerSort

                    ' DirectoryChanged drives the preview refresh in DirPanel_DirectoryChanged,
                    ' and GotFocus records tbFiles as the active tab.
                    AddHandler DirPanel.DirectoryChanged, AddressOf DirPanel_DirectoryChanged
                    AddHandler DirPanel.GotFocus, AddressOf DirPanel_GotFocus

                    DirPanel.Enabled = True

                    DebugOutput("MakeNavPanelDecisions: InitialWorkingDir = " & gVars.InitialWorkingDir & ", gVars.CurrentFile = " & gVars.CurrentFile)

                    ' An open file wins: FullPath points the panel at that file, and only with no
                    ' current file does it start at the configured working directory.
                    If gVars.CurrentFile <> "" Then
                        DirPanel.FullPath = gVars.CurrentFile
                    Else
                        DirPanel.InitialPath = gVars.InitialWorkingDir
                    End If


                End If


            End If

        Catch ex As Exception
            HandleError(True, ex, , "CreateDirPanel")

        End Try
    End Sub

    ''' <summary>
    ''' Builds the recently viewed list on the tbLastViewed tab once. A missing dock item leaves
    ''' LastViewedObj Nothing for a later retry.
    ''' </summary>
    Public Sub CreateLastViewedObject()
        Try
            If LastViewedObj Is Nothing Then

                Dim DockItem As DockContainerItem = frmMain.DotNetBarManager1.GetItem("tbLastViewed")
                If DockItem Is Nothing = False Then

                    If DockItem.ContainerControl IsNot Nothing Then
                        Dim TheBar As Bar = DockItem.ContainerControl
                        If TheBar.Width < gVars.MinDockContainerWidth Then
                            TheBar.Width = 200
                        End If
                    End If

                    If DockItem.Control Is Nothing = True Then
                        frmMain.PanelDockContainer_LastViewed = New PanelDockContainer
                        frmMain.PanelDockContainer_LastViewed.Dock = Windows.Forms.DockStyle.Fill
                        DockItem.Control = frmMain.PanelDockContainer_LastViewed
                    End If

                    LastViewedObj = New LastViewedClass(frmMain.PanelDockContainer_LastViewed)

                    AddHandler LastViewedObj.GotFocus, AddressOf LastViewedObj_GotFocus

                    ' Copying is turned on only when the permission value is exactly 1; any other
                    ' value leaves the class's own default in place.
                    If flPerm.CopyFileOK = 1 Then
                        LastViewedObj.FileCopyIsAllowed = True
                    End If

                End If

            End If

        Catch ex As Exception
            HandleError(True, ex, , "CreateLastViewedObject")

        End Try
    End Sub

    ''' <summary>
    ''' Builds the groups panel on the tbGroups tab once, passing the groups folder, sort choice and
    ''' file-list percentage from gVars before its events are hooked.
    ''' </summary>
    Public Sub CreateGroupsObject()
        Try
            If GroupsObj Is Nothing Then

                Dim DockItem As DockContainerItem = frmMain.DotNetBarManager1.GetItem("tbGroups")
                If DockItem Is Nothing = False Then

                    If DockItem.ContainerControl IsNot Nothing Then
                        Dim TheBar As Bar = DockItem.ContainerControl
                        If TheBar.Width < gVars.MinDockContainerWidth Then
                            TheBar.Width = 200
                        End If
                    End If

                    If DockItem.Control Is Nothing = True Then
                        frmMain.PanelDockContainer_Groups = New PanelDockContainer
                        frmMain.PanelDockContainer_Groups.Dock = Windows.Forms.DockStyle.Fill
                        DockItem.Control = frmMain.PanelDockContainer_Groups
                    End If

                    GroupsObj = New GroupsClass(frmMain.PanelDockContainer_Groups)

                    GroupsObj.GroupsDir = gVars.SmartGroupsFolder
                    GroupsObj.SortFileList = gVars.SortGroupsFileList
                    GroupsObj.FileListPercentage = gVars.GroupsFileListPercentage

                    If flPerm.CopyFileOK = 1 Then
                        GroupsObj.FileCopyIsAllowed = True
                    End If

                    ' Handlers are attached after all settings are applied, so setting GroupsDir
                    ' above cannot reach GroupsObj_GroupsFolderChanged.
                    AddHandler GroupsObj.GroupsFolderChanged, AddressOf GroupsObj_GroupsFolderChanged
                    AddHandler GroupsObj.GotFocus, AddressOf GroupsObj_GotFocus

                End If

            End If

        Catch ex As Exception
            HandleError(True, ex, , "CreateGroupsObject")

        End Try
    End Sub

    ''' <summary>
    ''' Builds the layers panel on the tbLayers tab once, giving it the form's DotNetBarManager
    ''' along with the host panel.
    ''' </summary>
    Public Sub CreateLayerObject()
        Try
            If LayerObj Is Nothing Then

                Dim DockItem As DockContainerItem = frmMain.DotNetBarManager1.GetItem("tbLayers")
                If DockItem Is Nothing = False Then

                    If DockItem.ContainerControl IsNot Nothing Then
                        Dim TheBar As Bar = DockItem.ContainerControl
                        If TheBar.Width < gVars.MinDockContainerWidth Then
                            TheBar.Width = 200
                        End If
                    End If

                    If DockItem.Control Is Nothing = True Then
                        frmMain.PanelDockContainer_Layers = New PanelDockContainer
                        frmMain.PanelDockContainer_Layers.Dock = Windows.Forms.DockStyle.Fill
                        DockItem.Control = frmMain.PanelDockContainer_Layers
                    End If

                    LayerObj = New LayersClass(frmMain.PanelDockContainer_Layers, frmMain.DotNetBarManager1)


                    ' Multiplying by -1 and converting turns any nonzero permission into True: 1
                    ' gives -1, which CBool maps to True, and 0 stays False.
                    LayerObj.HasLayerConfigPermission = CBool(-1 * flPerm.LayerConfigOK)

                End If

            End If

        Catch ex As Exception
            HandleError(True, ex, , "CreateLayerObject")

        End Try
    End Sub


    ''' <summary>
    ''' Builds the layout views panel on the tbViews tab once, handing it the form's button image
    ''' list.
    ''' </summary>
    Public Sub CreateViewsObject()
        Try
            If LayoutViewsObj Is Nothing Then

                Dim DockItem As DockContainerItem = frmMain.DotNetBarManager1.GetItem("tbViews")
                If DockItem Is Nothing = False Then

                    If DockItem.ContainerControl IsNot Nothing Then
                        Dim TheBar As Bar = DockItem.ContainerControl
                        If TheBar.Width < gVars.MinDockContainerWidth Then
                            TheBar.Width = 200
                        End If
                    End If

                    If DockItem.Control Is Nothing = True Then
                        frmMain.PanelDockContainer_Views = New PanelDockContainer
                        frmMain.PanelDockContainer_Views.Dock = Windows.Forms.DockStyle.Fill
                        DockItem.Control = frmMain.PanelDockContainer_Views
                    End If

                    LayoutViewsObj = New LayoutViewsClass(frmMain.PanelDockContainer_Views, frmMain.Ilist_Buttons)
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, , "CreateViewsObject")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the symbol picker on tbSymbols, but only while redline editing is on. With editing
    ''' off it returns before touching SymbolObj, so a later call made after editing is switched on
    ''' can still create it.
    ''' </summary>
    Public Sub CreateSymbolObj()
        Try

            If gVars.RedlineEditIsOn = False Then
                Exit Sub
            End If

            If SymbolObj Is Nothing Then

                Dim DockItem As DockContainerItem = frmMain.DotNetBarManager1.GetItem("tbSymbols")
                If DockItem Is Nothing = False Then

                    If DockItem.ContainerControl IsNot Nothing Then
                        Dim TheBar As Bar = DockItem.ContainerControl
                        If TheBar.Width < gVars.MinDockContainerWidth Then
                            TheBar.Width = 200
                        End If
                    End If

                    If DockItem.Control Is Nothing = True Then
                        frmMain.PanelDockContainer_Symbols = New PanelDockContainer
                        frmMain.PanelDockContainer_Symbols.Dock = Windows.Forms.DockStyle.Fill
                        DockItem.Control = frmMain.PanelDockContainer_Symbols
                    End If

                    ' The symbol control is added straight into the host panel's Controls
                    ' collection and then set below to fill it.
                    SymbolObj = New FLSymbolControl.FLSymbolControl(frmMain.DotNetBarManager1)
                    frmMain.PanelDockContainer_Symbols.Controls.Add(SymbolObj)

                    With SymbolObj

                        ' Symbol refresh is suspended before the many property writes below. The
                        ' explicit refresh comes from RefreshSymbols at the end, and only when a
                        ' file is open.
                        .SuspendSymbolRefresh()

                        .BackColor = Color.White
                        .ForeColor = Color.Black

                        .Dock = DockStyle.Fill
                        .SettingsBarLocation = FLSymbolControl.FLSymbolControl.SettingsLocation.None

                        .StyleManagerStyle = gVars.Theme
                        .StyleManagerTint = gVars.ThemeTint
                        .SymbolMode = FLSymbolControl.FLSymbolControl.Symbol_Type.Both

                        .GalriNexChannel = gChannel
                        .UseWindowsGlassForForms = gVars.UseWindowsGlassForForms
                        .DebugLogFile = gVars.DebugLogFile
                        .ErrorLogFile = gVars.ErrorLogFile
                        .InDebugMode = IsDebug

                        .ImageBackColor = Color.White
                        ' Each image colour is stored as an "R,G,B" string. The property is first
                        ' cleared to an empty Color and replaced only when the string splits into
                        ' exactly three parts, so "200,100,50" gives an opaque Color.FromArgb(200,
                        ' 100, 50), while "200,100" leaves the empty Color. A non-numeric part
                        ' makes CInt throw and a part outside 0 to 255 makes FromArgb throw.
                        ' Either one ends the routine in the Catch with SymbolObj already assigned
                        ' and its handlers not attached.
                        Dim SettingStr As String = FLUser.ReadString("RedSymbolImageBackColor", "255,255,255")
                        .ImageBackColor = New Color

                        If SettingStr <> "" Then
                            Dim ColorArr() As String = SettingStr.Split(","c)
                            If ColorArr.Length = 3 Then
                                .ImageBackColor = Color.FromArgb(CInt(ColorArr(0)), CInt(ColorArr(1)), CInt(ColorArr(2)))
                            End If
                        End If

                        .ImageBorderColor = New Color
                        SettingStr = FLUser.ReadString("RedSymbolImageBorderColor", "0,0,0")
                        If SettingStr <> "" Then
                            Dim ColorArr() As String = SettingStr.Split(","c)
                            If ColorArr.Length = 3 Then
                                .ImageBorderColor = Color.FromArgb(CInt(ColorArr(0)), CInt(ColorArr(1)), CInt(ColorArr(2)))
                            End If
                        End If

                        .ImageForeColor = New Color
                        ' The default foreground string is built from Color.Red's components,
                        ' giving "255,0,0".
                        SettingStr = FLUser.ReadString("RedSymbolImageForeColor", Color.Red.R.ToString & "," & Color.Red.G.ToString & "," & Color.Red.B.ToString)
                        If SettingStr <> "" Then
                            Dim ColorArr() As String = SettingStr.Split(","c)
                            If ColorArr.Length = 3 Then
                                .ImageForeColor = Color.FromArgb(CInt(ColorArr(0)), CInt(ColorArr(1)), CInt(ColorArr(2)))
                            End If
                        End If

                        ' The colour index is fixed here, not read from settings.
                        ' SymbolObj_SymbolDoubleClicked sends it as text when original colours are
                        ' off.
                        .SymbolColorIndex = 6

                        ' Stored integers become Booleans through CBool, so any nonzero value
                        ' means True; these three flags default to 1, that is True.
                        .SymbolSortAphabetically = CBool(FLUser.ReadInt("RedSymbolSortAphabetically", 1))

                        .ImageUseBackColorAsTransparency = CBool(FLUser.ReadInt("RedSymbolImageUseBackColorAsTransparency", 1))

                        .ImageUseOriginalSymbolColors = CBool(FLUser.ReadInt("RedSymbolImageUseOriginalSymbolColors", 1))

                        ' Image sizes default to 20 x 20 for small and 35 x 35 for large when no
                        ' user setting exists.
                        Dim W As Integer = FLUser.ReadInt("RedSymbolSmallImageWidth", 20)
                        Dim H As Integer = FLUser.ReadInt("RedSymbolSmallImageHeight", 20)
                        .SmallImageSize = New Size(W, H)

                        W = FLUser.ReadInt("RedSymbolLargeImageWidth", 35)
                        H = FLUser.ReadInt("RedSymbolLargeImageHeight", 35)
                        .LargeImageSize = New Size(W, H)

                        .SymbolOriginalColors = CBool(FLUser.ReadInt("RedSymbolPlaceOriginalColors", 0))

                        ' CByte throws an OverflowException for a stored value outside 0 to 255,
                        ' which ends setup in the Catch.
                        .SymbolPlacementMode = CByte(FLUser.ReadInt("RedSymbolPlacementMode", 0))

                        .SymbolRotation = FLUser.ReadInt("RedSymbolPlaceRotation", 0)

                        ' Val reads the leading number of the stored text, so "1.5" gives 1.5 and
                        ' text with no leading digits gives 0. The default 1 is the value for
                        ' which SymbolObj_SymbolDoubleClicked computes a size from the view.
                        .SymbolScaleFactor = Val(FLUser.ReadString("RedSymbolPlaceScaleFactor", "1"))

                        .ViewStyle = CByte(FLUser.ReadInt("RedSymbolViewStyle", 3))

                    End With

                    ' A single click applies the symbol to selected entities, while a double click
                    ' inserts a new symbol.
                    AddHandler SymbolObj.SymbolClicked, AddressOf SymbolObj_SymbolClicked
                    AddHandler SymbolObj.SymbolDoubleClicked, AddressOf SymbolObj_SymbolDoubleClicked

                    ' Symbols are loaded here only when a file is open.
                    If gVars.CurrentFile <> "" Then
                        SymbolObj.RefreshSymbols(True)
                    End If

                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, , "CreateSymbolObj")
        End Try
    End Sub

    ''' <summary>
    ''' Assigns the clicked symbol to each selected redline entity. When status query 89 returns 1,
    ''' GetFirstSelEntity returns the selection count and fills EntStr with the first entity. Each
    ''' pass sets property 22 on the entity held in EntStr and then fetches the next one. Command
    ''' 216 is sent after the walk, even when the count is 0.
    ''' </summary>
    Private Sub SymbolObj_SymbolClicked(ByVal sender As Object, ByVal SymbolName As String)
        Try
            ' EntStr is a reusable buffer, with an initial capacity of 256, that the selection
            ' calls overwrite with the current entity's text.
            Dim EntStr As New System.Text.StringBuilder(256)
            Dim NumSelectedEntities As Integer

            If GetFLStatus(gChannel, 89) = 1 Then

                NumSelectedEntities = GetFirstSelEntity(gChannel, EntStr, 0)

                Dim MyEntArr(NumSelectedEntities) As Integer
                For i As Integer = 1 To NumSelectedEntities

                    ' An empty buffer is skipped rather than passed on, but the walk still
                    ' advances.
                    If EntStr.ToString <> "" Then
                        SetRedEntityProperties(gChannel, EntStr.ToString, 22, SymbolName, 0)
                    End If

                    GetNextSelEntity(gChannel, EntStr, 0)

                Next

                SendFLCommand(gChannel, 216, 0)

            End If

        Catch ex As Exception
            HandleError(True, ex, , "SymbolObj_SymbolClicked")

        End Try
    End Sub

    ''' <summary>
    ''' Places a new copy of the double-clicked symbol. When status 89 is 1 and entities are
    ''' selected, it returns at once and leaves the selection to SymbolObj_SymbolClicked.
    ''' </summary>
    Private Sub SymbolObj_SymbolDoubleClicked(ByVal sender As Object, ByVal SymbolName As String)
        Dim ColorStr As String
        Try

            If GetFLStatus(gChannel, 89) = 1 Then
                If GetNumSelectedEntities(gChannel) > 0 Then
                    Exit Sub
                End If
            End If

            ' An empty colour string is passed when original colours are kept. Otherwise the index
            ' set in CreateSymbolObj goes as text, such as "6".
            If SymbolObj.SymbolOriginalColors = True Then
                ColorStr = ""
            Else
                ColorStr = SymbolObj.SymbolColorIndex.ToString
            End If

            Dim ScaleFactor As Double

            ' Only fixed-size placement gets a numeric factor, and every other mode passes 0 to
            ' InsertRedSymbol. In fixed-size mode a configured factor other than 1 is used as is,
            ' while 1 triggers sizing relative to the visible window.
            If SymbolObj.SymbolPlacementMode = FLSymbolControl.FLSymbolControl.PlacementMode.FixedSize Then
                ScaleFactor = SymbolObj.SymbolScaleFactor
                If ScaleFactor = 1 Then

                    Dim SymbolSizeX, SymbolSizeY, Left, Top, Right, Bottom As Double

                    ' If either the symbol size or the window coordinates cannot be read, meaning
                    ' a result other than 1, the factor stays at 1.
                    If GetRedSymbolSize(gChannel, SymbolName, "", SymbolSizeX, SymbolSizeY) = 1 Then

                        If GetWindowCoords(gChannel, Left, Top, Right, Bottom) = 1 Then

                            ' Absolute differences make the view width and height positive
                            ' whatever order the corner coordinates come in.
                            Dim ViewX As Double = Math.Abs(Right - Left)
                            Dim ViewY As Double = Math.Abs(Top - Bottom)

                            ' The symbol is scaled so that it covers at least 3% of the view. When
                            ' too small, the larger of the two axis ratios is used; when too large,
                            ' the ratio is taken along the axis whose size differs more from the view.
                            ' For example, a 10 x 10 symbol in a 1000 x 800 view is below 24 and
                            ' below 30. Because 3 is greater than 2.4, the X branch is used,
                            ' giving 30 / 10 = 3.
                            If SymbolSizeY < (ViewY * 0.03) Or SymbolSizeX < (ViewX * 0.03) Then
                                'too small
                                If (ViewY * 0.03) / SymbolSizeY > (ViewX * 0.03) / SymbolSizeX Then
                                    ScaleFactor = (ViewY * 0.03) / SymbolSizeY
                                Else
                                    ScaleFactor = (ViewX * 0.03) / SymbolSizeX
                                End If
                            ElseIf SymbolSizeY > (ViewY * 0.8) Then
                                'too large
                                If Math.Abs(SymbolSizeY - ViewY) > Math.Abs(SymbolSizeX - ViewX) Then
                                    ' For example, a 950 x 1000 symbol in a 1000 x 800 view passes
                                    ' the small test and exceeds 640 in height. Since |1000 - 800|
                                    ' = 200 is more than |950 - 1000| = 50, the Y ratio 640 / 1000
                                    ' = 0.64 is used. A symbol within both limits keeps the factor
                                    ' 1.
                                    ScaleFactor = (ViewY * 0.8) / SymbolSizeY
                                Else
                                    ScaleFactor = (ViewX * 0.8) / SymbolSizeX
                                End If
                            End If

                        End If
                    End If
                End If

            Else
                ScaleFactor = 0
            End If

            ' The rotation goes through CInt, so any fractional angle is rounded to the nearest
            ' whole number, with halves going to the even value.
            InsertRedSymbol(gChannel, "", SymbolName, ScaleFactor, ColorStr, CInt(SymbolObj.SymbolRotation), 0)

        Catch ex As Exception
            HandleError(True, ex, , "SymbolObj_SymbolDoubleClicked")

        End Try
    End Sub
    ''' <summary>
    ''' Builds the redline entity list on tbRedlineEntities only while redline viewing is on.
    ''' Whether editing is allowed is passed separately through InEditMode.
    ''' </summary>
    Public Sub CreateRedlineEntitiesObj()
        Try

            If gVars.RedlineViewIsOn = False Then
                Exit Sub
            End If

            If RedlineEntitiesObj Is Nothing Then

                Dim DockItem As DockContainerItem = frmMain.DotNetBarManager1.GetItem("tbRedlineEntities")
                If DockItem Is Nothing = False Then

                    If DockItem.ContainerControl IsNot Nothing Then
                        Dim TheBar As Bar = DockItem.ContainerControl
                        If TheBar.Width < gVars.MinDockContainerWidth Then
                            TheBar.Width = 200
                        End If
                    End If

                    If DockItem.Control Is Nothing = True Then
                        frmMain.PanelDockContainer_RedlineEntities = New PanelDockContainer
                        frmMain.PanelDockContainer_RedlineEntities.Dock = Windows.Forms.DockStyle.Fill
                        DockItem.Control = frmMain.PanelDockContainer_RedlineEntities
                    End If

                    ' As with the symbol picker, the control is added to the host panel's Controls
                    ' collection and docked to fill it.
                    RedlineEntitiesObj = New RedlineEntityControl.RedlineEntityControl(frmMain.DotNetBarManager1)
                    frmMain.PanelDockContainer_RedlineEntities.Controls.Add(RedlineEntitiesObj)

                    With RedlineEntitiesObj

                        .Dock = DockStyle.Fill
                        .GalriNexChannel = gChannel
                        .InEditMode = gVars.RedlineEditIsOn
                        ' CByte throws when the stored sort type is outside 0 to 255, ending setup
                        ' in the Catch after RedlineEntitiesObj has been assigned.
                        .SortType = CByte(gVars.RedlineEntitiesObjSortType)
                        .ErrorLogFile = gVars.ErrorLogFile
                        .DebugLogFile = gVars.DebugLogFile
                        .IsDebug = IsDebug

                        ' Each display flag defaults to 1, so all five are True until a stored 0
                        ' turns one off.
                        .DisplaySymbolName = CBool(FLUser.ReadInt("RedEntityDisplaySymbolName", 1))
                        .DisplayID = CBool(FLUser.ReadInt("RedEntityDisplayID", 1))
                        .DisplayUser = CBool(FLUser.ReadInt("RedEntityDisplayUser", 1))
                        .DisplayDate = CBool(FLUser.ReadInt("RedEntityDisplayDate", 1))
                        .DisplayTime = CBool(FLUser.ReadInt("RedEntityDisplayTime", 1))

                    End With

                    ' These three events keep the main toolbar in step with changes made inside
                    ' the entity panel.
                    AddHandler RedlineEntitiesObj.FL_CurrentGroupChanged, AddressOf RedlineEntitiesObj_FL_CurrentGroupChanged
                    AddHandler RedlineEntitiesObj.FL_CurrentLayerChanged, AddressOf RedlineEntitiesObj_FL_CurrentLayerChanged
                    AddHandler RedlineEntitiesObj.FL_SelectionModeChanged, AddressOf RedlineEntitiesObj_FL_SelectionModeChanged

                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, , "CreateRedlineEntitiesObj")
        End Try
    End Sub

    ''' <summary>
    ''' A group change in the entity panel refreshes the redline tool group's status; the new name
    ''' itself is not used.
    ''' </summary>
    Private Sub RedlineEntitiesObj_FL_CurrentGroupChanged(ByVal sender As Object, ByVal GroupName As String)
        Tools.UpdateToolStatus(TOOL_GROUP.Redline)
    End Sub

    Private Sub RedlineEntitiesObj_FL_CurrentLayerChanged(ByVal sender As Object, ByVal LayerName As String)
        Tools.UpdateToolStatus(TOOL_GROUP.Redline)
    End Sub
    ''' <summary>
    ''' Mirrors the panel's selection mode onto the check state of the ID_R_SelectEntity tool,
    ''' looked up through a ThisTool wrapper over the form's DotNetBarManager.
    ''' </summary>
    Private Sub RedlineEntitiesObj_FL_SelectionModeChanged(sender As System.Object, ByVal InSelectionMode As Boolean)
        Try
            Dim MyTool As New ThisTool(frmMain.DotNetBarManager1)

            If InSelectionMode = True Then
                MyTool("ID_R_SelectEntity").Checked = True
            Else
                MyTool("ID_R_SelectEntity").Checked = False
            End If

        Catch ex As Exception
            HandleError(True, ex, , "RedlineEntitiesObj_FL_SelectionModeChanged")
        End Try
    End Sub
    Public Sub CreatePreviewObject()
        ' Guards against nested calls while the preview is being built. The flag is cleared when
        ' the call ends, whether the build succeeded, exited early or failed, so a later call can
        ' try again.
        If InCreatePreviewObject = False Then
            Try
                InCreatePreviewObject = True

                If PreviewObj Is Nothing Then

                    ' The directory panel is made first because SetPreviewFromDirPanel at the end
                    ' reads its path and file list. If it still cannot be created, that call does
                    ' nothing.
                    If DirPanel Is Nothing Then
                        CreateDirPanel()
                    End If

                    Dim CreateCatalogOK As Boolean = False
                    ' Catalog creation is passed to the preview only when the permission value is
                    ' exactly 1.
                    If flPerm.CreateCatalogOK = 1 Then
                        CreateCatalogOK = True
                    End If

                    Dim DockItem As DockContainerItem = frmMain.DotNetBarManager1.GetItem("tbPreview")
                    If DockItem Is Nothing = False Then

                        If DockItem.ContainerControl IsNot Nothing Then
                            Dim TheBar As Bar = DockItem.ContainerControl
                            If TheBar.Width < gVars.MinDockContainerWidth Then
                                TheBar.Width = 200
                            End If
                        End If

                        If DockItem.Control Is Nothing = True Then
                            frmMain.PanelDockContainer_Preview = New PanelDockContainer
                            frmMain.PanelDockContainer_Preview.Dock = Windows.Forms.DockStyle.Fill
                            DockItem.Control = frmMain.PanelDockContainer_Preview
                        End If
                    End If

                    ' The preview is built on the tab's panel at that panel's current size, with
                    ' thumbnails of 150 x 112.
                    PreviewObj = New FLBitmapClass(frmMain.PanelDockContainer_Preview, frmMain.PanelDockContainer_Preview.Width, frmMain.PanelDockContainer_Preview.Height, New Size(150, 112), CreateCatalogOK)

                    ' A construction error discards the object, so PreviewObj stays Nothing and
                    ' the next call builds from scratch.
                    If PreviewObj.HadError = True Then
                        PreviewObj = Nothing
                        'Quit now, because there is no reason to go on
                        Exit Sub
                    End If

                    ' The folder string is joined without adding a separator, so AppSettingsFolder
                    ' must already end in one for the path to name a Preview subfolder.
                    PreviewObj.BitmapDBPath = gVars.AppSettingsFolder & "Preview\"

                    ' Resize events are accepted from here on, and Resize is called once so the
                    ' preview is laid out at the panel's size before the first folder is shown.
                    PreviewObj.IgnoreResizeEvent = False

                    PreviewObj.Resize()

                    SetPreviewFromDirPanel()

                    InCreatePreviewObject = False
                End If
            Catch ex As Exception
                HandleError(True, ex, , "CreatePreviewObject")
            Finally
                InCreatePreviewObject = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Shows thumbnails for the directory panel's current folder, passing its whole file list and
    ''' the current selection. PreviewObj must already exist; CreatePreviewObject calls this only
    ''' after a successful build. With no directory panel it does nothing.
    ''' </summary>
    Public Sub SetPreviewFromDirPanel()

        If DirPanel Is Nothing = False Then
            ' A one-element array is passed for GetAllFilesInList to fill with the listed files.
            Dim MyFiles(0) As String
            DirPanel.GetAllFilesInList(MyFiles)
            PreviewObj.DisplayBitmapsForThisFolder(DirPanel.CurrentPath, MyFiles, DirPanel.SelectedFiles)

        End If

    End Sub
    ''' <summary>
    ''' Records tbFiles as the active tab, which DockTabCanBeSeen checks before it looks at bar
    ''' visibility.
    ''' </summary>
    Public Sub DirPanel_GotFocus()
        gVars.ActiveTabName = "tbFiles"
    End Sub


    ''' <summary>
    ''' Refreshes the preview when the directory panel moves to another folder, but only if the
    ''' preview exists, its tab can be seen and the new path is not empty. The folder shown is taken
    ''' from DirPanel.CurrentPath rather than from NewPath.
    ''' </summary>
    Public Sub DirPanel_DirectoryChanged(ByVal NewPath As String)

        DebugOutput("in DirPanel_DirectoryChanged: " & NewPath)

        Try

            If PreviewObj Is Nothing = False Then

                If DockTabCanBeSeen("tbPreview") = True Then
                    If NewPath <> "" Then

                        Dim MyFiles(0) As String
                        DirPanel.GetAllFilesInList(MyFiles)

                        PreviewObj.DisplayBitmapsForThisFolder(DirPanel.CurrentPath, MyFiles, DirPanel.SelectedFiles)
                    End If

                Else
                    DebugOutput("DirPanel_DirectoryChanged: tbPreview cannot be seen")
                End If
            Else
                DebugOutput("DirPanel_DirectoryChanged: PreviewObj Is Nothing")
            End If

            DebugOutput("finished DirPanel_DirectoryChanged")


        Catch ex As Exception
            HandleError(True, ex, , "DirPanel_DirectoryChanged")

        End Try
    End Sub
    ''' <summary>
    ''' Reports whether a dock tab is showing. The active tab always counts; otherwise the tab's
    ''' item must exist and sit in a visible bar whose Name equals the tab name. For example, with
    ''' tbFiles active, asking about tbPreview gives True only if its bar is visible and named
    ''' tbPreview, so an item docked into a bar with another name gives False. Any exception is
    ''' logged and gives False.
    ''' </summary>
    Public Function DockTabCanBeSeen(ByVal TabName As String) As Boolean
        Try
            DebugOutput("in DockTabCanBeSeen")
            If gVars.ActiveTabName = TabName Then
                Return True
            Else
                Dim MyDockContainerItem As DockContainerItem = frmMain.DotNetBarManager1.GetItem(TabName)
                If MyDockContainerItem Is Nothing Then
                    Return False
                Else
                    Dim ThisBar As Bar = frmMain.DotNetBarManager1.GetItemBar(MyDockContainerItem)
                    If ThisBar Is Nothing = False Then
                        If ThisBar.Visible = True Then
                            If ThisBar.Name = TabName Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
            Return False
        Catch ex As Exception
            HandleError(True, ex, , "DockTabCanBeSeen")
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Like DirPanel_GotFocus, this handler and LastViewedObj_GotFocus record their own tab name as
    ''' the active tab when their panel takes focus.
    ''' </summary>
    Public Sub GroupsObj_GotFocus()
        gVars.ActiveTabName = "tbGroups"
    End Sub

    Public Sub LastViewedObj_GotFocus()
        gVars.ActiveTabName = "tbLastViewed"
    End Sub

End Module
