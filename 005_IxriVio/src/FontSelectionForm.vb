' Lets the user pick a font family, style and point size from three list boxes and previews the
' choice in a sample text box, keeping the result in mSelectedFont for the caller to read once the
' dialog is hidden. Load fills the size and family lists and then seeds the selections from any
' preset font. Each selection change updates a label, and ResizeExample builds a new Font from
' those labels. The InLoad flag stops style and size changes from rebuilding the preview until
' loading has finished, and setting StylesEnabled to False before showing forces Regular and
' disables the style list.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing.Text
Imports System.Security.Cryptography


Public Class FontSelectionForm

#Region "Structure"
    ''' <summary>
    ''' Pairs display text with its FontStyle flags; ToString returning Name is what the list box
    ''' shows, while ResizeExample reads Style back from the selected item.
    ''' </summary>
    Private Structure StyleItem
        Public Name As String
        Public Style As FontStyle
        Public Sub New(ByVal ThisName As String, ByVal ThisStyle As FontStyle)
            Name = ThisName
            Style = ThisStyle
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Structure

#End Region

#Region "Private Variables"
    Private mStylesEnabled As Boolean = True
    ''' <summary>
    ''' True until Load has filled the lists, so selection events raised while seeding do not
    ''' rebuild the preview from half-set labels.
    ''' </summary>
    Private InLoad As Boolean = True

    ''' <summary>
    ''' Can be preset by the caller to preselect entries, and is overwritten by ResizeExample each
    ''' time the preview is rebuilt, so after OK it holds the previewed font.
    ''' </summary>
    Private mSelectedFont As Font
#End Region

#Region "Public Properties"
    Public Property SelectedFont() As Font
        Get
            Return mSelectedFont
        End Get
        Set(ByVal value As Font)
            mSelectedFont = value
        End Set
    End Property
    Public Property StylesEnabled() As Boolean
        Get
            Return mStylesEnabled
        End Get
        Set(ByVal value As Boolean)
            mStylesEnabled = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Finds the family by a prefix match on its name, so an unmatched family leaves the font list
    ''' as it was; with no font given, the fifth entry of the sorted family list is chosen.
    ''' </summary>
    Private Sub SetToSelectedFont()
        ' Selects the SelectedFont in the various list boxes

        Dim Index As Integer
        If mSelectedFont Is Nothing Then
            lstFont.SelectedIndex = 4
        Else
            Dim WantedSize As Single = mSelectedFont.Size
            Index = lstFont.FindString(mSelectedFont.FontFamily.Name)
            If Index >= 0 Then lstFont.SelectedIndex = Index
            If mSelectedFont.Bold Then
                If mSelectedFont.Italic Then
                    ' Style entries are matched by their text; if the family lacks that style,
                    ' FindString gives -1 and the style selection is cleared.
                    lstStyle.SelectedIndex = lstStyle.FindString("Bold Italic")
                Else
                    lstStyle.SelectedIndex = lstStyle.FindString("Bold")
                End If
            ElseIf mSelectedFont.Italic Then
                lstStyle.SelectedIndex = lstStyle.FindString("Italic")
            Else
                lstStyle.SelectedIndex = lstStyle.FindString("Regular")
            End If
            ' The size is matched by its string form, so 12 selects the entry "12", while 10.5
            ' finds nothing and the current size stays selected.
            Index = lstSize.FindString(WantedSize.ToString)
            If Index >= 0 Then lstSize.SelectedIndex = Index
        End If

    End Sub

    ''' <summary>
    ''' Reapplies the selection each time the form is activated, so a font set on a hidden, reused
    ''' instance shows when the form appears again.
    ''' </summary>
    Private Sub FontSelectionForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        SetToSelectedFont()
    End Sub

    Private Sub FontSelectionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.EnableGlass = gVars.UseWindowsGlassForForms

        Me.Icon = frmMain.Icon
        Try
            ' Set controls to show data
            lstSize.Items.Clear()
            lstSize.Items.Add(8)
            lstSize.Items.Add(9)
            lstSize.Items.Add(10)
            lstSize.Items.Add(11)
            ' Adds 12, 14, 16, 18 and 20, giving nine sizes in all; index 2 then makes 10 the
            ' default.
            For i As Integer = 12 To 20 Step 2
                lstSize.Items.Add(i)
            Next
            lstSize.SelectedIndex = 2
            ' Sorted is set before items are added so families appear alphabetically and the fixed
            ' index in SetToSelectedFont refers to the sorted order.
            lstFont.Sorted = True
            lstFont.Items.Clear()
            For Each Family As FontFamily In FontFamily.Families
                lstFont.Items.Add(Family.Name)
            Next
            If mStylesEnabled = False Then
                lstStyle.Enabled = False
                lblStyle.Enabled = False
                Label2.Enabled = False
            Else
                SetToSelectedFont()
            End If

            ' Cleared only after the selections are seeded; the preview is then built once from
            ' the current labels, or the preset font is applied directly.
            InLoad = False
            If mStylesEnabled Then
                If mSelectedFont Is Nothing Then
                    ResizeExample()
                Else
                    txtExample.Font = mSelectedFont
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "FontSelectionForm_Load")
        End Try
    End Sub


    Private Sub FontSelectionForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Each rectangle starts one pixel up and left of its control and is one pixel larger, so
        ' the border sits just outside the control's edge.
        Dim pen As New Pen(gVars.FormColors.ListBoxBorder)

        e.Graphics.DrawRectangle(pen, lstFont.Left - 1, lstFont.Top - 1, lstFont.Width + 1, lstFont.Height + 1)
        e.Graphics.DrawRectangle(pen, lstStyle.Left - 1, lstStyle.Top - 1, lstStyle.Width + 1, lstStyle.Height + 1)
        e.Graphics.DrawRectangle(pen, lstSize.Left - 1, lstSize.Top - 1, lstSize.Width + 1, lstSize.Height + 1)
        e.Graphics.DrawRectangle(pen, lblFont.Left - 1, lblFont.Top - 1, lblFont.Width + 1, lblFont.Height + 1)
        e.Graphics.DrawRectangle(pen, lblStyle.Left - 1, lblStyle.Top - 1, lblStyle.Width + 1, lblStyle.Height + 1)
        e.Graphics.DrawRectangle(pen, lblSize.Left - 1, lblSize.Top - 1, lblSize.Width + 1, lblSize.Height + 1)
        pen.Dispose()

    End Sub

    Private Sub lstFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFont.SelectedIndexChanged
        Try
            lblFont.Text = lstFont.Items(lstFont.SelectedIndex).ToString
            ' Populate the style list
            Dim currFamily As New FontFamily(lblFont.Text)
            ' With styles disabled no style event follows, so the font change rebuilds the preview
            ' here directly, without checking InLoad.
            If mStylesEnabled = False Then
                lblStyle.Text = "Regular"
                ResizeExample()
            Else
                lblStyle.Text = ""
                lstStyle.Items.Clear()
                If currFamily.IsStyleAvailable(FontStyle.Regular) Then
                    lstStyle.Items.Add(New StyleItem("Regular", FontStyle.Regular))
                End If
                If currFamily.IsStyleAvailable(FontStyle.Italic) Then
                    lstStyle.Items.Add(New StyleItem("Italic", FontStyle.Italic))
                End If
                If currFamily.IsStyleAvailable(FontStyle.Bold) Then
                    lstStyle.Items.Add(New StyleItem("Bold", FontStyle.Bold))
                    If currFamily.IsStyleAvailable(FontStyle.Italic) Then
                        lstStyle.Items.Add(New StyleItem("Bold Italic", FontStyle.Italic Or FontStyle.Bold))
                    End If
                End If
                ' Selecting the first style raises lstStyle_SelectedIndexChanged, which updates
                ' the style label and, once loading is done, the preview.
                lstStyle.SelectedIndex = 0
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "lstFont_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub lstStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStyle.SelectedIndexChanged
        ' The cast relies on the style list holding only StyleItem values, as
        ' lstFont_SelectedIndexChanged adds them.
        lblStyle.Text = CType(lstStyle.SelectedItem, FontSelectionForm.StyleItem).Name
        If InLoad = False Then ResizeExample()
    End Sub

    Private Sub lstSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSize.SelectedIndexChanged
        lblSize.Text = lstSize.Items(lstSize.SelectedIndex).ToString
        If InLoad = False Then ResizeExample()
    End Sub

    ''' <summary>
    ''' Builds the font from the label texts, not the list boxes, so lblFont must hold a family name
    ''' and lblSize a number; for example Arial, size 12 and Bold Italic give a 12-point Arial with
    ''' Italic Or Bold.
    ''' </summary>
    Private Sub ResizeExample()
        Try

            Dim TheStyle As FontStyle
            If mStylesEnabled = True Then
                TheStyle = CType(lstStyle.SelectedItem, FontSelectionForm.StyleItem).Style
            Else
                TheStyle = FontStyle.Regular
            End If
            mSelectedFont = New Font(New FontFamily(lblFont.Text), CType(lblSize.Text, Single), TheStyle)
            txtExample.Font = mSelectedFont
        Catch ex As Exception
            HandleError(True, ex, "", "ResizeExample")
        End Try

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Hiding instead of closing keeps the form alive, so the caller can still read
        ' SelectedFont afterwards.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub PanelEx1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelEx1.Click

    End Sub

    ''' <summary>
    ''' Draws the same one-pixel borders for the three lists on the panel's own surface, so they
    ''' show where the panel covers the form.
    ''' </summary>
    Private Sub PanelEx1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelEx1.Paint
        Try
            Dim pen As New Pen(gVars.FormColors.ListBoxBorder)

            e.Graphics.DrawRectangle(pen, lstFont.Left - 1, lstFont.Top - 1, lstFont.Width + 1, lstFont.Height + 1)
            e.Graphics.DrawRectangle(pen, lstSize.Left - 1, lstSize.Top - 1, lstSize.Width + 1, lstSize.Height + 1)
            e.Graphics.DrawRectangle(pen, lstStyle.Left - 1, lstStyle.Top - 1, lstStyle.Width + 1, lstStyle.Height + 1)
            pen.Dispose()
        Catch ex As Exception
            HandleError(True, ex, "", "FileSelectionForm.PanelEx1_Paint")
        End Try
    End Sub
End Class
