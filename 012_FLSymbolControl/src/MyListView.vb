' Gives the list view a one-pixel border in the text-box border colour of the current Office 2007
' renderer. On creation it hides the native border, subscribes to colour table changes and reads
' the colour once; it unsubscribes when disposed. After each paint message it draws the border
' over the list's finished output.
Imports DevComponents.DotNetBar.Rendering
Public Class MyListView
    ''' <summary>
    ''' Last border drawn, repainted in the back colour on the next paint so an old outline
    ''' disappears after a resize; empty until the first paint.
    ''' </summary>
    Private mLastBorderRect As New Rectangle
    Private mRenderer As Office2007Renderer
    Private mBorderColor As Color
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        Me.BorderStyle = Windows.Forms.BorderStyle.None
        mRenderer = CType(GlobalManager.Renderer, Office2007Renderer)
        AddHandler mRenderer.ColorTableChanged, AddressOf mRenderer_ColorTableChanged
        AddHandler Me.Disposed, AddressOf MyListView_Disposed
        ' Called directly so mBorderColor is set before the first paint.
        mRenderer_ColorTableChanged(mRenderer, System.EventArgs.Empty)
    End Sub

    Private Sub MyListView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveHandler mRenderer.ColorTableChanged, AddressOf mRenderer_ColorTableChanged
    End Sub

    Private Sub mRenderer_ColorTableChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim style As DevComponents.DotNetBar.ElementStyle = CType(mRenderer.ColorTable.StyleClasses(ElementStyleClassKeys.TextBoxBorderKey), DevComponents.DotNetBar.ElementStyle)
        mBorderColor = style.BorderColor
        Me.Invalidate()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        ' &HF is WM_PAINT; drawing after base handling keeps the border on top.
        If m.Msg = &HF Then
            Dim g As Graphics = Me.CreateGraphics()
            Dim p As Pen
            If Not mLastBorderRect.IsEmpty Then
                p = New Pen(Me.BackColor)
                g.DrawRectangle(p, mLastBorderRect)
                p.Dispose()
            End If

            p = New Pen(mBorderColor)
            ' Subtracting one keeps the outline inside the control, e.g. a 100x50 control gets a
            ' rectangle reaching (99,49).
            g.DrawRectangle(p, 0, 0, Me.Width - 1, Me.Height - 1)
            mLastBorderRect = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
            p.Dispose()
            g.Dispose()
        End If
    End Sub
End Class
