' Dialog that closes with OK or Cancel by hiding itself, and lets the user pick a color from a
' swatch whose Tag holds the chosen palette index.
Option Explicit On

Public Class CommentForm


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub pbColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbColor.Click
        Dim p As System.Drawing.Point
        Dim sRGB As New System.Text.StringBuilder(100)
        Dim sColorName As New System.Text.StringBuilder(100)

        ' Point just past the swatch's right edge at its top, converted to screen coordinates and
        ' passed to GetPaletteIndex2.
        p = Me.PointToScreen(New System.Drawing.Point(pbColor.Left + pbColor.Width, pbColor.Top))

        Dim lngX As Integer
        Dim lngY As Integer
        Dim lngColor As Integer


        lngX = p.X
        lngY = p.Y

        ' Tag must already hold an Integer, or DirectCast throws.
        lngColor = DirectCast(pbColor.Tag, Integer)

        ' The swatch's color and Tag change only when GetPaletteIndex2 returns 1.
        If GetPaletteIndex2(Me.Handle, lngX, lngY, lngColor, sRGB, sColorName) = 1 Then
            pbColor.BackColor = GetColorForThisFLColor(lngColor)
            pbColor.Tag = lngColor
        End If
    End Sub

    Private Sub CommentForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
