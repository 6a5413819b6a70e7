Imports System.IO
Imports Microsoft.Win32
Imports Uninstall

''' <summary>Uninstall's jobs on an install each test writes, through frmUninstall as the program starts it.</summary>
Public Class UninstallTests
    ''' <summary>
    ''' Gives the name of the first visible Panel in the form's Controls order whose name starts
    ''' with "pnl", skipping pnlSeparator1, so that it names the page in view; with none visible it
    ''' gives "" and a page assertion fails instead of throwing.
    ''' </summary>
    Private Shared Function Shown(f As Form) As String
        For Each c As Control In f.Controls
            If TypeOf c Is Panel AndAlso c.Visible AndAlso c.Name.StartsWith("pnl") AndAlso c.Name <> "pnlSeparator1" Then Return c.Name
        Next
        Return ""
    End Function

    ''' <summary>Runs this test assembly as the child program on the install; answers its exit code.</summary>
    Private Shared Function RunChild(what As String, i As Inst) As Integer
        ' The child is this test assembly run under mono, with the verb first and the quoted path
        ' of the install's uninstaller last.
        Dim testExe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Uninstall.Tests.exe")
        Using p = Process.Start(New ProcessStartInfo("mono", """" & testExe & """ " & what & " """ & i.Exe & """") With {.UseShellExecute = False})
            ' A child still running after 30 seconds fails the test here instead of hanging the
            ' run.
            Assert.True(p.WaitForExit(30000))
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Checks what an uninstall must leave behind: the installed files, the logs folder and the
    ''' program group are gone, while the user's own file under Data keeps its text and the root
    ''' galrinex.ini drops DataPath and holds UseRegistry=0.
    ''' </summary>
    Private Shared Sub AssertRemoved(i As Inst)
        Assert.False(File.Exists(Path.Combine(i.Dir, "viewer.exe")))
        Assert.False(File.Exists(Path.Combine(i.Dir, "uninstall.ini")))
        ' Passes when either the docs folder is gone or its readme is, so an empty docs folder
        ' left behind is accepted.
        Assert.False(Directory.Exists(Path.Combine(i.Dir, "docs")) AndAlso File.Exists(Path.Combine(i.Dir, "docs", "readme.txt")))
        Assert.False(Directory.Exists(Path.Combine(i.Dir, "Data", "Logs")))
        Assert.False(Directory.Exists(i.Group))
        Assert.Equal("the user's own", File.ReadAllText(Path.Combine(i.Dir, "Data", "mine.dxf")))
        Dim ini = File.ReadAllText(Path.Combine(i.Root, "galrinex.ini"))
        Assert.DoesNotContain("DataPath", ini)
        Assert.Contains("UseRegistry=0", ini)
    End Sub

    <Fact>
    Public Sub NextRemovesTheInstallAndShowsFinish()
        Using i As New Inst(), d As New Dialogs()
            Dim f = i.Start()
            Assert.Equal("pnlWelcome", Shown(f))
            Assert.Equal("Test Viewer", f.lblProduct.Text)
            Assert.Contains("uninstall Test Viewer", f.lblWelcome.Text)
            Inst.Click(f, f.lblNextButton)
            Assert.Equal("pnlFinish", Shown(f))
            Assert.Equal("OK", f.lblCancelButton.Text)
            ' After Next the finish page is up, the Cancel label reads OK and the bar stands at
            ' 100.
            Assert.Equal(100, f.ProgressBar1.Value)
            AssertRemoved(i)
            ' The uninstaller's own file still exists while its form is open in this process.
            Assert.True(File.Exists(i.Exe))
            ' No dialog was recorded on the whole Next path.
            Assert.Empty(d.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub CancelOnWelcomeEndsAndRemovesNothing()
        Using i As New Inst()
            Assert.Equal(0, RunChild("cancel", i))
            Threading.Thread.Sleep(1500) ' past the removal shell's 0.2 s polls
            ' The installed files and the group's shortcut are all still in place after the
            ' cancelled run.
            Assert.True(File.Exists(Path.Combine(i.Dir, "viewer.exe")))
            Assert.True(File.Exists(Path.Combine(i.Dir, "uninstall.ini")))
            Assert.True(File.Exists(Path.Combine(i.Group, "Test Viewer.lnk")))
            Assert.True(File.Exists(i.Exe))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingRemovesTheUninstallerItself()
        Using i As New Inst()
            Assert.Equal(0, RunChild("finish", i))
            Dim t = Environment.TickCount
            ' Polls every 100 ms for up to 10 seconds, since the uninstaller's own file goes away
            ' only after the child has exited.
            While File.Exists(i.Exe) AndAlso Environment.TickCount - t < 10000
                Threading.Thread.Sleep(100)
            End While
            Assert.False(File.Exists(i.Exe))
            AssertRemoved(i)
        End Using
    End Sub

    ' The record in the registry: the command line names the key; one opened under CurrentUser is
    ' removed from there.
    <Fact>
    Public Sub RegistryRecordUnderCurrentUserIsRemovedFromThere()
        ' A fresh key name on each run keeps this record apart from any other key under Uninstall.
        Dim key = "UninstallTest" & Guid.NewGuid().ToString("N")
        Dim entry = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & key
        Using i As New Inst(record:=False)
            Using k = Registry.CurrentUser.CreateSubKey(entry)
                For Each v In i.Values()
                    ' Splits each "name=value" at its first "=", so "A=b=c" gives the name A and
                    ' the value "b=c".
                    k.SetValue(v.Split("="c)(0), v.Substring(v.IndexOf("="c) + 1))
                Next
            End Using
            Try
                Dim f = i.Start(key)
                Assert.Equal("Test Viewer", f.lblProduct.Text)
                Inst.Click(f, f.lblNextButton)
                Assert.Null(Registry.CurrentUser.OpenSubKey(entry))
                Assert.False(File.Exists(Path.Combine(i.Dir, "viewer.exe")))
            Finally
                ' Deletes the key in Finally so that a failed assertion does not leave the record
                ' in the registry.
                If Registry.CurrentUser.OpenSubKey(entry) IsNot Nothing Then Registry.CurrentUser.DeleteSubKey(entry)
            End Try
        End Using
    End Sub
End Class
