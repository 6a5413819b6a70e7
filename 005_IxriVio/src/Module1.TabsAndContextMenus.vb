' Classifies files into vector, raster or other kinds, saves the instant-response startup
' settings, and drives the docking tab bars and two shared right-click menus. GetFileTypeInfo
' turns the index from IdentifyFileType into a display name plus view and convert flags. Dock bar
' VisibleChanged and MouseUp events route tab names into DockTabShowNewTab, which builds each
' panel object the first time its tab is shown. Each context menu is built once, registered under
' its name with DotNetBarManager1 and fetched again by that name, and its PopupShowing handler
' refreshes its state before display. The IncmDockBarPopUp flag must be True while the tab-align
' combo is being synced, so that the combo's change handler ignores that update.
Imports IxriVio.Declare_ConstantsEXE
Imports IxriVio.Declare_APIs

Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports IxriVio.Tools
Imports System.IO.Path
Imports DevComponents
Imports DevComponents.DotNetBar
Imports IxriVio.FLMessageBar

Partial Module Module1

#Region "Classes"
#Region "FL_Main"


#End Region

#Region "Create Docking Objects"


#End Region

#End Region

#Region "Global Variables"




#End Region

#Region "Methods"


#Region "File_Type"


    ''' <summary>
    ''' Result of GetFileTypeInfo. IsVector and IsRaster are never both True, and CanView and
    ''' CanConvert stay True only when one of them is.
    ''' </summary>
    Structure File_Type_Info

        Dim IsVector As Boolean
        Dim IsRaster As Boolean
        Dim DisplayString As String
        Dim CanConvert As Boolean
        Dim CanView As Boolean
        ''' <summary>
        ''' Raw index returned by IdentifyFileType, kept even when it is outside the mapped range 1
        ''' to 30.
        ''' </summary>
        Dim FileTypeIndex As Integer

    End Structure

    ''' <summary>
    ''' Each known index sets a display string and an internal kind (1 vector, 2 raster, 0 other),
    ''' and a second Select turns that kind into the flags. If anything throws, the error is
    ''' reported and the structure is returned as far as it was filled, so the caller may get the
    ''' index with default False flags.
    ''' </summary>
    Public Function GetFileTypeInfo(ByVal FileName As String) As File_Type_Info
        Dim FTypeInfo As New File_Type_Info
        Try
            Dim TypeIndex As Integer
            ' Indexes 1 to 30 have fixed names below; any other value, including 0 or a negative
            ' value, goes to Case Else and is named from the file extension.
            TypeIndex = IdentifyFileType(FileName)
            FTypeInfo.FileTypeIndex = TypeIndex
            ' default to True
            FTypeInfo.CanView = True
            FTypeInfo.CanConvert = True
            ' Starts at 0 so that only a matching case can mark the file as vector or raster.
            Dim FileKind As Integer = 0
            Select Case TypeIndex
                Case 1
                    FTypeInfo.DisplayString = "AutoCAD Drawing File"
                    FileKind = 1
                Case 2
                    FTypeInfo.DisplayString = "Microstation Drawing File"
                    FileKind = 1
                Case 3
                    FTypeInfo.DisplayString = "Cadkey Drawing File"
                    FileKind = 1
                Case 4
                    FTypeInfo.DisplayString = "ME10/30 Drawing File"
                    FileKind = 1
                Case 5
                    FTypeInfo.DisplayString = "Autodesk DXF File"
                    FileKind = 1
                Case 6
                    FTypeInfo.DisplayString = "AutoCAD Slide File"
                    FileKind = 1
                Case 7
                    FTypeInfo.DisplayString = "AutoCAD Drawing Web Format"
                    FileKind = 1
                Case 8
                    FTypeInfo.DisplayString = "HPGL Plot File"
                    FileKind = 1
                Case 9
                    FTypeInfo.DisplayString = "Computer Graphics Metafile"
                    FileKind = 1
                Case 10
                    FTypeInfo.DisplayString = "MTF File"
                    FileKind = 1
                Case 11
                    FTypeInfo.DisplayString = "TIFF Black & White Bitmap"
                    FileKind = 2
                Case 12
                    FTypeInfo.DisplayString = "CALS-Group4 Bitmap"
                    FileKind = 2
                Case 13
                    FTypeInfo.DisplayString = "Intergraph Raster File"
                    FileKind = 2
                Case 14
                    FTypeInfo.DisplayString = "GTX Raster Bitmap"
                    FileKind = 2
                Case 15
                    FTypeInfo.DisplayString = "Windows Bitmap"
                    FileKind = 2
                Case 16
                    FTypeInfo.DisplayString = "Compuserve GIF File"
                    FileKind = 2
                Case 17
                    FTypeInfo.DisplayString = "PCX Color Bitmap"
                    FileKind = 2
                Case 18
                    FTypeInfo.DisplayString = "JPEG Bitmap"
                    FileKind = 2
                Case 19
                    ' Types 19, 20 and 21 get a name but kind 0, so they come out neither viewable
                    ' nor convertible.
                    FTypeInfo.DisplayString = "GalriNex Redline File"
                    FileKind = 0
                Case 20
                    FTypeInfo.DisplayString = "GalriNex LINK File"
                    FileKind = 0
                Case 21
                    FTypeInfo.DisplayString = "DXF Binary File"
                    FileKind = 0
                Case 22
                    FTypeInfo.DisplayString = "Image Systems RLC Bitmap"
                    FileKind = 2
                Case 23
                    FTypeInfo.DisplayString = "PCX Black & White Bitmap"
                    FileKind = 2
                Case 24
                    FTypeInfo.DisplayString = "TIFF Color Bitmap"
                    FileKind = 2
                Case 25
                    FTypeInfo.DisplayString = "Targa Image file"
                    FileKind = 2
                Case 26
                    FTypeInfo.DisplayString = "Windows Metafile"
                    FileKind = 1
                Case 27
                    FTypeInfo.DisplayString = "PNG Bitmap"
                    FileKind = 2
                Case 28
                    FTypeInfo.DisplayString = "Inventor Drawing File"
                    FileKind = 1
                Case 29
                    FTypeInfo.DisplayString = "SolidWorks Drawing File"
                    FileKind = 1
                Case 30
                    FTypeInfo.DisplayString = "Jedmics C4 Bitmap"
                    FileKind = 2
                Case Else

                    ' Example: "plan.abc" gives ".abc" from Path.GetExtension, the dot is stripped
                    ' to "abc", and the display string becomes "ABC File". A name with no
                    ' extension gives an empty extension and the string " File".
                    Dim strExt As String
                    strExt = GetExtension(FileName)
                    ' Path.GetExtension keeps the leading dot, so it is removed before the name is
                    ' upper-cased.
                    If Left(strExt, 1) = "." Then
                        strExt = Right(strExt, Len(strExt) - 1)
                    End If

                    FileKind = 0
                    FTypeInfo.DisplayString = UCase(strExt) & " File"
            End Select

            ' FileKind 1 marks vector and 2 marks raster. Any other value leaves both flags False
            ' and also clears the CanView and CanConvert defaults set above, so types 19, 20, 21
            ' and unknown types are neither viewable nor convertible.
            Select Case FileKind
                Case 1
                    FTypeInfo.IsRaster = False
                    FTypeInfo.IsVector = True
                Case 2
                    FTypeInfo.IsRaster = True
                    FTypeInfo.IsVector = False
                Case Else
                    FTypeInfo.IsRaster = False
                    FTypeInfo.IsVector = False
                    FTypeInfo.CanView = False
                    FTypeInfo.CanConvert = False
            End Select
            ' Setting the function name supplies the return value when the Try block ends
            ' normally.
            GetFileTypeInfo = FTypeInfo
        Catch e As Exception
            HandleError(True, e, "", NameOf(GetFileTypeInfo))
            Return FTypeInfo
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Stores the standby and stealth options as 1 or 0 under the user keys "IR_Standby" and
    ''' "IR_Preload", and keeps a shortcut in the user's Startup folder in step with the stealth
    ''' option.
    ''' </summary>
    Public Sub SaveInstantResponseSettings()
        Dim FL_LnkFile As String

        ' Windows runs shortcuts in the Startup folder at logon, so while this file exists the
        ' executable starts with the "/st" argument.
        FL_LnkFile = Environment.GetFolderPath(Environment.SpecialFolder.Startup) & "\" & "FL_IR_13.lnk"
        Try
            ' Standby is written on its own and does not affect the startup shortcut.
            If gVars.UseStandbyMode = True Then
                Call FLUser.WriteInt("IR_Standby", 1)
            Else
                Call FLUser.WriteInt("IR_Standby", 0)
            End If
            If gVars.UseStealthMode = True Then
                Call FLUser.WriteInt("IR_Preload", 1)
                ' An existing shortcut is deleted first so that a new one is always written from
                ' the current executable path and title.
                If File.Exists(FL_LnkFile) Then
                    File.Delete(FL_LnkFile)
                End If
                Dim RetVal As Integer
                RetVal = CreateShortCut(Application.ExecutablePath, "/st", FL_LnkFile, gVars.AppTitle)
            Else
                Call FLUser.WriteInt("IR_Preload", 0)
                ' Turning stealth mode off only removes the shortcut, so the program is no longer
                ' launched at logon.
                If File.Exists(FL_LnkFile) Then
                    File.Delete(FL_LnkFile)
                End If
            End If
        Catch e As Exception
            HandleError(True, e, "", NameOf(SaveInstantResponseSettings))
        End Try
    End Sub

 
#Region "WinCollection Events"
    ''' <summary>
    ''' Runs when the window collection reports that its last window has closed, and passes False to
    ''' OpenGalriNexWindow.
    ''' </summary>
    Private Sub WinCollection_LastWindowClosed() Handles FL_Wind_Collection.LastWindowClosed

        Call DebugOutput("WinCollection_LastWindowClosed")


        OpenGalriNexWindow(False)

        Exit Sub

    End Sub


    ''' <summary>
    ''' After the collection switches to tabbed display, the toolbars and file panel are refreshed
    ''' from the current channel with SetNavPanel left at True.
    ''' </summary>
    Private Sub FL_Wind_Collection_SwitchedToTabs() Handles FL_Wind_Collection.SwitchedToTabs
        DebugOutput("FL_Wind_Collection_SwitchedToTabs")
        GetSettingsfromCurrentChannel()
        Exit Sub

    End Sub

#End Region


#Region "IncmStatusBar"

#Region "Bar_VisibleChanged"

    ''' <summary>
    ''' Refreshes the line width combo and all tool states, then points the Files panel at
    ''' gVars.CurrentFile when that panel's container is visible. Passing False for SetNavPanel
    ''' leaves the Files panel untouched.
    ''' </summary>
    Private Sub GetSettingsfromCurrentChannel(Optional ByVal SetNavPanel As Boolean = True)

        Try

            Call FillLineWidthCombo(True)
            Call UpdateToolStatus(TOOL_GROUP.All)
            ' DoEvents processes pending window messages before the file panel is updated, so
            ' other event handlers can run at this point.
            Application.DoEvents()

            If DockContainerNameIsVisible("tbFiles") Then
                If SetNavPanel = True Then

                    ' The panel path is synced only when the smart file list option is on and the
                    ' panel has been created.
                    If gVars.UseSmartFileList = True And Not (IsNothing(DirPanel)) Then

                        DirPanel.FullPath = gVars.CurrentFile

                        ' Focus moves to the panel only when Files is the active tab, so
                        ' refreshing does not take focus from another tab.
                        If gVars.ActiveTabName = "tbFiles" Then
                            DirPanel.SetFocus()
                        End If
                    End If
                End If

            End If


            Exit Sub
        Catch e As Exception
            HandleError(True, e, "", NameOf(GetSettingsfromCurrentChannel))
        End Try

    End Sub

    ''' <summary>
    ''' Handler for dock bars. It acts only on dock containers outside the document area and only
    ''' when the bar becomes visible, making sure the tab being shown has its content created.
    ''' </summary>
    Public Sub bar_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim bar As DevComponents.DotNetBar.Bar
        Try


            bar = sender

            If bar.LayoutType = eLayoutType.DockContainer And Not (bar.DockSide = eDockSide.Document) Then
                If (bar.Visible = True) Then
                    ' get the first visible item in the bar and show it

                    If Not (bar.SelectedDockContainerItem Is Nothing) Then
                        Call DockTabShowNewTab(bar.SelectedDockContainerItem.Name)


                    ElseIf bar.VisibleItemCount = 1 Then
                        For Each item As DockContainerItem In bar.Items
                            If item.Visible = True Then
                                Call DockTabShowNewTab(item.Name)
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

        Catch e1 As Exception
            HandleError(True, e1, "", NameOf(bar_VisibleChanged))
        End Try
    End Sub
#End Region

#Region "DockTabShowNewTab"
    ''' <summary>
    ''' Builds a tab's panel object on its first show and refreshes some panels on later shows. Tab
    ''' names not listed are ignored, and an empty name returns before anything is done.
    ''' </summary>
    Public Sub DockTabShowNewTab(ByVal TabName As String)
        If TabName = "" Then Exit Sub ' no tab selected

        Try


            Select Case TabName

                Case "tbFiles"
                    If DirPanel Is Nothing Then CreateDirPanel()


                Case "tbLastViewed"

                    If LastViewedObj Is Nothing Then
                        CreateLastViewedObject()
                    End If

                ' The first show creates the groups object. Later shows call Refresh on the
                ' existing object instead.
                Case "tbGroups"
                    ' it is shown for the first time, we want to refresh the listview
                    If GroupsObj Is Nothing Then
                        CreateGroupsObject()
                    Else
                        GroupsObj.Refresh()
                    End If
                ' On later shows the existing preview is updated from the directory panel's
                ' selection.
                Case "tbPreview"
                    If PreviewObj Is Nothing Then
                        CreatePreviewObject()
                    Else
                        Call SetPreviewFromDirPanel()
                    End If


                ' The layer list is refreshed on every show, before the permission check, so a
                ' user without permission still sees the layers.
                Case "tbLayers"
                    If LayerObj Is Nothing Then
                        CreateLayerObject()
                    End If

                    LayerObj.Refresh(False)

                    ' A permission value of 0 shows this message each time the Layers tab is
                    ' shown. Exit Sub only leaves the method, as this is the last step for this
                    ' case.
                    If flPerm.LayerManipulateOK = 0 Then
                        Call MsgboxA("You do not have permission to manipulate layers!", Nothing, MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If

                Case "tbViews"
                    If LayoutViewsObj Is Nothing Then
                        CreateViewsObject()
                    End If
                    LayoutViewsObj.Refresh()

                Case "tbRedlineEntities"
                    If RedlineEntitiesObj Is Nothing Then
                        CreateRedlineEntitiesObj()
                    End If

                    RefreshRedlineEntitiesObj(False)
                Case "tbSymbols"
                    If SymbolObj Is Nothing Then
                        CreateSymbolObj()
                    End If
                Case "tbOverLook"
                    ' With a channel number of 0 or less, no overview object is created and the
                    ' tab stays empty.
                    If gChannel > 0 Then
                        If OverLookObj Is Nothing Then
                            CreateOverlookObject()
                        End If
                    End If
            End Select
        Catch e As Exception
            HandleError(True, e, "", NameOf(DockTabShowNewTab))
        End Try

    End Sub

#End Region


#End Region


#Region "Bar_MouseUp"
    ''' <summary>
    ''' Right-clicking a docked side container opens the shared tab-bar menu at the click point. Any
    ''' mouse-up on such a bar also records the selected tab in gVars.ActiveTabName, which
    ''' GetSettingsfromCurrentChannel checks before giving focus.
    ''' </summary>
    Public Sub bar_MouseUp(ByVal sender As Object, e As System.Windows.Forms.MouseEventArgs)


        Try
            Dim bar As DevComponents.DotNetBar.Bar
            bar = sender

            If bar.LayoutType = eLayoutType.DockContainer And Not (bar.DockSide = eDockSide.Document) Then


                If (e.Button = MouseButtons.Right) Then

                    ' Leaving here on a floating bar also skips the ActiveTabName update below.
                    If (bar.BarState = eBarState.Floating) Then Exit Sub
                    Dim pos As New Point
                    ' The mouse position is in bar client coordinates. It is converted to screen
                    ' coordinates before it is passed to PopupMenu.
                    pos = bar.PointToScreen(e.Location)

                    Dim MyMenu As ButtonItem

                    MyMenu = CreateTabBarContextMenu()

                    ' The menu is shared by every bar, so the source control is how its handlers
                    ' know which bar to read and change.
                    MyMenu.SetSourceControl(bar)
                    MyMenu.PopupMenu(pos)

                End If


                If Not (bar.SelectedDockContainerItem Is Nothing) Then
                    gVars.ActiveTabName = bar.SelectedDockContainerItem.Name


                End If

            End If

            Exit Sub
        Catch e1 As Exception
            HandleError(True, e1, "", NameOf(bar_MouseUp))


        End Try
    End Sub
#End Region


#Region "Create_TabBar_ContextMenu"
    ''' <summary>
    ''' Returns the one tab-bar menu held by DotNetBarManager1, building and registering it on the
    ''' first call. If building throws, the error is reported and the return is Nothing or a partly
    ''' built menu.
    ''' </summary>
    Private Function CreateTabBarContextMenu() As ButtonItem
        Dim contextMenu As ButtonItem
        contextMenu = Nothing
        Try

            ' Looking up the registered menu first keeps the menu from being registered twice and
            ' its handlers from being attached twice.
            contextMenu = frmMain.DotNetBarManager1.GetItem("BarContextMenu")

            If Not contextMenu Is Nothing Then
                Return contextMenu
            Else

                contextMenu = New ButtonItem
                contextMenu.Name = "BarContextMenu"
                contextMenu.GlobalName = "BarContextMenu"

                contextMenu.Style = eDotNetBarStyle.StyleManagerControlled

                contextMenu.AutoExpandOnClick = True

                AddHandler contextMenu.PopupShowing, AddressOf TabBarContextMenu_PopupShowing


                ' *****************************************************************
                ' define Tab Position - Bottom, Left, Top. Right subitem
                ' *****************************************************************
                Dim cbi As New ComboBoxItem
                ' PopupShowing finds the combo by this name. The four item texts must match the
                ' strings used in both alignment handlers exactly.
                cbi.Name = "cboTabAlign"
                cbi.Caption = "Tab Align: "
                cbi.ComboWidth = 120
                cbi.DropDownHeight = 106
                cbi.DropDownWidth = 120
                cbi.ItemHeight = 14
                cbi.Tooltip = "Set Tab Alignment"
                With cbi
                    .Items.Add("Tabs Align Left")
                    .Items.Add("Tabs Align Right")
                    .Items.Add("Tabs Align Top")
                    .Items.Add("Tabs Align Bottom")
                End With
                AddHandler cbi.SelectedIndexChanged, AddressOf cboTabAlign_SelectedIndexChanged
                contextMenu.SubItems.Add(cbi)


                ' Registration is what allows GetItem above to find this menu on later calls.
                frmMain.DotNetBarManager1.RegisterPopup(contextMenu)

                Return contextMenu
            End If


        Catch e As Exception
            HandleError(True, e, "", NameOf(CreateTabBarContextMenu))
            Return contextMenu

        End Try


    End Function
#If False Then ' also declared in Module1.vb, whose copy is built
    ''' <summary>
    ''' True only while TabBarContextMenu_PopupShowing is running, so that
    ''' cboTabAlign_SelectedIndexChanged can skip changes made in code.
    ''' </summary>
    Public IncmDockBarPopUp As Boolean
#End If


    ''' <summary>
    ''' Sets the combo to the current tab alignment of the bar that opened the menu. The flag is set
    ''' first so the SelectedIndexChanged that this assignment raises returns at once, and Finally
    ''' clears it even when an error occurs.
    ''' </summary>
    Private Sub TabBarContextMenu_PopupShowing(ByVal sender As Object, ByVal e As EventArgs)
        Try


            IncmDockBarPopUp = True
            Dim popMenu As ButtonItem
            popMenu = DirectCast(sender, ButtonItem)

            Dim bar As DevComponents.DotNetBar.Bar
            bar = DirectCast(popMenu.SourceControl, DevComponents.DotNetBar.Bar)

            Dim cbi As ComboBoxItem
            cbi = DirectCast(popMenu.SubItems("cboTabAlign"), ComboBoxItem)

            ' Any alignment other than these four leaves the combo's previous selection as it was.
            Select Case bar.DockTabAlignment
                Case eTabStripAlignment.Bottom
                    cbi.SelectedItem = "Tabs Align Bottom"
                Case eTabStripAlignment.Top
                    cbi.SelectedItem = "Tabs Align Top"
                Case eTabStripAlignment.Left
                    cbi.SelectedItem = "Tabs Align Left"
                Case eTabStripAlignment.Right
                    cbi.SelectedItem = "Tabs Align Right"
            End Select

            Exit Sub
        Catch e1 As Exception
            HandleError(True, e1, "", NameOf(TabBarContextMenu_PopupShowing))
        Finally

            IncmDockBarPopUp = False
        End Try
    End Sub

    ''' <summary>
    ''' Applies the user's choice to the bar that opened the menu, found through the combo's parent
    ''' menu and its SourceControl. The bar is changed only when its alignment differs, and the new
    ''' value is also kept in bar.Tag.
    ''' </summary>
    Private Sub cboTabAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Returns early while PopupShowing is syncing the combo, so that syncing does not write
        ' the alignment back to the bar.
        If IncmDockBarPopUp = True Then Exit Sub
        Try


            Dim cbi As ComboBoxItem
            cbi = DirectCast(sender, ComboBoxItem)
            Dim bar As DevComponents.DotNetBar.Bar
            bar = DirectCast(DirectCast(cbi.Parent, ButtonItem).SourceControl, DevComponents.DotNetBar.Bar)
            Select Case CStr(cbi.SelectedItem)
                Case "Tabs Align Bottom"
                    If Not (bar.DockTabAlignment = eTabStripAlignment.Bottom) Then
                        bar.DockTabAlignment = eTabStripAlignment.Bottom
                        bar.Tag = bar.DockTabAlignment
                    End If
                Case "Tabs Align Left"
                    If Not (bar.DockTabAlignment = eTabStripAlignment.Left) Then
                        bar.DockTabAlignment = eTabStripAlignment.Left
                        bar.Tag = bar.DockTabAlignment
                    End If
                Case "Tabs Align Right"
                    If Not (bar.DockTabAlignment = eTabStripAlignment.Right) Then
                        bar.DockTabAlignment = eTabStripAlignment.Right
                        bar.Tag = bar.DockTabAlignment
                    End If

                Case "Tabs Align Top"
                    If Not (bar.DockTabAlignment = eTabStripAlignment.Top) Then
                        bar.DockTabAlignment = eTabStripAlignment.Top
                        bar.Tag = bar.DockTabAlignment
                    End If
            End Select
        Catch e1 As Exception
            HandleError(True, e1, "", NameOf(cboTabAlign_SelectedIndexChanged))
        End Try
    End Sub
#End Region


#Region "Create_SelectedEntity_ContextMenu"
    ''' <summary>
    ''' Returns the one selected-entity menu, built once with five items and registered by name,
    ''' like the tab-bar menu. PopupShowing changes only the Create Symbol and Properties items, so
    ''' Duplicate, Move and Delete keep their default visibility.
    ''' </summary>
    Private Function CreateSelectedEntityContextMenu() As ButtonItem
        Dim contextMenu As ButtonItem
        contextMenu = Nothing
        Try


            contextMenu = frmMain.DotNetBarManager1.GetItem("SelectedEntityContextMenu")

            If Not contextMenu Is Nothing Then
                Return contextMenu
            Else

                contextMenu = New ButtonItem
                contextMenu.Name = "SelectedEntityContextMenu"
                contextMenu.GlobalName = "SelectedEntityContextMenu"

                contextMenu.Style = eDotNetBarStyle.StyleManagerControlled

                contextMenu.AutoExpandOnClick = True

                AddHandler contextMenu.PopupShowing, AddressOf SelectedEntityContextMenu_PopupShowing


                ' ****************************************************************************
                ' add subitems, in the popupshowing event we determine what items are visible
                ' ****************************************************************************

                Dim SubButton As New ButtonItem
                SubButton.Name = "cmRL_DuplicateEntity"
                SubButton.Text = "Duplicate Entity"
                AddHandler SubButton.Click, AddressOf cmRL_DuplicateEntityMenu_Clicked
                contextMenu.SubItems.Add(SubButton)

                SubButton = New ButtonItem
                SubButton.Name = "cmRL_MoveEntity"
                SubButton.Text = "Move"
                AddHandler SubButton.Click, AddressOf cmRL_MoveEntityMenu_Clicked
                contextMenu.SubItems.Add(SubButton)

                SubButton = New ButtonItem
                SubButton.Name = "cmRL_DeleteEntity"
                SubButton.Text = "Delete"
                AddHandler SubButton.Click, AddressOf cmRL_DeleteEntityMenu_Clicked
                contextMenu.SubItems.Add(SubButton)

                SubButton = New ButtonItem
                SubButton.Name = "cmRL_CreateSymbol"
                SubButton.Text = "Create a Symbol"
                SubButton.Tooltip = "Create a Symbol from the Selected Entities"
                AddHandler SubButton.Click, AddressOf cmRL_CreateSymbolMenu_Clicked
                contextMenu.SubItems.Add(SubButton)

                SubButton = New ButtonItem
                ' BeginGroup draws a separator above Properties.
                SubButton.BeginGroup = True
                SubButton.Name = "cmRL_Properties"
                SubButton.Text = "Properties"
                AddHandler SubButton.Click, AddressOf cmRL_PropertiesMenu_Clicked
                contextMenu.SubItems.Add(SubButton)


                frmMain.DotNetBarManager1.RegisterPopup(contextMenu)

                Return contextMenu
            End If
        Catch e As Exception
            HandleError(True, e, "", NameOf(CreateSelectedEntityContextMenu))

            Return contextMenu

        End Try
    End Function

    ''' <summary>
    ''' With status 1, Create Symbol and Properties are both shown. Any other status hides Create
    ''' Symbol and shows Properties only when exactly one entity is selected; for example, status 2
    ''' with three entities selected hides both. With nothing selected, both are hidden.
    ''' </summary>
    Private Sub SelectedEntityContextMenu_PopupShowing(ByVal sender As Object, ByVal e As EventArgs)
        Try


            Dim popMenu As ButtonItem
            popMenu = DirectCast(sender, ButtonItem)

            Dim FL_STATUS As Integer
            ' The click handlers send status 1 to the redline routines and status 2 to the link
            ' routines, and do nothing for any other value.
            FL_STATUS = GetFLStatus(gChannel, 89)

            Dim NumSelected As Integer
            NumSelected = GetNumSelectedEntities(gChannel)
            If NumSelected > 0 Then
                If FL_STATUS = 1 Then
                    popMenu.SubItems("cmRL_CreateSymbol").Visible = True
                    popMenu.SubItems("cmRL_Properties").Visible = True
                Else
                    popMenu.SubItems("cmRL_CreateSymbol").Visible = False
                    If NumSelected = 1 Then
                        popMenu.SubItems("cmRL_Properties").Visible = True
                    Else
                        popMenu.SubItems("cmRL_Properties").Visible = False
                    End If

                End If
            Else
                popMenu.SubItems("cmRL_CreateSymbol").Visible = False
                popMenu.SubItems("cmRL_Properties").Visible = False
            End If
        Catch e1 As Exception
            HandleError(True, e1, "", NameOf(SelectedEntityContextMenu_PopupShowing))
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when something is selected. A status other than 1 or 2 makes the click do nothing.
    ''' </summary>
    Private Sub cmRL_DuplicateEntityMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Try


            If GetNumSelectedEntities(gChannel) > 0 Then
                Dim FL_STATUS As Integer
                FL_STATUS = GetFLStatus(gChannel, 89)
                If FL_STATUS = 1 Then

                    Call DuplicateSelectedRedlineEntities(gChannel)
                ElseIf FL_STATUS = 2 Then
                    Call DuplicateSelectedLinks(gChannel)
                End If
            End If

        Catch e1 As Exception
            HandleError(True, e1, "", NameOf(cmRL_DuplicateEntityMenu_Clicked))
        End Try
    End Sub

    Private Sub cmRL_MoveEntityMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If GetNumSelectedEntities(gChannel) > 0 Then
                Dim FL_STATUS As Integer
                FL_STATUS = GetFLStatus(gChannel, 89)
                If FL_STATUS = 1 Then

                    Call MoveSelectedRedlineEntities(gChannel)
                ElseIf FL_STATUS = 2 Then
                    Call MoveSelectedLinks(gChannel)
                End If
            End If

        Catch e1 As Exception
            HandleError(True, e1, "", NameOf(cmRL_MoveEntityMenu_Clicked))
        End Try

    End Sub

    ''' <summary>
    ''' Collects every selected ID before deleting any entity, so the selection is fully read before
    ''' it changes. Redline IDs are passed as strings and link IDs as integers.
    ''' </summary>
    Private Sub cmRL_DeleteEntityMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim FL_STATUS As Integer
        Dim sb As New System.Text.StringBuilder(100)
        Try


            Dim Result As Integer
            Dim selEntityIDArray() As String
            ' An upper bound of -1 makes an empty array. Each append grows it by one, so the first
            ' ID lands at index 0, and with no IDs the delete loop does not run.
            ReDim selEntityIDArray(-1)

            If GetNumSelectedEntities(gChannel) > 0 Then

                FL_STATUS = GetFLStatus(gChannel, 89)


                Dim SubIndex As Integer
                SubIndex = 0

                Result = GetFirstSelEntity(gChannel, sb, SubIndex)
                ' A result of 0 ends the walk. Empty ID strings are skipped, not stored.
                While Not (Result = 0)
                    If Not (sb.ToString = "") Then


                        ReDim Preserve selEntityIDArray(UBound(selEntityIDArray) + 1)
                        selEntityIDArray(UBound(selEntityIDArray)) = sb.ToString

                    End If

                    ' The builder is cleared so the next ID does not get appended to the previous
                    ' one.
                    sb.Length = 0

                    Result = GetNextSelEntity(gChannel, sb, SubIndex)

                End While
                Dim strID As String
                For Each strID In selEntityIDArray
                    If FL_STATUS = 1 Then
                        ' delete it
                        Call DeleteRedEntity(gChannel, strID, 0)
                    ElseIf FL_STATUS = 2 Then
                        ' A link ID that CInt cannot convert throws into the Catch block, which
                        ' skips the remaining deletions and the redraw.
                        Call DeleteLinkEntity(gChannel, CInt(strID), 0)
                    End If

                Next


                ' Redraw the view once, after all the entities above are deleted.
                Result = SendFLCommand(gChannel, eFL_Cmd.VIRTREGEN, 0)


            End If

        Catch e1 As Exception
            HandleError(True, e1, "", NameOf(cmRL_DeleteEntityMenu_Clicked))

        End Try
    End Sub

    ''' <summary>
    ''' Posts the same draw-window command for a redline selection of any size, but for a link
    ''' selection only when exactly one entity is selected, matching the visibility rules in
    ''' PopupShowing.
    ''' </summary>
    Private Sub cmRL_PropertiesMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim NumSelected As Integer
            NumSelected = GetNumSelectedEntities(gChannel)
            If NumSelected > 0 Then
                Dim FL_STATUS As Integer
                FL_STATUS = GetFLStatus(gChannel, 89)
                If FL_STATUS = 1 Then
                    Call PostDrawWndCommand(gChannel, 273, New IntPtr(1403), IntPtr.Zero)
                ElseIf FL_STATUS = 2 Then
                    If NumSelected = 1 Then
                        Call PostDrawWndCommand(gChannel, 273, New IntPtr(1403), IntPtr.Zero)
                    End If

                End If
            End If
        Catch e1 As Exception
            HandleError(True, e1, "", NameOf(cmRL_PropertiesMenu_Clicked))
        End Try
    End Sub
#End Region

#End Region

End Module
