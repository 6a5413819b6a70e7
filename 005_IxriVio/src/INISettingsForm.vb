''' <summary>
''' Lets the user view and change single settings in the INI file through FLUser. On load the combo
''' box is filled with the key names from the version-specific section. Picking a key, or pressing
''' Get, reads its value through GetValue. Set writes the new text and then reads it back to confirm
''' the write.
''' </summary>
Public Class INISettingsForm


    Private Sub txtINISetting_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.txtCurValue.Text = ""
        Me.txtNewValue.Text = ""
    End Sub

    Private Sub btnGetValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetValue.Click
        GetValue()
    End Sub

    ''' <summary>
    ''' Reads with an empty default, so a missing key and a key stored as empty both show "No value
    ''' found."
    ''' </summary>
    Private Sub GetValue()
        Me.txtNewValue.Text = ""
        If Me.cboSettings.Text <> "" Then
            Dim curValue As String = FLUser.ReadString(Me.cboSettings.Text, "")
            If curValue = "" Then
                Me.txtCurValue.Text = "No value found."
            Else
                Me.txtCurValue.Text = curValue
            End If
        Else
            MsgboxA("You must enter a setting name!")
        End If
    End Sub

    Private Sub btnSetValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetValue.Click
        If Me.cboSettings.Text <> "" Then
            ' After writing, the value is read back and compared with the text box; any difference
            ' is reported as a failed write, and both boxes keep their text.
            FLUser.WriteString(Me.cboSettings.Text, Me.txtNewValue.Text)
            Dim curValue As String = FLUser.ReadString(Me.cboSettings.Text, "")
            If Not curValue = Me.txtNewValue.Text Then
                MsgboxA("Value could not be written!")
            Else
                Me.txtNewValue.Text = ""
                Me.txtCurValue.Text = curValue
            End If
        Else
            MsgboxA("You must enter a setting name!")
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub INISettingsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.EnableGlass = gVars.UseWindowsGlassForForms
        Me.Icon = Module1.frmMain.Icon
        Label1.Text = "This dialog will allow you to retrieve and set GalriNex settings directly into the INI file being used."

        ' The section name is "GALRINEX" followed by the version's string form, so only keys under
        ' the running version's section are listed.
        Dim iniEntries() As AppSettings.INIEntry = FLUser.GetTotalIniEntriesInSection("GALRINEX" & gVars.Version.ToString())
        If iniEntries.Length > 0 Then
            Dim iniEntry As AppSettings.INIEntry
            For Each iniEntry In iniEntries
                Me.cboSettings.Items.Add(iniEntry.KeyName)
            Next
        End If
    End Sub

    Private Sub PanelEx1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelEx1.Click

    End Sub

    Private Sub cboSettings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSettings.SelectedIndexChanged
        ' Typed text that matches no list item leaves SelectedIndex at -1, so only picks from the
        ' list trigger a read.
        If Me.cboSettings.SelectedIndex > -1 Then
            GetValue()
        End If
    End Sub
End Class
