' Paints a one-pixel border, in the text box border color of the DotNetBar Office 2007 global
' renderer, around a ListView whose own border is turned off. OnCreateControl hooks
' ColorTableChanged and runs the handler once so mBorderColor is set before painting. WndProc
' redraws the border after each paint message, and Disposed unhooks the event.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering

Partial Public Class MyListView
    Inherits ListView

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Last drawn border, repainted in BackColor first so a resize leaves no stale edge.
    ''' </summary>
    Private mLastBorderRect As Rectangle
    Private mBorderColor As Color
    Private mRenderer As Office2007Renderer

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        Me.BorderStyle = BorderStyle.None
        mRenderer = CType(GlobalManager.Renderer, Office2007Renderer)
        AddHandler mRenderer.ColorTableChanged, AddressOf mRenderer_ColorTableChanged
        AddHandler Me.Disposed, AddressOf MyListView_Disposed
        mRenderer_ColorTableChanged(mRenderer, EventArgs.Empty)
        DoubleBuffered = True
    End Sub

    Private Sub MyListView_Disposed(ByVal sender As Object, ByVal e As EventArgs)
        If mRenderer IsNot Nothing Then
            RemoveHandler mRenderer.ColorTableChanged, AddressOf mRenderer_ColorTableChanged
        End If
    End Sub

    Private Sub mRenderer_ColorTableChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim cb As ElementStyle = CType(mRenderer.ColorTable.StyleClasses(ElementStyleClassKeys.TextBoxBorderKey), ElementStyle)
        mBorderColor = cb.BorderColor
        Me.Invalidate()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            MyBase.WndProc(m)
            If Me.IsDisposed Then Return
            ' &HF is WM_PAINT, handled after the base control has painted its content.
            If m.Msg = &HF Then
                Dim pen As Pen
                Dim g As Graphics = Me.CreateGraphics
                If Not mLastBorderRect.IsEmpty Then
                    pen = New Pen(BackColor)
                    g.DrawRectangle(pen, mLastBorderRect)
                    pen.Dispose()
                End If

                pen = New Pen(mBorderColor)
                ' For a 200x100 control, Width - 1 and Height - 1 give a rectangle covering pixels
                ' 0..199 and 0..99.
                g.DrawRectangle(pen, 0, 0, Me.Width - 1, Me.Height - 1)
                mLastBorderRect = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
                pen.Dispose()
                g.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
