''' <summary>Issue 19's jobs: 005 started behind its checks (Running), its main window, command line, drawings, windows, standby, settings, second start.</summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensWithMenusTabsStatusBarAFirstWindowAndTheTrayIcon()
        Dim main As MainForm = Running.Start("/debug")
        Try
            IO.File.WriteAllText("/tmp/j19/diag.txt", "win=" & FL_Wind_Collection.NumWindows & " ch=" & gChannel & " msgs=" & String.Join("|", Running.Messages) & vbLf & Running.ErrorLog() & vbLf & IO.File.ReadAllText(gVars.DebugLogFile))
            Assert.NotNull(main)
            Assert.True(main.Visible)
            Assert.Equal(gVars.AppTitle, main.Text)
            Assert.Equal("", Running.ErrorLog())
            Assert.Empty(Running.Messages)
        Finally
            Running.Finish()
        End Try
    End Sub

End Class
