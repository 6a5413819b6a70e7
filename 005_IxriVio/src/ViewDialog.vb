''' <summary>
''' Gets a view string from the user as a dialog that closes by hiding, not disposing, so the
''' instance and txtViewStr keep their contents for the caller. Enter (on the form or in the text
''' box) and the View button set the result to OK, and Cancel sets it to Cancel.
''' </summary>
Public Class ViewDialog

    Private Sub ViewDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Module1.frmMain.Icon
        ' Whether glass is used follows the shared setting in gVars.
        Me.EnableGlass = gVars.UseWindowsGlassForForms

    End Sub

    Private Sub ViewDialog_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyValue = Keys.Enter Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

    Private Sub btnView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnView.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub txtViewStr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtViewStr.KeyUp
        If e.KeyValue = Keys.Enter Then
            ' Same result as the View button, so pressing Enter in the text box confirms without a
            ' click.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub
End Class
