' Edits the list of per-extension background color exceptions as a working copy held in ListBox1.
' On load the global FL_BG_Exceptions array is copied into the list. Add and Edit both go through
' AddBackgroundExceptionForm and store a new BG_Exception object. OK rebuilds the global array
' from the list and then calls SetFLBackgroundColor. Cancel only closes the form, so list changes
' are dropped unless OK is pressed.
Option Explicit On
Imports DevComponents.DotNetBar

Public Class BackgroundColorForm

    Private Sub BackgroundColorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = frmMain.Icon
        Me.EnableGlass = gVars.UseWindowsGlassForForms

        ' Slot 0 of the array is not used and entries start at index 1, matching the layout
        ' btnOK_Click builds; if the array holds only slot 0 the loop does not run.
        For cnt As Integer = 1 To UBound(FL_BG_Exceptions)
            ListBox1.Items.Add(FL_BG_Exceptions(cnt))
        Next

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim frm As New AddBackgroundExceptionForm
        Try
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' An empty extension is ignored and nothing is added.
                If frm.txtExtension.Text <> "" Then AddToListFromForm(frm)
            End If
            frm.Dispose()
        Catch ex As Exception
            HandleError(True, ex, "", "BackgroundColorForm.btnAdd_Click")
        End Try

    End Sub

    Private Sub AddToListFromForm(ByVal frm As AddBackgroundExceptionForm)
        Try

            Dim bg As BG_Exception
            Dim ext As String

            ' The extension is upper-cased and given a leading dot, so "txt" and ".txt" both
            ' become ".TXT".
            ext = UCase(frm.txtExtension.Text)
            If Not ext.StartsWith(".") Then ext = "." & ext

            bg = New BG_Exception(ext, frm.CurrentColorIndex, frm.CurrentColor)
            ' Items are BG_Exception objects rather than strings; DrawItem and btnEdit_Click read
            ' each one back as BG_Exception.
            ListBox1.Items.Add(bg)
            ListBox1.Refresh()
        Catch ex As Exception
            HandleError(True, ex, "", "BackgroundColorForm.AddToListFromForm")
        End Try

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedIndex > -1 Then
            'Toggle the buttons accordingly
            btnEdit.Enabled = True
            btnRemove.Enabled = True
        Else
            btnEdit.Enabled = False
            btnRemove.Enabled = False
        End If

    End Sub

    Private Sub ListBox1_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem

        ' Index is -1 when there is no item to draw, e.g. an empty list.
        If e.Index < 0 Then Exit Sub

        Try
            Dim fnt As System.Drawing.Font
            Dim bg As BG_Exception = ListBox1.Items(e.Index)

            e.DrawBackground()
            fnt = e.Font
            ' The Using block disposes both brushes and the pen after each item is drawn.
            Using fgBrush As New SolidBrush(e.ForeColor), swBrush As New SolidBrush(bg.Color), borderPen As New System.Drawing.Pen(Color.Black)
                e.Graphics.DrawString(bg.Extension, fnt, fgBrush, e.Bounds.X + 1, e.Bounds.Y + 2)
                e.Graphics.DrawString(bg.ToString, fnt, fgBrush, e.Bounds.X + 100, e.Bounds.Y + 2)
                ' Centres the 12-pixel swatch in the row; a 16-pixel row gives y = 2.
                Dim y As Integer = ((e.Bounds.Height - 12) / 2)
                ' The swatch's x of 80 is fixed and does not add e.Bounds.X, so it sits between
                ' the extension text and the ToString text at x + 100.
                e.Graphics.FillRectangle(swBrush, 80, e.Bounds.Y + y, 12, 12)
                e.Graphics.DrawRectangle(borderPen, 80, e.Bounds.Y + y, 12, 12)
            End Using

            e.DrawFocusRectangle()

        Catch ex As Exception
            HandleError(True, ex, "", "BackgroundColorForm.ListBox1_DrawItem")
        End Try
    End Sub

    Private Sub BackgroundColorForm_Paint(ByVal sender As Object, ByVal ev As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        'Draw a border around the extensionbar and the graphics display area
        Dim pe As New System.Drawing.Pen(gVars.FormColors.ListBoxBorder)
        ' Adding 1 to the size after stepping back 1 places the border one pixel outside the list
        ' on every side.
        ev.Graphics.DrawRectangle(pe, ListBox1.Left - 1, ListBox1.Top - 1, ListBox1.Width + 1, ListBox1.Height + 1)
        pe.Dispose()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim ar As Integer
        ' Discards the previous entries and leaves only the unused slot 0.
        ReDim FL_BG_Exceptions(0)

        For cnt As Integer = 0 To ListBox1.Items.Count - 1
            ar = UBound(FL_BG_Exceptions)
            ' The array grows by one per item, so list item cnt ends up at index cnt + 1; three
            ' items give an upper bound of 3.
            ReDim Preserve FL_BG_Exceptions(ar + 1)
            FL_BG_Exceptions(ar + 1) = ListBox1.Items(cnt)
        Next cnt

        ' Runs only after the array is fully rebuilt, so it sees the new list.
        SetFLBackgroundColor()

        Me.Close()

    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim objBG As BG_Exception
        Try
            If ListBox1.SelectedIndex > -1 Then

                Dim frm As New AddBackgroundExceptionForm
                objBG = ListBox1.SelectedItem
                frm.txtExtension.Text = objBG.Extension
                ' The extension is locked, so editing can only change the color.
                frm.txtExtension.Enabled = False
                frm.CurrentColorIndex = objBG.ColorIndex
                frm.CurrentColor = objBG.Color

                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    'Check for anything that needs to be updated
                    ListBox1.Items(ListBox1.SelectedIndex) = New BG_Exception(objBG.Extension, frm.CurrentColorIndex, frm.CurrentColor)
                    ListBox1.Refresh()
                End If

                frm.Dispose()
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "BackgroundColorForm.btnEdit_Click")
        End Try

    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If ListBox1.SelectedIndex > -1 Then
            ListBox1.Items.Remove(ListBox1.SelectedItem)
        End If

    End Sub


    Private Sub PanelEx1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelEx1.Click

    End Sub

    Private Sub PanelEx1_Paint(ByVal sender As Object, ByVal ev As System.Windows.Forms.PaintEventArgs) Handles PanelEx1.Paint
        Try
            'Draw a border around the ListBox
            Dim pe As New System.Drawing.Pen(gVars.FormColors.ListBoxBorder)
            ' Uses the same border rectangle as the form's Paint handler.
            ev.Graphics.DrawRectangle(pe, ListBox1.Left - 1, ListBox1.Top - 1, ListBox1.Width + 1, ListBox1.Height + 1)
            pe.Dispose()
        Catch ex As Exception
            HandleError(True, ex, "", "Backgroundcolorform.PanelEx1_Paint")
        End Try

    End Sub

End Class
