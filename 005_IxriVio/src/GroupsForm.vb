''' <summary>
''' Dialog that lists groups and lets the user add one, then closes with the choice recorded in both
''' Tag and DialogResult. Tag carries the caller's mode on entry and the result on exit, so the New
''' button only works before OK, Cancel or a double-click overwrites it.
''' </summary>
Public Class GroupsForm

    Private Sub GroupsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = frmMain.Icon

        Me.EnableGlass = gVars.UseWindowsGlassForForms

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Tag now holds the result instead of the mode; ending with DialogResult keeps the form
        ' alive for the caller to read it.
        Me.Tag = "OK"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Tag = "Cancel"
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' Only "Groups" mode permits creating a group; the caller sets this mode in Tag before
        ' showing the form.
        Dim mode As String = Me.Tag.ToString
        If mode = "Groups" Then
            Dim newGroupName As String = ""
            Dim newGroupFile As String = ""
            If GroupsObj.CreateAGroup(newGroupName, newGroupFile, False) Then
                ' A placeholder row tagged "|New" is removed before the first real group is shown.
                If Me.ListView1.Items(0).Tag Is "|New" Then Me.ListView1.Items.Clear()
                Dim item As ListViewItem = New ListViewItem
                item.ImageIndex = 2
                item.Text = newGroupName
                item.Tag = newGroupFile
                ' Clearing the old selection first leaves the new group as the only selected item.
                Me.ListView1.SelectedItems.Clear()
                item.Selected = True
                Me.ListView1.Items.Add(item)
                Me.ListView1.Focus()
            End If
        End If
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' Double-clicking an item accepts the dialog exactly as OK does.
        Me.Tag = "OK"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
