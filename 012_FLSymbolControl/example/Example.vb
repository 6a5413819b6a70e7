' Does the host's part for the symbol palette: a form holding FLSymbolControl, an engine channel whose
' redline (or link) symbol file is the file given, the palette showing its symbols, and the names the
' SymbolClicked / SymbolDoubleClicked events give printed.
' Usage: FLSymbolExample SYMBOLFILE.dxf [DRAWING] [--link] [--list]
'   DRAWING: opened on the channel, so a dragged symbol is placed on it; --list: print the list and quit.
Module Example
    Declare Function OpenDwgWindow Lib "flengine.dll" (ByVal hParent As IntPtr, ByVal Channel As Integer, ByVal Xpos As Integer, ByVal Ypos As Integer, ByVal Width As Integer, ByVal Height As Integer) As IntPtr
    Declare Function CloseDwgWindow Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Declare Function DrawDwgFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String) As Integer
    Declare Function SetFLConfig Lib "flengine.dll" (ByVal Channel As Integer, ByVal IndexNo As Integer, ByVal FlagNo As Integer, ByVal StrVal As String) As Integer
    Const Channel As Integer = 1

    Sub Main(ByVal args() As String)
        Dim files = args.Where(Function(a) Not a.StartsWith("--")).ToArray()
        If files.Length = 0 Then
            Console.WriteLine("Usage: FLSymbolExample SYMBOLFILE.dxf [DRAWING] [--link] [--list]")
            Return
        End If
        Dim link As Boolean = args.Contains("--link")

        Dim frm As New Form With {.Text = "Symbols - " & IO.Path.GetFileName(files(0)), .Size = New Size(260, 420)}
        Dim mgr As New DotNetBarManager With {.ParentForm = frm}
        Dim palette As New FLSymbolControl.FLSymbolControl(mgr) With {.Dock = DockStyle.Fill}
        frm.Controls.Add(palette)
        AddHandler palette.SymbolClicked, Sub(s, name) Console.WriteLine("SymbolClicked: " & name)
        AddHandler palette.SymbolDoubleClicked, Sub(s, name) Console.WriteLine("SymbolDoubleClicked: " & name)

        AddHandler frm.Shown,
            Sub()
                OpenDwgWindow(frm.Handle, Channel, 0, 0, frm.ClientSize.Width, frm.ClientSize.Height)
                If files.Length > 1 Then Console.WriteLine("DrawDwgFile: " & DrawDwgFile(Channel, IO.Path.GetFullPath(files(1))))
                SetFLConfig(Channel, If(link, 28, 27), 1, IO.Path.GetFullPath(files(0)))
                palette.SymbolMode = If(link, FLSymbolControl.FLSymbolControl.Symbol_Type.Link, FLSymbolControl.FLSymbolControl.Symbol_Type.Redline)
                palette.GalriNexChannel = Channel
                Console.WriteLine("Symbols: " & String.Join(", ", Listed(palette)))
                If args.Contains("--list") Then frm.Close()
            End Sub
        AddHandler frm.FormClosed, Sub() CloseDwgWindow(Channel)
        Application.Run(frm)
    End Sub

    ' The names in the palette's list, in its order.
    Function Listed(ByVal c As Control) As List(Of String)
        For Each child As Control In c.Controls
            If TypeOf child Is ListView Then Return CType(child, ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Name).ToList()
            Dim found = Listed(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
End Module
