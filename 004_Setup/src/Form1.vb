''' <summary>
''' When the form loads, appends the .NET runtime version and the pointer size of the running
''' process, 32-bit or 64-bit, to TextBox1.
''' </summary>
Public Class Form1
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text &= ".Net Version: " & Environment.Version.ToString & vbCrLf
        If IntPtr.Size = 4 Then
            TextBox1.Text &= "Op Sys: 32-bit"
        ElseIf IntPtr.Size = 8 Then
            TextBox1.Text &= "Op Sys: 64-bit"
        End If
    End Sub
End Class
