Imports System.IO
Imports System.Reflection

''' <summary>
''' A temporary install folder that Form1 takes for its own: Application.ExecutablePath under Mono is the
''' process's argv[0] (the test host in the SDK), so the test points argv[0] at DemoTool.exe in this folder
''' and puts it back afterwards. Programs placed here are shell scripts that log their start into ran.log.
''' </summary>
Friend NotInheritable Class Ground
    Implements IDisposable

    Private ReadOnly OldArgs As String() = Environment.GetCommandLineArgs()
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "DemoToolTest" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Dest As String = Path.Combine(Dir, "dest")

    Public Sub New(ParamArray files As String())
        Directory.CreateDirectory(Dest)
        For Each f In files : Add(f) : Next
        ExePath.PointAt(Path.Combine(Dir, "DemoTool.exe"))
    End Sub

    ''' <summary>Writes a file under the install folder ("sub/name"; its text is its name).</summary>
    Public Sub Add(name As String, Optional text As String = Nothing)
        Dim p = Path.Combine(Dir, name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllText(p, If(text, name))
    End Sub

    ''' <summary>Places a program that logs its start into ran.log.</summary>
    Public Sub AddProgram(name As String)
        Dim p = Path.Combine(Dir, name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllText(p, "#!/bin/sh" & vbLf & "echo ""$0"" >> '" & Path.Combine(Dir, "ran.log") & "'" & vbLf)
        Process.Start("chmod", "+x '" & p & "'").WaitForExit()
    End Sub

    Public Function Ran() As String
        Dim p = Path.Combine(Dir, "ran.log")
        For i = 1 To 250
            If File.Exists(p) AndAlso New FileInfo(p).Length > 0 Then Return File.ReadAllText(p)
            Threading.Thread.Sleep(20)
        Next
        Return ""
    End Function

    ''' <summary>Creates and shows Form1 as the program does (its Load runs).</summary>
    Public Function Open() As DemoTool.Form1
        Dim f As New DemoTool.Form1()
        f.Show()
        Return f
    End Function

    Public Shared Sub Raise(f As Form, handler As String, Optional sender As String = Nothing)
        f.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance) _
            .Invoke(f, {If(sender Is Nothing, CObj(f), f.Controls(sender)), EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ExePath.Restore(OldArgs)
        For Each p In Directory.GetFiles(Dir, "*", SearchOption.AllDirectories)
            File.SetAttributes(p, FileAttributes.Normal)
        Next
        Directory.Delete(Dir, True)
    End Sub
End Class
