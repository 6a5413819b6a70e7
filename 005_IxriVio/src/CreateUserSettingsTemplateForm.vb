''' <summary>
''' Shows setup instructions for building a user settings template and lets the user type or browse
''' to a destination folder. It writes no file itself: btnCreateFile checks that the folder is
''' non-empty and exists before setting OK, and btnCancel sets Cancel. Both buttons hide the form
''' instead of disposing it, so the instance and its txtPath value stay available after the dialog
''' returns.
''' </summary>
Public Class CreateUserSettingsTemplateForm

    Private Sub CreateUserSettingsTemplateForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim s1 As String = "This utility will use your current GalriNex settings to create an FLUSER.INI file, "
        s1 &= "in the directory you choose, for the purposes of forcing settings to "
        s1 &= "your users when they run the GalriNex user setup (USER32.EXE)." & ControlChars.CrLf & ControlChars.CrLf
        s1 &= "To properly use this function, you should first be sure that you have configured "
        s1 &= "GalriNex on your PC, in the way you want all users to be configured when they "
        s1 &= "first use the product." & ControlChars.CrLf & ControlChars.CrLf
        s1 &= "You must then run this utility on this same PC, from the GalriNex installation "
        s1 &= "directory, in order to be able to create a template FLUSER.INI from your "
        s1 &= "GalriNex settings." & ControlChars.CrLf & ControlChars.CrLf
        s1 &= "If you created this file in any other folder, to force these settings to the "
        s1 &= "users you will need to place this file in the EXE folder of the "
        s1 &= "network installation for GalriNex on your server."

        ' The doubled CrLf pairs in s1 put a blank line between the four paragraphs of the label.
        Label1.text() = s1
        txtPath.Text=gVars.AppPath
    End Sub

    Private Sub btnCreateFile_Click(sender As System.Object, e As System.EventArgs) Handles btnCreateFile.Click
        ' Empty input gets its own message; Directory.Exists would also reject an empty string,
        ' but with the less specific text.
        If txtPath.Text = "" Then
            MsgboxA("You must enter a Path!", Nothing, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If Not System.IO.Directory.Exists(txtPath.Text) Then
            MsgboxA("The path you entered does not exist!", Nothing, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' Reached only for an existing folder; a caller using ShowDialog receives this value as
        ' the OK outcome.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide

    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide
    End Sub

    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Dim d As New System.Windows.Forms.FolderBrowserDialog
        ' Browsing starts at the application folder; cancelling the dialog leaves txtPath
        ' unchanged.
        d.SelectedPath = gVars.AppPath

        If d.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtPath.Text = d.SelectedPath
        End If
    End Sub
End Class
