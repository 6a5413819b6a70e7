Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports Microsoft.Win32
Imports Ionic.Zip
Imports System.Security.Principal

''' <summary>
''' Holds the updater's shared state and runs it end to end: Main relaunches a temporary copy,
''' RunStandalone shows the main form, and PerformUpdate drives the update. The update steps are
''' site lookup, list retrieval, list parsing, version comparison, download and unzip, backup and
''' replacement. Most helpers report failure through a return value or HandleError rather than by
''' throwing, so callers check results instead of catching exceptions.
''' </summary>
Module Module1

    ''' <summary>
    ''' Base address for every file download; DownloadFiles requests DownloadWebSite &amp; Webdir
    ''' &amp; zip name. It is set either from the first single-field line of a text list or from the
    ''' maint/url node of an XML list.
    ''' </summary>
    Public DownloadWebSite As String
    Public InitialHTTPSite As String
    Public InitialPage As String
    ''' <summary>
    ''' Text from the INFO tag of the server's response page; PerformUpdate shows it in an
    ''' InformationForm after the update steps whenever it is not empty.
    ''' </summary>
    Public InfoText As String
    ''' <summary>
    ''' Target from the GOTO tag of the server's response page; PerformUpdate hands it to the shell
    ''' with the "open" verb, so whatever program is associated with it opens it.
    ''' </summary>
    Public GoToLocation As String
    ''' <summary>
    ''' Set True in RunStandalone before it is tested, and set True again when a revision list is
    ''' retrieved; RunStandalone only builds and shows the main form while it is True.
    ''' </summary>
    Public SubscriptionIsCurrent As Boolean
    ''' <summary>
    ''' Folder under FLPath where downloaded files are unzipped; ReplaceOriginalFiles copies from
    ''' here into ProgramDir and leaves any file it could not copy behind.
    ''' </summary>
    Public LocalDownloadDir As String
    Public LocalBackupDir As String
    Public ProgramDir As String
    ''' <summary>
    ''' Multi-line status box that PostStatus appends to; RunStandalone points it at the member
    ''' form's status text box before the main form runs.
    ''' </summary>
    Public StatusListObj As TextBoxX
    ''' <summary>
    ''' Single-line status label that PostStatus overwrites; it starts as the main form's label and
    ''' PerformUpdate switches it to the member form's label once the user agrees to update.
    ''' </summary>
    Public StatusObj As LabelItem
    Public ReportFile As String
    ''' <summary>
    ''' Short outcome text set by the revision-list functions when a request fails, chosen from the
    ''' server's error number.
    ''' </summary>
    Public StatusMsg As String
    ''' <summary>
    ''' Folder of the main application, taken from the FLPATH= argument; ParseCommandLine strips
    ''' quotes and always ends it with a backslash, so callers append file names directly. Empty
    ''' means the program was started without arguments.
    ''' </summary>
    Public FLPath As String
    ''' <summary>
    ''' Path of a local file given by the MPAGE= argument; PerformUpdate reads the revision list
    ''' from it instead of the server, and only when IsDebug is set.
    ''' </summary>
    Public TestMaintPage As String

    ''' <summary>
    ''' Gates all writes by DebugOutput; Main sets it True before the command line is read, and
    ''' DebugOutput turns it off if writing the log raises a SecurityException.
    ''' </summary>
    Public IsDebug As Boolean
    ''' <summary>
    ''' Chooses between replacing program files after download (True) and leaving the downloads in
    ''' the updates folder (False); it is loaded by GetSavedSettings and stored by SaveSettings as 1
    ''' or 0.
    ''' </summary>
    Public ReplaceFiles As Boolean
    Public FLData As FLDataClass
    ''' <summary>
    ''' Revision number written into the debug log header when DebugOutput clears the log.
    ''' </summary>
    Public DebugVersion As Integer
    Public AppTitle As String
    Public AppPath As String
    Public AppSettingsFolder As String
    ''' <summary>
    ''' Folder for both log files, ending with a backslash. An empty value makes HandleError return
    ''' without logging or showing anything.
    ''' </summary>
    Private LogFolder As String
    ''' <summary>
    ''' True when the write test passes in the program folder or the ADMIN argument was passed; the
    ''' network and distributed product types only show the updater UI when it is set.
    ''' </summary>
    Private IsAdmin As Boolean
    ''' <summary>
    ''' Guard that makes CloseAndRemoveMe act only on its first call, because several failure paths
    ''' can call it during the same run.
    ''' </summary>
    Private AlreadyClosed As Boolean
    Public flUser As FLUserClass   'hold the user's config for this version
    Public FLVersion As Integer
    Public gVars As GLOBAL_VARS
    ''' <summary>
    ''' One entry of the update list. Slot 0 of every list array is left empty and real entries
    ''' start at index 1, which is why callers loop from 1 and test UBound &gt; 0 for "has entries".
    ''' </summary>
    Public Structure FILE_LIST
        Public FileName As String
        ''' <summary>
        ''' Server date of the file; DownloadFiles skips the download when an existing update copy
        ''' is within 4 hours of it. Entries parsed from XML keep the default Date value.
        ''' </summary>
        Public FileDate As Date
        ''' <summary>
        ''' Server folder of the file, normalised by both list parsers to start and end with "/" so
        ''' it can sit between DownloadWebSite and the zip name.
        ''' </summary>
        Public Webdir As String
        Public FileVersion As String
        ''' <summary>
        ''' Set by FilesAreOutOfDate; DownloadFiles, BackupFiles and ReplaceOriginalFiles act only
        ''' on entries with this flag.
        ''' </summary>
        Public NeedToDownload As Boolean
        ''' <summary>
        ''' When True, a file missing from the local folder is not flagged for download, so only
        ''' already-installed optional files get updated. Set from the OIE field or the oie node.
        ''' </summary>
        Public DownloadOnlyIfExistsInFolder As Boolean
        ''' <summary>
        ''' Subfolder relative to both ProgramDir and LocalDownloadDir. It is concatenated directly
        ''' before the file name, so a non-empty value carries its own trailing backslash.
        ''' </summary>
        Public LocalFolder As String
    End Structure
    Public Structure GLOBAL_VARS
        Public FLOsBits As OS
        ''' <summary>
        ''' Whether forms use window glass; set by GetSavedSettings, either forced True for DBMS
        ''' installs or read from the user setting, and copied to the main form's EnableGlass.
        ''' </summary>
        Public UseWindowsGlassForForms As Boolean
    End Structure
    Public Enum OS
        Is32Bit = 1
        Is64bit
        IsDual
    End Enum
    ''' <summary>
    ''' Window class that GalriNexIsRunning searches for with FindWindow; Main fills it in for the
    ''' version number in FLVersion.
    ''' </summary>
    Public FLClassName As String
    ''' <summary>
    ''' ANSI profile read; the caller must pass a string already filled to Size characters, because
    ''' the API writes into that buffer and the value ends at the first null character.
    ''' </summary>
    Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal fieldsection As String, ByVal inifield As String, ByVal DefaultStr As String, ByVal Answer As String, ByVal Size As Int32, ByVal UserIni As String) As Integer
    'the window name goes as a plain char* (Nothing as NULL, which Mono's VB string marshalling refuses)
    Private Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Int32
    ''' <summary>
    ''' Created when the module starts; PerformUpdate builds a new one if it was closed and
    ''' disposed, so an update can be run again after the form was dismissed.
    ''' </summary>
    Public frmMember As New MemberForm
    Private frmMain As New MainForm
    ''' <summary>
    ''' Runs in two phases keyed on FLPath. Without FLPATH, it checks write access, copies the
    ''' executable, its config and the two library DLLs into the temp folder, writes the removal
    ''' batch there, and starts that copy with the arguments, elevated if needed; it then ends. In
    ''' the copy, FLPATH is set, so it sets up logging and the folders, then dispatches on the
    ''' product type. The temp copy means the original folder's files are not locked while they are
    ''' being updated.
    ''' </summary>
    Public Sub Main()
        Try
            Dim IsElevated As Boolean
            Dim LogPath, NewExeName, NewXMLName, NewDotNetBarName, NewIonicName, TempPath As String
            Dim ExeName As String = System.Reflection.Assembly.GetExecutingAssembly().Location()
            AppPath = Path.GetDirectoryName(ExeName)

            ' Debug logging is switched on here before the command line is parsed, so the DEBUG
            ' argument does not change anything on this path.
            IsDebug = True
            DebugVersion = 2
            FLVersion = 15
            FLClassName = "FL15_MSGWINDOW"
            'check command line for debug flag and version number
            Dim Params As String = Nothing
            ' Must run before the FLPath test below, because FLPath is only filled from the
            ' FLPATH= argument.
            ParseCommandLine()

            'Check Admin status
            If FLPath = "" Then
                'no parameters were passed, this must be standalone execution
                If HasWritePrivileges() Then
                    ' A successful write test in the program folder counts as administrator rights
                    ' for the rest of the run; the ADMIN argument passes this on to the temp copy.
                    IsAdmin = True
                Else
                    'try to elevate
                    IsElevated = True 'set flag in case we are elevated
                    ' IsElevated was already set above, so if elevation is possible the relaunch
                    ' below uses the "runas" verb; if it is not, the program stops here.
                    If AdminCheckClass.CanElevateToAdmin() = False Then
                        MsgboxA("This application must be run by an Administrator!")
                        End
                    End If
                End If
                'we need to copy this to the temp dir and start from there
                TempPath = GetTmpPath()
                ' Path.GetTempPath returns a path ending in a separator, so the file names below
                ' are appended without adding one.
                If TempPath = "" Then
                    MsgboxA("Could not get a temp Path!")
                    End
                End If
                'create uninstall batch file
                CreateUnistallBatFile(TempPath)
                'now copy this file and all required dlls to the temp folder
                NewExeName = TempPath & Path.GetFileName(ExeName)
                ' Clears any copies left from an earlier run; DeleteFile removes a read-only flag
                ' before deleting.
                If File.Exists(NewExeName) Then DeleteFile(NewExeName)
                NewXMLName = TempPath & Path.GetFileName(ExeName) & ".config"
                If File.Exists(NewXMLName) Then DeleteFile(NewXMLName)
                NewDotNetBarName = TempPath & "DevComponents.DotNetBar2.dll"
                If File.Exists(NewDotNetBarName) Then DeleteFile(NewDotNetBarName)
                NewIonicName = TempPath & "DotNetZip.dll"
                If File.Exists(NewIonicName) Then DeleteFile(NewIonicName)
                Try
                    CopyFile(ExeName, NewExeName)
                    CopyFile(AppPath & "\DevComponents.DotNetBar2.dll", NewDotNetBarName)
                    CopyFile(AppPath & "\DotNetZip.dll", NewIonicName)
                    ' The config file is copied only if it exists beside the executable, while the
                    ' two library DLLs are always copied.
                    If File.Exists(AppPath & "\" & Path.GetFileName(ExeName) & ".config") Then
                        CopyFile(AppPath & "\" & Path.GetFileName(ExeName) & ".config", NewXMLName)
                    End If
                Catch ex As Exception
                    MsgboxA("Could not make a temp copy of the updater!")
                    End
                End Try
                'now, in the TEMP directory, launch FLMaint.exe and quit
                'pass the AMDIN, DEBUG params and the FLPATH
                If IsDebug Then Params = Params & "DEBUG"
                If IsAdmin Then
                    If Params <> "" Then Params = Params & "|"
                    Params = Params & "ADMIN"
                End If
                If Params <> "" Then Params = Params & "|"
                'no closing \ here: before the closing quote it would escape it; ParseCommandLine adds it
                Params = Params & "FLPATH=" & AppPath
                'pass params w/o an extra "
                Params = """" & Params & """"

                Dim psi As ProcessStartInfo = New ProcessStartInfo(NewExeName, Params)
                psi.WindowStyle = ProcessWindowStyle.Normal
                ' The "runas" verb goes through the shell and brings up the elevation prompt, so
                ' the temp copy starts with administrator rights.
                If IsElevated Then psi.Verb = "runas"

                Try
                    Process.Start(psi)
                Catch ex As System.ComponentModel.Win32Exception
                    ' Any other launch failure is shown with its native code; the temp copy is not
                    ' started in that case and this instance still ends.
                    If ex.NativeErrorCode <> 1223 Then
                        'The application was canceled by the user.
                        MsgBox("Main: System.ComponentModel.Win32Exception " & ex.NativeErrorCode.ToString, MsgBoxStyle.OkOnly)
                    End If
                Catch ex As Exception
                    MsgBox("Could not launch from temp: " & ex.Message, MsgBoxStyle.OkOnly)
                End Try
                End
            End If
            'first, open or make logs folder
            LogFolder = GetLogFolder()

            If Not Directory.Exists(LogFolder) Then
                Try
                    Directory.CreateDirectory(LogFolder)
                Catch ex As Exception
                    MsgBox("Could Not create the logs folder!")
                    ' An empty LogFolder stops HandleError from writing its log; DebugOutput then
                    ' uses a bare file name.
                    LogFolder = ""
                End Try
            End If

            ' Deletes the previous debug log and starts a new one with a header of time, versions
            ' and executable path.
            DebugOutput("clear")

            AppTitle = "BellaNex Update Program"
            InitialHTTPSite = "www.bellanex.example"
            InitialPage = "Productupdate.htm"

            DebugOutput("After ParseCommandLine")

            ' FLPath already ends with a backslash, so both folders become subfolders of the
            ' application folder.
            LocalDownloadDir = FLPath & "updates\"
            LocalBackupDir = FLPath & "backup\"
            ProgramDir = FLPath

            FLData = New FLDataClass
            ' A DBMS install is recognised only by this DLL in the application folder; IsDbms is
            ' set before CurFolder, the same order used in RetrieveListOfDBMSRevisions.
            If File.Exists(FLPath & "fldbdata.dll") Then
                FLData.IsDbms = True
            End If
            FLData.CurFolder = FLPath

            DebugOutput("ProductType: " & FLData.ProductType)
            ' DBMSDistNetwork takes the single-user path, which always shows the UI. The network
            ' and distributed paths show it only when IsAdmin is set. An unknown type saves
            ' settings, runs the removal batch and exits.
            Select Case FLData.ProductType
                Case "FLSingle", "DBMSSingle", "DBMSDistNetwork"
                    SingleUserMain()
                Case "FLNetwork", "DBMSNetwork"
                    NetworkMain()
                Case "FLDistNetwork"
                    DistributedMain()
                Case Else
                    MsgboxA("Unknown product Type!")
                    CloseAndRemoveMe()
            End Select
        Catch ex As Exception
            MsgboxA("In sub Main: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the current token for the Administrators role; with UAC on, a non-elevated token of
    ''' an administrator reports False here.
    ''' </summary>
    Private Function IsAdministrator() As Boolean
        Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim principal As New WindowsPrincipal(identity)
        Return principal.IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Clears the read-only attribute by Xor only after checking it is set, then deletes. Returns
    ''' True on success and False on failure, and False when the file does not exist, since that
    ''' path sets no return value.
    ''' </summary>
    Public Function DeleteFile(ByVal FileToDelete As String) As Boolean
        If File.Exists(FileToDelete) Then
            Dim FileAttrs As New FileInfo(FileToDelete)

            Try
                If (FileAttrs.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                    FileAttrs.Attributes = FileAttrs.Attributes Xor System.IO.FileAttributes.ReadOnly
                End If
                File.Delete(FileToDelete)
                Return (True)
            Catch ex As Exception
                DebugOutput("Error removing: " & FileToDelete & ", " & ex.Message)
                Return (False)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Clears a read-only flag on an existing destination so File.Copy can overwrite it. Copy
    ''' errors are logged to the debug log and turned into a False return instead of an exception.
    ''' </summary>
    Public Function CopyFile(ByVal SourceFile As String, ByVal DestinationFile As String) As Boolean
        If File.Exists(DestinationFile) Then
            Dim FileAttrs As New FileInfo(DestinationFile)
            Dim readOnlyFlag As Boolean

            If (FileAttrs.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                FileAttrs.Attributes = FileAttrs.Attributes And Not System.IO.FileAttributes.ReadOnly
            End If
        End If

        Try
            File.Copy(SourceFile, DestinationFile, True)
            Return (True)
        Catch ex As Exception
            DebugOutput("Error copying: " & DestinationFile & ", " & ex.Message)
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Reads IniLocation from the application's ini file to pick the settings root: local, common
    ''' or roaming application data, with roaming as the default. It sets AppSettingsFolder as a
    ''' side effect and returns its Logs subfolder, ending with a backslash.
    ''' </summary>
    Private Function GetLogFolder() As String
        Try
            Dim IniLocation As String
            Dim IniPath As String = AppPath & "\galrinex.ini"
            ' A 256-character buffer of nulls; when the key or the file is missing, the empty
            ' default leaves the buffer unchanged, InStr finds a null at position 1, Left returns
            ' an empty string, and the roaming folder is chosen.
            Dim CSID_str As String = New String(Chr(0), 256)
            GetPrivateProfileString("GALRINEX", "IniLocation", "", CSID_str, 256, IniPath)
            IniLocation = Microsoft.VisualBasic.Left(CSID_str, InStr(CSID_str, Chr(0)) - 1)
            Select Case IniLocation
                Case "CSIDL_LOCAL_APPDATA"
                    AppSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                Case "CSIDL_COMMON_APPDATA"
                    AppSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                Case "CSIDL_APPDATA"
                    AppSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                Case Else
                    AppSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            End Select
            AppSettingsFolder = AppSettingsFolder & "\BellaNex\GalriNex V15\"
            Return (AppSettingsFolder & "Logs\")
        Catch ex As Exception
            HandleError(True, ex,, "GetLogFolder")
            ' On any failure the root of drive C is used as the log folder.
            Return ("C:\")
        End Try
    End Function
    ''' <summary>
    ''' Tests write access by opening or creating test.dat in the program folder and appending a
    ''' line; any exception means no access. The Finally block always closes both streams and
    ''' deletes the file, even when it existed before the call.
    ''' </summary>
    Private Function HasWritePrivileges() As Boolean
        Dim FileName As String = ""
        Dim fs As FileStream = Nothing
        Dim sw As StreamWriter = Nothing

        Try
            FileName = AppPath & "\test.dat"
            fs = New System.IO.FileStream(FileName, IO.FileMode.OpenOrCreate)
            sw = New System.IO.StreamWriter(fs)
            fs.Seek(0, SeekOrigin.End)
            sw.WriteLine(FileName)
            Return True
        Catch ex As Exception
            Return False
        Finally
            'close the sw and fs files, and delete the test file
            If sw IsNot Nothing Then sw.Close()
            If fs IsNot Nothing Then fs.Close()
            If File.Exists(FileName) Then DeleteFile(FileName)
        End Try
    End Function
    ''' <summary>
    ''' Writes a batch file that keeps deleting the copied executable and DLLs, jumping back to
    ''' :Repeat until none of them exist. That loop waits until the running copy has exited and
    ''' released its files, and the batch deletes itself at the end.
    ''' </summary>
    Private Sub CreateUnistallBatFile(ByVal ThisPath As String)
        Dim BatFileStr As String
        Dim ExeName As String
        Dim FileName As String

        'first, the batch 
        ExeName = Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().Location())
        ' The batch lines join ThisPath directly with file names, so a trailing backslash is added
        ' here when missing.
        If Right(ThisPath, 1) <> "\" Then ThisPath = ThisPath & "\"

        BatFileStr = ":Repeat" & vbCrLf
        BatFileStr &= "del """ & ThisPath & ExeName & """" & vbCrLf
        BatFileStr &= "if exist """ & ThisPath & ExeName & """ goto Repeat" & vbCrLf
        BatFileStr &= "del """ & ThisPath & "DevComponents.DotNetBar2.dll""" & vbCrLf
        BatFileStr &= "if exist """ & ThisPath & "DevComponents.DotNetBar2.dll"" goto Repeat" & vbCrLf
        BatFileStr &= "del """ & ThisPath & "DotNetZip.dll""" & vbCrLf
        BatFileStr &= "if exist """ & ThisPath & "DotNetZip.dll"" goto Repeat" & vbCrLf
        BatFileStr &= "del """ & ThisPath & "flmaintremove.bat"""
        FileName = ThisPath & "flmaintremove.bat"
        Dim fs As FileStream = Nothing
        Dim sw As StreamWriter = Nothing

        Try
            ' Any older batch is removed first; FileMode.Create would truncate it anyway, but
            ' DeleteFile also clears a read-only flag.
            If File.Exists(FileName) Then
                DeleteFile(FileName)
            End If
            fs = New FileStream(FileName, FileMode.Create)
            sw = New StreamWriter(fs)
            fs.Seek(0, SeekOrigin.Begin)
            sw.Write(BatFileStr)

        Catch ex As Exception
            HandleError(True, ex,, "CreateUnistallBatFile")
        Finally
            If sw IsNot Nothing Then sw.Close()
            If fs IsNot Nothing Then fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Saves settings, starts the removal batch minimized without waiting for it, then asks the
    ''' message loop to end. The batch's retry loop copes with the executable still being in use
    ''' while the process shuts down.
    ''' </summary>
    Public Sub CloseAndRemoveMe()
        'first, close the program.
        Try
            If AlreadyClosed Then Exit Sub
            AlreadyClosed = True
            SaveSettings()
            DebugOutput("flmaintremove.bat: """ & AppPath & "\flmaintremove.bat""")
            If File.Exists(AppPath & "\flmaintremove.bat") Then
                DebugOutput("Uninstall temp maintenance launched")
                ' Shell with Wait False returns at once, so Application.Exit runs while the batch
                ' is still waiting for the files to be released.
                Shell("""" & AppPath & "\flmaintremove.bat""", AppWinStyle.MinimizedNoFocus, False)
            End If
            Application.Exit()
        Catch ex As Exception
            HandleError(False, ex,, "CloseAndRemoveMe")
            'the program ends even when the removal batch could not be started
            Application.Exit()
        End Try
    End Sub
    Private Sub SingleUserMain()
        RunStandalone()

    End Sub
    Private Sub NetworkMain()
        ' On a network install a user without administrator rights gets no UI; Main then returns
        ' and the process ends.
        If IsAdmin Then RunStandalone()

    End Sub
    Private Sub DistributedMain()

        Try
            If IsAdmin Then RunStandalone()
        Catch ex As Exception
            HandleError(True, ex,, "DistributedMain")
        End Try

    End Sub
    ''' <summary>
    ''' Prepares the main form (status targets, the enlarged report text, saved theme and options)
    ''' and then blocks in Application.Run until the form closes. flUser must be created before
    ''' GetSavedSettings reads from it.
    ''' </summary>
    Private Sub RunStandalone()
        Try
            'need to get subscription start date and date if we can download updates or not
            SubscriptionIsCurrent = True

            If SubscriptionIsCurrent Then
                StatusListObj = frmMember.txtStatus
                ' Triples the label height so the three-sentence text below fits.
                frmMain.lblReportProblem.Height = (frmMain.lblReportProblem.Height * 3)
                Dim ReportClauseStr = "If you are having an issue with the product, be sure to get the latest updates and try them first.  In most cases, your issue will be addressed in the update.  "
                ReportClauseStr &= "If the updates did not help with a problem, you need to select the ""Report a Problem"" command "
                ReportClauseStr &= "under the Help menu in GalriNex, so that we will have all the GalriNex settings to help with diagnosis."
                frmMain.lblReportProblem.Text = ReportClauseStr
                ' Lets pending window messages run so the form updates are processed before
                ' Application.Run.
                Application.DoEvents()
                DebugOutput("Showing form")
                StatusObj = frmMain.lblStatus
                flUser = New FLUserClass(FLVersion)
                GetSavedSettings()

                frmMain.EnableGlass = gVars.UseWindowsGlassForForms
                Application.Run(frmMain)
                DebugOutput("After form show")
            End If

        Catch ex As Exception
            HandleError(True, ex,, "RunStandalone")
        End Try
    End Sub
    ''' <summary>
    ''' DBMS installs get a fixed Windows 7 style with glass and return early, so ReplaceFiles keeps
    ''' its default of False and the option buttons are not set from saved settings. Other installs
    ''' read the theme number (a negative value selects the Office 2007 black default), an optional
    ''' "R,G,B" tint, the glass flag and the replace option.
    ''' </summary>
    Private Sub GetSavedSettings()
        If FLData.IsDbms Then
            gVars.UseWindowsGlassForForms = True
            frmMain.StyleManager1.ManagerStyle = eStyle.Windows7Blue
            Exit Sub
        End If
        Dim ThemeValue As Integer = flUser.ReadIntValue("Theme", -1)
        If ThemeValue >= 0 Then
            ' The stored integer is assigned directly as an eStyle value, so it must match the
            ' library's enumeration numbering.
            frmMain.StyleManager1.ManagerStyle = ThemeValue
        Else
            frmMain.StyleManager1.ManagerStyle = eStyle.Office2007Black
        End If
        Dim ThemeTintValue As String = flUser.ReadStrValue("ThemeTint", "")
        If ThemeTintValue <> "" Then
            frmMain.StyleManager1.ManagerColorTint = ColorFromRGBString(ThemeTintValue)
        End If

        gVars.UseWindowsGlassForForms = False
        If flUser.ReadIntValue("UseWindowsGlassForForms", 0) = 1 Then
            gVars.UseWindowsGlassForForms = True
        End If
        frmMain.EnableGlass = gVars.UseWindowsGlassForForms

        'Get saved settings
        If flUser.ReadIntValue("FLMaint_ReplaceFiles", 0) = 1 Then
            ReplaceFiles = True
            frmMain.rdoReplace.Checked = True
            frmMain.rdoLeaveFiles.Checked = False
        Else
            ReplaceFiles = False
            frmMain.rdoReplace.Checked = False
            frmMain.rdoLeaveFiles.Checked = True
        End If

    End Sub
    ''' <summary>
    ''' Only the replace option is stored, as 1 or 0; errors are logged without a message, so
    ''' closing still goes ahead.
    ''' </summary>
    Public Sub SaveSettings()
        Try
            If ReplaceFiles Then
                flUser.WriteIntValue("FLMaint_ReplaceFiles", 1)
            Else
                flUser.WriteIntValue("FLMaint_ReplaceFiles", 0)
            End If
        Catch ex As Exception
            HandleError(False, ex,, "SaveSettings")
        End Try


    End Sub
    ''' <summary>
    ''' Parses "R,G,B"; for example "255,128,0" gives Color.FromArgb(255, 128, 0). A wrong field
    ''' count, non-numeric text or a component outside 0 to 255 makes FromArgb or CInt fail, and the
    ''' default empty Color is returned instead.
    ''' </summary>
    Public Function ColorFromRGBString(ByVal RGBString As String) As Color
        'takes a string in form RRR,GGG,BBB, and returns the colo value
        Try
            Dim RGBArray() As String
            RGBArray = RGBString.Split(",")
            If RGBArray.Length = 3 Then
                Return (Color.FromArgb(CInt(RGBArray(0)), CInt(RGBArray(1)), CInt(RGBArray(2))))
            Else
                Return (New Color)
            End If
        Catch ex As Exception
            Return (New Color)
        End Try
    End Function
    ''' <summary>
    ''' A path starting with a backslash, as UNC paths do, counts as network. For a drive-letter
    ''' path the first three characters, for example "Z:\", are checked with DriveInfo. Paths
    ''' shorter than two characters throw in Substring and are reported as not network.
    ''' </summary>
    Public Function IsNetworkDrive(ByVal ThisPath As String) As Boolean
        Try
            If ThisPath.StartsWith("\") Then
                Return (True)
            ElseIf ThisPath.Substring(1, 1) = ":" AndAlso New DriveInfo(ThisPath.Substring(0, 3)).DriveType = DriveType.Network Then
                Return (True)
            Else
                Return (False)
            End If
        Catch ex As Exception
            HandleError(False, ex,, "IsNetworkDrive")
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Reads only the first command-line argument and splits it on "|" into DEBUG, ADMIN,
    ''' FLPATH=path and MPAGE=file; unknown names are ignored. For example "DEBUG|FLPATH=C:\App"
    ''' sets IsDebug and FLPath = "C:\App\".
    ''' </summary>
    Private Sub ParseCommandLine()
        Try
            'check command line for debug flag and version number
            'command line format - FILE_NAME|PARAM|PARAM|...
            'PARAM formats = DEBUG  or  VER=1.5  or ADMIN or FLPath=c:\GalriNex14\
            'VER=xxx is used primarily for an unistall for the file_name
            'ADMIN is used to show that we do not need to prompt for elevation
            'FLPATH is to specify the path of galrinex - pro, network client - NOT DBMS
            Dim Params() As String
            Dim ParamPair() As String


            Params = Environment.GetCommandLineArgs()
            If Params.Length > 1 Then
                ' Main wraps the whole parameter string in quotes, so all parameters arrive as
                ' this single argument.
                Params = Params(1).Split("|")
                For ParseIDX As Integer = 0 To Params.Length - 1
                    ParamPair = Params(ParseIDX).Split("=")
                    Select Case ParamPair(0)
                        Case "DEBUG"
                            IsDebug = True
                        Case "ADMIN"
                            IsAdmin = True
                        Case "FLPATH"
                            FLPath = ParamPair(1)
                            ' Strips a stray leading or trailing quote before the trailing
                            ' backslash is added, so FLPath always ends with exactly one path
                            ' separator.
                            If FLPath.StartsWith("""") Then FLPath = FLPath.Substring(1)
                            If FLPath.EndsWith("""") Then FLPath = FLPath.Substring(0, FLPath.Length - 1)
                            If Right(FLPath, 1) <> "\" Then
                                FLPath = FLPath & "\"
                            End If
                        Case "MPAGE"
                            TestMaintPage = ParamPair(1)
                    End Select
                Next
            End If


        Catch ex As Exception
            HandleError(True, ex,, "ParseCommandLine")
        End Try
    End Sub
    ''' <summary>
    ''' Runs one update: finds the list address, fetches and parses the revision list, flags
    ''' out-of-date files, asks the user, downloads and unzips, then either backs up and replaces
    ''' files or leaves them in the updates folder. Server INFO and GOTO actions are carried out at
    ''' the end unless the user declined or all files were current.
    ''' </summary>
    Public Sub PerformUpdate()
        Dim UpdateURL As String
        Dim ListFileBuffer As String
        Dim Info As String = ""
        ' Slot 0 stays empty; the list parsers append entries from index 1.
        Dim FilesToCheck(0) As FILE_LIST

        If frmMember Is Nothing OrElse frmMember.IsDisposed = True Then
            frmMember = New MemberForm
        End If

        Try
            UpdateURL = ""
            DebugOutput("in PerformUpdate")

            ' GetUpdateSiteInfo already shows its own failure message, so this only saves
            ' settings, runs the removal batch and exits.
            If GetUpdateSiteInfo(UpdateURL) = False Then
                'just put up usual message here and end
                CloseAndRemoveMe()
                Exit Sub
            End If


            Dim FoundLocalDB As Boolean = False
            ' For a DBMS install that also has fldata.dll, the standard list is loaded first and
            ' the DBMS list is appended with Append True, so DBMS entries whose file name is
            ' already listed are dropped. Without fldata.dll the DBMS list alone fills the array.
            If File.Exists(FLPath & "fldbdata.dll") Then
                'new test for dbms version - for galrinex ver 13.221.0
                'add file HS;13.221.0;false;dbms\bin_release\hs.dll
                If File.Exists(FLPath & "fldata.dll") Then
                    ListFileBuffer = RetrieveListOfRevisions(UpdateURL)
                    If ListFileBuffer <> "" Then
                        CreateListOfFilesToCheck(ListFileBuffer, FilesToCheck)
                        FoundLocalDB = True
                    End If
                End If
                ListFileBuffer = RetrieveListOfDBMSRevisions(UpdateURL)
                If ListFileBuffer <> "" Then CreateListOfFilesToCheck(ListFileBuffer, FilesToCheck, FoundLocalDB)
            Else
                ' Debug runs can take the list from the MPAGE file instead of the server; the site
                ' lookup above still contacts the server.
                If IsDebug And TestMaintPage <> "" Then
                    Dim FileStr As FileStream = New FileStream(TestMaintPage, FileMode.Open)
                    Dim SR As StreamReader = New StreamReader(FileStr)
                    ListFileBuffer = SR.ReadToEnd()
                    SR.Close()
                    FileStr.Close()
                Else
                    ListFileBuffer = RetrieveListOfRevisions(UpdateURL)
                End If
                If ListFileBuffer <> "" Then CreateListOfFilesToCheck(ListFileBuffer, FilesToCheck)
            End If
            ' True only when the parsed list has at least one real entry; otherwise the code goes
            ' straight to the INFO and GOTO handling.
            If UBound(FilesToCheck) > 0 Then
                DebugOutput("got FileListBuffer")
                'Evaluate the list to see if we need to modify any
                If FilesAreOutOfDate(FilesToCheck) Then
                    If ReplaceFiles Then
                        ' The prompt depends on ReplaceFiles, whether the main application's
                        ' window is found, and whether the install is single-user or distributed;
                        ' network installs warn that locked files stay in the Updates folder.
                        If GalriNexIsRunning() Then
                            If FLData.IsSingleUser Or FLData.IsDistributedNetwork Then
                                Info = "Updated files were found." & vbCrLf & vbCrLf
                                Info &= "Note: You must quit GalriNex in order to be able to install these updates!" & vbCrLf & vbCrLf
                                Info &= "Would you like to update now?"
                            Else
                                Info &= "Updated files were found." & vbCrLf & vbCrLf
                                Info &= "Would you like to update now?"
                            End If
                        Else
                            If FLData.IsSingleUser Or FLData.IsDistributedNetwork Then
                                Info = "Updated files were found." & vbCrLf & vbCrLf
                                Info &= "Would you like to update now?"
                            Else
                                Info &= "Updated files were found." & vbCrLf & vbCrLf
                                Info &= "Note: You must be sure that no users are running GalriNex, in order to be able to install these updates!  If a user has a file locked, it will be placed in the Updates folder for you to manually move whenb no users are running." & vbCrLf & vbCrLf
                                Info &= "Would you like to try to update now?"
                            End If
                        End If
                    Else
                        Info = "Updated files were found." & vbCrLf & vbCrLf
                        Info &= "Would you like to download them now?"
                    End If
                    ' Declining clears the status label and list, then returns before the INFO and
                    ' GOTO actions below.
                    If MsgboxA(Info, "Updates found", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = DialogResult.No Then
                        PostStatus("", StatusObj, StatusListObj)
                        Exit Sub
                    End If
                    frmMember.btnRetryUpdate.Enabled = False

                    ' StatusListObj already points at the member form's text box, so from here on
                    ' all progress goes to the member form.
                    StatusObj = frmMember.lblStatus
                    frmMember.Show()
                Else
                    MsgboxA("All files are current!")
                    Exit Sub
                End If

                'Download the files
                Select Case DownloadFiles(FilesToCheck)
                    Case 1  'success
                        ' Runs before backup and replacement, so copies that sit directly in the
                        ' program folder are removed before files are placed in their subfolders.
                        RemoveIncorrectOCCReplacements(FilesToCheck)
                        'perform backups
                        If ReplaceFiles Then
                            ' Backup runs before replacement so the current files are zipped
                            ' before they are overwritten.
                            BackupFiles(FilesToCheck)
                            If Not ReplaceOriginalFiles(FilesToCheck) Then
                                'if we get false here, tell the user what files we couldn't replace (are they in the listing?)
                                Dim InfoStr As String = "Could not replace all files, due to either lack of permission or the files were in use."
                                InfoStr &= vbCrLf & vbCrLf & "The updates which could not be installed were left in the Updates folder.  "
                                InfoStr &= "Once you are sure that no users are running GalriNex, you may manually move the files from this Updates folder."

                                Dim infoform As New InformationForm
                                infoform.Text = "Priority Mantenance Information"
                                infoform.lblInfo.Text = InfoStr
                                infoform.ShowDialog()
                                PostStatus("Some files could not be replaced - left in the Updates folder.", StatusObj, StatusListObj)
                                ' Files left in the Updates folder can be retried later from the
                                ' member form.
                                frmMember.btnRetryUpdate.Enabled = True
                                DebugOutput("Update was completed - Some files skipped")
                                PostStatus("Update was completed", StatusObj)
                            Else
                                DebugOutput("Update was completed.")
                                PostStatus("Update was completed.", StatusObj, StatusListObj)
                                frmMember.btnRetryUpdate.Enabled = False
                            End If
                        Else
                            ' Without ReplaceFiles the unzipped files stay in LocalDownloadDir and
                            ' are neither backed up nor installed.
                            PostStatus("Updated files are in the Updates folder.", StatusObj, StatusListObj)
                            PostStatus("Update download was completed.", StatusObj, StatusListObj)
                        End If
                    Case -1 'failed to download and sure files
                        PostStatus("Could not download all files.", StatusObj, StatusListObj)
                        DebugOutput("Update was Terminated: Could not download all files.")
                        PostStatus("Update was Terminated.", StatusObj, StatusListObj)
                        frmMember.btnRetryUpdate.Enabled = True
                    Case -2 'failed to unzip a file.
                        PostStatus("Could not unzip all files.", StatusObj, StatusListObj)
                        DebugOutput("Update was Terminated: Could not unzip all files.")
                        PostStatus("Update was Terminated.", StatusObj, StatusListObj)
                        frmMember.btnRetryUpdate.Enabled = True
                End Select
            End If

            If InfoText <> "" Then
                'call form here to show the
                Dim infoform As New InformationForm
                infoform.Text = AppTitle
                infoform.lblInfo.Text = InfoText
                infoform.ShowDialog()
            End If
            ' The GOTO target is opened through the shell, so any registered handler for it
            ' starts.
            If GoToLocation <> "" Then
                Dim psi As ProcessStartInfo = New ProcessStartInfo()
                psi.Verb = "open"
                psi.FileName = GoToLocation
                Process.Start(psi)
            End If
            DebugOutput("Finished PerformUpdate")
        Catch ex As Exception
            HandleError(True, ex,, "PerformUpdate")
        End Try
    End Sub

    ''' <summary>
    ''' For every list entry with a non-empty LocalFolder, deletes a file of the same name lying
    ''' directly in ProgramDir, whether or not the entry was downloaded. For example, with
    ''' LocalFolder "reports\" and FileName "x.dll", ProgramDir\x.dll is removed if present, while
    ''' ProgramDir\reports\x.dll is left alone.
    ''' </summary>
    Private Sub RemoveIncorrectOCCReplacements(ByVal FilesToCheck() As FILE_LIST)
        'if a report file and its corresponding DLL file is replaced, then remove the dll replacement
        For FileIDX As Integer = 1 To UBound(FilesToCheck)
            If FilesToCheck(FileIDX).LocalFolder = "" Then Continue For
            If File.Exists(ProgramDir & FilesToCheck(FileIDX).FileName) Then
                'remove - either version doesn't exist, or haven't passed file date
                Try
                    DebugOutput("Deleting: " & ProgramDir & FilesToCheck(FileIDX).FileName)
                    File.Delete(ProgramDir & FilesToCheck(FileIDX).FileName)
                Catch ex As Exception
                    DebugOutput("Delete failed: " & ProgramDir & FilesToCheck(FileIDX).FileName)
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' The main application counts as running when a window of class FLClassName exists. The title
    ''' is passed as a null pointer, so only the class is matched, and a non-zero handle means
    ''' found.
    ''' </summary>
    Private Function GalriNexIsRunning() As Boolean
        'find out if FL_MSGWINDOW is running
        Try
            If FindWindow(FLClassName, Nothing) > 0 Then
                Return (True)
            Else
                Return (False)
            End If
        Catch ex As Exception
            HandleError(True, ex,, "GalriNexIsRunning")
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' For each flagged entry, creates the target folder if needed, copies the file from the
    ''' updates folder into the program folder, and deletes the update copy only after a successful
    ''' copy. A failed copy is counted but does not stop the loop, so the function returns False
    ''' with the failed files still waiting in Updates.
    ''' </summary>
    Public Function ReplaceOriginalFiles(ByVal FilesToCheck() As FILE_LIST) As Boolean
        Dim ErrorOccured As Boolean = False
        PostStatus("Replacing original files....", StatusObj, StatusListObj)
        DebugOutput("in ReplaceOriginalFiles")

        Try
            For FileIDX As Integer = 1 To UBound(FilesToCheck)
                If Not FilesToCheck(FileIDX).NeedToDownload Then Continue For
                Try
                    If Not Directory.Exists(ProgramDir & FilesToCheck(FileIDX).LocalFolder) Then
                        Try
                            Directory.CreateDirectory(ProgramDir & FilesToCheck(FileIDX).LocalFolder)
                        Catch ex As Exception
                            ' Folder creation errors are reported here and the copy is still
                            ' attempted; if the folder is missing, CopyFile then returns False.
                            HandleError(True, Nothing, "Could not create folder: " & ProgramDir & FilesToCheck(FileIDX).LocalFolder)
                        End Try
                    End If
                    'after backing up, we then move the updated files to their program locations, deleting the update
                    DebugOutput("Before Copy: " & FilesToCheck(FileIDX).LocalFolder & FilesToCheck(FileIDX).FileName)
                    'a file that could not be replaced stays in the Updates folder
                    If Not CopyFile(LocalDownloadDir & FilesToCheck(FileIDX).LocalFolder & FilesToCheck(FileIDX).FileName, ProgramDir & FilesToCheck(FileIDX).LocalFolder & FilesToCheck(FileIDX).FileName) Then
                        ErrorOccured = True
                        Continue For
                    End If
                    DeleteFile(LocalDownloadDir & FilesToCheck(FileIDX).LocalFolder & FilesToCheck(FileIDX).FileName)
                Catch ex As Exception
                    HandleError(False, ex,, "ReplaceOriginalFiles")
                    ErrorOccured = True
                End Try
            Next

            If ErrorOccured Then Return (False)

            DebugOutput("finished ReplaceOriginalFiles")
            Return (True)

        Catch ex As Exception
            HandleError(True, ex,, "ReplaceOriginalFiles")
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Adds the current program copy of each flagged file to one zip in the backup folder and saves
    ''' it once after the loop. The zip is only created when a flagged entry is met, and flagged
    ''' files with no local copy yet are skipped.
    ''' </summary>
    Public Sub BackupFiles(ByVal FilesToCheck() As FILE_LIST)
        'take the current files which need to be replaced and backup to a new zip file in the backup folder
        Dim BackupZipFileName As String
        Dim BackupZip As ZipFile = Nothing
        Dim ZipPath As String = ""
        DebugOutput("in BackupFiles")
        PostStatus("Backing up local files....", StatusObj, StatusListObj)
        Try
            'first, be sure we have a backup folder.
            DebugOutput("LocalBackupDir = " & LocalBackupDir)
            If Not Directory.Exists(LocalBackupDir) Then
                Try
                    Directory.CreateDirectory(LocalBackupDir)
                Catch ex As Exception
                    DebugOutput("You do not have the proper privileges to the GalriNex folders!")
                    MsgboxA("You do not have the proper privileges to the GalriNex folders!", AppTitle, MsgBoxStyle.Exclamation)
                    CloseAndRemoveMe()
                End Try
            End If
            For FileIDX As Integer = 1 To UBound(FilesToCheck)
                If FilesToCheck(FileIDX).NeedToDownload Then
                    If BackupZip Is Nothing Then
                        BackupZipFileName = GetBackupZipFileName(LocalBackupDir)
                        BackupZip = New ZipFile(BackupZipFileName)
                    End If
                    If File.Exists(ProgramDir & FilesToCheck(FileIDX).LocalFolder & FilesToCheck(FileIDX).FileName) Then
                        'zip it
                        Try
                            DebugOutput("saving to backup: " & FilesToCheck(FileIDX).LocalFolder & FilesToCheck(FileIDX).FileName)
                            ZipPath = ""
                            ' The entry's LocalFolder becomes the folder inside the archive, so
                            ' backed-up files keep their relative layout; an unset folder puts the
                            ' file at the archive root.
                            If Not FilesToCheck(FileIDX).LocalFolder Is Nothing Then ZipPath = FilesToCheck(FileIDX).LocalFolder
                            BackupZip.AddFile(ProgramDir & FilesToCheck(FileIDX).LocalFolder & _
                                              FilesToCheck(FileIDX).FileName, ZipPath)

                        Catch ex As Exception
                            DebugOutput("You do not have the appropriate file privileges to update GalriNex!")
                            MsgboxA("You do not have the appropriate file privileges to update GalriNex!", AppTitle, MsgBoxStyle.Exclamation)
                            CloseAndRemoveMe()
                        End Try
                    End If
                End If
            Next
            ' Nothing is written to disk until Save, so no zip is created when no file was
            ' flagged.
            If BackupZip IsNot Nothing Then BackupZip.Save()
            DebugOutput("finished  BackupFiles")
        Catch ex As Exception
            HandleError(True, ex,, "BackupFiles")
        End Try
    End Sub
    ''' <summary>
    ''' Builds Replaced_M-D-YY.zip from today's date, with month and day without leading zeros and
    ''' the last two digits of the year. If that name exists, suffixes _0 to _10 are tried in order
    ''' and the loop stops at the first free name. An empty folder gives an empty result.
    ''' </summary>
    Private Function GetBackupZipFileName(ByVal Folder As String) As String
        'first, get current date, month first
        Dim CurDate As String
        Dim ZipFileName As String
        Try
            If Folder = "" Then
                Return ("")
            End If
            If Not Folder.EndsWith("\") Then Folder = Folder & "\"
            CurDate = Today.Month.ToString & "-" & Today.Day.ToString & "-" & _
                    Today.Year.ToString.Substring(2)
            ZipFileName = "Replaced_" & CurDate & ".zip"

            'Does it exist?
            If File.Exists(Folder & ZipFileName) Then
                For IDX = 0 To 10
                    ZipFileName = "Replaced_" & CurDate & "_" & IDX.ToString & ".zip"
                    If Not File.Exists(Folder & ZipFileName) Then
                        Exit For
                    End If
                Next
            End If
            Return (Folder & ZipFileName)
        Catch ex As Exception
            HandleError(True, ex,, "GetBackupZipFileName")
            Return ("")
        End Try
    End Function

    ''' <summary>
    ''' Fetches the initial page and reads the UPDPAGE tag into UpdateURL, which is the address the
    ''' revision-list functions query next. Each failure (no connection, empty page, missing tag)
    ''' shows its own message and returns False.
    ''' </summary>
    Public Function GetUpdateSiteInfo(ByRef UpdateURL As String) As Boolean
        'when we get to this site, parse the page content for the variable holding the current file list URL
        Dim PageContent As String = ""
        Dim InfoStr As String

        DebugOutput("in GetUpdateSiteInfo")
        Try
            If EasyHttp.Send(InitialHTTPSite & "/" & InitialPage, PageContent, "", EasyHttp.HTTPMethod.HTTP_GET, "") Then
                If PageContent <> "" Then
                    DebugOutput("PageContent has a value")
                    ' GetPageTag reads the text between "<UPDPAGE=" and the next ">", so
                    ' "<UPDPAGE=xyz>" yields "xyz".
                    UpdateURL = GetPageTag("UPDPAGE", PageContent)
                    If UpdateURL = "" Then
                        DebugOutput("Unable to interpret initial Update page!")
                        MsgboxA("Unable to interpret initial Update page!", AppTitle, MsgBoxStyle.Exclamation)
                        Return (False)
                    Else
                        'we got our new file list URL
                        Return (True)
                    End If
                Else
                    DebugOutput("Unable to find initial Update page! ")
                    MsgboxA("Unable to find initial Update page!", AppTitle, MsgBoxStyle.Exclamation)
                    Return (False)
                End If
            Else
                'we had no connection - give usual message here
                DebugOutput("Unable to contact the BellaNex server")
                InfoStr = "Unable to contact the BellaNex server." & vbCrLf & vbCrLf
                InfoStr &= "Make sure that you have a connection to the Internet.  If you have a connection, "
                InfoStr &= "you may wish to try again in at a later time, in case there was either a temporary loss of "
                InfoStr &= "connection to our server or our server was temporarily down for service."

                Dim infoform As New InformationForm
                infoform.Text = AppTitle
                infoform.lblInfo.Text = InfoStr
                infoform.ShowDialog()
                DebugOutput("finished GetUpdateSiteInfo")
                Return (False)
            End If
        Catch ex As Exception
            HandleError(True, ex,, "GetUpdateSiteInfo")
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Queries the update page with serial number, version and product type, taken from a local
    ''' FLDataClass marked as DBMS rather than from the module's FLData. The response must carry a
    ''' VLIST tag whose address is fetched as the actual list text. On success the list is returned
    ''' at once. Otherwise it shows the error and reads the INFO and GOTO tags, then returns an
    ''' empty string.
    ''' </summary>
    Public Function RetrieveListOfDBMSRevisions(ByVal UpdateURL As String) As String

        'note - in this version, we just replace the product type for the DBMS stuff gotten from FLDATA with 
        'the DBMS updates
        Dim PostParams As String
        Dim ErrorStr As String
        Dim ErrorNo As Long
        Dim PageContent As String
        Dim ListFileUrl As String
        Dim FLData As New FLDataClass


        Try
            PageContent = ""
            ErrorStr = ""
            DebugOutput("in RetrieveListOfDBMSRevisions")
            FLData.IsDbms = True
            FLData.CurFolder = FLPath
            DebugOutput("Version=" & FLData.VersionStr & ", ProdType=" & FLData.ProductType & ", IsProfessional=" & FLData.IsProfessional.ToString)
            ' A zero serial number shows a warning, and the request is still sent afterwards.
            If FLData.SerialNumber = 0 Then
                MsgboxA("This update program must be run from a valid GalriNex DBMS installation!", AppTitle, MsgBoxStyle.Exclamation)
            End If
            'Now, make up our URL for the update server
            PostParams = "SN=" & FLData.SerialNumber.ToString()
            PostParams &= "&V=" & FLData.VersionStr
            PostParams &= "&P=" & FLData.ProductType
            If EasyHttp.Send(UpdateURL, PageContent, PostParams, EasyHttp.HTTPMethod.HTTP_GET, "") Then
                If PageContent <> "" Then
                    DebugOutput("have PageContent")
                    ListFileUrl = GetPageTag("VLIST", PageContent)
                    DebugOutput("ListFileUrl=" & ListFileUrl)
                    If ListFileUrl <> "" Then
                        PageContent = ""
                        If EasyHttp.SendHTTPRequest(ListFileUrl, PageContent, "", EasyHttp.HTTPMethod.HTTP_GET, "", "", "") Then
                            SubscriptionIsCurrent = True
                            Return (PageContent)
                        Else
                            ErrorStr = "Could not retrieve the update list!"
                            StatusMsg = "Update terminated."
                            MsgboxA(ErrorStr, AppTitle, MsgBoxStyle.Critical)
                        End If
                    Else
                        'error from server here
                        GetStandardErrorInfo(PageContent, ErrorNo, ErrorStr)
                        DebugOutput("Error, PageContent=" & PageContent)
                        If ErrorStr = "" Then
                            ErrorStr = GetErrorFromPage(PageContent)
                            DebugOutput("ErrorStr=" & ErrorStr)
                            MsgboxA(ErrorStr, AppTitle, MsgBoxStyle.Critical)
                            StatusMsg = "Update terminated."
                        Else
                            DebugOutput("ErrorNo=" & ErrorNo)
                            'mmm, what should we do with the error?
                            Select Case ErrorNo
                                ' Error numbers -4, -3 and -1 are treated as a missing or lapsed
                                ' support membership; all others as a general stop.
                                Case -4, -3, -1
                                    'not a member or subscription not current, prompt for this
                                    StatusMsg = "Not currently a member of Priority Support."
                                Case Else
                                    StatusMsg = "Update terminated."
                            End Select
                            MsgboxA(ErrorStr, AppTitle, MsgBoxStyle.Critical)
                        End If
                    End If
                    'addendum of 1/4/13, info and gotolocation
                    'set actions based on tags INFO and GOTO
                    InfoText = GetPageTag("INFO", PageContent)
                    DebugOutput("InfoText=" & InfoText)
                    GoToLocation = GetPageTag("GOTO", PageContent)
                    DebugOutput("GoToLocation=" & GoToLocation)
                    'end of addendum
                Else
                    'errors here are that we could not contact the server - we are behind a firewall, or the website is down (like during service)
                    DebugOutput("Could not contact server!")
                    MsgboxA("Could not contact server!", AppTitle, MsgBoxStyle.Exclamation)
                End If
            End If
            DebugOutput("finished RetrieveListOfDBMSRevisions")
            Return ("")

        Catch ex As Exception
            HandleError(True, ex,, "RetrieveListOfDBMSRevisions")
            Return ("")
        End Try
    End Function

    ''' <summary>
    ''' Same two-step request as RetrieveListOfDBMSRevisions, using the standard product data and
    ''' adding a Pro flag. A zero serial number here saves settings, runs the removal batch, exits
    ''' and returns an empty list.
    ''' </summary>
    Public Function RetrieveListOfRevisions(ByVal UpdateURL As String) As String
        'this function makes the list of files to check from the current verison to ensure we have the xml file.
        'we must send in the serial number, version and product type - 

        Dim PostParams As String
        Dim ErrorStr As String
        Dim ErrorNo As Long
        Dim PageContent As String
        Dim ListFileUrl As String
        Dim FLData As New FLDataClass

        Try
            DebugOutput("in RetrieveListOfRevisions")
            PageContent = ""
            ErrorStr = ""
            FLData.CurFolder = FLPath
            DebugOutput("Version=" & FLData.VersionStr & ", ProdType=" & FLData.ProductType & ", IsProfessional=" & FLData.IsProfessional.ToString)
            If FLData.SerialNumber = 0 Then
                MsgboxA("This update program must be run from a valid GalriNex installation!", AppTitle, MsgBoxStyle.Exclamation)
                CloseAndRemoveMe()
                Return ("")
            End If
            'Now, make up our URL for the update server
            PostParams = "SN=" & FLData.SerialNumber.ToString()
            PostParams &= "&V=" & FLData.VersionStr
            PostParams &= "&P=" & FLData.ProductType
            ' CInt of a VB Boolean gives -1 for True and 0 for False, so Math.Abs turns it into
            ' "&Pro=1" or "&Pro=0".
            PostParams &= "&Pro=" & Math.Abs(CInt(FLData.IsProfessional)).ToString
            If EasyHttp.Send(UpdateURL, PageContent, PostParams, EasyHttp.HTTPMethod.HTTP_GET, "") Then
                If PageContent <> "" Then
                    DebugOutput("have PageContent")
                    ListFileUrl = GetPageTag("VLIST", PageContent)
                    DebugOutput("ListFileUrl=" & ListFileUrl)
                    If ListFileUrl <> "" Then
                        PageContent = ""
                        If EasyHttp.SendHTTPRequest(ListFileUrl, PageContent, "", EasyHttp.HTTPMethod.HTTP_GET, "", "", "") Then
                            DebugOutput("before InetObj.HTTP_SendRequest, ListFileUrl=" & ListFileUrl)
                            SubscriptionIsCurrent = True
                            Return (PageContent)
                        Else
                            ErrorStr = "Could not retrieve the update list!"
                            StatusMsg = "Update terminated."
                            MsgboxA(ErrorStr, AppTitle, MsgBoxStyle.Critical)
                        End If
                    Else
                        'error from server here
                        GetStandardErrorInfo(PageContent, ErrorNo, ErrorStr)
                        DebugOutput("Error, PageContent=" & PageContent)
                        If ErrorStr = "" Then
                            ErrorStr = GetErrorFromPage(PageContent)
                            DebugOutput("ErrorStr=" & ErrorStr)
                            MsgboxA(ErrorStr, AppTitle, MsgBoxStyle.Critical)
                            StatusMsg = "Update terminated."
                        Else
                            DebugOutput("ErrorNo=" & ErrorNo)
                            'mmm, what should we do with the error?
                            Select Case ErrorNo
                                Case -4, -3, -1
                                    'not a member or subscription not current, prompt for this
                                    StatusMsg = "Not currently a member of Priority Support."
                                Case Else
                                    StatusMsg = "Update terminated."
                            End Select
                            MsgboxA(ErrorStr, AppTitle, MsgBoxStyle.Critical)
                        End If
                    End If
                    'addendum of 1/4/13, info and gotolocation
                    'set actions based on tags INFO and GOTO
                    InfoText = GetPageTag("INFO", PageContent)
                    DebugOutput("InfoText=" & InfoText)
                    GoToLocation = GetPageTag("GOTO", PageContent)
                    DebugOutput("GoToLocation=" & GoToLocation)
                    'end of addendum
                Else
                    'errors here are that we could not contact the server - we are behind a firewall, or the website is down (like during service)
                    DebugOutput("Could not contact server!")
                    MsgboxA("Could not contact server!", AppTitle, MsgBoxStyle.Exclamation)
                End If
            End If

            DebugOutput("finished RetrieveListOfRevisions")
            Return ("")

        Catch ex As Exception
            HandleError(True, ex,, "RetrieveListOfRevisions")
            Return ("")
        End Try
    End Function

    ''' <summary>
    ''' Parses "&lt;ERROR=number|text&gt;" with SplitString. For example "-3|Expired" gives ErrorNo
    ''' -3 and ErrorStr "Expired". A single non-numeric part such as "Bad request" becomes the text
    ''' with ErrorNo 0, and a missing tag leaves both empty, which callers take to mean "no
    ''' structured error".
    ''' </summary>
    Private Sub GetStandardErrorInfo(ByVal PageContent As String, ByRef ErrorNo As Long, ByRef ErrorStr As String)
        Dim PageError As String
        Dim NoStr As String
        Try
            'initialize
            ErrorNo = 0
            ErrorStr = ""

            NoStr = ""
            'get the error object
            PageError = GetPageTag("ERROR", PageContent)
            If PageError = "" Then Exit Sub
            SplitString(PageError, "|", 0, NoStr, ErrorStr)
            ' Val turns a non-numeric number part into 0, so "abc|text" gives ErrorNo 0 and
            ' ErrorStr "text".
            If NoStr <> "" And Not IsNumeric(NoStr) And ErrorStr = "" Then
                'pass a string first
                ErrorStr = NoStr
            ElseIf NoStr <> "" Then
                ErrorNo = Val(NoStr)
            End If
        Catch ex As Exception
            HandleError(True, ex,, "GetStandardErrorInfo")
        End Try
    End Sub
    ''' <summary>
    ''' Takes the text after "&lt;title&gt;" (or from the start of the page if there is none) up to
    ''' the next "&lt;", then keeps what follows the first "Error", searched without regard to case.
    ''' For example "HTTP Error 407" finds Error at position 6, moves to 10, and Right of 14 - 10 =
    ''' 4 characters gives " 407", trimmed to "407".
    ''' </summary>
    Private Function GetErrorFromPage(ByVal Pagebuffer As String) As String
        'look for <title>....  first.  If there, up the first word after error
        Try
            ' Seven is the length of "<title>", so StartNo lands on the first character of the
            ' title text.
            Const LenTitle As Long = 7
            Dim StartNo As Long
            Dim LeftBracketLoc As Long
            Dim ErrorFound As String

            StartNo = InStr(1, Pagebuffer, "<title>", CompareMethod.Text)
            If StartNo = 0 Then StartNo = 1 Else StartNo = StartNo + LenTitle
            ErrorFound = ""
            If StartNo Then
                For IDX As Long = StartNo To Len(Pagebuffer)
                    Dim CurChar As String = Mid(Pagebuffer, IDX, 1)
                    If CurChar = "<" Then Exit For
                    ErrorFound = ErrorFound & CurChar
                Next
                'get the first occurance of error

                StartNo = InStr(1, ErrorFound, "Error", CompareMethod.Text)
                If StartNo Then
                    StartNo = StartNo + 4
                    ErrorFound = Trim(Right(ErrorFound, Len(ErrorFound) - StartNo))
                End If
            End If
            'sharpen up for 407 errors
            If ErrorFound = "407" Then ErrorFound = "Http Error 407: Proxy Authentication Required"
            Return (ErrorFound)
        Catch ex As Exception
            HandleError(True, ex,, "GetErrorFromPage")
            Return ("")
        End Try
    End Function
    ''' <summary>
    ''' Finds "&lt;NAME=" with a case-sensitive search and returns the text up to the next "&gt;";
    ''' "&lt;VLIST=abc&gt;" gives "abc". If the tag is absent it returns an empty string. If no
    ''' "&gt;" follows, Mid gets a negative length and throws, which is logged and shown before an
    ''' empty string is returned.
    ''' </summary>
    Private Function GetPageTag(ByVal TagName As String, ByVal Pagebuffer As String) As String
        Dim IDX As Integer
        Dim OtherIDX As Integer
        Try
            TagName = "<" & TagName & "="
            IDX = InStr(1, Pagebuffer, TagName, CompareMethod.Binary)
            If IDX Then
                IDX = IDX + Len(TagName)
                OtherIDX = InStr(IDX, Pagebuffer, ">", CompareMethod.Binary)
                Return (Mid(Pagebuffer, IDX, OtherIDX - IDX))
            Else
                Return ("")
            End If
        Catch ex As Exception
            HandleError(True, ex,, "GetPageTag")
            Return ("")
        End Try
    End Function


    ''' <summary>
    ''' Flags entries by writing NeedToDownload into the caller's array, which is why it is passed
    ''' ByRef. A missing local file is flagged unless it is marked OIE, and an existing one is
    ''' flagged when VersionIsOlder says the server version is newer. Flags already set are never
    ''' cleared, and the result is True if any entry was flagged.
    ''' </summary>
    Public Function FilesAreOutOfDate(ByRef FilesToCheck() As FILE_LIST) As Boolean
        Dim LocalFileidx As Integer
        Dim LocalFile As String
        Dim FoundOutOfDateFiles As Boolean = False

        Try
            PostStatus("Evaluating local files....", StatusObj, StatusListObj)
            DebugOutput("in FilesAreOutOfDate, FoundOutOfDateFiles = " & FoundOutOfDateFiles.ToString & ", FilesToCheck.Length = " & FilesToCheck.Length.ToString)
            'go through the list and files to see if their versions are newer than the ones locally.
            For IDX As Integer = 1 To UBound(FilesToCheck)
                ' dgnin.dll is never considered unless FLData allows it, so it cannot be flagged
                ' or downloaded.
                If Not FLData.AllowDGN And LCase(FilesToCheck(IDX).FileName) = "dgnin.dll" Then Continue For
                'find the local file in our directory to see if it doesn't exist, or is older.
                LocalFile = FLPath & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName
                'File exists and is older - set flag to true, set flag to download for that file
                DebugOutput("FilesAreOutOfDate: LocalFile =  " & LocalFile)
                If Not File.Exists(LocalFile) Then
                    DebugOutput("file does not exist: " & LocalFile)
                    If Not FilesToCheck(IDX).DownloadOnlyIfExistsInFolder Then
                        FilesToCheck(IDX).NeedToDownload = True
                        FoundOutOfDateFiles = True
                        DebugOutput("NeedToDownload: " & LocalFile)
                    End If
                    'local df not there 
                Else
                    If VersionIsOlder(LocalFile, FilesToCheck(IDX).FileVersion) Then
                        DebugOutput("File version older: " & LocalFile)
                        FilesToCheck(IDX).NeedToDownload = True
                        FoundOutOfDateFiles = True
                    Else
                        DebugOutput("no need to download: " & LocalFile)

                    End If
                End If
            Next
            DebugOutput("finished FilesAreOutOfDate: " & FoundOutOfDateFiles)
            Return (FoundOutOfDateFiles)
        Catch ex As Exception
            HandleError(True, ex,, "FilesAreOutOfDate")
            Return (False)
        End Try
    End Function

    Public Function VersionIsOlder(ByVal LocalFile As String, ByVal VersionStr As String) As Boolean
        'here, we need to compare the vesion strings - M.m.b.p - RemoteFile>Local:Older otherwise Not
        Dim IDX As Integer
        Dim ThisChar As String
        Dim VerArray(3) As String
        Dim VerArrayIdx As Integer
        Dim FileVer As String

        Try
            DebugOutput("in VersionIsOlder, LocalFile=" & LocalFile & ", VersionStr=" & VersionStr)
            ' An empty server version or a missing local file is reported as older, so the file is
            ' downloaded.
            If VersionStr = "" Then DebugOutput("Version string empty") : Return (True)
            If Not File.Exists(LocalFile) Then DebugOutput("local file does not exist") : Return (True)
            DebugOutput("before GetFileVersionInfoSize")

            'this is to get the versionstring
            VerArrayIdx = 0
            ' Parts missing from the server string stay Nothing, which Val reads as 0. A fifth dot
            ' indexes past VerArray(3), and the caught exception makes the function return False.
            For IDX = 1 To Len(VersionStr)
                ThisChar = Mid(VersionStr, IDX, 1)
                If ThisChar = "." Then
                    VerArrayIdx += 1
                Else
                    VerArray(VerArrayIdx) &= ThisChar
                End If
            Next
            '1/4/13  should use FileMajorPart, FileMinorPart, FileBuildPart, FilePrivatePart
            'in .net ver.
            Dim fvi = FileVersionInfo.GetVersionInfo(LocalFile)
            ' The local version comes from the file's version resource fields, not its product
            ' version; FileVer is built only for the debug log.
            FileVer = fvi.FileMajorPart.ToString & "." & fvi.FileMinorPart.ToString _
                & "." & fvi.FileBuildPart.ToString & "." & fvi.FilePrivatePart.ToString
            DebugOutput("FileVer=" & FileVer & ", VersionStr=" & VersionStr)
            'now we have the VerArray, compare.
            If Val(VerArray(0)) > fvi.FileMajorPart Then
                DebugOutput("Version Is Older - FileMajorPart")
                Return (True)
            ElseIf Val(VerArray(0)) = fvi.FileMajorPart Then
                'now, go on to the next one
                If Val(VerArray(1)) > fvi.FileMinorPart Then
                    DebugOutput("Version Is Older - FileMinorPart")
                    Return (True)
                ElseIf Val(VerArray(1)) = fvi.FileMinorPart Then
                    'now, go on to the next one
                    If Val(VerArray(2)) > fvi.FileBuildPart Then
                        DebugOutput("Version Is Older - FileBuildPart")
                        Return (True)
                    ElseIf Val(VerArray(2)) = fvi.FileBuildPart Then
                        If Val(VerArray(3)) > fvi.FilePrivatePart Then
                            DebugOutput("Version Is Older - FilePrivatePart")
                            Return (True)
                        End If
                    End If
                End If
            End If

            DebugOutput("finished VersionIsOlder")
            Return (False)
        Catch ex As Exception
            HandleError(True, ex,, "VersionIsOlder")
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Path.GetTempPath returns a path ending in a separator, so callers can append file names
    ''' directly.
    ''' </summary>
    Private Function GetTmpPath() As String
        'in .net, just get temp path
        Return (System.IO.Path.GetTempPath)
    End Function
    ''' <summary>
    ''' For each flagged entry, downloads name.zip from DownloadWebSite plus Webdir into the temp
    ''' folder, extracts it into the matching updates subfolder, checks that the expected file
    ''' appeared, then deletes the zip and logs the file. An update copy within 4 hours of the
    ''' listed date is reused without downloading.
    ''' </summary>
    Public Function DownloadFiles(ByVal FilesToCheck() As FILE_LIST) As Integer
        'returns 1 for sucess, -1 for download failure, -2 for failure to unzip.
        Dim IDX As Integer
        Dim DownloadedZip As ZipFile
        Dim DL_Status As Integer = 1
        Dim ZipFileName As String
        Dim GotFile As Boolean = False
        Dim TmpPath As String

        Try
            DebugOutput("in DownloadFiles")
            PostStatus("Downloading updated files....", StatusObj, StatusListObj)
            TmpPath = GetTmpPath()
            If TmpPath = "" Then
                DebugOutput("Could not get a temp path!")
                MsgboxA("Could not get a temp path!")
                ' Returns 0, a value PerformUpdate does not handle, so no further status is posted
                ' for this failure.
                Return (0)
            ElseIf Right(TmpPath, 1) <> "\" Then
                TmpPath = TmpPath & "\"
            End If


            'JUST MAKE SURE WE HAVE A FOLDER - IF NOT, TRY TO CREATE.
            If Not Directory.Exists(LocalDownloadDir) Then
                Try
                    Directory.CreateDirectory(LocalDownloadDir)
                Catch ex As Exception
                    DebugOutput("You do not have the proper permissions to create a download folder!")
                    MsgboxA("You do not have the proper permissions to create a download folder!")
                    CloseAndRemoveMe()
                End Try
            End If
            DebugOutput("DownloadWebSite = " & DownloadWebSite)
            DebugOutput("UBound(FilesToCheck) = " & UBound(FilesToCheck))
            For IDX = 1 To UBound(FilesToCheck)
                If FilesToCheck(IDX).NeedToDownload Then
                    'check for folder existance
                    If FilesToCheck(IDX).LocalFolder <> "" Then
                        If Not Directory.Exists(LocalDownloadDir & FilesToCheck(IDX).LocalFolder) Then
                            Try
                                Directory.CreateDirectory(LocalDownloadDir & FilesToCheck(IDX).LocalFolder)
                            Catch ex As Exception
                                DebugOutput("You do not have the proper permissions to create a new folder in the download folder!")
                                MsgboxA("You do not have the proper permissions to create a new folder in the download folder!")
                                CloseAndRemoveMe()
                            End Try
                        End If
                    End If


                    GotFile = False
                    DebugOutput("NeedToDownload: " & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName)
                    ' An empty Then branch skips the download. List entries from XML carry the
                    ' default FileDate, which is never within 4 hours of a real file time, so they
                    ' are always downloaded.
                    If File.Exists(LocalDownloadDir & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName) _
                                    AndAlso Math.Abs(DateDiff("h", FilesToCheck(IDX).FileDate, FileDateTime(LocalDownloadDir & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName))) < 4 _
                                    Then
                    Else
                        PostStatus("Downloading: " & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName, StatusObj)
                        DebugOutput("Downloading: " & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName)
                        ' The zip name replaces the last three characters of the file name, so
                        ' "report.dll" becomes "report.zip" and "setup.exe" becomes "setup.zip".
                        ZipFileName = Microsoft.VisualBasic.Left(FilesToCheck(IDX).FileName, Len(FilesToCheck(IDX).FileName) - 3) & "zip"
                        'Change to our download site
                        Dim DownloadModeStr As String
                        ' Only the HTTP mode exists, so every file goes through
                        ' EasyHttp.HTTPDownload.
                        DownloadModeStr = "HTTP"
                        If DownloadModeStr = "HTTP" Then
                            If EasyHttp.HTTPDownload(DownloadWebSite & FilesToCheck(IDX).Webdir & ZipFileName, TmpPath & ZipFileName, "", "") Then
                                DebugOutput("HTTP Download Succeded: " & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName)
                                GotFile = True
                            Else
                                DebugOutput("HTTP Download failed: " & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName)
                                PostStatus("Download failed: " & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName, StatusObj, StatusListObj)
                                DL_Status = -1
                            End If
                            'check to see if we Got a file
                        End If
                        ' The first failed download ends the whole function with -1; files after
                        ' it in the list are not attempted.
                        If Not GotFile Then
                            Return (DL_Status)
                        End If

                        'now, unzip the file
                        If File.Exists(TmpPath & ZipFileName) Then
                            Try
                                DownloadedZip = ZipFile.Read(TmpPath & ZipFileName)
                            Catch ex As Exception
                                DebugOutput("Unzip read failed: " & FilesToCheck(IDX).FileName & ", " & ex.Message)
                                PostStatus("Unzip read failed: " & FilesToCheck(IDX).FileName, StatusObj, StatusListObj)
                                DeleteFile(TmpPath & ZipFileName)
                                ' An unreadable archive is deleted and ends the function with -2,
                                ' the only path that returns that value.
                                Return (-2)
                            End Try
                            If DownloadedZip.Count > 0 Then
                                Try
                                    ' Existing files in the updates subfolder are overwritten
                                    ' without asking, so a retry replaces partial results.
                                    DownloadedZip.ExtractAll(LocalDownloadDir & FilesToCheck(IDX).LocalFolder,
                                                       ExtractExistingFileAction.OverwriteSilently)
                                    If File.Exists(LocalDownloadDir & FilesToCheck(IDX).LocalFolder &
                                                   FilesToCheck(IDX).FileName) Then
                                        DebugOutput("Unzip was successful on " & ZipFileName)
                                    Else
                                        DebugOutput("Unzip failed: " & ZipFileName)
                                        PostStatus("Unzip failed: " & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName, StatusObj, StatusListObj)
                                        ' A missing expected file after extraction marks the run
                                        ' as failed but the loop goes on with the next entry.
                                        DL_Status = -1
                                    End If
                                Catch ex As Exception
                                    DebugOutput("Unzip failed: " & ZipFileName & ", " & ex.Message)
                                    PostStatus("Unzip failed: " & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName, StatusObj, StatusListObj)
                                    DL_Status = -1
                                End Try
                            Else
                                DebugOutput("Bad Zip file: " & ZipFileName)
                                PostStatus("Bad zip file for: " & FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName, StatusObj, StatusListObj)
                                DL_Status = -1
                            End If
                            'done with file
                            DownloadedZip.Dispose()
                            DeleteFile(TmpPath & ZipFileName)
                            'log that we updated the file
                            LogUpdate(FilesToCheck(IDX).LocalFolder & FilesToCheck(IDX).FileName)

                        Else
                            DebugOutput("DownloadThisFile did not fail but zip did not exist: " & ZipFileName)
                            DL_Status = -1
                            'error here, no outer zip file!
                        End If
                    End If
                End If

            Next

            Return (DL_Status)

        Catch ex As Exception
            HandleError(True, ex,, "DownloadFiles")
            Return (-1)
        End Try
    End Function

    ''' <summary>
    ''' Parses &lt;maint&gt;&lt;url&gt;…&lt;/url&gt;&lt;f os="…"&gt; entries with dir, fn, fd, fv,
    ''' oie and lf children into the list. It appends to the caller's array, and resets it first
    ''' unless Append is set. An entry is kept only when its os attribute matches an installed
    ''' engine DLL, or is "dual".
    ''' </summary>
    Public Sub CreateListOfFilesToCheckFromXML(ByVal ListFileBuffer As String, ByRef ListOfFiles() As FILE_LIST, Optional ByVal Append As Boolean = False)
        'here we will find files to add to the list - we will more likely, not add, and not take
        'needed files to avoid duplicaion problems.
        'we need to not add files for dll where a newer dgn version is installed
        'and just create a check here for 
        Dim Has32BitEngine As Boolean
        Dim Has64BitEngine As Boolean
        Dim OsMatchs As Boolean
        'make sure that we are reading in with utf-8
        'this is the default for xml.load
        Try
            Dim dom As New Xml.XmlDocument
            ' With no resolver, the document cannot pull in external DTDs or entities during
            ' LoadXml.
            dom.XmlResolver = Nothing
            dom.LoadXml(ListFileBuffer)
            If Not Append Then ReDim ListOfFiles(0)

            DebugOutput("in CreateListOfFilesToCheckFromXML")
            'we want to set needdownload to false if the db dll's and the dgn dlls are in the fldir
            Has32BitEngine = False
            Has64BitEngine = False

            If File.Exists(FLPath & "fleng32.dll") Then Has32BitEngine = True
            If File.Exists(FLPath & "flengine.dll") Then Has64BitEngine = True

            ' A missing url node makes SelectSingleNode return Nothing, and the InnerXml access
            ' throws into the outer handler, leaving the list empty.
            Dim node As Xml.XmlNode = dom.SelectSingleNode("//maint/url")
            DownloadWebSite = node.InnerXml
            If DownloadWebSite = "" Then
                HandleError(True, Nothing, "Failed to get a download website.", "CreateListOfFilesToCheckFromXML")
                Exit Sub
            End If
            Dim nodeList As Xml.XmlNodeList = dom.SelectNodes("//maint/f")
            For Each node In nodeList
                If node.ChildNodes.Count > 0 Then
                    Dim subnode As Xml.XmlNode
                    Dim ListIDX As Integer
                    ' Every f element with children must have an os attribute; one without it
                    ' throws and ends parsing at that entry.
                    Dim OS As String = node.Attributes("os").Value.ToString

                    ' For example, with only flengine.dll present, an entry with os="32" is
                    ' skipped, while os="64" and os="dual" are kept.
                    OsMatchs = ((Has32BitEngine And OS = "32") Or (Has64BitEngine And OS = "64") Or
                                OS = "dual")
                    If OsMatchs Then
                        ' The array grows by one per kept entry; UBound(ListOfFiles) equals
                        ' ListIDX afterwards, which the dir normalisation relies on.
                        ListIDX = UBound(ListOfFiles) + 1
                        ReDim Preserve ListOfFiles(ListIDX)


                        For Each subnode In node.ChildNodes
                            Select Case subnode.Name
                                Case "dir"
                                    ListOfFiles(ListIDX).Webdir = subnode.InnerXml
                                    If Not ListOfFiles(ListIDX).Webdir.StartsWith("/") Then
                                        ListOfFiles(ListIDX).Webdir = "/" & ListOfFiles(UBound(ListOfFiles)).Webdir
                                    End If
                                    If Not ListOfFiles(ListIDX).Webdir.EndsWith("/") Then
                                        ListOfFiles(ListIDX).Webdir = ListOfFiles(UBound(ListOfFiles)).Webdir & "/"
                                    End If
                                Case "fn"
                                    ListOfFiles(ListIDX).FileName = subnode.InnerXml
                                Case "fd"
                                    'this is the date in string format, not sure that ve have the proper time zone conversion here
                                Case "fv"
                                    ListOfFiles(ListIDX).FileVersion = subnode.InnerXml
                                Case "oie"
                                    ' The text is converted with VB's string-to-Boolean
                                    ' conversion, so values such as True or False are expected.
                                    ListOfFiles(ListIDX).DownloadOnlyIfExistsInFolder = subnode.InnerXml
                                Case "lf"
                                    ListOfFiles(ListIDX).LocalFolder = subnode.InnerXml
                            End Select
                        Next
                    End If
                End If

            Next

            DebugOutput("finished CreateListOfFilesToCheckFromXML, ListOfFiles.Length = " & ListOfFiles.Length.ToString)
        Catch ex As Exception
            HandleError(True, ex,, "CreateListOfFilesToCheckFromXML")
        End Try
    End Sub

    ''' <summary>
    ''' Parses the comma-separated text list or hands an XML list to
    ''' CreateListOfFilesToCheckFromXML. A first line with no comma sets DownloadWebSite. Each entry
    ''' line reads "webdir,file,date[,version[,OIE]]", and an empty webdir reuses the previous
    ''' line's. In Append mode, file names already in the list are skipped, compared without regard
    ''' to case.
    ''' </summary>
    Public Sub CreateListOfFilesToCheck(ByVal ListFileBuffer As String, ByRef ListOfFiles() As FILE_LIST, Optional ByVal Append As Boolean = False)
        Dim IDX As Integer
        Dim WorkString As String = ""
        Dim Params() As String
        Dim Count As Integer
        Dim ListStr As String
        Dim NewEntryOK As Boolean

        Try
            If Not Append Then ReDim ListOfFiles(0)
            ' A list shorter than 300 characters counts as no list; the array has already been
            ' reset unless Append is set.
            If ListFileBuffer.Length < 300 Then Exit Sub
            'if this is in XML format, openf up differently, but add only unique file names
            'otherwise, we shouldn't have anything but the other format.
            If ListFileBuffer.Substring(0, 10).Contains("<maint>") Then
                CreateListOfFilesToCheckFromXML(ListFileBuffer, ListOfFiles, Append)
                Exit Sub
            End If

            Dim ListFileReader As New IO.StringReader(ListFileBuffer)
            ListStr = ListFileReader.ReadLine()
            ' Reading stops at the first empty line as well as at the end, because ReadLine's
            ' Nothing compares equal to "" in VB.
            Do While ListStr <> ""
                NewEntryOK = True
                If ListStr <> "" Then
                    Count = StringCount(ListStr, ",", Params)
                    ' StringCount puts fields at indexes 1 to Count, so Params(1) is the server
                    ' folder, Params(2) the file name, Params(3) the date, Params(4) the version
                    ' and Params(5) the OIE flag.
                    If Count > 2 Then
                        If Append Then
                            For IDX = 1 To UBound(ListOfFiles)
                                If LCase(Params(2)) = LCase(ListOfFiles(IDX).FileName) Then
                                    NewEntryOK = False
                                    Exit For
                                End If
                            Next
                        End If
                        If NewEntryOK Then
                            ReDim Preserve ListOfFiles(UBound(ListOfFiles) + 1)
                            ' For example, "updates,a.dll,<date>" followed by ",b.dll,<date>"
                            ' gives b.dll the Webdir "/updates/".
                            If Params(1) = "" Then
                                Params(1) = WorkString
                            Else
                                WorkString = Params(1)
                            End If

                            ListOfFiles(UBound(ListOfFiles)).Webdir = Params(1)
                            If Not ListOfFiles(UBound(ListOfFiles)).Webdir.StartsWith("/") Then
                                ListOfFiles(UBound(ListOfFiles)).Webdir = "/" & ListOfFiles(UBound(ListOfFiles)).Webdir
                            End If
                            If Not ListOfFiles(UBound(ListOfFiles)).Webdir.EndsWith("/") Then
                                ListOfFiles(UBound(ListOfFiles)).Webdir = ListOfFiles(UBound(ListOfFiles)).Webdir & "/"
                            End If
                            ListOfFiles(UBound(ListOfFiles)).FileName = Params(2)
                            ' The date field is converted implicitly to Date; text that does not
                            ' convert throws, the handler logs it, and the remaining lines are not
                            ' read.
                            ListOfFiles(UBound(ListOfFiles)).FileDate = Params(3)
                            If Count > 3 Then ListOfFiles(UBound(ListOfFiles)).FileVersion = Params(4)
                            ListOfFiles(UBound(ListOfFiles)).DownloadOnlyIfExistsInFolder = False
                            If Count > 4 AndAlso Params(5) = "OIE" Then
                                ListOfFiles(UBound(ListOfFiles)).DownloadOnlyIfExistsInFolder = True
                            End If
                        End If
                    ElseIf Count = 1 And UBound(ListOfFiles) = 0 Then
                        DownloadWebSite = ListStr
                    End If
                End If
                ListStr = ListFileReader.ReadLine()
            Loop

        Catch ex As Exception
            HandleError(True, ex,, "CreateListOfFilesToCheck")
        End Try
    End Sub
    Private Sub SplitUrlPath(ByVal UrlPath As String, ByVal Server As String, ByVal RelPath As String)
        Dim IDX As Long

        Try
            If UrlPath <> "" Then
                IDX = InStr(1, UrlPath, "/", CompareMethod.Binary)
                If IDX Then
                    Server = Mid(UrlPath, 1, IDX - 1)
                    RelPath = Mid(UrlPath, IDX + 1, Len(UrlPath) - IDX)
                Else
                    Server = UrlPath
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex,, "SplitUrlPath")
        End Try
    End Sub
    ''' <summary>
    ''' Splits InputString at each Delimiter into ListArray starting at index 1, with index 0 left
    ''' empty, and returns the field count, which is delimiters plus one. For example "a,b,c"
    ''' returns 3 with "a", "b" and "c" in slots 1 to 3, and an empty string returns 1.
    ''' </summary>
    Private Function StringCount(ByVal InputString As String, ByVal Delimiter As String, ByRef ListArray() As String) As Integer
        Dim ListIDX As Integer = 1
        Dim ThisChar As String

        Dim ListSize As Integer = Len(InputString)
        ReDim ListArray(1)

        Try
            For IDX As Integer = 1 To Len(InputString)
                ThisChar = Mid(InputString, IDX, 1)
                If ThisChar = Delimiter Then
                    ListIDX += 1
                    ReDim Preserve ListArray(UBound(ListArray) + 1)
                Else
                    ListArray(UBound(ListArray)) = ListArray(UBound(ListArray)) & ThisChar
                End If
            Next
            Return (ListIDX)
        Catch ex As Exception
            HandleError(True, ex,, "StringCount")
            Return (ListIDX)
        End Try
    End Function

    ''' <summary>
    ''' Splits at the first occurrence of the delimiter. Mode 0 drops it, mode 1 keeps it at the end
    ''' of FirstString, and mode 2 keeps it at the start of SecondString. Returns the number of
    ''' non-empty parts, so "-3|text" in mode 0 gives "-3", "text" and 2. With no delimiter the
    ''' whole string becomes FirstString and the result is 1.
    ''' </summary>
    Public Function SplitString(ByVal StringToSplit As String, ByVal DelimiterStr As String, ByRef IncludeDelimiter As Integer, ByRef FirstString As String, ByRef SecondString As String) As Integer
        Dim IDX As Long
        Dim IDX2 As Long
        Dim ReturnVal = 0

        FirstString = ""
        SecondString = ""
        Try
            If StringToSplit = "" Or DelimiterStr = "" Then Return (ReturnVal)
            IDX = InStr(1, StringToSplit, DelimiterStr, CompareMethod.Binary)
            If IDX > 0 Then
                Select Case IncludeDelimiter
                    Case Is = 0
                        FirstString = Mid(StringToSplit, 1, IDX - 1)
                        IDX2 = IDX + Len(DelimiterStr)
                        SecondString = Mid(StringToSplit, IDX2, Len(StringToSplit) - IDX2 + 1)
                    Case Is = 1
                        FirstString = Mid(StringToSplit, 1, IDX + Len(DelimiterStr) - 1)
                        IDX2 = IDX + Len(DelimiterStr)
                        SecondString = Mid(StringToSplit, IDX2, Len(StringToSplit) - IDX2 + 1)
                    Case Is = 2
                        FirstString = Mid(StringToSplit, 1, IDX - 1)
                        SecondString = Mid(StringToSplit, IDX, Len(StringToSplit) - IDX + 1)
                End Select
                If FirstString <> "" Then ReturnVal = 1
                If SecondString <> "" Then
                    ReturnVal += 1
                End If
            Else
                ReturnVal = 1
                FirstString = StringToSplit
            End If
            Return (ReturnVal)
        Catch ex As Exception
            HandleError(True, ex,, "SplitString")
            Return (ReturnVal)
        End Try
    End Function

    ''' <summary>
    ''' Sets the label to the message and, when a text box is given, appends the message as a new
    ''' line. DoEvents then lets the form repaint during long steps that run on the UI thread.
    ''' </summary>
    Public Sub PostStatus(ByVal StatusMsg As String, ByVal LabelObj As Object, Optional ByVal ListObj As Object = Nothing)
        Try
            CType(LabelObj, LabelItem).Text = StatusMsg
            If ListObj IsNot Nothing Then
                With CType(ListObj, TextBoxX)
                    .Text = .Text & StatusMsg & vbCrLf
                End With
            End If
            Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex,, "PostStatus")
        End Try
    End Sub

    ''' <summary>
    ''' Appends a timestamped line to Maint_update.log in the application's updates folder. KillLog
    ''' deletes the log first, and a log over 200000 bytes is deleted and restarted. If that
    ''' deletion fails, the line is added to the existing log.
    ''' </summary>
    Public Sub LogUpdate(ByVal UpdateString As String, Optional ByVal KillLog As Boolean = False)
        Try
            ' The string already ends with a line break and WriteLine adds another, so entries are
            ' separated by blank lines.
            UpdateString = CStr(Now) & "  " & UpdateString & vbCrLf
            Dim LogFile As String = FLPath & "updates\Maint_update.log"
            If KillLog And File.Exists(LogFile) Then DeleteFile(LogFile)
            Dim LogStream As New FileStream(LogFile, FileMode.OpenOrCreate)
            If LogStream.Length > 200000 Then
                'kill this log, make a new one
                Try
                    LogStream.Close()
                    DeleteFile(LogFile)
                    LogStream = New FileStream(LogFile, FileMode.OpenOrCreate)
                Catch ex As Exception
                    'file must have busy - couldn't delete.
                    'In this case, we just append and hope for the best
                End Try
            End If
            Dim TxtWriter As New StreamWriter(LogStream)
            LogStream.Seek(0, SeekOrigin.End)
            TxtWriter.WriteLine(UpdateString)
            TxtWriter.Close()
            LogStream.Close()
        Catch ex As Exception
            HandleError(True, ex,, "LogUpdate")
        End Try
    End Sub


    ''' <summary>
    ''' Appends a line to FL_Maint.log in LogFolder, only while IsDebug is set. The text "clear" in
    ''' any case deletes the log and writes a header instead. The file is opened and closed on every
    ''' call, so lines already written stay on disk if the process stops. Errors are swallowed so
    ''' logging never interrupts the update.
    ''' </summary>
    Public Sub DebugOutput(ByVal OutputStr As String)
        Try
            If IsDebug Then
                Dim LogFile As String = LogFolder & "FL_Maint.log"
                If LCase(OutputStr) = "clear" Then
                    If File.Exists(LogFile) Then DeleteFile(LogFile)
                    OutputStr = Now.ToString
                    OutputStr &= vbCrLf & "Version: " & Application.ProductVersion
                    OutputStr &= vbCrLf & "EXE: " & Application.ExecutablePath
                    OutputStr &= vbCrLf & "DebugRev: " & DebugVersion
                    OutputStr &= vbCrLf & ".NET Version: " & Environment.Version.ToString
                    OutputStr &= vbCrLf
                End If
                Dim LogStream As New FileStream(LogFile, FileMode.OpenOrCreate)
                Dim TxtWriter As New StreamWriter(LogStream)
                LogStream.Seek(0, SeekOrigin.End)
                TxtWriter.WriteLine(OutputStr)
                TxtWriter.Close()
                LogStream.Close()
            End If
        Catch ex As System.Security.SecurityException
            ' Permission problems turn debug logging off for the rest of the run instead of
            ' failing on every later call.
            IsDebug = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes a timestamped entry (procedure, message and full exception text) to
    ''' FL_Maint_Error.log, copies a short form to the debug log, and, when DisplayMsg is set, shows
    ''' a message. In debug mode the message is the full exception text, otherwise ErrorStr or the
    ''' exception message. When LogFolder is empty it returns before logging or showing anything.
    ''' </summary>
    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal exObj As Exception, Optional ByVal ErrorStr As String = "", Optional ByVal Procedure As String = "")
        Dim MsgText As String
        Dim LogText As String = ""
        Try
            If LogFolder = "" Then Exit Sub
            Dim LogFile As String = LogFolder & "FL_Maint_Error.log"
            Dim LogStream As New FileStream(LogFile, FileMode.OpenOrCreate)
            ' Keeps the error log under 200000 bytes by deleting it and starting over; if deletion
            ' fails, the new entry goes into the existing file.
            If LogStream.Length > 200000 Then
                'kill this log, make a new one
                Try
                    LogStream.Close()
                    DeleteFile(LogFile)
                    LogStream = New FileStream(LogFile, FileMode.OpenOrCreate)
                Catch ex As Exception
                    'file must have busy - couldn't delete.
                End Try
            End If


            'construct the string for the log file.  Those for user will be different
            MsgText = Now.ToShortDateString & " " & Now.ToShortTimeString
            If Procedure <> "" Then MsgText &= " Procedure: " & Procedure

            ' An explicit ErrorStr takes precedence over the exception's message for the summary,
            ' while the full exception text is still added as the Debug line.
            If ErrorStr <> "" Then
                LogText = ErrorStr
                MsgText &= " Error: " & ErrorStr
            ElseIf Not exObj Is Nothing Then
                MsgText &= " Error: " & exObj.Message
                LogText = exObj.Message
            End If
            If Not exObj Is Nothing Then MsgText &= vbCrLf & " Debug: " & exObj.ToString
            MsgText &= vbCrLf

            Dim TxtWriter As New StreamWriter(LogStream)
            LogStream.Seek(0, SeekOrigin.End)
            TxtWriter.WriteLine(MsgText)
            TxtWriter.Close()
            LogStream.Close()
            If IsDebug Then
                If ErrorStr <> "" Then
                    LogText = "Error: " & ErrorStr
                ElseIf Not exObj Is Nothing Then
                    LogText = "Error: " & exObj.Message
                End If
                DebugOutput(LogText)
            End If
        Catch ex As Security.SecurityException
            'if we don't have permission, just to a msgbox
            MsgboxA("No permission to write to error log file!")
        Catch ex As Exception
            MsgboxA("No permission to write to error log file!, " & ex.ToString)
        End Try
        Try
            If DisplayMsg Then
                If IsDebug Then
                    If Not exObj Is Nothing Then
                        LogText = exObj.ToString
                    Else
                        LogText = ErrorStr
                    End If
                Else
                    If ErrorStr <> "" Then
                        LogText = ErrorStr
                    ElseIf Not exObj Is Nothing Then
                        LogText = exObj.Message
                    End If
                End If
                MsgboxA(LogText)

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the message in MessageBoxForm, titled AppTitle when no title is given, and returns its
    ''' dialog result. PerformUpdate compares that result with DialogResult.No.
    ''' </summary>
    Public Function MsgboxA(ByVal Msg As String, Optional ByVal Title As String = Nothing, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly) As DialogResult
        'first, get the window style
        If Title = Nothing Then Title = AppTitle
        Using MessageBox As New MessageBoxForm
            MessageBox.Text = Title
            MessageBox.Message = Msg
            MessageBox.Buttons = Buttons
            Return (MessageBox.ShowDialog())
        End Using

    End Function

End Module
