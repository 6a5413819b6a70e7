' Handles commands that reach the running program from other processes (DDE execute strings and
' window messages), queues or runs them, and covers several shell tasks: packing files into a zip,
' making temporary file names, shutting down, and seeding user settings from a template. While
' ProcessCommands runs, it sets gVars.QueueIncomingPrintJobs. During that time
' DDE_Execute_Received and MsgWindow_MessageReceived append incoming command lines to
' CommandsToProcess instead of parsing them. ProcessCommands then parses them in order before an
' optional print. Most routines report failures through HandleError and return or exit instead of
' rethrowing.
Imports System.IO
Imports System.Text
Imports Ionic.Zip

Partial Module Module1

#If False Then ' also declared in Module1.vb, whose copy is built
    Public frmMain As MainForm
    Public gChannel As Integer
    Public DirPanel As Directory_Panel
    Public FLUser As AppSettings
    Public gVars As GLOBAL_VARS
    Public gListOfFiles() As String
    Public FFObj As FilesFilterObject
    Public FLData As FLDATASTRUCT
    Public PreviewObj As FLBitmapClass
    Public frmStartup As StartupForm
    Public CommandsToProcess() As COMMANDLINE_CMDS
    Public OverLookObj As OverLookClass
    Public SplashFrm As DummyForm

    Public Declare Function GlobalDeleteAtom Lib "kernel32.dll" (ByVal nAtom As UShort) As UShort
    Public Declare Unicode Function GlobalGetAtomName Lib "kernel32.dll" (ByVal nAtom As UShort, ByVal lpBuffer As StringBuilder, ByVal nSize As Integer) As Integer
    Public Declare Unicode Function PostMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    Private Declare Function GetControl Lib "fltools.dll" (ByVal Index As Integer) As IntPtr
    Private Declare Function FTPSitesDlgRun Lib "fltools.dll" (ByVal idlg As IntPtr, ByVal hWndParent As IntPtr) As IntPtr

    Public IsDebug As Boolean

    Public Property FL_Wind_Collection As GalriNexWindowCollection
    Public Property MsgWindow As MessageWindowClass
    Public Property DDEobj As DDEServerClass
#End If

    ''' <summary>
    ''' Returns False without creating anything when FileList is empty. An empty ZipFile is replaced
    ''' by a generated name, and the caller gets that name back through ByRef. Empty entries in
    ''' FileList are skipped. Each file is stored at the root of the archive with Deflate at the
    ''' default level.
    ''' </summary>
    Public Function CreateZipFile(FileList() As String, ByRef ZipFile As String) As Boolean

        If FileList.Length = 0 Then Return False
        Try
            If ZipFile = "" Then
                ' GetTempFile returns a name ending in ".tmp". Cutting the last three characters
                ' and appending "zip" turns, for example, "...\Drawings_1234560.tmp" into
                ' "...\Drawings_1234560.zip". If GetTempFile returns an empty string, Left gets a
                ' negative length and throws, and the Catch turns that into False.
                ZipFile = GetTempFile("", "Drawings_")
                ZipFile = Left(ZipFile, Len(ZipFile) - 3) & "zip"
            End If
            DebugOutput("ZipFile: " & ZipFile)
            Using objWriter As New Ionic.Zip.ZipFile(ZipFile)
                objWriter.CompressionLevel = Ionic.Zlib.CompressionLevel.Default
                objWriter.CompressionMethod = CompressionMethod.Deflate
                For Each File As String In FileList
                    If File <> "" Then objWriter.AddFile(File, "")
                Next
                DebugOutput("Before ZIP")
                objWriter.Save()
                DebugOutput("After Zip")
            End Using
            Return True
        Catch ex As Exception
            HandleError(True, ex, "", "CreateZipFile")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds Path &amp; Prefix &amp; Environment.TickCount &amp; Ordinal &amp; ".tmp" and returns
    ''' the first name that does not exist yet. For example, prefix "FL-", tick 123456 and ordinal 0
    ''' give "FL-1234560.tmp". Ordinals 0 through 100 are tried, and TickCount is read again on each
    ''' try. Returns an empty string if all 101 names exist or an error occurs.
    ''' </summary>
    Public Function GetTempFile(Optional ByVal FilePath As String = "", Optional ByVal FileNamePrefix As String = "") As String

        Try
            Dim FullName As String
            Dim Path As String

            Dim Ordinal As Integer = 0

            ' The default folder is a "GalriNex" subfolder of the system temp path, created on
            ' demand and ending in a backslash. A caller-supplied FilePath is joined directly to
            ' the prefix, so it needs its own trailing separator.
            If FilePath = "" Then
                Path = IO.Path.GetTempPath & "GalriNex\"
                If Not IO.Directory.Exists(Path) Then IO.Directory.CreateDirectory(Path)
            Else
                Path = FilePath
            End If
            If FileNamePrefix = "" Then FileNamePrefix = "FL-"
            Do
                FullName = Path & FileNamePrefix & Environment.TickCount.ToString & Ordinal.ToString & ".tmp"
                If Not File.Exists(FullName) Then
                    Return FullName
                End If
                Ordinal += 1
            Loop Until Ordinal > 100
            Return ""
        Catch ex As Exception
            HandleError(True, ex, "", "GetTempFile")
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' The whole string is upper-cased first, so command names match case-insensitively. Arguments
    ''' such as a VIEW file path also reach their handlers in upper case.
    ''' </summary>
    Private Sub DDE_Execute_Received(ByVal sender As Object, ByVal DDEExecuteString As String)
        Dim A As Integer
        Dim Cmd As String
        Dim CmdData As String
        Dim lp() As String

        Try
            DDEExecuteString = UCase(DDEExecuteString)
            ' "/PN" strings are full command lines. When ProcessCommands is running, they are
            ' appended to CommandsToProcess for it to parse. Otherwise they are parsed here and
            ' any files they mark for printing are printed at once.
            If DDEExecuteString.StartsWith("/PN") Then
                If DDEExecuteString <> "" Then
                    If gVars.QueueIncomingPrintJobs Then
                        ReDim Preserve CommandsToProcess(UBound(CommandsToProcess) + 1)
                        CommandsToProcess(UBound(CommandsToProcess)).CommandString = DDEExecuteString
                        CommandsToProcess(UBound(CommandsToProcess)).HasBeenProcessed = False
                        DebugOutput("DDE_Execute_Received: Command # " & UBound(CommandsToProcess) & ", " & CommandsToProcess(UBound(CommandsToProcess)).CommandString)
                        Exit Sub
                    Else
                        ParseCommandLine(DDEExecuteString)
                    End If
                End If
                DebugOutput("about to print from DDE_Execute_Received")
                If gVars.FilesToPrint Then
                    PrintListOfDrawings(0, Nothing)
                End If
            Else
                ' Other commands have the form NAME(args). A > 0 requires a non-empty name before
                ' the parenthesis. A string with no "(" is ignored.
                A = DDEExecuteString.IndexOf("(")
                If A > 0 Then
                    Cmd = DDEExecuteString.Substring(0, A)
                    Select Case Cmd
                        Case "VIEW"
                            ' The argument text runs from after "(" up to but not including the
                            ' last character. For "VIEW(C:\A.DWG)" (length 14, A = 4),
                            ' Substring(5, 8) gives "C:\A.DWG". "VIEW()" gives an empty string and
                            ' exits.
                            CmdData = DDEExecuteString.Substring(A + 1, DDEExecuteString.Length - A - 2)
                            If CmdData = "" Then Exit Sub
                            ViewFile(CmdData, VT.VT_Default, NEW_WINDOW.NW_Decide, "")
                        Case "BRINGTOTOP"
                            frmMain.BringToFront()
                        ' A minimized window in standby mode is brought back through
                        ' RestoreFLFromStandby, and otherwise it is set to Normal. A maximized
                        ' window is also set to Normal, and a normal one is left as it is.
                        Case "RESTOREWINDOW"
                            If frmMain.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                                If gVars.InStandbyMode Then
                                    RestoreFLFromStandby()
                                Else
                                    frmMain.WindowState = System.Windows.Forms.FormWindowState.Normal
                                End If
                            ElseIf frmMain.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                                frmMain.WindowState = System.Windows.Forms.FormWindowState.Normal
                            End If
                        Case "SIZEWINDOW"
                            CmdData = DDEExecuteString.Substring(A + 1, DDEExecuteString.Length - A - 2)
                            If CmdData = "" Then Exit Sub
                            lp = CmdData.Split(","c)
                            ' Exactly four comma-separated values are required. A non-numeric
                            ' value makes CInt throw, which ends in HandleError. FitOnScreen's
                            ' rectangle then sets both the location and the size of the main form.
                            If lp.Length <> 4 Then Exit Sub
                            Dim newWinRect As Rectangle = FitOnScreen(CInt(lp(0)), CInt(lp(1)), CInt(lp(2)), CInt(lp(3)))
                            With frmMain
                                .Location = New Point(newWinRect.X, newWinRect.Y)
                                .Size = New Size(newWinRect.Width, newWinRect.Height)
                            End With
                        Case "MESSAGE"
                            CmdData = DDEExecuteString.Substring(A + 1, DDEExecuteString.Length - A - 2)
                            If CmdData = "" Then Exit Sub
                            lp = CmdData.Split(","c)
                            ' MESSAGE takes exactly three fields: a message number and two values.
                            ' Only "16" and "273" are acted on, and any other number is ignored.
                            If lp.Length <> 3 Then Exit Sub
                            Select Case lp(0)
                                Case "16"
                                    frmMain.Close()
                                Case "273" 'WM_COMMAND
                                    SendFLCommand(gChannel, CInt(lp(1)), CInt(lp(2)))
                            End Select
                    End Select
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "DDE_Execute_Received")
        End Try

    End Sub

    ''' <summary>
    ''' Sets QueueIncomingPrintJobs before anything else, so DDE strings and NEW_COMMANDLINE
    ''' messages that arrive during this run are appended to CommandsToProcess instead of parsed out
    ''' of turn.
    ''' </summary>
    Public Sub ProcessCommands(ByVal PrintNow As Boolean)
        Dim z As Integer
        Dim lpMutex As System.Threading.Mutex = Nothing

        DebugOutput("in ProcessCommands: PrintNow = " & PrintNow)

        gVars.QueueIncomingPrintJobs = True
        Try
            ' A named Mutex serializes runs across threads and processes that use the same name.
            ' WaitOne blocks until any other holder releases it. Every exit path below releases
            ' and closes it.
            lpMutex = New System.Threading.Mutex(False, "ProcessCommands")
            lpMutex.WaitOne()
            DebugOutput("UBound(CommandsToProcess) = " & UBound(CommandsToProcess))
            ' Slot 0 of CommandsToProcess is never used, and entries start at index 1. The upper
            ' bound is read once when the For loop starts, so entries appended during this pass
            ' are left for a later call.
            For z = 1 To UBound(CommandsToProcess)
                If CommandsToProcess(z).HasBeenProcessed = False And CommandsToProcess(z).CommandString <> "" Then
                    ' The entry is marked as processed before it is parsed, so a re-entrant call
                    ' or a parse that throws does not run the same command twice.
                    CommandsToProcess(z).HasBeenProcessed = True
                    ParseCommandLine(CommandsToProcess(z).CommandString)
                End If
            Next
            DebugOutput("ubound(gListOfFiles) = " & UBound(gListOfFiles))
            ' Cleared before printing: PrintListOfDrawings sets the flag again for its own run.
            gVars.QueueIncomingPrintJobs = False
            ' With PrintNow False, the queued commands are only parsed. Files they marked for
            ' printing stay flagged for a later print.
            If PrintNow = False Then
                lpMutex.ReleaseMutex()
                lpMutex.Close()
                Exit Sub
            End If
            If gVars.FilesToPrint Then PrintListOfDrawings(0, Nothing)
            lpMutex.ReleaseMutex()
            lpMutex.Close()
        Catch ex As Exception
            If Not lpMutex Is Nothing Then
                lpMutex.ReleaseMutex()
                lpMutex.Close()
            End If
            gVars.QueueIncomingPrintJobs = False
            HandleError(True, ex, "", "ProcessCommands")
        End Try

    End Sub

    ''' <summary>
    ''' AppIsClosed makes a second call return early. That early exit still passes through the
    ''' Finally block, so frmStartup is closed and disposed again on each repeat call.
    ''' </summary>
    Public Sub CloseApplication()
        Try

            DebugOutput("Closing Application")
            If gVars.AppIsClosed Then Exit Sub
            ' IsShuttingDown is set before any component is closed. The print window is closed
            ' before the window collection is disposed and the reference cleared.
            gVars.IsShuttingDown = True
            If Not OverLookObj Is Nothing Then OverLookObj.Close()
            If Not DirPanel Is Nothing Then DirPanel.Close()
            If Not MsgWindow Is Nothing Then MsgWindow.CloseMessageWindow()
            If Not DDEobj Is Nothing Then DDEobj.Close()
            If Not FL_Wind_Collection Is Nothing Then
                FL_Wind_Collection.ClosePrintWindow()
                FL_Wind_Collection.Dispose()
                FL_Wind_Collection = Nothing
            End If
            If Not gVars.FLToolsHandle = IntPtr.Zero Then
                DebugOutput("Freeing FLTools")
                FreeLibrary(gVars.FLToolsHandle)
            End If
            ' Each cursor path is deleted only when it is non-empty and the file exists.
            ' Data_ShutDown runs last. An exception in any step skips the steps after it, but the
            ' Finally block still runs.
            If Not gVars.FLCursors.PanMode = "" Then If File.Exists(gVars.FLCursors.PanMode) Then File.Delete(gVars.FLCursors.PanMode)
            If Not gVars.FLCursors.PanGrab = "" Then If File.Exists(gVars.FLCursors.PanGrab) Then File.Delete(gVars.FLCursors.PanGrab)
            Data_ShutDown()

            DebugOutput("end CloseApplication")

        Catch ex As Exception
            HandleError(True, ex, "", "CloseApplication")
        Finally
            ' Runs even when an earlier step throws, so the startup form is always closed and
            ' AppIsClosed is always set on the way out.
            frmStartup.Close()
            frmStartup.Dispose()
            gVars.AppIsClosed = True
        End Try
    End Sub

    Private Sub InitializeGlobalVars()
        gVars.CurrentFile = ""
    End Sub

    Public Sub LaunchCatalogExe()
        Try
            Dim args As String = ""
            ' Arguments are joined with "|", for example "/U=name|/P=secret|/debug". With no user
            ' name but debug on, the string is "|/debug". With neither, no arguments are passed.
            If gVars.UserName <> "" Then
                args = "/U=" & gVars.UserName & "|" & "/P=" & gVars.UserPassword
            End If
            If IsDebug Then args &= "|" & "/debug"
            ' NorveVia.exe must sit in the same folder as this executable.
            Dim CommandString As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "NorveVia.exe")
            If File.Exists(CommandString) Then
                Process.Start(CommandString, args)
            Else
                MsgboxA("Cannot find NorveVia.exe!", Nothing, MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "LaunchCatalogExe")
        End Try
    End Sub

    Public Sub GroupsObj_GroupsFolderChanged(ByVal NewFolder As String)
        ' Stores the new folder both in memory and under the "GroupsDirectory" setting, so it is
        ' kept for later runs.
        gVars.SmartGroupsFolder = NewFolder
        FLUser.WriteString("GroupsDirectory", gVars.SmartGroupsFolder)
    End Sub

    Private Sub CheckForProperInstallation()
        Try
            Dim InstallProgramFile As String = "user64.exe"

            ' Seeding happens only while the "fllaunch" setting is empty. Which template is used
            ' depends on gVars.IsNetwork and FLData.NetworkCountType. On a network install with
            ' any NetworkCountType other than 0 or 1, nothing is done.
            If FLUser.ReadString("fllaunch", "") = "" Then
                If gVars.IsNetwork = False Or FLData.NetworkCountType = 1 Then
                    If File.Exists(gVars.AppPath & "\fluser.dat") Then
                        Try
                            GetINIEntriesFromTemplateFile(gVars.AppPath & "\fluser.dat")
                        Catch ex As Exception
                            HandleError(False, ex, "", "CheckForProperInstallation - copy ini")
                        End Try
                    End If
                    ' File.Copy does not overwrite, so the toolbar file is copied only when the
                    ' user's settings folder has none yet. Errors here are reported under the same
                    ' label as the template import.
                    If File.Exists(gVars.AppPath & "\" & gVars.ToolBarDatFile) And Not File.Exists(gVars.AppSettingsFolder & gVars.ToolBarDatFile) Then
                        Try
                            File.Copy(gVars.AppPath & "\" & gVars.ToolBarDatFile, gVars.AppSettingsFolder & gVars.ToolBarDatFile)
                        Catch ex As Exception
                            HandleError(False, ex, "", "CheckForProperInstallation - copy ini")
                        End Try
                    End If
                ElseIf gVars.IsNetwork AndAlso FLData.NetworkCountType = 0 Then
                    If File.Exists(gVars.AppPath & "\fluser.ini") Then
                        Try
                            GetINIEntriesFromTemplateFile(gVars.AppPath & "\fluser.ini")
                            ' This copy is not guarded by an existence check on the target. If the
                            ' target file already exists, File.Copy throws, and the shared Catch
                            ' below reports it.
                            If File.Exists(gVars.AppPath & "\" & gVars.ToolBarDatFile) Then File.Copy(gVars.AppPath & "\" & gVars.ToolBarDatFile, gVars.AppSettingsFolder & gVars.ToolBarDatFile)
                        Catch ex As Exception
                            HandleError(False, ex, "", "CheckForProperInstallation - copy ini")
                        End Try
                    ElseIf File.Exists(gVars.AppPath & "\" & InstallProgramFile) Then
                        Try
                            ' When there is no network template but the install program is
                            ' present, it is started and this method blocks until that process
                            ' exits.
                            Dim p As Process = Process.Start(Path.Combine(gVars.AppPath, InstallProgramFile))
                            p.WaitForExit()
                        Catch ex As Exception
                            HandleError(True, ex, "", "CheckForProperInstallation - Process.Start")
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "CheckForProperInstallation")
        End Try
    End Sub

    ''' <summary>
    ''' Copies every key/value pair in the template section into the user settings through a second
    ''' AppSettings object. FLUser is then replaced with a new instance, so later reads go through
    ''' an object created after the template entries were written.
    ''' </summary>
    Private Sub GetINIEntriesFromTemplateFile(ByVal ServerTemplateFile As String)
        Dim TemplateIni As AppSettings
        Dim UserIni As AppSettings
        Dim t As String
        Dim entries() As AppSettings.INIEntry
        Dim entry As AppSettings.INIEntry

        TemplateIni = New AppSettings(True)
        TemplateIni.IsGalriNex = False
        TemplateIni.FileName = ServerTemplateFile
        ' The template section name is "GALRINEX" followed by the version, so a template without
        ' that version's section adds nothing.
        t = "GALRINEX" & Trim(gVars.Version.ToString)
        entries = TemplateIni.GetTotalIniEntriesInSection(t)

        UserIni = New AppSettings(True)
        UserIni.IsGalriNex = True
        If entries.Length > 0 Then
            For Each entry In entries
                UserIni.WriteString(entry.KeyName, entry.Value)
            Next
        End If
        FLUser = New AppSettings(True)
    End Sub

    Public Sub MsgWindow_MessageReceived(ByVal Message As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr)
        Dim z As Integer

        Try
            Select Case Message
                ' For FL_ChangeChannel, wParam carries the channel number.
                Case MessageWindowClass.MSG_TYPE.FL_ChangeChannel
                    DebugOutput("MessageWindowClass.MSG_TYPE.FL_ChangeChannel: " & wParam.ToString)
                    ChangeToThisChannel(wParam.ToInt32)
                Case MessageWindowClass.MSG_TYPE.NEW_COMMANDLINE
                    Dim CmdMessage As UShort
                    Dim NewCommands As New StringBuilder(256)
                    Dim CommandLine As String = ""

                    ' For NEW_COMMANDLINE, wParam carries a global atom whose name is the new
                    ' command line. A zero atom skips the parsing, but the print or view steps
                    ' below still run. The atom is deleted right after it is read, whether the
                    ' command is queued or parsed.
                    CmdMessage = wParam
                    If CmdMessage Then
                        GlobalGetAtomName(CmdMessage, NewCommands, 255)
                        GlobalDeleteAtom(CmdMessage)
                        CommandLine = NewCommands.ToString

                        ' When ProcessCommands is running, the command line is queued for it, and
                        ' this method returns without printing or opening files.
                        If gVars.QueueIncomingPrintJobs Then
                            ReDim Preserve CommandsToProcess(UBound(CommandsToProcess) + 1)
                            CommandsToProcess(UBound(CommandsToProcess)).CommandString = CommandLine
                            CommandsToProcess(UBound(CommandsToProcess)).HasBeenProcessed = False
                            DebugOutput("MsgWindow_MessageReceived: Command # " & UBound(CommandsToProcess) & ", " & CommandsToProcess(UBound(CommandsToProcess)).CommandString)
                            Exit Sub
                        End If
                        DebugOutput("MsgWindow_MessageReceived: New commandline = " & CommandLine)
                        ParseCommandLine(CommandLine)
                    End If

                    ' With no files marked for printing, the window is brought back from standby
                    ' or from minimized and the file list is refreshed. Then each file in
                    ' gListOfFiles from index 1 is opened, and the list is reset to a single empty
                    ' slot.
                    If gVars.FilesToPrint Then
                        DebugOutput("about to print from MsgWindow_MessageReceived")
                        PrintListOfDrawings()
                    Else
                        If gVars.InStandbyMode Then
                            RestoreFLFromStandby()
                        Else
                            If frmMain.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                                frmMain.WindowState = System.Windows.Forms.FormWindowState.Normal
                            End If
                            RefreshFileList()
                        End If

                        If UBound(gListOfFiles) > 0 Then
                            For z = 1 To UBound(gListOfFiles)
                                ViewFile(gListOfFiles(z), VT.CommandLine)
                            Next
                        End If
                        ReDim gListOfFiles(0)
                    End If

                ' wParam is the index of the catalog task. If that task's folder is the one
                ' currently previewed, the task is removed and the folder's bitmaps are
                ' redisplayed. Otherwise the user is told the folder is ready.
                Case MessageWindowClass.MSG_TYPE.FL_BitMap_Task_Completed
                    Dim i As Integer
                    i = wParam.ToInt32
                    DebugOutput("Bitmap_Task_Completed, Indx: " & i)
                    If PreviewObj.CurrentFolder = PreviewObj.CatalogTaskFolder(i) Then
                        Dim AllfilesInFolder As String()
                        ReDim AllfilesInFolder(0)
                        PreviewObj.RemoveCatalogTask(i)
                        PreviewObj.IgnoreResizeEvent = False
                        ' GetAllFilesInList receives a one-slot array, and the result is passed on
                        ' with the current path and selection to redraw the previews.
                        DirPanel.GetAllFilesInList(AllfilesInFolder)
                        PreviewObj.DisplayBitmapsForThisFolder(DirPanel.CurrentPath, AllfilesInFolder, DirPanel.SelectedFiles)
                    Else
                        MsgboxA("Folder: " & PreviewObj.CatalogTaskFolder(i) & " has been cataloged." & vbNewLine & " You may now preview this folder.")
                        PreviewObj.RemoveCatalogTask(i)
                    End If
                Case MessageWindowClass.MSG_TYPE.FL_BitMap_Task_Aborted
                    Dim i As Integer
                    i = wParam.ToInt32
                    DebugOutput("**** Bitmap_Task_Aborted, Indx: " & i)
                    If PreviewObj.CurrentFolder = PreviewObj.CatalogTaskFolder(i) Then
                        Dim AllfilesInFolder As String()
                        ReDim AllfilesInFolder(0)
                        PreviewObj.RemoveCatalogTask(i)
                        PreviewObj.IgnoreResizeEvent = False
                        DirPanel.GetAllFilesInList(AllfilesInFolder)
                        PreviewObj.DisplayBitmapsForThisFolder(DirPanel.CurrentPath, AllfilesInFolder, DirPanel.SelectedFiles)
                    Else
                        MsgboxA("Cataloging for Folder: " & PreviewObj.CatalogTaskFolder(i) & " has been aborted." & vbNewLine & " An error occured, so you will have to try again later.")
                        PreviewObj.RemoveCatalogTask(i)
                    End If
                ' lParam is the percent complete. Progress is stored only for the task whose
                ' folder is currently previewed.
                Case MessageWindowClass.MSG_TYPE.FL_BitMap_Task_Update
                    Dim i As Integer
                    i = wParam.ToInt32
                    DebugOutput("Bitmap_Task_Update, Indx: " & i)
                    If PreviewObj.CurrentFolder = PreviewObj.CatalogTaskFolder(i) Then
                        PreviewObj.CatalogTaskPercentComplete(i) = lParam.ToInt32
                        PreviewObj.TaskProgress = lParam.ToInt32
                    Else
                        DebugOutput(PreviewObj.CatalogTaskFolder(i) & " is not current, Indx: " & i)
                        ' A task with an empty folder is told to release through its window, with
                        ' the task index in wParam. That window handle comes from an earlier
                        ' FL_Send_Catalog_Task_Window message, and nothing is posted while the
                        ' handle is still zero.
                        If (PreviewObj.CatalogTaskFolder(i) = "") Then
                            Dim iptr As IntPtr
                            iptr = PreviewObj.CatalogTaskWindowHandle(i)
                            If Not iptr.Equals(IntPtr.Zero) Then
                                PostMessage(iptr, MessageWindowClass.MSG_TYPE.FL_BitMap_Task_Release, New IntPtr(i), IntPtr.Zero)
                            End If
                        End If
                    End If
                Case MessageWindowClass.MSG_TYPE.FL_Send_Catalog_Task_Window
                    Dim i As Integer
                    i = wParam.ToInt32
                    DebugOutput("Bitmap_Task_Handle, Indx:" & i)
                    ' Records the window handle of a catalog task, indexed by wParam.
                    ' FL_BitMap_Task_Update later posts FL_BitMap_Task_Release to this handle.
                    PreviewObj.CatalogTaskWindowHandle(i) = lParam
                Case MessageWindowClass.MSG_TYPE.FL_BringToTop
                    DebugOutput("MessageWindowClass.MSG_TYPE.FL_BringToTop")
                    Try
                        ' Clears the SplashFrm reference before the main window is raised.
                        SplashFrm = Nothing
                        If Not frmMain Is Nothing Then BringWindowToFront()
                    Catch
                        ' Ignore any exception here.
                    End Try

                Case MessageWindowClass.MSG_TYPE.FL_ProcessNextEventQueue
                    ProcessNextEvent()
                ' FL_IdleApp, FL_InLoop and any unknown message are accepted and do nothing.
                Case MessageWindowClass.MSG_TYPE.FL_IdleApp
                Case MessageWindowClass.MSG_TYPE.FL_InLoop
                Case Else

            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "MsgWindow_MessageReceived: Message = " & Message)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog instance is fetched from fltools.dll on first use and cached in
    ''' gVars.FTPDialogInstance. If the fetch returns zero, no dialog is shown, and the fetch is
    ''' tried again on the next call. The main form is passed as the dialog's parent.
    ''' </summary>
    Public Sub DisplayFTPDialog()
        If gVars.FTPDialogInstance = IntPtr.Zero Then
            gVars.FTPDialogInstance = GetControl(19)
        End If
        If Not gVars.FTPDialogInstance = IntPtr.Zero Then
            FTPSitesDlgRun(gVars.FTPDialogInstance, frmMain.Handle)
        End If
    End Sub

    Public Sub DisplayFileTypesList(ByVal thisLocation As Point)
        Dim FTForm As FileTypesForm
        FTForm = New FileTypesForm
        DebugOutput("In DisplayFileTypesList")
        Dim TempExt As String
        Dim TempList As String()
        Dim FoundListMatch As Boolean
        Dim Cnt As Integer, FormLeft As Integer, FormTop As Integer
        Try
            ' An X of -1 means centre the form on the main window, and the Y passed in is then
            ' overwritten. For example, main Left 100 and Width 800 with a form Width 300 give 100
            ' + (800 - 300) / 2 = 350.
            If thisLocation.X = -1 Then 'Center the window
                FormLeft = frmMain.Left + (frmMain.Width - FTForm.Width) / 2
                FormTop = frmMain.Top + (frmMain.Height - FTForm.Height) / 2
                thisLocation.X = FormLeft
                thisLocation.Y = FormTop
            End If
            ' The flag stays True only while the modal list is open. The Finally block resets it
            ' even when an error occurs.
            gVars.ExtensionListIsActive = True
            With FTForm
                .Tag = "FileTypes"
                .ShowInTaskbar = False
                .FormBorderStyle = FormBorderStyle.None
                .Location = thisLocation
                .chkSort.Checked = FFObj.SortFileTypes
                .lstFileTypes.Sorted = FFObj.SortFileTypes
                .txtFileMask.Text = FFObj.FilenameMask
                FFObj.FillFileTypesListFromINI(.lstFileTypes)
                .ShowDialog()
            End With

            ' The form signals acceptance by setting Tag to "OK". The filename mask is saved even
            ' when no file type is selected, and in that case ExtensionList is left as it was.
            If FTForm.Tag Is "OK" Then
                FFObj.FilenameMask = FTForm.txtFileMask.Text
                DebugOutput("FFObj.FilenameMask = " & FFObj.FilenameMask)

                ' Slot 0 of TempList is left empty and skipped by the duplicate check. Extensions
                ' are lower-cased and de-duplicated, so selecting ".DWG", ".dwg" and ".dxf" yields
                ' {Nothing, ".dwg", ".dxf"}.
                ReDim TempList(0)
                If FTForm.lstFileTypes.SelectedItems.Count > 0 Then
                    For Cnt = 0 To FTForm.lstFileTypes.SelectedItems.Count - 1
                        FoundListMatch = False
                        For Each TempExt In TempList
                            If Not TempExt Is Nothing Then
                                If LCase(CType(FTForm.lstFileTypes.SelectedItems(Cnt), FileTypesItem).Ext) = TempExt Then
                                    FoundListMatch = True
                                    Exit For
                                End If
                            End If
                        Next
                        If Not FoundListMatch Then    'If User selects the wildcard file extension ".*", then, as we will later convert this to a wildcard for the actual file name,  if FTForm.txtExtMask.Text = "*", then we want to get rid of the ext list, and just have Dim ExtList(0)="*"
                            ReDim Preserve TempList(UBound(TempList) + 1)
                            TempList(UBound(TempList)) = LCase(CType(FTForm.lstFileTypes.SelectedItems(Cnt), FileTypesItem).Ext)
                        End If
                    Next

                    ' At least one extension was added, so TempList(1) exists. Only that first
                    ' entry is checked for ".*". It is replaced by the extension mask unless the
                    ' mask is empty or "*".
                    If TempList(1) = ".*" Then
                        If FTForm.txtExtMask.Text = "" Or FTForm.txtExtMask.Text = "*" Then
                            TempList(1) = ".*"
                        Else
                            TempList(1) = FTForm.txtExtMask.Text
                        End If
                    End If
                    ' After the new extension list is applied, the directory panel refreshes its
                    ' link text and file list, if a panel exists.
                    FFObj.ExtensionList = TempList
                    If Not DirPanel Is Nothing Then
                        DirPanel.UpdateLinkText()
                        DirPanel.RefreshFileList()
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "DisplayFileTypesList")
        Finally
            gVars.ExtensionListIsActive = False
            FTForm.Dispose()
        End Try
    End Sub

End Module
