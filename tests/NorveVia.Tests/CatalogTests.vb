Imports System.Threading
Imports NorveVia
Imports PictureDBLibrary
Imports NorveVia.Tests.Ground

''' <summary>
''' The jobs of NorveVia, run as its window (or its command line) runs them, on small DXF folders.
''' One collection: the program's state is one per process.
''' </summary>
<Collection("NorveVia")>
Public Class CatalogTests
    ''' <summary>FLBitmapThreadClass logs under this interned string; holding it slows each render by seconds.</summary>
    Private Shared ReadOnly RenderLog As Object = "Try Lock"

    Private Shared Sub Setting(ByVal Name As String, ByVal Value As String)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Root & "config")
        Dim s As New AppSettings(True)
        s.IsGalriNex = True
        s.WriteString(Name, Value)
    End Sub

    Private Shared Function Completed() As Integer
        SyncLock Shown
            Return Shown.Where(Function(m) m = "Catalog Completed.").Count
        End SyncLock
    End Function

    ''' <summary>Presses Catalog Now (incremental or rebuild all) and waits for the end.</summary>
    Private Shared Sub CatalogNow(ByVal RebuildAll As Boolean)
        Dim before = Completed()
        OnUI(Sub()
                 Module1.frmMain.optRebuildAll.Checked = RebuildAll
                 Module1.frmMain.optIncremental.Checked = Not RebuildAll
                 Module1.frmMain.btnCatalogNow.PerformClick()
             End Sub)
        WaitFor(Function() Completed() > before AndAlso Module1.frmMain.btnCatalogNow.Enabled, "Catalog Completed")
    End Sub

    Private Shared Sub AddFolder(ByVal Folder As String)
        OnUI(Sub() Module1.AddThisDirectoryToList(Folder, True, True, ""))
    End Sub

    Private Shared Function Row(ByVal Folder As String) As ListViewItem
        Return Module1.frmMain.listView1.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.Text = Folder)
    End Function

    Private Shared Function Log() As String
        Return File.ReadAllText(Root & "logs/NorveVia_Progress.log")
    End Function

    ' Catalog Now stores each drawing's thumbnail and search text; empty, redline and excluded files get none.
    <Fact>
    Public Sub CatalogNowStoresAThumbnailOfEachDrawing()
        NoCatalog()
        Setting("CB_ExcludedExtensions", "bak")
        Dim dir = NewFolder("cat")
        WriteDxf(dir & "/a.dxf", {"HELLO", "WORLD", "HELLO"})
        WriteDxf(dir & "/sub/b.dxf", {}, "A-101")
        File.WriteAllText(dir & "/empty.dxf", "")
        File.WriteAllText(dir & "/a.red", "redline")
        File.WriteAllText(dir & "/a.bak", "backup")
        Start()
        AddFolder(dir)
        CatalogNow(True)
        CloseWindow()

        Dim text As String = Nothing
        Dim a = Thumbnail(dir & "/a.dxf", text)
        Assert.Equal(New Size(160, 120), a.Size)
        Assert.Equal(Color.FromArgb(0, 0, 0).ToArgb, a.GetPixel(5, 5).ToArgb)     ' "Black", the default
        Assert.Equal(" HELLO WORLD ", text)
        Assert.NotNull(Thumbnail(dir & "/sub/b.dxf", text))
        Assert.Equal(" A-101 ", text)
        For Each skipped In {"empty.dxf", "a.red", "a.bak"}
            Assert.Null(Thumbnail(dir & "/" & skipped, text))
        Next
        Assert.Equal(7, FolderRecords()(dir).Settings)
    End Sub

    <Fact>
    Public Sub AnIncrementalRunBacksUpTheCatalogAndSkipsCurrentDrawings()
        NoCatalog()
        Dim dir = NewFolder("incr")
        WriteDxf(dir & "/a.dxf", {"ONE"})
        Start()
        AddFolder(dir)
        CatalogNow(True)
        WriteDxf(dir & "/b.dxf", {"TWO"})
        CatalogNow(False)
        CloseWindow()

        Assert.Single(Directory.GetFiles(DBFolder & "Backup", "NorveVia-*.dbf"))
        Assert.Contains("No need to add - date is good: " & dir & "\a.dxf", Log())
        Assert.DoesNotContain("No need to add - date is good: " & dir & "\b.dxf", Log())
        Dim text As String = Nothing
        Assert.NotNull(Thumbnail(dir & "/a.dxf", text))
        Assert.NotNull(Thumbnail(dir & "/b.dxf", text))
    End Sub

    ' The folder list as added, edited, removed and unchecked in the window is kept in the catalogue.
    <Fact>
    Public Sub TheFolderListIsKeptInTheCatalog()
        NoCatalog()
        Dim p = NewFolder("list-p"), q = NewFolder("list-q"), r = NewFolder("list-r"), s = NewFolder("list-s")
        WriteDxf(r & "/r.dxf", {"R"})
        Start()
        ItemAnswers.Enqueue(Tuple.Create(p, True))
        OnUI(Sub() Module1.frmMain.btnAdd.PerformClick())
        ItemAnswers.Enqueue(Tuple.Create(q, False))
        OnUI(Sub() Module1.frmMain.btnAdd.PerformClick())
        ItemAnswers.Enqueue(Tuple.Create(s, False))
        OnUI(Sub() Module1.frmMain.btnAdd.PerformClick())
        ItemAnswers.Enqueue(Tuple.Create(r, True))             ' q is edited into r
        OnUI(Sub()
                 Row(q).Selected = True
                 Module1.frmMain.btnEdit.PerformClick()
                 Row(s).Selected = True
                 Module1.frmMain.btnRemove.PerformClick()
                 Row(p).Checked = False
             End Sub)
        CatalogNow(False)
        CloseWindow()

        Start()
        Dim rows As New Dictionary(Of String, String())
        OnUI(Sub()
                 For Each i As ListViewItem In Module1.frmMain.listView1.Items
                     rows(i.Text) = {i.Checked.ToString, i.SubItems(1).Text, i.SubItems(2).Text}
                 Next
             End Sub)
        CloseWindow()
        Assert.Equal({p, r}, rows.Keys.OrderBy(Function(k) k).ToArray())
        Assert.Equal({"False", "True"}, rows(p).Take(2).ToArray())
        Assert.Equal({"True", "True", Date.Today.ToShortDateString}, rows(r))
    End Sub

    ' The thumbnail size, background colour and timeout chosen are used and remembered.
    <Fact>
    Public Sub SizeBackgroundAndTimeoutAreRemembered()
        NoCatalog()
        Dim dir = NewFolder("settings")
        WriteDxf(dir & "/a.dxf", {"A"})
        Start()
        AddFolder(dir)
        OnUI(Sub()
                 Module1.frmMain.cboBitmapSize.SelectedIndex = 0          ' 200 x 150
                 Module1.frmMain.cboBackgroundColor.SelectedIndex = 2     ' Inventor Gray
                 Module1.frmMain.txtTimeOut.Text = "3"
             End Sub)
        CatalogNow(True)
        CloseWindow()
        Dim text As String = Nothing
        Dim a = Thumbnail(dir & "/a.dxf", text)
        Assert.Equal(New Size(200, 150), a.Size)
        Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb, a.GetPixel(5, 5).ToArgb)

        Start()
        Dim chosen As String() = Nothing
        OnUI(Sub() chosen = {Module1.frmMain.cboBitmapSize.Text, Module1.frmMain.cboBackgroundColor.Text, Module1.frmMain.txtTimeOut.Text})
        CloseWindow()
        Assert.Equal({"Pixels: 200 x 150", "Inventor Gray", "3"}, chosen)
    End Sub

    ' A drawing not done within the timeout is logged as timed out and gets no thumbnail; the next folder is still catalogued.
    <Fact>
    Public Sub ADrawingNotDoneInTimeIsMarkedBadAndTheNextFolderCatalogued()
        NoCatalog()
        Dim slow = NewFolder("timeout"), other = NewFolder("timeout-next")
        ' A drawing the engine takes longer to read than a "minute" of the timeout (100 ms here).
        Dim big As New System.Text.StringBuilder("0" & vbLf & "SECTION" & vbLf & "2" & vbLf & "ENTITIES" & vbLf)
        For i = 1 To 400000
            big.Append("0" & vbLf & "LINE" & vbLf & "10" & vbLf & "0" & vbLf & "20" & vbLf & "0" & vbLf & "11" & vbLf & "1" & vbLf & "21" & vbLf & "1" & vbLf)
        Next
        File.WriteAllText(slow & "/big.dxf", big.Append("0" & vbLf & "ENDSEC" & vbLf & "0" & vbLf & "EOF" & vbLf).ToString)
        WriteDxf(other & "/b.dxf", {"B"})
        Start()
        Dim first = StartGalriNex.Channel
        AddFolder(slow)
        AddFolder(other)
        OnUI(Sub()
                 Module1.frmMain.txtTimeOut.Text = "1"
                 Module1.frmMain.optRebuildAll.Checked = True
                 Module1.frmMain.btnCatalogNow.PerformClick()
                 Module1.frmMain.Timer1.Interval = 100
             End Sub)
        WaitFor(Function() Completed() = 1 AndAlso Module1.frmMain.btnCatalogNow.Enabled, "Catalog Completed")
        Module1.bThread(1).Join()               ' the slow drawing's render ends; closing the window closes its channel
        CloseWindow()

        Assert.Contains(slow & "\big.dxf, Failure: Timed Out", ErrorLog())
        Dim text As String = Nothing
        Assert.Null(Thumbnail(slow & "/big.dxf", text))
        Assert.NotNull(Thumbnail(other & "/b.dxf", text))
        Assert.Contains("Closing Channel: " & first, Log())
        Assert.Equal(0, Declare_APIs.GetFLStatus(first, Declare_APIs.FL_CMD_CODE.channelok))
        File.Delete(slow & "/big.dxf")
    End Sub

    ' The silent command line catalogues the folder and its sub-folders and reports its window, progress and end to the caller.
    <Fact>
    Public Sub TheSilentCommandLineCataloguesAndReportsToTheCaller()
        NoCatalog()
        Dim dir = NewFolder("silent")
        WriteDxf(dir & "/a.dxf", {"A"})
        WriteDxf(dir & "/sub/b.dxf", {"B"})
        Dim caller = Receiver.Create()
        Start("/S|/F=" & dir & "|/ISF=1|/CI=4|/H=" & caller.ToInt64.ToString)
        WaitForExit()

        Assert.Empty(Shown)
        Dim handle = Assert.Single(Receiver.Got(Module1.MSG_TYPE.Task_OUT_Window_Handle))
        Assert.Equal(4, handle.Item2)
        Assert.Equal({50L, 100L}, Receiver.Got(Module1.MSG_TYPE.TASK_OUT_UPDATE).Select(Function(m) m.Item3).ToArray())
        Assert.Equal(4, Assert.Single(Receiver.Got(Module1.MSG_TYPE.TASK_OUT_COMPETED)).Item2)
        Dim text As String = Nothing
        Assert.NotNull(Thumbnail(dir & "/a.dxf", text))
        Assert.NotNull(Thumbnail(dir & "/sub/b.dxf", text))
    End Sub

    <Fact>
    Public Sub ACommandLineFolderInTheWindowGetsItsCatalogDate()
        NoCatalog()
        Dim first = NewFolder("cmd-first"), dir = NewFolder("cmd-window")
        WriteDxf(first & "/a.dxf", {"A"})
        WriteDxf(dir & "/b.dxf", {"B"})
        Start()
        AddFolder(first)
        CatalogNow(True)
        CloseWindow()

        Start("/F=" & dir & "|/ISF=0")
        CatalogNow(False)
        Dim lastUpdated As String = Nothing
        OnUI(Sub() lastUpdated = Row(dir).SubItems(2).Text)
        CloseWindow()
        Assert.Equal(Date.Today.ToShortDateString, lastUpdated)
        Assert.Equal(6, FolderRecords()(dir).Settings)
    End Sub

    ' An FTP folder is listed and catalogued over FTP with the login its address carries.
    <Fact>
    Public Sub AnFtpFolderIsListedAndCataloguedOverFtpWithTheLoginItCarries()
        NoCatalog()
        Dim root = NewFolder("ftproot")
        WriteDxf(root & "/drawings/a.dxf", {"A"})
        WriteDxf(root & "/drawings/sub/b.dxf", {"B"})
        Dim folder = "ftp://drawer:secret@127.0.0.1/drawings"
        Using server As New FtpServer(root, "drawer", "secret")
            Start()
            AddFolder(folder)
            CatalogNow(True)
            CloseWindow()
        End Using

        Assert.Empty(Shown.Where(Function(m) m <> "Catalog Completed."))
        Dim listed = CType(GetField("gFileList"), String()).Skip(1).OrderBy(Function(f) f).ToArray()
        Assert.Equal({folder & "/a.dxf", folder & "/sub/b.dxf"}, listed)
        Dim records = FolderRecords()
        Assert.Equal(7, records(folder).Settings)
        Assert.Equal(1, records(folder & "/sub").Settings)
        Dim text As String = Nothing
        Assert.NotNull(Thumbnail(folder & "/sub/b.dxf", text))
        Assert.Equal(" B ", text)
    End Sub

    <Fact>
    Public Sub ARefusedFtpLoginShowsTheServersAnswer()
        NoCatalog()
        Dim root = NewFolder("ftpdenied")
        WriteDxf(root & "/drawings/a.dxf", {"A"})
        Using server As New FtpServer(root, "drawer", "secret")
            Start()
            AddFolder("ftp://drawer:wrong@127.0.0.1/drawings")
            OnUI(Sub() Module1.frmMain.btnCatalogNow.PerformClick())
            WaitFor(Function() Shown.Count > 0, "the error")
            CloseWindow()
        End Using
        Assert.StartsWith("Error 530: 530 ", Assert.Single(Shown))
    End Sub

    ' A task handed over by atom while one runs: the running one is stopped, the new one runs after it, the atom is deleted.
    <Fact>
    Public Sub ATaskHandedOverByAtomRunsAfterTheStoppedOne()
        NoCatalog()
        Dim dirA = NewFolder("task-a"), dirB = NewFolder("task-b")
        For Each n In {"a1", "a2", "a3"}
            WriteDxf(dirA & "/" & n & ".dxf", {n})
        Next
        WriteDxf(dirB & "/b1.dxf", {"B1"})
        Dim caller = Receiver.Create()
        Dim atom As UShort
        Monitor.Enter(RenderLog)
        Try
            Start("/S|/F=" & dirA & "|/ISF=0|/CI=1|/H=" & caller.ToInt64.ToString)
            WaitFor(Function() Receiver.Got(Module1.MSG_TYPE.Task_OUT_Window_Handle).Count = 1, "the message window")
            Dim msgWindow As New IntPtr(Receiver.Got(Module1.MSG_TYPE.Task_OUT_Window_Handle)(0).Item3)
            atom = Receiver.GlobalAddAtom("/F=" & dirB & "|/ISF=0")
            Receiver.PostMessage(msgWindow, Module1.MSG_TYPE.Task_IN_NewTask, New IntPtr(atom), New IntPtr(2))
            Receiver.PostMessage(msgWindow, Module1.MSG_TYPE.Task_IN_Kill, New IntPtr(1), IntPtr.Zero)
            WaitFor(Function() Module1.NeedToClose, "the stop")
        Finally
            Monitor.Exit(RenderLog)
        End Try
        WaitForExit()

        Assert.Equal({2L}, Receiver.Got(Module1.MSG_TYPE.TASK_OUT_COMPETED).Select(Function(m) m.Item2).ToArray())
        Dim text As String = Nothing
        Assert.NotNull(Thumbnail(dirB & "/b1.dxf", text))
        Assert.Equal(1, {"a1", "a2", "a3"}.Where(Function(n) Thumbnail(dirA & "/" & n & ".dxf", text) IsNot Nothing).Count)
        Assert.Equal(0, Receiver.GlobalGetAtomName(atom, New System.Text.StringBuilder(256), 256))
    End Sub

End Class
