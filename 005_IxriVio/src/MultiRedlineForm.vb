' Lists the redline reference files attached to the current channel and lets the user add, create,
' remove, show or hide, and make current those files. RefreshList rebuilds every row by walking
' the references with GetFirstRedlineReference/GetNextRedlineReference. Each row's Tag holds a
' ListItem that the owner-draw, selection and button code read. Every action changes status
' through the redline calls, sends a redraw where needed, then calls RefreshList so the cached
' flags match the channel again. Change notification is deferred: actions only record a change
' through NotifyRedStatusChange(False), and Close or Save fire the event with NotifyNow True.
Imports System.Text
Imports DevComponents.DotNetBar

Public Class MultiRedlineForm
    ''' <summary>
    ''' Records whether the left button went down over the list and where; MouseDown replaces the
    ''' whole instance on each left press.
    ''' </summary>
    Private Class Mouse_Down
        Public Property MouseIsDown As Boolean = False
        Public Property X As Single = 0
        Public Property Y As Single = 0

        Public Sub New(ByVal MouseIsDown As Boolean, Optional ByVal X As Single = 0, Optional ByVal Y As Single = 0)
            Me.MouseIsDown = MouseIsDown
            Me.X = X
            Me.Y = Y
        End Sub
    End Class

    ''' <summary>
    ''' Per-row data kept in ListViewItem.Tag; IsVisible is a snapshot of the visibility status
    ''' taken at the last RefreshList, so it goes stale until the list is rebuilt. ToString returns
    ''' Text, the caption shown for the row.
    ''' </summary>
    Private Class ListItem
        Public Property Enabled As Boolean
        Public Property IsMasterFile As Boolean
        Public Property FileName As String
        Public Property Text As String
        Public Property Selected As Boolean
        Public Property IsVisible As Boolean

        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class

    ''' <summary>
    ''' Toggle is resolved inside TurnReferenceOnOff against the current visibility status; TurnOff
    ''' and TurnOn are explicit targets.
    ''' </summary>
    Private Enum On_Off_State
        Toggle = -1
        TurnOff = 0
        TurnOn = 1
    End Enum

    ''' <summary>
    ''' Stays True until Load has populated the list for the first time.
    ''' </summary>
    Private InFormLoad As Boolean = True

    ''' <summary>
    ''' Raised around batch status changes and lowered again once the single redraw command has been
    ''' sent.
    ''' </summary>
    Private SuppressRedraw As Boolean = False

    ''' <summary>
    ''' On/off light-bulb images taken from the main form's button image list; the On image's width
    ''' also fixes where the row text starts.
    ''' </summary>
    Private bmLayerOn As Bitmap
    Private bmLayerOff As Bitmap

    ''' <summary>
    ''' Name of the file reported as current (status 2 = 1) during refresh, or just made current;
    ''' compared by exact string equality when drawing rows and enabling buttons.
    ''' </summary>
    Private mCurrentEditableFile As String

    Private LeftMouseDown As Mouse_Down
    ''' <summary>
    ''' The strip from mLightBulbLeft up to but not including mTextLeft is the click target for
    ''' toggling visibility. With a 12-pixel-wide bulb, mTextLeft = 2 + 12 + 1 = 15, so x from 2 to
    ''' 14 hits the bulb.
    ''' </summary>
    Private mLightBulbLeft As Integer
    Private mTextLeft As Integer

    ''' <summary>
    ''' Set once any action changes redline status; read by NotifyRedStatusChange to decide whether
    ''' closing must raise event 27.
    ''' </summary>
    Private mRedlineStatusChanged As Boolean

    Private Sub MultiRedlineForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The guard skips sizing before Load has added the single column.
        If Me.ListView1.Columns.Count > 0 Then
            ' Stretches the one header-less column to almost the full list width so owner-drawn
            ' text is not clipped at the column edge.
            Me.ListView1.Columns(0).Width = Me.ListView1.Width - 5
            Me.ListView1.SmallImageList.ImageSize = New Size(12, 15)
        End If
    End Sub

    Private Sub MultiRedlineForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Icon = frmMain.Icon
            Me.EnableGlass = gVars.UseWindowsGlassForForms

            Me.LeftMouseDown = New Mouse_Down(False, 0, 0)

            ' Images 109 and 110 are used as they stand; both bitmaps are needed before mTextLeft
            ' can be computed.
            Me.bmLayerOn = CType(frmMain.Ilist_Buttons.Images.Item(109), Bitmap)
            Me.bmLayerOff = CType(frmMain.Ilist_Buttons.Images.Item(110), Bitmap)
            Me.mLightBulbLeft = 2
            Me.mTextLeft = Me.mLightBulbLeft + Me.bmLayerOn.Width + 1

            ' The image list holds no images; in Details view its 12x15 size only sets the row
            ' height to 15 pixels.
            Dim RowImages As New ImageList
            RowImages.ImageSize = New System.Drawing.Size(12, 15)

            With Me.ListView1
                ' With OwnerDraw on, ListView1_DrawItem paints every row, including the bulb and
                ' the text colours.
                .OwnerDraw = True
                .MultiSelect = True
                .View = View.Details
                .FullRowSelect = True
                .Columns.Add("Items")
                .HeaderStyle = ColumnHeaderStyle.None
                .SmallImageList = RowImages
                .AllowDrop = True
                .HideSelection = False
            End With

            RefreshList()
            Me.InFormLoad = False
        Catch ex As Exception
            HandleError(True, ex, "", "MultiRedlineForm.btnNew_Click")
        End Try
    End Sub

    Private Sub RefreshList()
        Try
            Dim RefCount As Integer
            Dim FileName As String
            Dim sb As New System.Text.StringBuilder(256)
            Dim ListItem As ListItem
            Dim ListViewItem As ListViewItem
            Dim IsMasterFile As Boolean = True

            ' Clearing the list also drops the current selection, so every action that refreshes
            ' leaves nothing selected.
            Me.ListView1.Items.Clear()

            ' A count of zero or less ends the walk; with no references the list stays empty and
            ' txtCurrentFile keeps its old text.
            RefCount = GetFirstRedlineReference(gChannel, "", sb)

            Do While RefCount > 0
                FileName = sb.ToString
                ListViewItem = New ListViewItem
                ListItem = New ListItem

                ListItem.FileName = FileName

                ' Only the first reference returned is treated as the master file, because
                ' IsMasterFile is cleared after the first row is added.
                If IsMasterFile Then
                    ListItem.Text = "[Master] - " & FileName
                    ListItem.IsMasterFile = True
                Else
                    ListItem.Text = FileName
                    ListItem.IsMasterFile = False
                End If

                ' Status query 1 is the visibility flag; only a return of exactly 1 counts as
                ' visible, and any other value shows the off bulb.
                If GetRedlineFileStatus(gChannel, FileName, 1, "") = 1 Then
                    ListItem.IsVisible = True
                Else
                    ListItem.IsVisible = False
                End If

                ListViewItem.Tag = ListItem

                Me.ListView1.Items.Add(ListViewItem)

                IsMasterFile = False

                ' Status query 2 marks the current editable file; if no file returns 1,
                ' mCurrentEditableFile keeps its previous value.
                If GetRedlineFileStatus(gChannel, FileName, 2, "") = 1 Then
                    Me.txtCurrentFile.Text = FileName
                    Me.mCurrentEditableFile = FileName
                End If
                ' Empties the buffer so it holds only the next name once the following call has
                ' filled it.
                sb.Length = 0
                RefCount = GetNextRedlineReference(gChannel, sb)
            Loop

        Catch ex As Exception
            HandleError(True, ex, "", "RefreshList.btnNew_Click")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Raises the change event only if an earlier action recorded a change; otherwise it just
        ' sets the flag before closing.
        NotifyRedStatusChange(True)
        Me.Close()
    End Sub

    Private Sub btnMakeCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeCurrent.Click
        Try
            Dim ListItem As ListItem

            ' Making a file current applies to a single row only; the selection handler enables
            ' this button only then.
            If Me.ListView1.SelectedItems.Count = 1 Then
                ListItem = CType(Me.ListView1.SelectedItems.Item(0).Tag, ListItem)

                ' On success the file is also switched visible when the cached flag says it is
                ' hidden, so the editable file is always displayed.
                If SetRedlineFileStatus(gChannel, ListItem.FileName, 2, 1, "") = 1 Then
                    Me.mCurrentEditableFile = ListItem.FileName
                    If ListItem.IsVisible = False Then SetRedlineFileStatus(gChannel, ListItem.FileName, 1, 1, "")
                End If

                ' The rebuild re-reads both statuses, so the red bold row moves to the new current
                ' file.
                RefreshList()
                NotifyRedStatusChange(False)
            End If

            Me.ListView1.Focus()
        Catch ex As Exception
            HandleError(True, ex, "", "RefreshList.btnMakeCurrent_Click")
        End Try
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            Dim i As Integer
            Dim ListItem As ListItem

            ' The list itself is not changed inside the loop, so SelectedItems keeps its indices
            ' until RefreshList rebuilds the rows.
            If Me.ListView1.SelectedItems.Count > 0 Then
                Me.SuppressRedraw = True

                For i = 0 To Me.ListView1.SelectedItems.Count - 1
                    ListItem = CType(Me.ListView1.SelectedItems.Item(i).Tag, ListItem)
                    RemoveRedlineReference(gChannel, ListItem.FileName, 0)
                Next

                ' One redraw after the whole batch instead of one per removed file.
                SendFLCommand(gChannel, FLCommand.CMD_REDRAW, 0)
                Me.SuppressRedraw = False
                RefreshList()
                NotifyRedStatusChange(False)
            End If

            Me.ListView1.Focus()
        Catch ex As Exception
            HandleError(True, ex, "", "RefreshList.btnRemove_Click")
        End Try
    End Sub

    Private Sub btnInvisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvisible.Click
        Try
            Dim i As Integer
            Dim ListItem As ListItem

            ' TurnReferenceOnOff skips rows that are already hidden, and may ask for confirmation
            ' before hiding the current file.
            If Me.ListView1.SelectedItems.Count > 0 Then
                Me.SuppressRedraw = True
                For i = 0 To Me.ListView1.SelectedItems.Count - 1
                    ListItem = CType(Me.ListView1.SelectedItems.Item(i).Tag, ListItem)
                    TurnReferenceOnOff(ListItem.FileName, On_Off_State.TurnOff)
                Next

                SendFLCommand(gChannel, FLCommand.CMD_REDRAW, 0)
                Me.SuppressRedraw = False
                RefreshList()
                NotifyRedStatusChange(False)
            End If

            Me.ListView1.Focus()
        Catch ex As Exception
            HandleError(True, ex, "", "RefreshList.btnInvisible_Click")
        End Try
    End Sub

    Private Sub btnVisible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVisible.Click
        Try
            Dim i As Integer
            Dim ListItem As ListItem

            ' Rows that are already visible are skipped inside TurnReferenceOnOff; one redraw
            ' follows the batch.
            If Me.ListView1.SelectedItems.Count > 0 Then
                Me.SuppressRedraw = True
                For i = 0 To Me.ListView1.SelectedItems.Count - 1
                    ListItem = CType(Me.ListView1.SelectedItems.Item(i).Tag, ListItem)
                    TurnReferenceOnOff(ListItem.FileName, On_Off_State.TurnOn)
                Next

                SendFLCommand(gChannel, FLCommand.CMD_REDRAW, 0)
                Me.SuppressRedraw = False
                RefreshList()
                NotifyRedStatusChange(False)
            End If

            Me.ListView1.Focus()
        Catch ex As Exception
            HandleError(True, ex, "", "RefreshList.btnVisible_Click")
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Saves the reference set for the channel, then raises the change event if any change was
        ' recorded, and closes.
        SaveRedlineReferencesToFile(gChannel)
        NotifyRedStatusChange(True)
        Me.Close()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Try
            Dim FileName As String
            Dim sb As New StringBuilder(256)
            Dim StatusCode As Integer
            Dim Path As String

            ' The redline folder from the channel fills the path box of the add dialog.
            GetRedlinePath(gChannel, sb)
            Path = sb.ToString

            Dim form As New MultiRedAddForm
            form.txtPath.Text = Path

            If form.ShowDialog = Windows.Forms.DialogResult.OK Then
                FileName = form.txtPath.Text
                ' Builds the full name from the dialog's folder and file name. For example, folder
                ' C:\Red with name plan gives C:\Red\plan.red.
                If Not FileName.EndsWith("\") Then FileName &= "\"
                FileName &= form.txtFileName.Text

                ' The .red extension is added only when the name has none; any other extension is
                ' kept as typed.
                If System.IO.Path.GetExtension(FileName) = "" Then FileName &= ".red"

                'Check to see if file exists
                If System.IO.File.Exists(FileName) = True Then
                    StatusCode = AddRedlineReference(gChannel, FileName, 0)
                Else
                    StatusCode = AddRedlineReference(gChannel, FileName, 1)
                End If

                Select Case StatusCode
                    ' A positive status means the reference was added. The new file is then turned
                    ' on and made current (status 2 set to 1) before the list is rebuilt.
                    Case Is > 0
                        TurnReferenceOnOff(FileName, On_Off_State.TurnOn)
                        StatusCode = SetRedlineFileStatus(gChannel, FileName, 2, 1, "")
                        RefreshList()
                        NotifyRedStatusChange(False)
                    ' -4 and -5 get their own messages; every other non-positive code goes to
                    ' HandleError with the number in the text.
                    Case -4
                        MsgboxA("This file is already referenced!", Nothing, MsgBoxStyle.OkOnly)
                    Case -5
                        MsgboxA("This file is not a redline file!", Nothing, MsgBoxStyle.OkOnly)
                    Case Else
                        HandleError(True, Nothing, "Error: " & StatusCode.ToString & " in adding a redline reference file!", "btnNew_Click")
                End Select

            End If
            Me.ListView1.Focus()

        Catch ex As Exception
            HandleError(True, ex, "", "MultiRedlineForm.btnNew_Click")
        End Try
    End Sub

    Private Sub NotifyRedStatusChange(ByVal NotifyNow As Boolean)
        ' Trace: with NotifyNow True and a change already recorded, event 27 fires. In every other
        ' case, including True with nothing recorded, the flag is only set to True.
        If NotifyNow And Me.mRedlineStatusChanged Then
            FL_Event_Handler(gChannel, 27, IntPtr.Zero)
        Else
            Me.mRedlineStatusChanged = True
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            Dim AddStatus As Integer
            Dim openFile As New OpenFileDialog
            Dim Path As String
            Dim sb As New StringBuilder(256)

            GetRedlinePath(gChannel, sb)
            Path = sb.ToString

            ' The dialog starts in the redline folder and accepts only one existing .red file.
            openFile.Filter = "Redline Files|*.red"
            openFile.FilterIndex = 1
            openFile.InitialDirectory = Path
            openFile.Multiselect = False
            openFile.Title = "Add Redline Reference File"
            openFile.CheckFileExists = True

            If openFile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Unlike btnNew, a file added here is only turned visible and is not made current.
                AddStatus = AddRedlineReference(gChannel, openFile.FileName, 0)

                Select Case AddStatus
                    Case Is > 0
                        TurnReferenceOnOff(openFile.FileName, On_Off_State.TurnOn)
                        RefreshList()
                        NotifyRedStatusChange(False)
                    Case -4
                        MsgboxA("This file is already referenced!", Nothing, MsgBoxStyle.OkOnly)
                    Case -5
                        MsgboxA("This file is not a redline file!", Nothing, MsgBoxStyle.OkOnly)
                    Case Else
                        HandleError(True, Nothing, "Error: " & AddStatus.ToString & " in adding a redline reference file!", "btnNew_Click")
                End Select

            End If
            Me.ListView1.Focus()

        Catch ex As Exception
            HandleError(True, ex, "", "RefreshList.btnAdd_Click")
        End Try
    End Sub

    Private Sub ListView1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Resize
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Try
            Dim i As Integer
            Dim ListItem As ListItem

            ' All four buttons start disabled and are re-enabled from the selected rows, so an
            ' empty selection leaves them all off.
            Me.btnInvisible.Enabled = False
            Me.btnVisible.Enabled = False
            Me.btnMakeCurrent.Enabled = False
            Me.btnRemove.Enabled = False

            If Me.ListView1.SelectedItems.Count <= 0 Then
                Exit Try
            End If

            For i = 0 To Me.ListView1.SelectedItems.Count - 1
                ListItem = CType(Me.ListView1.SelectedItems.Item(i).Tag, ListItem)
                ' Invisible is enabled if any selected row is visible, and Visible if any is
                ' hidden. A mixed selection enables both.
                If ListItem.IsVisible Then
                    'Currently on
                    Me.btnInvisible.Enabled = True
                Else
                    'Currently off
                    Me.btnVisible.Enabled = True
                End If

                ' With one row selected, Make Current needs a non-current file and Remove needs a
                ' non-master file. With several rows selected, Remove is always enabled. For
                ' example, selecting the master alone never enables Remove.
                If Me.ListView1.SelectedItems.Count = 1 Then
                    If ListItem.FileName <> Me.mCurrentEditableFile Then
                        Me.btnMakeCurrent.Enabled = True
                    End If
                    If Not ListItem.IsMasterFile Then
                        Me.btnRemove.Enabled = True
                    End If
                Else
                    Me.btnRemove.Enabled = True
                End If

            Next

        Catch ex As Exception
            HandleError(True, ex, "", "RefreshList.ListView1_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
    End Sub

    Private Sub ListView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Only left presses are recorded; each one replaces the earlier instance.
            Me.LeftMouseDown = New Mouse_Down(True, e.X, e.Y)
        End If
    End Sub

    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        Try
            Dim x As Integer
            Dim y As Integer
            Dim ItemUnderMouse As ListViewItem
            Dim ListItem As ListItem

            If e.Button = Windows.Forms.MouseButtons.Left Then
                x = e.X
                y = e.Y

                ItemUnderMouse = Me.ListView1.GetItemAt(x, y)

                ' Clicks below the last row hit no item and change nothing.
                If ItemUnderMouse Is Nothing Then Exit Try
                ListItem = CType(ItemUnderMouse.Tag, ListItem)

                ' Only clicks inside the bulb strip toggle visibility; clicks on the text fall
                ' through to normal selection.
                If (x >= Me.mLightBulbLeft) And (x < Me.mTextLeft) Then
                    'Just selecting an item shouldn't change the status
                    ItemUnderMouse.Selected = False
                    ' The toggle may show a confirmation dialog; the redraw and rebuild run even
                    ' if the user declines.
                    TurnReferenceOnOff(ListItem.FileName, On_Off_State.Toggle)
                    SendFLCommand(gChannel, FLCommand.CMD_REDRAW, 0)
                    RefreshList()
                    NotifyRedStatusChange(False)
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "ListView1_MouseUp")
        End Try
    End Sub

    Private Sub ListView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseMove
        Dim ListViewItem As ListViewItem

        ListViewItem = Me.ListView1.GetItemAt(e.X, e.Y)

        ' Off any row, the cursor and tooltips go back to normal, and the handler returns before
        ' the Try block.
        If ListViewItem Is Nothing Then
            Me.ListView1.Cursor = Cursors.Default
            Me.ListView1.ShowItemToolTips = False
            Exit Sub
        End If

        Try
            ' Over the bulb strip the cursor becomes a hand and the row's tooltip explains the
            ' toggle; tooltips are turned off again elsewhere on the row.
            If (e.X >= Me.mLightBulbLeft) And (e.X < Me.mTextLeft) Then

                Me.ListView1.Cursor = Cursors.Hand
                ListViewItem.ToolTipText = "Turns display of Redline file On/Off"
                Me.ListView1.ShowItemToolTips = True
            Else

                Me.ListView1.Cursor = Cursors.Default
                Me.ListView1.ShowItemToolTips = False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "ListView1_MouseMove.ListBox_MouseMove")
        End Try
    End Sub

    Private Sub TurnReferenceOnOff(ByVal FileName As String, Optional ByVal State As On_Off_State = On_Off_State.Toggle)
        Try
            Dim ReturnCode As Integer

            ' Reads the live visibility status rather than the cached ListItem.IsVisible, so the
            ' decision uses the channel's current state.
            ReturnCode = GetRedlineFileStatus(gChannel, FileName, 1, "")

            ' A request that matches the current state returns at once. Any status other than 0 or
            ' 1 still lets TurnOn and TurnOff proceed.
            If (State = On_Off_State.TurnOn) And (ReturnCode = 1) Then Exit Sub
            If (State = On_Off_State.TurnOff) And (ReturnCode = 0) Then Exit Sub

            ' Toggle turns a status of exactly 1 off; every other value, including 0 or a negative
            ' code, is turned on.
            If State = On_Off_State.Toggle Then
                If ReturnCode = 1 Then
                    State = On_Off_State.TurnOff
                Else
                    State = On_Off_State.TurnOn
                End If
            End If

            Select Case State
                Case On_Off_State.TurnOn
                    SetRedlineFileStatus(gChannel, FileName, 1, 1, "")
                Case On_Off_State.TurnOff
                    ' Hiding the current editable file while redline editing is on needs
                    ' confirmation; answering No leaves the file visible.
                    If Me.mCurrentEditableFile = FileName And gVars.RedlineEditIsOn Then
                        If MsgBox("Turning off the current redline file will prevent the drawing of entities!" & vbCrLf & vbCrLf & _
                                  "Are you sure you wish to turn this file off?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, _
                                  "Redline File Visibility") = MsgBoxResult.No Then Exit Sub
                    End If

                    SetRedlineFileStatus(gChannel, FileName, 1, 0, "")
            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "MultiRedlineForm.TurnCommentOnOff")
        End Try
    End Sub

    Private Sub ListView1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles ListView1.DrawItem
        Try
            Dim RedlineList As ListView
            Dim TextColor, DefaultTextColor As Color
            Dim f As Font
            Dim x As Integer
            Dim y As Integer
            Dim ListItem As ListItem

            RedlineList = CType(sender, ListView)

            ' If there is no item, nothing is drawn.
            If e.Item Is Nothing Then Exit Sub

            TextColor = Color.Black
            DefaultTextColor = RedlineList.ForeColor
            f = RedlineList.Font

            ListItem = CType(e.Item.Tag, ListItem)

            e.DrawBackground()

            ' The selection fill starts at mTextLeft, so the bulb strip keeps the normal
            ' background under the image.
            If e.Item.Selected Then
                e.Graphics.FillRectangle(New SolidBrush(Color.SteelBlue), Me.mTextLeft, e.Bounds.Y, Me.ListView1.Width - Me.mTextLeft, e.Bounds.Height)
            End If

            x = e.Bounds.X
            ' x is overwritten with the fixed bulb offset, so the image always sits at the list's
            ' left edge plus mLightBulbLeft.
            x = Me.mLightBulbLeft
            ' Centres a 16-pixel-high area in the row. For a 15-pixel row, CInt(-0.5) rounds to 0,
            ' so the bulb is drawn at the row top.
            y = CInt((e.Bounds.Height - 16) / 2)

            If ListItem.IsVisible Then
                'Layer on
                e.Graphics.DrawImage(Me.bmLayerOn, New Point(x, e.Bounds.Y + y))
            Else
                'Layer off
                e.Graphics.DrawImage(Me.bmLayerOff, New Point(x, e.Bounds.Y + y))
            End If

            x = Me.mTextLeft

            ' The current editable file is always drawn red and bold, even when selected. Selected
            ' rows are white on the fill, and other rows use the list's ForeColor.
            If ListItem.FileName = Me.mCurrentEditableFile Then
                TextColor = Color.Red
                f = New Font(f, FontStyle.Bold)
            ElseIf e.Item.Selected Then
                TextColor = Color.White
            Else
                TextColor = DefaultTextColor
            End If

            Dim sText As String = ListItem.Text
            ' Text starts at mTextLeft, 2 pixels below the row top.
            e.Graphics.DrawString(sText, f, New SolidBrush(TextColor), CSng(x), CSng(e.Bounds.Y + 2))
        Catch ex As Exception
            HandleError(True, ex, "", "RefreshList.ListView1_DrawItem")
        End Try
    End Sub

    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub PanelEx1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelEx1.Paint
        ' Draws a one-pixel border just outside ListView1 in the theme's list border colour. With
        ' Width + 1, the rectangle spans from Left - 1 to Left + Width, one pixel beyond each
        ' side.
        Dim pn As New Pen(gVars.FormColors.ListBoxBorder)
        With Me.ListView1
            e.Graphics.DrawRectangle(pn, .Left - 1, .Top - 1, .Width + 1, .Height + 1)

        End With
        pn.Dispose()

    End Sub
End Class
