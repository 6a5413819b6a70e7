Imports Microsoft.Win32

''' <summary>The program's start jobs, each run behind the licence and demo checks (Running).</summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensWithMenusTabsStatusBarAFirstWindowAndTheTrayIcon()
        ' Running.Start returns the main form, or Nothing for a run that ends by itself, as the
        ' print test expects. Every test here calls Running.Finish in its Finally block.
        Dim main As MainForm = Running.Start()
        Try
            Assert.True(main.Visible)
            Assert.Equal(gVars.AppTitle, main.Text)
            ' The assertion needs the bar manager to find each of these item names.
            For Each name As String In {"ID_OpenFile", "mExitToStandby", "ID_NewWindow", "ID_ZoomExtents", "ID_R_On"}
                Assert.NotNull(main.DotNetBarManager1.GetItem(name))
            Next
            Assert.True(main.StatusBar1.Visible)
            Assert.NotNull(DirPanel)
            Assert.Equal(1, FL_Wind_Collection.NumWindows)
            ' The first window's channel is left in gChannel, and this only requires it to be
            ' positive.
            Assert.True(gChannel > 0)
            Assert.True(main.FirstFLWindowIsOpen)
            Assert.NotNull(main.NotifyIcon1.Icon)
            ' The tray icon is loaded at start but stays hidden. The standby test shows it
            ' becoming visible.
            Assert.False(main.NotifyIcon1.Visible)
            ' Together with the empty Messages list, an empty error log means the start produced
            ' nothing that Running collects.
            Assert.Equal("", Running.ErrorLog())
            Assert.Empty(Running.Messages)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub CommandLineViewsItsFilesWithItsSwitches()
        Dim a As String = Running.WriteDxf("a.dxf")
        ' The switches as this test uses them: /nc turns off the path in the caption, /debug sets
        ' IsDebug, -u[...] and -p[...] carry the user name and password inside brackets, and the
        ' quoted path is the file to view.
        Dim main As MainForm = Running.Start("/nc /debug -u[Bob] -p[Pw] """ & a & """")
        Try
            Assert.True(Running.WaitForDrawing(a))
            Assert.False(gVars.DisplayPathInCaptionBar)
            Assert.True(IsDebug)
            Assert.Equal("Bob", gVars.UserName)
            Assert.Equal("Pw", gVars.UserPassword)
            ' Indexing the collection by channel gives "a.dxf" even though the full folder path
            ' was passed.
            Assert.Equal("a.dxf", FL_Wind_Collection.Item(gChannel))
        Finally
            ' IsDebug is shared state that the run leaves set, so it is cleared before Finish,
            ' ahead of other tests.
            IsDebug = False
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub PrintSwitchPrintsTheFilesOnALayoutAndEnds()
        Dim a As String = Running.WriteDxf("a.dxf")
        Try
            ' With /pn the start returns Nothing, so no main window is kept. The bracketed layout
            ' "Model" is stored lower-cased as "model".
            Assert.Null(Running.Start("/pn[l=Model] " & a))
            Assert.Equal(0, UsePrintDialog)
            Assert.Equal("model", gVars.LayoutsToPrint)
            ' The run closes itself once it has printed, so the test waits for AppIsClosed instead
            ' of closing anything.
            Assert.True(Running.WaitFor(Function() gVars.AppIsClosed))
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ViewDialogOpensADrawingAndF12StepsToTheNextFile()
        Dim a As String = Running.WriteDxf("a.dxf")
        Dim b As String = Running.WriteDxf("b.dxf")
        Dim main As MainForm = Running.Start()
        Try
            Running.CloseMessages = False
            ' The view dialog is modal, so the key call below blocks. A timer polling every 200 ms
            ' finds the dialog, fills in the path and sets DialogResult to OK, which closes the
            ' dialog and lets the call return. The timer stops itself on its first hit.
            Dim t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   Dim v = Application.OpenForms.OfType(Of ViewDialog)().FirstOrDefault()
                                   If v Is Nothing Then Return
                                   t.Stop()
                                   v.txtViewStr.Text = a
                                   v.DialogResult = DialogResult.OK
                               End Sub
            t.Start()
            ' Ctrl+V goes through MessageFilter_KeyDown as a key press would, and that opens the
            ' view dialog.
            MessageFilter_KeyDown(New KeyEventArgs(Keys.V Or Keys.Control))
            Running.CloseMessages = True
            Assert.True(Running.WaitForDrawing(a))
            Assert.Equal("a.dxf", FL_Wind_Collection.Item(gChannel))
            ' The Files tab lists the folder; F12 views the next file in it.
            Assert.Equal(2, DirPanel.FileCount)
            ' F12 moves from a.dxf to b.dxf, the other of the two files written to the folder. F11
            ' then steps back to a.dxf.
            MessageFilter_KeyDown(New KeyEventArgs(Keys.F12))
            Assert.True(Running.WaitForDrawing(b))
            MessageFilter_KeyDown(New KeyEventArgs(Keys.F11))
            Assert.True(Running.WaitForDrawing(a))
            Assert.Equal("", Running.ErrorLog())
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub WindowsOpenCompareArrangeCloseAndTheLastReopens()
        Dim main As MainForm = Running.Start()
        Try
            Assert.True(Running.OpenDrawing(Running.WriteDxf("a.dxf")))
            ' Compare takes two drawings, so a second window is opened and b.dxf is viewed in it.
            Running.ClickItem("ID_NewWindow")
            Assert.Equal(2, FL_Wind_Collection.NumWindows)
            Assert.True(Running.OpenDrawing(Running.WriteDxf("b.dxf")))
            ' The engine's compare dialog takes the two drawings, whose extents match: the compare
            ' window stays as the current channel.
            Running.ClickItem("ID_Compare")
            Assert.Empty(Running.Messages)
            ' The compare adds a third window alongside the two drawing windows.
            Assert.Equal(3, FL_Wind_Collection.NumWindows)
            Assert.True(FL_Wind_Collection.WindowIsCompare(gChannel))
            Running.ClickItem("ID_Cascade")
            Running.ClickItem("ID_Tile")
            ' Tile is clicked after Cascade, so the stored preference is horizontal tiling.
            Assert.Equal(MdiLayout.TileHorizontal, gVars.TilePreference)
            Running.ClickItem("ID_CloseAllWindows")
            ' The count is waited for rather than read at once, and it settles at one window, not
            ' zero.
            Assert.True(Running.WaitFor(Function() FL_Wind_Collection.NumWindows = 1))
            Assert.Equal("", Running.ErrorLog())
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub CompareOfDrawingsWhoseExtentsDifferSaysSoAndClosesTheCompareWindow()
        Running.Start()
        Try
            Assert.True(Running.OpenDrawing(Running.WriteDxf("a.dxf")))
            Running.ClickItem("ID_NewWindow")
            Dim wide As String = Running.WriteDxf("wide.dxf")
            ' Rewriting one value in the DXF text gives wide.dxf extents that differ from a.dxf.
            IO.File.WriteAllText(wide, IO.File.ReadAllText(wide).Replace("11" & vbLf & "100", "11" & vbLf & "300"))
            Assert.True(Running.OpenDrawing(wide))
            Running.ClickItem("ID_Compare")
            ' Single also requires that exactly one message was shown.
            Assert.Equal("The extents of the files selected for comparison do not match!" & vbCrLf & "Comparison canceled.", Running.Messages.Single())
            ' The failed compare leaves only the two drawing windows, and the current channel is
            ' not a compare window.
            Assert.Equal(2, FL_Wind_Collection.NumWindows)
            Assert.False(FL_Wind_Collection.WindowIsCompare(gChannel))
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ExitToStandbyHidesToTheTrayAndTheTrayRestores()
        Dim main As MainForm = Running.Start()
        Try
            ' Standby hides the main form and shows the tray icon without closing the program.
            Running.ClickItem("mExitToStandby")
            Assert.True(gVars.InStandbyMode)
            Assert.False(main.Visible)
            Assert.True(main.NotifyIcon1.Visible)
            Assert.False(gVars.AppIsClosed)
            Running.RestoreFromStandby()
            Assert.True(main.Visible)
            Assert.False(main.NotifyIcon1.Visible)
            ' The single drawing window is still there after the program returns from standby.
            Assert.Equal(1, FL_Wind_Collection.NumWindows)
            ' Unlike the standby item, mExitAndClose ends the program.
            Running.ClickItem("mExitAndClose")
            Assert.True(gVars.AppIsClosed)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub StealthStartGoesStraightToTheTray()
        ' /st goes to the tray with no drawing window. The tray icon appears only after the start
        ' has settled, hence the wait.
        Dim main As MainForm = Running.Start("/st")
        Try
            Assert.True(Running.WaitFor(Function() main.NotifyIcon1.Visible))
            Assert.True(gVars.InStandbyMode)
            Assert.False(main.Visible)
            Assert.Equal(0, FL_Wind_Collection.NumWindows)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub SettingsAreReadAtStartAndSavedOnExitWithTheRegistryKeys()
        ' The second argument gives stored settings as name=value pairs that are read at start:
        ' status bar off, MDI tabs off, and placement mode 1.
        Dim main As MainForm = Running.Start("", {"StatusBarOn=0", "UsingMDITabs=0", "RedSymbolPlacementMode=1"})
        Try
            Assert.False(main.StatusBar1.Visible)
            Assert.False(gVars.UseMDITabs)
            ' The symbols panel, as markup edit mode makes it, reads its saved placement.
            gVars.RedlineEditIsOn = True
            ' SymbolObj is built while RedlineEditIsOn is set, and the stored placement mode 1
            ' reads back as FixedSize.
            CreateSymbolObj()
            Assert.Equal(FLSymbolControl.FLSymbolControl.PlacementMode.FixedSize, SymbolObj.SymbolPlacementMode)
            ' Save Options writes the symbol placement as the numbers GetSavedSettings reads.
            SymbolObj.SymbolRotation = FLSymbolControl.FLSymbolControl.Rotation.Degrees_90
            ' SaveOptions stores the placement mode as the string "1" and the 90-degree rotation
            ' as the integer 90.
            SaveOptions()
            Assert.Equal("1", FLUser.ReadString("RedSymbolPlacementMode", ""))
            Assert.Equal(90, FLUser.ReadInt("RedSymbolPlaceRotation", 0))
            ' Exit saves the window's place and the usage counts.
            main.Close()
            Assert.True(gVars.AppIsClosed)
            Assert.Equal(main.Width, FLUser.ReadInt("cx", 0))
            Assert.Equal(0, FLUser.ReadInt("UsingMDITabs", 1))
            Assert.NotEqual("", FLUser.ReadString("FirstUsed", ""))
            ' Besides the user settings, exit writes two string values under a key in
            ' HKEY_CURRENT_USER.
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Dordevel Software\GalriNex")
            Assert.Equal("15", key.GetValue("CurVer"))
            Assert.Equal("1", key.GetValue("Is64Bit"))
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ASecondStartHandsItsCommandLineToTheFirst()
        Dim main As MainForm = Running.Start()
        Try
            Dim a As String = Running.WriteDxf("a.dxf")
            ' Looking up the running instance by this window name must find the test's own
            ' MsgWindow.
            Dim first As IntPtr = CheckForAnotherFLInstance("FL15_MSGWINDOW")
            Assert.Equal(MsgWindow.Handle, first)
            ' What SwitchToPrevInstance posts from the second start.
            PostMessage(first, MessageWindowClass.MSG_TYPE.FL_Another_App, New IntPtr(GlobalAddAtom("""" & a & """")), IntPtr.Zero)
            Assert.True(Running.WaitForDrawing(a))
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub APrintRequestWhoseFirstFileIsMissingPrintsTheRest()
        Dim main As MainForm = Running.Start()
        Try
            Dim a As String = Running.WriteDxf("a.dxf")
            Dim missing As String = Path.Combine(Running.Folder, "missing.dxf")
            ' The handed-over line lists /pn, then a missing file, then a.dxf. Printing must go on
            ' past the missing file, and DemoHasPrinted becomes True once something prints.
            PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.FL_Another_App, New IntPtr(GlobalAddAtom("/pn """ & missing & """ """ & a & """")), IntPtr.Zero)
            Assert.True(Running.WaitFor(Function() DemoHasPrinted))
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub CommandsQueuedDuringTheStartLeaveLaterOnesToRunAtOnce()
        Dim main As MainForm = Running.Start()
        Try
            Dim a As String = Running.WriteDxf("a.dxf")
            Dim b As String = Running.WriteDxf("b.dxf")
            ' A command line handed over while the start ran, processed as Main2 does.
            ReDim CommandsToProcess(1)
            CommandsToProcess(1).CommandString = """" & a & """"
            ' After the queued command has been processed, a command posted later must still run
            ' at once, which the wait on b.dxf checks.
            ProcessCommands(True)
            PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.FL_Another_App, New IntPtr(GlobalAddAtom("""" & b & """")), IntPtr.Zero)
            Assert.True(Running.WaitForDrawing(b))
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub AMissingFileShownWithItsSizeSaysItDoesNotExist()
        ' With DisplayFileSize on, viewing a file that does not exist shows a message instead of
        ' opening a window.
        Dim main As MainForm = Running.Start("", {"DisplayFileSize=1"})
        Try
            Assert.True(gVars.DisplayFileSize)
            Dim missing As String = Path.Combine(Running.Folder, "missing.dxf")
            ViewFile(missing, VT.OpenDialog, NEW_WINDOW.NW_Decide, "")
            ' The message comes later, so the test waits up to 5000 ms for it.
            Assert.True(Running.WaitFor(Function() Running.Messages.Count > 0, 5000))
            ' Comparing against a one-element array also requires that exactly one message was
            ' shown.
            Assert.Equal({"File does not exist: " & missing}, Running.Messages)
        Finally
            Running.Finish()
        End Try
    End Sub

End Class
