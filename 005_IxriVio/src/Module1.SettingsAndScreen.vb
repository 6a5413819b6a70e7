Option Strict Off
Option Explicit On

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.IO
Imports Microsoft.Win32

Partial Module Module1

#If False Then ' also declared in Module1.vb, whose copy is built
    Public LastArcUsed As String
    Public FL_BG_Exceptions As BG_Exception()
    Public DemoHasExported As Boolean
    Public LoadingToolDefinition As Boolean
#End If

#Region "GLOBAL VARIABLES"

    ''' <summary>
    ''' Permissions can only switch features off here, never back on. The view flags also uncheck
    ''' the matching button through the viewer command, and the menus and bars are refreshed last so
    ''' they reflect the updated flags.
    ''' </summary>
    Private Sub CheckRedlineLinkPermissions()

        Try
            'This procedure checks the _PERM.SET file to see if a user has permission to edit/view redlines or links
            'If they do not, then the GLOBAL variables need to be switched off and the FLSymbolViewer should be 'switched off'
            'as well

            If flPerm.MakeRedOK = 0 Then
                gVars.RedlineEditIsOn = False
            End If
            ' Only a missing view permission sends an uncheck command (161 for redlines, 162 for
            ' links). A missing edit permission only clears the flag.
            If flPerm.ViewRedOK = 0 Then
                gVars.RedlineViewIsOn = False
                Call SendFLCommand(gChannel, 161, 0) 'Make sure redline button is unchecked in GalriNex
            End If
            If flPerm.MakeLinkOK = 0 Then
                gVars.LinkEditIsOn = False
            End If
            If flPerm.ViewLinkOK = 0 Then
                gVars.LinkViewIsOn = False
                Call SendFLCommand(gChannel, 162, 0) 'Make sure link button is unchecked in GalriNex
            End If
            ' These must run after every flag above is settled, because they read the final state.
            Call SetRedlineMenusAndBars()
            Call SetLinkMenusAndBars()
        Catch ex As Exception
            Call HandleError(True, ex, "", "CheckRedlineLinkPermissions")
        End Try

    End Sub

    Public Sub SetFLBackgroundColor()

        'This procedure loops through each window that GalriNex has open
        'and sets the background of each window by its file type

        Dim thisWindowChannel As Integer

        Try

            'cycle through each GalriNex window that is open
            thisWindowChannel = FL_Wind_Collection.GetFirstWindowChannel()
            ' A channel of 0 ends the walk. Each open window is visited once between
            ' GetFirstWindowChannel and GetNextWindowChannel.
            Do While thisWindowChannel <> 0

                Call SetBGByFileType(thisWindowChannel, "", True)
                thisWindowChannel = FL_Wind_Collection.GetNextWindowChannel()
            Loop


        Catch ex As Exception
            Call HandleError(True, ex, "", "SetFLBackgroundColor")
        End Try

    End Sub

    Public Sub SetFLUseScrollBars(ByVal UseScrollBars As Integer)

        'This procedure sends the 'Use Scrollbars' command as necessary to all FL channels

        Try
            Dim thisChannel As Integer
            Dim thisFLStatus As Integer

            'UseScrollBars = 1 if scrollbars should be used, and 0 if the 'standard' FL background should be used
            'The value is stored in gVars.UseScrollBars
            'cycle through each GalriNex window that is open

            thisChannel = FL_Wind_Collection.GetFirstWindowChannel
            Do While thisChannel <> 0

                ' Status 3 is compared directly with UseScrollBars (1 or 0). A command is sent
                ' only on a mismatch, so windows already in the wanted state are left alone.
                thisFLStatus = GetFLStatus(thisChannel, STATUSTYPE.SCROLLBARS_ON)

                If UseScrollBars <> thisFLStatus Then
                    'There is a mismatch so send the appropriate command to change it
                    If UseScrollBars = 1 Then 'wants scrollbars
                        Call SendFLCommand(thisChannel, CMND.SCROLLBARS_ON, 0)
                    Else
                        Call SendFLCommand(thisChannel, CMND.SCROLLBARS_OFF, 0)
                    End If
                End If

                thisChannel = FL_Wind_Collection.GetNextWindowChannel()
            Loop

            ' This is stored only after every channel has been processed. If an error is raised,
            ' the catch skips this line and the previous value stays.
            gVars.UseScrollBars = UseScrollBars

        Catch ex As Exception
            Call HandleError(True, ex, "", "SetFLUseScrollBars")
        End Try
       

    End Sub


    Public Sub GetTotalScreenRect()

        'This procedure figures out how much screens the user has
        'the total screens create a total display rectangle that is stored in gVars.ScreenRect
        Try
            Dim ThisScreen As Screen

            ' The union starts from an empty rectangle at 0,0, so the origin is always inside the
            ' result. WorkingArea leaves out each screen's taskbar.
            gVars.ScreenRect = New Rectangle(0, 0, 0, 0)

            For Each ThisScreen In Screen.AllScreens
                gVars.ScreenRect = System.Drawing.Rectangle.Union(gVars.ScreenRect, ThisScreen.WorkingArea)

            Next
            Call DebugOutput("finished GetTotalScreenRect")
        Catch ex As Exception
            Call HandleError(True, ex, "", "GetTotalScreenRect")
        End Try

    End Sub

    Public Function GetStartPointForDisplayingAForm(ByVal ControlRect As Rectangle, ByVal FormSize As Size) As Point

        Dim LeftTopLoc As Point
        ' By default the form opens under the control, aligned with its left edge.
        LeftTopLoc = New Point(ControlRect.Left, ControlRect.Bottom)

        Try
            ' The form flips above the control only when its bottom would pass ScreenRect.Bottom -
            ' 10 and the control's bottom is lower than Bottom - FormSize.Height. For example,
            ' with a screen bottom of 1040, a form height of 300 and a control bottom of 900, the
            ' new top is the control's top - 301.
            If (LeftTopLoc.Y + FormSize.Height > gVars.ScreenRect.Bottom - 10) AndAlso LeftTopLoc.Y > gVars.ScreenRect.Bottom - FormSize.Height Then
                'We need to display the form on the top of the button
                LeftTopLoc.Y = ControlRect.Top - FormSize.Height - 1
            End If

            ' This aligns the form's right edge with the control's right edge when the form would
            ' run past the right side of the screen.
            If (LeftTopLoc.X + FormSize.Width > gVars.ScreenRect.Right - 10) AndAlso (LeftTopLoc.X > gVars.ScreenRect.Right - FormSize.Width) Then
                'the form CAN fit on the primary screen from the LEFT side of the button, but not from the 
                ' RIGHT side of the button, so find the Left by subtracting the width of the form and the button from the Right coordinate..
                LeftTopLoc.X = ControlRect.Right - FormSize.Width
            End If

            GetStartPointForDisplayingAForm = LeftTopLoc

        Catch ex As Exception
            Call HandleError(True, ex, "", "GetStartPointForDisplayingAForm")
            ' On error the unadjusted point below the control is returned.
            GetStartPointForDisplayingAForm = LeftTopLoc

        End Try


    End Function

    Public Sub SizeMainForm()

        Try

            Dim isMaximized As Integer
            Dim FinalRect As Rectangle
            Dim x, y, cx, cy As Integer

            isMaximized = FLUser.ReadInt("IsMaximized", 0)

            x = FLUser.ReadInt("x", -10000)
            y = FLUser.ReadInt("y", -10000)

            ' -10000 means no position was saved. Y is reset to 0 only in that case.
            If x = -10000 Then x = 0 : y = 0

            cx = FLUser.ReadInt("cx", 0)
            cy = FLUser.ReadInt("cy", 0)

            ' Sizes under 100 pixels, including a missing value (0), fall back to 1024 x 768.
            If cx < 100 Then cx = 1024
            If cy < 100 Then cy = 768

            FinalRect = FitOnScreen(x, y, cx, cy)

            With frmMain
                .Location = FinalRect.Location
                .Size = FinalRect.Size

                ' Location and Size are set before maximizing, so leaving the maximized state
                ' returns to the saved bounds.
                If isMaximized = 1 Then
                    .WindowState = FormWindowState.Maximized
                End If

            End With

        Catch ex As Exception
            Call HandleError(True, ex, "", "SizeMainForm")
        End Try

    End Sub

    Public Function FitOnScreen(ByVal ThisRect As Rectangle) As Rectangle
        Return FitOnScreen(ThisRect.Left, ThisRect.Top, ThisRect.Width, ThisRect.Height)
    End Function

    Public Function FitOnScreen(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Rectangle

        'Purpose: This function checks to see if the Left, Top, Width and Height will fit on the screen
        'If they fit, then return those variables, if not, then fix Left, Top, Width and Height and
        'return the fixed values in a Rectangle.

        Dim FinalRect As Rectangle

        DebugOutput("FitOnScreen - ScreenRect: " & gVars.ScreenRect.Left & ", " & gVars.ScreenRect.Top & ", " & gVars.ScreenRect.Width & ", " & gVars.ScreenRect.Height)

        Try
            'If the Left is not visible, then make it visible.
            If Left < gVars.ScreenRect.Left Then Left = gVars.ScreenRect.Left
            If Top < gVars.ScreenRect.Top Then Top = gVars.ScreenRect.Top


            'Make sure the right corner is inside the screen
            If Left + Width > gVars.ScreenRect.Right Then
                'the Right side is offscreen
                If Width > gVars.ScreenRect.Width Then
                    'the width is bigger than the screen
                    Left = gVars.ScreenRect.Left
                    Width = gVars.ScreenRect.Width
                Else
                    Left = gVars.ScreenRect.Right - Width
                End If
            End If

            If Top + Height > gVars.ScreenRect.Bottom Then
                'the Bottom side is offscreen
                If Height > gVars.ScreenRect.Height Then
                    'the height is greater than the height of the screen
                    Top = gVars.ScreenRect.Top
                    Height = gVars.ScreenRect.Height
                Else
                    Top = gVars.ScreenRect.Bottom - Height
                End If
            End If


            FinalRect = New Rectangle(Left, Top, Width, Height)

        Catch ex As Exception
            Call HandleError(True, ex, "", "FitOnScreen")
            ' On error the values as adjusted so far are returned.
            FinalRect = New Rectangle(Left, Top, Width, Height)
        End Try

        Return FinalRect

    End Function

    Public Sub GetSavedSettings()

        'Purpose: This procedure loads all settings from the FLUser.ini file.
        Dim FL_BG_ExceptionStr As String
        Dim tString() As String
        Dim UB As Integer
        Dim c As Integer
        Dim themeInt As Integer
        Dim ThisToolBar As ThisTool

        Try
            ThisToolBar = New ThisTool(frmMain.DotNetBarManager1)

            gVars.AutoTile = False
            If FLUser.ReadInt("AutoTile", 1) = 1 _
                Then gVars.AutoTile = True

            gVars.DisplayFileSize = False
            If FLUser.ReadInt("DisplayFileSize", 0) = 1 _
                Then gVars.DisplayFileSize = True

            gVars.UseFilesTab = False
            If FLUser.ReadInt("UseFilesTab", 1) = 1 _
                Then gVars.UseFilesTab = True

            gVars.UseLastViewedTab = False
            If FLUser.ReadInt("UseLastViewedTab", 1) = 1 _
                Then gVars.UseLastViewedTab = True

            gVars.UseGroupsTab = False
            If FLUser.ReadInt("UseGroupsTab", 1) = 1 _
                Then gVars.UseGroupsTab = True

            gVars.UseViewsTab = False
            If FLUser.ReadInt("UseViewsTab", 1) = 1 _
                Then gVars.UseViewsTab = True

            gVars.UsePreviewTab = False
            If FLUser.ReadInt("UsePreviewTab", 1) = 1 _
                Then gVars.UsePreviewTab = True

            gVars.UseLayersTab = False
            If FLUser.ReadInt("UseLayersTab", 1) = 1 _
                Then gVars.UseLayersTab = True

            gVars.UseOverLookTab = False
            If FLUser.ReadInt("UseOverLookTab", 0) = 1 _
                Then gVars.UseOverLookTab = True

            gVars.UseRedlineEntitiesTab = FLUser.ReadInt("UseRedlineEntitiesTab", 2)

            gVars.UseSymbolsTab = False
            If FLUser.ReadInt("UseSymbolsTab", 1) = 1 _
                Then gVars.UseSymbolsTab = True

            ' "/" gives a Double here, so 65 becomes 0.65. Anything under 10 becomes 0.1.
            gVars.GroupsFileListPercentage = FLUser.ReadInt("GroupsFileListPercentage", 65) / 100
            If gVars.GroupsFileListPercentage < 0.1 Then
                gVars.GroupsFileListPercentage = 0.1
            End If

            gVars.SmartGroupsFolder = FLUser.ReadString("GroupsDirectory", "")
            If gVars.SmartGroupsFolder <> "" And Not gVars.SmartGroupsFolder.EndsWith("\") Then
                gVars.SmartGroupsFolder &= "\"
            End If
            ' Directory.Exists is False for an empty path, so an unset folder stays "". A folder
            ' that no longer exists is also cleared.
            If Not IO.Directory.Exists(gVars.SmartGroupsFolder) Then
                gVars.SmartGroupsFolder = ""
            End If

            ' Saved values 0, 1 and 2 map to the three arc tools. Any other value falls back to
            ' the 3-point arc.
            Select Case FLUser.ReadInt("LastArcUsed", 0)
                Case 0
                    LastArcUsed = "ID_R_Arc_3P"
                Case 1
                    LastArcUsed = "ID_R_Arc_CP"
                Case 2
                    LastArcUsed = "ID_R_Arc_SER"
                Case Else
                    LastArcUsed = "ID_R_Arc_3P"
            End Select

            ' Default LinkingOn is ON
            If FLUser.ReadInt("LinkingOn", 1) = 1 Then
                gVars.LinkViewIsOn = True
            Else
                gVars.LinkViewIsOn = False
            End If

            ' Default LinkEditOn is OFF
            If FLUser.ReadInt("LinkEditOn", 0) = 1 Then
                If Not gVars.LinkViewIsOn Then
                    Call SendFLCommand(gChannel, eFL_Cmd.LL_REVIEW, 0) 'Make sure link button is checked in GalriNex
                End If
                gVars.LinkViewIsOn = True
                gVars.LinkEditIsOn = True
            Else
                gVars.LinkEditIsOn = False
            End If

            gVars.MaxNumberOfWindows = FLUser.ReadInt("MaxAutoOpen", 12)

            If FLUser.ReadInt("OpenFileNewWindow", 0) = 1 _
                Then
                gVars.OpenFilesInNewWindow = True
            Else
                gVars.OpenFilesInNewWindow = False
            End If

            If FLUser.ReadInt("PreserveCase", 0) = 1 _
                Then
                FFObj.PreserveCase = True
            Else
                FFObj.PreserveCase = False
            End If

            ' Default RedlineOn is ON
            If FLUser.ReadInt("RedlineOn", 1) = 1 Then
                gVars.RedlineViewIsOn = True
            Else
                gVars.RedlineViewIsOn = False
            End If


            ' Default RedlineEditOn is OFF
            If FLUser.ReadInt("RedlineEditOn", 0) = 1 Then
                If Not gVars.RedlineViewIsOn Then
                    Call SendFLCommand(gChannel, eFL_Cmd.RL_REVIEW, 0) 'Make sure redline button is checked in GalriNex
                End If
                gVars.RedlineViewIsOn = True
                gVars.RedlineEditIsOn = True
            Else
                gVars.RedlineEditIsOn = False
            End If

            gVars.CoordinatesOn = False
            If FLUser.ReadInt("ShowCoords", 1) = 1 Then
                gVars.CoordinatesOn = True
            End If

            If FLUser.ReadInt("SortFileTypesList", 0) = 1 Then
                FFObj.SortFileTypes = True
            Else
                FFObj.SortFileTypes = False
            End If

            gVars.UseSmartFileList = False
            If FLUser.ReadInt("UseSmartFileList", 1) = 1 _
                Then gVars.UseSmartFileList = True

            gVars.UseExplorerSort = False
            If FLUser.ReadInt("NaturalFileSort", 0) = 1 _
                Then gVars.UseExplorerSort = True

            If FLUser.ReadInt("UsingMDITabs", 1) = 1 Then
                gVars.UseMDITabs = True
            Else
                gVars.UseMDITabs = False
            End If

            'BG_Exceptions
            ReDim FL_BG_Exceptions(0)
            c = 1
            FL_BG_ExceptionStr = FLUser.ReadString("BG_EXT" & c, "")
            Do While FL_BG_ExceptionStr <> ""
                tString = FL_BG_ExceptionStr.Split(CType("=", Char))
                If tString.Length = 2 Then
                    UB = UBound(FL_BG_Exceptions) + 1
                    ReDim Preserve FL_BG_Exceptions(UB)
                    FL_BG_Exceptions(UB) = New BG_Exception(tString(0), tString(1))
                End If
                c += 1
                FL_BG_ExceptionStr = FLUser.ReadString("BG_EXT" & c, "")
            Loop

            gVars.UseFunctionToolbar = False
            If FLUser.ReadInt("UseFunctionToolbar", 1) = 1 Then
                gVars.UseFunctionToolbar = True
            End If

            gVars.UseLinkToolbar = False
            If FLUser.ReadInt("UseLinkToolbar", 1) = 1 Then
                gVars.UseLinkToolbar = True
            End If

            gVars.UseRedlineToolbar = False
            If FLUser.ReadInt("UseRedlineToolbar", 1) = 1 Then
                gVars.UseRedlineToolbar = True
            End If


            gVars.UseRedEntityToolbar = False
            If FLUser.ReadInt("UseRedEntityToolbar", 1) = 1 Then
                gVars.UseRedEntityToolbar = True
            End If

            gVars.Link_DisplayOnRollover = False
            If FLUser.ReadInt("Link_DisplayOnRollover", 0) = 1 Then
                gVars.Link_DisplayOnRollover = True
            End If

            gVars.SortGroupsFileList = False
            If FLUser.ReadInt("SortGroupsFileList", 0) = 1 Then
                gVars.SortGroupsFileList = True
            End If

            ' GroupsObj may not exist yet at this point. When it does, it gets the sort flag
            ' straight away.
            If Not GroupsObj Is Nothing Then
                GroupsObj.SortFileList = gVars.SortGroupsFileList
            End If

            gVars.DefaultTheme = DevComponents.DotNetBar.eStyle.Office2007Black

            ' -1 means no saved theme. Any value of 0 or more is used as the eStyle value.
            themeInt = FLUser.ReadInt("Theme", -1)
            If themeInt >= 0 Then
                gVars.Theme = themeInt
            Else
                gVars.Theme = gVars.DefaultTheme
            End If

            gVars.DefaultThemeTint = Color.FromArgb(0, 72, 137)
            Dim ColorStr As String
            ' The default string gives the same colour as DefaultThemeTint. An explicitly empty
            ' value leaves ThemeTint as it was.
            ColorStr = FLUser.ReadString("ThemeTint", "0,72,137")
            If ColorStr <> "" Then
                gVars.ThemeTint = ColorFromRGBString(ColorStr)
            End If


            gVars.UseWindowsGlassForForms = False
            If FLUser.ReadInt("UseWindowsGlassForForms", 0) = 1 _
                Then gVars.UseWindowsGlassForForms = True

            gVars.OverLookReticleStyle = FLUser.ReadInt("OverLookReticleStyle", 1)

            ' The OverLook colours change only when a non-empty value is stored.
            ColorStr = FLUser.ReadString("OverLookHighlightColor", "")
            If ColorStr <> "" Then
                gVars.OverLookHighlightColor = ColorFromRGBString(ColorStr)
            End If

            ColorStr = FLUser.ReadString("OverLookBorderColor", "")
            If ColorStr <> "" Then
                gVars.OverLookBorderColor = ColorFromRGBString(ColorStr)
            End If

            gVars.ActiveTabName = FLUser.ReadString("LastActiveTab", "")

            ' If no tab was saved, the Files tab is chosen, but only while that tab is enabled.
            If gVars.ActiveTabName = "" And gVars.UseFilesTab Then
                gVars.ActiveTabName = "tbFiles"
            End If

            If gVars.ActiveTabName <> "" Then
                Dim ThisTabItem As DockContainerItem

                ThisTabItem = frmMain.DotNetBarManager1.GetItem(gVars.ActiveTabName)
                ' A saved tab name that no longer exists in the bar manager is ignored.
                If Not ThisTabItem Is Nothing Then
                    ThisTabItem.Focus()
                End If
            End If

            gVars.MinDockContainerWidth = FLUser.ReadInt("MinDockContainerWidth", 50)
            gVars.RedlineEntitiesObjSortType = FLUser.ReadInt("RedlineEntitiesObjSortType", 2)

            gVars.FLUseTracking.DrawLink = FLUser.ReadInt("cDrawLink", 0)
            gVars.FLUseTracking.FollowLink = FLUser.ReadInt("cFollowLink", 0)
            gVars.FLUseTracking.DrawRedline = FLUser.ReadInt("cDrawRedline", 0)
            gVars.FLUseTracking.CL_Print = FLUser.ReadInt("cCL_Print", 0)
            gVars.FLUseTracking.CL_View = FLUser.ReadInt("cCL_View", 0)
            gVars.FLUseTracking.Export = FLUser.ReadInt("cExport", 0)
            gVars.FLUseTracking.TW_TearOff = FLUser.ReadInt("cTW_TearOff", 0)
            gVars.FLUseTracking.Doc_TearOff = FLUser.ReadInt("cDoc_TearOff", 0)
            gVars.FLUseTracking.ToolBarCustomize = FLUser.ReadInt("cToolBarCustomize", 0)

            ' Unlike FL_BG_Exceptions, this array starts empty, so folders start at index 0. Each
            ' folder gets a trailing backslash.
            gVars.AcornSpecialFolders = {}
            Dim ThisFolder As String = ""
            c = 1
            ThisFolder = FLUser.ReadString("AcornDrawingFolder" & c.ToString, "")
            Call DebugOutput("AcornSpecialFolder1 = " & ThisFolder)
            Do While ThisFolder <> ""
                If Not ThisFolder.EndsWith("\") Then ThisFolder &= "\"
                ReDim Preserve gVars.AcornSpecialFolders(UBound(gVars.AcornSpecialFolders) + 1)
                gVars.AcornSpecialFolders(UBound(gVars.AcornSpecialFolders)) = ThisFolder
                c += 1
                ThisFolder = FLUser.ReadString("AcornDrawingFolder" & c.ToString, "")
            Loop

            'If we have one special Acorn folder, then delete the toolbar.dat file if flag says we need to
            'We are saving this to the toolbar.dat file in the user settings directory
            If gVars.AcornSpecialFolders.Length > 0 Then
                ' The flag is written back as 0 after the delete, so toolbar.dat is removed at
                ' most once per flag setting.
                If FLUser.ReadInt("AcornDeleteToolsFile", 0) = 1 Then
                    If File.Exists(gVars.AppSettingsFolder & gVars.ToolBarDatFile) Then
                        File.Delete(gVars.AppSettingsFolder & gVars.ToolBarDatFile)
                    End If
                    FLUser.WriteInt("AcornDeleteToolsFile", 0)
                End If
            End If

            ' The default of 1 is MdiLayout.TileHorizontal.
            gVars.TilePreference = CType(FLUser.ReadInt("TilePreference", 1), System.Windows.Forms.MdiLayout)
            gVars.ExportPath = FLUser.ReadString("ExportPath", "")

            Call DebugOutput("finished GetSavedSettings")
        Catch ex As Exception
            Call HandleError(True, ex, "", "GetSavedSettings")
        End Try

    End Sub

    Public Function GetBGColorFromFLBGIndex(ByVal FLBGIndex As Integer) As Color

        ' Only indexes 0 to 4 are mapped. Any other index returns an empty Color.
        Select Case FLBGIndex
            Case 0
                GetBGColorFromFLBGIndex = Color.FromArgb(0, 0, 0)
            Case 1
                GetBGColorFromFLBGIndex = Color.FromArgb(255, 255, 255)
            Case 2
                GetBGColorFromFLBGIndex = Color.FromArgb(237, 237, 214)
            Case 3
                GetBGColorFromFLBGIndex = Color.FromArgb(230, 230, 219)
            Case 4
                GetBGColorFromFLBGIndex = Color.FromArgb(33, 40, 48)
        End Select

    End Function

    Public Function GetCurrentSheet() As String

        Dim LayoutName As String
        Dim FLStatus As Integer
        Dim CurrentRasterPage As Integer
        Dim RetVal As Integer
        Dim FLCurrentSheet As System.Text.StringBuilder

        ' The buffer is given a capacity of 100 characters for the layout name.
        FLCurrentSheet = New System.Text.StringBuilder()
        FLCurrentSheet.Capacity = 100

        Try
            'check to see if the file has a spatial layout.
            FLStatus = GetFLStatus(gChannel, eFL_Stat.DB_DWG_FILE_TYPE)

            Select Case FLStatus
                ' Only status values 1, 28 and 29 are treated as having named layouts.
                Case 1, 28, 29
                    RetVal = GetCurrentLayoutName(gChannel, FLCurrentSheet)
                    LayoutName = FLCurrentSheet.ToString()
                Case Else
                    'check to see if the file is multi-page
                    If GetFLStatus(gChannel, eFL_Stat.DB_FILE_PAGE_COUNT) > 1 Then
                        CurrentRasterPage = GetFLStatus(gChannel, eFL_Stat.DB_FILE_PNUM)
                        LayoutName = CurrentRasterPage.ToString()
                    Else
                        'no layouts or pages, report nothing
                        LayoutName = ""
                    End If
            End Select

        Catch ex As Exception
            Call HandleError(True, ex, "", "GetCurrentSheet")
            LayoutName = ""
        End Try

        Return LayoutName

    End Function

    Public Function GetSavedToolSettings() As Boolean
        'This function checks to see if the ToolBar.dat file exists
        'If it does, try to load it.
        Try
            If File.Exists(gVars.AppSettingsFolder & gVars.ToolBarDatFile) Then
                Call DebugOutput("ToolBarDatFile exists, no need to create toolbars or Acorn button")
                Try
                    ' The flag is True while LoadDefinition runs, so code that reads it can tell
                    ' the definition is being loaded.
                    LoadingToolDefinition = True
                    frmMain.DotNetBarManager1.LoadDefinition(gVars.AppSettingsFolder & gVars.ToolBarDatFile)
                    LoadingToolDefinition = False
                    GetSavedToolSettings = True
                Catch ex As Exception
                    LoadingToolDefinition = False
                    Call HandleError(True, ex, "", "GetSavedToolSettings")
                    GetSavedToolSettings = False
                End Try
            Else
                ' A missing file returns False, which means the toolbars have to be built some
                ' other way.
                GetSavedToolSettings = False
            End If

        Catch ex As Exception
            Call HandleError(True, ex, "", "GetSavedToolSettings")
            GetSavedToolSettings = False

        End Try

    End Function

    Public Sub OpenFLOverLookWindow()
        Try

            If OverLookObj Is Nothing Then
                CreateOverlookObject()
            End If

            'Set the OverLook dockContainerItem to visible
            Call SetDockContainerVisibleByName("tbOverLook", True)

            Call SetOverLookButtonStatus()

        Catch ex As Exception
            Call HandleError(True, ex, "", "OpenFLOverLookWindow")
        End Try
    End Sub

    Public Sub PrintProc()

        'Purpose: This procedure will determine if the user wants to print or export a file

        'NOTE FOR DEMO - The SendFLCommand below (if printing a single file) can ONLY be called once
        'Once the command is sent, it is hardwired to print using the file open, and is a problem.

        Dim FilesToPrint() As String
        Dim i As Integer

        Try

            ' Only a check is made here. This procedure never sets DemoHasPrinted.
            If DemoHasPrinted Then
                MsgBox("This demo will only print once per session!", MsgBoxStyle.Exclamation, "Demo Limitation")
                Exit Sub
            End If

            ' When status 46 is 1, the current window is printed with command 7 and the file list
            ' is ignored.
            If GetFLStatus(gChannel, 46) = 1 Then
                SendFLCommand(gChannel, 7, 0)

            Else
                ReDim FilesToPrint(0)

                FilesToPrint = GetFilesToActUpon()
                ' GetFilesToActUpon is read as 1-based, with index 0 unused, so UBound > 0 means
                ' at least one file is selected.
                If UBound(FilesToPrint) > 0 Then

                    Call DebugOutput("PrintProc: printing from list")
                    'We need to print from the list of files
                    PrintFile(gChannel, FilesToPrint(1), 1)
                    For i = 2 To UBound(FilesToPrint)

                        PrintFile(gChannel, FilesToPrint(i), 0)

                    Next i
                Else
                    Call DebugOutput("PrintProc: printing from window")
                    'Print by window
                    SendFLCommand(gChannel, 7, 0)

                End If

            End If


        Catch ex As Exception

            Call HandleError(True, ex, "", "PrintProc")
        End Try

    End Sub

    Public Sub ExportProc()

        'Purpose: This procedure will export the selected file(s) or the current window

        Dim FilesToExport() As String
        Dim ThisFileTypeInfo As File_Type_Info
        Dim ExportForm As ExportForm
        Dim ThisExportFile As String
        Dim ExportExt As String
        Dim ret As DialogResult
        Dim i As Integer

        Try
            If DemoHasExported Then
                MsgBox("This demo will only export once per session!", MsgBoxStyle.Exclamation, "Demo Limitation")
                Exit Sub
            End If

            ' The counter goes up before the dialog, so cancelled exports are counted too.
            gVars.FLUseTracking.Export += 1
            If GetFLStatus(gChannel, 46) = 1 Then
                SendFLCommand(gChannel, 68, 0)

            Else
                ReDim FilesToExport(0)

                FilesToExport = GetFilesToActUpon()
                If UBound(FilesToExport) > 0 Then

                    'We need to export from the list of files
                    ThisFileTypeInfo = GetFileTypeInfo(FilesToExport(1))
                    If Not ThisFileTypeInfo.CanConvert Then
                        Call MsgboxA("Cannot export this file type!", Nothing, MsgBoxStyle.OkOnly)
                        Exit Sub
                    Else
                        'If we have not exported before in this session, then start in the folder of the first file
                        If gVars.ExportPath = "" Then
                            gVars.ExportPath = System.IO.Path.GetDirectoryName(FilesToExport(1))
                        End If
                        ExportForm = New ExportForm(ThisFileTypeInfo.IsVector, gVars.ExportPath)
                        ExportForm.txtFrom.Text = FilesToExport(1)

                        ret = ExportForm.ShowDialog()

                        If ret = Windows.Forms.DialogResult.OK Then
                            'Save the path of the selected file
                            gVars.ExportPath = System.IO.Path.GetDirectoryName(ExportForm.txtTo.Text)

                            ExportExt = CType(ExportForm.lstFormat.SelectedItem, ExportTypesItem).Ext
                            gVars.LastExportType = LCase(ExportExt)

                            'Now save off the settings from the export form
                            If ExportForm.grpSettings.Enabled Then
                                'We have chosen a hybrid format, so we need to set the config values
                                SetFLConfig(gChannel, 48, CInt(ExportForm.txtHeight.Text), "")
                                SetFLConfig(gChannel, 49, CInt(ExportForm.txtLineWidth.Text), "")
                            End If

                            ' A single file goes to the exact path typed in the form.
                            If UBound(FilesToExport) = 1 Then
                                ExportFile(gChannel, FilesToExport(1), ExportForm.txtTo.Text)
                            Else
                                For i = 1 To UBound(FilesToExport)
                                    ' Several files go into ExportPath under their own base names.
                                    ' ExportExt is appended directly to the name, so it has to
                                    ' carry its own separator.
                                    ThisExportFile = gVars.ExportPath & "\" & System.IO.Path.GetFileNameWithoutExtension(FilesToExport(i)) & ExportExt
                                    ExportFile(gChannel, FilesToExport(i), ThisExportFile)
                                Next i
                            End If

                        End If
                        ExportForm.Dispose()

                    End If

                Else
                    'Export by window
                    SendFLCommand(gChannel, 68, 0)

                End If

            End If
            ' This line is also reached when the dialog is cancelled and after window exports.
            ' Only the "cannot export" path leaves before it.
            DemoHasExported = True

        Catch ex As Exception
            Call HandleError(True, ex, "", "ExportProc")
        End Try

    End Sub

#End Region


End Module
