''' <summary>
''' The tray icon's menu while the program waits in standby: the instant-response settings
''' (standby on close, load at logon), saved as soon as they change, and Open or Exit.
''' </summary>
Public Class InstantResponseForm

    Private mLoading As Boolean

    ''' <summary>Opens beside the pointer (the tray icon), kept on the working area.</summary>
    Private Sub InstantResponseForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        mLoading = True
        chkStandby.Checked = gVars.UseStandbyMode
        chkPreload.Checked = gVars.UseStealthMode
        mLoading = False
        Dim Area As Rectangle = Screen.FromPoint(Cursor.Position).WorkingArea
        Me.Location = New Point(Math.Max(Area.Left, Math.Min(Cursor.Position.X, Area.Right - Me.Width)), _
                                Math.Max(Area.Top, Math.Min(Cursor.Position.Y - Me.Height, Area.Bottom - Me.Height)))
    End Sub

    Private Sub InstantResponseForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Me.Hide()
    End Sub

    Private Sub chkSettings_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStandby.CheckedChanged, chkPreload.CheckedChanged
        If mLoading Then Exit Sub
        gVars.UseStandbyMode = chkStandby.Checked
        gVars.UseStealthMode = chkPreload.Checked
        SaveInstantResponseSettings()
    End Sub

    Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Me.Hide()
        If gVars.InStandbyMode And Not RestoringFromStandby Then RestoreFLFromStandby()
    End Sub

    ''' <summary>Closing the main form while in standby ends the program.</summary>
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Hide()
        frmMain.Close()
    End Sub

End Class
