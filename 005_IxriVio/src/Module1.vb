' Starts the application and holds the state shared across the program. Main2 first picks a
' settings folder from an ini file beside the executable and sets up log files. It then checks the
' native tools library and the install signature, and takes one of three paths: hand off to an
' instance that is already running, print the files from the command line and exit, or create and
' show the main form. The order of these steps matters: gVars.Version is set first because every
' versioned name is built from it, the log paths exist before most DebugOutput calls, and FLData
' is read before the title and signature checks use it. The module fields hold the objects created
' here, such as the settings readers, the callback delegates, the message window and the main
' form, and code elsewhere uses them.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading
Imports System.Text
Imports FLSymbolControl
Imports RedlineEntityControl
Imports Microsoft.Win32
Imports DevComponents.DotNetBar
Imports FL_Update_Notifier
Imports System.Drawing.Printing

Partial Module Module1

    Const cSet = CharSet.Unicode
    Const eSpell As Boolean = False 'False = Excite, True = ESpeller
#If Is64BitProcess Then
    Const Tools_Dll As String = "fltools.dll"
#Else
    Const Tools_Dll As String = "fltools.dll"
#End If

    Public frmMain As MainForm
    Public InFormLoad As Boolean
    ''' <summary>
    ''' Created in Main2 only on the interactive path, after the check that hands off to another
    ''' instance.
    ''' </summary>
    Public WithEvents FL_Wind_Collection As GalriNexWindowCollection
    ''' <summary>
    ''' Passed as the channel argument to every Declare_APIs call made by the keyboard shortcuts
    ''' below.
    ''' </summary>
    Public gChannel As Integer
    Public DirPanel As Directory_Panel

    Dim FL_EventQ As New Queue()
    Dim InCreatePreviewObject As Boolean = False
    Public AppIsActive As Boolean = False
    Public IsDebug As Boolean = False
    Public MenuHasBeenCreated As Boolean = False
    Public FormBackgroundColor As System.Drawing.Color = System.Drawing.Color.FromArgb(240, 244, 243)   'AliceBlue
    Public LoadingToolDefinition As Boolean = False
    Public IncmDockBarPopUp As Boolean = False
    Public FLUser As AppSettings
    Public GalriNexINI As AppSettings
    Public StatusBar As StatusBarHandler
    Public gVars As GLOBAL_VARS
    ''' <summary>
    ''' These two delegates are kept in module-level fields so they stay reachable for the life of
    ''' the process. A delegate that only unmanaged code refers to can be garbage collected.
    ''' </summary>
    Public FLEVENT_Delegate As EventCallBackEx
    Public FLCOORDS_Delegate As CoordsCallBack
    Public RightClickContextObj As RightClickAction


    Public PrintForm As Windows.Forms.Form
    Public UsePrintDialog As Integer 'if zero, don't use default printer dialog
    ''' <summary>
    ''' Main2 sizes this array to one slot. An upper bound of 0 means "no files to print", so real
    ''' entries are counted from index 1.
    ''' </summary>
    Public gListOfFiles() As String
    Public FFObj As FilesFilterObject
    Public TempDir As String
    Public RedlineSessionColors() As ColorNames
    Public MapiObj As MAPI
    Public FLData As FLDATASTRUCT
    Public flPerm As FL_PERMISSIONS
    Public ThumbNailObj As PreviewClass
    Public WithEvents GroupsObj As GroupsClass
    Public LastViewedObj As LastViewedClass
    ''' <summary>
    ''' Main2 resets this to a single slot during startup, in the same way as gListOfFiles.
    ''' </summary>
    Public CopiedFiles() As String
    Public WithEvents MsgWindow As MessageWindowClass
    Public PreviewObj As FLBitmapClass
    Public frmSearch As SearchForFilesForm
    Public TextMeasurer As MeasureTextClass
    Public LastArcUsed As String
    Public FL_BG_Exceptions() As BG_Exception
    Public OneTimeErrorsThrown As FL_Errors_Thrown
    Public frmStartup As StartupForm
    Public RestoringFromStandby As Boolean
    ''' <summary>
    ''' Uses the same convention as gListOfFiles: UBound 0 means no commands, and Main2 calls
    ''' ProcessCommands only when the upper bound is above 0.
    ''' </summary>
    Public CommandsToProcess() As COMMANDLINE_CMDS
    Public WithEvents DDEobj As DDEServerClass
    Public LinkRollOverObj As LinkRollOverClass
    Public DefaultSelectedTabName As String
    Public OverLookObj As OverLookClass
    Public LayerObj As LayersClass
    Public LayoutViewsObj As LayoutViewsClass
    Public SymbolObj As FLSymbolControl.FLSymbolControl
    Public RedlineEntitiesObj As RedlineEntityControl.RedlineEntityControl
    Public DemoHasPrinted As Boolean
    Public DemoHasExported As Boolean
    Public SplashFrm As DummyForm
    Public debugRev As Integer

    ''' <summary>
    ''' The global atom functions are declared Unicode, so strings are marshalled as UTF-16 to the
    ''' wide-character entry points.
    ''' </summary>
    Public Declare Unicode Function GlobalAddAtom Lib "kernel32.dll" (ByVal lpString As String) As UShort
    Public Declare Function GlobalDeleteAtom Lib "kernel32.dll" (ByVal nAtom As UShort) As UShort
    Public Declare Unicode Function GlobalGetAtomName Lib "kernel32.dll" (ByVal nAtom As UShort, ByVal lpBuffer As StringBuilder, ByVal nSize As Integer) As Integer
    Private Declare Unicode Function FindWindow Lib "user32.dll" (ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpWindowName As String) As IntPtr
    Private Declare Unicode Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    Public Declare Unicode Function PostMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    Public Declare Function SetForegroundWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
    Public Declare Function SetActiveWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
    Public Declare Function BringWindowToTop Lib "user32.dll" (ByVal hwnd As IntPtr) As Integer
    ''' <summary>
    ''' Called by BringWindowToFront to change the window's z-order without moving or resizing it.
    ''' </summary>
    Private Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Integer
    ''' <summary>
    ''' These are entry points in the native tools library. Main2 also logs this library's file
    ''' version and loads it explicitly with LoadLibrary.
    ''' </summary>
    Private Declare Function GetControl Lib "fltools.dll" (ByVal Index As Integer) As IntPtr
    Private Declare Function FTPSitesDlgRun Lib "fltools.dll" (ByVal idlg As IntPtr, ByVal hWndParent As IntPtr) As IntPtr
    Private Declare Unicode Function CreateShortCut Lib "fltools.dll" (ByVal pszLaunchPath As String, ByVal pszArguments As String, ByVal pszShortcutFile As String, ByVal pszDesc As String) As Integer
    Public Declare Unicode Function GetPaletteIndex2 Lib "fltools.dll" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByRef CurColorNum As Integer, ByVal RGBstr As StringBuilder, ByVal ColorName As StringBuilder) As Integer
    Public Declare Unicode Function GetColorInfo2 Lib "fltools.dll" (ByVal ColorNum As Integer, ByVal szRGBVal As StringBuilder, ByVal szColorName As StringBuilder) As Integer

    ''' <summary>
    ''' Unknown is the value GetOSVersion returns for any platform or version number that it does
    ''' not map.
    ''' </summary>
    Public Enum OS
        Win95
        Win98
        WinNT351
        WinNT40
        Win2000
        WinMe
        WinXP
        Win2003Server
        Vista
        Win7
        Win2008Server
        Win8
        Win81
        Win10
        Unknown
    End Enum

    ''' <summary>
    ''' Sets the window to HWND_TOPMOST (-1) and then to HWND_NOTOPMOST (-2), with flags 3
    ''' (SWP_NOSIZE or SWP_NOMOVE). This lifts the main window above all others, then removes the
    ''' topmost flag so it does not stay pinned on top. Its position and size are unchanged. frmMain
    ''' must already exist.
    ''' </summary>
    Public Sub BringWindowToFront()
        DebugOutput("in BringWindowToFront")
        SetWindowPos(frmMain.Handle, New IntPtr(-1), 0, 0, 0, 0, 3)
        SetWindowPos(frmMain.Handle, New IntPtr(-2), 0, 0, 0, 0, 3)
        SetActiveWindow(frmMain.Handle)
        DebugOutput("finished BringWindowToFront")
    End Sub

    ''' <summary>
    ''' In VB a Nothing string compares equal to "", so both an omitted title and an empty title
    ''' fall back to gVars.AppTitle. Calls made early in Main2, such as the debug-log notice, get
    ''' whatever AppTitle holds at that moment. The Using block disposes the dialog even though
    ''' Return happens inside it.
    ''' </summary>
    Public Function MsgboxA(ByVal Msg As String, Optional ByVal Title As String = Nothing, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly) As DialogResult
        If Title = Nothing Then
            Title = gVars.AppTitle
        End If
        Using frm As New MessageBoxForm
            frm.Text = Title
            frm.Message = Msg
            frm.Buttons = Buttons
            Return frm.ShowDialog()
        End Using
    End Function

    ''' <summary>
    ''' Dispatches global shortcut keys. F5, F11 and F12 act with no modifier check. The letter keys
    ''' act only when Ctrl is held; otherwise they do nothing. Only unmatched keys set e.Handled to
    ''' False; matched keys leave Handled as the caller passed it.
    ''' </summary>
    Public Sub MessageFilter_KeyDown(ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.F5
                RefreshFileList()
                If GroupsObj IsNot Nothing Then
                    GroupsObj.Refresh()
                End If
            Case Keys.F11
                Tools.F11_Function()
            Case Keys.F12
                Tools.F12_Function()
            Case Keys.B
                If e.Control Then
                    Declare_APIs.DrawDwgFile(gChannel, "")
                End If
            Case Keys.I
                If e.Control Then
                    ' The settings dialog is shown modally with the main form as its owner.
                    Dim frm As New INISettingsForm
                    frm.ShowDialog(frmMain)
                End If
            Case Keys.R
                If e.Control Then
                    Declare_APIs.ShowVersions(frmMain.Handle)
                End If
            Case Keys.T
                If e.Control Then
                    Declare_APIs.SendFLCommand(gChannel, eFL_Cmd.VIRTALL, 0)
                End If
            Case Keys.V
                If e.Control Then
                    Tools.CTRL_V_Proc()
                End If
            Case Keys.F
                If e.Control Then
                    ' Only the status values 1 and 2 from the connection query turn on pick mode;
                    ' any other value leaves the command unsent.
                    Dim status As Integer = Declare_APIs.GetFLStatus(gChannel, eFL_Stat.DB_CONNECTED)
                    If status = 1 Or status = 2 Then
                        Declare_APIs.SendFLCommand(gChannel, eFL_Cmd.FI_INTRP_PICK_MODE, 0)
                    End If
                End If
            Case Keys.P
                If e.Control Then
                    PrintProc()
                End If
            Case Else
                e.Handled = False
        End Select
    End Sub

    Public Sub MessageFilter_KeyUp(ByVal e As KeyEventArgs)
    End Sub

    ''' <summary>
    ''' Get version of windows you are running on. 
    ''' Yes I know Microsoft doesn't recommend using Environment.OSVersion, 
    ''' however, the information returned for XP isn't enough to distinguish
    ''' between Home and Pro.
    ''' </summary>
    ''' <returns>Value of Enum OS</returns>
    ''' <remarks></remarks>
    Public Function GetOSVersion() As OS
        ' Maps OSVersion in two levels: the platform, then the major version, then the minor
        ' version. For example, Win32NT 6.1 gives Win7 and Win32NT 5.1 gives WinXP. Any exception
        ' is logged and the function returns Unknown.
        Try
            Select Case Environment.OSVersion.Platform
                Case PlatformID.Win32Windows
                    ' Test for the Windows 95, 98, or Me.
                    Select Case (Environment.OSVersion.Version.Minor)
                        Case 0
                            Return OS.Win95
                        Case 10
                            Return OS.Win98
                        Case 90
                            Return OS.WinMe
                    Case Else
                        Return OS.Unknown
                    End Select
                Case PlatformID.Win32NT
                    'Test for the Windows NT 3.51 or Windows NT 4.
                    Select Case (Environment.OSVersion.Version.Major)
                        Case 3
                            Return OS.WinNT351
                        Case 4
                            Return OS.WinNT40
                        Case 5
                            Select Case (Environment.OSVersion.Version.Minor)
                                Case 0
                                    Return OS.Win2000
                                Case 1
                                    Return OS.WinXP
                                Case 2
                                    Return OS.Win2003Server
                                Case Else
                                    Return OS.Unknown
                            End Select
                        Case 6
                            Select Case (Environment.OSVersion.Version.Minor)
                                Case 0
                                    ' Versions 6.0 share one number between a client release and a
                                    ' server release. InStr returns 0 when "Vista" is absent from
                                    ' the full OS name, so every other 6.0 system is reported as
                                    ' the server release.
                                    If InStr(My.Computer.Info.OSFullName, "Vista") > 0 Then
                                        Return OS.Vista
                                    Else
                                        Return OS.Win2008Server
                                    End If
                                Case 1
                                    Return OS.Win7

                                Case 2
                                    Return OS.Win8
                                Case 3
                                    Return OS.Win81
                                Case Else
                                    Return OS.Unknown
                            End Select
                        Case Else
                            Return OS.Unknown
                    End Select
                Case Else
                    Return OS.Unknown
            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "GetOSVersion")
            Return OS.Unknown
        End Try
    End Function

    Public Sub Main2()

        Try

            ' This must come first. The message window name, tool file, settings folder, log names
            ' and signature are all built from it; for example, Version 15 gives "FL15_MSGWINDOW"
            ' and "FL15Tools.dat".
            gVars.Version = 15
            gVars.AppIsClosed = False
            Dim AppName As String
            AppName = "GalriNex"
            ' CheckForAnotherFLInstance looks up this name to find a running instance.
            Dim AppMsgWindowName As String = "FL" & gVars.Version.ToString & "_MSGWINDOW" 'for only one instance to run at a time....
            DefaultSelectedTabName = "tbFiles"
            gVars.ToolBarDatFile = "FL" & gVars.Version.ToString & "Tools.dat"
            debugRev = 13

            gVars.NET_FrameworkVersion = Environment.Version.ToString

            ReDim CommandsToProcess(0)
            ' AppPath is the folder of the executing assembly, with no trailing separator. The ini
            ' file and fltools.dll are looked up there with an explicit "\".
            Dim EXEPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            gVars.AppPath = Path.GetDirectoryName(EXEPath)
            '------start with reading ini to find what folder to use

            GalriNexINI = New AppSettings(True)
            GalriNexINI.UseINI = True
            GalriNexINI.FileName = gVars.AppPath & "\galrinex.ini"
            GalriNexINI.Section = "GALRINEX"

            ' galrinex.ini next to the executable picks the base folder. An absent key or any
            ' unknown value falls back to the roaming ApplicationData folder.
            Dim szLocation As String = GalriNexINI.ReadString("IniLocation", "CSIDL_APPDATA")
            Select Case szLocation
                Case "CSIDL_LOCAL_APPDATA"
                    gVars.AppSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                Case "CSIDL_COMMON_APPDATA"
                    gVars.AppSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                Case "CSIDL_APPDATA"
                    gVars.AppSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                Case Else
                    gVars.AppSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            End Select
TryAppDataFolder:
            ' Appends the vendor and versioned product subfolder, ending in a separator. For
            ' example, a roaming folder becomes "...\Roaming\...\... V15\", so "Logs\" can be
            ' appended directly.
            gVars.AppSettingsFolder = gVars.AppSettingsFolder & "\Dordevel Software\GalriNex V" & gVars.Version.ToString & "\"
            ReDim CopiedFiles(0)
            ReDim gListOfFiles(0)

            GetBuildType()

            InFormLoad = True

            gVars.ColorPaletteSize = New Size(288, 138)
            gVars.FormColors = New FormColorsClass

            ' If the log folder cannot be created, a plain message box is shown and startup
            ' continues.
            gVars.LogFolder = gVars.AppSettingsFolder & "Logs\"
            If Not Directory.Exists(gVars.LogFolder) Then
                Try
                    Directory.CreateDirectory(gVars.LogFolder)
                Catch ex As Exception
                    MsgBox("Cannot create the log folder: " & vbCrLf & Chr(34) & gVars.LogFolder & Chr(34))
                End Try
            End If

            ' For Version 15 these become "FL15_Error.log" and "FL15_Progress.log" inside the Logs
            ' folder.
            gVars.ErrorLogFile = gVars.LogFolder & "FL" & gVars.Version.ToString & "_Error.log"
            gVars.DebugLogFile = gVars.LogFolder & "FL" & gVars.Version.ToString & "_Progress.log"
            DebugOutput("clear")
            DebugOutput(".NET Version = " & Environment.Version.ToString)

            ' GetVersionInfo throws if the library file is missing. That happens before the
            ' LoadLibrary check below, and the general Catch then ends startup.
            Dim vi As FileVersionInfo = FileVersionInfo.GetVersionInfo(gVars.AppPath & "\fltools.dll")
            DebugOutput("FLTOOLS Ver= " & vi.FileMajorPart.ToString & "." & vi.FileMinorPart.ToString & "." & vi.FileBuildPart.ToString & "." & vi.FilePrivatePart.ToString)

            ParseCommandLine("")
            '---determine some info on the app-used during start-up procedures

            InitializeGlobalVars()
            If IsDebug Then
                MsgboxA("Progress Log: '" & gVars.DebugLogFile & "'")
            End If
            DebugOutput("before ReadFLData")

            ' The later startup code reads the FLData fields IsFLProfessional, Signature and
            ' NetworkCountType, so they are used only after this read succeeds. End terminates the
            ' process at once, without calling CloseApplication.
            If Not ReadFLData(0) Then
                HandleError(True, Nothing, "A necessary DLL is missing in this application!", "Main")
                End
            End If

            If FLData.IsFLProfessional = 1 Then
                gVars.AppTitle = "GalriNex Pro V" & Trim(Str(gVars.Version))
            Else
                gVars.AppTitle = "GalriNex Plus V" & Trim(Str(gVars.Version))
            End If

            gVars.AppTitle = Data_GetAppTitle(gVars.AppTitle)

            ' Str(15) gives " 15" with a leading space for the sign, and Trim removes it, so the
            ' expected signature is "GALRINEX15".
            If FLData.Signature <> "GALRINEX" & Trim(Str(gVars.Version)) Then
                HandleError(True, Nothing, "An improper installation was detected!", "Main")
                End
            End If
            ' A zero handle means the library could not be loaded, and the process ends at once.
            gVars.FLToolsHandle = LoadLibrary(gVars.AppPath & "\fltools.dll")

            If gVars.FLToolsHandle = IntPtr.Zero Then
                HandleError(True, Nothing, "Cannot load FLTOOLS!", "Main")
                End
            End If

            FLUser = New AppSettings(True)
            FLUser.IsGalriNex = True

            CheckForProperInstallation()

            ' IR_Standby defaults to 1 only for network installs whose NetworkCountType is 0, and
            ' to 0 in every other case. A value stored in the user settings overrides either
            ' default.
            If gVars.IsNetwork And FLData.NetworkCountType = 0 Then
                gVars.UseStandbyMode = CBool(FLUser.ReadInt("IR_Standby", 1))
            Else
                gVars.UseStandbyMode = CBool(FLUser.ReadInt("IR_Standby", 0))
            End If
            gVars.UseStealthMode = CBool(FLUser.ReadInt("IR_Preload", 0))
            gVars.UseDDE = CBool(FLUser.ReadInt("UseDDE", 0))
            DebugOutput("gVars.UseDDE = " & gVars.UseDDE)

            ' Stealth mode forces standby mode. Standby then makes the interactive path hand off
            ' to any running instance.
            If gVars.InStealthMode Then
                gVars.InStandbyMode = True
            End If

            gVars.DontAllowSecondInstance = False
            ' The default of 1 disallows second instances. Any stored value other than 1 allows
            ' them.
            If FLUser.ReadInt("DontAllowSecondInstance", 1) = 1 Then
                gVars.DontAllowSecondInstance = True
            End If
            DebugOutput("DontAllowSecondInstance = " & gVars.DontAllowSecondInstance)
            Dim mx As Mutex = Nothing
            ' The first lookup runs without the lock. If no instance is found, the named mutex
            ' makes two processes starting at once take turns. The second process waits until the
            ' first has created its message window and released the mutex, and its repeat lookup
            ' then finds the first.
            Dim PrevInstanceHndl As IntPtr = CheckForAnotherFLInstance(AppMsgWindowName)

            If PrevInstanceHndl = IntPtr.Zero Then
                mx = New Mutex(False, "ChkPrevInstance")
                mx.WaitOne()
                PrevInstanceHndl = CheckForAnotherFLInstance(AppMsgWindowName)
            End If
            DebugOutput("PrevInstanceHndl = " & PrevInstanceHndl.ToString)
            ' The message window, and the DDE server when it is enabled, are created unless second
            ' instances are disallowed and another instance was found. With
            ' DontAllowSecondInstance False they are created even when another instance is
            ' running.
            If (Not (gVars.DontAllowSecondInstance And PrevInstanceHndl <> IntPtr.Zero)) Then
                MsgWindow = New MessageWindowClass
                AddHandler MsgWindow.MessageReceived, AddressOf MsgWindow_MessageReceived
                DebugOutput("MsgWindow.Handle: " & MsgWindow.Handle.ToString)
                ' This is set True here and set back to False only on the interactive path, so it
                ' stays True when the process runs in print-and-exit mode.
                gVars.QueueIncomingPrintJobs = True
                If gVars.UseDDE Then
                    DDEobj = New DDEServerClass(AppName, "")
                    If DDEobj IsNot Nothing Then
                        DebugOutput("DDE is running")
                        AddHandler DDEobj.DDE_ExecuteReceived, AddressOf DDE_Execute_Received
                    Else
                        DebugOutput("DDE failed")
                    End If
                End If
            End If

            ' The mutex is released only after the message window exists, so a waiting process's
            ' repeat lookup can see this instance.
            If Not mx Is Nothing Then
                mx.ReleaseMutex()
                mx.Close()
            End If

            ' GetTempPath ends with a separator, so this yields e.g. "...\Temp\GalriNex" with no
            ' trailing separator.
            gVars.FL_TempPath = Path.GetTempPath & "GalriNex"
            If Not Directory.Exists(gVars.FL_TempPath) Then
                Try
                    Directory.CreateDirectory(gVars.FL_TempPath)
                Catch ex As Exception
                    HandleError(False, ex, "", "Main - create temp folder")
                    ' If the subfolder cannot be created, the system temp folder itself is used
                    ' instead.
                    gVars.FL_TempPath = Path.GetTempPath & "\"
                End Try
            End If

            ReDim RedlineSessionColors(0)
            ' Using the last directory is on by default. When it is off, InitialWorkingDir keeps
            ' whatever value it already had.
            If FLUser.ReadInt("UseLastDirectory", 1) = 1 Then
                gVars.UseLastDir = True
                gVars.InitialWorkingDir = FLUser.ReadString("LastDirectory", "")
            End If

            DebugOutput("From INI: UseLastDirectory = " & gVars.UseLastDir & ", InitialWorkingDir = " & gVars.InitialWorkingDir)
            ' If the working directory is still empty, it falls back to the process current
            ' directory and then to the executable's folder.
            If gVars.InitialWorkingDir = "" Then
                gVars.InitialWorkingDir = Environment.CurrentDirectory
                If gVars.InitialWorkingDir = "" Then
                    gVars.InitialWorkingDir = gVars.AppPath
                End If
            End If

            DebugOutput("UseLastDirectory = " & gVars.UseLastDir & ", InitialWorkingDir = " & gVars.InitialWorkingDir)
            FLEVENT_Delegate = New EventCallBackEx(AddressOf FL_EventCallBack)
            FLCOORDS_Delegate = New CoordsCallBack(AddressOf GalriNexCoordsCallBack)
            DebugOutput("gVars.ShutDownAfterPrinting = " & gVars.ShutDownAfterPrinting)
            ' This is the print-and-exit path, and the main form is never created on it. With no
            ' files listed it closes at once. Otherwise it hands off to a running instance when
            ' second instances are disallowed, or it checks IsOKToRun and prints the command-line
            ' files.
            If gVars.ShutDownAfterPrinting Then
                GroupsObj = New GroupsClass
                DebugOutput("UBound(gListOfFiles) = " & UBound(gListOfFiles))
                If UBound(gListOfFiles) = 0 Then
                    DebugOutput("No files to Print!")
                    CloseApplication()
                    Exit Sub
                Else
                    If (gVars.DontAllowSecondInstance And PrevInstanceHndl <> IntPtr.Zero) Then
                        SwitchToPrevInstance(PrevInstanceHndl)
                        Exit Sub
                    End If
                    If Not IsOKToRun() Then
                        CloseApplication()
                        Exit Sub
                    End If

                    DebugOutput("Main2 UBound(CommandsToProcess) = " & UBound(CommandsToProcess))
                    DebugOutput("Main2 calling PrintCommandLine")
                    PrintCommandLine()
                End If

            Else
                ' This is the interactive path. It hands off when either setting applies; for
                ' example, standby mode on with second instances allowed still switches to a
                ' running instance.
                gVars.QueueIncomingPrintJobs = False
                If gVars.DontAllowSecondInstance Or gVars.InStandbyMode Then
                    If (PrevInstanceHndl <> IntPtr.Zero) Then
                        SwitchToPrevInstance(PrevInstanceHndl)
                        Exit Sub
                    End If
                End If
                DebugOutput("before New GalriNexWindowCollection")
                FL_Wind_Collection = New GalriNexWindowCollection
                DebugOutput("before IsOKToRun")
                If Not IsOKToRun() Then
                    DebugOutput("*** IsOKToRun = false")
                    CloseApplication()
                    Exit Sub
                Else
                    ' Permissions and any queued command-line commands are handled before the main
                    ' form is constructed.
                    GetFLPermissions()
                    DebugOutput("after IsOKToRun")
                    If UBound(CommandsToProcess) > 0 Then
                        ProcessCommands(True)
                    End If

                    ' SetMainVars runs after the main form and the right-click handler exist.
                    frmMain = New MainForm
                    frmMain.Text = gVars.AppTitle
                    RightClickContextObj = New RightClickAction
                    SetMainVars()
                    FFObj = New FilesFilterObject(True)
                    If FFObj Is Nothing Then
                        HandleError(True, Nothing, "Could not create a FilesFilterObject!", "Main - create temp folder")
                        CloseApplication()
                    End If

                    GetSavedSettings()
                    GetTotalScreenRect()
                    DebugOutput("before FLUser.WriteString(""fllaunch"", EXEPath)")
                    ' The launch path and the Environment.TickCount value are saved to the user
                    ' settings. TickCount is milliseconds since system start and can wrap to a
                    ' negative value.
                    gVars.TickCount = Environment.TickCount
                    FLUser.WriteString("fllaunch", EXEPath)
                    FLUser.WriteString("TickCount", gVars.TickCount.ToString)

                    ' FirstUsed is written only when it is still empty, so the first launch's
                    ' timestamp is kept.
                    If FLUser.ReadString("FirstUsed", "") = "" Then
                        FLUser.WriteString("FirstUsed", Now.ToString())
                    End If

                    ' CreateSubKey opens or creates each of the three current-user keys. Each key
                    ' is closed before the next one is opened, and Finally closes the last one
                    ' held. Failures are logged and startup continues.
                    Try
                        Dim key As RegistryKey = Nothing
                        key = Registry.CurrentUser.CreateSubKey("Software\Dordevel Software\GalriNex\64Bit")
                        If Not key Is Nothing Then
                            Try
                                key.SetValue("CurVer", gVars.Version.ToString)
                                key.SetValue("Path", gVars.AppPath)
                                key.Close()
                                key = Registry.CurrentUser.CreateSubKey("Software\Dordevel Software\GalriNex" & gVars.Version.ToString)
                                key.SetValue("Path", gVars.AppPath)
                                key.SetValue("Is64Bit", "1")
                                key.Close()

                                key = Registry.CurrentUser.CreateSubKey("Software\Dordevel Software\GalriNex")
                                key.SetValue("CurVer", gVars.Version.ToString)
                                key.SetValue("Path", gVars.AppPath)
                                key.SetValue("Is64Bit", "1")
                            Catch ex As Exception
                                HandleError(False, ex, "", "Main - SetValue")
                            Finally
                                If key IsNot Nothing Then
                                    key.Close()
                                End If
                            End Try
                        End If
                    Catch ex As Exception
                        HandleError(False, ex, "", "Main - CreateSubKey")
                    End Try
                    If Not gVars.ShutDownAfterPrinting Then
                        DebugOutput("before frmMain.Show")
                        frmMain.Show()
                    End If
                End If
            End If

        Catch se As Security.SecurityException
            MsgboxA("You must give ""Full Trust"" permission when running this application from a network drive!")
            HandleError(False, se, "", "Main")
            CloseApplication()
            Exit Sub
        Catch ex As Exception
            ' Any other failure during startup is logged and the application closes.
            HandleError(True, ex, "", "Main")
            CloseApplication()
            Exit Sub
        End Try

    End Sub

End Module
