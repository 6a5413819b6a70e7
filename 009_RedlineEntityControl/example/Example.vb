' Does the host's part for the redline entity list: a form holding the control beside the drawing panel,
' an engine channel showing a small DXF, a few redline entities drawn through the engine's drawing
' commands on two layers and in a comment group, and the list showing them.
' Usage: RedlineExample [drawing.dxf]   (default: RedlineExample.dxf beside the program)
Module Example
    Private Const Channel As Integer = 1

    Declare Function OpenDwgWindow Lib "flengine.dll" (ByVal hParent As IntPtr, ByVal Channel As Integer, ByVal Xpos As Integer, ByVal Ypos As Integer, ByVal Width As Integer, ByVal Height As Integer) As IntPtr
    Declare Function CloseDwgWindow Lib "flengine.dll" (ByVal Channel As Integer) As Integer
    Declare Function DrawDwgFile Lib "flengine.dll" (ByVal Channel As Integer, ByVal FileName As String) As Integer
    Declare Function SendFLCommand Lib "flengine.dll" (ByVal Channel As Integer, ByVal Param1 As Integer, ByVal Param2 As Integer) As Integer
    Declare Function CreateRedLayer Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerName As String, ByVal VisibleFlag As Integer, ByVal Color As Integer) As Integer
    Declare Function SetRedLayerSettings Lib "flengine.dll" (ByVal Channel As Integer, ByVal LayerName As String, ByVal IndexFlag As Integer, ByVal ValueString As String) As Integer
    Declare Function CreateRedlineGroup Lib "flengine.dll" (ByVal Channel As Integer, ByVal GroupName As String, ByVal UserName As String, ByVal Comment As String, ByVal Reserved1 As Integer, ByVal Reserved2 As Integer) As Integer
    Declare Function SetRedlineGroupProperties Lib "flengine.dll" (ByVal Channel As Integer, ByVal GroupName As String, ByVal PropIndex As Integer, ByVal PropertyString As String, ByVal RedrawNow As Integer) As Integer

    ' Engine drawing commands: each adds one entity of its type on the current layer and group.
    Private Const DRAW_LINE As Integer = 94, DRAW_BOX As Integer = 95, DRAW_CIRCLE As Integer = 96, DRAW_NOTE As Integer = 99

    <STAThread>
    Sub Main(ByVal args() As String)
        Dim dxf As String = If(args.Length > 0, args(0), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RedlineExample.dxf"))
        Dim frm As New Form With {.Text = "Redline Entities - " & IO.Path.GetFileName(dxf), .Size = New Size(760, 480)}
        Dim barManager As New DevComponents.DotNetBar.DotNetBarManager()
        barManager.ParentForm = frm
        Dim pnlDrawing As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White}
        Dim list As New RedlineEntityControl.RedlineEntityControl(barManager) With {.Dock = DockStyle.Left, .Width = 280}
        frm.Controls.Add(pnlDrawing)
        frm.Controls.Add(list)
        frm.Show()

        OpenDwgWindow(pnlDrawing.Handle, Channel, 0, 0, pnlDrawing.Width, pnlDrawing.Height)
        If DrawDwgFile(Channel, dxf) <> 0 Then
            MsgBox("Could not draw " & dxf)
            Exit Sub
        End If

        CreateRedLayer(Channel, "Markup", 1, 1)
        CreateRedLayer(Channel, "Review", 1, 5)
        CreateRedlineGroup(Channel, "Site Notes", Environment.UserName, "Walls to check", 0, 0)
        SetRedLayerSettings(Channel, "Markup", 0, "Markup")
        SendFLCommand(Channel, DRAW_LINE, 0)
        SendFLCommand(Channel, DRAW_BOX, 0)
        SetRedLayerSettings(Channel, "Review", 0, "Review")
        SetRedlineGroupProperties(Channel, "Site Notes", 0, "Site Notes", 0)
        SendFLCommand(Channel, DRAW_CIRCLE, 0)
        SendFLCommand(Channel, DRAW_NOTE, 0)

        ' What the viewer does once a file is shown with redlining in edit mode.
        list.GalriNexChannel = Channel
        list.InEditMode = True
        list.SortType = RedlineEntityControl.RedlineEntityControl.Sort_Type.ByCommentGroup

        Application.Run(frm)
        CloseDwgWindow(Channel)
    End Sub
End Module
