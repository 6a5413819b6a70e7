''' <summary>
''' Dialog that collects a folder path and a file name and reports the outcome through DialogResult.
''' Browse seeds the folder picker with the current path and copies the choice back only on OK. OK
''' rejects an empty file name. OK and Cancel hide the form rather than close it, so the caller can
''' read the fields afterwards.
''' </summary>
Public Class MultiRedAddForm

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim fDialog As New System.Windows.Forms.FolderBrowserDialog()
        fDialog.ShowNewFolderButton = True
        fDialog.SelectedPath = txtPath.Text
        If fDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtPath.Text = fDialog.SelectedPath
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If txtFileName.Text = "" Then
            MsgboxA("You must enter a file name!", Nothing, MsgBoxStyle.OkOnly)
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

End Class
