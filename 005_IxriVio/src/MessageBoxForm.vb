''' <summary>
''' A custom message dialog. Callers set Message and Buttons, then show the form. Each time it
''' becomes visible, VisibleChanged measures the caption and the message, picks an icon from the
''' style flags, sizes the client area around the label, places the matching buttons at the bottom
''' right, and centres the form vertically on the primary screen. Each button handler stores a
''' DialogResult and hides the form instead of closing it. Glass is applied on Load and again on
''' every activation after the first.
''' </summary>
Public Class MessageBoxForm
    ''' <summary>
    ''' Created on the first time the form is shown and kept for every later measurement.
    ''' </summary>
    Private g As Graphics
    Private mMessage As String
    ''' <summary>
    ''' Read only in VisibleChanged, so Buttons must be set before the form is shown to take effect.
    ''' </summary>
    Private mMsgBoxStyle As MsgBoxStyle
    ''' <summary>
    ''' Lets the first Activated event be skipped, because Load has already applied glass just
    ''' before it.
    ''' </summary>
    Private FirstActivate As Boolean = True


    ''' <summary>
    ''' Message
    ''' </summary>
    ''' <value>Input of type string that you want to display</value>
    Public WriteOnly Property Message() As String
        Set(ByVal Value As String)
            mMessage = Value
            ' The label text changes at once, but the label is only resized on the next show;
            ' mMessage keeps the text for measuring.
            lblMessage.Text = mMessage
        End Set
    End Property

    ''' <summary>
    ''' Buttons
    ''' </summary>
    ''' <value>MsgBoxStyle</value>
    Public WriteOnly Property Buttons() As MsgBoxStyle
        Set(ByVal Value As MsgBoxStyle)
            mMsgBoxStyle = Value
        End Set
    End Property

    Private Sub MessageBoxForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If FirstActivate Then
            FirstActivate = False
        Else
            Me.EnableGlass = gVars.UseWindowsGlassForForms
        End If
    End Sub

    Private Sub MessageBoxForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.EnableGlass = gVars.UseWindowsGlassForForms
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Each button sets DialogResult before hiding, so a caller waiting on the dialog reads the
        ' matching result.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Hide()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Visible Changed
    ''' </summary>
    Private Sub MessageBoxForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Dim nWidth As Integer, nHeight As Integer
        If Me.Visible Then
            If g Is Nothing Then g = Me.CreateGraphics

            'Width
            Dim screenBounds As Rectangle = Screen.PrimaryScreen.Bounds
            ' nHeight first caps the height used for measuring the message, e.g. a 1080 px screen
            ' gives 930; it is reused below as the icon's top.
            nHeight = screenBounds.Height - 150

            ' The font size is set before measuring so the measured size matches what the label
            ' will draw.
            lblMessage.Font = New Font(lblMessage.Font.FontFamily, 9)

            Dim s As SizeF
            s = g.MeasureString(Me.Text, Me.Font)

            ' The starting width fits the caption plus 55 px, e.g. a 120 px caption gives 175, so
            ' the title is not cut off.
            nWidth = s.Width + 55
            ' The message wraps at 400 px wide; the result sets the label size below.
            s = g.MeasureString(mMessage, lblMessage.Font, New SizeF(400, nHeight))

            'Top
            nHeight = 18

            ' Exclamation (48) contains the Critical bit (16), so it is tested first; otherwise an
            ' exclamation style would show the critical icon.
            If (mMsgBoxStyle And MsgBoxStyle.Exclamation) = MsgBoxStyle.Exclamation Then
                With pnlImage
                    .Left = 20
                    .Top = nHeight
                    .BackgroundImage = ImageList1.Images("Exclamation")
                    .Visible = True
                End With
                ' Only the Exclamation and Critical icons also beep.
                Console.Beep()
            ElseIf (mMsgBoxStyle And MsgBoxStyle.Critical) = MsgBoxStyle.Critical Then
                With pnlImage
                    .Left = 20
                    .Top = nHeight
                    .BackgroundImage = ImageList1.Images("Critical")
                    .Visible = True
                End With
                Console.Beep()
            ElseIf (mMsgBoxStyle And MsgBoxStyle.Information) = MsgBoxStyle.Information Then
                With pnlImage
                    .Left = 20
                    .Top = nHeight
                    .BackgroundImage = ImageList1.Images("Information")
                    .Visible = True
                End With
            ElseIf (mMsgBoxStyle And MsgBoxStyle.Question) = MsgBoxStyle.Question Then
                With pnlImage
                    .Left = 20
                    .Top = nHeight
                    .BackgroundImage = ImageList1.Images("Question")
                    .Visible = True
                End With
            End If
            With lblMessage
                ' With an icon, the label sits 12 px to the right of the panel; without one, it
                ' keeps its designer position and gets 2 px of extra width.
                If pnlImage.Visible Then
                    .Height = s.Height + 10
                    .Left = pnlImage.Left + pnlImage.Width + 12
                    .Width = s.Width
                Else
                    .Height = s.Height + 10
                    .Width = s.Width + 2
                End If
                .Top = 10
            End With

            ' The form widens when the label plus a 15 px right margin would not fit, e.g. Left 60
            ' and Width 300 need 375.
            If nWidth < lblMessage.Left + lblMessage.Width + 15 Then nWidth = lblMessage.Left + lblMessage.Width + 15

            ' The 40 px below the label leaves room for the button row.
            Me.ClientSize = New Size(nWidth, lblMessage.Top + lblMessage.Height + 40)
            ' YesNoCancel (3) contains the OkCancel bit (1), so it is tested first; any value And
            ' OkOnly (0) is 0, so the last branch catches every other style with a single OK
            ' button.
            If (mMsgBoxStyle And MsgBoxStyle.YesNoCancel) = MsgBoxStyle.YesNoCancel Then
                btnYes.Top = ClientSize.Height - btnYes.Height - 5
                btnNo.Top = btnYes.Top
                btnCancel.Top = btnYes.Top

                ' Buttons are laid out right to left from a 10 px right margin with 8 px gaps.
                btnCancel.Left = ClientSize.Width - btnCancel.Width - 10
                btnNo.Left = btnCancel.Left - btnCancel.Width - 8
                btnYes.Left = btnNo.Left - btnYes.Width - 8

                btnYes.Visible = True
                btnNo.Visible = True
                btnCancel.Visible = True
            ElseIf (mMsgBoxStyle And MsgBoxStyle.OkCancel) = MsgBoxStyle.OkCancel Then
                btnOK.Top = ClientSize.Height - btnOK.Height - 5
                btnCancel.Top = btnOK.Top

                btnCancel.Left = ClientSize.Width - btnCancel.Width - 10
                btnOK.Left = btnCancel.Left - btnOK.Width - 8

                btnOK.Visible = True
                btnCancel.Visible = True
            ElseIf (mMsgBoxStyle And MsgBoxStyle.YesNo) = MsgBoxStyle.YesNo Then
                btnYes.Top = ClientSize.Height - btnYes.Height - 5
                btnNo.Top = btnYes.Top

                btnNo.Left = ClientSize.Width - btnNo.Width - 10
                btnYes.Left = btnNo.Left - btnYes.Width - 8

                btnYes.Visible = True
                btnNo.Visible = True
            ElseIf (mMsgBoxStyle And MsgBoxStyle.OkOnly) = 0 Then
                btnOK.Top = ClientSize.Height - btnOK.Height - 5
                btnOK.Left = ClientSize.Width - btnOK.Width - 15
                btnOK.Visible = True
            End If

            screenBounds = Screen.PrimaryScreen.Bounds
            ' Only Top is set, so the form is centred vertically while its horizontal position
            ' stays as it was.
            Me.Top = (screenBounds.Height - Me.Height) / 2
        End If
    End Sub

    Private Sub PanelEx1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelEx1.Click

    End Sub
End Class
