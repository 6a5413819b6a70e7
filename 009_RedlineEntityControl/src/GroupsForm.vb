' Lets the user add comment groups through the assigned RedlineEntityControl and choose one from
' ListView1. OK, Cancel and a double-click on the list each set DialogResult and hide the form
' instead of closing it, so the caller can still read the result and the selection.
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar


Public Class GroupsForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub GroupsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' FormBackgroundColor is a shared module-level value, so this dialog matches the other
        ' forms.
        Me.BackColor = FormBackgroundColor
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Must be assigned before btnNew is clicked; if it is Nothing, the call fails and HandleError
    ''' reports it.
    ''' </summary>
    Friend mRedlineEntityControl As RedlineEntityControl

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Try

            'Create the group
            mRedlineEntityControl.CreateACommentGroup(True)

            'Now refill the list
            mRedlineEntityControl.FillCommentList(ListView1)

        Catch ex As Exception
            ' Passing True makes HandleError show the message to the user as well as log it.
            HandleError(True, ex, "", "GroupsForm.btnNew_Click")
        End Try
    End Sub

    Private Sub ListView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
        ' A double-click accepts the item under the cursor the same way as OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        'Make it immediately go away so the user does not think something could be wrong
        Me.Hide()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub
End Class
