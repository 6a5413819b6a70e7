''' <summary>The Last Viewed tab and the right-click choices, kept in the user settings.</summary>
Public Class PanelTests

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
