Imports System.Runtime.InteropServices

' One WinForms host at a time: the tests share the control's module state and the engine's channels.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The engine calls the tests make to set up a channel and read its state back.</summary>
Friend Module Engine
    Declare Function OpenDwgWindow Lib "flengine.dll" (ByVal hParent As IntPtr, ByVal Channel As Integer, ByVal Xpos As Integer, ByVal Ypos As Integer, ByVal Width As Integer, ByVal Height As Integer) As IntPtr
    Declare Function CloseDwgWindow Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Declare Function DrawDwgFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String) As Integer
    Declare Function SetFLConfig Lib "flengine.dll" (ByVal Channel As Integer, ByVal IndexNo As Integer, ByVal FlagNo As Integer, ByVal StrVal As String) As Integer
    Declare Function GetFLConfig Lib "flengine.dll" (ByVal Channel As Integer, ByVal Index As Integer, ByRef Flag As Integer, ByVal StringVal As StringBuilder) As Integer
    Declare Function FindFirstTagTypeAndName Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As StringBuilder, ByVal EntityType As StringBuilder, ByVal EntityName As StringBuilder) As Integer
    Declare Function FindNextTagTypeAndName Lib "flengine.dll" (ByVal Channel As Integer, ByVal Tag As StringBuilder, ByVal EntityType As StringBuilder, ByVal EntityName As StringBuilder) As Integer
    Declare Function GetRedEntityProperties Lib "flengine.dll" (ByVal Channel As Integer, ByVal Handle As String, ByVal PropIndex As Integer, ByVal PropertyString As StringBuilder) As Integer
    Declare Function GetLinkHandle Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Declare Function GetLinkData Lib "flengine.dll" (ByVal Channel As Integer, ByVal LinkHandle As Integer, ByVal DataType As Integer, ByVal DataString As StringBuilder) As Integer

    Function Config(ch As Integer, index As Integer) As String
        Dim b As New StringBuilder(512)
        GetFLConfig(ch, index, 0, b)
        Return b.ToString
    End Function

    ''' <summary>For each redline entity of the channel: the properties asked, joined by spaces.</summary>
    Function Entities(ch As Integer, ParamArray props As Integer()) As List(Of String)
        Dim l As New List(Of String), tagBuf As New StringBuilder(100), typeBuf As New StringBuilder(100), nameBuf As New StringBuilder(100)
        Dim r = FindFirstTagTypeAndName(ch, tagBuf, typeBuf, nameBuf)
        While r >= 1
            Dim tag = tagBuf.ToString
            l.Add(String.Join(" ", props.Select(Function(p)
                                                    Dim v As New StringBuilder(256)
                                                    GetRedEntityProperties(ch, tag, p, v)
                                                    Return v.ToString
                                                End Function)))
            r = FindNextTagTypeAndName(ch, tagBuf, typeBuf, nameBuf)
        End While
        Return l
    End Function

    Function LinkData(ch As Integer, ParamArray types As Integer()) As String()
        Dim h = GetLinkHandle(ch)
        If h = 0 Then Return Nothing
        Return types.Select(Function(t)
                                Dim b As New StringBuilder(256)
                                GetLinkData(ch, h, t, b)
                                Return b.ToString
                            End Function).ToArray()
    End Function

    ''' <summary>Writes a symbol library: a DXF whose block definitions are the symbols.</summary>
    Sub WriteLibrary(file As String, ParamArray names As String())
        Dim l As New List(Of String) From {"0", "SECTION", "2", "BLOCKS"}
        For Each n In names
            l.AddRange({"0", "BLOCK", "8", "0", "2", n, "70", "0", "10", "0.0", "20", "0.0", "30", "0.0", "3", n,
                        "0", "LINE", "8", "0", "10", "0.0", "20", "0.0", "30", "0.0", "11", "1.0", "21", "1.0", "31", "0.0",
                        "0", "ENDBLK", "8", "0"})
        Next
        l.AddRange({"0", "ENDSEC", "0", "EOF", ""})
        IO.File.WriteAllText(file, String.Join(vbLf, l))
    End Sub
End Module

''' <summary>
''' What the viewer holds when it shows the palette: a form holding the control, a channel showing a 100 x 100
''' DXF, the redline symbol file Symbols.dxf (Valve, Arrow, Pump) and the link symbol file Links.dxf (Globe,
''' Pin) set on it, and the control set up as the viewer's CreateSymbolObj does (refresh suspended while it is
''' configured, then RefreshSymbols(True)).
''' </summary>
Friend NotInheritable Class Host
    Implements IDisposable

    Private Shared NextChannel As Integer = 20
    Private ReadOnly OldArgs As String() = Environment.GetCommandLineArgs()
    Public ReadOnly Channel As Integer
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "SymbolTests_" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Library, Links As String
    Public ReadOnly Form As Form
    Public ReadOnly Manager As DotNetBarManager
    Public ReadOnly Ctl As FLSymbolControl
    Public ReadOnly Dialogs As New Dialogs
    Public ReadOnly Events As New List(Of String)

    Public Sub New(Optional mode As Symbol_Type = Symbol_Type.Redline)
        Directory.CreateDirectory(Dir)
        ' The program's folder does not exist: nothing the palette does may need to write beside the program.
        ExePath.PointAt(Path.Combine(Dir, "install", "bin", "fl15.exe"))
        Library = Path.Combine(Dir, "Symbols.dxf")
        Links = Path.Combine(Dir, "Links.dxf")
        WriteLibrary(Library, "Valve", "Arrow", "Pump")
        WriteLibrary(Links, "Globe", "Pin")
        Dim dwg = Path.Combine(Dir, "plan.dxf")
        File.WriteAllText(dwg, String.Join(vbLf, {"0", "SECTION", "2", "ENTITIES", "0", "LINE", "8", "0", "10", "0.0", "20", "0.0",
                                                  "11", "100.0", "21", "100.0", "0", "ENDSEC", "0", "EOF", ""}))

        Form = New Form With {.Size = New Size(500, 400)}
        Manager = New DotNetBarManager With {.ParentForm = Form}
        Dim pnl As New Panel With {.Dock = DockStyle.Fill}
        Ctl = New FLSymbolControl(Manager) With {.Dock = DockStyle.Left, .Width = 220}
        Form.Controls.Add(pnl)
        Form.Controls.Add(Ctl)
        Form.Show()
        Application.DoEvents()

        Channel = NextChannel
        NextChannel += 1
        OpenDwgWindow(pnl.Handle, Channel, 0, 0, pnl.Width, pnl.Height)
        Assert.Equal(0, DrawDwgFile(Channel, dwg))
        SetFLConfig(Channel, 27, 1, Library)
        SetFLConfig(Channel, 28, 1, Links)

        With Ctl
            .SuspendSymbolRefresh()
            .ErrorLogFile = Path.Combine(Dir, "errors.log")
            .SymbolMode = mode
            .GalriNexChannel = Channel
        End With
        AddHandler Ctl.SymbolClicked, Sub(s, name) Events.Add("Clicked " & name)
        AddHandler Ctl.SymbolDoubleClicked, Sub(s, name) Events.Add("DoubleClicked " & name)
        AddHandler Ctl.SymbolMouseDown, Sub(s, name) Events.Add("MouseDown " & name)
        Ctl.RefreshSymbols(True)
        Application.DoEvents()
    End Sub

    Public ReadOnly Property List As ListView
        Get
            Return Ctl.ListView1
        End Get
    End Property

    ''' <summary>The symbol names in the list, in its order.</summary>
    Public Function Names() As String()
        Return List.Items.Cast(Of ListViewItem).Select(Function(i) i.Name).ToArray()
    End Function

    ''' <summary>The symbol names the engine reads from the redline symbol file now.</summary>
    Public Function InFile() As String()
        Dim l As New List(Of String), b As New StringBuilder(256)
        Dim n = Declare_APIs.GetFirstRedSymbolName(Channel, b)
        For i = 1 To n
            l.Add(b.ToString)
            Declare_APIs.GetNextRedSymbolName(Channel, b)
        Next
        Return l.ToArray()
    End Function

    Public Function Row(name As String) As ListViewItem
        Return List.Items.Cast(Of ListViewItem).First(Function(i) i.Name = name)
    End Function

    ''' <summary>A mouse event on a symbol's row (or, for Nothing, below the last row), as the list raises it.</summary>
    Public Sub Mouse(method As String, name As String, Optional button As MouseButtons = Windows.Forms.MouseButtons.Left, Optional clicks As Integer = 1)
        Dim p As Point
        If name Is Nothing Then
            p = New Point(List.ClientSize.Width - 5, List.ClientSize.Height - 5)
        Else
            Dim r = Row(name).Bounds
            p = New Point(r.Left + r.Width \ 2, r.Top + r.Height \ 2)
        End If
        Raise(List, method, New MouseEventArgs(button, clicks, p.X, p.Y, 0))
    End Sub

    ''' <summary>Selects a symbol's row and right-clicks it, opening the symbol menu.</summary>
    Public Sub RightClick(name As String)
        List.SelectedItems.Clear()
        If name IsNot Nothing Then Row(name).Selected = True
        Mouse("OnMouseUp", name, Windows.Forms.MouseButtons.Right)
    End Sub

    ''' <summary>Clicks the entry of the open popup menu, as the user does.</summary>
    Public Sub Menu(name As String)
        Dim item = Manager.GetItem(name)
        Assert.True(item IsNot Nothing, name)
        Dim views = CType(GetType(BaseItem).GetField("mViews", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(item), List(Of ToolStripItem))
        Dim view = views.Last(Function(v) Not v.IsDisposed)
        Assert.True(view.Enabled, name & " is not enabled")
        view.PerformClick()
        Application.DoEvents()
    End Sub

    Public Shared Sub Raise(target As Object, method As String, e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim log = Path.Combine(Dir, "errors.log")
        Dim errs = If(File.Exists(log), File.ReadAllText(log), "")
        Dialogs.Dispose()
        CloseDwgWindow(Channel)
        Form.Dispose()
        ExePath.Restore(OldArgs)
        Try
            Directory.Delete(Dir, True)
        Catch
        End Try
        Assert.Equal("", errs)
    End Sub
End Class
