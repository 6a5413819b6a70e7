''' <summary>
''' An owner-drawn ListBox that lets the user edit an item in place. When a selection-change
''' notification arrives with the same index as the last one recorded, a hidden TextBox is laid over
''' that item's rectangle. When the TextBox loses focus, its text replaces the item. mSelectedIndex
''' holds the previously recorded index, and OnMouseDown resets it to -1 for clicks outside an item.
''' The TextBox's Tag carries the edited index from PresentEditBox to the LostFocus handler.
''' </summary>
Public Class EditableListBoxClass
    Inherits System.Windows.Forms.ListBox

    Private mSelectedIndex As Integer
    ''' <summary>
    ''' The editor is added as a child of the list, so item rectangles from GetItemRectangle can be
    ''' used directly as its coordinates.
    ''' </summary>
    Private mEditBox As New TextBox
    Private mBorderColor As Color

    Public Sub New()
        Dim EditorBox As TextBox
        EditorBox = mEditBox
        EditorBox.BorderStyle = BorderStyle.FixedSingle
        EditorBox.Visible = False
        AddHandler EditorBox.LostFocus, AddressOf mEditBox_LostFocus
        Me.Controls.Add(EditorBox)

        BorderStyle = BorderStyle.None
        ' OwnerDrawVariable makes OnDrawItem paint every item, and with BorderStyle None the only
        ' frame is the BorderColor rectangle drawn there.
        DrawMode = DrawMode.OwnerDrawVariable
        ' The border starts as the background colour, so it stays invisible until BorderColor is
        ' set.
        mBorderColor = BackColor
    End Sub
    Public Property BorderColor() As Color
        Get
            Return mBorderColor
        End Get
        Set(ByVal value As Color)
            mBorderColor = value
            Invalidate()
        End Set
    End Property
    Private Sub mEditBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim EditorBox As TextBox
        EditorBox = mEditBox
        ' Tag is set only in PresentEditBox. With no Tag or an index of -1, the editor is hidden
        ' and nothing is written back.
        If EditorBox.Tag IsNot Nothing Then
            Dim index As Integer = CInt(EditorBox.Tag)
            If index > -1 Then
                Me.Items(index) = EditorBox.Text
            End If
        End If
        EditorBox.Visible = False
    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        ' Any drawing exception is swallowed so painting continues. One example is e.Index being
        ' -1, which makes Items(-1) throw.
        Try
            If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                e.DrawBackground()
                e.DrawFocusRectangle()
                e.Graphics.DrawString(Me.Items(e.Index).ToString, Me.Font, Brushes.White, e.Bounds.X, e.Bounds.Y)
            Else
                e.DrawBackground()
                e.Graphics.DrawString(Me.Items(e.Index).ToString, Me.Font, Brushes.Black, e.Bounds.X, e.Bounds.Y)
            End If
            'draw the border
            Using borderPen As New Pen(mBorderColor)
                ' The frame spans the whole control, one pixel inside its size, not just the item,
                ' so it is redrawn with every item.
                e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, Me.Bounds.Width - 1,
                    Me.Bounds.Height - 1))
            End Using
        Catch ex As Exception
        End Try

    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub
    
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        If Not mEditBox.Visible Then
            ' A repeat of the recorded index opens the editor. For example, a click on item 2
            ' records 2, and a second notification for 2 matches and edits. While the editor is
            ' visible, changes are not recorded.
            If mSelectedIndex = SelectedIndex Then
                PresentEditBox()
            End If
            mSelectedIndex = SelectedIndex
        End If

        MyBase.OnSelectedIndexChanged(e)

    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If (e.Button = MouseButtons.Left) And Items.Count > 0 Then
            Dim ix As Integer
            ix = IndexFromPoint(e.Location)

            ' A click below the item's rectangle, or off every item, sets mSelectedIndex to -1, so
            ' the next selection change cannot count as a repeat.
            If ix >= 0 AndAlso e.Y > GetItemRectangle(ix).Bottom Then
                mSelectedIndex = -1
                Exit Sub
            End If

            If ix < 0 Then
                mSelectedIndex = -1
            Else
                If e.Y > GetItemRectangle(ix).Bottom Then
                    mSelectedIndex = -1
                End If
            End If
        End If

        MyBase.OnMouseDown(e)

    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
    End Sub

    Private Sub PresentEditBox()
        ' The guard rechecks the caller's condition, so the editor opens only for a valid
        ' selection that matches the recorded index.
        If Not mEditBox.Visible AndAlso (SelectedIndex >= 0 And mSelectedIndex = SelectedIndex) Then
            Dim bounds As Rectangle = GetItemRectangle(SelectedIndex)
            With mEditBox
                .Left = bounds.Left
                .Top = bounds.Top
                .Width = bounds.Width
                .Height = bounds.Height
                .Text = SelectedItem.ToString
                .Visible = True
                .SelectAll()
                .Focus()
                .Tag = SelectedIndex            'for mEditBox_LostFocus
            End With
        End If
    End Sub

End Class
