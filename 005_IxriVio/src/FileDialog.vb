''' <summary>
''' Confirm/cancel dialog that takes the main form's icon and the global glass setting on load; each
''' button sets DialogResult and then hides the form instead of closing it.
''' </summary>
Public Class FileDialog
    Private Sub FileDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = frmMain.Icon
        Me.EnableGlass = gVars.UseWindowsGlassForForms
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Hide()
    End Sub
End Class
