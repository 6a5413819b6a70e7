''' <summary>
''' Form code that reruns PerformUpdate when the retry button is clicked, and on load takes its
''' glass setting from gVars.
''' </summary>
Public Class MemberForm

    Private Sub btnRetryUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetryUpdate.Click
        PerformUpdate()
    End Sub

    Private Sub MemberForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.EnableGlass = gVars.UseWindowsGlassForForms
    End Sub
End Class
