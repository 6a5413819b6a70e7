
' One WinForms host at a time: the tests share the control's module state and the engine's channels.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The engine calls the tests make to set up a drawing and read its state back.</summary>
Friend Module Engine
    Declare Function OpenDwgWindow Lib "flengine.dll" (ByVal hParent As IntPtr, ByVal Channel As Integer, ByVal Xpos As Integer, ByVal Ypos As Integer, ByVal Width As Integer, ByVal Height As Integer) As IntPtr
    Declare Function CloseDwgWindow Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Declare Function DrawDwgFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String) As Integer
    Declare Function SendFLCommand Lib "flengine.dll" (ByVal Channel As Integer, ByVal Param1 As Integer, ByVal Param2 As Integer) As Integer
    Declare Function GetFLStatus Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As Integer) As Integer
    Declare Function CreateRedLayer Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerName As String, ByVal VisibleFlag As Integer, ByVal Color As Integer) As Integer
    Declare Function SetRedLayerSettings Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerName As String, ByVal IndexFlag As Integer, ByVal ValueString As String) As Integer
    Declare Function GetRedLayerSettings Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerName As String, ByVal PropIndex As Integer, ByVal ValueString As StringBuilder) As Integer
    Declare Function CreateRedlineGroup Lib "flengine.dll" (ByVal Channel As Integer, ByVal GroupName As String, ByVal UserName As String, ByVal Comment As String, ByVal Reserved1 As Integer, ByVal Reserved2 As Integer) As Integer
    Declare Function SetRedlineGroupProperties Lib "flengine.dll" (ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawNow As Integer) As Integer
    Declare Function GetRedlineGroupProperties Lib "flengine.dll" (ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As StringBuilder) As Integer
    Declare Function SetRedEntityProperties Lib "flengine.dll" (ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawFlag As Integer) As Integer
    Declare Function GetRedEntityProperties Lib "flengine.dll" (ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As StringBuilder) As Integer
    Declare Function FindFirstTagTypeAndName Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As StringBuilder, ByVal EntityType As StringBuilder, ByVal EntityName As StringBuilder) As Integer
    Declare Function FindNextTagTypeAndName Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As StringBuilder, ByVal EntityType As StringBuilder, ByVal EntityName As StringBuilder) As Integer
    Declare Function SelectRedlineEntitiesByTag Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tags As String, ByVal SelectFlag As Integer) As Integer
    Declare Function GetFirstSelEntity Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As StringBuilder, ByVal Reserved As Integer) As Integer
    Declare Function GetNextSelEntity Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As StringBuilder, ByVal Reserved As Integer) As Integer
    Declare Function GetWindowCoords Lib "flengine.dll" (ByVal Channel As Integer, ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As Integer
    Declare Function InsertRedSymbol Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As String, ByVal SymbolName As String, ByVal SymbolScale As Double, ByVal ColorIndexOrRGB As String, ByVal Rotation As Double, ByVal OverwritePriority As Integer) As Integer

    Function EntityProp(ch As Integer, handle As String, index As Integer) As String
        Dim b As New StringBuilder(256)
        GetRedEntityProperties(ch, handle, index, b)
        Return b.ToString
    End Function

    Function LayerProp(ch As Integer, layer As String, index As Integer) As String
        Dim b As New StringBuilder(256)
        If GetRedLayerSettings(ch, layer, index, b) <> 1 Then Return Nothing
        Return b.ToString
    End Function

    Function GroupProp(ch As Integer, group As String, index As Integer) As String
        Dim b As New StringBuilder(256)
        If GetRedlineGroupProperties(ch, group, index, b) <> 1 Then Return Nothing
        Return b.ToString
    End Function

    ''' <summary>The tags of every redline entity of the channel, in the engine's order.</summary>
    Function Tags(ch As Integer) As List(Of String)
        Dim l As New List(Of String), tagBuf As New StringBuilder(100), typeBuf As New StringBuilder(100), nameBuf As New StringBuilder(100)
        Dim r = FindFirstTagTypeAndName(ch, tagBuf, typeBuf, nameBuf)
        While r >= 1
            l.Add(tagBuf.ToString)
            r = FindNextTagTypeAndName(ch, tagBuf, typeBuf, nameBuf)
        End While
        Return l
    End Function

    Function Selected(ch As Integer) As List(Of String)
        Dim l As New List(Of String), t As New StringBuilder(100)
        Dim r = GetFirstSelEntity(ch, t, 0)
        While r >= 1
            l.Add(t.ToString)
            r = GetNextSelEntity(ch, t, 0)
        End While
        Return l
    End Function

    Function View(ch As Integer) As Double()
        Dim v(3) As Double
        GetWindowCoords(ch, v(0), v(1), v(2), v(3))
        Return v
    End Function
End Module

''' <summary>
''' What the viewer holds when it shows the control: a form with the control beside the drawing panel, a
''' channel showing a 200 x 100 DXF with redline layers Markup (colour 1) and Review (5), a comment group
''' "Site Notes" (user ann), a Line and a Box drawn on Markup with no group, a Circle and a Note drawn on
''' Review in Site Notes. Entities take their layer's colour.
''' </summary>
Friend NotInheritable Class Host
    Implements IDisposable

    Private Shared NextChannel As Integer = 10
    Public ReadOnly Channel As Integer
    Public ReadOnly Form As Form
    Public ReadOnly Manager As DotNetBarManager
    Public ReadOnly Ctl As RedlineEntityControl
    Public ReadOnly List As ListView
    Public ReadOnly Dialogs As New Dialogs
    Public ReadOnly Line, Box, Circle, Note As String
    Private ReadOnly Dir As String

    Public Sub New(Optional editMode As Boolean = True, Optional sort As RedlineEntityControl.Sort_Type = RedlineEntityControl.Sort_Type.ByLayer)
        Dir = Path.Combine(Path.GetTempPath(), "RedlineTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Dim dxf = Path.Combine(Dir, "plan.dxf")
        File.WriteAllText(dxf, String.Join(vbLf, {"0", "SECTION", "2", "HEADER", "9", "$EXTMIN", "10", "0.0", "20", "0.0",
            "9", "$EXTMAX", "10", "200.0", "20", "100.0", "0", "ENDSEC", "0", "SECTION", "2", "ENTITIES",
            "0", "LINE", "8", "0", "10", "0.0", "20", "0.0", "11", "200.0", "21", "100.0", "0", "ENDSEC", "0", "EOF", ""}))

        Form = New Form With {.Size = New Size(700, 500)}
        Manager = New DotNetBarManager()
        Manager.ParentForm = Form
        Dim pnl As New Panel With {.Dock = DockStyle.Fill}
        Ctl = New RedlineEntityControl(Manager) With {.Dock = DockStyle.Left, .Width = 320}
        Form.Controls.Add(pnl)
        Form.Controls.Add(Ctl)
        Form.Show()
        Application.DoEvents()

        Channel = NextChannel
        NextChannel += 1
        OpenDwgWindow(pnl.Handle, Channel, 0, 0, pnl.Width, pnl.Height)
        Assert.Equal(0, DrawDwgFile(Channel, dxf))
        SetRedEntityProperties(Channel, "", 2, "-1", 0)
        CreateRedLayer(Channel, "Markup", 1, 1)
        CreateRedLayer(Channel, "Review", 1, 5)
        CreateRedlineGroup(Channel, "Site Notes", "ann", "Walls to check", 0, 0)
        SetRedLayerSettings(Channel, "Markup", 0, "Markup")
        Line = Draw(94)
        Box = Draw(95)
        SetRedLayerSettings(Channel, "Review", 0, "Review")
        SetRedlineGroupProperties(Channel, "Site Notes", 0, "Site Notes", 0)
        Circle = Draw(96)
        Note = Draw(99)

        ' As the viewer's CreateRedlineEntitiesObj sets it up.
        Ctl.ErrorLogFile = Path.Combine(Dir, "errors.log")
        Ctl.GalriNexChannel = Channel
        Ctl.InEditMode = editMode
        Ctl.SortType = sort
        List = Ctl.Controls.OfType(Of Control).First().Controls.OfType(Of ListView).Single()
        Application.DoEvents()
    End Sub

    ''' <summary>Runs an engine drawing command; answers the tag of the entity it added.</summary>
    Public Function Draw(command As Integer) As String
        Assert.Equal(1, SendFLCommand(Channel, command, 0))
        Return Tags(Channel).Last()
    End Function

    Public Function Rows() As List(Of ListTreeItem)
        Return List.Items.Cast(Of ListViewItem).Select(Function(i) CType(i.Tag, ListTreeItem)).ToList()
    End Function

    ''' <summary>Row texts as the tree shows them: "+" before a layer or group row, "-" before an entity row.</summary>
    Public Function Outline() As String
        Return String.Join(" ", Rows().Select(Function(r) If(r.ItemType = ListTreeItem.Item_Type.Entity, "-" & r.Text, "+" & r.Text)))
    End Function

    ''' <summary>The row of a layer or group name, or of an entity handle.</summary>
    Public Function Row(key As String) As ListViewItem
        Return List.Items.Cast(Of ListViewItem).First(
            Function(i) If(CType(i.Tag, ListTreeItem).ItemType = ListTreeItem.Item_Type.Entity, CType(i.Tag, ListTreeItem).Handle, CType(i.Tag, ListTreeItem).Text) = key)
    End Function

    Public Function SelectedKeys() As List(Of String)
        Return List.SelectedItems.Cast(Of ListViewItem).Select(Function(i) If(CType(i.Tag, ListTreeItem).Handle, CType(i.Tag, ListTreeItem).Text)).ToList()
    End Function

    ''' <summary>A mouse click on a row at x (expand box 2-10, bulb 11-29, colour 29-43, text beyond),
    ''' the row becoming the selection first as the list does on mouse down; extra rows stay selected with it.</summary>
    Public Sub Click(key As String, Optional x As Integer = 80, Optional button As MouseButtons = MouseButtons.Left, Optional alsoSelected As String() = Nothing)
        Dim item = Row(key)
        Dim y = item.Bounds.Top + item.Bounds.Height \ 2
        Raise(List, "OnMouseDown", New MouseEventArgs(button, 1, x, y, 0))
        List.SelectedItems.Clear()
        For Each k In If(alsoSelected, {})
            Row(k).Selected = True
        Next
        item.Selected = True
        Raise(List, "OnMouseUp", New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    ''' <summary>A right click below the last row.</summary>
    Public Sub RightClickEmptyArea()
        Raise(List, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 80, List.ClientSize.Height - 3, 0))
    End Sub

    Public Sub DoubleClick(key As String)
        List.SelectedItems.Clear()
        Row(key).Selected = True
        Raise(List, "OnDoubleClick", EventArgs.Empty)
    End Sub

    ''' <summary>Drops the selected rows on a row, as a drag started in the list does.</summary>
    Public Sub DropOn(key As String)
        Dim data As New DataObject()
        data.SetData("SourceName", "lstEntities")
        Dim r = Row(key).Bounds
        Dim p = List.PointToScreen(New Point(80, r.Top + r.Height \ 2))
        Raise(List, "OnDragDrop", New DragEventArgs(data, 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move))
    End Sub

    ''' <summary>Clicks the entry of an open popup menu, as the user does.</summary>
    Public Sub Menu(name As String)
        Dim item = Manager.GetItem(name)
        Assert.True(item IsNot Nothing, name)
        Dim views = CType(GetType(BaseItem).GetField("mViews", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(item), List(Of ToolStripItem))
        Dim view = views.Last(Function(v) Not v.IsDisposed)
        Assert.True(view.Enabled AndAlso item.Visible, name & " is not enabled")
        view.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The in-place editor the control opens over a layer or group row.</summary>
    Public Function Editor() As TextBox
        Return List.Controls.OfType(Of TextBox).Single()
    End Function

    Public Shared Sub Raise(target As Object, method As String, e As EventArgs)
        Dim m = target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing)
        m.Invoke(target, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>What the control wrote to its error log (it logs every error it handles).</summary>
    Public ReadOnly Property Errors As String
        Get
            Dim f = Path.Combine(Dir, "errors.log")
            Return If(File.Exists(f), File.ReadAllText(f), "")
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim errs = Errors
        Ctl.ErrorLogFile = ""
        Dialogs.Dispose()
        CloseDwgWindow(Channel)
        Form.Dispose()
        Try
            Directory.Delete(Dir, True)
        Catch
        End Try
        Assert.Equal("", errs)
    End Sub
End Class
