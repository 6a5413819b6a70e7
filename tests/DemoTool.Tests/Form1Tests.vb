Imports System.IO

Public Class Form1Tests
    <Fact>
    Public Sub HoverShowsTagText()
        Using f As New DemoTool.Form1()
            f.Show()
            Dim lbl As Label = CType(f.Controls("lblVB2012"), Label)
            f.GetType().GetMethod("lblSlideShow_MouseEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {lbl, EventArgs.Empty})
            Assert.Equal(Drawing.Color.Red, lbl.ForeColor)
        End Using
    End Sub
End Class
