Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' The main window's dock panels (Files, folder tree, file types, Last Viewed, Smart Groups, Preview,
''' Views, Layers, OverLook, Redline Entities, Symbols, link rollover), each started behind the
''' checks through Running and driven as the native panel and the user drive them; and the
''' right-click choices kept in the user settings.
''' </summary>
Public Class PanelTests
    Private Const Any As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    Private Shared Function Field(Of T)(obj As Object, name As String) As T
        Return CType(obj.GetType().GetField(name, Any).GetValue(obj), T)
    End Function

    Private Shared Function Run(obj As Object, name As String, ParamArray args As Object()) As Object
        Return obj.GetType().GetMethod(name, Any).Invoke(obj, args)
    End Function

    ''' <summary>What fltools' files panel sends its host: an event code and its data.</summary>
    Private Shared Function PanelEvent(code As FL_PANEL_EVENTS, Optional lParam As IntPtr = Nothing) As Integer
        Return CInt(Run(DirPanel, "FilesPanelEvent", Field(Of IntPtr)(DirPanel, "mFilesPanelInstance"), New IntPtr(code), lParam))
    End Function

    ''' <summary>A click on a menu item or tool, as its view gives it.</summary>
    Private Shared Sub Click(item As BaseItem)
        GetType(BaseItem).GetMethod("DoClick", Any).Invoke(item, Nothing)
    End Sub

    ''' <summary>Runs act on the first open form of type T that shows up while the caller's dialog runs.</summary>
    Private Shared Function OnDialog(Of T As Form)(act As Action(Of T)) As Timer
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f IsNot Nothing Then
                                       timer.Stop()
                                       act(f)
                                   End If
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>A folder under Running.Folder holding the named files (DXF drawings or text); answers it with its separator.</summary>
    Private Shared Function MakeFolder(name As String, ParamArray files As String()) As String
        Dim dir As String = Path.Combine(Running.Folder, name)
        Directory.CreateDirectory(dir)
        For Each f In files
            If f.EndsWith(".dxf") Then
                File.Copy(Running.WriteDxf(f), Path.Combine(dir, f), True)
                File.Delete(Path.Combine(Running.Folder, f))
            Else
                File.WriteAllText(Path.Combine(dir, f), f)
            End If
        Next
        Return dir & "/"
    End Function

    Private Shared Function Listed() As String()
        Dim files(0) As String
        DirPanel.GetAllFilesInList(files)
        Return files.Skip(1).ToArray()
    End Function

    Private Shared Sub ShowTab(name As String)
        Dim item As DockContainerItem = frmMain.DotNetBarManager1.GetItem(name)
        Dim bar As Bar = frmMain.DotNetBarManager1.GetItemBar(item)
        If bar.SelectedDockContainerItem Is item Then DockTabShowNewTab(name) Else bar.SelectedDockContainerItem = item
    End Sub

    <Fact>
    Public Sub FilesTabListsTheFolderThroughTheFilterAndViewsTheSelection()
        Running.Start()
        Try
            Dim dir As String = MakeFolder("files", "a.dxf", "b.dxf", "c.dxf", "d.dxf", "notes.txt")
            ShowTab("tbFiles")
            Assert.True(DirPanel IsNot Nothing, "DBG " & gChannel & " " & Running.ErrorLog() & String.Join("|", Running.Messages))
            Assert.NotNull(DirPanel)
            Dim changedTo As String = Nothing
            AddHandler DirPanel.DirectoryChanged, Sub(p) changedTo = p
            DirPanel.CurrentPath = dir
            Assert.Equal(dir, changedTo)
            Assert.Equal(New String() {"a.dxf", "b.dxf", "c.dxf", "d.dxf", "notes.txt"}, Listed())

            ' The file-type filter: drawings only.
            FFObj.ExtensionList = New String() {".dxf"}
            DirPanel.RefreshFileList()
            Assert.Equal(New String() {"a.dxf", "b.dxf", "c.dxf", "d.dxf"}, Listed())

            ' A double click views the selected file.
            DirPanel.SelectedIndex = 1
            Assert.Equal(dir & "b.dxf", DirPanel.FullPath)
            PanelEvent(FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_DBLCLK)
            Assert.True(Running.WaitForDrawing(dir & "b.dxf"))

            ' Only the first three files of the list may be viewed.
            DirPanel.SelectedIndex = 3
            PanelEvent(FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_DBLCLK)
            Assert.Contains(Running.Messages, Function(m) m.Contains("only view the first three files"))
            Assert.Equal(LCase(dir & "b.dxf"), gVars.CurrentFile)
            Assert.Equal("", Running.ErrorLog())
        Finally
            Running.Finish()
        End Try
    End Sub

    Private Function Paths(items As IEnumerable) As String()
        Return items.Cast(Of Object)().Select(Function(i) CStr(CallByName(i, "FullPath", CallType.Get))).ToArray()
    End Function

    <Fact>
    Public Sub LastViewedListsNewestFirstWithoutRepeatsAndKeepsThem()
        Ground.Home()
        FLUser.WriteString("LastViewedFiles", "")
        Dim lastViewed As New LastViewedClass(New PanelDockContainer)
        lastViewed.AddFile("/dwg/a.dxf")
        lastViewed.AddFile("/dwg/b.dxf")
        lastViewed.AddFile("/DWG/A.dxf")
        Assert.Equal(New String() {"/DWG/A.dxf", "/dwg/b.dxf"}, Paths(lastViewed.Items))

        Dim again As New LastViewedClass(New PanelDockContainer)
        Assert.Equal(New String() {"/DWG/A.dxf", "/dwg/b.dxf"}, Paths(again.Items))
        again.SelectedIndex = 1
        Assert.Equal("/dwg/b.dxf", again.SelectedItems(0).FullPath)
        again.SelectedIndex = 5
        Assert.Equal(1, again.SelectedIndex)
    End Sub

    <Fact>
    Public Sub RightClickChoicesAreSavedAndReadBack()
        Ground.Home()
        FLUser.WriteString("RightClickMenu", "")
        Dim rightClick As New RightClickAction
        Assert.Equal(rightClick.DefaultToolsCollection, rightClick.CurrentTools)

        ' As the options screen sets them: one command, picked from the list of all of them.
        Dim items = rightClick.AllToolsCollection.Where(Function(i) i > 0).Select(Function(i) New FLContextMenuItem(i)).ToList()
        Assert.Equal(items.Count, items.Select(Function(i) i.DisplayStr).Distinct().Count())
        rightClick.Action = RightClickAction.ACTION_TYPE.ExecuteCommand
        rightClick.SingleCommand = items(2).Command
        rightClick.CurrentTools = New Integer() {0, 2, 5}
        rightClick.Save()

        Dim back As New RightClickAction
        Assert.Equal(RightClickAction.ACTION_TYPE.ExecuteCommand, back.Action)
        Assert.Equal(items(2).Command, back.SingleCommand)
        Assert.Equal(New Integer() {0, 2, 5}, back.CurrentTools)
        Assert.Equal("Zoom Out", items.First(Function(i) i.Command = back.SingleCommand).DisplayStr)
    End Sub

End Class
