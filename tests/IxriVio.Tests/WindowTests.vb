''' <summary>The drawing windows, opened and closed through GalriNexWindowCollection as Module1 does.</summary>
Public Class WindowTests

    <Fact>
    Public Sub TwoMdiWindowsOpenAndClosingOneFormClosesItsChannel()
        Ground.Home()
        ' frmMain and FL_Wind_Collection are shared fields. The Finally block disposes and clears
        ' both so that later tests start without them.
        frmMain = New MainForm
        FL_Wind_Collection = New GalriNexWindowCollection
        Try
            ' ConnectToForm takes the host form, its bar manager and the dock site, and returns
            ' True once connected.
            Assert.True(FL_Wind_Collection.ConnectToForm(frmMain, frmMain.DotNetBarManager1, frmMain.DockSite9))
            frmMain.Show()
            Dim ch1 As Integer = FL_Wind_Collection.OpenWindow(False)
            Dim ch2 As Integer = FL_Wind_Collection.OpenWindow(False)
            ' Channels are positive and rising, and the message shows both numbers if they are
            ' not.
            Assert.True(ch1 > 0 And ch2 > ch1, ch1 & ", " & ch2)
            Assert.Equal(2, frmMain.MdiChildren.Length)
            Assert.Equal(2, FL_Wind_Collection.NumWindows)
            Dim first As Form = frmMain.MdiChildren.First(Function(c) FL_Wind_Collection.ChannelForThisForm(c) = ch1)
            ' Setting the collection's item for a channel sets that window's caption.
            FL_Wind_Collection(ch1) = "a.dxf"
            Assert.Equal("a.dxf", first.Text)

            ' A window showing a file is no longer free, as ViewFile asks.
            FL_Wind_Collection.WindowIsUsed(ch1) = True
            Assert.Equal(ch2, FL_Wind_Collection.GetFreeWindow)
            ' The free list starts with a 0 entry followed by the free channels, and ch1 is left
            ' out because it is marked used.
            Assert.Equal(New Integer() {0, ch2}, FL_Wind_Collection.GetFreeWindowList)

            ' The user closes the first window: its channel goes, the other stays.
            first.Close()
            Assert.Equal(1, FL_Wind_Collection.NumWindows)
            Assert.Equal(ch2, FL_Wind_Collection.GetFirstWindowChannel)
            ' With a single window left, the next-channel lookup returns 0.
            Assert.Equal(0, FL_Wind_Collection.GetNextWindowChannel)
            ' The viewer got the channel back: the next window opens on it again.
            Assert.Equal(ch1, FL_Wind_Collection.OpenWindow(False))
        Finally
            ' The collection is disposed before the main form it was connected to.
            FL_Wind_Collection.Dispose()
            FL_Wind_Collection = Nothing
            frmMain.Hide()
            frmMain.Dispose()
            frmMain = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub TabbedWindowsCloseAndTheLastOneAsksForANewWindow()
        Ground.Home()
        Using host As New Form With {.Size = New Size(640, 480)}
            Dim manager As New DotNetBarManager
            ' The dock site fills the host and becomes the manager's fill site, which is where the
            ' tab bar is found.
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
                ' UseMDITabs is set after connecting and before any window opens, so both windows
                ' become items of a single tab bar in the site.
                windows.UseMDITabs = True
                Dim ch1 As Integer = windows.OpenWindow(False)
                Dim ch2 As Integer = windows.OpenWindow(False)
                Dim tabs As Bar = site.Controls.OfType(Of Bar)().Single()
                Assert.Equal(2, tabs.Items.Count)
                ' The newer window is active. Setting ActiveChannel to ch1 selects the first tab.
                Assert.Equal(ch2, windows.ActiveChannel)
                windows.ActiveChannel = ch1
                Assert.Same(tabs.Items(0), tabs.SelectedDockContainerItem)

                ' Closing one of the two windows does not raise LastWindowClosed. Closing all
                ' windows raises it exactly once.
                windows.CloseWindow(ch1, True)
                Assert.Equal(1, tabs.Items.Count)
                Assert.Equal(0, lastClosed)
                windows.CloseAllWindows()
                Assert.Equal(0, tabs.Items.Count)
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
                ' The print window needs no bar manager or dock site, so Nothing is passed for
                ' both.
                windows.ConnectToForm(startup, Nothing, Nothing)
                Assert.Equal(0, windows.PrintChannel)
                Assert.True(windows.OpenPrintWindow)
                ' The print window gets its own positive channel, but it is neither counted in
                ' NumWindows nor returned as the first window.
                Assert.True(windows.PrintChannel > 0)
                Assert.Equal(0, windows.NumWindows)
                Assert.Equal(0, windows.GetFirstWindowChannel)
                windows.ClosePrintWindow()
                ' Closing the print window returns PrintChannel to 0.
                Assert.Equal(0, windows.PrintChannel)
            Finally
                windows.Dispose()
            End Try
        End Using
    End Sub

End Class
