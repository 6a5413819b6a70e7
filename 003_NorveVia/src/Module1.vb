' Builds a thumbnail catalog from the chosen local or FTP folders. It collects their files, has
' the rendering engine draw each one on a worker thread, stores each result as a PNG record
' through PictureClass, and then writes one record per folder. Main reads settings, sets up
' logging and the database location, parses the command line and runs CreateBitmapsForm. The file
' loop is driven by messages: AddNextFile starts one thread, its completion message reaches
' MsgWindow_MessageReceived, and BitmapCreated_CallBack stores the picture and calls AddNextFile
' again, until Finish. In silent mode, progress is posted to the host window and queued tasks run
' in turn through CheckForAnotherTask. Most shared arrays keep slot 0 unused and are walked from
' 1.
Imports PictureDBLibrary

Module Module1
    ''' <summary>
    ''' ReadFLData fills this once from the last 156 bytes of FLData.dll, and Main ends the process
    ''' when that read fails.
    ''' </summary>
    Dim FLData As FLDATASTRUCT

    ''' <summary>
    ''' Picture database wrapper shared by all catalog steps. AddFilesToDB opens it. Finish, the
    ''' NeedToClose path in AddNextFile or a failed channel reopen closes it.
    ''' FillListWithPrevFolders opens and closes it on its own.
    ''' </summary>
    Dim CBObj As PictureClass
    ''' <summary>
    ''' Its handle is given to each worker thread and posted to the host window, so completion,
    ''' new-task and kill messages all arrive through MessageReceived on the UI thread.
    ''' </summary>
    Dim WithEvents MsgWindow As MessageWindowClass

    ''' <summary>
    ''' Field order and sizes match the sequential reads in ReadFLData: 4+4+8 bytes, then 24
    ''' signature characters, then 4+4, then 23 keys of 4 bytes (92), then three Int32 (12) and two
    ''' Int16 (4). That is 156 bytes when each signature character takes one byte, which is the 4 *
    ''' 39 the reader seeks back from the end of the file.
    ''' </summary>
    Structure FLDATASTRUCT
        Dim NetworkCountType As Int32
        Dim DemoSignature As Int32
        Dim DemoExpireDate As EXPIRE_DATESTRUCT
        Dim Signature As String
        Dim SerialNumber As Int32
        Dim NetUserCount As Int32
        Dim PermissionKeys() As Int32
        Dim AllowME10 As Int32
        Dim AllowINSO As Int32
        Dim AllowDGN As Int32
        Dim RedPermission As Int16
        Dim LinkPermission As Int16
    End Structure

    ''' <summary>
    ''' Four Int16 values, read as 8 consecutive bytes.
    ''' </summary>
    Structure EXPIRE_DATESTRUCT
        Dim Yr As Int16
        Dim Mon As Int16
        Dim Day As Int16
        Dim unused As Int16
    End Structure
    ''' <summary>
    ''' Checked together with bObj.GalriNexMayHaveCrashed when a file yields no bitmap. CatalogNow
    ''' clears it at the start of a run, and BitmapCreated_CallBack clears it after each handled
    ''' file.
    ''' </summary>
    Public GalriNexMayHaveCrashed As Boolean
    Private gFileList() As String
    Public gFileIndex As Integer
    Private gCurDBFolder As String
    Private gCurDBName As String
    ''' <summary>
    ''' Base name of the backup set that MakeBackups made in this process; ReinstateBackupCopy
    ''' copies that set back.
    ''' </summary>
    Private gBackupDBName As String
    Private tempDBName As String
    ''' <summary>
    ''' Lowercased paths with a reason string, slot 0 unused. AddNextFile skips these files when it
    ''' scans, and Finish lists them in one error entry.
    ''' </summary>
    Private BadFilesList() As BAD_FILE_INFO
    Public bObj As FLBitmapThreadClass
    ''' <summary>
    ''' One thread is appended for each file started, named with that file's gFileList index.
    ''' </summary>
    Public bThread() As System.Threading.Thread
    ''' <summary>
    ''' Length in bytes of the biggest PNG produced in this process; Finish only logs it.
    ''' </summary>
    Private LargestBitmap As Integer
    ''' <summary>
    ''' Task id from /CI or from the queued task's lParam. It is sent as wParam in every message
    ''' posted to the host and compared with the wParam of a kill message.
    ''' </summary>
    Private CatalogIndex As Integer
    ''' <summary>
    ''' The user's folder list, slot 0 unused. Each ListView row's Tag holds its index here, so
    ''' RemoveDirectoryFromList flags an entry Removed instead of taking it out, keeping the other
    ''' rows' indexes valid.
    ''' </summary>
    Public FolderItems() As LIST_ITEM
    Structure BAD_FILE_INFO
        Dim FileName As String
        Dim ErrorStr As String
    End Structure
    Public frmMain As CreateBitmapsForm
    ''' <summary>
    ''' Folders actually walked in the current run: each selected top-level folder (Listed),
    ''' followed by the subfolders the walkers find (not Listed). Finish writes one folder record
    ''' per entry.
    ''' </summary>
    Private gFolderList() As FOLDER_ITEM
    Private IncrementalCatalog As Boolean
    Public InSilentMode As Boolean
    Public GalriNexHwnd As IntPtr

    Public CatalogInProgress As Boolean
    Public NeedToClose As Boolean
    ''' <summary>
    ''' Queue of tasks received by message, slot 0 unused. TaskIndex is the last task started, and
    ''' it is 0 while the command-line task runs.
    ''' </summary>
    Private TaskItems() As TASK_ITEM
    Private TaskIndex As Integer
    Dim LogFolder As String
    Dim ThreadLogFile As String
    Public WaitingForTask As Boolean
    Public IsDebug As Boolean = False
    Dim BackupHasBeenPerformed As Boolean
    Dim ftpObj As FTPClass
    Dim FTPUrlStr As String
    Dim FTPUserName As String
    Dim FTPPassword As String
    Public PictureBackgroundColor As Byte
    Public FormBackgroundColor As Color = Color.FromArgb(240, 244, 243)
    Public BitmapSize As Size
    ''' <summary>
    ''' Engine channels replaced by OpenNewChannel or left busy at Finish, slot 0 unused.
    ''' CloseDeadChannels closes each one once the engine reports it idle, and zeroes its slot.
    ''' </summary>
    Dim DeadChannels() As Integer
    Public FLUser As AppSettings
    Public FileTimeOut As Integer
    Public MinutesWaited As Integer
    ''' <summary>
    ''' Extensions from the CB_ExcludedExtensions setting, uppercased and with a leading dot, slot 0
    ''' unused.
    ''' </summary>
    Dim ExcludedExtensions() As String
    Public DefaultFolder As String
    Public Login_UserName As String
    Public Login_Password As String
    Public UseWindowsGlassForForms As Boolean
    Public LogObj As LoggingClass

    ''' <summary>
    ''' Bit flags that Finish packs into a folder record's Settings and FillListWithPrevFolders
    ''' unpacks. For example, 7 is a listed, selected folder that includes subfolders, and 1 is a
    ''' discovered subfolder.
    ''' </summary>
    Private Enum FOLDER_SETTINGS
        IncludeSubFolders = 1
        IsListed = 2
        IsSelected = 4
    End Enum

    ''' <summary>
    ''' One entry of gFolderList: a walked folder plus the flags that Finish turns into
    ''' FOLDER_SETTINGS bits.
    ''' </summary>
    Public Structure FOLDER_ITEM
        Dim Folder As String
        Dim Selected As Boolean
        Dim IncludeSubFolders As Boolean
        Dim Listed As Boolean
    End Structure


    ''' <summary>
    ''' One entry of FolderItems and one ListView row. LastUpdated is shown as the third column, and
    ''' Removed marks a row the user deleted.
    ''' </summary>
    Public Structure LIST_ITEM
        Dim Folder As String
        Dim Selected As Boolean
        Dim IncludeSubFolders As Boolean
        Dim LastUpdated As String
        Dim Removed As Boolean
    End Structure

    ''' <summary>
    ''' Values are shared with the viewer process. IN messages arrive at MsgWindow. OUT messages are
    ''' posted to GalriNexHwnd with CatalogIndex in wParam.
    ''' </summary>
    Enum MSG_TYPE
        Task_IN_NewTask = &H3CC2     ' In Atom
        Task_IN_Completed = &H3CC3   ' Out Index numb er
        Task_IN_Failed = &H3CC4      ' Out Index numb er, Error
        TASK_OUT_COMPETED = &H3CC5   ' Out Index number
        TASK_OUT_ABORTED = &H3CC6    ' Out Index number
        TASK_OUT_UPDATE = &H3CC7     ' Out Index number, % complete
        Task_IN_Kill = &H3CC8        ' In Index number - Force kill the FL catalog if its hung
        Task_OUT_Window_Handle = &H3CC9   ' Out Message window handle
    End Enum

    ''' <summary>
    ''' A catalog request received as a global atom. It holds the command line in the format
    ''' ParseCommandLine reads, the host's catalog index from lParam, and a Canceled flag set by a
    ''' kill message that names it.
    ''' </summary>
    Private Structure TASK_ITEM
        Dim CommandLine As String
        Dim folder As String
        Dim CatalogIndex As Integer
        Dim Canceled As Boolean
    End Structure

    <STAThread()>
    Public Sub Main()
        Try
            Dim AppFolder As String
            Dim MajorVersion As Integer = 15
            Dim folder As String
            ' Set before the command line is read, so debug logging is on whether or not /DEBUG is
            ' passed, and the thread log file is deleted at every start.
            IsDebug = True

            ReDim FolderItems(0)
            ReDim TaskItems(0)
            ReDim DeadChannels(0)
            ReDim bThread(0)
            TaskIndex = 0
            folder = System.Reflection.Assembly.GetExecutingAssembly().Location
            folder = IO.Path.GetDirectoryName(folder)

            ' The IniLocation value in galrinex.ini, beside the executable, chooses which special
            ' folder holds the application data. A missing or unknown value falls back to the
            ' roaming application data folder.
            Dim settings As AppSettings = New AppSettings(False)
            settings.UseINI = True
            settings.FileName = folder + "\galrinex.ini"
            settings.Section = "GALRINEX"
            Dim IniLocation As String = settings.ReadString("IniLocation", "")
            Select Case IniLocation
                Case "CSIDL_LOCAL_APPDATA"
                    AppFolder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                Case "CSIDL_COMMON_APPDATA"
                    AppFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                Case "CSIDL_APPDATA"
                    AppFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                Case Else
                    AppFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            End Select
            ' AppFolder ends with a backslash inside a folder named after MajorVersion, so data
            ' for version 15 is kept apart from other major versions.
            AppFolder = AppFolder + "\Dordevel Software\GalriNex V" + MajorVersion.ToString + "\"

            DefaultFolder = "C:\"
            Login_UserName = ""
            Login_Password = ""
            ' FLUser must exist before GetUserSettings reads the timeout and the excluded
            ' extensions from it.
            FLUser = New AppSettings(True)
            FLUser.IsGalriNex = True
            GetUserSettings()
            PictureBackgroundColor = 0
            If AppFolder = "" Then Exit Sub

            Dim ex As Exception
            LogFolder = AppFolder + "\Logs\"
            If Not (IO.Directory.Exists(LogFolder)) Then
                Try
                    IO.Directory.CreateDirectory(LogFolder)
                Catch ex
                End Try
            End If

            LogObj = New LoggingClass
            LogObj.ErrorLogFile = LogFolder + "NorveVia_Error.log"
            LogObj.ProgressLogFile = LogFolder + "NorveVia_Progress.log"
            LogObj.IsDebug = IsDebug
            ThreadLogFile = LogFolder + "BM_Thread_Progress.log"
            If IsDebug Then
                If IO.File.Exists(ThreadLogFile) Then
                    Try
                        IO.File.Delete(ThreadLogFile)
                    Catch ex
                    End Try
                End If
            End If

            LogObj.LogProgress("Main - Ver: " + Application.ProductVersion, True)
            ' Checked again once LogObj exists, so a failure to create the folder can now be
            ' reported; LogFolder is then cleared.
            If Not (IO.Directory.Exists(LogFolder)) Then
                Try
                    IO.Directory.CreateDirectory(LogFolder)
                Catch ex
                    LogObj.HandleError(True, ex, "Main")
                    LogFolder = ""
                End Try
            End If

            LogObj.LogProgress("Main - Before creating CBObj")
            CBObj = New PictureClass
            LogObj.LogProgress("Main - After creating CBObj")

            ' The catalog is the file set NorveVia.dbf, .dbt and .mdx in the Preview subfolder.
            ' The backup, restore and creation code all build their paths from these two values.
            gCurDBFolder = AppFolder + "Preview\"
            LogObj.LogProgress("gCurDBFolder: " + gCurDBFolder)
            gCurDBName = "NorveVia"

            ' Must come after LogObj is built, because parsing logs each argument. Must come
            ' before LogObj.InSilentMode is copied, because /S sets InSilentMode.
            ParseCommandLine()
            LogObj.InSilentMode = InSilentMode

            LogObj.LogProgress("Creating frmMain")
            frmMain = New CreateBitmapsForm()
            LogObj.LogProgress("Creating MsgWindow")
            ' The message window's handle is later posted to the host and handed to each worker
            ' thread, so messages from both reach MsgWindow_MessageReceived.
            MsgWindow = New MessageWindowClass
            LogObj.LogProgress("MsgWindow Handle: " + MsgWindow.Handle.ToString)
            AddHandler MsgWindow.MessageReceived, AddressOf MsgWindow_MessageReceived

            LogObj.LogProgress("Before ReadFLData")
            ' A missing or unreadable FLData.dll ends the process before any window is shown.
            If Not ReadFLData() Then
                LogObj.HandleError(True, "This is not a proper installation of GalriNex!", "Main-ReadFLData")
                End
            End If

            LogObj.LogProgress("Before Application.Run")
            ' Blocks until the form closes, or until CheckForAnotherTask calls Application.Exit
            ' after the last queued task.
            Application.Run(frmMain)
        Catch ex As Exception
            LogObj.HandleError(True, ex, "Main")
        End Try
    End Sub

    Private Sub GetUserSettings()
        FileTimeOut = FLUser.ReadInt("CB_FileTimeOut", 2)
        Dim TempStr As String
        ' A comma list of extensions, with or without a dot. For example, "dwg,.pdf" gives
        ' ExcludedExtensions = {Nothing, ".DWG", ".PDF"}, because the array is sized to the
        ' element count and filled from slot 1. An empty setting leaves only slot 0, so the checks
        ' loop zero times. FileTimeOut above defaults to 2.
        TempStr = FLUser.ReadString("CB_ExcludedExtensions", "")
        If TempStr = "" Then
            ReDim ExcludedExtensions(0)
        Else
            Dim ExtArray() As String
            ExtArray = TempStr.Split(","c)
            ReDim ExcludedExtensions(ExtArray.Length)
            For i = 0 To ExtArray.Length - 1
                If Not ExtArray(i).StartsWith(".") Then ExtArray(i) = "." + ExtArray(i)
                ExcludedExtensions(i + 1) = UCase(ExtArray(i))
            Next
        End If
    End Sub
    Public Function Login(Optional ByVal UserName As String = "", Optional ByVal Password As String = "") As Boolean
        Try
            Dim UserNameSB As New System.Text.StringBuilder(UserName, 100)
            Dim PasswordSB As New System.Text.StringBuilder(Password, 100)
            Dim appNum As Integer = 2 '2 = GalriNex, 4 = FastProject
            Dim retval As Integer = FLLogin(UserNameSB, PasswordSB, appNum)
            ' A result of -99 is accepted without the rights check. A result of 0 also needs
            ' HasRight(24) to return 1. Any other result fails. An exception is logged, and the
            ' function then falls through to the Boolean default, False.
            If retval = -99 Then
                Return True
            ElseIf retval = 0 Then
                If HasRight(24) <> 1 Then
                    Dim ErrStr As String = "You do not have the permissions necessary to use this application." + vbNewLine _
                            + "Please contact your administrator if you feel this is in error."
                    LogObj.HandleError(True, ErrStr, "Login")
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            LogObj.HandleError(True, ex, "Login")
        End Try
    End Function

    ''' <summary>
    ''' Reads arguments joined by "|", each written as KEY=value with a case-insensitive key, e.g.
    ''' "/F=C:\Plans\|/ISF=1|/CI=3|/H=1234|/S". With no CmdStr it takes the text after the
    ''' executable path from the process command line; CheckForAnotherTask and the new-task message
    ''' pass a stored line instead. Only a /F that names an existing directory adds a FolderItems
    ''' entry, and /ISF decides whether that folder's subfolders are walked.
    ''' </summary>
    Private Sub ParseCommandLine(Optional ByVal CmdStr As String = "")
        Try
            Dim CmdArgs() As String
            Dim CommandArray() As String
            Dim CommandLineStr As String
            Dim ThisFolder As String = ""
            Dim IncludeSubFolders As Boolean

            LogObj.LogProgress("In ParseCommandLine: " + Environment.CommandLine)

            If CmdStr <> "" Then
                CommandLineStr = CmdStr
            Else
                CommandLineStr = GetCommandLineArgsFromCommandString()
            End If
            ' An empty line returns at once and leaves FolderItems and the task fields as they
            ' are.
            If CommandLineStr.Length > 0 Then
                LogObj.LogProgress("Commandline: " + CommandLineStr)
                CmdArgs = CommandLineStr.Split("|"c)
                If CmdArgs Is Nothing Then LogObj.LogProgress("CmdArgs Is Nothing ")
            Else
                LogObj.LogProgress("CommandLineStr.Length: " + CommandLineStr.Length.ToString("d"))
                Exit Sub
            End If

            Dim i As Integer
            For i = 0 To CmdArgs.Length - 1
                ' Splitting on "=" means a value that itself contains "=" fails the length check
                ' of 2, so it is ignored for /F, /ISF, /CI and /H.
                CommandArray = CmdArgs(i).Split("="c)
                LogObj.LogProgress("ValArray(0): " + CommandArray(0))
                Select Case UCase(CommandArray(0))
                    Case "/F"
                        If CommandArray.Length = 2 Then
                            If IO.Directory.Exists(CommandArray(1)) Then
                                ' For example, "C:\Plans\" is stored as "c:\plans". A later /F in
                                ' the same line replaces an earlier one, so each parse adds at
                                ' most one folder.
                                ThisFolder = LCase(CommandArray(1))
                                LogObj.LogProgress("ThisFolder: " + ThisFolder)
                                If ThisFolder.EndsWith("\") Then
                                    ThisFolder = Left(ThisFolder, ThisFolder.Length - 1)
                                End If
                            End If
                        End If

                    Case "/ISF"
                        If CommandArray.Length = 2 Then
                            If CommandArray(1) = "1" Then
                                IncludeSubFolders = True
                            End If
                        End If

                    Case "/CI"
                        If CommandArray.Length = 2 Then
                            ' CInt here, and Int64.Parse for /H, throw on a non-numeric value. The
                            ' parse then stops at the outer catch, so later arguments are not read
                            ' and no folder is added.
                            CatalogIndex = CInt(CommandArray(1))
                        End If

                    Case "/H"
                        If CommandArray.Length = 2 Then
                            ' The host window handle arrives as a decimal number and is the target
                            ' of every PostMessage in this module. Every post is guarded, so zero
                            ' means nothing is posted.
                            GalriNexHwnd = Int64.Parse(CommandArray(1))
                        End If

                    Case "/S"
                        ' /S and /DEBUG take no value; only the key is tested.
                        InSilentMode = True

                    Case "/DEBUG"
                        IsDebug = True

                    Case "/U"
                        Login_UserName = CommandArray(1)
                    Case "/P"
                        Login_Password = CommandArray(1)

                    Case Else
                End Select
            Next

            If ThisFolder <> "" Then
                LogObj.LogProgress("Commandline - ThisFolder: " + ThisFolder + ", IncludeSubFolders: " + IncludeSubFolders.ToString)
                LogObj.LogProgress("Commandline - GalriNexHwnd: " + GalriNexHwnd.ToString + ", CatalogIndex: " + CatalogIndex.ToString)
                ' Appended as Selected and not Removed, so CatalogNow walks it; LastUpdated stays
                ' empty.
                ReDim Preserve FolderItems(UBound(FolderItems) + 1)
                FolderItems(UBound(FolderItems)).Folder = LCase(ThisFolder)
                FolderItems(UBound(FolderItems)).IncludeSubFolders = IncludeSubFolders
                FolderItems(UBound(FolderItems)).Selected = True
                FolderItems(UBound(FolderItems)).Removed = False
            End If
            LogObj.LogProgress("Finished ParseCommandLine")
        Catch ex As Exception
            LogObj.HandleError(True, ex, "ParseCommandLine")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the next queued task that was not canceled, on its own command line. With none left it
    ''' ends the message loop and so the process.
    ''' </summary>
    Private Sub CheckForAnotherTask()
        ' Walks forward from the last task started and leaves TaskIndex on the task it launches,
        ' so the next call resumes after it. For example, with tasks 1 to 3 and task 2 canceled,
        ' the call after task 1 skips to task 3.
        Do While TaskIndex < UBound(TaskItems)
            TaskIndex += 1
            If Not TaskItems(TaskIndex).Canceled Then
                LogObj.LogProgress("CheckForAnotherTask - running task: " + TaskIndex.ToString)
                ' Only this task's folder: FolderItems still holds the earlier ones.
                ReDim FolderItems(0)
                ParseCommandLine(TaskItems(TaskIndex).CommandLine)
                ' Set after parsing, so the index sent with the new-task message wins over any /CI
                ' inside the stored line.
                CatalogIndex = TaskItems(TaskIndex).CatalogIndex
                ' A kill aimed at the previous task must not stop this one.
                NeedToClose = False
                ' Queued tasks always run incrementally, so only files that BitmapIsCurrent does
                ' not accept are rendered.
                CatalogNow(True)
                Exit Sub
            End If
        Loop
        LogObj.LogProgress("CheckForAnotherTask - closing form")
        ' Reached when no uncanceled task remains; this ends Application.Run in Main.
        Application.Exit()
    End Sub

    Private Sub MsgWindow_MessageReceived(ByVal Message As Integer, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr)
        Try
            Dim ThisAtom As UInt16
            Dim i As Integer
            Select Case Message
                Case MSG_TYPE.Task_IN_NewTask
                    LogObj.LogProgress(vbNewLine + "New Task Message Recieved - Atom: " + wParam.ToString + ", CatalogIndex: " + CatalogIndex.ToString + vbNewLine)
                    Dim sb As New System.Text.StringBuilder(256)
                    ' The atom id travels in wParam and must fit in 16 bits. A larger value
                    ' overflows here, and the catch below only logs it.
                    ThisAtom = CUShort(CInt(wParam)) ' Atom id passed by wParam

                    If ThisAtom <> 0 Then
                        ' Reads the atom's text and then deletes the atom, so each task string can
                        ' be fetched only once and must be kept in TaskItems.
                        GlobalGetAtomName(ThisAtom, sb, 255)
                        GlobalDeleteAtom(ThisAtom)
                        ReDim Preserve TaskItems(UBound(TaskItems) + 1)
                        TaskItems(UBound(TaskItems)).CommandLine = sb.ToString
                        ' lParam carries the host's catalog index for this task.
                        TaskItems(UBound(TaskItems)).CatalogIndex = lParam.ToInt32
                        ' Also parsed at once. When the task's turn comes, CheckForAnotherTask
                        ' clears FolderItems and parses the stored line again.
                        ParseCommandLine(sb.ToString)
                    End If

                Case MSG_TYPE.Task_IN_Completed
                    LogObj.LogProgress("    Finish Message Recieved for Index: " + wParam.ToString + ", BMPHandle = " + bObj.BitmapHandle.ToString)
                    ' A message whose index is not the file now rendering, such as a late one from
                    ' an earlier file's thread, is only logged. This way one file never advances
                    ' the loop twice.
                    If gFileIndex <> wParam.ToInt32 Then
                        LogObj.LogProgress("****** Index: " + wParam.ToString + " does not match gFileIndex: " + gFileIndex.ToString)
                    Else
                        BitmapCreated_CallBack()
                    End If

                Case MSG_TYPE.Task_IN_Failed
                    ' A task failed, lParam has the error code
                    LogObj.LogProgress("***** Failed Message Recieved for Index: " + wParam.ToString + ", BMPHandle = " + bObj.BitmapHandle.ToString)
                    If gFileIndex <> wParam.ToInt32 Then
                        LogObj.LogProgress("****** Index: " + wParam.ToString + " does not match gFileIndex: " + gFileIndex.ToString)
                    Else
                        ' Handled the same way as success: BitmapCreated_CallBack looks at the
                        ' bitmap handle and then stores a picture, marks the file bad, or moves
                        ' on.
                        BitmapCreated_CallBack()
                    End If

                Case MSG_TYPE.Task_IN_Kill
                    LogObj.LogProgress(vbNewLine + "****** GalriNex posted a quit message, Index: " + wParam.ToString + vbNewLine)
                    ' A kill for the running task only sets NeedToClose. AddNextFile sees it when
                    ' the current file's message arrives, closes the database and moves to the
                    ' next task.
                    If wParam.ToInt32 = CatalogIndex Then
                        ' The current task is being killed, abort immediately
                        NeedToClose = True
                    Else
                        ' One of the pending tasks is being killed, cancel it
                        For i = 1 To UBound(TaskItems)
                            If TaskItems(i).CatalogIndex = wParam.ToInt32 Then
                                TaskItems(i).Canceled = True
                            End If
                        Next i
                    End If

                Case Else
                    ' NA
            End Select
        Catch ex As Exception
            LogObj.HandleError(True, ex, "MsgWindow_MessageReceived")
        End Try
    End Sub

    Private Function GetCommandLineArgsFromCommandString() As String
        Try
            Dim retstr As String = ""

            Dim CommandLineStr As String = Environment.CommandLine
            Dim ExecutingAssemblyFile As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            ' Example with the executable at C:\a.exe (8 characters). For the command line
            ' "C:\a.exe" /S, InStr gives 2, index becomes 10, IndexOf(" ", 9) finds the space at
            ' 10, and the result is "/S". Unquoted, C:\a.exe /S gives InStr 1, index 9 and a space
            ' at 8, so the result is again "/S". With no space after the path the result is "".
            Dim index As Integer = InStr(CommandLineStr, ExecutingAssemblyFile)
            If index > 0 Then
                ' InStr counts from 1 and IndexOf from 0: the first character after the path is at
                ' index - 1 (the closing quote where the path is quoted, else the space).
                index += ExecutingAssemblyFile.Length
                index = CommandLineStr.IndexOf(" ", index - 1)
                If index > 0 Then
                    retstr = CommandLineStr.Substring(index + 1)
                End If
            End If
            Return retstr

        Catch ex As Exception
            ' Any exception yields an empty string, which ParseCommandLine treats as no arguments.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Starts one catalog run. It rebuilds the file and folder lists from the selected, non-removed
    ''' FolderItems, then hands over to AddFilesToDB, which starts the message-driven file loop.
    ''' This method returns before any file is rendered. IncrCatalog False means a full rebuild.
    ''' </summary>
    Public Sub CatalogNow(ByVal IncrCatalog As Boolean)
        Dim i As Integer
        Dim thisFolder As String

        LogObj.LogProgress("in CatalogNow, IncrCatalog: " + IncrCatalog.ToString + ", Time: " + Now.ToShortDateString + " " + Now.ToShortTimeString)
        ' The per-run lists are reset to just their unused slot 0.
        ReDim BadFilesList(0)
        ReDim gFileList(0)
        ReDim gFolderList(0)
        ' Set before any exit path. AbortingProcess, the empty-list exit, Finish and the catch all
        ' clear it again.
        CatalogInProgress = True

        Try
            ' Channel 0 means no engine window is open. Finish sets it back to 0, so each new run
            ' opens a fresh channel here.
            If Channel = 0 Then
                If Not OpenNewChannel() Then
                    LogObj.HandleError(True, "Could not open a GalriNex Channel!", "CatalogNow")
                    AbortingProcess()
                    Exit Sub
                End If
            End If

            ' Kept for MakeBackups, which deletes the current database on a full rebuild, and for
            ' AddNextFile, which asks BitmapIsCurrent only on incremental runs.
            IncrementalCatalog = IncrCatalog

            GalriNexMayHaveCrashed = False

            LogObj.LogProgress("Num FolderItems: " + UBound(FolderItems).ToString)
            ' Each qualifying item becomes a Listed top-level entry of gFolderList, and the
            ' walkers then append its subfolders after it.
            For i = 1 To UBound(FolderItems)
                If (FolderItems(i).Removed = False) And (FolderItems(i).Selected = True) Then
                    ReDim Preserve gFolderList(UBound(gFolderList) + 1)
                    gFolderList(UBound(gFolderList)).Folder = FolderItems(i).Folder
                    gFolderList(UBound(gFolderList)).IncludeSubFolders = FolderItems(i).IncludeSubFolders
                    gFolderList(UBound(gFolderList)).Listed = True
                    gFolderList(UBound(gFolderList)).Selected = FolderItems(i).Selected
                    thisFolder = gFolderList(UBound(gFolderList)).Folder
                    ' Folders starting with "ftp" are listed through FTPClass and stay as URLs.
                    ' Other folders get a trailing backslash and are read with Dir.
                    If IsFTPSite(thisFolder) Then
                        GetListOfFilesAndFoldersFromFTP(thisFolder, ".*", gFolderList(UBound(gFolderList)).IncludeSubFolders)
                    Else
                        ' Add a trailing \ if needed
                        If Not thisFolder.EndsWith("\") Then
                            thisFolder = thisFolder + "\"
                        End If
                        GetListOfFilesAndFolders(thisFolder, ".*", gFolderList(UBound(gFolderList)).IncludeSubFolders)
                    End If
                End If
            Next

            ' A length of 1 means only the unused slot is present: the database is not opened,
            ' nothing is posted to the host, and the run ends.
            If gFileList.Length = 1 Then
                LogObj.LogProgress("No files to add")
                CatalogInProgress = False
                Exit Sub
            End If

            LogObj.LogProgress("Num Folders: " + UBound(gFolderList).ToString)
            LogObj.LogProgress("Num Files: " + UBound(gFileList).ToString)

            ' The database is opened and the first thread is started from here; the later steps
            ' run from message handling.
            AddFilesToDB()
        Catch ex As Exception
            CatalogInProgress = False
            LogObj.HandleError(True, ex, "CatalogNow")
        End Try
    End Sub

    ''' <summary>
    ''' Restores the list from an existing catalog. The first folder record sets the size and color
    ''' combos, every listed record becomes a row, and any FolderItems entries already present are
    ''' then shown too. Nothing happens when the .dbf file is absent or fails to open.
    ''' </summary>
    Public Sub FillListWithPrevFolders()
        Dim DBOpened As Boolean = False
        Try
            LogObj.LogProgress("FillListWithPrevFolders")

            If IO.File.Exists(gCurDBFolder + gCurDBName + ".dbf") Then
                If CBObj.OpenPictureDatabase(gCurDBFolder, gCurDBName, PictureClass.Access.None) Then
                    DBOpened = True

                    Dim folder As PictureClass.FolderInfo = CBObj.GetFirstFolderRecord()
                    ' Combo items are matched by their Tag: a Size for the bitmap size and a Byte
                    ' palette index for the background. With no match the selection is left
                    ' unchanged.
                    If folder.Folder <> "" Then
                        Dim s, i As Integer
                        Dim comboItem As DevComponents.Editors.ComboItem

                        s = frmMain.cboBitmapSize.Items.Count - 1
                        For i = 0 To s
                            comboItem = CType(frmMain.cboBitmapSize.Items(i), DevComponents.Editors.ComboItem)
                            If DirectCast(comboItem.Tag, Size).Equals(folder.BitmapSize) Then
                                frmMain.cboBitmapSize.SelectedItem = comboItem
                                Exit For
                            End If
                        Next i

                        s = frmMain.cboBackgroundColor.Items.Count - 1
                        For i = 0 To s
                            comboItem = CType(frmMain.cboBackgroundColor.Items(i), DevComponents.Editors.ComboItem)
                            If CByte(comboItem.Tag) = folder.BitmapColor Then
                                frmMain.cboBackgroundColor.SelectedItem = comboItem
                                Exit For
                            End If
                        Next i
                    End If

                    Dim IncludeSubFolders As Boolean
                    Dim IsSelected As Boolean
                    ' A Folder of Nothing from GetNextFolderRecord ends the walk. Records with an
                    ' empty Folder are skipped but do not end it.
                    Do Until folder.Folder Is Nothing
                        If folder.Folder <> "" Then
                            LogObj.LogProgress("Folder: " + folder.Folder + ", DateCataloged: " + folder.DateUpdated + ", Settings: " + folder.Settings.ToString)
                            ' Folder item settings
                            ' Bit 0 - Include sub folders
                            ' Bit 1 - Listed
                            ' Bit 2 - Selected
                            If (folder.Settings And FOLDER_SETTINGS.IsListed) = FOLDER_SETTINGS.IsListed Then
                                If (folder.Settings And FOLDER_SETTINGS.IncludeSubFolders) = FOLDER_SETTINGS.IncludeSubFolders Then
                                    IncludeSubFolders = True
                                Else
                                    IncludeSubFolders = False
                                End If
                                If (folder.Settings And FOLDER_SETTINGS.IsSelected) = FOLDER_SETTINGS.IsSelected Then
                                    IsSelected = True
                                Else
                                    IsSelected = False
                                End If
                                AddThisDirectoryToList(folder.Folder, IncludeSubFolders, IsSelected, folder.DateUpdated)
                            End If
                        End If
                        folder = CBObj.GetNextFolderRecord()
                    Loop
                    ' Adds rows for FolderItems entries that AddThisDirectoryToList has not
                    ' already shown.
                    FillListFromFolderArray()
                End If
            End If
        Catch ex As Exception
            LogObj.HandleError(True, ex, "FillListWithPrevFolders")
        Finally
            ' Closed in Finally, so the database is released even when reading a record throws.
            If DBOpened Then CBObj.CloseDatabase()
        End Try
    End Sub

    ''' <summary>
    ''' Handles the end of one file's render, reached from a completed or failed message whose index
    ''' matches gFileIndex. With a bitmap handle, it turns the handle into a PNG record and moves
    ''' on. With no bitmap and a crash flag set, it marks the file bad and switches to a new
    ''' channel. With no bitmap and no crash flag, it moves straight on with AddNextFile.
    ''' </summary>
    Public Sub BitmapCreated_CallBack()
        Try
            Dim bmp As Bitmap = Nothing
            Dim FileDate1 As String
            Dim ByteArray() As Byte

            ' Stops the per-file timer that AddNextFile started for this file.
            frmMain.Timer1.Enabled = False

            LogObj.LogProgress("    in BitmapCreated_CallBack")
            Dim BMPHandle As IntPtr = bObj.BitmapHandle
            If BMPHandle = IntPtr.Zero Then
                LogObj.LogProgress("********  Error getting bitmap from GalriNex engine: No bitmap handle! ****************")
            Else
                LogObj.LogProgress("    BitmapCreated_CallBack - BMPHandle: " + BMPHandle.ToString + ", gFileIndex: " + gFileIndex.ToString)

                Try
                    ' FromHbitmap makes a managed copy, so the GDI handle is deleted right after
                    ' to release it.
                    bmp = Bitmap.FromHbitmap(BMPHandle)
                    DeleteObject(BMPHandle)

                Catch ex As Exception
                    LogObj.LogProgress("****** Got Handle: " + BMPHandle.ToString + ", but error creating bitmap: " + ex.Message)
                    LogObj.HandleError(False, "Got Handle: " + BMPHandle.ToString + ", but error creating bitmap on '" + gFileList(gFileIndex) + "', ex.message: " + ex.Message, "BitmapCreated_CallBack")
                End Try
            End If

            If Not bmp Is Nothing Then
                ' The PNG bytes are what the database stores; their length also updates
                ' LargestBitmap.
                ByteArray = BitmapToByteArray(bmp)
                LogObj.LogProgress("    Size:  " + ByteArray.Length.ToString)
                If ByteArray.Length > LargestBitmap Then
                    LargestBitmap = ByteArray.Length
                End If

                ' A PNG of 100 bytes or less is not stored, and the file is neither recorded nor
                ' marked bad.
                If ByteArray.Length > 100 Then
                    Dim Pic As New PictureClass.PictureInfo
                    Pic.BitmapColor = PictureBackgroundColor
                    Pic.BitmapSize = BitmapSize
                    Pic.BitmapType = "PNG"
                    ' The date is kept as a short date string, the same form AddNextFile passes to
                    ' BitmapIsCurrent on incremental runs. The name and path are lowercased.
                    Pic.FileDate = IO.File.GetLastWriteTime(gFileList(gFileIndex)).ToShortDateString
                    Pic.FileName = LCase(IO.Path.GetFileName(gFileList(gFileIndex)))
                    Pic.Path = LCase(IO.Path.GetDirectoryName(gFileList(gFileIndex)))
                    FileDate1 = IO.File.GetLastWriteTime(gFileList(gFileIndex)).ToShortDateString
                    Pic.FileDate = FileDate1
                    ' Stored as the record's search text.
                    Pic.SearchText = bObj.TextInFile

                    If CBObj.AddPictureRecord(Pic, ByteArray) Then
                        LogObj.LogProgress("    record added")
                    Else
                        LogObj.LogProgress("********  Could not add this record! ****************")
                        LogObj.HandleError(False, "AddPictureRecord failed on '" + gFileList(gFileIndex) + "'", "BitmapCreated_CallBack")
                    End If
                End If
            ElseIf bObj.GalriNexMayHaveCrashed Or GalriNexMayHaveCrashed Then
                ' No need to reset the galrinex engine, we do it in the GetBitmap routine.
                ' No bitmap, log this as a failure and continue
                LogObj.LogProgress("Logging as bad: " + gFileList(gFileIndex) + " and continuing...")
                Dim BadIndex As Integer
                BadIndex = UBound(BadFilesList) + 1
                ReDim Preserve BadFilesList(BadIndex)
                BadFilesList(BadIndex).FileName = LCase(gFileList(gFileIndex))
                If bObj.GalriNexMayHaveCrashed Then
                    BadFilesList(BadIndex).ErrorStr = "Problem rendering File"
                Else
                    BadFilesList(BadIndex).ErrorStr = "Timed Out"
                End If
                ' OpenNewChannel moves the old channel to DeadChannels. On success the loop
                ' continues; on failure the database is closed and the run stops with a message
                ' box.
                If OpenNewChannel() Then
                    AddNextFile()
                    Exit Sub
                Else
                    MsgBoxA("Cannot Continue: could not open another channel!")
                    CBObj.CloseDatabase()
                    Exit Sub
                End If
            End If
            ' Also reached when there was no bitmap and neither flag was set; the file is then
            ' skipped without being recorded as bad.
            GalriNexMayHaveCrashed = False
            AddNextFile()

        Catch ex As Exception
            LogObj.HandleError(True, ex, "BitmapCreated_CallBack")
        End Try
    End Sub

    ''' <summary>
    ''' Ends a run that could not start or continue. It re-enables the form's controls and clears
    ''' CatalogInProgress. In silent mode it also posts TASK_OUT_ABORTED with the current
    ''' CatalogIndex, then goes on to the next queued task or exits.
    ''' </summary>
    Public Sub AbortingProcess()
        Try
            frmMain.btnAdd.Enabled = True
            frmMain.btnCatalogNow.Enabled = True
            frmMain.optIncremental.Enabled = True
            frmMain.optRebuildAll.Enabled = True
            frmMain.listView1.Enabled = True

            CatalogInProgress = False

            If InSilentMode Then
                If GalriNexHwnd <> IntPtr.Zero Then
                    LogObj.LogProgress(vbNewLine + "PostMessage: Aborted" + vbNewLine)
                    PostMessage(GalriNexHwnd, MSG_TYPE.TASK_OUT_ABORTED, New IntPtr(CatalogIndex), IntPtr.Zero)
                End If
                CheckForAnotherTask()
            End If

        Catch ex As Exception
            LogObj.HandleError(True, ex, "AbortingProcess")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the current catalog files with the backup set named by gBackupDBName, so
    ''' MakeBackups must have run in this process first. The current files are deleted first because
    ''' File.Copy without overwrite throws when the target exists. A missing backup file throws at
    ''' that copy, and the error is logged.
    ''' </summary>
    Private Sub ReinstateBackupCopy()
        Try
            Dim sDBFileName As String
            sDBFileName = gCurDBFolder + gCurDBName + ".dbf"
            If IO.File.Exists(sDBFileName) Then
                IO.File.Delete(sDBFileName)
            End If
            sDBFileName = gCurDBFolder + gCurDBName + ".dbt"
            If IO.File.Exists(sDBFileName) Then
                IO.File.Delete(sDBFileName)
            End If
            sDBFileName = gCurDBFolder + gCurDBName + ".mdx"
            If IO.File.Exists(sDBFileName) Then
                IO.File.Delete(sDBFileName)
            End If

            IO.File.Copy(gCurDBFolder + "backup\" + gBackupDBName + ".dbf", gCurDBFolder + gCurDBName + ".dbf")
            IO.File.Copy(gCurDBFolder + "backup\" + gBackupDBName + ".dbt", gCurDBFolder + gCurDBName + ".dbt")
            IO.File.Copy(gCurDBFolder + "backup\" + gBackupDBName + ".mdx", gCurDBFolder + gCurDBName + ".mdx")

            frmMain.lblStatus.Text = "Reinstated Backup"
            LogObj.LogProgress("Reinstated Backup")
        Catch ex As Exception
            LogObj.HandleError(True, ex, "ReinstateBackupCopy")
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the engine and the database for a run, then starts the file loop. It reads the
    ''' background color and bitmap size from the form's combos and applies them to the current
    ''' channel. It then backs up or creates the database folder, creates the database if missing
    ''' and opens it. Finally it tells the host the message window handle and lets AddNextFile
    ''' render the first file.
    ''' </summary>
    Private Sub AddFilesToDB()
        Dim ex As Exception

        Try
            ' The combo's Tag holds the palette byte, which also goes into every picture and
            ' folder record of this run.
            PictureBackgroundColor = CType(CType(frmMain.cboBackgroundColor.SelectedItem, DevComponents.Editors.ComboItem).Tag, Byte)
            ' The flag is the palette index the background combo holds: 0 black, 7 white, 8 gray.
            If PictureBackgroundColor = 8 Then
                ' Gray
                SetFLConfig(Channel, 2, 8, "")
            ElseIf PictureBackgroundColor = 0 Then
                ' Black
                SetFLConfig(Channel, 2, 0, "")
            Else
                ' We default to White for anything else, just in case.
                SetFLConfig(Channel, 2, 7, "")
            End If

            ' The engine window is sized to the chosen bitmap, so each render comes out at that
            ' size. BitmapSize is also stored with each record and folder.
            BitmapSize = CType(CType(frmMain.cboBitmapSize.SelectedItem, DevComponents.Editors.ComboItem).Tag, Size)
            DwgWindowSize(Channel, 0, 0, BitmapSize.Width, BitmapSize.Height)

            LogObj.LogProgress("in AddFilesToDB")

            ' An existing folder goes through MakeBackups, which may delete the current database
            ' for a full rebuild; that is why the .dbf is tested again below.
            If IO.Directory.Exists(gCurDBFolder) Then
                MakeBackups()
                LogObj.LogProgress("after MakeBackups")
            Else
                IO.Directory.CreateDirectory(gCurDBFolder)
                LogObj.LogProgress("Created Folder: " + gCurDBFolder)
            End If
        Catch ex
            LogObj.HandleError(True, ex, "Cannot create database folder!", "AddFilesToDB")
            AbortingProcess()
            Exit Sub
        End Try

        ' Creates an empty database on first use, or after a rebuild deleted the old one.
        If Not IO.File.Exists(gCurDBFolder + gCurDBName + ".dbf") Then
            If CBObj.CreatePictureDatabase(gCurDBFolder, gCurDBName) Then
                LogObj.LogProgress("Created Catalog Database!")
            Else
                LogObj.HandleError(True, "Could not create the Catalog Database!", "AddFilesToDB")
                AbortingProcess()
                Exit Sub
            End If
        End If

        If Not IO.File.Exists(gCurDBFolder + gCurDBName + ".dbf") Then
            LogObj.HandleError(True, "Could not create the Catalog Database!", "AddFilesToDB")
            AbortingProcess()
            Exit Sub
        End If

        ' AddNextFile increments before use, so the loop starts at slot 1.
        gFileIndex = 0
        If CBObj.OpenPictureDatabase(gCurDBFolder, gCurDBName, PictureClass.Access.None) Then
            LogObj.LogProgress("Opened Catalog Database!")
            If InSilentMode Then
                ' Notify GalriNex that we are beginning the task, also send a message window handle.
                If GalriNexHwnd <> IntPtr.Zero Then
                    LogObj.LogProgress(vbNewLine + "PostMessage: Window handle: " + MsgWindow.Handle.ToString + ", CatalogIndex: " + CatalogIndex.ToString + vbNewLine)
                    ' The host gets CatalogIndex in wParam and the message window handle in
                    ' lParam, so it can post its IN messages to this process.
                    PostMessage(GalriNexHwnd, MSG_TYPE.Task_OUT_Window_Handle, New IntPtr(CatalogIndex), MsgWindow.Handle)
                End If
            End If
            AddNextFile()
        Else
            LogObj.HandleError(True, "Could not open the Catalog Database!", "AddFilesToDB")
            frmMain.lblStatus.Text = "Task Failed"
            AbortingProcess()
        End If
    End Sub

    ''' <summary>
    ''' Trims the Backup folder before a new backup is added. When two or more .dbf backups exist,
    ''' the .dbf, .dbt and .mdx files are deleted for every set named by a row of dt except the last
    ''' row, so one set remains. FileDate is the primary key, so two backups with the same write
    ''' time raise a constraint error while rows are added; the catch logs it and nothing is
    ''' deleted.
    ''' </summary>
    Private Sub RemoveOldBackups()
        Dim filelist(0) As String

        If IO.Directory.Exists(gCurDBFolder + "Backup") Then
            LogObj.LogProgress("in RemoveOldBackups")
            Try
                filelist = IO.Directory.GetFiles(gCurDBFolder + "Backup\", "*.dbf")
                If filelist.Length > 1 Then
                    Dim DataRow As System.Data.DataRow

                    Dim filedata As String
                    Dim dt As New Data.DataTable()
                    dt.Columns.Add("FileName", Type.GetType("System.String"))
                    dt.Columns.Add("FileDate", Type.GetType("System.DateTime"))


                    Dim sortColumn1(0) As System.Data.DataColumn
                    sortColumn1(0) = dt.Columns("FileDate")
                    dt.PrimaryKey = sortColumn1

                    For Each filedata In filelist
                        DataRow = dt.NewRow()
                        DataRow("FileName") = IO.Path.GetFileName(filedata)
                        DataRow("FileDate") = IO.File.GetLastWriteTime(filedata)
                        dt.Rows.Add(DataRow)
                    Next

                    Dim i As Integer
                    Dim fName As String
                    For i = 0 To dt.Rows.Count - 2
                        fName = IO.Path.GetFileNameWithoutExtension(dt.Rows(i)("FileName").ToString)
                        If IO.File.Exists(gCurDBFolder + "Backup\" + fName + ".dbf") Then
                            IO.File.Delete(gCurDBFolder + "Backup\" + fName + ".dbf")
                        End If
                        If IO.File.Exists(gCurDBFolder + "Backup\" + fName + ".dbt") Then
                            IO.File.Delete(gCurDBFolder + "Backup\" + fName + ".dbt")
                        End If
                        If IO.File.Exists(gCurDBFolder + "Backup\" + fName + ".mdx") Then
                            IO.File.Delete(gCurDBFolder + "Backup\" + fName + ".mdx")
                        End If
                    Next
                End If
            Catch ex As Exception
                LogObj.HandleError(True, ex, "Cannot remove old backup copies!", "RemoveOldBackups")
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Runs its body once per process. It makes sure the Backup folder exists, trims old backups,
    ''' and copies the current .dbf, .dbt and .mdx under a new name. On a full rebuild it then
    ''' deletes the current files so AddFilesToDB creates a new database. Later runs in the same
    ''' process, such as queued tasks, skip all of this once it has succeeded.
    ''' </summary>
    Private Sub MakeBackups()
        Dim FilesAreMissing As Boolean
        LogObj.LogProgress("in MakeBackups - BackupHasBeenPerformed: " + BackupHasBeenPerformed.ToString)

        If BackupHasBeenPerformed = False Then
            Try
                If Not IO.Directory.Exists(gCurDBFolder + "Backup") Then
                    IO.Directory.CreateDirectory(gCurDBFolder + "Backup")
                End If
            Catch ex As Exception
                LogObj.HandleError(True, ex, "Cannot create backup folder!", "MakeBackups")
                AbortingProcess()
                Exit Sub
            End Try

            RemoveOldBackups()

            FilesAreMissing = False
            ' With the .dbf present, lacking either the .dbt or the .mdx sets FilesAreMissing; for
            ' example, a .dbf and .dbt without an .mdx. Without a .dbf, it is set only when both
            ' the .dbt and the .mdx exist.
            If (IO.File.Exists(gCurDBFolder + gCurDBName + ".dbf")) Then
                If Not IO.File.Exists(gCurDBFolder + gCurDBName + ".dbt") Then
                    FilesAreMissing = True
                End If
                If Not IO.File.Exists(gCurDBFolder + gCurDBName + ".mdx") Then
                    FilesAreMissing = True
                End If
            ElseIf IO.File.Exists(gCurDBFolder + gCurDBName + ".dbt") Then
                If IO.File.Exists(gCurDBFolder + gCurDBName + ".dbf") Then
                    FilesAreMissing = True
                End If
                If IO.File.Exists(gCurDBFolder + gCurDBName + ".mdx") Then
                    FilesAreMissing = True
                End If
            ElseIf IO.File.Exists(gCurDBFolder + gCurDBName + ".mdx") Then
                If IO.File.Exists(gCurDBFolder + gCurDBName + ".dbf") Then
                    FilesAreMissing = True
                End If
                If IO.File.Exists(gCurDBFolder + gCurDBName + ".dbt") Then
                    FilesAreMissing = True
                End If
            End If

            LogObj.LogProgress("FilesAreMissing: " + FilesAreMissing.ToString)

            Try
                ' An incomplete set is not backed up; it is deleted below so that a fresh database
                ' replaces it.
                If Not FilesAreMissing Then
                    gBackupDBName = GetBackupFileName()
                    LogObj.LogProgress("gBackupDBName: " + gBackupDBName)
                    If IO.File.Exists(gCurDBFolder + gCurDBName + ".dbf") Then
                        IO.File.Copy(gCurDBFolder + gCurDBName + ".dbf", gCurDBFolder + "Backup\" + gBackupDBName + ".dbf")
                    End If

                    If IO.File.Exists(gCurDBFolder + gCurDBName + ".dbt") Then
                        IO.File.Copy(gCurDBFolder + gCurDBName + ".dbt", gCurDBFolder + "Backup\" + gBackupDBName + ".dbt")
                    End If
                    If IO.File.Exists(gCurDBFolder + gCurDBName + ".mdx") Then
                        IO.File.Copy(gCurDBFolder + gCurDBName + ".mdx", gCurDBFolder + "Backup\" + gBackupDBName + ".mdx")
                    End If
                End If

                ' A full rebuild also removes the current files after they have been copied, so
                ' every file is rendered again.
                If FilesAreMissing Or Not IncrementalCatalog Then
                    If IO.File.Exists(gCurDBFolder + gCurDBName + ".dbf") Then
                        IO.File.Delete(gCurDBFolder + gCurDBName + ".dbf")
                    End If
                    If IO.File.Exists(gCurDBFolder + gCurDBName + ".dbt") Then
                        IO.File.Delete(gCurDBFolder + gCurDBName + ".dbt")
                    End If
                    If IO.File.Exists(gCurDBFolder + gCurDBName + ".mdx") Then
                        IO.File.Delete(gCurDBFolder + gCurDBName + ".mdx")
                    End If
                End If
                ' Set only when the copy and delete steps finish; a failure leaves it False.
                BackupHasBeenPerformed = True
            Catch ex As Exception
                LogObj.HandleError(True, ex, "Cannot make backup copies!", "MakeBackups")
                AbortingProcess()
                Exit Sub
            End Try
        End If


    End Sub

    Private Function GetBackupFileName() As String
        Dim basename As String
        Dim hexStr As String
        Dim FileName As String
        ' Ticks change between attempts, so the loop ends with a name no existing backup .dbf
        ' uses, of the form NorveVia-<hex ticks>.
        Do
            hexStr = Hex(Now.Ticks)
            basename = gCurDBName + "-" + hexStr
            FileName = gCurDBFolder + "backup\" + basename + ".dbf"
        Loop Until Not IO.File.Exists(FileName)
        Return basename
    End Function

    ''' <summary>
    ''' Advances the file loop by one step. It handles a pending kill and finishes when the list is
    ''' done. Otherwise it scans forward for the next file that needs rendering and starts a worker
    ''' thread for it. At most one thread is started per call, and the next call comes from
    ''' BitmapCreated_CallBack when that thread's message arrives.
    ''' </summary>
    Private Sub AddNextFile()
        Dim i As Integer
        Dim PercentComplete As Single
        Try
            ' Incremented before use, so callers only call this after finishing a file.
            gFileIndex += 1
            LogObj.LogProgress(vbNewLine + "In AddNextFile - NeedToClose: " + NeedToClose.ToString + ", gFileIndex: " + gFileIndex.ToString)
            ' Each step also retries closing dead channels.
            CloseDeadChannels()
            ' Set by a kill message for the current task. The file just handled becomes the last
            ' one, and no completed message is posted before moving on.
            If NeedToClose Then
                frmMain.lblStatus.Text = "Preparing to close..."
                CBObj.CloseDatabase()
                CheckForAnotherTask()
                Exit Sub
            End If

            If gFileIndex > UBound(gFileList) Then
                ' Time to finish up
                LogObj.LogProgress("gFileIndex > UBound(gFileList)")
                Finish()
                Exit Sub
            End If

            Dim FileDate As String
            Dim percentage As Integer
            Dim JJ As Integer
            Dim AddThisFile As Boolean
            ' gFileIndex is advanced in step with JJ for every skipped file, so it equals JJ when
            ' a thread starts. For example, starting from 3 with files 3 and 4 skipped, gFileIndex
            ' reaches 5 and the thread for file 5 is started with index 5, matching the wParam of
            ' its completion message.
            For JJ = gFileIndex To UBound(gFileList)
                AddThisFile = True
                ' Check for bad file
                For i = 1 To UBound(BadFilesList)
                    If LCase(gFileList(JJ)) = BadFilesList(i).FileName Then
                        AddThisFile = False
                        LogObj.LogProgress("skipping bad file: " + gFileList(JJ))
                        Exit For
                    End If
                Next

                ' On incremental runs, a file is skipped when BitmapIsCurrent accepts its name,
                ' folder, short date string, bitmap size and background color against the stored
                ' record.
                If IncrementalCatalog Then
                    FileDate = IO.File.GetLastWriteTime(gFileList(JJ)).ToShortDateString
                    ' Check the date of this file against the current record.
                    If CBObj.BitmapIsCurrent(IO.Path.GetFileName(gFileList(JJ)), IO.Path.GetDirectoryName(gFileList(JJ)), FileDate, BitmapSize, PictureBackgroundColor) Then
                        LogObj.LogProgress("Indx: " + gFileIndex.ToString + ", No need to add - date is good: " + gFileList(JJ))
                        AddThisFile = False
                    End If
                End If

                ' Excluded extensions and unsupported types are tested only for files still in the
                ' running.
                If AddThisFile Then AddThisFile = FLCanHandleThisFile(gFileList(JJ))

                If AddThisFile Then
                    If InSilentMode Then
                        ' GalriNex wants updates
                        If GalriNexHwnd <> IntPtr.Zero Then
                            ' Progress is the position reached over files found. For example,
                            ' gFileIndex 5 of 20 gives 0.25, which is 25 percent.
                            ' UBound(gFileList) is at least 1 here.
                            PercentComplete = Convert.ToSingle(gFileIndex / UBound(gFileList))
                            LogObj.LogProgress("gFileIndex: " + gFileIndex.ToString + ", UBound(gFileList): " + UBound(gFileList).ToString + ", sPercentage: " + PercentComplete.ToString)
                            percentage = CInt(PercentComplete * CSng(100))
                            LogObj.LogProgress("PostMessage: Percentage: " + percentage.ToString)
                            PostMessage(GalriNexHwnd, MSG_TYPE.TASK_OUT_UPDATE, New IntPtr(CatalogIndex), New IntPtr(percentage))
                        End If
                    End If

                    frmMain.lblStatus.Text = "Adding: " + gFileList(JJ)
                    Application.DoEvents()
                    LogObj.LogProgress("    Adding: " + gFileList(JJ))
                    ' The thread gets the message window handle to post Task_IN_Completed or
                    ' Task_IN_Failed with index JJ, along with the current channel, the path and
                    ' the thread log file.
                    bObj = New FLBitmapThreadClass(MsgWindow.Handle, Channel, gFileList(JJ), JJ, ThreadLogFile)
                    If IsDebug Then bObj.IsDebug = True
                    ReDim Preserve bThread(UBound(bThread) + 1)
                    bThread(UBound(bThread)) = New System.Threading.Thread(AddressOf bObj.GetBitmap)
                    bThread(UBound(bThread)).Name = JJ.ToString
                    bThread(UBound(bThread)).Start()
                    MinutesWaited = 0

                    ' Starts a 1 minute timer
                    frmMain.Timer1.Interval = 60000
                    frmMain.Timer1.Enabled = True
                    LogObj.LogProgress("    Thread Started")
                    ' Returns with the thread running, and the UI thread goes back to its message
                    ' loop.
                    Exit Sub
                Else
                    gFileIndex += 1
                End If
            Next

            ' At this point we have run out of files to process.
            If gFileIndex > UBound(gFileList) Then
                Finish()
            End If

        Catch ex As Exception
            LogObj.HandleError(True, ex, "", "AddNextFile, gFileIndex: " + gFileIndex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for a local folder. It adds a trailing backslash and splits FilterStr into
    ''' lowercase extension filters, e.g. ".DWG,.pdf" becomes ".dwg" and ".pdf". ".*" as the first
    ''' filter takes every file.
    ''' </summary>
    Private Sub GetListOfFilesAndFolders(ByVal Folder As String, ByVal FilterStr As String, ByVal IncludeSubFolders As Boolean)
        Try
            If Not Folder.EndsWith("\") Then Folder += "\"

            FilterStr = LCase(FilterStr)
            Dim filters() As String = FilterStr.Split(","c)

            GetFilesFromThisFolder(Folder, filters, IncludeSubFolders)

        Catch ex As Exception
            LogObj.HandleError(True, ex, "GetListOfFilesAndFolders")
        End Try
    End Sub

    ''' <summary>
    ''' Appends matching files in ThisFolder to gFileList. When IncludeSubFolders is set, it also
    ''' adds each subfolder to gFolderList and walks into it. ThisFolder must end with a backslash,
    ''' because names are joined to it directly.
    ''' </summary>
    Private Sub GetFilesFromThisFolder(ByVal ThisFolder As String, ByVal FilterList() As String, ByVal IncludeSubFolders As Boolean)
        Dim FileName As String

        Dim FilepathStr As String
        Dim CurFileExtension As String
        Dim FolderList(0) As String
        Dim i As Integer

        Try
            If IncludeSubFolders Then
                ' When subfolders are wanted, Dir is asked for directories too. It then returns
                ' both files and folders, and the attribute test below separates them.
                FileName = Dir(ThisFolder, FileAttribute.Directory)
            Else
                FileName = Dir(ThisFolder, FileAttribute.Normal)
            End If

            Do While FileName <> ""
                FilepathStr = ""
                If IncludeSubFolders Then
                    ' Want to add folders to list
                    If (IO.File.GetAttributes(ThisFolder + FileName) And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
                        If (FileName <> ".") And (FileName <> "..") Then
                            ReDim Preserve FolderList(UBound(FolderList) + 1)
                            FolderList(UBound(FolderList)) = FileName
                        End If
                        ' A folder name is blanked so it is not also added as a file.
                        FileName = ""
                    End If
                End If

                If FileName <> "" Then

                    If FilterList(0) = ".*" Then
                        FilepathStr = ThisFolder + FileName
                    Else
                        For i = 0 To UBound(FilterList)
                            CurFileExtension = LCase(IO.Path.GetExtension(FileName))
                            If CurFileExtension = FilterList(i) Then
                                FilepathStr = ThisFolder + FileName
                                Exit For
                            End If
                        Next i
                    End If
                    If FilepathStr <> "" Then
                        ReDim Preserve gFileList(UBound(gFileList) + 1)
                        gFileList(UBound(gFileList)) = FilepathStr
                    End If
                End If
                ' Dir with no argument returns the next match of the last pattern, and "" when
                ' none remain.
                FileName = Dir()
            Loop

            ' Subfolders are walked only after this folder's Dir loop has ended, because a nested
            ' Dir call starts a new search and the outer loop would lose its place.
            If UBound(FolderList) > 0 Then
                For i = 1 To UBound(FolderList)
                    ReDim Preserve gFolderList(UBound(gFolderList) + 1)
                    gFolderList(UBound(gFolderList)).Folder = ThisFolder + FolderList(i)
                    ' Discovered subfolders are stored not Listed and not Selected, so Finish
                    ' writes them with Settings 1 and the list never shows them.
                    gFolderList(UBound(gFolderList)).IncludeSubFolders = True
                    gFolderList(UBound(gFolderList)).Listed = False
                    gFolderList(UBound(gFolderList)).Selected = False
                    GetFilesFromThisFolder(ThisFolder + FolderList(i) + "\", FilterList, True)
                Next
            End If
        Catch ex As Exception
            LogObj.HandleError(True, ex, "GetFilesFromThisFolder")
        End Try
    End Sub

    Private Sub GetListOfFilesAndFoldersFromFTP(ByVal Folder As String, ByVal FilterStr As String, ByVal IncludeSubFolders As Boolean)
        Try
            If ftpObj Is Nothing Then ftpObj = New FTPClass()
            ' Add a trailing / if needed
            If Not Folder.EndsWith("/") Then Folder += "/"
            ' Server and login come from the folder: ftp://[user[:password]@]host/path, anonymous
            ' without a user.
            Dim FolderUri As New Uri(Folder)
            FTPUrlStr = FolderUri.Host
            FTPUserName = Uri.UnescapeDataString(FolderUri.UserInfo.Split(":"c)(0))
            ' Mid starts two characters past the user name, just after the colon; with no colon
            ' the result is empty.
            FTPPassword = Uri.UnescapeDataString(Mid(FolderUri.UserInfo, Len(FolderUri.UserInfo.Split(":"c)(0)) + 2))

            FilterStr = LCase(FilterStr)
            Dim filters() As String = FilterStr.Split(","c)

            ' A failed connection adds nothing and is not reported.
            If ftpObj.Connect(FTPUrlStr, FTPUserName, FTPPassword, "") Then
                GetFilesFromThisFTPFolder(Folder, filters, IncludeSubFolders)
            End If

        Catch ex As Exception
            LogObj.HandleError(True, ex, "GetListOfFilesAndFoldersFromFTP")
        End Try
    End Sub

    ''' <summary>
    ''' Lists one FTP folder through FindFirstFile and FindNextFile, appending matching files as
    ''' full URLs to gFileList and collecting subfolders. It then closes the connection and
    ''' reconnects for each subfolder before walking into it.
    ''' </summary>
    Private Sub GetFilesFromThisFTPFolder(ByVal ThisFolder As String, ByVal FilterList() As String, ByVal IncludeSubFolders As Boolean)
        Dim FileName As String

        Dim FilepathStr As String = ""
        Dim CurFileExtension As String
        Dim FolderList(0) As String
        Dim i As Integer

        Try
            If ThisFolder <> "" Then ftpObj.CurrentDirectory = Uri.UnescapeDataString(New Uri(ThisFolder).AbsolutePath)
            FolderList = New String(0) {}

            FileName = ""
            Dim FoundFile As Boolean
            Dim dwFileAttributes As Integer
            FoundFile = ftpObj.FindFirstFile(FileName, dwFileAttributes, "")
            Do While FoundFile
                If FileName <> "" Then
                    ' Only the attribute values 128, handled as a file, and 16, handled as a
                    ' folder, are acted on; any other value is skipped.
                    If dwFileAttributes = 128 Then
                        ' Its a file
                        If FilterList(0) = ".*" Then
                            FilepathStr = ThisFolder + FileName
                        Else
                            For i = 0 To UBound(FilterList)
                                CurFileExtension = LCase(IO.Path.GetExtension(FileName))
                                If CurFileExtension = FilterList(i) Then
                                    FilepathStr = ThisFolder + FileName
                                    Exit For
                                End If
                            Next i
                        End If
                        If FilepathStr <> "" Then
                            ReDim Preserve gFileList(UBound(gFileList) + 1)
                            gFileList(UBound(gFileList)) = FilepathStr
                        End If
                    ElseIf dwFileAttributes = 16 And IncludeSubFolders Then
                        ReDim Preserve FolderList(UBound(FolderList) + 1)
                        FolderList(UBound(FolderList)) = FileName
                    End If
                End If
                ' Keeps the form responsive during a long listing.
                Application.DoEvents()
                FoundFile = ftpObj.FindNextFile(FileName, dwFileAttributes)
            Loop

            ' The listing ends the session, so each subfolder below needs its own Connect with the
            ' saved host and login.
            ftpObj.CloseConnection()

            Dim NewFolder As String

            If UBound(FolderList) > 0 Then
                For i = 1 To UBound(FolderList)
                    ReDim Preserve gFolderList(UBound(gFolderList) + 1)
                    gFolderList(UBound(gFolderList)).Folder = ThisFolder + FolderList(i)
                    gFolderList(UBound(gFolderList)).IncludeSubFolders = True
                    gFolderList(UBound(gFolderList)).Listed = False
                    gFolderList(UBound(gFolderList)).Selected = False
                    If Not ThisFolder.EndsWith("/") Then
                        NewFolder = ThisFolder + "/" + FolderList(i) + "/"
                    Else
                        NewFolder = ThisFolder + FolderList(i) + "/"
                    End If
                    If ftpObj.Connect(FTPUrlStr, FTPUserName, FTPPassword, "") Then
                        GetFilesFromThisFTPFolder(NewFolder, FilterList, IncludeSubFolders)
                    End If
                Next
            End If
        Catch ex As Exception
            LogObj.HandleError(True, ex, "GetFilesFromThisFTPFolder")
        End Try
    End Sub

    ''' <summary>
    ''' Ends a run after the last file. It writes folder records for every walked folder and every
    ''' listed folder, and closes the database and the engine channel. It then reports bad files and
    ''' either tells the host and moves to the next task, or shows completion in the form.
    ''' </summary>
    Private Sub Finish()
        Dim cSettings As Integer
        Dim i As Integer
        Dim FolderInfo As PictureClass.FolderInfo

        Try
            LogObj.LogProgress("In Finish, Time: " + Now.ToShortDateString + " " + Now.ToShortTimeString)
            If Not InSilentMode Then
                LogObj.LogProgress("ResetFolderStatus")
                CBObj.ResetFolderStatus()
            End If

            ' Settings for each walked folder: a selected top-level folder that includes
            ' subfolders gets 1 + 2 + 4 = 7, and a discovered subfolder gets 1.
            For i = 1 To UBound(gFolderList)
                cSettings = 0
                LogObj.LogProgress("gFolderList: " + gFolderList(i).Folder)
                If gFolderList(i).IncludeSubFolders Then
                    LogObj.LogProgress("IncludeSubFolders: " + gFolderList(i).IncludeSubFolders.ToString)
                    cSettings = FOLDER_SETTINGS.IncludeSubFolders
                End If
                If gFolderList(i).Listed Then
                    LogObj.LogProgress("Listed: " + gFolderList(i).Listed.ToString)
                    cSettings += FOLDER_SETTINGS.IsListed
                End If
                If gFolderList(i).Selected Then
                    LogObj.LogProgress("Selected: " + gFolderList(i).Selected.ToString)
                    cSettings += FOLDER_SETTINGS.IsSelected
                End If
                LogObj.LogProgress("gFolderList settings: " + cSettings.ToString)
                ' FolderInfo is reused for every record, with all four fields set on each pass.
                FolderInfo.Folder = gFolderList(i).Folder
                FolderInfo.Settings = cSettings
                FolderInfo.BitmapSize = BitmapSize
                FolderInfo.BitmapColor = PictureBackgroundColor
                If CBObj.AddFolderRecord(FolderInfo) Then
                    LogObj.LogProgress("Folder record added")
                Else
                    LogObj.LogProgress("ERROR - Folder could not be added.")
                End If

            Next

            ' Every FolderItems entry that is not Removed is written with IsListed, selected or
            ' not, so the whole list comes back on the next read of the catalog. Its row's date
            ' column is set to today.
            For i = 1 To UBound(FolderItems)
                cSettings = 0
                If Not FolderItems(i).Removed Then
                    LogObj.LogProgress("FolderItems: " + FolderItems(i).Folder)
                    If FolderItems(i).IncludeSubFolders Then
                        LogObj.LogProgress("IncludeSubFolders: " + FolderItems(i).IncludeSubFolders.ToString)
                        cSettings = FOLDER_SETTINGS.IncludeSubFolders
                    End If
                    cSettings += FOLDER_SETTINGS.IsListed
                    If FolderItems(i).Selected Then
                        LogObj.LogProgress("Selected: " + FolderItems(i).Selected.ToString)
                        cSettings += FOLDER_SETTINGS.IsSelected
                    End If
                    LogObj.LogProgress("FolderItems settings: " + cSettings.ToString)
                    FolderInfo.Folder = FolderItems(i).Folder
                    FolderInfo.Settings = cSettings
                    FolderInfo.BitmapSize = BitmapSize
                    FolderInfo.BitmapColor = PictureBackgroundColor
                    If CBObj.AddFolderRecord(FolderInfo) Then
                        LogObj.LogProgress("Folder record added")
                    Else
                        LogObj.LogProgress("ERROR - Folder could not be added.")
                    End If

                    ' Mark this folder as being catalogued
                    Dim j As Integer
                    ' Rows are matched by folder text without regard to case. Column 2 is the date
                    ' column that AddThisDirectoryToList adds.
                    For j = 0 To frmMain.listView1.Items.Count - 1
                        If LCase(frmMain.listView1.Items(j).Text) = LCase(FolderItems(i).Folder) Then
                            frmMain.listView1.Items(j).SubItems(2).Text = Date.Today.ToShortDateString
                            Exit For
                        End If
                    Next
                End If
            Next

            CBObj.CloseDatabase()

            CatalogInProgress = False

            ' Close the channel
            CloseDeadChannels()
            ' A channel is closed only when the engine reports it idle (status 1). Otherwise it is
            ' handed to DeadChannels and the dead-channel timer retries it. Channel becomes 0
            ' either way, so the next run opens a new one.
            If GetFLStatus(Channel, FL_CMD_CODE.channelok) = 1 Then
                ' Its not in a send command
                LogObj.LogProgress("Closing Cur Channel: " + Channel.ToString)
                CloseDwgWindow(Channel)
                Channel = 0
            Else
                LogObj.LogProgress("Could not close Cur Channel: " + Channel.ToString)
                ' Note: Is the folder updated on a dead channel ??
                ReDim Preserve DeadChannels(UBound(DeadChannels) + 1)
                DeadChannels(UBound(DeadChannels)) = Channel
                frmMain.tmrDeadChannel.Enabled = True
                Channel = 0
            End If

        Catch ex As Exception
            CatalogInProgress = False
            LogObj.HandleError(True, ex, "Finish")
        End Try

        Dim msg As String
        ' Reported even when the block above failed, as one non-fatal error listing each bad file
        ' and its reason.
        If BadFilesList.Length > 1 Then
            msg = "Files GalriNex could not handle: " + vbNewLine
            For i = 1 To UBound(BadFilesList)
                msg += "    " + BadFilesList(i).FileName + ", Failure: " + BadFilesList(i).ErrorStr + vbNewLine
            Next
            LogObj.HandleError(False, msg, "Finish")
        End If

        LogObj.LogProgress("LargestBitmap: " + LargestBitmap.ToString)
        ' In silent mode the host gets TASK_OUT_COMPETED with CatalogIndex, and then the next
        ' queued task starts or the process exits.
        If InSilentMode Then
            If GalriNexHwnd <> IntPtr.Zero Then
                LogObj.LogProgress(vbNewLine + "PostMessage: Completed - Task : " + TaskIndex.ToString + vbNewLine)
                PostMessage(GalriNexHwnd, MSG_TYPE.TASK_OUT_COMPETED, New IntPtr(CatalogIndex), IntPtr.Zero)
            End If
            CheckForAnotherTask()
        Else
            frmMain.lblStatus.Text = "Task Completed"
            MsgBoxA("Catalog Completed.", MsgBoxStyle.OkOnly)
            frmMain.btnAdd.Enabled = True
            frmMain.btnCatalogNow.Enabled = True
            frmMain.optIncremental.Enabled = True
            frmMain.optRebuildAll.Enabled = True
            frmMain.listView1.Enabled = True
            CatalogInProgress = False
        End If


    End Sub

    ''' <summary>
    ''' Appends a folder both to FolderItems, lowercased, and to the ListView. The row's Tag is the
    ''' new FolderItems index, which RemoveDirectoryFromList and EditDirectoryItem read back. The
    ''' columns are the folder, include-subfolders as a blue "True" or a red "False", and the
    ''' last-updated date.
    ''' </summary>
    Public Sub AddThisDirectoryToList(ByVal Folder As String, ByVal IncludeSubFolders As Boolean, ByVal Selected As Boolean, ByVal DateStr As String)
        Try
            ReDim Preserve FolderItems(UBound(FolderItems) + 1)
            FolderItems(UBound(FolderItems)).Folder = LCase(Folder)
            FolderItems(UBound(FolderItems)).IncludeSubFolders = IncludeSubFolders
            FolderItems(UBound(FolderItems)).Selected = Selected
            FolderItems(UBound(FolderItems)).LastUpdated = DateStr
            FolderItems(UBound(FolderItems)).Removed = False
            LogObj.LogProgress("AddThisDirectoryToList: " + FolderItems(UBound(FolderItems)).Folder)

            Dim item As ListViewItem
            item = New ListViewItem
            ' Needed so that each subitem keeps its own ForeColor.
            item.UseItemStyleForSubItems = False
            item.Checked = FolderItems(UBound(FolderItems)).Selected
            item.Text = FolderItems(UBound(FolderItems)).Folder
            item.Tag = UBound(FolderItems)
            If FolderItems(UBound(FolderItems)).IncludeSubFolders Then
                item.SubItems.Add("True").ForeColor = Color.Blue
            Else
                item.SubItems.Add("False").ForeColor = Color.Red
            End If

            frmMain.listView1.Items.Add(item)
            item.SubItems.Add(FolderItems(UBound(FolderItems)).LastUpdated)
            ' DefaultFolder follows the most recently added folder.
            DefaultFolder = FolderItems(UBound(FolderItems)).Folder
        Catch ex As Exception
            LogObj.HandleError(True, ex, "AddThisDirectoryToList")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a row for each FolderItems entry whose folder text does not already match a row
    ''' exactly. The new rows get the same layout and Tag as in AddThisDirectoryToList.
    ''' </summary>
    Private Sub FillListFromFolderArray()
        Dim FoundMatch As Boolean
        Dim i, j As Integer
        Try
            For i = 1 To UBound(FolderItems)
                FoundMatch = False
                For j = 0 To frmMain.listView1.Items.Count - 1
                    If frmMain.listView1.Items(j).Text = FolderItems(i).Folder Then
                        FoundMatch = True
                        Exit For
                    End If
                Next
                If Not FoundMatch Then
                    LogObj.LogProgress("FillListFromFolderArray: " + FolderItems(i).Folder)
                    Dim item As ListViewItem
                    item = New ListViewItem
                    item.UseItemStyleForSubItems = False
                    item.Checked = FolderItems(i).Selected
                    item.Text = FolderItems(i).Folder
                    item.Tag = i
                    If FolderItems(i).IncludeSubFolders Then
                        item.SubItems.Add("True").ForeColor = Color.Blue
                    Else
                        item.SubItems.Add("False").ForeColor = Color.Red
                    End If
                    item.SubItems.Add(FolderItems(i).LastUpdated)
                    frmMain.listView1.Items.Add(item)
                End If
            Next i
        Catch ex As Exception
            LogObj.HandleError(True, ex, "FillListFromFolderArray")
        End Try
    End Sub


    Public Sub RemoveDirectoryFromList()
        Try
            If frmMain.listView1.SelectedItems.Count > 0 Then
                Dim Index As Integer
                Index = CInt(frmMain.listView1.SelectedItems(0).Tag)
                ' The entry is flagged instead of removed so the Tag indexes of the other rows
                ' stay valid. CatalogNow and Finish skip flagged entries.
                FolderItems(Index).Removed = True
                frmMain.listView1.Items.Remove(frmMain.listView1.SelectedItems(0))
            End If
        Catch ex As Exception
            LogObj.HandleError(True, ex, "RemoveDirectoryFromList")
        End Try
    End Sub

    Public Sub AddDirectoryToList()
        Try
            Dim frm As ItemForm
            frm = New ItemForm
            frm.Text = "Add Folder"
            If frm.ShowDialog = DialogResult.OK Then
                AddThisDirectoryToList(frm.txtFolder.Text, frm.chkIncludeSubFolders.Checked, True, "")
                frm.Close()
            End If
        Catch ex As Exception
            LogObj.HandleError(True, ex, "AddDirectoryToList")
        End Try
    End Sub

    ''' <summary>
    ''' Edits the selected row's FolderItems entry in place through its Tag index, and refreshes the
    ''' folder text and the include-subfolders column. The folder is stored lowercased. Cancelling
    ''' the dialog changes nothing.
    ''' </summary>
    Public Sub EditDirectoryItem()
        Try
            If frmMain.listView1.SelectedItems.Count > 0 Then
                Dim Index As Integer
                Index = CInt(frmMain.listView1.SelectedItems(0).Tag)
                Dim frm As ItemForm
                frm = New ItemForm
                frm.Text = "Edit Folder"
                frm.txtFolder.Text = FolderItems(Index).Folder
                frm.chkIncludeSubFolders.Checked = FolderItems(Index).IncludeSubFolders
                If frm.ShowDialog = DialogResult.OK Then
                    FolderItems(Index).Folder = LCase(frm.txtFolder.Text)
                    FolderItems(Index).IncludeSubFolders = frm.chkIncludeSubFolders.Checked
                    frmMain.listView1.SelectedItems(0).Text = FolderItems(Index).Folder
                    If FolderItems(Index).IncludeSubFolders Then
                        frmMain.listView1.SelectedItems(0).SubItems(1).Text = "True"
                        frmMain.listView1.SelectedItems(0).SubItems(1).ForeColor = Color.Blue
                    Else
                        frmMain.listView1.SelectedItems(0).SubItems(1).Text = "False"
                        frmMain.listView1.SelectedItems(0).SubItems(1).ForeColor = Color.Red
                    End If
                    frm.Close()
                End If
            End If
        Catch ex As Exception
            LogObj.HandleError(True, ex, "EditDirectoryItem")
        End Try
    End Sub


    ''' <summary>
    ''' Decides whether a file is sent to the engine. False results from an excluded extension, a
    ''' result of -1 from IdentifyFileType (logged as a zero-length file), or one of the four listed
    ''' engine file types; any other type gives True. An exception is logged and also gives False.
    ''' </summary>
    Private Function FLCanHandleThisFile(ByVal FileName As String) As Boolean
        Dim FileType As Integer
        Dim i As Integer

        Try
            Dim UCExt As String
            ' Compared uppercased, the form in which GetUserSettings stores the list.
            UCExt = UCase(System.IO.Path.GetExtension(FileName))
            For i = 1 To UBound(ExcludedExtensions)
                If UCExt = ExcludedExtensions(i) Then
                    LogObj.LogProgress("*** Excluded Extension: " + UCExt + ", " + FileName)
                    Return False
                End If
            Next

            FileType = IdentifyFileType(FileName)
            Select Case FileType
                Case -1
                    LogObj.LogProgress("*** Zero length file - FileType: " + FileType.ToString + ", " + FileName)
                    Return False
                Case FL_FILE_TYPE.AUT_FLM_FILE, FL_FILE_TYPE.AUT_FLT_FILE, FL_FILE_TYPE.AUT_FLM_AB_HELP_FILE
                    LogObj.LogProgress("*** Not Supported - FileType: " + FileType.ToString + ", " + FileName)
                    Return False
                Case FL_FILE_TYPE.DWF_FILE
                    LogObj.LogProgress("*** Not Supported - FileType: " + FileType.ToString + ", " + FileName)
                    Return False
                Case Else
                    LogObj.LogProgress("    FileType: " + FileType.ToString + ", " + FileName)
                    Return True
            End Select
        Catch ex As Exception
            LogObj.HandleError(True, ex, "FLCanHandleThisFile")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The same extension test as the start of FLCanHandleThisFile, without logging. A file without
    ''' an extension gives "", which matches no entry.
    ''' </summary>
    Private Function ExtensionIsExcluded(ByVal FileName As String) As Boolean
        Dim i As Integer

        Dim ExtStr As String = IO.Path.GetExtension(FileName)
        If Not (ExtStr Is Nothing) Then
            ExtStr = UCase(ExtStr)
            For i = 1 To UBound(ExcludedExtensions)
                If ExtStr = ExcludedExtensions(i) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens a new engine window on frmMain.Panel1 at the bitmap size and configures it for
    ''' rendering. A channel still held is not closed here, because it may be busy; it is queued in
    ''' DeadChannels with the retry timer on. Returns False and leaves Channel at 0 when the engine
    ''' returns a number below 1 or a call throws.
    ''' </summary>
    Public Function OpenNewChannel() As Boolean
        Dim TempChannel As Integer

        Try
            If Channel > 0 Then
                ReDim Preserve DeadChannels(UBound(DeadChannels) + 1)
                DeadChannels(UBound(DeadChannels)) = Channel
                frmMain.tmrDeadChannel.Enabled = True
            End If

            TempChannel = StartGalriNex.OpenGalriNexWindow(frmMain.Panel1, 0, 0, BitmapSize.Width, BitmapSize.Height)
            LogObj.LogProgress("New Channel = " + TempChannel.ToString)
            OpenNewChannel = True

            If TempChannel < 1 Then
                Channel = 0
                OpenNewChannel = False
                Exit Function
            End If
            Channel = TempChannel
            ' The flag is the palette index the background combo holds: 0 black, 7 white, 8 gray.
            If PictureBackgroundColor = 8 Then
                ' Gray
                SetFLConfig(Channel, 2, 8, "")
            ElseIf PictureBackgroundColor = 0 Then
                ' Black
                SetFLConfig(Channel, 2, 0, "")
            Else
                ' White
                SetFLConfig(Channel, 2, 7, "")
            End If

            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cusflmaxbitmaps, 1, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cuslogo, 0, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cusicon, 1, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cusdragmode, 5, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cuscadpaneposition, 0, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.autV1white, 0, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cusPrintAutoOut, 0, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cusNWCautoOut, 0, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cusTwoScreen, 0, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cusHwLines, 0, "")   ' Hardware lines
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.cusV1layers, 0, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.phwcurycles, 1, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.oleback, 0, "")
            SetFLConfig(Channel, Declare_APIs.FL_CFG_CODE.curpprgrss, 0, "")

            ' Turn off caching so FL always reads the file from disk.
            SendFLCommand(Channel, Declare_APIs.FL_CMD_CODE.cachemode, 0)
            SendFLCommand(Channel, Declare_APIs.FL_CMD_CODE.cacherlse, 0)

            SetClickSettings(Channel, 0, 0, 0)
        Catch ex As Exception
            OpenNewChannel = False
            LogObj.HandleError(True, ex, "OpenNewChannel")
        End Try
    End Function

    ''' <summary>
    ''' Closes each dead channel that the engine reports idle and zeroes its slot, while busy ones
    ''' keep the timer running. The array is reset only when every slot is 0, and the timer is
    ''' switched off by the next call that finds it empty. For example, {0, 3, 5} with 3 idle and 5
    ''' busy becomes {0, 0, 5}. A later call that closes 5 resets it to {0}, and the call after that
    ''' disables the timer.
    ''' </summary>
    Public Sub CloseDeadChannels()
        Dim i As Integer
        Dim AllClosed As Boolean

        If UBound(DeadChannels) = 0 Then
            frmMain.tmrDeadChannel.Enabled = False
            Exit Sub
        End If

        For i = 1 To UBound(DeadChannels)
            If DeadChannels(i) > 0 Then
                LogObj.LogProgress("Checking OK to Close Channel: " + DeadChannels(i).ToString)
                If GetFLStatus(DeadChannels(i), FL_CMD_CODE.channelok) = 1 Then
                    ' Its not in a send command
                    LogObj.LogProgress("Closing Channel: " + DeadChannels(i).ToString)
                    CloseDwgWindow(DeadChannels(i))
                    DeadChannels(i) = 0
                Else
                    frmMain.tmrDeadChannel.Enabled = True
                End If

            End If
        Next

        AllClosed = True
        For i = 1 To UBound(DeadChannels)
            If DeadChannels(i) > 0 Then
                AllClosed = False
                Exit For
            End If
        Next
        If AllClosed Then ReDim DeadChannels(0)

    End Sub


    ''' <summary>
    ''' Encodes the bitmap as PNG in memory and returns the bytes. The stream is rewound because
    ''' Save leaves it positioned at the end. Returns Nothing when encoding fails.
    ''' </summary>
    Public Function BitmapToByteArray(ByVal ThisBitmap As Bitmap) As Byte()
        Dim ByteArray() As Byte
        Dim ms As New System.IO.MemoryStream
        ByteArray = Nothing

        Try
            ThisBitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            Dim br As New IO.BinaryReader(ms)
            ms.Seek(0, IO.SeekOrigin.Begin)
            ByteArray = br.ReadBytes(CInt(ms.Length))
            br.Close()
            ms.Close()
            Return ByteArray
        Catch ex As Exception
            LogObj.LogProgress("******* Could not create binary copy of bitmap *******")
            LogObj.HandleError(False, ex, "Could not create binary copy of bitmap", "BitmapToByteArray")
            Return ByteArray
        End Try
    End Function

    ''' <summary>
    ''' Reads the fixed record at the end of FLData.dll, beside the executable, into FLData. Returns
    ''' True only when the file exists and every read succeeds.
    ''' </summary>
    Public Function ReadFLData() As Boolean
        Dim strPath As String
        strPath = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        strPath = strPath + "\FLData.dll"
        If IO.File.Exists(strPath) Then
            Try
                Dim fs As System.IO.FileStream = IO.File.Open(strPath, IO.FileMode.Open, IO.FileAccess.Read)
                Dim FLDataOffset As Integer

                Dim br As New IO.BinaryReader(fs)

                ' The record is the last 4 * 39 = 156 bytes. A file shorter than that gives a
                ' negative position, which throws and returns False.
                FLDataOffset = CInt(fs.Length - 4 * 39)
                fs.Position = FLDataOffset
                FLData.NetworkCountType = br.ReadInt32()
                FLData.DemoSignature = br.ReadInt32()
                FLData.DemoExpireDate.Yr = br.ReadInt16()
                FLData.DemoExpireDate.Mon = br.ReadInt16()
                FLData.DemoExpireDate.Day = br.ReadInt16()
                FLData.DemoExpireDate.unused = br.ReadInt16()

                Dim Sig As String
                Sig = New String(br.ReadChars(24))
                ' The signature is cut at its first NUL. If the 24 characters contain no NUL,
                ' InStr gives 0, Left with a length of -1 throws, and the read returns False.
                FLData.Signature = Left(Sig, InStr(Sig, Chr(0)) - 1)
                FLData.SerialNumber = br.ReadInt32()
                FLData.NetUserCount = br.ReadInt32()
                ' 23 keys, at indexes 0 to 22.
                ReDim FLData.PermissionKeys(22)
                Dim i As Integer
                For i = 0 To 22
                    FLData.PermissionKeys(i) = br.ReadInt32()
                Next
                FLData.AllowME10 = br.ReadInt32()
                FLData.AllowINSO = br.ReadInt32()
                FLData.AllowDGN = br.ReadInt32()
                FLData.RedPermission = br.ReadInt16()
                FLData.LinkPermission = br.ReadInt16()

                br.Close()
                fs.Close()
                Return True
            Catch
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    Private Function IsFTPSite(ByVal Folder As String) As Boolean
        If LCase(Left(Folder, 3)) = "ftp" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every message box from this module carries the same title.
    ''' </summary>
    Public Sub MsgBoxA(ByVal Msg As String, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly)
        MsgBox(Msg, Buttons, "GalriNex Catalog")
    End Sub
End Module
