''' <summary>
''' Lets the user build the ordered list of command indices for a right-click menu by dragging
''' entries between two owner-drawn list boxes. On first activation, lstALL is filled from
''' RightClickContextObj.AllToolsCollection and lstSelected from the RightClickMenu array, and each
''' positive index is wrapped in an FLContextMenuItem. Dragging from lstALL into lstSelected inserts
''' that item, dragging within lstSelected reorders it, and dropping a lstSelected item onto lstALL
''' removes it. DroppedFrom and DraggingItem carry the drag's origin from the mouse handlers to the
''' drop handlers. btnOK writes the final order back into the array and hides the form with an OK
''' result, so the array can be read back through the property afterwards.
''' </summary>
Public Class RightClickForm
    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag limits list filling to the
    ''' first time and keeps the user's edits. Because the buttons hide the form rather than close
    ''' it, a reshown instance keeps its previous lists and does not reload from RightClickMenu.
    ''' </summary>
    Private FirstActivate As Boolean = True
    ''' <summary>
    ''' Set on mouse down to the list a drag starts from. lstSelected_DragDrop uses it to choose
    ''' between inserting from lstALL and reordering within lstSelected.
    ''' </summary>
    Private DroppedFrom As ListBox
    Private mRightClickMenu() As Integer
    ''' <summary>
    ''' True only while a drag that began in lstSelected is in progress. lstALL_DragDrop removes the
    ''' selected lstSelected item only when this is set.
    ''' </summary>
    Private DraggingItem As Boolean = False
    Private MouseIsDown As Integer
    ''' <summary>
    ''' Where the button went down in lstSelected, so a drag starts only after the mouse moves more
    ''' than 3 pixels.
    ''' </summary>
    Private MouseDownPoint As Point

    Public Property RightClickMenu() As Integer()
        Get
            Return mRightClickMenu
        End Get

        Set(ByVal value As Integer())
            mRightClickMenu = value
        End Set
    End Property

    Private Sub RightClickForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.EnableGlass = gVars.UseWindowsGlassForForms
        Me.Icon = frmMain.Icon
    End Sub

    Private Sub RightClickForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If FirstActivate = True Then
            FirstActivate = False

            'Populate the listboxes
            Try
                Dim I As Integer
                lstALL.Items.Clear()
                Dim Item As FLContextMenuItem
                ' Values of zero or less are skipped here and in the next loop. This drops the
                ' leading 0 that btnOK_Click stores in element 0.
                For Each I In RightClickContextObj.AllToolsCollection
                    If I > 0 Then
                        Item = New FLContextMenuItem(I)
                        lstALL.Items.Add(Item)
                    End If
                Next

                lstSelected.Items.Clear()
                ' If mRightClickMenu was never assigned, For Each throws, and the Catch below
                ' passes the exception to HandleError.
                For Each I In mRightClickMenu
                    If I > 0 Then
                        Item = New FLContextMenuItem(I)
                        lstSelected.Items.Add(Item)
                    End If
                Next

            Catch ex As Exception
                HandleError(True, ex, "", "RightClickForm_Activated")
            End Try
        End If
    End Sub

    Private Sub lstALL_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstALL.MouseDown
        Try
            ' The drag starts at once on mouse down. The string payload is never read: the drop
            ' handlers look up the item through SelectedIndex instead.
            If lstALL.SelectedIndex < 0 Then Exit Sub
            DroppedFrom = lstALL
            lstALL.DoDragDrop(lstALL.Items(lstALL.SelectedIndex).ToString, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.lstALL_MouseDown")
        End Try
    End Sub

    Private Sub lstSelected_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSelected.MouseDown
        If lstSelected.SelectedIndex < 0 Then Exit Sub
        MouseDownPoint.X = e.X
        MouseDownPoint.Y = e.Y
        DroppedFrom = lstSelected
    End Sub

    Private Sub lstSelected_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstSelected.MouseMove
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If lstSelected.SelectedIndex < 0 Then Exit Sub
                ' Example: a button press at (10,10) followed by a move to (14,10) gives |10-14| =
                ' 4 > 3, so the drag begins. A move to (12,11) does not start it.
                If (Math.Abs(MouseDownPoint.X - e.X) > 3) Or (Math.Abs(MouseDownPoint.Y - e.Y) > 3) Then
                    MouseDownPoint.Y = e.Y
                    DraggingItem = True
                    lstSelected.DoDragDrop(lstSelected.Items(lstSelected.SelectedIndex).ToString, DragDropEffects.Copy Or DragDropEffects.Move)
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.lstSelected_MouseMove")
        End Try
    End Sub

    Private Sub lstSelected_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstSelected.DragEnter
        e.Effect = DragDropEffects.All
        ' Each entry into lstSelected re-derives the flag, so a drag from lstALL that passes over
        ' this list leaves it False.
        DraggingItem = DroppedFrom Is lstSelected
    End Sub

    Private Sub lstSelected_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelected.DragLeave
        If DropLine.IsDrawn = True Then
            'Erase the pen which was drawn
            lstSelected.CreateGraphics.DrawLine(New Pen(lstSelected.BackColor), DropLine.X, DropLine.Y, DropLine.X2, DropLine.Y2)
            DropLine.IsDrawn = False
        End If
    End Sub

    Private Sub lstALL_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstALL.DragEnter
        e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' Insertion slot where the red marker is currently drawn, from 0 to Items.Count. It starts at
    ''' 0.
    ''' </summary>
    Private DragIndex As Integer
    ''' <summary>
    ''' Endpoints of the last marker drawn, kept so it can be painted over in the background colour
    ''' before it moves or when the drag leaves.
    ''' </summary>
    Private DropLine As LINE_STRUCT
    Private Structure LINE_STRUCT
        Public X As Integer
        Public Y As Integer
        Public X2 As Integer
        Public Y2 As Integer
        Public IsDrawn As Boolean
    End Structure
    Private Sub lstSelected_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstSelected.DragOver
        'This draws that little line
        Try
            Dim mPoint As Point
            Dim g As Graphics
            Dim mRect As Rectangle
            Dim NewIndex As Integer

            'Figure out where item will be dropped.
            mPoint = lstSelected.PointToClient(Cursor.Position)
            ' Uses the current cursor position, converted to client coordinates, rather than the
            ' event's screen coordinates.
            NewIndex = lstSelected.IndexFromPoint(mPoint)
            If (NewIndex = -1) Or (lstSelected.Items.Count = 0) Then
                NewIndex = 0
            Else
                ' An index above 65000 is treated as a point past the last item, so the marker
                ' goes after the end of the list.
                If NewIndex > 65000 Then
                    NewIndex = lstSelected.Items.Count
                Else
                    mRect = lstSelected.GetItemRectangle(NewIndex)
                    ' A point below the returned item's rectangle means the slot after that item.
                    If mPoint.Y > (mRect.Y + mRect.Height) Then
                        NewIndex += 1
                    End If
                End If
            End If
            ' The marker is redrawn only when the slot changes, which avoids flicker on every
            ' DragOver. An empty list never gets a marker.
            If NewIndex <> DragIndex And lstSelected.Items.Count > 0 Then
                'Draw a line where it will be dropped
                g = lstSelected.CreateGraphics
                DragIndex = NewIndex

                If DropLine.IsDrawn = True Then
                    'Erase the pen which was drawn
                    g.DrawLine(New Pen(lstSelected.BackColor), DropLine.X, DropLine.Y, DropLine.X2, DropLine.Y2)
                End If

                ' Example: with 3 items that are each 16 px high, slot 3 puts the line along the
                ' bottom edge of item 2 at y=48. Slot 1 puts it along the top edge of item 1 at
                ' y=16.
                If DragIndex > lstSelected.Items.Count - 1 Then
                    DragIndex = lstSelected.Items.Count
                    mRect = lstSelected.GetItemRectangle(DragIndex - 1)
                    DropLine.X = mRect.X
                    DropLine.Y = mRect.Y + mRect.Height
                    DropLine.X2 = mRect.X + mRect.Width
                    DropLine.Y2 = mRect.Y + mRect.Height
                Else
                    'Numerically less than number of items
                    mRect = lstSelected.GetItemRectangle(DragIndex)
                    DropLine.X = mRect.X
                    DropLine.Y = mRect.Y
                    DropLine.X2 = mRect.X + mRect.Width
                    DropLine.Y2 = mRect.Y
                End If

                g.DrawLine(New Pen(Color.Red), DropLine.X, DropLine.Y, DropLine.X2, DropLine.Y2)
                DropLine.IsDrawn = True
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.lstSelected_DragOver")

        End Try
    End Sub

    Private Sub lstSelected_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstSelected.DragDrop
        DraggingItem = False
        Try
            Dim mPoint As Point
            Dim DropToIndex As Integer
            ' DragEventArgs gives screen coordinates, so they are converted before hit-testing the
            ' list.
            mPoint = lstSelected.PointToClient(New Point(e.X, e.Y))
            DropToIndex = lstSelected.IndexFromPoint(mPoint)

            ' The same FLContextMenuItem object from lstALL is added, and lstALL keeps its copy of
            ' the item. An empty list, a miss, or a point below the hit item's rectangle appends.
            ' Otherwise the item is inserted before the item under the cursor.
            If DroppedFrom Is lstALL Then
                If (DropToIndex = -1) Or (lstSelected.Items.Count = 0) Then
                    lstSelected.Items.Add(lstALL.Items(lstALL.SelectedIndex))
                Else
                    Dim mRect As Rectangle = lstSelected.GetItemRectangle(DropToIndex)
                    If mPoint.Y > (mRect.Y + mRect.Height) Then
                        lstSelected.Items.Add(lstALL.Items(lstALL.SelectedIndex))
                    Else
                        lstSelected.Items.Insert(DropToIndex, lstALL.Items(lstALL.SelectedIndex))
                    End If
                End If
            Else

                If DropToIndex = -1 Then
                    ' Appending first briefly leaves two references to the item. Remove then
                    ' deletes the first occurrence, which is the original position, so the net
                    ' effect is a move to the end.
                    lstSelected.Items.Add(lstSelected.Items(lstSelected.SelectedIndex))
                    lstSelected.Items.Remove(lstSelected.Items(lstSelected.SelectedIndex))
                Else
                    Dim I As FLContextMenuItem = lstSelected.Items(lstSelected.SelectedIndex)
                    ' When moving down, the insert happens before the remove so DropToIndex still
                    ' refers to the old positions. Example: A,B,C,D with A dropped on index 2
                    ' becomes A,B,A,C,D, and then B,A,C,D.
                    If DropToIndex > lstSelected.SelectedIndex Then
                        lstSelected.Items.Insert(DropToIndex, I)
                        lstSelected.Items.Remove(I)
                    Else
                        ' When moving up, the remove happens first. Example: A,B,C,D with D
                        ' dropped on index 1 becomes A,B,C, and then A,D,B,C.
                        lstSelected.Items.Remove(I)
                        lstSelected.Items.Insert(DropToIndex, I)
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.lstSelected_DragDrop")
        End Try
    End Sub

    Private Sub lstALL_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstALL.DragDrop
        Try
            ' Dropping onto lstALL only removes an item taken from lstSelected. A drag that
            ' started in lstALL adds nothing back.
            If DraggingItem And (lstSelected.SelectedIndex >= 0) Then
                lstSelected.Items.Remove(lstSelected.Items(lstSelected.SelectedIndex))
                DraggingItem = False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.lstALL_DragDrop")
        End Try
    End Sub

    Private Sub lst_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstSelected.DrawItem, lstALL.DrawItem
        Try
            ' DrawItem can be raised with index -1, for example when the list is empty, so nothing
            ' is drawn then.
            If e.Index < 0 Then Exit Sub
            Dim mItem As FLContextMenuItem = CType(sender, ListBox).Items(e.Index)

            e.DrawBackground()
            If mItem.ImageIndex >= 0 Then
                ' The icon comes from frmMain's button image list and sits 3 px from the left. The
                ' text is drawn at x=23 so it clears the icon.
                e.Graphics.DrawImage(frmMain.Ilist_Buttons.Images(mItem.ImageIndex), 3, e.Bounds.Y)
            End If
            e.Graphics.DrawString(mItem.DisplayStr, e.Font, New SolidBrush(Color.Black), 23, e.Bounds.Y + 2)
            e.DrawFocusRectangle()
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.lst_DrawItem")
        End Try
    End Sub

    Private Sub RightClickForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim Pen As Pen
        Pen = New Pen(gVars.FormColors.ListBoxBorder)
        ' Draws a 1-pixel border just outside each list box, in the configured list-box border
        ' colour.
        e.Graphics.DrawRectangle(Pen, lstALL.Left - 1, lstALL.Top - 1, lstALL.Width + 1, lstALL.Height + 1)
        e.Graphics.DrawRectangle(Pen, lstSelected.Left - 1, lstSelected.Top - 1, lstSelected.Width + 1, lstSelected.Height + 1)
        Pen.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Dim I As Integer
            'Update the right-click menu
            Dim LastIndex As Integer
            'Set mRightClick()
            ReDim mRightClickMenu(0)
            LastIndex = lstSelected.Items.Count - 1
            For I = 0 To LastIndex
                ReDim Preserve mRightClickMenu(UBound(mRightClickMenu) + 1)
                mRightClickMenu(UBound(mRightClickMenu)) = CType(lstSelected.Items(I), FLContextMenuItem).CommandIndex
            Next I
            DialogResult = Windows.Forms.DialogResult.OK
            ' The form is hidden rather than disposed, so RightClickMenu can still be read
            ' afterwards.
            Me.Hide()
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.btnOK_Click")
            ' A failure while building the array reports Cancel, even though mRightClickMenu may
            ' already be partly rewritten.
            DialogResult = Windows.Forms.DialogResult.Cancel
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnResoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResoreDefaults.Click
        Try
            Dim I As Integer
            lstSelected.Items.Clear()
            Dim Item As FLContextMenuItem
            ' Replaces only the selected list with the defaults, skipping non-positive values the
            ' same way the initial fill does. lstALL is left alone.
            For Each I In RightClickContextObj.DefaultToolsCollection
                If I > 0 Then
                    Item = New FLContextMenuItem(I)
                    lstSelected.Items.Add(Item)
                End If
            Next
            ' Processes pending window messages so the refilled list repaints right away.
            Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.btnResoreDefaults_Click")
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        lstSelected.Items.Clear()
    End Sub

    Private Sub lstSelected_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelected.SelectedIndexChanged
        ' Keeps btnRemove usable only while lstSelected has a selection, which matches the guard
        ' in btnRemove_Click.
        If lstSelected.SelectedIndex > -1 Then
            btnRemove.Enabled = True
        Else
            btnRemove.Enabled = False
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            If lstSelected.SelectedIndex > -1 Then
                lstSelected.Items.Remove(lstSelected.Items(lstSelected.SelectedIndex))
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.btnRemove_Click")
        End Try
    End Sub

    Private Sub PanelEx1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelEx1.Click

    End Sub

    ''' <summary>
    ''' Repeats the form's border drawing for paints of PanelEx1, using the list boxes' Left and Top
    ''' values as they stand.
    ''' </summary>
    Private Sub PanelEx1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelEx1.Paint
        Try
            Dim Pen As Pen
            Pen = New Pen(gVars.FormColors.ListBoxBorder)
            e.Graphics.DrawRectangle(Pen, lstALL.Left - 1, lstALL.Top - 1, lstALL.Width + 1, lstALL.Height + 1)
            e.Graphics.DrawRectangle(Pen, lstSelected.Left - 1, lstSelected.Top - 1, lstSelected.Width + 1, lstSelected.Height + 1)
            Pen.Dispose()

        Catch ex As Exception
            HandleError(True, ex, "", "RightClickForm.PanelEx1_Paint")
        End Try

    End Sub
End Class
