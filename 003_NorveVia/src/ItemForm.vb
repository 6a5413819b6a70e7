''' <summary>
''' A folder-selection dialog that stays open until the typed folder exists. The browse button
''' starts from DefaultFolder and, on OK, writes the chosen path to both the text box and
''' DefaultFolder. The OK and cancel buttons set DialogResult and hide the form rather than
''' disposing it, so the caller can still read txtFolder afterwards. On load, the form takes
''' frmMain's icon and the shared background and glass settings.
''' </summary>
Public Class ItemForm

    Private Sub ButtonX1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX1.Click

        Dim sel As New System.Windows.Forms.FolderBrowserDialog
        sel.ShowNewFolderButton = False
        sel.SelectedPath = DefaultFolder
        If sel.ShowDialog() = Windows.Forms.DialogResult.OK Then txtFolder.Text = sel.SelectedPath : DefaultFolder = sel.SelectedPath
    End Sub

    Private Sub ButtonX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX2.Click

        If IO.Directory.Exists(txtFolder.Text) Then
            DialogResult = Windows.Forms.DialogResult.OK : Hide()
            Exit Sub
        Else
            MsgBoxA("This folder does not exist!  Please enter another folder.", MsgBoxStyle.OkOnly)
        End If

    End Sub

    Private Sub ButtonX3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX3.Click

        DialogResult = Windows.Forms.DialogResult.Cancel : Hide()

    End Sub

    Private Sub frmItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = frmMain.Icon
        BackColor = FormBackgroundColor : EnableGlass = UseWindowsGlassForForms

    End Sub
End Class
