' Keeps the main window's DotNetBar toolbars, menu items and dock tabs in line with the redline,
' link and tab flags held in gVars, and decides whether printing is allowed.
' SetRedlineMenusAndBars and SetLinkMenusAndBars set their own menu items from the edit flags and
' then hand off to SetToolbarVisibility, which shows or hides the bars and tabs built earlier by
' the Create*Toolbar routines. Those routines fill each bar with copies of items registered in
' frmMain.DotNetBarManager1, so toolbar buttons and menu entries share names and images.
' ResetRedLinkToolStates asks the viewer engine for status codes on gChannel and moves the
' checkmarks to match, using GetSelectedTool to turn the engine's draw mode into an item name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports DevComponents.DotNetBar
Imports System.Windows.Forms.ToolStripItem
Imports System.IO
Imports FLSymbolControl
Imports DevComponents.DotNetBar.Controls

Partial Module Tools

    ''' <summary>
    ''' Cleared in the Finally of ResetRedLinkToolStates on every path that reaches its Try,
    ''' including the error path; the early exit when no menu exists returns before the Try and
    ''' leaves it unchanged.
    ''' </summary>
    Private IsUpdatingTools As Boolean
    Private LastViewString As String = ""
    Private IsInToolDropdown As Boolean
    Private mToolTip As System.Windows.Forms.ToolTip
    Dim mLastListIndex As Integer

    Dim mCurrentTint As System.Drawing.Color
    Dim mTintSelected As Boolean = False
    Private mInFillThemeCombo As Boolean = False
    Private mInFillInterfaceStyleCombo As Boolean = False

    Public mFillingBackgroundColorCombo As Boolean = False

    ''' <summary>
    ''' Returns True only when a printer is installed, the PrintOK permission is nonzero and the
    ''' file to print is not a PDF; any unexpected error is reported and yields False.
    ''' </summary>
    Public Function IsOKToPrint() As Boolean
        Dim OneCADFileLoaded As Boolean = False
        Try
            Try
                ' A failure to enumerate printers is reported through one of the catches below but
                ' does not return, so the permission and file checks still decide the result.
                If PrinterSettings.InstalledPrinters.Count = 0 Then
                    Return False
                End If
            Catch ex As System.ComponentModel.Win32Exception
                HandleError(True, Nothing, ex.Message & "  Make sure that the Printer Spooler service is enabled.", "IsOKToPrint")
            Catch Exc As Exception
                HandleError(True, Exc, , "IsOKToPrint")
            End Try

            DebugOutput("IsOKToPrint: after checking for printers")

            ' IMPORTANT: DON'T disable the print menu item based on whether any CAD
            ' files are loaded, because CMD printing can load a PDF sheet without a 
            ' CAD file loaded
            If flPerm.PrintOK = 0 Then
                Return False
            End If

            ' GetFilesToActUpon supplies the selection; when it holds two or more names, only the
            ' entry at index 1 is tested for a PDF extension.
            Dim Files() As String = GetFilesToActUpon()

            DebugOutput("IsOKToPrint: Files.Length = " & Files.Length.ToString)

            ' For example {"a.dwg", "b.pdf"} gives False because Files(1) ends in .pdf, while
            ' {"a.dwg", "b.dwg"} gives True.
            If Files.Length > 1 Then
                If LCase(Path.GetExtension(Files(1))) = ".pdf" Then
                    Return False
                Else
                    OneCADFileLoaded = True
                End If
            Else
                ' OneCADFileLoaded is still False here, so this branch depends only on whether a
                ' current file is set. LCase makes the test case-blind: "Plan.PDF" leaves the
                ' result False, "Plan.dwg" sets it True.
                If (Not OneCADFileLoaded) AndAlso (gVars.CurrentFile <> "") Then
                    If LCase(Path.GetExtension(gVars.CurrentFile)) <> ".pdf" Then OneCADFileLoaded = True
                End If
            End If

            Return OneCADFileLoaded

        Catch ex As Exception
            HandleError(True, ex, , "IsOKToPrint")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Sets the check on the ID_OverLook button from whether the tbOverLook dock container is
    ''' visible right now, so it must run after that container's visibility has been changed.
    ''' </summary>
    Public Sub SetOverLookButtonStatus()
        Try
            Dim DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager = frmMain.DotNetBarManager1

            Dim OverLookContainerItem As DevComponents.DotNetBar.DockContainerItem = CType(DotNetBarManager1.GetItem("tbOverLook"), DevComponents.DotNetBar.DockContainerItem)
            Dim ItemTool As New ThisTool(DotNetBarManager1)
            If DockContainerIsVisible(OverLookContainerItem) Then
                ItemTool("ID_OverLook").Checked = True
            Else
                ItemTool("ID_OverLook").Checked = False
            End If

        Catch ex As Exception
            HandleError(True, ex, , "SetOverLookButtonStatus")
        End Try
    End Sub

    ''' <summary>
    ''' Every redline menu item takes the same visibility as RedlineEditIsOn, so all thirteen appear
    ''' or disappear together.
    ''' </summary>
    Public Sub SetRedlineMenusAndBars()

        Dim DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager = frmMain.DotNetBarManager1
        Try
            DotNetBarManager1.GetItem("mR_PlaceViewMark").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Leader").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Note").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Line").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Box").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Circle").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Arcs").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Pline").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Cloud").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Sketch").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_Sticky").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mR_InsertSymbol").Visible = gVars.RedlineEditIsOn
            DotNetBarManager1.GetItem("mRedlineEdit").Visible = gVars.RedlineEditIsOn

            ' Bars and dock tabs are updated first, and only then, while editing is on, event 1001
            ' is raised on gChannel through FL_EventCallBack.
            SetToolbarVisibility()
            If gVars.RedlineEditIsOn Then
                FL_EventCallBack(gChannel, 1001, IntPtr.Zero)
            End If

        Catch ex As Exception
            HandleError(True, ex, , "SetRedlineMenusAndBars")
        End Try
    End Sub

    Public Sub SetToolbarVisibility()
        'This Sub doesn't modify the set of toolstrip items...it just shows/hides the extant items
        'In order for any new items to appear, CreateMenu should be called immediately after this
        'Call SetToolbarVisibility() 

        Try
            'TOOLSTRIP
            Dim ToolBar1 As DevComponents.DotNetBar.Bar = frmMain.DotNetBarManager1.Bars("FunctionBar")
            ' The function bar depends only on its own preference flag, not on any edit mode.
            If gVars.UseFunctionToolbar Then
                ToolBar1.Show()
            Else
                ToolBar1.Hide()
            End If

            ToolBar1 = frmMain.DotNetBarManager1.Bars("LinkBar")
            ' The link bar needs both the user preference and link editing to be on; turning
            ' either off hides it.
            If gVars.UseLinkToolbar And gVars.LinkEditIsOn Then
                ToolBar1.Show()
            Else
                ToolBar1.Hide()
            End If

            ToolBar1 = frmMain.DotNetBarManager1.Bars("RedlineBar")
            Dim RedEntityBar As DevComponents.DotNetBar.Bar = frmMain.DotNetBarManager1.Bars("RedEntity")
            ' The redline bar, the RedEntity bar and the symbols tab can only appear while redline
            ' editing is on; outside editing all three are hidden whatever the user preferences
            ' say.
            If gVars.RedlineEditIsOn Then
                If gVars.UseRedlineToolbar Then
                    ToolBar1.Show()
                Else
                    ToolBar1.Hide()
                End If

                If gVars.UseRedEntityToolbar Then
                    RedEntityBar.Show()
                Else
                    RedEntityBar.Hide()
                End If

                If gVars.UseSymbolsTab Then
                    SetDockContainerVisibleByName("tbSymbols", True)
                Else
                    SetDockContainerVisibleByName("tbSymbols", False)
                End If
            Else
                ToolBar1.Hide()
                RedEntityBar.Hide()
                SetDockContainerVisibleByName("tbSymbols", False)
            End If

            ' Editing takes precedence over viewing. RedlineOn shows the entities tab in both edit
            ' and view mode, RedlineEditOnly shows it only while editing, and with neither mode on
            ' it is always hidden. For example, view-only with RedlineEditOnly hides the tab.
            If gVars.RedlineEditIsOn Then
                If gVars.UseRedlineEntitiesTab = USE_TAB.RedlineOn Or gVars.UseRedlineEntitiesTab = USE_TAB.RedlineEditOnly Then
                    SetDockContainerVisibleByName("tbRedlineEntities", True)
                Else
                    SetDockContainerVisibleByName("tbRedlineEntities", False)
                End If
            ElseIf gVars.RedlineViewIsOn Then
                If gVars.UseRedlineEntitiesTab = USE_TAB.RedlineOn Then
                    SetDockContainerVisibleByName("tbRedlineEntities", True)
                Else
                    SetDockContainerVisibleByName("tbRedlineEntities", False)
                End If
            Else
                SetDockContainerVisibleByName("tbRedlineEntities", False)
            End If

            ' Keeps the entities object's edit mode equal to RedlineEditIsOn whenever that object
            ' exists.
            If Not RedlineEntitiesObj Is Nothing Then
                RedlineEntitiesObj.InEditMode = gVars.RedlineEditIsOn
            End If

        Catch ex As Exception
            HandleError(True, ex, , "SetToobarVisibility")
        End Try
    End Sub

    ''' <summary>
    ''' Each dock tab mirrors one gVars Use*Tab flag; after the tabs are set, every side dock bar is
    ''' wired for mouse-up and visibility events.
    ''' </summary>
    Public Sub SetDockTabsVisibility()
        Try
            ' This just figures out what should be shown/hidden
            ' then calls another routine to actually do it.

            If gVars.UseFilesTab Then
                SetDockContainerVisibleByName("tbFiles", True)
            Else
                SetDockContainerVisibleByName("tbFiles", False)
            End If

            If gVars.UseLastViewedTab Then
                SetDockContainerVisibleByName("tbLastViewed", True)
            Else
                SetDockContainerVisibleByName("tbLastViewed", False)
            End If


            If gVars.UseGroupsTab Then
                SetDockContainerVisibleByName("tbGroups", True)
            Else
                SetDockContainerVisibleByName("tbGroups", False)
            End If


            If gVars.UseViewsTab Then
                SetDockContainerVisibleByName("tbViews", True)
            Else
                SetDockContainerVisibleByName("tbViews", False)
            End If

            If gVars.UsePreviewTab Then
                SetDockContainerVisibleByName("tbPreview", True)
            Else
                SetDockContainerVisibleByName("tbPreview", False)
            End If

            If gVars.UseLayersTab Then
                SetDockContainerVisibleByName("tbLayers", True)
            Else
                SetDockContainerVisibleByName("tbLayers", False)
            End If

            If gVars.UseOverLookTab Then
                SetDockContainerVisibleByName("tbOverLook", True)
            Else
                SetDockContainerVisibleByName("tbOverLook", False)
            End If
            ' Set the overlook checkbox
            SetOverLookButtonStatus()

            ' create a mouseup handler for each bar so that if the user uses right
            ' mouse click to close a tab, the appropriate vb event sub is called.
            Dim b As DevComponents.DotNetBar.Bar
            ' Only dock-container bars not docked on the document side are handled. CloseSingleTab
            ' makes the close button close the active tab rather than the whole bar, and the
            ' selected tab of each bar is reported through DockTabShowNewTab.
            For Each b In frmMain.DotNetBarManager1.Bars
                If b.LayoutType = eLayoutType.DockContainer And b.DockSide <> eDockSide.Document Then
                    AddHandler b.MouseUp, AddressOf bar_MouseUp
                    AddHandler b.VisibleChanged, AddressOf bar_VisibleChanged
                    b.CloseSingleTab = True
                    If Not b.SelectedDockContainerItem Is Nothing Then
                        DockTabShowNewTab(b.SelectedDockContainerItem.Name)
                    End If
                End If
            Next

        Catch ex As Exception
            HandleError(True, ex, , "SetDockTabsVisibility")
        End Try
    End Sub

    ''' <summary>
    ''' Link menu items follow LinkEditIsOn the same way the redline items follow RedlineEditIsOn,
    ''' but no engine event is raised afterwards.
    ''' </summary>
    Public Sub SetLinkMenusAndBars()

        Dim DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager = frmMain.DotNetBarManager1
        Try
            DotNetBarManager1.GetItem("mL_Box").Visible = gVars.LinkEditIsOn
            DotNetBarManager1.GetItem("mL_Polyline").Visible = gVars.LinkEditIsOn
            DotNetBarManager1.GetItem("mL_Circle").Visible = gVars.LinkEditIsOn
            DotNetBarManager1.GetItem("mL_Cloud").Visible = gVars.LinkEditIsOn
            DotNetBarManager1.GetItem("mL_Symbol").Visible = gVars.LinkEditIsOn
            DotNetBarManager1.GetItem("mL_SelectEntity").Visible = gVars.LinkEditIsOn
            DotNetBarManager1.GetItem("mL_ShowHidden").Visible = gVars.LinkEditIsOn
            DotNetBarManager1.GetItem("mL_DeleteFile").Visible = gVars.LinkEditIsOn
            SetToolbarVisibility()

        Catch ex As Exception
            HandleError(True, ex, , "SetLinkMenusAndBars")
        End Try
    End Sub

    ''' <summary>
    ''' Buttons are added as copies of the manager's registered items, so the bar gets its own
    ''' instances with the same names; BeginGroup puts a separator in front of a button, and the
    ''' order of the Add calls is the order on the bar.
    ''' </summary>
    Public Sub CreateFunctionToolbar()
        Try
            Dim DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager = frmMain.DotNetBarManager1
            Dim FunctionBar1 As DevComponents.DotNetBar.Bar = frmMain.FunctionBar
            Dim ItemTool As ThisTool
            Dim btn As DevComponents.DotNetBar.ButtonItem 'RIBBONSTRIP
            btn = DotNetBarManager1.Items("ID_OpenFile").Copy
            FunctionBar1.Items.Add(btn) 'OPEN
            FunctionBar1.Items.Add(DotNetBarManager1.Items("ID_SearchForFile").Copy) 'OPEN
            btn = DotNetBarManager1.Items("ID_Print").Copy
            FunctionBar1.Items.Add(btn) 'PRINT

            ' The 3D display button is added only when IsFLProfessional equals exactly 1.
            If FLData.IsFLProfessional = 1 Then
                FunctionBar1.Items.Add(DotNetBarManager1.Items("ID_3D_DisplayMode").Copy) '3D
            End If

            btn = DotNetBarManager1.Items("ID_ZoomExtents").Copy
            btn.BeginGroup = True
            FunctionBar1.Items.Add(btn) 'zoom extents
            btn = DotNetBarManager1.Items("ID_ZoomIn").Copy
            btn.BeginGroup = True
            FunctionBar1.Items.Add(btn) 'ZoomIn
            FunctionBar1.Items.Add(DotNetBarManager1.Items("ID_ZoomOut").Copy) 'zoomout
            FunctionBar1.Items.Add(DotNetBarManager1.Items("ID_ZoomPrevious").Copy) 'ZoomPrevious
            btn = DotNetBarManager1.Items("ID_Pan").Copy
            btn.BeginGroup = True
            FunctionBar1.Items.Add(btn) 'pan
            btn = DotNetBarManager1.Items("ID_Redraw").Copy
            btn.BeginGroup = True
            FunctionBar1.Items.Add(btn) 'redraw
            FunctionBar1.Items.Add(DotNetBarManager1.Items("ID_InitialView").Copy)  'Initial View
            FunctionBar1.Items.Add(DotNetBarManager1.Items("ID_Layers").Copy) 'layers

            btn = DotNetBarManager1.Items("ID_OverLook").Copy
            btn.BeginGroup = True
            FunctionBar1.Items.Add(btn) 'overlook

            btn = DotNetBarManager1.Items("ID_RotateLeft").Copy
            btn.BeginGroup = True
            FunctionBar1.Items.Add(btn) 'rotate left
            FunctionBar1.Items.Add(DotNetBarManager1.Items("ID_RotateRight").Copy) 'right

            FunctionBar1.Items.Add(DotNetBarManager1.Items("ID_3DRotate").Copy) '3D Rotate

            btn = DotNetBarManager1.Items("ID_R_EditMode").Copy
            btn.BeginGroup = True
            FunctionBar1.Items.Add(btn)
            btn = DotNetBarManager1.Items("ID_BackgroundColor").Copy
            btn.BeginGroup = True
            FunctionBar1.Items.Add(btn)

            ' The theme item is added as the manager's own item rather than through Copy as every
            ' other button here is.
            btn = CType(DotNetBarManager1.Items("ID_Theme"), ButtonItem) 'RIBBONSTRIP
            FunctionBar1.Items.Add(btn) 'theme

            ItemTool = New ThisTool(frmMain.DotNetBarManager1)
            ' The Win7 glass option is enabled only when GetOSVersion reports Vista or Win7 and
            ' disabled on every other result.
            Select Case GetOSVersion()
                Case OS.Vista, OS.Win7
                    ItemTool("mUseWin7Glass").Enabled = True
                Case Else
                    ItemTool("mUseWin7Glass").Enabled = False
            End Select

            ' The find-drawing button is added only when at least one AcornSpecialFolders entry is
            ' configured.
            If gVars.AcornSpecialFolders.Length > 0 Then
                FunctionBar1.Items.Add(DotNetBarManager1.Items("ID_AcornFindDrawing").Copy)
                DebugOutput("CreateFunctionToolbar: ID_AcornFindDrawing added")
            End If

            FunctionBar1.HideFloatingInactive = False

            ' RecalcLayout runs after all Adds so the bar measures its final set of buttons once.
            FunctionBar1.RecalcLayout()

        Catch ex As Exception
            HandleError(True, ex, , "CreateFunctionToolbar")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the redline bar with copies of the redline tools in a fixed order; the bar starts
    ''' visible only while redline editing is on, and SetToolbarVisibility later refines this with
    ''' the toolbar preference.
    ''' </summary>
    Public Sub CreateRedlineToolbar()
        Try
            Dim RedlineBar As DevComponents.DotNetBar.Bar
            Dim DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager

            RedlineBar = frmMain.RedlineBar
            DotNetBarManager1 = frmMain.DotNetBarManager1
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_SelectEntity").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Line").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Leader").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Box").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Arcs").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Circle").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Note").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Pline").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Cloud").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Sketch").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_Sticky").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_InsertSymbol").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_FilePref").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_R_PlaceViewMark").Copy)
            RedlineBar.Items.Add(DotNetBarManager1.Items("ID_DisplayViewMarks").Copy)
            RedlineBar.RecalcLayout()

            ' Items are added and laid out before visibility is set, so the bar shows up already
            ' sized.
            RedlineBar.Visible = gVars.RedlineEditIsOn

            RedlineBar.HideFloatingInactive = False

        Catch ex As Exception
            HandleError(True, ex, , "CreateRedlineToolbar")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the link bar with copies of the link tools; its visibility is left to
    ''' SetToolbarVisibility, which shows it only when both the link toolbar preference and link
    ''' editing are on.
    ''' </summary>
    Public Sub CreateLinkToolbar()
        Try
            Dim LinkBar As DevComponents.DotNetBar.Bar
            Dim DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager

            LinkBar = frmMain.LinkBar
            DotNetBarManager1 = frmMain.DotNetBarManager1


            LinkBar.Items.Add(DotNetBarManager1.Items("ID_L_SelectEntity").Copy)
            LinkBar.Items.Add(DotNetBarManager1.Items("ID_L_Box").Copy)
            LinkBar.Items.Add(DotNetBarManager1.Items("ID_L_Polyline").Copy)
            LinkBar.Items.Add(DotNetBarManager1.Items("ID_L_Circle").Copy)
            LinkBar.Items.Add(DotNetBarManager1.Items("ID_L_Cloud").Copy)
            LinkBar.Items.Add(DotNetBarManager1.Items("ID_L_Symbol").Copy)
            LinkBar.Items.Add(DotNetBarManager1.Items("ID_L_ShowHidden").Copy)
            LinkBar.Items.Add(DotNetBarManager1.Items("ID_L_Prev_History").Copy)

            LinkBar.RecalcLayout()

            LinkBar.HideFloatingInactive = False

        Catch ex As Exception
            HandleError(True, ex, , "CreateLinkToolbar")
        End Try
    End Sub


    ''' <summary>
    ''' OptionSetKey names the group of ButtonItems treated as one set of draw tools, matched
    ''' against each item's Description.
    ''' </summary>
    Public Sub ResetRedLinkToolStates(Optional ByVal OptionSetKey As String = "DrawTool")
        'we need this sub because when FC goes into red mode, it automatically toggles off ortho and arcs
        ' and when it comes out of red mode, it automatically sets ortho and arcs back to what they were when you entered red mode
        ' we need to make the toolstrip reflect this

        If Not MenuHasBeenCreated Then
            ' This return happens before the Try, so the Finally that clears IsUpdatingTools does
            ' not run on this path.
            Exit Sub 'we can encounter this because sometimes ResetRedLinkToolStates is called by a submenu item that's somehow still accessible (while a dialog is up, I think', even after the main menu is destroyed
        End If

        Dim DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager = frmMain.DotNetBarManager1
        Dim ButtonItem1 As DevComponents.DotNetBar.ButtonItem
        Dim ItemTool As New ThisTool(frmMain.DotNetBarManager1)


        Try

            Dim Status As Integer

            'STEP 1: Reset selectentity checkbox (used for redlines and links alike)
            Select Case Declare_APIs.GetFLStatus(gChannel, 89)
                Case 0
                    ItemTool("ID_R_SelectEntity").Checked = False
                    ItemTool("ID_L_SelectEntity").Checked = False
                Case 1 'redline mode
                    ItemTool("ID_R_SelectEntity").Checked = True
                    ItemTool("ID_L_SelectEntity").Checked = False
                Case 2 'link mode
                    ItemTool("ID_R_SelectEntity").Checked = False
                    ItemTool("ID_L_SelectEntity").Checked = True
            End Select

            'STEP 2: remove checks except for the one matching redlinestate.activecommand
            Dim CurToolKey As String
            ' GetSelectedTool gives the item name for the engine's current draw mode, which is
            ' then compared with each item's GlobalName.
            CurToolKey = GetSelectedTool()
            Dim i As Integer
            For i = 0 To DotNetBarManager1.Items.Count - 1
                ' The type is compared by its full name, so only exact ButtonItem instances take
                ' part; subclasses of ButtonItem are skipped.
                If DotNetBarManager1.Items.Item(i).GetType.ToString = "DevComponents.DotNetBar.ButtonItem" Then
                    Dim item As DevComponents.DotNetBar.ButtonItem
                    item = DotNetBarManager1.Items.Item(i)
                    ' Within the group named by OptionSetKey, the item whose GlobalName equals the
                    ' current tool is checked and every other one is cleared, giving radio-button
                    ' behaviour.
                    If item.Description = OptionSetKey Then
                        If CurToolKey = item.GlobalName Then
                            item.Checked = True
                        Else
                            item.Checked = False
                        End If

                    End If
                End If
            Next i

            ' When an arc tool has been used, the arcs button borrows that item's image so it
            ' shows the last arc type picked.
            If LastArcUsed <> "" Then

                'Set the arcs icon--------------------------------------
                ButtonItem1 = CType(DotNetBarManager1.Items("ID_R_Arcs"), DevComponents.DotNetBar.ButtonItem)
                Dim item As DevComponents.DotNetBar.ButtonItem
                item = DotNetBarManager1.Items(LastArcUsed)

                ButtonItem1.ImageIndex = item.ImageIndex           ' Image from arc menu
                ' The first eight characters decide the check: "ID_R_Arc_3P" gives "ID_R_Arc" and
                ' checks the button, while "ID_R_Line" gives "ID_R_Lin" and clears it.
                If Left(CurToolKey, 8) = "ID_R_Arc" Then
                    ButtonItem1.Checked = True
                Else
                    ButtonItem1.Checked = False
                End If
                '-------------------------------------------------------

            End If

            ButtonItem1 = CType(DotNetBarManager1.Items("ID_R_Ortho"), DevComponents.DotNetBar.ButtonItem)
            ' Status 79 drives the ortho button: any nonzero value checks it, and 0 clears it.
            Status = Declare_APIs.GetFLStatus(gChannel, 79)
            If Status <> 0 Then
                ButtonItem1.Checked = True
            Else
                ButtonItem1.Checked = False
            End If

            Exit Sub

        Catch ex As Exception
            HandleError(True, ex, , "ResetRedLinkToolStates")
            Exit Sub
        Finally
            ' Runs on both the success and error paths once the Try has been entered.
            IsUpdatingTools = False
        End Try
    End Sub

    Public Function GetSelectedTool() As String
        'This function tells you which tool is currently selected.  If eDrawTool isn't a tool in this menu, we return ""
        'GlobalName corresponds to the last part of the name of the global variable which contains the routine's name

        DebugOutput("in GetSelectedTool")
        ' Status 90 returns the engine's current DrawingMode. Each known mode maps to the name of
        ' its toolbar item, and these names must equal the GlobalName of the items
        ' ResetRedLinkToolStates checks.
        Select Case Declare_APIs.GetFLStatus(gChannel, 90)
            Case DrawingMode.L_Box : Return "ID_L_Box"
            Case DrawingMode.L_Circle : Return "ID_L_Circle"
            Case DrawingMode.L_Cloud : Return "ID_L_Cloud"
            ' Some names differ from the mode names: L_InsertSymbol maps to "ID_L_Symbol", L_Pline
            ' to "ID_L_Polyline", and below R_Arc_CSE maps to "ID_R_Arc_CP".
            Case DrawingMode.L_InsertSymbol : Return "ID_L_Symbol"
            Case DrawingMode.L_Pline : Return "ID_L_Polyline"
            Case DrawingMode.R_Arc_3P : Return "ID_R_Arc_3P"
            Case DrawingMode.R_Arc_CSE : Return "ID_R_Arc_CP"
            Case DrawingMode.R_Arc_SER : Return "ID_R_Arc_SER"
            Case DrawingMode.R_Box : Return "ID_R_Box"
            Case DrawingMode.R_Circle : Return "ID_R_Circle"
            Case DrawingMode.R_Cloud : Return "ID_R_Cloud"
            Case DrawingMode.R_InsertSymbol : Return "ID_R_InsertSymbol"
            Case DrawingMode.R_Leader : Return "ID_R_Leader"
            Case DrawingMode.R_Line : Return "ID_R_Line"
            Case DrawingMode.R_Pline : Return "ID_R_Pline"
            Case DrawingMode.R_Note : Return "ID_R_Note"
            Case DrawingMode.R_Sketch : Return "ID_R_Sketch"
            Case DrawingMode.R_Sticky : Return "ID_R_Sticky"
            ' Modes with no case here, including the select-entity modes, give a result that
            ' matches no arc prefix, so the arcs button is left unchecked for them.
            Case Else : Return ""
        End Select
    End Function
End Module
