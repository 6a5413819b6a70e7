Imports System.IO
Imports Uninstall

''' <summary>
''' An install as Setup leaves it, written by the test: files, folders, a shortcut, settings entries and the
''' record (uninstall.ini [SETTINGS] beside Uninstall.exe), plus a file the install did not copy.
''' </summary>
Friend NotInheritable Class Inst
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "UninstallTest" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Dir As String = Path.Combine(Root, "inst")
    Public ReadOnly Group As String = Path.Combine(Root, "Programs", "Test Viewer")
    Public ReadOnly Exe As String = Path.Combine(Dir, "Uninstall.exe")
    Private ReadOnly OldArgs As String() = Environment.GetCommandLineArgs()

    Public Sub New(Optional record As Boolean = True)
        Directory.CreateDirectory(Path.Combine(Dir, "Data", "Logs"))
        Directory.CreateDirectory(Path.Combine(Dir, "docs"))
        Directory.CreateDirectory(Group)
        File.WriteAllText(Path.Combine(Dir, "viewer.exe"), "x")
        File.WriteAllText(Path.Combine(Dir, "docs", "readme.txt"), "x")
        File.WriteAllText(Path.Combine(Dir, "Data", "mine.dxf"), "the user's own")
        File.WriteAllText(Path.Combine(Group, "Test Viewer.lnk"), "x")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Uninstall.exe"), Exe)
        Dim ini = Path.Combine(Root, "galrinex.ini")
        File.WriteAllText(ini, "[GALRINEX]" & vbCrLf & "UseRegistry=0" & vbCrLf & "DataPath=x" & vbCrLf)
        If record Then File.WriteAllText(Path.Combine(Dir, "uninstall.ini"), "[SETTINGS]" & vbCrLf & String.Join(vbCrLf, Values()) & vbCrLf)
    End Sub

    ''' <summary>The record's entries, as name=value lines.</summary>
    Public Function Values() As String()
        Return {"DisplayName=Test Viewer", "ProductType=flsingle", "InstallLocation=" & Dir & "\",
            "Dirs=4", "Dir1=" & Dir & "\", "Dir2=" & Dir & "\Data", "Dir3=" & Dir & "\Data\Logs", "Dir4=" & Group,
            "Files=4", "File1=" & Dir & "\viewer.exe", "File2=" & Dir & "\docs\readme.txt", "File3=" & Exe, "File4=" & Dir & "\gone.txt",
            "Shortcuts=1", "Shortcut1=" & Group & "\Test Viewer.lnk",
            "Settings=1", "Setting1=" & Path.Combine(Root, "galrinex.ini") & "|GALRINEX|DataPath"}
    End Function

    ''' <summary>Starts Uninstall as its start does (argv: the exe in the install folder, then args) and shows the wizard.</summary>
    Public Function Start(ParamArray args As String()) As frmUninstall
        ExePath.PointAt(Exe)
        If args.Length > 0 Then SetArgs(args)
        Module1.StartUninstall()
        Dim f As frmUninstall = Global.Uninstall.My.MyProject.Forms.frmUninstall
        f.Show()
        Return f
    End Function

    Private Sub SetArgs(args As String())
        Dim all As New List(Of String) From {Exe}
        all.AddRange(args)
        ExePath.Restore(all.ToArray())
    End Sub

    Public Shared Sub Click(f As Form, lbl As Label)
        f.GetType().GetMethod(lbl.Name & "_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {lbl, EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Global.Uninstall.My.MyProject.Forms.frmUninstall = Nothing
        ExePath.Restore(OldArgs)
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' The child process for the paths that end the process: "cancel EXE" presses Cancel on Welcome, "finish EXE"
''' presses Next and then OK; EXE is the Uninstall.exe of the install the parent test wrote.
''' </summary>
Public Module Child
    Public Function Main(args As String()) As Integer
        ExePath.PointAt(args(1))
        Module1.StartUninstall()
        Dim f As frmUninstall = Global.Uninstall.My.MyProject.Forms.frmUninstall
        f.Show()
        If args(0) = "finish" Then Inst.Click(f, f.lblNextButton)
        Inst.Click(f, f.lblCancelButton)
        Return If(f.IsDisposed, 0, 3)
    End Function
End Module
