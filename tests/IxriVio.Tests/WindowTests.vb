''' <summary>The drawing windows, opened and closed through GalriNexWindowCollection as Module1 does.</summary>
Public Class WindowTests

    Private Function TabCount(site As DockSite) As Integer
        Return site.Controls.OfType(Of Bar)().Sum(Function(b) b.Items.Count)
    End Function

    <Fact>
    Public Sub TwoTabbedWindowsOpenAndOneCloses()
        Ground.Home()
        Using host As New Form With {.Size = New Size(640, 480)}
            Dim manager As New DotNetBarManager
            Dim site As New DockSite With {.Dock = DockStyle.Fill}
            host.Controls.Add(site)
            manager.ParentForm = host
            manager.FillDockSite = site
            host.Show()
            Dim windows As New GalriNexWindowCollection
            Dim lastClosed As Integer = 0
            AddHandler windows.LastWindowClosed, Sub() lastClosed += 1
            Try
                Assert.True(windows.ConnectToForm(host, manager, site))
                windows.UseMDITabs = True
                Dim ch1 As Integer = windows.OpenWindow(False)
                Dim ch2 As Integer = windows.OpenWindow(False)
                Assert.True(ch1 > 0 And ch2 > ch1, ch1 & ", " & ch2)
                Assert.Equal(2, windows.NumWindows)
                Assert.Equal(2, TabCount(site))
                windows(ch2) = "b.dxf"
                Assert.Equal("b.dxf", windows(ch2))

                ' A window showing a file is no longer free, as ViewFile asks.
                windows.WindowIsUsed(ch1) = True
                Assert.Equal(ch2, windows.GetFreeWindow)
                Assert.Equal(New Integer() {0, ch2}, windows.GetFreeWindowList)

                windows.CloseWindow(ch1, True)
                Assert.Equal(1, windows.NumWindows)
                Assert.Equal(1, TabCount(site))
                Assert.Equal(ch2, windows.GetFirstWindowChannel)
                Assert.Equal(0, windows.GetNextWindowChannel)
                Assert.Equal(0, lastClosed)

                ' The viewer got the channel back: the next window opens on it again.
                Assert.Equal(ch1, windows.OpenWindow(False))
                windows.CloseAllWindows()
                Assert.Equal(0, windows.NumWindows)
                Assert.Equal(1, lastClosed)
            Finally
                windows.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PrintWindowIsKeptApartFromTheWindows()
        Ground.Home()
        Using startup As New Form
            Dim windows As New GalriNexWindowCollection
            Try
                windows.ConnectToForm(startup, Nothing, Nothing)
                Assert.Equal(0, windows.PrintChannel)
                Assert.True(windows.OpenPrintWindow)
                Assert.True(windows.PrintChannel > 0)
                Assert.Equal(0, windows.NumWindows)
                Assert.Equal(0, windows.GetFirstWindowChannel)
                windows.ClosePrintWindow()
                Assert.Equal(0, windows.PrintChannel)
            Finally
                windows.Dispose()
            End Try
        End Using
    End Sub

End Class
