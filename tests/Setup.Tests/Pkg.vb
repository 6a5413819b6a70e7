Imports System.IO
Imports Setup

''' <summary>
''' An install package that a test writes (appsetup.inf with CRLF lines, licence, files, a stand-in runtime
''' installer), taken by Setup as the folder of its exe, and a fresh start of the wizard on it: the module's
''' values reset, StartSetup run, frmSetup (the default instance, as the program makes it) shown.
''' Programs here are shell scripts that log their start and arguments into ran.log.
''' </summary>
Friend NotInheritable Class Pkg
    Implements IDisposable

    Private ReadOnly OldArgs As String() = Environment.GetCommandLineArgs()
    Private ReadOnly OldConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "SetupTest" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Src As String = Path.Combine(Root, "src")
    Public ReadOnly Target As String = Path.Combine(Root, "inst")
    Public ReadOnly Groups As String = Path.Combine(Root, "config", "Microsoft", "Windows", "Start Menu", "Programs")

    Public Shared Function Inf(Optional product As String = "flsingle", Optional extra As String = "") As String
        Return "; test package" & vbLf & "[version]" & vbLf & "software=" & product & vbLf &
            "[dialog]" & vbLf & "caption=""Test Viewer""" & vbLf &
            "[data]" & vbLf & "defdir=" & vbLf & "vcruntimepath_inso=vcredist.exe" & vbLf & "frameworkinstallpath=\net\ndp.exe" & vbLf &
            "[progman.groups]" & vbLf & "Test Viewer, 1" & vbLf &
            "[Test Viewer]" & vbLf & "Test Viewer, *viewer.exe, /x" & vbLf & "Read Me, *docs\readme.txt" & vbLf &
            "[app.copy.appstuff]" & vbLf & "files.main, 0:" & vbLf & "files.docs, docs:docs" & vbLf &
            "[files.main]" & vbLf & "viewer.exe, Viewer, 1, 1, main" & vbLf & "galrinex.ini, Settings, 1, 1, ini" & vbLf &
            "[files.docs]" & vbLf & "readme.txt, Read me, 1, 1, doc" & vbLf &
            "[make_dirs]" & vbLf & "*Data" & vbLf & "*Data\Logs" & vbLf &
            "[ini_entries]" & vbLf & "galrinex.ini, GALRINEX, *IniLocation, CSIDL_APPDATA" & vbLf & "galrinex.ini, GALRINEX, DataPath, *Data" & vbLf &
            "[default_imports]" & vbLf & "galrinex.ini, GALRINEX15, ""AutoCAD Drawing,dwgin,.dwg""" & vbLf &
            "[filters]" & vbLf & "dxf, DXF Drawing, 1, galrinex.ini, GALRINEX15, ""DXF Drawing,dwgin,.dxf""" & vbLf &
            "[Uninstall]" & vbLf & "adduninstalltoregistry=0" & vbLf & "apptitle=Test Viewer" & vbLf & extra
    End Function

    Public Sub New(Optional inf As String = Nothing)
        Directory.CreateDirectory(Src)
        Directory.CreateDirectory(Groups)
        File.WriteAllText(Path.Combine(Src, "appsetup.inf"), If(inf, Pkg.Inf()).Replace(vbLf, vbCrLf))
        File.WriteAllText(Path.Combine(Src, "license.txt"), "You may test this.")
        File.WriteAllText(Path.Combine(Src, "galrinex.ini"), "[GALRINEX]" & vbCrLf & "UseRegistry=0" & vbCrLf)
        Directory.CreateDirectory(Path.Combine(Src, "docs"))
        File.WriteAllText(Path.Combine(Src, "docs", "readme.txt"), "read me")
        Program("viewer.exe") : Program("vcredist.exe") : Program("net/ndp.exe")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fltools.dll"), Path.Combine(Src, "fltools.dll"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "config"))
        ExePath.PointAt(Path.Combine(Src, "Setup.exe"))
        Module1.INF = New AppInfClass : Module1.FLData = New FLDataClass
        Module1.ProgramGroup = "" : Module1.ExeToRun = "" : Module1.NeedToReboot = False : Module1.ExistingSettingsLoc = ""
    End Sub

    Public Sub Program(name As String)
        Dim p = Path.Combine(Src, name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllText(p, "#!/bin/sh" & vbLf & "echo ""$0 $@"" >> '" & Path.Combine(Root, "ran.log") & "'" & vbLf)
        Process.Start("chmod", "+x '" & p & "'").WaitForExit()
    End Sub

    Public Function Ran() As String
        Dim p = Path.Combine(Root, "ran.log")
        Return If(File.Exists(p), File.ReadAllText(p), "")
    End Function

    ''' <summary>Starts Setup as its start does and shows the wizard.</summary>
    Public Function Start() As frmSetup
        Module1.StartSetup()
        Dim f As frmSetup = Global.Setup.My.MyProject.Forms.frmSetup
        f.txtInstallDir.Text = Target
        f.Show()
        Return f
    End Function

    Public Shared Function Shown(f As frmSetup) As String
        For Each c As Control In f.Controls
            If TypeOf c Is Panel AndAlso c.Visible AndAlso c.Name.StartsWith("pnl") AndAlso c.Name <> "pnlSeparator1" Then Return c.Name
        Next
        Return ""
    End Function

    ''' <summary>Lets the wizard's message loop run until the condition holds (at most 20 s).</summary>
    Public Shared Sub Pump(until As Func(Of Boolean))
        Dim t = Environment.TickCount
        While Not until() AndAlso Environment.TickCount - t < 20000
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Public Shared Sub Click(f As frmSetup, lbl As Label)
        f.GetType().GetMethod(lbl.Name & "_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {lbl, EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Global.Setup.My.MyProject.Forms.frmSetup = Nothing
        ExePath.Restore(OldArgs)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", OldConfig)
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>The child process for Cancel, which ends Setup: "cancel SRC" starts Setup on the package in SRC,
''' moves to the licence page and presses Cancel.</summary>
Public Module Child
    Public Function Main(args As String()) As Integer
        ExePath.PointAt(Path.Combine(args(1), "Setup.exe"))
        Module1.StartSetup()
        Dim f As frmSetup = Global.Setup.My.MyProject.Forms.frmSetup
        f.Show()
        Pkg.Click(f, f.lblNextButton)
        Pkg.Click(f, f.lblCancelButton)
        Return 3
    End Function
End Module
