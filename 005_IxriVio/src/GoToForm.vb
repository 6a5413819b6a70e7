''' <summary>
''' Asks for a page to show. Tag holds the page count; OK closes the form only for a whole page
''' number from 1 to that count, so the caller can pass txtPage.Text on as it is.
''' </summary>
Public Class GoToForm

    Private Sub GoToForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.EnableGlass = gVars.UseWindowsGlassForForms
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Page As Integer
        If Integer.TryParse(txtPage.Text.Trim, Page) AndAlso Page >= 1 AndAlso Page <= CInt(Me.Tag) Then
            txtPage.Text = Page.ToString
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            ' Out of range: the form stays open with the entry selected for another try.
            txtPage.SelectAll()
            txtPage.Focus()
        End If
    End Sub

End Class
