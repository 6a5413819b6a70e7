''' <summary>
''' Walks the user through uninstalling the product with a wizard of panels. The load handler sets
''' the panels on the form at one spot, builds the ordered Frames array and shows the first panel.
''' The Back and Next labels move CurFrameIndx and call ChangeToFrame, which shows one panel, sets
''' the arrows by position, then hands the panel name to FrameProc. Entering the progress panel
''' calls FinishUnInstall and then switches straight to the finish panel. There the Cancel label
''' reads OK and closes the form. Dragging the top 20 pixels of the form moves the window.
''' </summary>
Public Class frmUninstall

    ''' <summary>
    ''' Panels in wizard order. ChangeToFrame and the button handlers index it with CurFrameIndx, so
    ''' SetFramesForProduct must fill it before any panel is shown.
    ''' </summary>
    Private Frames() As Panel
    ''' <summary>
    ''' Index into Frames of the panel on show. FrameProc also advances it itself after
    ''' uninstalling.
    ''' </summary>
    Private CurFrameIndx As Integer
    Private MouseIsDownForDrag As Boolean = False 'for window move
    ''' <summary>
    ''' Client position of the mouse when a drag started, kept as the fixed grab point for every
    ''' move.
    ''' </summary>
    Private LastMouseDown As New Point(0, 0)


    Private Sub frmUninstall_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetupFramePanels()
    End Sub
    ''' <summary>
    ''' Sets all three panels on the form at the same left and top below the separator, hidden. It
    ''' then builds Frames, shows the first one and fills the labels from AppTitle.
    ''' </summary>
    Private Sub SetupFramePanels()
        Try
            Dim iLeft = 25
            Dim iTop = pnlSeparator1.Bottom + 10

            TabControl1.Visible = False

            With pnlWelcome
                .Parent = Me
                .Left = iLeft
                .Top = iTop
                .Visible = False
            End With
            With pnlProgress
                .Parent = Me
                .Left = iLeft
                .Top = iTop
                .Visible = False
            End With
            With pnlFinish
                .Parent = Me
                .Left = iLeft
                .Top = iTop
                .Visible = False
            End With
            ' Frames must be built before ChangeToFrame indexes it. Slot 0 is the welcome panel
            ' for each listed product type.
            CurFrameIndx = 0
            SetFramesForProduct()
            ChangeToFrame(CurFrameIndx)

            lblProduct.Text = AppTitle
            Dim msg As String = "Welcome to the " & AppTitle & " Uninstall program. This program will uninstall " & AppTitle & " from your computer."
            ' A zero height leaves the height free, so the text wraps at the panel width less the
            ' label's left offset on both sides. For example, a 400 wide panel with the label at
            ' 10 wraps at 380.
            lblWelcome.MaximumSize = New Size(pnlWelcome.Width - lblWelcome.Left * 2, 0)
            lblWelcome.Text = msg
            lblProgressStatus.Text = ""
            lblProgressHdr.Text = "Uninstalling " & AppTitle
            lblFinishedHdr.Text = AppTitle & " has been successfully uninstalled."
            msg = "Do you wish to preserve any settings?"
            lblWhatToRemoveHdr.Text = msg

        Catch ex As Exception
            HandleError(True, ex, "", "frmUninstall.SetupFramePanels")
        End Try
    End Sub

    ''' <summary>
    ''' Starts from a one-slot array and grows it by one before each further panel. Each listed
    ''' product type ends with three panels: welcome, progress, finish. All three cases build the
    ''' same list.
    ''' </summary>
    Public Sub SetFramesForProduct()
        '---this function should populate the Frames() array with the Panels
        'in linear order  that contains the Panels that exist for this product
        ReDim Frames(0)

        Select Case UninstallInfo.ProductType
            Case "fldemo"
                Frames(UBound(Frames)) = pnlWelcome
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlProgress
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlFinish
            Case "flsingle", "flnetwork"
                Frames(UBound(Frames)) = pnlWelcome
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlProgress
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlFinish
            Case "flnetuser"
                Frames(UBound(Frames)) = pnlWelcome
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlProgress
                ReDim Preserve Frames(UBound(Frames) + 1)
                Frames(UBound(Frames)) = pnlFinish
        End Select
    End Sub

    ''' <summary>
    ''' With three panels, index 0 enables only Next, index 1 enables both arrows and index 2
    ''' enables only Back.
    ''' </summary>
    Private Sub ChangeToFrame(ByVal index As Integer)
        Dim i As Integer
        '--hide all frames but the new one
        For i = 0 To Frames.Length - 1
            If i = index Then
                Frames(i).Visible = True
            Else
                Frames(i).Visible = False
            End If
        Next
        '--disable buttons based on current frame visibility
        If index > 0 Then
            lblBackButton.Enabled = True
        Else
            lblBackButton.Enabled = False
        End If
        If index < Frames.Length - 1 Then
            lblNextButton.Enabled = True
        Else
            lblNextButton.Enabled = False
        End If
        ' Called after the button states are set, so FrameProc's own settings win.
        FrameProc(Frames(index).Name)
    End Sub

    Public Sub FrameProc(ByVal FrameName As String)
        Try
            'these are done at the beginning for the progress and finish frames
            '--but at the back for the other frames, so handle this here.
            lblNextButton.Text = "Next >"
            lblCancelButton.Text = "Cancel"
            '-------------------------------
            Select Case FrameName
                Case "pnlWelcome"
                    lblNextButton.Enabled = True
                Case "pnlProgress"
                    ' Both arrows stay disabled after this. The switch to the finish panel below
                    ' does not go through ChangeToFrame, so nothing enables them again.
                    lblNextButton.Enabled = False
                    lblBackButton.Enabled = False
                    FinishUnInstall()   '-------uninstall-------
                    'on finish, change to the finish panel
                    Frames(CurFrameIndx).Visible = False
                    CurFrameIndx += 1
                    lblCancelButton.Text = "OK"
                    Frames(CurFrameIndx).Visible = True
                Case "pnlFinish"
                    Me.Close()
            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "frmSetup.FrameProc")
        End Try
    End Sub

    Private Sub lblNextButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNextButton.EnabledChanged
    End Sub

    Private Sub lblBackButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBackButton.MouseEnter, lblNextButton.MouseEnter, lblCancelButton.MouseEnter
        ' Hover colour for the three button labels; MouseLeave restores CornflowerBlue.
        CType(sender, Label).ForeColor = Color.Red
    End Sub
    Private Sub lblBackButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBackButton.MouseLeave, lblNextButton.MouseLeave, lblCancelButton.MouseLeave
        CType(sender, Label).ForeColor = Color.CornflowerBlue
    End Sub
    Private Sub lblBackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBackButton.Click
        If CurFrameIndx > 0 Then
            CurFrameIndx -= 1
            ChangeToFrame(CurFrameIndx)
        End If
    End Sub
    Private Sub lblNextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNextButton.Click
        If CurFrameIndx < Frames.Length - 1 Then
            CurFrameIndx += 1
            ChangeToFrame(CurFrameIndx)
        End If
    End Sub
    Private Sub lblCancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCancelButton.Click
        ' On the finish panel this label reads OK and closes the form through FrameProc. On any
        ' other panel it closes the form, and End then stops the whole program.
        If Frames(CurFrameIndx).Name = "pnlFinish" Then
            FrameProc("pnlFinish")
        Else
            Me.Close()
            End
        End If
    End Sub

    Private Sub lblButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblNextButton.Paint, lblBackButton.Paint
        Dim l As Label = CType(sender, Label)
        ' Only disabled labels are repainted: gray text centred on black, drawn over the label's
        ' own painting.
        If l.Enabled = False Then
            Using format As New StringFormat(StringFormatFlags.NoClip)
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Center
                e.Graphics.Clear(Color.Black)
                e.Graphics.DrawString(l.Text, l.Font, Brushes.Gray, l.ClientRectangle, format)
            End Using
        End If
    End Sub

    Private Sub frmUninstall_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Only a left press within the top 20 pixels of the client area starts a window drag.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso e.Y < 20 Then
            LastMouseDown = e.Location
            MouseIsDownForDrag = True
        End If
    End Sub
    Private Sub frmUninstall_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        MouseIsDownForDrag = False
    End Sub
    Private Sub frmUninstall_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If MouseIsDownForDrag Then
            ' The form moves with the mouse, so the cursor's client position is measured against
            ' the original grab point each time. For example, grab at (50,10) and move to (53,12):
            ' the form shifts right 3 and down 2, and the cursor is back at (50,10) in client
            ' terms.
            Dim deltaX As Integer = e.X - LastMouseDown.X
            Dim deltaY As Integer = e.Y - LastMouseDown.Y
            Me.Left += deltaX
            Me.Top += deltaY
        End If
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKeepGlobalSettings.CheckedChanged

    End Sub

    Private Sub frmUninstall_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Runs once the form has closed, including when FrameProc closes it from the finish panel.
        DebugOutput("in frmUninstall_Closed")
        CloseAndRemoveMe()
    End Sub
End Class
