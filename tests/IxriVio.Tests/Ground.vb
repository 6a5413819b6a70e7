' One program state at a time: the tests share 005's module state and the engine's channels.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the program holds once it has started and passed its checks: a settings store (under a
''' folder of the test's own) and its title. No log folder, so errors are not shown in boxes.
''' </summary>
Friend Module Ground
    Private mHome As String

    Function Home() As String
        If mHome Is Nothing Then
            mHome = Path.Combine(Path.GetTempPath(), "ixrivio-tests-" & Process.GetCurrentProcess().Id.ToString)
            Directory.CreateDirectory(mHome)
            AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf RemoveHome
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf RemoveHome
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(mHome, "config"))
            Environment.SetEnvironmentVariable("MAPI_OUTBOX", Path.Combine(mHome, "Outbox"))
            gVars.AppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
            gVars.AppTitle = "Viewer Test"
            FLUser = New AppSettings(True)
            FLUser.IsGalriNex = True
        End If
        Return mHome
    End Function

    Private Sub RemoveHome(sender As Object, e As EventArgs)
        Try
            If Directory.Exists(mHome) Then Directory.Delete(mHome, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Runs act on the UI thread's next tick while the dialog started by show is open.</summary>
    Function WithDialog(show As Func(Of DialogResult), ParamArray acts As Action()) As DialogResult
        Dim tick As Integer = 0
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               If tick < acts.Length Then acts(tick)()
                               tick += 1
                               If tick > acts.Length + 20 Then t.Stop()
                           End Sub
        t.Start()
        Try
            Return show()
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Function
End Module
