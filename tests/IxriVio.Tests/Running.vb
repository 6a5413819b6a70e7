Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Starts 005 behind its licence and demo checks and goes on as Main2 does once they have passed.
''' How to use it (one program at a time; tests run one after another):
'''     Dim main As MainForm = Running.Start()              ' or Start("/nc " & file, {"UsingMDITabs=0"})
'''     Try
'''         Dim dxf As String = Running.WriteDxf("a.dxf")  ' a small drawing in Running.Folder
'''         Assert.True(Running.OpenDrawing(dxf))          ' ViewFile, then waits for the engine's file-loaded event
'''         ...                                            ' Running.WaitFor(Function() cond) pumps messages
'''     Finally
'''         Running.Finish()                               ' settings saved, windows closed, temp folder removed
'''     End Try
''' Start: a new temp Folder holds the settings store (XDG_CONFIG_HOME points there, so FLUser and
''' AppSettingsFolder do), the logs and the drawings; settings are "Key=Value" entries written into
''' the store before the program reads them; the command line is read as ParseCommandLine reads a
''' start's own. It returns the shown MainForm once the first drawing window is open (Nothing when
''' the start prints and ends, or hands its command line to a running instance).
''' While running, a guard closes the splash screen and every message box (answering Answer) and
''' keeps their texts in Messages; set CloseMessages False to answer dialogs yourself.
''' ErrorLog() reads what HandleError logged. ClickItem("ID_NewWindow") clicks a menu/toolbar item
''' as the user does; RestoreFromStandby() is the tray's restore behind its demo check (never call
''' RestoreFLFromStandby, IsOKToRun or the tray icon's click: the check Ends the test process).
''' WriteDxf before Start makes Folder early (files a command line or the Files tab should see).
''' Finish also puts back gVars, FLUser and the environment as they were before Start, and drops
''' the panels and objects Module1 holds (a new process starts without them).
''' </summary>
Friend Module Running
    Public Folder As String
    Public Messages As New List(Of String)
    Public CloseMessages As Boolean = True
    Public Answer As DialogResult = DialogResult.OK

    Private mCount As Integer
    Private mGuard As Timer
    Private mOldConfig As String
    Private mOldVars As GLOBAL_VARS
    Private mOldUser As AppSettings
    Private mStarted As Boolean

    ''' <summary>Runs one of Module1's private steps of Main2.</summary>
    Private Sub Main2Step(name As String)
        GetType(MainForm).Assembly.GetType("IxriVio.Module1").GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Sub

    Private Sub MakeFolder()
        mCount += 1
        Folder = Path.Combine(Path.GetTempPath(), "ixrivio-run-" & Process.GetCurrentProcess().Id & "-" & mCount)
        Directory.CreateDirectory(Folder)
    End Sub

    Function Start(Optional commandLine As String = "", Optional settings As String() = Nothing) As MainForm
        If mStarted Then Finish()
        mStarted = True
        mOldVars = gVars
        mOldUser = FLUser
        mOldConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        If Folder Is Nothing OrElse Not Directory.Exists(Folder) Then MakeFolder()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Folder, "config"))
        Environment.SetEnvironmentVariable("MAPI_OUTBOX", Path.Combine(Folder, "Outbox"))
        Messages.Clear()
        CloseMessages = True
        Answer = DialogResult.OK
        mGuard = New Timer With {.Interval = 100}
        AddHandler mGuard.Tick, AddressOf Guard
        mGuard.Start()

        ' Main2 up to its checks.
        gVars = New GLOBAL_VARS
        gVars.Version = 15
        gVars.AppIsClosed = False
        DefaultSelectedTabName = "tbFiles"
        gVars.ToolBarDatFile = "FL" & gVars.Version.ToString & "Tools.dat"
        debugRev = 13
        gVars.NET_FrameworkVersion = Environment.Version.ToString
        ReDim CommandsToProcess(0)
        gVars.AppPath = Path.GetDirectoryName(GetType(MainForm).Assembly.Location)
        GalriNexINI = New AppSettings(True)
        GalriNexINI.UseINI = True
        GalriNexINI.FileName = gVars.AppPath & "\galrinex.ini"
        GalriNexINI.Section = "GALRINEX"
        gVars.AppSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Dordevel Software\GalriNex V" & gVars.Version.ToString & "\"
        ReDim CopiedFiles(0)
        ReDim gListOfFiles(0)
        InFormLoad = True
        gVars.ColorPaletteSize = New Size(288, 138)
        gVars.FormColors = New FormColorsClass
        gVars.LogFolder = gVars.AppSettingsFolder & "Logs\"
        Directory.CreateDirectory(gVars.LogFolder)
        gVars.ErrorLogFile = gVars.LogFolder & "FL" & gVars.Version.ToString & "_Error.log"
        gVars.DebugLogFile = gVars.LogFolder & "FL" & gVars.Version.ToString & "_Progress.log"
        IsDebug = False
        ParseCommandLine(commandLine)
        ' ParseCommandLine takes a given string as coming from another instance; a start's own /p
        ' also ends the program once printed.
        If gVars.FilesToPrint Then gVars.ShutDownAfterPrinting = True
        Main2Step("InitializeGlobalVars")

        ' What ReadFLData and the signature check leave for a single-user install.
        FLData = New FLDATASTRUCT
        FLData.NetworkCountType = 0
        FLData.Signature = "GALRINEX" & gVars.Version.ToString
        FLData.NetUserCount = 1
        ReDim FLData.PermissionKeys(22)
        FLData.IsFLProfessional = 1
        FLData.RedPermission = 1
        FLData.LinkPermission = 1
        gVars.AppTitle = Data_GetAppTitle("GalriNex Pro V" & gVars.Version.ToString)
        gVars.FLToolsHandle = LoadLibrary(gVars.AppPath & "\fltools.dll")

        ' Main2 on from there.
        FLUser = New AppSettings(True)
        FLUser.IsGalriNex = True
        For Each entry As String In If(settings, New String() {})
            Dim eq As Integer = entry.IndexOf("="c)
            FLUser.WriteString(entry.Substring(0, eq), entry.Substring(eq + 1))
        Next
        frmStartup = New StartupForm
        Main2Step("CheckForProperInstallation")
        gVars.UseStandbyMode = CBool(FLUser.ReadInt("IR_Standby", 0))
        gVars.UseStealthMode = CBool(FLUser.ReadInt("IR_Preload", 0))
        gVars.UseDDE = CBool(FLUser.ReadInt("UseDDE", 0))
        If gVars.InStealthMode Then gVars.InStandbyMode = True
        gVars.DontAllowSecondInstance = FLUser.ReadInt("DontAllowSecondInstance", 1) = 1
        Dim prev As IntPtr = CheckForAnotherFLInstance("FL15_MSGWINDOW")
        If Not (gVars.DontAllowSecondInstance And prev <> IntPtr.Zero) Then
            MsgWindow = New MessageWindowClass
            AddHandler MsgWindow.MessageReceived, AddressOf MsgWindow_MessageReceived
            gVars.QueueIncomingPrintJobs = True
            If gVars.UseDDE Then
                DDEobj = New DDEServerClass("GalriNex", "")
                AddHandler DDEobj.DDE_ExecuteReceived, Sub(s, cmd) GetType(MainForm).Assembly.GetType("IxriVio.Module1").GetMethod("DDE_Execute_Received", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {s, cmd})
            End If
        End If
        gVars.FL_TempPath = Path.Combine(Folder, "GalriNex")
        Directory.CreateDirectory(gVars.FL_TempPath)
        ReDim RedlineSessionColors(0)
        If FLUser.ReadInt("UseLastDirectory", 1) = 1 Then
            gVars.UseLastDir = True
            gVars.InitialWorkingDir = FLUser.ReadString("LastDirectory", "")
        End If
        If gVars.InitialWorkingDir = "" Then gVars.InitialWorkingDir = Folder
        FLEVENT_Delegate = New EventCallBackEx(AddressOf FL_EventCallBack)
        FLCOORDS_Delegate = New CoordsCallBack(AddressOf GalriNexCoordsCallBack)

        If gVars.ShutDownAfterPrinting Then
            GroupsObj = New GroupsClass
            If UBound(gListOfFiles) = 0 Then
                CloseApplication()
            ElseIf gVars.DontAllowSecondInstance And prev <> IntPtr.Zero Then
                SwitchToPrevInstance(prev)
            Else
                Main2Step("PrintCommandLine")
            End If
            Return Nothing
        End If
        gVars.QueueIncomingPrintJobs = False
        If (gVars.DontAllowSecondInstance Or gVars.InStandbyMode) And prev <> IntPtr.Zero Then
            SwitchToPrevInstance(prev)
            Return Nothing
        End If
        FL_Wind_Collection = New GalriNexWindowCollection
        GetFLPermissions()
        If UBound(CommandsToProcess) > 0 Then ProcessCommands(True)
        frmMain = New MainForm
        frmMain.Text = gVars.AppTitle
        RightClickContextObj = New RightClickAction
        Main2Step("SetMainVars")
        FFObj = New FilesFilterObject(True)
        GetSavedSettings()
        GetTotalScreenRect()
        gVars.TickCount = Environment.TickCount
        FLUser.WriteString("fllaunch", GetType(MainForm).Assembly.Location)
        FLUser.WriteString("TickCount", gVars.TickCount.ToString)
        If FLUser.ReadString("FirstUsed", "") = "" Then FLUser.WriteString("FirstUsed", Now.ToString())
        ' The keys Main2 writes (under Mono: the test runner's ~/.mono/registry).
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Dordevel Software\GalriNex\64Bit")
        key.SetValue("CurVer", gVars.Version.ToString)
        key.SetValue("Path", gVars.AppPath)
        key = Registry.CurrentUser.CreateSubKey("Software\Dordevel Software\GalriNex" & gVars.Version.ToString)
        key.SetValue("Path", gVars.AppPath)
        key.SetValue("Is64Bit", "1")
        key = Registry.CurrentUser.CreateSubKey("Software\Dordevel Software\GalriNex")
        key.SetValue("CurVer", gVars.Version.ToString)
        key.SetValue("Path", gVars.AppPath)
        key.SetValue("Is64Bit", "1")
        Dim main As MainForm = frmMain
        main.Show()
        ' Under Xvfb no window manager activates a shown form; the user's first click does it.
        main.Activate()
        If Not WaitFor(Function() Not InFormLoad, 500) Then
            GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, New Object() {EventArgs.Empty})
        End If
        WaitFor(Function() gVars.InStandbyMode OrElse (FL_Wind_Collection IsNot Nothing AndAlso FL_Wind_Collection.NumWindows > 0 AndAlso gChannel > 0), 20000)
        Return main
    End Function

    ''' <summary>Closes the program as the user's Exit does (settings saved), then every window left.</summary>
    Sub Finish()
        If Not mStarted Then Return
        mStarted = False
        Try
            gVars.UseStandbyMode = False
            gVars.InStandbyMode = False
            If frmMain IsNot Nothing AndAlso Not frmMain.IsDisposed AndAlso Not gVars.AppIsClosed Then frmMain.Close()
            If Not gVars.AppIsClosed Then CloseApplication()
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                f.Close()
                f.Dispose()
            Next
            Application.DoEvents()
        Finally
            mGuard.Stop()
            mGuard.Dispose()
            ' A new process starts without the panels and objects this one made: drop them all.
            For Each f As FieldInfo In GetType(MainForm).Assembly.GetType("IxriVio.Module1").GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                If f.IsLiteral OrElse f.IsInitOnly OrElse f.FieldType.IsValueType OrElse f.FieldType Is GetType(AppSettings) Then Continue For
                Dim asm As String = f.FieldType.Assembly.GetName().Name
                If asm = "fl15" OrElse asm = "FLSymbolControl" OrElse asm = "RedlineEntityControl" OrElse asm = "PictureDBLibrary" OrElse asm.StartsWith("DevComponents") OrElse GetType(Control).IsAssignableFrom(f.FieldType) Then f.SetValue(Nothing, Nothing)
            Next
            gChannel = 0
            DemoHasPrinted = False
            DemoHasExported = False
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", mOldConfig)
            gVars = mOldVars
            FLUser = mOldUser
            Try
                Directory.Delete(Folder, True)
            Catch ex As Exception
            End Try
            Folder = Nothing
        End Try
    End Sub

    ''' <summary>Pumps messages until done answers True or ms pass; answers done's last value.</summary>
    Function WaitFor(done As Func(Of Boolean), Optional ms As Integer = 30000) As Boolean
        Dim watch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If done() Then Return True
            Threading.Thread.Sleep(10)
        Loop While watch.ElapsedMilliseconds < ms
        Return done()
    End Function

    ''' <summary>Writes a small DXF (one line on the given layer) into Folder; answers its path.</summary>
    Function WriteDxf(name As String, Optional layer As String = "WALLS") As String
        If Not mStarted AndAlso (Folder Is Nothing OrElse Not Directory.Exists(Folder)) Then MakeFolder()
        Dim file As String = Path.Combine(Folder, name)
        IO.File.WriteAllText(file, String.Join(vbLf, "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER",
            "0", "LAYER", "2", layer, "70", "0", "62", "7", "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES", "0", "LINE", "8", layer, "10", "0", "20", "0", "11", "100", "21", "50",
            "0", "ENDSEC", "0", "EOF") & vbLf)
        Return file
    End Function

    ''' <summary>Views file as the viewer's own commands do (ViewFile) and waits for it to be loaded.</summary>
    Function OpenDrawing(file As String, Optional newWindow As NEW_WINDOW = NEW_WINDOW.NW_Decide) As Boolean
        ViewFile(file, VT.OpenDialog, newWindow, "")
        Return WaitForDrawing(file)
    End Function

    ''' <summary>Waits until the engine's file-loaded event for file has been handled (CurrentFile set from it).</summary>
    Function WaitForDrawing(file As String, Optional ms As Integer = 30000) As Boolean
        Return WaitFor(Function() gVars.CurrentFile = LCase(file), ms)
    End Function

    ''' <summary>Clicks the named menu or toolbar item as the user does (its Click, then the bars' ItemClick).</summary>
    Sub ClickItem(itemName As String)
        Dim item As BaseItem = frmMain.DotNetBarManager1.GetItem(itemName)
        If item Is Nothing Then Throw New ArgumentException("no item " & itemName)
        GetType(BaseItem).GetMethod("DoClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, Nothing)
    End Sub

    ''' <summary>The tray icon's restore, behind the demo check RestoreFLFromStandby makes first (goes on as it does).</summary>
    Sub RestoreFromStandby()
        RestoringFromStandby = True
        frmMain.Show()
        frmMain.WindowState = gVars.LastFormWindowState
        frmMain.BringToFront()
        gVars.InStandbyMode = False
        If frmMain.FirstFLWindowIsOpen = False Then
            FL_Wind_Collection.ConnectToForm(frmMain, frmMain.DotNetBarManager1, frmMain.DockSite9)
            StatusBar.ResizeAll()
            gVars.FormColors.ChangeGalriNexColors()
        End If
        If OpenGalriNexWindow(False) > 0 Then
            If gVars.UseMDITabs Then FL_Wind_Collection.RestoreTabs()
            frmMain.NotifyIcon1.Visible = False
            FL_Wind_Collection.OpenWindowWhenLastWindowIsClosed = True
            If gVars.UseFilesTab And DirPanel IsNot Nothing Then DirPanel.RefreshFileList()
            UpdateToolStatus(TOOL_GROUP.All)
            BringWindowToFront()
        ElseIf gVars.UseStandbyMode Then
            EnterStandByMode()
        End If
        RefreshFileList()
        RestoringFromStandby = False
    End Sub

    ''' <summary>What HandleError wrote to the error log since Start ("" when nothing).</summary>
    Function ErrorLog() As String
        If gVars.ErrorLogFile = "" OrElse Not IO.File.Exists(gVars.ErrorLogFile) Then Return ""
        Return IO.File.ReadAllText(gVars.ErrorLogFile)
    End Function

    Private Sub Guard(sender As Object, e As EventArgs)
        If Not CloseMessages Then Return
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If TypeOf f Is AboutForm Then
                f.Close()
            ElseIf TypeOf f Is IxriVio.MessageBoxForm Then
                Messages.Add(CType(f, IxriVio.MessageBoxForm).lblMessage.Text)
                f.DialogResult = Answer
            ElseIf f.GetType().FullName.StartsWith("System.Windows.Forms.MessageBox") Then
                Messages.Add(f.Text)
                f.DialogResult = Answer
            End If
        Next
    End Sub
End Module
