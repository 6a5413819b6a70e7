''' <summary>
''' The program's name and version. Shown as the splash on first activation and by Help > About;
''' it closes by OK or by itself after a few seconds.
''' </summary>
Public Class AboutForm

    Private Sub AboutForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.EnableGlass = gVars.UseWindowsGlassForForms
        lblTitle.Text = gVars.AppTitle
        lblVersion.Text = "Version " & Application.ProductVersion
        Me.Text = "About " & gVars.AppTitle
        tmrClose.Enabled = True
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        tmrClose.Enabled = False
        Me.Close()
    End Sub

End Class
