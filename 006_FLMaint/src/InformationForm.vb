''' <summary>
''' Closes the form on OK and, on load, sets EnableGlass from gVars.UseWindowsGlassForForms.
''' </summary>
Public Class InformationForm

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub InformationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.EnableGlass = gVars.UseWindowsGlassForForms
    End Sub
End Class
