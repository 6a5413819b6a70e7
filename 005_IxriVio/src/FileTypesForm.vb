' Shows a dialog listing file types and lets the user pick one or more of them; FFObj fills the
' list and applies the selection, and OK, Cancel, Enter and double-click end the dialog. Selection
' is restored once on first activation and again whenever the sort option changes or the file
' types manager returns OK. Picking the ".*" entry makes it the only selection and enables the
' extension-mask box. FileTypesItem supplies the list entries: the ListBox shows their display
' text, and the code reads their Ext.
Imports DevComponents.DotNetBar

Public Class FileTypesForm

    Private mInFormLoad As Boolean = True
    ''' <summary>
    ''' Set on first activation; until then lstFileTypes_Click does nothing, so clicks raised during
    ''' setup are not treated as user choices.
    ''' </summary>
    Private mFormActivated As Boolean = False

    Private Sub FileTypesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = frmMain.Icon
        Me.EnableGlass = gVars.UseWindowsGlassForForms

        btnOK.NotifyDefault(True)

    End Sub

    Private Sub FileTypesForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Try

            Me.mInFormLoad = False
            Me.lstFileTypes.Focus()

            ' Activated fires every time the form regains focus, so this flag limits the mask
            ' reset and selection restore to the first time.
            If Not Me.mFormActivated Then

                Me.txtExtMask.Text = ".*"

                FFObj.SetSelectedItemsInList(Me)

                Me.mFormActivated = True

            End If

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesForm.FileTypesForm_Activated")
        End Try
    End Sub
    Private Sub FileTypesForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub
    Private Sub lstFileTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFileTypes.SelectedIndexChanged

    End Sub
    Private Sub FileTypesForm_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            ' The two rectangles at offsets 0 and 1 give a two-pixel frame along the form edge;
            ' DrawRectangle covers width + 1 pixels, so a 300-wide form gets its outer line on x 0
            ' and 299 and its inner line on x 1 and 298.
            Dim form As System.Windows.Forms.Form = CType(sender, System.Windows.Forms.Form)
            Dim myPen As New System.Drawing.Pen(gVars.FormColors.ListBoxBorder)

            e.Graphics.DrawRectangle(myPen, Me.lstFileTypes.Left - 1, Me.lstFileTypes.Top - 1, Me.lstFileTypes.Width + 2, Me.lstFileTypes.Height + 2)
            e.Graphics.DrawRectangle(myPen, 0, 0, form.Width - 1, form.Height - 1)
            e.Graphics.DrawRectangle(myPen, 1, 1, form.Width - 3, form.Height - 3)

            myPen.Dispose()

        Catch ex As Exception
            'do nothing
        End Try
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' The dialog ends with its DialogResult, not closed, so it is not disposed and its controls
        ' stay readable. Tag records which button ended the dialog.
        Me.Tag = "OK"
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Tag = "Cancel"
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub
    Private Sub chkSort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSort.CheckedChanged

        If Module1.InFormLoad Then
            Exit Sub
        End If

        Try

            If CType(sender, DevComponents.DotNetBar.Controls.CheckBoxX).Checked Then

                FFObj.SortFileTypes = True
                ' Turning Sorted on reorders the existing items in place. Turning it off does not
                ' restore their original order, so the unsorted branch reloads the list from the
                ' INI instead.
                Me.lstFileTypes.Sorted = True

                ' Both branches reapply the selection because reordering or reloading the items
                ' leaves it out of step with the list.
                FFObj.SetSelectedItemsInList(Me)

            Else

                Me.lstFileTypes.Sorted = False

                FFObj.SortFileTypes = False

                FFObj.FillFileTypesListFromINI(Me.lstFileTypes)

                FFObj.SetSelectedItemsInList(Me)

            End If

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesForm.chkSort_CheckedChanged")
        End Try

    End Sub
    Private Sub lstFileTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFileTypes.Click

        If Not Me.mFormActivated Then
            Exit Sub
        End If

        Dim lb As System.Windows.Forms.ListBox = CType(sender, System.Windows.Forms.ListBox)

        Try

            ' The mask box starts disabled and is enabled again only if ".*" is among the selected
            ' items.
            Me.Label2.Enabled = False
            Me.txtExtMask.Enabled = False

            If lb.SelectedItems.Count > 0 Then

                Dim i As Integer
                For i = 0 To (lb.SelectedItems.Count - 1)
                    ' ".*" is exclusive. The index is taken before ClearSelected, which empties
                    ' SelectedIndices. For example, if items 2 and 5 are selected and 5 is ".*",
                    ' then at i = 1 idx is 5, everything is cleared and only 5 is reselected.
                    If CType(lb.SelectedItems(i), FileTypesItem).Ext = ".*" Then

                        Dim idx As Integer = lb.SelectedIndices(i)
                        lb.ClearSelected()
                        lb.SetSelected(idx, True)
                        Me.Label2.Enabled = True
                        Me.txtExtMask.Enabled = True
                        Me.txtExtMask.Text = ".*"
                        ' Repaints the text box's non-client area so its frame matches the new
                        ' enabled state.
                        Me.txtExtMask.InvalidateNonClient()

                        Exit For

                    End If

                Next


            End If

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesForm.lstFileTypes_Click")
        End Try

    End Sub
    ''' <summary>
    ''' A double-click accepts the dialog the same way as the OK button, using the current
    ''' selection.
    ''' </summary>
    Private Sub lstFileTypes_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFileTypes.DoubleClick

        Me.Tag = "OK"
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
    Private Sub FileTypesForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        Select Case e.KeyCode

            Case Keys.Enter
                ' PerformClick sends Enter through btnOK_Click, so Tag and DialogResult are set
                ' the same way as a mouse click.
                Me.btnOK.PerformClick()

        End Select

    End Sub
    Private Sub PanelEx1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelEx1.Paint

        Try

            Dim myPen As New System.Drawing.Pen(gVars.FormColors.ListBoxBorder)

            ' For a list box with Left 10 and Width 100 (covering x 10 to 109), the border lines
            ' fall on x 9 and 110, one pixel outside the list on each side.
            e.Graphics.DrawRectangle(myPen, Me.lstFileTypes.Left - 1, Me.lstFileTypes.Top - 1, Me.lstFileTypes.Width + 1, Me.lstFileTypes.Height + 1)

            myPen.Dispose()

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesForm.PanelEx1_Paint")
        End Try

    End Sub
    Private Sub btnEditFileTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditFileTypes.Click

        Dim f As New FileTypesManagerForm()
        f.EnableGlass = gVars.UseWindowsGlassForForms
        ' The manager starts with the same sort setting as this list.
        f.chkSort.Checked = Me.chkSort.Checked

        Dim dr As System.Windows.Forms.DialogResult = f.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after its result has been saved in dr.
        f.Dispose()

        ' The list is reloaded only when the manager returns OK, because the stored file types may
        ' have changed. The selection is then reapplied to the new items.
        If dr = Windows.Forms.DialogResult.OK Then
            FFObj.FillFileTypesListFromINI(Me.lstFileTypes)
            FFObj.SetSelectedItemsInList(Me)
        End If

    End Sub
End Class
''' <summary>
''' Pairs a display string with an extension. ToString returns the display string so the ListBox
''' shows it, while lstFileTypes_Click compares Ext against ".*".
''' </summary>
Public Class FileTypesItem

    Private mDisplayStr As String
    Private mExt As String

    Public Sub New(ByVal DisplayStr As String, ByVal Ext As String)
        Me.mDisplayStr = DisplayStr
        Me.mExt = Ext
    End Sub
    Public Property DisplayStr() As String
        Get
            Return Me.mDisplayStr
        End Get

        Set(ByVal Value As String)
            Me.mDisplayStr = Value
        End Set
    End Property
    Public Property Ext() As String
        Get
            Return Me.mExt
        End Get
        Set(ByVal Value As String)
            Me.mExt = Value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return Me.mDisplayStr
    End Function

End Class
