''' <summary>
''' Windows form that shows its welcome text on first activation, lets the user choose whether
''' downloaded updates replace existing files, and starts the update. The two radio-button handlers
''' and the check button all write the shared ReplaceFiles flag, which PerformUpdate is called with
''' already set. Pressing Ctrl+Alt+D toggles the shared IsDebug flag.
''' </summary>
Public Class MainForm
    ''' <summary>
    ''' Activated fires each time the form regains focus, so this flag limits the text setup to the
    ''' first activation.
    ''' </summary>
    Private FirstActivate As Boolean = True


    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If FirstActivate Then
            FirstActivate = False
            Dim strExplain As String = ""
            lblHeader.Text = "Welcome to the " & vbCrLf & _
                             "Dordevel Software Priority Support Program."
            strExplain = "This program is provided for users who have purchased a Priority Maintenance Subscription." & vbCrLf & vbCrLf
            strExplain &= "When you press the ""Check for Updates"" button, this program will check for any new releases for this serial number "
            strExplain &= "and download them to the ""Updates"" folder under your GalriNex installation directory.  "
            strExplain &= "If the program is unable to automatically replace your files, you may manually replace these files whenever you choose."
            lblExplanation.Text = strExplain
            lblStatus.Text = ""
            Me.Text = "Dordevel Software Priority Support Program"
        End If
    End Sub

    Private Sub btnCheckForUpdates_Click(sender As Object, e As EventArgs) Handles btnCheckForUpdates.Click
        ' The flag is re-read from the radio button at click time, so the update uses the visible
        ' choice even if no CheckedChanged event has fired yet.
        ReplaceFiles = False
        If rdoReplace.Checked Then ReplaceFiles = True
        PerformUpdate()
        ' The status label is cleared only after PerformUpdate returns.
        lblStatus.Text = ""
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        CloseAndRemoveMe()
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.D
                ' D counts only with both Alt and Control held; a plain D or Ctrl+D is ignored.
                If e.Alt And e.Control Then
                    If IsDebug Then
                        IsDebug = False
                        MsgboxA("Debug Mode is off.", Nothing, MsgBoxStyle.OkOnly)
                    Else
                        IsDebug = True
                        MsgboxA("You are now in debug Mode.", Nothing, MsgBoxStyle.OkOnly)
                        DebugOutput("in Debug mode, Debug Version = " & DebugVersion)
                    End If
                End If
        End Select
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub rdoLeaveFiles_CheckedChanged(sender As Object, e As EventArgs) Handles rdoLeaveFiles.CheckedChanged
        ' Clearing this button sets ReplaceFiles to true, mirroring rdoReplace's handler, so both
        ' handlers agree when the selection moves between them.
        If rdoLeaveFiles.Checked Then
            ReplaceFiles = False
        Else
            ReplaceFiles = True
        End If
    End Sub

    Private Sub rdoReplace_CheckedChanged(sender As Object, e As EventArgs) Handles rdoReplace.CheckedChanged
        If rdoReplace.Checked Then
            ReplaceFiles = True
        Else
            ReplaceFiles = False
        End If
    End Sub
End Class
