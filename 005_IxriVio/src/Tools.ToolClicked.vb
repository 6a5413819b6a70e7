' Handles menu, toolbar and hot-key clicks for the main form in one procedure that branches on the
' clicked ButtonItem's GlobalName. Most branches do one of three things: pass a command code to
' the viewer channel gChannel through SendFLCommand or SetFLConfig; flip the item's Checked state
' and store it in the shared gVars settings; or open a dialog or dock tab on frmMain. After the
' branch runs, redline drawing tools also refresh the redline entity toolbar. Each click that gets
' that far is then handed to DataStub.Data_ToolClicked. Any exception raised along the way is
' caught once at the end and reported through HandleError.
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.IO
Imports System.Runtime.InteropServices
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.Tree

Partial Module Tools

#Region "Menu Item Code"


#Region "Menu Tool Clicked Handler"
    ''' <summary>
    ''' Entry point for a click on a DotNetBar ButtonItem. The parameter e is the clicked item
    ''' itself, not an event-args object, so branches read and write e.Checked directly. A
    ''' GlobalName that no Case lists gets no action of its own, but it is still logged and still
    ''' reaches Data_ToolClicked.
    ''' </summary>
    Public Sub ToolClicked(ByVal e As DevComponents.DotNetBar.ButtonItem)

        Try
            ' While IsUpdatingTools is set, the handler returns before logging or acting. No
            ' command is sent, no setting changes and Data_ToolClicked is not called, so a click
            ' arriving then has no effect at all.
            If IsUpdatingTools Then
                Exit Sub
            End If

            Dim bar As DevComponents.DotNetBar.Bar
            Dim BarItem As DevComponents.DotNetBar.BaseItem
            ' The main form's bar manager. The mTest branches use it to walk the bars and to save
            ' a layout.
            Dim BarManager As DevComponents.DotNetBar.DotNetBarManager = frmMain.DotNetBarManager1
            ' Shared by ID_Launch and ID_AcornFindDrawing to hold the candidate file path.
            Dim sFilePath As String

            DebugOutput("ToolClicked: " & e.GlobalName)
            ' GlobalName is compared with each literal below. If an item is renamed in the bar
            ' definitions and its Case here is not changed, its click does nothing in this Select.
            Select Case e.GlobalName
                Case "mTest"
                    Dim StrTest As String = "    "
                    Dim OutStr As String = ""
                    For Each bar In BarManager.Bars
                        ' Only dock-container bars that are not on the document side are reported.
                        ' Each bar line is followed by one line per item, indented by the four
                        ' spaces in StrTest, with each item's Visible flag.
                        If bar.LayoutType = eLayoutType.DockContainer And Not bar.DockSide = eDockSide.Document Then
                            OutStr = OutStr & bar.Name & ", visible = " & bar.Visible.ToString & vbCrLf
                            For Each BarItem In bar.Items
                                OutStr = OutStr & StrTest & BarItem.Name & ", visible = " & BarItem.Visible.ToString & vbCrLf
                            Next
                        End If
                    Next
                    MsgboxA(OutStr, Nothing, MsgBoxStyle.OkOnly)
                ' mTest_OverLook has an empty body, so only the logging and the later
                ' Data_ToolClicked call run for it.
                Case "mTest_OverLook"
                Case "mTest_Dialog"
                    FLColorTest(frmMain.Handle)
                Case "mTest_Layout_Save"
                    ' InputBox returns an empty string on Cancel or empty input, and nothing is
                    ' saved then. The name is appended straight to AppSettingsFolder, so that
                    ' folder string must already end in a separator. The default "Layout1.fis"
                    ' gives AppSettingsFolder & "Layout1.fis".
                    Dim LayoutPath As String = InputBox("Please enter a name to use for the file:", "Interface Style", "Layout1.fis")
                    If Not LayoutPath = "" Then BarManager.SaveLayout(gVars.AppSettingsFolder & LayoutPath)

                Case "mTest_GetINIPath"
                    Dim count As Integer = FLUser.GetTotalIniEntriesInSection("GALRINEX14").Length
                    MsgboxA("INIPath = " & FLUser.GalriNexIniFile, Nothing, MsgBoxStyle.OkOnly)
                Case "mTest_MsgBox"
                    Dim OutStr As String = "Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name." & _
                        " Hello, my name."

                    ' The same long text, title and style flags are shown twice, first by the
                    ' built-in MsgBox and then by MsgboxA, one after the other.
                    MsgBox(OutStr, MsgBoxStyle.Critical + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, "Title is very long so we must see what fits")

                    MsgboxA(OutStr, "Title is very long so we must see what fits", MsgBoxStyle.Critical + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel)

                Case "mBars_Files"
                    ' Each mBars_ branch keeps the same order. First it shows or hides the named
                    ' dock container to match Checked, then it stores that state in its gVars
                    ' Use...Tab flag. Only when turning the tab on does it call DockTabShowNewTab,
                    ' and only if this tab is the only visible one on its bar. Example: checking
                    ' Files while every other tab on its bar is hidden makes tbFiles the shown
                    ' tab. Checked is read as it arrives; it is not flipped as in the toggle
                    ' branches further down.
                    SetDockContainerVisibleByName("tbFiles", e.Checked)
                    gVars.UseFilesTab = e.Checked
                    If e.Checked And IsOnlyVisibleDockTabOnBar("tbFiles") Then DockTabShowNewTab("tbFiles")

                Case "mBars_LastViewed"
                    ' Same show, store and select-if-alone sequence as mBars_Files, applied to
                    ' tbLastViewed and UseLastViewedTab.
                    SetDockContainerVisibleByName("tbLastViewed", e.Checked)
                    gVars.UseLastViewedTab = e.Checked
                    If e.Checked And IsOnlyVisibleDockTabOnBar("tbLastViewed") Then DockTabShowNewTab("tbLastViewed")

                Case "mBars_Groups"
                    SetDockContainerVisibleByName("tbGroups", e.Checked)
                    gVars.UseGroupsTab = e.Checked
                    If e.Checked And IsOnlyVisibleDockTabOnBar("tbGroups") Then DockTabShowNewTab("tbGroups")

                Case "mBars_Preview"
                    SetDockContainerVisibleByName("tbPreview", e.Checked)
                    gVars.UsePreviewTab = e.Checked
                    If e.Checked And IsOnlyVisibleDockTabOnBar("tbPreview") Then DockTabShowNewTab("tbPreview")

                Case "mBars_Views"
                    ' Same sequence for the Views tab; the Groups, Preview, Layers and Symbols
                    ' branches around it differ only in tab name and flag.
                    SetDockContainerVisibleByName("tbViews", e.Checked)
                    gVars.UseViewsTab = e.Checked
                    If e.Checked And IsOnlyVisibleDockTabOnBar("tbViews") Then DockTabShowNewTab("tbViews")

                Case "mBars_Layers"
                    SetDockContainerVisibleByName("tbLayers", e.Checked)
                    gVars.UseLayersTab = e.Checked
                    If e.Checked And IsOnlyVisibleDockTabOnBar("tbLayers") Then DockTabShowNewTab("tbLayers")

                Case "mBars_RedlineEntities"
                    ' Unlike the other mBars_ branches, no gVars flag is stored, and the result
                    ' depends on the redline state. With edit on, the tab is shown. With view
                    ' only, it is shown unless UseRedlineEntitiesTab is RedlineEditOnly; in that
                    ' case nothing changes and no message appears. With neither on, the tab is
                    ' hidden and a message is queued.
                    Dim MsgStr As String = ""
                    Dim OK As Boolean = False
                    If e.Checked Then
                        If gVars.RedlineEditIsOn Then
                            SetDockContainerVisibleByName("tbRedlineEntities", True)
                            OK = True
                        ElseIf gVars.RedlineViewIsOn Then
                            If Not gVars.UseRedlineEntitiesTab = USE_TAB.RedlineEditOnly Then
                                SetDockContainerVisibleByName("tbRedlineEntities", True)
                                OK = True
                            End If
                        Else
                            MsgStr = "You can only use this tab is Redlining is on!"
                            SetDockContainerVisibleByName("tbRedlineEntities", False)
                        End If
                        ' OK is True only in the two paths that showed the tab, so the
                        ' select-if-alone step never runs for a tab that was just hidden or left
                        ' alone.
                        If OK And IsOnlyVisibleDockTabOnBar("tbRedlineEntities") Then DockTabShowNewTab("tbRedlineEntities")
                    Else
                        SetDockContainerVisibleByName("tbRedlineEntities", False)
                    End If

                    ' The message is shown last, after the tab has already been hidden.
                    If Not MsgStr = "" Then
                        MsgboxA(MsgStr, Nothing, MsgBoxStyle.OkOnly)
                    End If

                Case "mBars_Symbols"
                    SetDockContainerVisibleByName("tbSymbols", e.Checked)
                    gVars.UseSymbolsTab = e.Checked
                    If e.Checked And IsOnlyVisibleDockTabOnBar("tbSymbols") Then DockTabShowNewTab("tbSymbols")

                Case "mBars_OverLook"
                    SetDockContainerVisibleByName("tbOverLook", e.Checked)
                    gVars.UseOverLookTab = e.Checked
                    If e.Checked And IsOnlyVisibleDockTabOnBar("tbOverLook") Then
                        DockTabShowNewTab("tbOverLook")
                    End If
                    ' Runs whether the tab was shown or hidden, so the OverLook button status is
                    ' updated after every click on this item.
                    SetOverLookButtonStatus()

                Case "ID_Theme"
                    ' Cycles to the next theme in cboThemes and wraps to the first. Example with 5
                    ' entries: index 4 becomes 0 and index 2 becomes 3; an index of -1 also
                    ' becomes 0. If no item named cboThemes exists, ThemeCombo is Nothing and the
                    ' resulting exception goes to the outer Catch.
                    Dim ThemeCombo As ComboBoxItem = frmMain.DotNetBarManager1.GetItem("cboThemes")
                    If ThemeCombo.SelectedIndex < (ThemeCombo.Items.Count - 1) Then
                        ThemeCombo.SelectedIndex += 1
                    Else
                        ThemeCombo.SelectedIndex = 0
                    End If
                Case "NoThemeTint"
                    ' Clears the tint both on StyleManager1 and in the stored gVars value, then
                    ' recomputes the form colours. The theme itself is left unchanged.
                    frmMain.StyleManager1.ManagerColorTint = Nothing
                    gVars.ThemeTint = Nothing
                    gVars.FormColors.ChangeGalriNexColors()

                Case "DefaultThemeAndTint"
                    ' The stored values are set first and then pushed to StyleManager1.
                    ' ChangeGalriNexColors runs last so the form colours are derived from the new
                    ' theme and tint.
                    gVars.Theme = gVars.DefaultTheme
                    gVars.ThemeTint = gVars.DefaultThemeTint
                    frmMain.StyleManager1.ManagerStyle = gVars.Theme
                    frmMain.StyleManager1.ManagerColorTint = gVars.ThemeTint
                    gVars.FormColors.ChangeGalriNexColors()

                Case "ID_F5"
                    DebugOutput("F5")
                    ' F5 reloads the file list, then refreshes the groups only when a GroupsObj
                    ' instance exists.
                    RefreshFileList()
                    If Not GroupsObj Is Nothing Then GroupsObj.Refresh()

                Case "ID_F11"
                    DebugOutput("F11 hot key")
                    F11_Function()

                Case "ID_F12"
                    DebugOutput("F12 hot key")
                    F12_Function()

                Case "ID_CTRL_B" 'Refreshes blocks that have been redefined
                    DrawDwgFile(gChannel, "")

                Case "ID_CTRL_D"

                Case "ID_CTRL_I"
                    Dim X As New INISettingsForm
                    ' Passing frmMain as owner makes the INI settings form modal over the main
                    ' form.
                    X.ShowDialog(frmMain)

                Case "ID_CTRL_R"
                    ShowVersions(frmMain.Handle)

                Case "ID_CTRL_T"
                    SendFLCommand(gChannel, eFL_Cmd.VIRTALL, 0)

                Case "ID_CTRL_V"
                    CTRL_V_Proc()

                Case "ID_CTRL_F"
                    ' Pick mode is entered only when the DB_CONNECTED status reads 1 or 2; any
                    ' other value leaves this hot key with no command. mFind further down sends
                    ' the same command without this check.
                    Dim PrevStatus As Integer = GetFLStatus(gChannel, eFL_Stat.DB_CONNECTED)
                    If PrevStatus = 1 Or PrevStatus = 2 Then
                        SendFLCommand(gChannel, eFL_Cmd.FI_INTRP_PICK_MODE, 0)
                    End If

                Case "ID_CTRL_P"
                    ' The ID_CTRL_P hot key and the ID_Print item both call PrintProc.
                    PrintProc()

                Case "mAboutDBMS"
                    ' mAboutDBMS and mAbout open the same AboutForm, modally and without an owner.
                    Dim X As New AboutForm
                    X.ShowDialog()

                Case "mAbout"
                    Dim X As New AboutForm
                    X.ShowDialog()

                Case "mAutoFill"
                    ' Toggle pattern used by many branches below. The item's Checked state is
                    ' flipped here in code, and the action then follows the new state. Example: an
                    ' unchecked item becomes checked and AUTO_FILL is sent; the next click
                    ' unchecks it and AUTO_FILL_OFF is sent.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.AUTO_FILL, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.AUTO_FILL_OFF, 0)
                    End If

                Case "mAutoTile"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    ' AutoTile only records the flipped state. No window layout is performed in
                    ' this branch.
                    gVars.AutoTile = e.Checked

                Case "mArrangeIcons"
                    frmMain.LayoutMdi(MdiLayout.ArrangeIcons)

                Case "mBlockAttributeList"
                    SendFLCommand(gChannel, eFL_Cmd.BLK_ATTR_DISPLAY, 0)

                Case "mChangePassword"
                    ChangePassword()

                Case "mClipboardDataOptions"
                    SendFLCommand(gChannel, eFL_Cmd.DLG_COPY_OPTIONS, 0)

                Case "mCopyBitmap"
                    SendFLCommand(gChannel, eFL_Cmd.CLIP_BITMAP, 0)

                Case "mCopyBWVector"
                    SendFLCommand(gChannel, eFL_Cmd.CLIP_BW_VECTOR, 0)

                Case "mCopyVector"
                    SendFLCommand(gChannel, eFL_Cmd.CLIP_VECTOR, 0)

                Case "mCopyData"
                    SendFLCommand(gChannel, eFL_Cmd.CLIP_DATA, 0)

                Case "mCreateCatalog"
                    LaunchCatalogExe()

                Case "mDisplayFileSize"
                    ' Flips Checked and stores the same new value in DisplayFileSize, so the menu
                    ' tick and the setting always agree after the click.
                    If e.Checked Then
                        e.Checked = False
                        gVars.DisplayFileSize = False
                    Else
                        e.Checked = True
                        gVars.DisplayFileSize = True
                    End If

                Case "mDisplaySolidEntities"
                    If e.Checked Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    ' The flipped state chooses between SHOW_3D_FOR_2D and NO_SHOW_3D_FOR_2D.
                    If e.Checked Then
                        SendFLCommand(gChannel, eFL_Cmd.SHOW_3D_FOR_2D, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.NO_SHOW_3D_FOR_2D, 0)
                    End If

                Case "mEditFTPSites"
                    DisplayFTPDialog()

                Case "mExitAndClose"
                    ' The two exit items differ only in this flag. It is set before frmMain.Close,
                    ' so it already holds the chosen mode while the form is closing.
                    gVars.UseStandbyMode = False
                    frmMain.Close()
                Case "mExitToStandby"
                    gVars.UseStandbyMode = True
                    frmMain.Close()

                Case "mFileInfo"
                    SendFLCommand(gChannel, eFL_Cmd.DISPLAY_INFO, 0)

                Case "mFilePreferences"
                    SendFLCommand(gChannel, eFL_Cmd.FILE_OPTIONS, 0)

                Case "mFileType"
                    DisplayFileTypesList(New Drawing.Point(-1, -1))

                Case "mFind"
                    ' Unlike ID_CTRL_F, this sends the pick-mode command without first checking
                    ' the DB_CONNECTED status.
                    SendFLCommand(gChannel, eFL_Cmd.FI_INTRP_PICK_MODE, 0)

                Case "mHatchPatern"
                    SendFLCommand(gChannel, eFL_Cmd.HATCH_FILL, 0)

                Case "mHelpDlg"
                    ' HelpPath setting, compared case-insensitively. Empty uses the program
                    ' folder. "%helpdir%" uses the help folder under WinPath. "%settings%" uses
                    ' the settings folder. Anything else is treated as a folder. Example:
                    ' "D:\Docs" becomes "D:\Docs\galrinex.chm".
                    Dim HelpPath As String = FLUser.ReadString("HelpPath", "")
                    Select Case LCase(HelpPath)
                        Case ""
                            ' ExecutablePath's folder has no trailing separator, so the backslash
                            ' is written into the literal. WinPath and AppSettingsFolder below are
                            ' used without adding one, so each must already end in a separator.
                            HelpPath = Path.GetDirectoryName(Application.ExecutablePath) & "\galrinex.chm"
                        Case "%helpdir%"
                            HelpPath = FLUser.WinPath & "help\galrinex.chm"
                        Case "%settings%"
                            HelpPath = gVars.AppSettingsFolder & "galrinex.chm"
                        Case Else
                            If Not HelpPath.EndsWith("\") Then HelpPath = HelpPath & "\"
                            HelpPath = HelpPath & "galrinex.chm"
                    End Select

                    ' Process.Start opens the .chm through its file association. When the file is
                    ' missing, the user sees a short message, and HandleError is called with False
                    ' and no exception object while the full path goes into its message text.
                    If File.Exists(HelpPath) Then
                        Process.Start(HelpPath)
                    Else
                        MsgboxA("The Help file does not exist!", Nothing, MsgBoxStyle.OkOnly)
                        HandleError(False, Nothing, "Help file: '" & HelpPath & "' does not exist!", "")
                    End If

                Case "mHighlightFill"
                    ' Unlike the toggle branches, Checked is not flipped here. The on or off
                    ' command follows the state the item already has when the handler runs;
                    ' mSolidFill below works the same way.
                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.TOGGLE_FILL_ON, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.TOGGLE_FILL_OFF, 0)
                    End If

                Case "mHPGLPenColors"
                    SendFLCommand(gChannel, eFL_Cmd.CHANGE_PEN_COLOR, 0)

                Case "mLogin"
                    ReLogin()

                Case "mObjectData"
                    ' DLG_LAYER_INFO is sent with argument 1, whereas most commands in this
                    ' handler pass 0.
                    SendFLCommand(gChannel, eFL_Cmd.DLG_LAYER_INFO, 1)

                Case "mOpenFilesInNewWindow"
                    If e.Checked Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    If e.Checked Then
                        ' Flipped state is copied into OpenFilesInNewWindow, so the menu tick and
                        ' the setting stay equal.
                        gVars.OpenFilesInNewWindow = True
                    Else
                        gVars.OpenFilesInNewWindow = False
                    End If

                Case "mOptionsDlg"
                    ' The inner Try reports a failure of the options form under the location
                    ' "Tools:mOptionsDlg". Execution then continues to Data_ToolClicked, which an
                    ' exception reaching the outer Catch would skip.
                    Try
                        Dim X As New OptionsForm
                        ' The form receives the last options panel through Tag. ID_Config opens
                        ' the same form the same way, but without the inner Try.
                        X.Tag = gVars.LastOptionPanel
                        X.ShowDialog()

                    Catch ex As Exception
                        HandleError(True, ex, "", "Tools:mOptionsDlg")
                    End Try

                Case "mOptionsRedline"
                    SendFLCommand(gChannel, eFL_Cmd.OPTIONS_REDLINE, 0)

                Case "mReportProblem"
                    ReportProblems.ReportAProblem()

                Case "mSaveLastDirectory"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    ' The flipped state is copied into UseLastDir.
                    If e.Checked = True Then
                        gVars.UseLastDir = True
                    Else
                        gVars.UseLastDir = False
                    End If

                Case "mSaveOptions"
                    SaveOptions()

                Case "mSetupPrinter"
                    SendFLCommand(gChannel, eFL_Cmd.SETUP_PRINTERS, 0)

                Case "mSolidFill"
                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.SOLID_FILL_ON, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.SOLID_FILL_OFF, 0)
                    End If

                Case "mUpdates"
                    ReportProblems.GetUpdates()

                Case "mUseTabs"
                    ' The new tab setting is written both to gVars and to FL_Wind_Collection, so
                    ' the stored preference and the window collection hold the same value.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    gVars.UseMDITabs = e.Checked
                    FL_Wind_Collection.UseMDITabs = e.Checked
                Case "mUseWin7Glass"
                    ' The flipped state is stored in UseWindowsGlassForForms and then drives
                    ' EnableGlass below.
                    If e.Checked Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked Then
                        gVars.UseWindowsGlassForForms = True
                    Else
                        gVars.UseWindowsGlassForForms = False
                    End If

                    ' The form is repainted and colours recomputed after the glass change.
                    frmMain.EnableGlass = gVars.UseWindowsGlassForForms
                    frmMain.Invalidate()

                    gVars.FormColors.ChangeGalriNexColors()

                Case "ID_3DRotate"
                    SendFLCommand(gChannel, eFL_Cmd.TOGGLE_FL_3D, 0)

                Case "ID_3D_WireFrame"
                    ' Each ID_3D_ projection branch acts only when its item arrives checked; a
                    ' click that leaves it unchecked changes nothing. SetFLConfig runs before
                    ' ViewFile on gVars.CurrentFile with NW_None, so the file is viewed again
                    ' after the projection value has been changed. The values 0, 2, 3 and 4 are
                    ' passed as they stand.
                    If e.Checked = True Then
                        SetFLConfig(gChannel, eFL_Config.ID_FL_3D_PROJECTION, 0, "")
                        ViewFile(gVars.CurrentFile, VT.vtDrawing, NEW_WINDOW.NW_None, "")
                    End If

                Case "ID_3D_Hide"
                    If e.Checked = True Then
                        SetFLConfig(gChannel, eFL_Config.ID_FL_3D_PROJECTION, 2, "")
                        ViewFile(gVars.CurrentFile, VT.vtDrawing, NEW_WINDOW.NW_None, "")
                    End If

                Case "ID_3D_Shade"
                    If e.Checked = True Then
                        SetFLConfig(gChannel, eFL_Config.ID_FL_3D_PROJECTION, 3, "")
                        ViewFile(gVars.CurrentFile, VT.vtDrawing, NEW_WINDOW.NW_None, "")
                    End If

                Case "ID_3D_ShadeWOutline"
                    If e.Checked = True Then
                        SetFLConfig(gChannel, eFL_Config.ID_FL_3D_PROJECTION, 4, "")
                        ViewFile(gVars.CurrentFile, VT.vtDrawing, NEW_WINDOW.NW_None, "")
                    End If

                Case "ID_AssocFiles"
                    SendFLCommand(gChannel, eFL_Cmd.VIEW_DOC_FILE, 0)

                Case "ID_BackgroundColor"
                    ' Steps BGColor to the next entry of BackgroundColorList, wrapping at the end,
                    ' and applies it through SetFLBackgroundColor. Example with 3 entries: if
                    ' BGColor equals entry 2 (the last), it becomes entry 0; if it equals entry 0,
                    ' it becomes entry 1. If BGColor matches no entry, nothing changes and
                    ' SetFLBackgroundColor is not called.
                    For x As Integer = 0 To UBound(gVars.BackgroundColorList)
                        If gVars.BackgroundColorList(x).Color = gVars.BGColor Then
                            If x = UBound(gVars.BackgroundColorList) Then
                                gVars.BGColor = gVars.BackgroundColorList(0).Color
                            Else
                                gVars.BGColor = gVars.BackgroundColorList(x + 1).Color
                            End If
                            SetFLBackgroundColor()
                            Exit For
                        End If
                    Next

                Case "ID_Blocks"
                    SendFLCommand(gChannel, eFL_Cmd.BLK_IDENTIFY, 0)

                Case "ID_BlockAttr"
                    ' Each of these viewer commands is followed straight away by
                    ' DataStub.Data_ClearPickMode. The same pair appears for combined distance,
                    ' distance, area, calibrate, DB links, extended data and entity identify.
                    SendFLCommand(gChannel, eFL_Cmd.BLK_ATTR_FI, 1)
                    DataStub.Data_ClearPickMode()

                Case "ID_CalcCombDist"
                    SendFLCommand(gChannel, eFL_Cmd.COMBINED_DIST, 0)
                    DataStub.Data_ClearPickMode()

                Case "ID_CalcDist"
                    SendFLCommand(gChannel, eFL_Cmd.CALC_DIST, 0)
                    DataStub.Data_ClearPickMode()

                Case "ID_CalcPolyArea"
                    SendFLCommand(gChannel, eFL_Cmd.CALC_AREA, 0)
                    DataStub.Data_ClearPickMode()

                Case "ID_CalibrateMeasure"
                    SendFLCommand(gChannel, eFL_Cmd.FI_CALIBRATE, 0)
                    DataStub.Data_ClearPickMode()

                Case "ID_Cascade"
                    ' Cascade is applied but not stored; only the two tile items below record a
                    ' TilePreference.
                    frmMain.LayoutMdi(MdiLayout.Cascade)
                Case "ID_CloseAllWindows"
                    'This kills all the windows and the fl_cleanup routine resets the base window
                    FL_Wind_Collection.CloseAllWindows()

                Case "ID_Compare"
                    CompareFilesProc()

                Case "ID_Config"
                    Dim X As New OptionsForm
                    X.Tag = gVars.LastOptionPanel
                    X.ShowDialog()


                Case "ID_ContrastDark"
                    ' Each contrast item sends its intensity command only when it arrives checked.
                    ' An unchecked click sends nothing, and Checked is not flipped here.
                    If e.Checked Then SendFLCommand(gChannel, eFL_Cmd.ADD_3_TO_INTENSITY, 0)

                Case "ID_ContrastDarkest"
                    If e.Checked Then SendFLCommand(gChannel, eFL_Cmd.ADD_6_TO_INTENSITY, 0)

                Case "ID_ContrastLight"
                    If e.Checked Then SendFLCommand(gChannel, eFL_Cmd.SUB_3_TO_INTENSITY, 0)

                Case "ID_ContrastLightest"
                    If e.Checked Then SendFLCommand(gChannel, eFL_Cmd.SUB_6_TO_INTENSITY, 0)

                Case "ID_DefaultLayerConfig"
                    SendFLCommand(gChannel, eFL_Cmd.DEFAULT_LAYER_CONFIG, 0)

                ' No action here; the click is still logged and passed to Data_ToolClicked.
                Case "ID_Exit" 'This is handled as a message hook in the fl window
                Case "ID_Export"
                    ExportProc()

                Case "ID_FirstPage"
                    SendFLCommand(gChannel, eFL_Cmd.FIRST_PAGE, 0)

                Case "ID_GetDBLinks"
                    SendFLCommand(gChannel, eFL_Cmd.DB_LINKS_GET, 1)
                    DataStub.Data_ClearPickMode()

                Case "ID_GetExtData"
                    SendFLCommand(gChannel, eFL_Cmd.GET_EXT_DATA, 1)
                    DataStub.Data_ClearPickMode()

                Case "ID_GoToPage"
                    ' The dialog shows the current page and page count read from the viewer, and
                    ' receives PageCount through Tag. On OK, the typed text goes through CInt and
                    ' is sent with CH_PAGE. Example: on page 3 of 10 the user types 7, and CH_PAGE
                    ' is sent with 7. Text that CInt cannot convert raises an exception, which the
                    ' outer Catch reports.
                    Dim GTF As New GoToForm
                    Dim PageNum As Integer = GetFLStatus(gChannel, eFL_Stat.DB_FILE_PNUM)
                    Dim PageCount As Integer = GetFLStatus(gChannel, eFL_Stat.DB_FILE_PAGE_COUNT)
                    GTF.Label1.Text = "Current Page: " & PageNum.ToString & " of " & PageCount.ToString
                    GTF.Tag = PageCount
                    If GTF.ShowDialog = Windows.Forms.DialogResult.OK Then
                        SendFLCommand(gChannel, eFL_Cmd.CH_PAGE, CInt(GTF.txtPage.Text))
                    End If
                    ' Close is called once ShowDialog returns, whatever the dialog result.
                    GTF.Close()

                Case "ID_GrayScale"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.GRAYSCALE, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.COLOR_VEC, 0)
                    End If
                Case "ID_IdentifyEntity"
                    SendFLCommand(gChannel, eFL_Cmd.FI_ENTITIES, 1)
                    DataStub.Data_ClearPickMode()

                Case "ID_InitialView"
                    ' The flipped state writes 1 or 0 to ID_FL_INIT_VIEW. VIRTREGEN is then sent
                    ' in both cases, after the config write.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    If e.Checked = True Then
                        SetFLConfig(gChannel, eFL_Config.ID_FL_INIT_VIEW, 1, "")
                    Else
                        SetFLConfig(gChannel, eFL_Config.ID_FL_INIT_VIEW, 0, "")
                    End If
                    SendFLCommand(gChannel, eFL_Cmd.VIRTREGEN, 0)

                Case "ID_InvertRaster"
                    SendFLCommand(gChannel, eFL_Cmd.INVERT_RASTER, 0)

                Case "ID_LastPage"
                    SendFLCommand(gChannel, eFL_Cmd.LAST_PAGE, 0)

                Case "ID_Launch"
                    sFilePath = ""

                    ' The Files panel is consulted only when it exists and the Files tab is in
                    ' use. One selected file gives its FullPath. More than one shows an error and
                    ' leaves the handler, skipping the redline refresh and Data_ToolClicked. Zero
                    ' leaves sFilePath empty.
                    If Not DirPanel Is Nothing AndAlso gVars.UseFilesTab Then
                        Select Case DirPanel.NumSelectedFiles
                            Case 1
                                sFilePath = DirPanel.FullPath
                            Case Is > 1
                                MsgBox("Only one file may be selected for Launch!", _
                                       MsgBoxStyle.OkOnly, "Launch Error")
                                Exit Sub
                        End Select
                    End If

                    ' With no path taken from the panel, the current drawing's name is read from
                    ' the viewer into a 256-character buffer.
                    If sFilePath = "" Then
                        Dim NameBuffer As New System.Text.StringBuilder(256)
                        GetDwgName(gChannel, NameBuffer)
                        sFilePath = NameBuffer.ToString
                    End If

                    ' An empty path launches nothing. Starting a Process by file name relies on
                    ' the file's shell association, and ErrorDialog lets the system show its own
                    ' error dialog when the file cannot be started. Any exception shows the
                    ' no-association message and leaves the handler, again skipping
                    ' Data_ToolClicked.
                    If Not sFilePath = "" Then
                        Try
                            Dim myProcess As Process = New Process()
                            With myProcess
                                .StartInfo.FileName = sFilePath
                                .StartInfo.ErrorDialog = True
                                .StartInfo.WindowStyle = ProcessWindowStyle.Normal
                                .Start()
                            End With
                        Catch ex As Exception
                            MsgboxA("There is no associated application for this file type!", Nothing, MsgBoxStyle.OkOnly)
                            Exit Sub
                        End Try
                    End If


                Case "ID_Layers"
                    SendFLCommand(gChannel, eFL_Cmd.LAYER_SELECT_DISPLAY, 0)

                Case "ID_MonoVector"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.BW_VEC_ON, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.BW_VEC_OFF, 0)
                    End If

                Case "ID_NewWindow"
                    OpenGalriNexWindow(False)

                Case "ID_NextPage"
                    SendFLCommand(gChannel, eFL_Cmd.NEXT_PAGE, 0)

                Case "ID_OpenFile"
                    OpenFile()

                Case "ID_OverLook"
                    ' The flipped state is stored in UseOverLookTab. Checking opens the OverLook
                    ' window, while unchecking only hides the tbOverLook dock container.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    gVars.UseOverLookTab = e.Checked
                    If e.Checked = True Then
                        OpenFLOverLookWindow()
                    Else
                        SetDockContainerVisibleByName("tbOverLook", False)
                    End If

                Case "ID_Pan"
                    SendFLCommand(gChannel, eFL_Cmd.RUBBER_PAN, 0)

                Case "ID_PaperSpace"
                    'Paperspace turns on and off the paper mark and the paper entities but not the entities themselves - The page mark must be on to display paper entities.
                    'Paperspace turns on and off the dwg file (MS or PS) but we only display the visible parts that are paper entities.
                    Dim FileType As Integer = GetFLStatus(gChannel, eFL_Stat.DB_DWG_FILE_TYPE)
                    ' FileType is compared only as a number. Above 2, the paper mark is always
                    ' enabled and Checked is not touched. At 2 or below, the page-mark status
                    ' decides. If the mark is shown and FI_PAPER_ENTITIES reads 1, Checked is
                    ' flipped and paper entities are shown or hidden. If the mark is not shown, it
                    ' is enabled only when FileType is exactly 2. Example: FileType 1 with the
                    ' mark off sends nothing.
                    If FileType > 2 Then
                        SendFLCommand(gChannel, eFL_Cmd.ENA_PAPER_MARK, 0)
                    Else

                        If GetFLStatus(gChannel, eFL_Stat.PAGE_MARK_DISPLAYED) = 1 Then
                            'Page Mark On
                            If GetFLStatus(gChannel, eFL_Stat.FI_PAPER_ENTITIES) = 1 Then
                                'Page Mark On and PET sense on
                                If e.Checked = True Then
                                    e.Checked = False
                                Else
                                    e.Checked = True
                                End If
                                If e.Checked = True Then
                                    SendFLCommand(gChannel, eFL_Cmd.SHOW_PAPER_ENTITIES, 0)
                                Else
                                    SendFLCommand(gChannel, eFL_Cmd.HIDE_PAPER_ENTITIES, 0)
                                End If
                            End If
                        Else
                            'Page Mark Off
                            If FileType > 1 Then
                                SendFLCommand(gChannel, eFL_Cmd.ENA_PAPER_MARK, 0)
                            End If

                        End If
                    End If

                Case "ID_PreviousPage"
                    SendFLCommand(gChannel, eFL_Cmd.PREVIOUS_PAGE, 0)

                Case "ID_Print"
                    ' Same PrintProc call as the ID_CTRL_P hot key.
                    PrintProc()

                Case "ID_Redraw"
                    ' VIRTREGEN is the same command ID_InitialView sends after changing its
                    ' config.
                    SendFLCommand(gChannel, eFL_Cmd.VIRTREGEN, 0)

                Case "ID_RotateRight"
                    SendFLCommand(gChannel, eFL_Cmd.ROTATE_CW, 0)

                Case "ID_RotateLeft"
                    SendFLCommand(gChannel, eFL_Cmd.ROTATE_CCW, 0)

                Case "ID_Rotate0"
                    SendFLCommand(gChannel, eFL_Cmd.ROTATE_0, 0)

                Case "ID_Rotate180"
                    SendFLCommand(gChannel, eFL_Cmd.ROTATE_180, 0)

                Case "ID_Rotate270"
                    SendFLCommand(gChannel, eFL_Cmd.ROTATE_270, 0)

                Case "ID_Rotate90"
                    SendFLCommand(gChannel, eFL_Cmd.ROTATE_90, 0)

                Case "ID_SearchForFile"
                    ' The search form is created once and reused on later clicks. Its position is
                    ' copied from frmMain only when it is first created.
                    If frmSearch Is Nothing Then
                        frmSearch = New SearchForFilesForm
                        frmSearch.Location = frmMain.Location
                    End If
                    frmSearch.ShowDialog()

                Case "ID_SendMail"
                    SendMailProc(Nothing)

                Case "ID_StoredViews"
                    SendFLCommand(gChannel, eFL_Cmd.DISPLAY_BOOKMARKS, 0)
                Case "ID_Tile"
                    frmMain.LayoutMdi(MdiLayout.TileHorizontal)
                    ' The chosen tiling is stored in TilePreference, so the last tile direction
                    ' picked is remembered.
                    gVars.TilePreference = MdiLayout.TileHorizontal
                Case "ID_TileVertical"
                    frmMain.LayoutMdi(MdiLayout.TileVertical)
                    gVars.TilePreference = MdiLayout.TileVertical
                Case "ID_ViewPoint"
                    SendFLCommand(gChannel, eFL_Cmd.DISPLAY_VIEWPOINT, 0)

                Case "ID_ZoomExtents"
                    ' ZoomExtents and ZoomLimits send different commands, ZOOM_EXTENT and
                    ' VIEW_DWG_EXTNTS.
                    SendFLCommand(gChannel, eFL_Cmd.ZOOM_EXTENT, 0)
                Case "ID_ZoomIn"
                    SendFLCommand(gChannel, eFL_Cmd.ZOOM_IN, 0)
                Case "ID_ZoomLimits"
                    SendFLCommand(gChannel, eFL_Cmd.VIEW_DWG_EXTNTS, 0)

                Case "ID_ZoomOut"
                    SendFLCommand(gChannel, eFL_Cmd.ZOOM_OUT, 0)

                Case "ID_ZoomPrevious"
                    SendFLCommand(gChannel, eFL_Cmd.ZOOM_PREVIOUS, 0)

                Case "ID_AdditionalRedlineFiles"
                    Dim MultiForm As New MultiRedlineForm()
                    MultiForm.ShowDialog()

                Case "ID_R_Arcs"            'Arcs Menu Item
                    ' The Arcs parent item replays the arc style last chosen from its sub-items,
                    ' which is held in LastArcUsed. If LastArcUsed matches none of the three
                    ' names, checking sends nothing. Unchecking always sends RL_CANCEL, and
                    ' ResetRedLinkToolStates("DrawTool") follows either way.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then 'Select Last Arc Used
                        Select Case LastArcUsed
                            Case "ID_R_Arc_3P"
                                SendFLCommand(gChannel, eFL_Cmd.RL_ARC_3P, 0)
                            Case "ID_R_Arc_CP"
                                SendFLCommand(gChannel, eFL_Cmd.RL_ARC_CP, 0)
                            Case "ID_R_Arc_SER"
                                SendFLCommand(gChannel, eFL_Cmd.RL_ARC_SER, 0)
                        End Select

                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Arc_3P"
                    ' Each redline drawing tool follows the same steps: flip Checked, send its
                    ' start command when checked or RL_CANCEL when unchecked, then reset the
                    ' "DrawTool" states. The arc sub-items also record themselves in LastArcUsed,
                    ' but only when checked, so cancelling keeps the previous choice for
                    ' ID_R_Arcs.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_ARC_3P, 0)
                        LastArcUsed = "ID_R_Arc_3P"
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Arc_CP"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_ARC_CP, 0)
                        LastArcUsed = "ID_R_Arc_CP"
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Arc_SER"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_ARC_SER, 0)
                        LastArcUsed = "ID_R_Arc_SER"
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Box"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_BOX, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Capture"
                    ' Capture, create, delete, fill and hatch are one-shot commands. They neither
                    ' flip Checked nor reset the draw-tool states.
                    SendFLCommand(gChannel, eFL_Cmd.RL_CAPTURE, 0)
                Case "ID_R_Circle"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_CIRCLE, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Cloud"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_CLOUD, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_CreateDWG"
                    SendFLCommand(gChannel, eFL_Cmd.RL_CREATE_DWG, 0)
                Case "ID_R_CreateSymbol"
                    SendFLCommand(gChannel, eFL_Cmd.RL_CREATE_SYMBOL, 0)
                Case "ID_R_DeleteFile"
                    SendFLCommand(gChannel, eFL_Cmd.RL_DELETE_FILE, 0)
                Case "ID_DisplayViewMarks"
                    SendFLCommand(gChannel, eFL_Cmd.DISPLAY_ALL_VIEW_MARKS, 0)
                Case "ID_R_EditMode"                  'Redlining Edit or View Menu Item
                    ' Turning edit on also turns view on, sends RL_REVIEW and sets
                    ' ID_RL_NOTE_ENTER to 1. Turning it off clears only the edit flag and leaves
                    ' view on. Either way, the menus, bars and redline tool status are refreshed
                    ' from the new flags.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        gVars.RedlineEditIsOn = True
                        gVars.RedlineViewIsOn = True
                        SendFLCommand(gChannel, eFL_Cmd.RL_REVIEW, 0)
                        SetFLConfig(gChannel, eFL_Config.ID_RL_NOTE_ENTER, 1, "")
                    Else
                        gVars.RedlineEditIsOn = False
                    End If

                    SetRedlineMenusAndBars()
                    UpdateToolStatus(TOOL_GROUP.Redline)

                Case "ID_R_Fill"
                    SendFLCommand(gChannel, eFL_Cmd.RL_FILL, 0)
                Case "ID_R_Hatch"
                    SendFLCommand(gChannel, eFL_Cmd.RL_HATCH, 0)
                Case "ID_R_InsertSymbol"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_PIC, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Leader"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_LEADER, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Line"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_LINE, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Note"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_NOTE, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_On"
                    ' Turning redline view off also clears the edit flag, so edit cannot stay on
                    ' without view, and then sends RL_QUIT. SetRedlineMenusAndBars runs only on
                    ' this off path, while UpdateToolStatus runs on both.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    If e.Checked = True Then
                        gVars.RedlineViewIsOn = True
                        SendFLCommand(gChannel, eFL_Cmd.RL_REVIEW, 0)
                    Else
                        gVars.RedlineViewIsOn = False
                        gVars.RedlineEditIsOn = False
                        SendFLCommand(gChannel, eFL_Cmd.RL_QUIT, 0)

                        SetRedlineMenusAndBars()
                    End If

                    UpdateToolStatus(TOOL_GROUP.Redline)

                Case "ID_R_Ortho"
                    ' Ortho is a mode switch rather than a drawing tool, so it skips
                    ' ResetRedLinkToolStates.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_ENA_ORTHO, 0)

                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_DIS_ORTHO, 0)
                    End If

                Case "ID_R_PlaceViewMark"
                    SendFLCommand(gChannel, eFL_Cmd.RL_PLACE_VIEW_MARK, 0)
                Case "ID_R_Pline"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_PLINE, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_FilePref"
                    SendFLCommand(gChannel, eFL_Cmd.FILE_OPTIONS, 0)

                Case "ID_R_SelectEntity"
                    ' On uncheck this branch sends RL_EDIT_NO_PIC rather than RL_CANCEL. It still
                    ' resets the draw-tool states.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_EDIT_PIC, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_EDIT_NO_PIC, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Sketch"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_SKETCH, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_Sticky"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.RL_STICKY, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_R_UndoDelete"
                    SendFLCommand(gChannel, eFL_Cmd.RLU_UNDELETE, 0)

                Case "ID_L_Box"
                    ' The link drawing tools send their own LL_ start commands but cancel with
                    ' RL_CANCEL, and they reset the same "DrawTool" states. They are not in the
                    ' refresh list after this Select.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.LL_BOX, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_L_Circle"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.LL_CIRCLE, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_L_Cloud"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.LL_CLOUD, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_L_DeleteFile"
                    SendFLCommand(gChannel, eFL_Cmd.LL_DELETE_FILE, 0)
                Case "ID_L_EditMode"
                    ' Mirrors ID_R_EditMode for links. Edit on also sets LinkViewIsOn and sends
                    ' LL_REVIEW; edit off clears only LinkEditIsOn. Menus, bars and link tool
                    ' status then follow the new flags.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        gVars.LinkEditIsOn = True
                        SendFLCommand(gChannel, eFL_Cmd.LL_REVIEW, 0)
                        gVars.LinkViewIsOn = True
                    Else
                        gVars.LinkEditIsOn = False
                    End If
                    SetLinkMenusAndBars()
                    UpdateToolStatus(TOOL_GROUP.Link)

                Case "ID_L_FirstLink"
                    SendFLCommand(gChannel, eFL_Cmd.LL_FIRST_LINK, 0)
                Case "ID_L_History"
                    SendFLCommand(gChannel, eFL_Cmd.HISTORY_LINK, 0)
                Case "ID_L_On"
                    ' Turning link view off also clears the link edit flag and sends LL_QUIT.
                    ' Unlike ID_R_On, this branch does not call SetLinkMenusAndBars on either
                    ' path.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If
                    If e.Checked = True Then
                        gVars.LinkViewIsOn = True
                        SendFLCommand(gChannel, eFL_Cmd.LL_REVIEW, 0)
                    Else
                        gVars.LinkViewIsOn = False
                        gVars.LinkEditIsOn = False
                        SendFLCommand(gChannel, eFL_Cmd.LL_QUIT, 0)
                    End If

                    UpdateToolStatus(TOOL_GROUP.Link)

                Case "ID_L_Polyline"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.LL_PLINE, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_L_Previous"
                    SendFLCommand(gChannel, eFL_Cmd.LL_PREV_LINK, 0)
                Case "ID_L_Symbol"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.LL_PIC, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.RL_CANCEL, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_L_SelectEntity"
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.LL_EDIT_PIC, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.LL_EDIT_NO_PIC, 0)
                    End If
                    ResetRedLinkToolStates("DrawTool")

                Case "ID_L_ShowHidden"
                    ' Show-hidden is a display switch, so no draw-tool reset follows.
                    If e.Checked = True Then
                        e.Checked = False
                    Else
                        e.Checked = True
                    End If

                    If e.Checked = True Then
                        SendFLCommand(gChannel, eFL_Cmd.LL_SHOW_HIDDEN_ON, 0)
                    Else
                        SendFLCommand(gChannel, eFL_Cmd.LL_SHOW_HIDDEN_OFF, 0)
                    End If

                Case "ID_AcornFindDrawing"
                    ' Works only when AcornSpecialFolders has entries. AcornFindDrawingMode stays
                    ' True while the search runs and is cleared after it.
                    If gVars.AcornSpecialFolders.Length > 0 Then
                        gVars.AcornFindDrawingMode = True

                        ' Cancel or empty input searches nothing and shows no message.
                        Dim DwgNum As String = InputBox("Please enter your drawing number:", "Find Drawing", "")
                        If DwgNum <> "" Then
                            Dim sCurrentPath As String = ""
                            Dim Found As Boolean = False
                            For Each sCurrentPath In gVars.AcornSpecialFolders
                                ' Folders are concatenated directly with the subfolder, so each
                                ' AcornSpecialFolders entry must end in a separator. The subfolder
                                ' is the first 2 characters when the number starts with a digit,
                                ' otherwise the first 3. Example: "12-3456-78" is looked for first
                                ' as folder & "12\12-3456-78.slddrw". Input shorter than that
                                ' prefix makes Substring throw, and control passes to the outer
                                ' Catch.
                                If IsNumeric(DwgNum.Substring(0, 1)) Then
                                    sFilePath = sCurrentPath & DwgNum.Substring(0, 2) & "\" & DwgNum & ".slddrw"
                                Else
                                    sFilePath = sCurrentPath & DwgNum.Substring(0, 3) & "\" & DwgNum & ".slddrw"
                                End If
                                ' Folders are tried in order, and the first folder holding either
                                ' the .slddrw file or the .dwg fallback wins. The loop then stops.
                                If File.Exists(sFilePath) Then
                                    DebugOutput("ID_AcornFindDrawing calling ViewFile: " & sFilePath)
                                    Found = True
                                    ViewFile(sFilePath, VT.vtDrawing, NEW_WINDOW.NW_Decide, "")
                                    Exit For
                                Else
                                    Dim LongDrawingNumber As String = ""
                                    If IsNumeric(DwgNum.Substring(0, 1)) Then
                                        sFilePath = sCurrentPath & DwgNum.Substring(0, 2)
                                    Else
                                        sFilePath = sCurrentPath & DwgNum.Substring(0, 3)
                                    End If
                                    ' Builds the fallback name by reading the number from its last
                                    ' character backwards, skipping dashes and stopping once 8
                                    ' characters are collected. Example: "12-3456-78" yields
                                    ' "12345678", so the next check is folder & "12\12345678.dwg".
                                    ' A number with fewer than 8 non-dash characters keeps all of
                                    ' them.
                                    For x As Integer = DwgNum.Length - 1 To 0 Step -1
                                        Dim ti As String = DwgNum.Substring(x, 1)
                                        If ti <> "-" Then
                                            LongDrawingNumber = DwgNum.Substring(x, 1) & LongDrawingNumber
                                        End If
                                        If LongDrawingNumber.Length = 8 Then
                                            Exit For
                                        End If
                                    Next
                                    sFilePath = sFilePath & "\" & LongDrawingNumber & ".dwg"
                                    If File.Exists(sFilePath) Then
                                        DebugOutput("ID_AcornFindDrawing calling ViewFile: " & sFilePath)
                                        Found = True
                                        ViewFile(sFilePath, VT.vtDrawing, NEW_WINDOW.NW_Decide, "")
                                        Exit For
                                    End If
                                End If
                            Next
                            ' The message appears only after every folder has been tried without a
                            ' match.
                            If Not Found Then
                                MsgboxA("Drawing does not exist!", Nothing, MsgBoxStyle.OkOnly)
                            End If
                        End If
                    Else
                        MsgboxA("You need to enter AcornSpecialFolders for this function to work!", Nothing, MsgBoxStyle.OkOnly)
                    End If
                    ' Cleared on every path through this branch that ends without an exception.
                    gVars.AcornFindDrawingMode = False

            End Select

            Select Case e.GlobalName
                ' This second Select runs after the first, so it sees the Checked state and
                ' command the branch just set. Link tools, ID_R_SelectEntity and ID_R_Ortho are
                ' not listed and skip the refresh.
                Case "ID_R_Line", "ID_R_Leader", "ID_R_Box", "ID_R_Arc_3P", "ID_R_Arc_CP", "ID_R_Arc_SER", _
                       "ID_R_Arcs", "ID_R_Circle", "ID_R_Note", "ID_R_Pline", "ID_R_Cloud", "ID_R_Sketch", _
                       "ID_R_Sticky", "ID_R_InsertSymbol"

                    'We reset this so the colors get turned off and the default settings get displayed correctly
                    'If a redline tool on this form was selected, we set the tool colors to their original positions
                    RefreshRedlineEntityToolBar() 'This sets the tool colors to the current selections for the redline toolbar

            End Select

            ' Each click that reaches this line is passed on to the data side, whether or not a
            ' Case matched. Exit Sub paths and exceptions skip it.
            DataStub.Data_ToolClicked(e)
        Catch ex As Exception
            ' Any exception from a branch ends up here and is reported with True and the location
            ' "ToolClicked". It is not rethrown, so a failed click keeps whatever state the branch
            ' had already changed before the error.
            HandleError(True, ex, "", "ToolClicked")
        End Try

    End Sub

#End Region

#End Region

End Module
