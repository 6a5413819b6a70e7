' Turns callbacks from the drawing engine into UI updates, and also holds helpers for switching
' channels, resolving link paths and writing debug and error logs. FL_EventCallBack puts each
' event on FL_EventQ and posts FL_ProcessNextEventQueue to MsgWindow. ProcessNextEvent then runs
' from the main window's message sink, dequeues one item and passes it to FL_Event_Handler. After
' that it posts again, so the queue drains one event per message. The handler dispatches on the
' event number and updates the active channel (gChannel), gVars, the file list, toolbars and
' panels. Most events are then forwarded to DataStub.
Option Strict Off
Option Explicit On

Imports DevComponents.DotNetBar
Imports System.IO
Imports Ionic.Zip
Imports RedlineEntityControl
Imports System.Text
Imports System.Runtime.InteropServices

Partial Module Module1
#If False Then ' also declared in Module1.vb, whose copy is built
    ''' <summary>
    ''' PostMessage returns without waiting, so the handler runs later from the window's message
    ''' loop rather than inside the engine's callback.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
    Public Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Created lazily by the first rollover event (33) when link rollover display is on. It is set
    ''' back to Nothing if construction reports HadError, so the next rollover tries again.
    ''' </summary>
    Public LinkRollOverObj As LinkRollOverClass

    ''' <summary>
    ''' Written into the debug log header each time DebugOutput receives "clear".
    ''' </summary>
    Public debugRev As Integer

    ''' <summary>
    ''' FIFO buffer of FL_Event_Item entries. FL_EventCallBack fills it and ProcessNextEvent empties
    ''' it, one item per posted message.
    ''' </summary>
    Private FL_EventQ As Queue
    ''' <summary>
    ''' Target window for FL_ProcessNextEventQueue messages. While it is Nothing, events are still
    ''' queued but no message is posted to drain them.
    ''' </summary>
    Public WithEvents MsgWindow As MessageWindowClass
#End If

    ''' <summary>
    ''' Runs one queued engine event on the UI thread. Each Case reads engine state for ChannelNo
    ''' and refreshes the matching UI pieces. Errors are logged and shown through HandleError.
    ''' </summary>
    Public Sub FL_Event_Handler(ChannelNo As Integer, EventNumber As Integer, EventData As IntPtr)
        Try
            Dim FileName As New StringBuilder(512)
            Dim FLStatus As Integer
            Dim DroppedFiles() As String
            Dim x As Integer
            Dim NumFiles As Integer

            ' Returning here also skips the DataStub forwarding at the end, so no event reaches
            ' DataStub once shutdown has begun.
            If gVars.IsShuttingDown Then
                DebugOutput("FL_Event_Handler: bailing due to shut down")
                Exit Sub
            End If
            DebugOutput("EVENT!!!!!!!")
            DebugOutput("FL_Event_Handler: Channel = " & ChannelNo & ", EventNo = " & EventNumber & ", Data = " & EventData.ToString)
            Select Case EventNumber
                Case 2 'Load Specific External File
                    ' For this event, EventData is an HGlobal block that is only released and not
                    ' read.
                    If Not EventData.Equals(IntPtr.Zero) Then
                        Runtime.InteropServices.Marshal.FreeHGlobal(EventData)
                    End If
                Case 5 'Path change
                    ' Path changes are ignored while tabs are being switched, during shutdown, and
                    ' for any channel other than the active one. Each Exit Sub also skips the
                    ' DataStub call.
                    If gVars.SwitchingToTabs Then Exit Sub
                    If gVars.IsShuttingDown Then Exit Sub
                    If ChannelNo <> gChannel Then Exit Sub
                    GetDwgName(gChannel, FileName)
                    ' CurrentFile is stored in lower case here, while ChangeToThisChannel stores
                    ' the name as returned.
                    gVars.CurrentFile = LCase(FileName.ToString)
                    Dim strCaption As String
                    ' Example: for "c:\dwg\plan.dwg" holding 2048 bytes with DisplayFileSize on,
                    ' the caption is "plan.dwg, Bytes: 2048"; with it off, the caption is
                    ' "plan.dwg".
                    If gVars.DisplayFileSize Then
                        Dim F As New IO.FileInfo(gVars.CurrentFile)
                        strCaption = Path.GetFileName(gVars.CurrentFile) & ", Bytes: " & F.Length.ToString
                    Else
                        strCaption = Path.GetFileName(gVars.CurrentFile)
                    End If
                    If gVars.DisplayPathInCaptionBar Then FL_Wind_Collection.ToolTipForThisChannel(gChannel) = gVars.CurrentFile
                    ' The tab caption is written only when it differs ignoring case, so an
                    ' unchanged name does not reassign the item.
                    If LCase(FL_Wind_Collection.Item(ChannelNo)) <> LCase(strCaption) Then FL_Wind_Collection.Item(ChannelNo) = strCaption
                    ' Shutdown is checked again before the settings reload and the extents update,
                    ' so those steps are skipped once it starts.
                    If gVars.IsShuttingDown Then Exit Sub
                    GetSettingsfromCurrentChannel(False)
                    If gVars.IsShuttingDown Then Exit Sub
                    FL_Wind_Collection.UpdateExtents(ChannelNo)
                    StatusBar.Status = "Drawing complete"
                    RefreshRedlineEntitiesObj(True)

                Case 8
                    gVars.FLUseTracking.FollowLink += 1
                    SetFileListToThisChannel(ChannelNo)
                    UpdateToolStatus(TOOL_GROUP.All)
                Case 13 'drop file
                    ' GetFirstDroppedFile returns the count of dropped files and puts the first
                    ' name into FileName. With a count of 0, nothing happens.
                    NumFiles = GetFirstDroppedFile(ChannelNo, FileName)
                    If NumFiles > 0 Then
                        ' The drop target channel becomes active before loading, so the file opens
                        ' with that channel's context.
                        If gChannel <> ChannelNo Then FL_Wind_Collection.ActiveChannel = ChannelNo
                        RefreshFileList()
                        If NumFiles = 1 Then
                            ' A single file lets ViewFile decide (NW_Decide) whether to reuse the
                            ' window or open a new one.
                            ViewFile(FileName.ToString, VT.VT_LoadFileorLink, NEW_WINDOW.NW_Decide, "")
                        Else
                            ' ReDim DroppedFiles(NumFiles) gives indexes 0 to NumFiles; slot 0
                            ' stays empty and the names go in 1 to NumFiles, matching the 1-based
                            ' arrays used elsewhere in this module. Example: three dropped files
                            ' fill DroppedFiles(1) to DroppedFiles(3).
                            ReDim DroppedFiles(NumFiles)
                            For x = 1 To NumFiles
                                DroppedFiles(x) = FileName.ToString
                                ' The builder is emptied before each refill so it holds only the
                                ' next dropped name.
                                FileName.Length = 0
                                GetNextDroppedFile(ChannelNo, FileName)
                            Next
                            ViewFile(DroppedFiles, VT.VT_LoadFileorLink)
                        End If
                    End If
                Case 14 'LinkClick with NewFLFormatDlg value
                    GetLinkString(ChannelNo, FileName)
                    ' A clicked link always opens in a new window (NW_Force). An empty link string
                    ' is ignored.
                    If FileName.ToString <> "" Then ViewFile(FileName.ToString, VT.VT_LoadFileorLink, NEW_WINDOW.NW_Force, "")
                Case 18 'Print Event (FL_EVENT_POST_PRINT)
                    DemoHasPrinted = True
                Case 19 'Export Event (FL_EVENT_POST_EXPORT)
                    DemoHasExported = True
                Case 20 '(FL_EVENT_PRINT_OR_EXPORT)
                    ' With ShutDownAfterPrinting set, the application closes after the print or
                    ' export. In standby mode, only the print window closes.
                    If gVars.ShutDownAfterPrinting Then CloseApplication()
                    If gVars.InStandbyMode Then FL_Wind_Collection.ClosePrintWindow()
                Case 21 '(FL_EVENT_LINK_STATE_CHANGE)
                    UpdateToolStatus(TOOL_GROUP.Link)
                Case 22 '(FL_EVENT_REDLINE_STATE_CHANGE)
                    UpdateToolStatus(TOOL_GROUP.Redline)
                Case 23 '(FL_EVENT_GRID_STATE_CHANGE)
                Case 24 'NEW!!!
                    ' Channel activation: when the event's channel is not the active one, it
                    ' becomes gChannel and the file list follows it. Toolbars and panels are
                    ' refreshed here only under MDI tabs.
                    If ChannelNo <> gChannel Then
                        FL_Wind_Collection.ActiveChannel = ChannelNo
                        SetFileListToThisChannel(ChannelNo)
                        gChannel = ChannelNo
                        If gVars.UseMDITabs Then
                            RefreshRedlineEntityToolBar()
                            UpdateToolStatus(TOOL_GROUP.All)
                            If OverLookObj IsNot Nothing Then OverLookObj.FLChannel = gChannel
                            RefreshRedlineEntitiesObj(False)
                            RefreshSymbolObj(False)
                        End If
                    End If
                    If Not EventData.Equals(IntPtr.Zero) Then
                        Runtime.InteropServices.Marshal.FreeHGlobal(EventData)
                    End If
                Case 25 'Properties (FL_EVENT_EDIT_PROPERTIES)
                    If Not EventData.Equals(IntPtr.Zero) Then
                        Runtime.InteropServices.Marshal.FreeHGlobal(EventData)
                    End If
                Case 26 'DrawModeDone (FL_EVENT_CREATE_ENT_EXIT)
                    ResetRedLinkToolStates("DrawTool")
                Case 27 'FL_EVENT_CREATE_ENT_CHANGE
                    FillEntityToobarInfo()
                    RefreshRedlineEntityToolBar()
                    UpdateToolStatus(TOOL_GROUP.Redline)
                    RefreshRedlineEntitiesObj(False)
                Case 28 'FL_EVENT_EDITENT_CHANGE (FL_EVENT_EDIT_ENT_CHANGE)
                    RefreshRedlineEntityToolBar()
                    If RedlineEntitiesObj IsNot Nothing Then
                        If frmMain.DotNetBarManager1.GetItem("tbRedlineEntities").Visible Then
                            RedlineEntitiesObj.RefreshEntitySelection()
                        End If
                    End If
                Case 29 'FL_EVENT_MOVE_MODE_DONE
                    ResetRedLinkToolStates("DrawTool")
                Case 30 'FL_EVENT_FILE_LOAD_COMPLETE
                    ' Event 30 marks the end of a load. Navigation updates are turned back on, and
                    ' a user-triggered view (any ViewTrigger except VT_None and FKeys) also
                    ' updates the extension list and file list and raises the window.
                    BypassContextMenu(gChannel, 2, 1)
                    gVars.DisableNavUpdateUntilViewFinished = False
                    Dim cExt As String
                    DebugOutput("FL_Event_Handler 30: gVars.ViewTrigger = " & gVars.ViewTrigger.ToString)
                    If gVars.ViewTrigger <> VT.VT_None And gVars.ViewTrigger <> VT.FKeys Then
                        DebugOutput("FL_Event_Handler 30: FFObj.ExtensionList(0) = " & FFObj.ExtensionList(0))
                        ' When the first extension entry is ".*", all types are already listed, so
                        ' the loaded file's extension is not added. The directory panel is
                        ' refreshed only when AddViewedExtToList reports a change.
                        If FFObj.ExtensionList(0) <> ".*" Then
                            cExt = IO.Path.GetExtension(gVars.CurrentFile)
                            If FFObj.AddViewedExtToList(cExt) Then
                                DebugOutput("FL_Event_Handler 30: before DirPanel check")
                                If DirPanel IsNot Nothing Then
                                    DebugOutput("FL_Event_Handler 30: before DirPanel.RefreshFileList")
                                    DirPanel.RefreshFileList()
                                    DebugOutput("FL_Event_Handler 30: after DirPanel.RefreshFileList")
                                End If
                            End If
                        End If
                        DebugOutput("FL_Event_Handler 30: before SetFileListToThisChannel")
                        SetFileListToThisChannel(ChannelNo)
                        DebugOutput("FL_Event_Handler 30: after SetFileListToThisChannel")
                        BringWindowToFront()
                        DebugOutput("FL_Event_Handler 30: after BringWindowToFront")
                    End If
                    StatusBar.Coords = ""
                    StatusBar.Status = "Drawing complete"
                    ' The steps below run for every load, whatever triggered it.
                    If LayerObj IsNot Nothing Then LayerObj.Refresh(True)
                    If LayoutViewsObj IsNot Nothing Then LayoutViewsObj.Refresh()
                    ' The last-viewed list is created on first use, then this channel's drawing
                    ' name is added if it is not empty.
                    If LastViewedObj Is Nothing Then CreateLastViewedObject()
                    GetDwgName(ChannelNo, FileName)
                    If FileName.ToString <> "" Then
                        DebugOutput("LastViewedObj.AddFile(" & FileName.ToString & ")")
                        LastViewedObj.AddFile(FileName.ToString)
                    End If
                    DebugOutput("FL_Event_Handler 30: after LastViewedObj.AddFile")
                    If SymbolObj IsNot Nothing Then
                        If gVars.CurrentFile <> "" Then
                            ' Symbol refresh resumes only when it was suspended and a file is
                            ' current.
                            If SymbolObj.RefreshIsSuspended Then SymbolObj.RefreshSymbols(True)
                        End If
                    End If
                    DebugOutput("finished FL_Event_Handler 30")
                Case 31 'FL_EVENT_DPARAMS_CHANGE
                    ' Status code 96 equal to 1 opens the options dialog. The Tag carries the
                    ' last-used option panel so the dialog can reopen on it.
                    FLStatus = GetFLStatus(ChannelNo, 96)
                    If FLStatus = 1 Then
                        Dim frmOptions As New OptionsForm
                        frmOptions.Tag = gVars.LastOptionPanel
                        frmOptions.ShowDialog()
                    End If
                Case 32
                    DemoHasPrinted = True
                    frmStartup.PrintTimer.Enabled = True
                Case 33 'roll over
                    If gVars.Link_DisplayOnRollover Then
                        ' The rollover helper is built on demand with a preview folder under the
                        ' app settings folder.
                        If LinkRollOverObj Is Nothing Then
                            LinkRollOverObj = New LinkRollOverClass(FL_Wind_Collection, gVars.AppSettingsFolder & "Preview")
                            If LinkRollOverObj.HadError Then
                                LinkRollOverObj = Nothing
                                ' On a construction error, the helper is dropped and the event is
                                ' not forwarded to DataStub.
                                Exit Sub
                            End If
                        End If
                        LinkRollOverObj.CursorIsOnLink(ChannelNo)
                    End If
                Case 34 'roll off
                    If gVars.Link_DisplayOnRollover Then
                        If LinkRollOverObj IsNot Nothing Then LinkRollOverObj.CursorIsOffLink(ChannelNo)
                    End If
                Case 35 'set link and then
                    gVars.FLUseTracking.DrawLink += 1
                Case 38 'draw redline
                    gVars.FLUseTracking.DrawRedline += 1
                    RefreshRedlineEntitiesObj(False)
                Case 39 'editor file load
                    GetLinkString(ChannelNo, FileName)
                    If FileName.ToString <> "" Then ViewThisTempFile(FileName.ToString, NEW_WINDOW.NW_Force)
                Case 42 'ACAD named layer change
                    If LayerObj IsNot Nothing Then LayerObj.Refresh(True)
                Case 43 'from shortcut menu selection
                    ' EventData holds three 64-bit fields: the key code at offset 0, the key state
                    ' at offset 8 and a command at offset 16.
                    If EventData.Equals(IntPtr.Zero) Then Exit Sub
                    Dim FLUseKey As Integer
                    Dim FLUseKeyState As Long
                    Dim FLCmd As Integer
                    FLUseKey = Runtime.InteropServices.Marshal.ReadInt64(EventData)
                    FLUseKeyState = Runtime.InteropServices.Marshal.ReadInt64(EventData, 8)
                    FLCmd = Runtime.InteropServices.Marshal.ReadInt64(EventData, 16)
                    ' The block is freed right after it is read, before any branch below runs.
                    Runtime.InteropServices.Marshal.FreeHGlobal(EventData)
                    Select Case FLUseKey
                        Case 13 'Enter
                            If gVars.ActiveTabName = "tbFiles" Then
                                Dim tFiles(0) As String
                                tFiles = GetFilesToActUpon()
                                ' UBound(tFiles) > 0 requires at least one entry past slot 0,
                                ' matching the 1-based file arrays used by ViewFile here.
                                If UBound(tFiles) > 0 Then ViewFile(tFiles, VT.VT_OpenFileKey)
                            End If
                        Case 37, 38, 39, 40   'Left, Up, Right, Down
                            ' Arrow keys are passed to the directory panel only while the Files
                            ' tab is active. Focus then moves there.
                            If gVars.ActiveTabName <> "tbFiles" Then Exit Select
                            DebugOutput("DirPanel.SetFocus()")
                            DirPanel.SendKeyStroke(New IntPtr(FLUseKey), New IntPtr(FLUseKeyState))
                            DirPanel.SetFocus()
                        Case Else
                            ' Virtual-key codes 48 to 57 are the digits 0 to 9, and 65 to 90 are
                            ' the letters A to Z. These go to the directory panel, for example for
                            ' typing a name.
                            If (FLUseKey >= 48 AndAlso FLUseKey <= 57) OrElse (FLUseKey >= 65 AndAlso FLUseKey <= 90) Then
                                If gVars.ActiveTabName = "tbFiles" Then
                                    DebugOutput("DirPanel.SetFocus()")
                                    DirPanel.SendKeyStroke(New IntPtr(FLUseKey), New IntPtr(FLUseKeyState))
                                    DirPanel.SetFocus()
                                End If
                            End If
                    End Select
                Case 45 'Started Print Mode - FL_EVENT_PRINTMODE_STARTED
                    StatusBar.Status = "Select rectangle to print..."
                    ' DoEvents lets the status bar repaint while the engine stays in print mode.
                    Application.DoEvents()
                Case 46 'Finished Print Mode - FL_EVENT_PRINTMODE_DONE
                    StatusBar.Status = ""
                    Application.DoEvents()
                Case 48 'Context menu selection
                    Dim cMenu As PopupItem
                    cMenu = CreateSelectedEntityContextMenu()
                    ' Event 48 shows a context menu for the selected entity at the current mouse
                    ' position.
                    cMenu.PopupMenu(Cursor.Position)
                Case 52 '(FL_EVENT_CHANGE_IN_SYMBOLS)
                    If SymbolObj IsNot Nothing Then SymbolObj.RefreshSymbols(True)
                Case 56 'FL_EVENT_REDRAW_COMPLETE
                    If LayerObj IsNot Nothing Then LayerObj.Refresh(True)
                Case 1001 'Move and Copy of Redline Entities finished
                    FillEntityToobarInfo()
                    RefreshRedlineEntityToolBar()
                    RefreshRedlineEntitiesObj(False)
                    RefreshSymbolObj(False)
                ' The event numbers from here down are listed so they match a Case. They do
                ' nothing, but still fall through to the DataStub forwarding.
                Case 4
                Case 15 'Control Triangle State Change
                    'Not documented and unused
                Case 16 'pan scroll event
                    'not documented and unused???
                Case 17
                    'not documented and unused???
                Case 37 'FL_EVENT_UPDATE_3D_SETTINGS
                    'not documment & unused
                Case 41  'FL_EVENT_PLOT_DIALOGS_EXIT - Plot dialog box closed
                    'not documment & unused
                Case 44  'FL_EVENT_GET_UPDATED_EXT
                    'reason: to be determined
                Case 40 'FL_EVENT_OPEN_IMAGE_MANAGER (NO LONGER SUPPORTED - USE UI COMMAND)
                Case 47 '(FL_EVENT_POST_OPEN_CUSTOM_DLG)
                Case 49 'FL_EVENT_POST_SUBMENU_CMD
                Case 50 '(FL_EVENT_ACAD_COMMAND_ENTER)
                Case 51 'File was saved(FL_EVENT_FILE_WAS_SAVED)
                Case 3 'mouse entity info
                Case 6 'keyboard entity info
                Case 7  'Start of Text Editing
                Case 9  'Unhandled context menu selected
                Case 10 'External command
                Case 11 'shortcut key
                Case 12 'Active Region Change
                Case 36 'rtf done form
                Case 53 'postier tooltip
                Case 54 'FL_EVENT_ASYNC_BEGIN_COMPLETE
                Case 55 'FL_EVENT_ASYNC_BATCH_COMPLETE
            End Select
            ' Every event that reaches this point is forwarded to DataStub with its original
            ' channel, number and pointer.
            DataStub.Data_FLEvent(ChannelNo, EventNumber, EventData)
        Catch ex As Exception
            HandleError(True, ex, , "FL_Event_Handler")
        End Try
    End Sub


    ''' <summary>
    ''' Runs on the engine's callback, so it only queues the event and posts a message; the real
    ''' handling happens later on the UI thread.
    ''' </summary>
    Public Sub FL_EventCallBack(ByVal ChannelNo As Integer, ByVal EventNumber As Integer, ByVal EventData As IntPtr)
        Try
            DebugOutput("Event: Channel = " & ChannelNo & ", EventNo = " & EventNumber & ", Data = " & EventData.ToString)
            Dim E As New FL_Event_Item(ChannelNo, EventNumber, EventData)
            Select Case EventNumber
                ' For events 4, 5 and 30, an item that Queue.Contains reports as already present
                ' (by FL_Event_Item's equality) is not added again. This limits repeated
                ' path-change and load-complete work.
                Case 4, 5, 30
                    If Not FL_EventQ.Contains(E) Then FL_EventQ.Enqueue(E)
                Case Else
                    FL_EventQ.Enqueue(E)
            End Select
            If MsgWindow IsNot Nothing Then
                ' One message is posted per callback. Any messages left after the queue empties
                ' find Count = 0 and do nothing.
                PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.FL_ProcessNextEventQueue, IntPtr.Zero, IntPtr.Zero)
            Else
                DebugOutput("FL_EventCallBack: msgwindow is nothing")
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FL_EventCallBack")
        End Try
    End Sub

    ''' <summary>
    ''' Handles one queued event per message, then posts another message to continue. Other window
    ''' messages can therefore interleave between events instead of waiting for the whole queue.
    ''' </summary>
    Private Sub ProcessNextEvent()
        'this is executed from the message sink of the main window
        Try
            Dim FLE As FL_Event_Item
            If FL_EventQ.Count > 0 Then
                FLE = FL_EventQ.Dequeue
                If FLE IsNot Nothing Then
                    FL_Event_Handler(FLE.Channel, FLE.EventNo, FLE.DataPtr)
                    If MsgWindow IsNot Nothing Then
                        PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.FL_ProcessNextEventQueue, IntPtr.Zero, IntPtr.Zero)
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, , "ProcessNextEvent")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True at the first entry from index 1 upward that is not yet processed. Index 0 is
    ''' never checked, so an array holding only slot 0 returns False.
    ''' </summary>
    Public Function NeedToProcessCommands(ByVal CommandsList() As COMMANDLINE_CMDS) As Boolean
        For x As Integer = 1 To UBound(CommandsList)
            If Not CommandsList(x).HasBeenProcessed Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Strips any "|" suffix from a link and resolves a leading dot against the current file.
    ''' Example: "..\lib\a.dwg|view1" with CurrentFile "c:\p\q\b.dwg" gives "c:\p\lib\a.dwg".
    ''' </summary>
    Public Function GetFileNamefromLinkString(ByVal LinkStr As String) As String
        Try
            Dim pPrefix As Integer
            If LinkStr = "" Then
                GetFileNamefromLinkString = ""
                Exit Function
            Else
                pPrefix = LinkStr.IndexOf("|")
                ' The suffix is cut only when "|" appears after position 0, so a link that starts
                ' with "|" is kept whole.
                If pPrefix > 0 Then LinkStr = LinkStr.Substring(0, pPrefix)
                If LinkStr.StartsWith(".") Then
                    Return GetFilePathFromRelativePath(LinkStr, gVars.CurrentFile)
                Else
                    Return LinkStr
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, , "GetFileNamefromLinkString")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' CurrentFolder receives a file path; GetDirectoryName reduces it to its folder. Example:
    ''' ".\x.dwg" against "c:\d\e\f.dwg" gives "c:\d\e\x.dwg".
    ''' </summary>
    Public Function GetFilePathFromRelativePath(ByVal RelPath As String, ByVal CurrentFolder As String) As String
        Try
            Dim pSlash As Integer
            If CurrentFolder = "" Then
                GetFilePathFromRelativePath = RelPath
            Else
                CurrentFolder = Path.GetDirectoryName(CurrentFolder)
                ' GetDirectoryName yields Nothing for a root path, which VB compares equal to "",
                ' so RelPath is returned unchanged.
                If CurrentFolder = "" Then
                    GetFilePathFromRelativePath = RelPath
                ElseIf RelPath.StartsWith(".\") Then
                    GetFilePathFromRelativePath = CurrentFolder & RelPath.Substring(1, RelPath.Length - 1)
                ElseIf RelPath.StartsWith("..\") Then
                    ' Only one folder level is removed. Example: "..\x.dwg" with folder "c:\d\e"
                    ' cuts at index 4, giving "c:\d" & "\x.dwg". Any further ".." segments stay in
                    ' the result.
                    pSlash = CurrentFolder.LastIndexOf("\")
                    If pSlash > 0 Then
                        GetFilePathFromRelativePath = CurrentFolder.Substring(0, pSlash) & RelPath.Substring(2)
                    Else
                        GetFilePathFromRelativePath = RelPath
                    End If
                Else
                    ' Relative forms other than ".\" and "..\" are returned as given.
                    GetFilePathFromRelativePath = RelPath
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, , "GetFilePathFromRelativePath")
            GetFilePathFromRelativePath = RelPath
        End Try
    End Function

    ''' <summary>
    ''' Points the directory panel at the drawing open in ThisChannel. This only happens when the
    ''' Files dock is visible, smart file listing is on and the panel exists; otherwise it only logs
    ''' why it did nothing.
    ''' </summary>
    Public Sub SetFileListToThisChannel(ByVal ThisChannel As Integer)
        Try
            Dim FileName As New StringBuilder(256)
            DebugOutput("in SetFileListToThisChannel: Channel = " & ThisChannel.ToString & ", gVars.UseSmartFileList = " & gVars.UseSmartFileList.ToString)

            If DockContainerNameIsVisible("tbFiles") Then
                If gVars.UseSmartFileList And DirPanel IsNot Nothing Then
                    GetDwgName(ThisChannel, FileName)
                    DebugOutput("SetFileListToThisChannel: File = " & FileName.ToString)
                    DirPanel.FullPath = FileName.ToString
                    DebugOutput("SetFileListToThisChannel: file was set in DirPanel")
                Else
                    DebugOutput("SetFileListToThisChannel: DirPanel Is Nothing or gVars.UseSmartFileList is false")
                End If
            Else
                DebugOutput("SetFileListToThisChannel: tbFiles not visible")
            End If
        Catch ex As Exception
            HandleError(True, ex, , "SetFileListToThisChannel")
        End Try
    End Sub

    ''' <summary>
    ''' Makes NewChannel the active channel and refreshes every channel-dependent panel and toolbar.
    ''' Channel 0 is ignored.
    ''' </summary>
    Public Sub ChangeToThisChannel(ByVal NewChannel As Integer)
        Try
            Dim FileName As New StringBuilder(256)

            If NewChannel = 0 Then
                Exit Sub
            End If
            DebugOutput("**** ChangeToThisChannel: " & NewChannel.ToString)
            ' gChannel is assigned first so the calls below that take gChannel act on the new
            ' channel.
            gChannel = NewChannel
            ' CurrentFile is updated only when GetDwgName returns 0; otherwise it keeps its
            ' previous value.
            If GetDwgName(gChannel, FileName) = 0 Then
                gVars.CurrentFile = FileName.ToString
            End If
            If OverLookObj IsNot Nothing Then OverLookObj.FLChannel = gChannel

            SetFileListToThisChannel(gChannel)
            UpdateToolStatus(TOOL_GROUP.All)
            ResetRedLinkToolStates("DrawTool")
            RefreshRedlineEntityToolBar()
            RefreshRedlineEntitiesObj(False)
            RefreshSymbolObj(False)
            If LayerObj IsNot Nothing Then LayerObj.Refresh(False)
            If LayoutViewsObj IsNot Nothing Then LayoutViewsObj.Refresh()
        Catch ex As Exception
            HandleError(True, ex, , "ChangeToThisChannel")
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line to the debug log when IsDebug is set and a log file name is configured. The
    ''' text "clear", in any case, instead deletes the log and starts a new one with a header of
    ''' time, version, executable path, debugRev and runtime version.
    ''' </summary>
    Public Sub DebugOutput(ByVal OutputStr As String)
        Try
            If IsDebug Then
                Dim DebugFileName As String = gVars.DebugLogFile
                If DebugFileName = "" Then Exit Sub
                Dim aFileStream As IO.FileStream
                If LCase(OutputStr) = "clear" Then
                    If File.Exists(DebugFileName) Then File.Delete(DebugFileName)
                    OutputStr = Now.ToString
                    OutputStr &= vbCrLf & "Version: " & Application.ProductVersion
                    OutputStr &= vbCrLf & "EXE: " & Application.ExecutablePath
                    OutputStr &= vbCrLf & "DebugRev: " & debugRev
                    OutputStr &= vbCrLf & ".NET Version: " & Environment.Version.ToString
                    OutputStr &= vbCrLf
                    aFileStream = New IO.FileStream(DebugFileName, IO.FileMode.CreateNew)
                Else
                    aFileStream = New IO.FileStream(DebugFileName, IO.FileMode.Append)
                End If

                Dim aWriter As New IO.StreamWriter(aFileStream, System.Text.Encoding.Unicode)
                aFileStream.Seek(0, SeekOrigin.End)
                aWriter.WriteLine(OutputStr)
                aWriter.Close()
                aFileStream.Close()
            End If
        Catch exSec As System.Security.SecurityException
            ' A security failure turns debugging off, so later calls skip file access. Other
            ' failures are ignored, so logging never raises an error.
            IsDebug = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends the error to the error log and, when DisplayMsg is set, shows a message box. A given
    ''' ErrorStr is shown in place of the exception message, and debug mode shows exObj.ToString.
    ''' </summary>
    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal exObj As Exception, Optional ByVal ErrorStr As String = "", Optional ByVal Procedure As String = "")
        Dim ErrMsg As String
        Dim ErrDisplayStr As String = ""
        Try
            If gVars.LogFolder = "" Then
                ' This returns from the whole sub, so with no log folder set neither logging nor
                ' the message box happens.
                Exit Sub
            End If
            Dim aFileStream As IO.FileStream
            If File.Exists(gVars.ErrorLogFile) Then
                aFileStream = New IO.FileStream(gVars.ErrorLogFile, IO.FileMode.Append)
            Else
                aFileStream = New IO.FileStream(gVars.ErrorLogFile, IO.FileMode.Create)
            End If
            ' A log over 200000 bytes is deleted and recreated, which keeps the file near that
            ' size at most.
            If aFileStream.Length > 200000 Then
                Try
                    aFileStream.Close()
                    File.Delete(gVars.ErrorLogFile)
                    aFileStream = New IO.FileStream(gVars.ErrorLogFile, IO.FileMode.Create)
                Catch ex As Exception
                End Try
            End If

            ErrMsg = Now.ToShortDateString & " " & Now.ToShortTimeString & ", " & Application.ProductVersion & ","
            If Procedure <> "" Then
                ErrMsg = ErrMsg & " Procedure: " & Procedure
            End If
            If ErrorStr <> "" Then
                ErrDisplayStr = ErrorStr
                ErrMsg = ErrMsg & " Error: " & ErrorStr
            ElseIf exObj IsNot Nothing Then
                ErrMsg = ErrMsg & " Error: " & exObj.Message
                ErrDisplayStr = exObj.Message
            End If
            If exObj IsNot Nothing Then
                ErrMsg = ErrMsg & vbCrLf & " Debug: " & exObj.ToString
            End If
            ErrMsg = ErrMsg & vbCrLf
            Dim aWriter As New IO.StreamWriter(aFileStream, System.Text.Encoding.Unicode)
            aFileStream.Seek(0, SeekOrigin.End)
            aWriter.WriteLine(ErrMsg)
            aWriter.Close()
            aFileStream.Close()
            If IsDebug Then
                If ErrorStr <> "" Then
                    ErrDisplayStr = "Error: " & ErrorStr
                ElseIf exObj IsNot Nothing Then
                    ErrDisplayStr = "Error: " & exObj.Message
                End If
                DebugOutput(ErrDisplayStr)
            End If
        Catch exSec As System.Security.SecurityException
            ' Failure to write the log is reported in a message box; the second Try below still
            ' runs.
            MsgboxA("No permission to write to error log file!", Nothing, MsgBoxStyle.OkOnly)
        Catch ex As Exception
            MsgboxA("No permission to write to error log file!, " & ex.ToString, Nothing, MsgBoxStyle.OkOnly)
        End Try
        ' Kept separate from the logging Try so the message shows even when logging failed.
        Try
            If DisplayMsg Then
                If IsDebug Then
                    If exObj IsNot Nothing Then
                        ErrDisplayStr = exObj.ToString
                    Else
                        ErrDisplayStr = ErrorStr
                    End If
                Else
                    If ErrorStr <> "" Then
                        ErrDisplayStr = ErrorStr
                    ElseIf exObj IsNot Nothing Then
                        ErrDisplayStr = exObj.Message
                    End If
                End If
                MsgboxA(ErrDisplayStr, Nothing, MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Module
