' A dialog for symbol image settings: background, fore, border and symbol colors (each held as a
' panel's BackColor), large and small image sizes, transparency and border options, and a symbol
' file path. Most edits set the public ImageConfigChanged flag so the code that shows the form can
' tell whether the image settings changed. OK and Cancel set DialogResult and hide the form rather
' than close it, so the control values can still be read after it returns. The symbol color is
' chosen by palette index through Declare_APIs routines that fill a comma-separated value string.
Imports System.IO
Imports System.Text

Public Class ConfigForm
    ''' <summary>
    ''' Set to True by edits to colors, sizes and check boxes, and cleared once on first activation.
    ''' </summary>
    Public ImageConfigChanged As Boolean = False
    ''' <summary>
    ''' Stays False after the first activation, so showing the hidden form again keeps whatever
    ''' ImageConfigChanged already holds.
    ''' </summary>
    Dim FirstActivate As Boolean = True
    ''' <summary>
    ''' Used only to choose the browse dialog's starting folder; empty means the executable's
    ''' folder.
    ''' </summary>
    Public SymbolFile As String

    Private Sub ConfigForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If FirstActivate Then
            FirstActivate = False
            ' Setting controls before the form is first shown fires the same change handlers, so
            ' clearing here keeps those edits from counting.
            ImageConfigChanged = False
        End If
    End Sub
    Private Sub ConfigForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Hide keeps the form and its control values alive for the caller to read.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub pnlBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlBackColor.Click
        Dim dlg As New ColorDialog
        ' Preloading the current swatch color means cancelling the picker leaves it unchanged.
        dlg.Color = pnlBackColor.BackColor
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            pnlBackColor.BackColor = dlg.Color
            ImageConfigChanged = True
        End If
    End Sub

    Private Sub pnlForeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlForeColor.Click
        Dim dlg As New ColorDialog
        dlg.Color = pnlForeColor.BackColor
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            pnlForeColor.BackColor = dlg.Color
            ImageConfigChanged = True
        End If
    End Sub
    Private Sub pnlSymbolColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlSymbolColor.Click
        Dim ColorName As StringBuilder = New StringBuilder(50)
        Dim ColorValue As StringBuilder = New StringBuilder(30)
        Dim ColorIndex As Integer
        ' Empty text passes index 0 to the picker; text that is not a number makes CInt throw.
        If txtSymbolColorIndex.Text <> "" Then ColorIndex = CInt(txtSymbolColorIndex.Text)
        ' The panel's lower-left corner in screen coordinates, so the picker opens just below the
        ' swatch.
        Dim loc As Point = PointToScreen(New Point(pnlSymbolColor.Left, pnlSymbolColor.Bottom))
        ' A return of 1 means a color was chosen; ColorIndex is read back as the new index, and
        ' ColorValue holds text such as "255,0,0".
        If Declare_APIs.GetColorPaletteIndex(Handle.ToInt32, loc.X, loc.Y, ColorIndex, ColorValue, ColorName) = 1 Then
            txtSymbolColorIndex.Text = ColorIndex.ToString
            Dim arrColorValue() As String = ColorValue.ToString.Split(CChar(","))
            ' Only a value with exactly three parts updates the swatch; for "255,0,0" this gives
            ' red.
            If arrColorValue.Length = 3 Then
                pnlSymbolColor.BackColor = Color.FromArgb(CInt(arrColorValue(0)), CInt(arrColorValue(1)), CInt(arrColorValue(2)))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resolves a typed index to its color when focus leaves the box; empty text is ignored.
    ''' </summary>
    Private Sub txtSymbolColorIndex_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSymbolColorIndex.Leave
        If txtSymbolColorIndex.Text <> "" Then
            Dim ColorIndex As Integer = CInt(txtSymbolColorIndex.Text)
            Dim ColorName As StringBuilder = New StringBuilder(50)
            Dim ColorValue As StringBuilder = New StringBuilder(30)
            If Declare_APIs.GetColorInfo(ColorIndex, ColorValue, ColorName) = 1 Then
                Dim arrColorValue() As String = ColorValue.ToString.Split(CChar(","))
                If arrColorValue.Length = 3 Then
                    pnlSymbolColor.BackColor = Color.FromArgb(CInt(arrColorValue(0)), CInt(arrColorValue(1)), CInt(arrColorValue(2)))
                End If
            End If
        End If
    End Sub

    Private Sub chkDrawBorder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDrawBorder.CheckedChanged
        If chkDrawBorder.Checked Then
            ' A Nothing Color compares equal to Color.Empty, so both an unset and a transparent
            ' border get black, which gives the border a visible color.
            If pnlBorderColor.BackColor = Nothing Or pnlBorderColor.BackColor = Color.Transparent Then
                pnlBorderColor.BackColor = Color.Black
                ' Lets the swatch repaint with the new color before the handler goes on.
                Application.DoEvents()
            End If
        End If
        ImageConfigChanged = True
    End Sub

    Private Sub pnlBorderColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlBorderColor.Click
        Dim dlg As New ColorDialog
        dlg.Color = pnlBorderColor.BackColor
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            pnlBorderColor.BackColor = dlg.Color
            ImageConfigChanged = True
        End If
    End Sub

    Private Sub txtLargeWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLargeWidth.TextChanged
        ImageConfigChanged = True
    End Sub

    Private Sub txtLargeHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLargeHeight.TextChanged
        ImageConfigChanged = True
    End Sub

    Private Sub txtSmallWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSmallWidth.TextChanged
        ImageConfigChanged = True
    End Sub

    Private Sub txtSmallHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSmallHeight.TextChanged
        ImageConfigChanged = True
    End Sub

    Private Sub pnlBackColor_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlBackColor.Paint

    End Sub

    Private Sub chkUseBackColorAsTransparency_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseBackColorAsTransparency.CheckedChanged
        ImageConfigChanged = True
    End Sub

    Private Sub chkForceForeColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkForceForeColor.CheckedChanged
        ImageConfigChanged = True
    End Sub

    Private Sub pnlForeColor_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlForeColor.Paint

    End Sub

    Private Sub pnlBorderColor_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlBorderColor.Paint

    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        ' The text and check-box assignments set ImageConfigChanged only where they differ from
        ' the current values, because only then do the change events fire.
        chkUseBackColorAsTransparency.Checked = True
        txtLargeWidth.Text = "35"
        txtLargeHeight.Text = "35"
        txtSmallWidth.Text = "20"
        txtSmallHeight.Text = "20"
        pnlBackColor.BackColor = Color.White
        ' Nothing clears the fore color to Color.Empty.
        pnlForeColor.BackColor = Nothing
        chkForceForeColor.Checked = False
        chkDrawBorder.Checked = False
        ' Color assignments here do not set ImageConfigChanged themselves.
        pnlBorderColor.BackColor = Nothing
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dlg As New OpenFileDialog
        If SymbolFile <> "" Then
            ' Start browsing in the folder of the current symbol file.
            dlg.InitialDirectory = Path.GetDirectoryName(SymbolFile)
        Else
            dlg.InitialDirectory = Path.GetDirectoryName(Application.ExecutablePath)
        End If
        dlg.Filter = "Redline Symbol File|*.red"
        dlg.FilterIndex = 1
        dlg.CheckPathExists = True
        ' Not requiring the file to exist allows naming a new .red file.
        dlg.CheckFileExists = False
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtSymbolFile.Text = dlg.FileName
        End If

    End Sub

    Private Sub txtSymbolFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSymbolFile.TextChanged

    End Sub


End Class
