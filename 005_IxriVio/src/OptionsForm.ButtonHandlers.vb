' Handles the options dialog's events: it keeps the window size within limits, lays out the bottom
' buttons, applies a few settings as soon as they change, fills path and file boxes from browse
' dialogs, edits the print stamp for each position, and switches between pen-table modes (no PCP,
' ACAD PCP, ACAD CTB, FL.PCP). Handlers check the flags mInFormLoad, mSwitchingPage and
' InGetSettings, so that filling controls from code doesn't apply settings or open dialogs.
' PCPsettings is shared by the pen-table handlers: LastSelectedOption records the radio to fall
' back to when a file dialog is cancelled, and TmpFileSaved marks a backup of FL.PCP made by
' FLPCPSettingsDialog. OK and Save both call SetOptions first and close only if it returns True.
' Cancel restores the FL.PCP backup and the earlier pen-table configuration, then reverts
' DynamicSettings.
#Region "Imports"
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.IO
Imports System.IO.Path
Imports FLCommonFilIO
Imports System.Drawing.Drawing2D
Imports PictureDBLibrary
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

#End Region

Partial Public Class OptionsForm
    Inherits OfficeForm

#Region "Form Events"

    'The form was resized:
    Private Sub OptionsForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Clamps the form to 300–800 px wide and 200–800 px high, so a drag to 900 x 150 ends at
        ' 800 x 200. Setting Width or Height here can raise Resize again, and that nested pass
        ' finds the size in range and only lays out the buttons.
        Try
            If Me.Width > 800 Then
                Me.Width = 800
            End If
            If Me.Height > 800 Then
                Me.Height = 800
            End If
            If Me.Width < 300 Then
                Me.Width = 300
            End If
            If Me.Height < 200 Then
                Me.Height = 200
            End If

            'Reposition the buttons.
            Dim ButtonsWidth As Integer

            ' ButtonsWidth leaves out the two 6 px gaps. With three 75 px buttons and a 400 px panel, OK
            ' goes at 155, Save at 236 and Cancel at 317. Cancel's right edge then sits at 392, 8
            ' px from the panel edge.
            ButtonsWidth = btnOK.Width + btnSave.Width + btnCancel.Width
            ' OK is placed first because Save and Cancel are positioned relative to it. Buttons
            ' are centred vertically, and CInt rounds half to even: with a 40 px panel and 23 px
            ' buttons, (40 - 23) / 2 = 8.5 gives a Top of 8.
            With btnOK
                .Left = pnlButtons.Width - ButtonsWidth - 20
                .Top = CInt((pnlButtons.Height - btnOK.Height) / 2)
            End With
            With btnSave
                ' Each button sits 6 px to the right of the previous one, which keeps the
                ' left-to-right order OK, Save, Cancel.
                .Left = btnOK.Left + btnOK.Width + 6
                .Top = btnOK.Top
            End With
            With btnCancel
                .Left = btnSave.Left + btnSave.Width + 6
                .Top = btnOK.Top
            End With
        Catch ex As Exception
            HandleError(True, ex, "", "OptionsDialog_Resize")
        End Try
    End Sub

    'Somoene selected a color from the background color dropdown:
    Private Sub cboBackgroundColor_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboBackgroundColor.SelectedValueChanged
        Dim theBox As ComboBoxEx
        Dim TheItem As BG_COLOR_ITEM
        Dim index As Integer

        ' While the form loads, filling the combo must not overwrite gVars.BGColor. Page switches
        ' are ignored too.
        If mInFormLoad = False Then
            If mSwitchingPage = True Then Exit Sub
            Try
                theBox = DirectCast(sender, ComboBoxEx)
                DebugOutput("cboBackgroundColor_SelectionChanged: " & theBox.SelectedIndex)

                ' A selected item that is not a BG_COLOR_ITEM makes DirectCast throw, and the
                ' Catch below reports it.
                TheItem = DirectCast(theBox.SelectedItem, BG_COLOR_ITEM)
                index = TheItem.ColorIndex
                ' An index of -1 leaves before SetFLBackgroundColor, so nothing is reapplied.
                If index = -1 Then Exit Sub

                ' For any ordinary entry the colour is taken directly from the item. The 'New
                ' Color' entry instead hands the combo box to SetColorFromDialog.
                Select Case index
                    Case 100    'This is the 'New Color' Item
                        SetColorFromDialog(theBox)
                    Case Else
                        gVars.BGColor = TheItem.Color
                End Select

                ' Runs after both branches, so the background is reapplied whether the colour came
                ' from the list or from the dialog.
                SetFLBackgroundColor()
            Catch ex As Exception
                HandleError(True, ex, "", "cboBackgroundColor_SelectedValueChanged")
            End Try
        End If
    End Sub

    Private Sub chkUseNavPanel_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseNavPanel.CheckedChanged
    End Sub

    Private Sub chkUseMDITabs_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseMDITabs.CheckedChanged
        Dim theBox As CheckBoxX

        ' The initial Checked assignment during load would otherwise push the loaded value
        ' straight back into the globals.
        If mInFormLoad = True Then Exit Sub
        Try
            theBox = DirectCast(sender, CheckBoxX)
            ' The choice takes effect at once, in both gVars and the window collection, without
            ' waiting for OK or Save. The menu tool group is then refreshed to match.
            gVars.UseMDITabs = theBox.Checked
            FL_Wind_Collection.UseMDITabs = theBox.Checked
            UpdateToolStatus(TOOL_GROUP.Menu)
        Catch ex As Exception
            HandleError(True, ex, "", "chkUseMDITabs_CheckedChanged")
        End Try
    End Sub

    Private Sub btnBGExeptions_Click(sender As Object, e As EventArgs) Handles btnBGExeptions.Click
        Dim extForm As BackgroundColorForm

        ' The form is created outside the Try, so only failures raised while it is shown reach
        ' HandleError.
        extForm = New BackgroundColorForm
        Try
            extForm.ShowDialog()
        Catch ex As Exception
            HandleError(True, ex, "", "btnBGExeptions_Click")
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' When SetOptions returns False the dialog stays open, so the user can correct the values.
        If SetOptions() = True Then
            Me.Close()
        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' SaveOptions runs only after SetOptions has succeeded, and the form closes only after
        ' both have run.
        If SetOptions() = True Then
            SaveOptions()
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            'First see if we saved the FL.PCP and if we did, restore it:
            If PCPsettings.TmpFileSaved Then
                If (PCPsettings.UsePCP = 2 Or PCPsettings.UsePCP = 3) And PCPsettings.PcpFile <> "" AndAlso File.Exists(PCPsettings.PcpFile) Then
                    File.Copy(PCPsettings.TmpPcpFile, PCPsettings.PcpFile, True)
                    File.Delete(PCPsettings.TmpPcpFile)
                End If
            End If
            ' Reapplies the mode and file from before the dialog opened, undoing the switch to
            ' mode 2 that FLPCPSettingsDialog makes.
            SetFLConfig(gChannel, CFGTYPE.USE_CTB_MODE, PCPsettings.UsePCP, PCPsettings.PcpFile)

            DynamicSettings.RevertToPreviousSettings()
        Catch ex As Exception
            HandleError(True, ex, "", "btnCancel_Click")
        Finally
            ' The form closes even when the restore or the revert throws.
            Me.Close()
        End Try
    End Sub

    Private Sub btnSGBrowse_Click(sender As Object, e As EventArgs) Handles btnSGBrowse.Click
        Dim baseDirDlg As FolderBrowserDialog

        Try
            baseDirDlg = New FolderBrowserDialog
            baseDirDlg.Description = "Select the path to your SmartGroups:"

            ' The dialog starts at the current folder only if that folder exists. Cancelling
            ' leaves the text box unchanged.
            If txtSmartGroups.Text <> "" AndAlso Directory.Exists(txtSmartGroups.Text) Then
                baseDirDlg.SelectedPath = txtSmartGroups.Text
            End If

            If baseDirDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtSmartGroups.Text = baseDirDlg.SelectedPath
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "btnSGBrowse_Click")
        End Try
    End Sub

    Private Sub chkStatusBarOn_CheckedChanged(sender As Object, e As EventArgs) Handles chkStatusBarOn.CheckedChanged
        ' The coordinates option can only be changed while the status bar is on.
        chkShowCoords.Enabled = chkStatusBarOn.Checked
    End Sub

    Private Sub slPickBox_Scroll(sender As Object, e As EventArgs) Handles slPickBox.ValueChanged
        ' Wired to ValueChanged, so the preview is redrawn on every value change, including
        ' changes made from code.
        DrawPickBox(slPickBox.Value)
    End Sub

    Private Sub rdoUserUnits_CheckedChanged(sender As Object, e As EventArgs) Handles rdoUserUnits.CheckedChanged
        Try
            ' The multiplier and its label are usable only when user units are chosen.
            If rdoUserUnits.Checked = True Then
                txtMultiplier.Enabled = True
                Label18.Enabled = True
            Else
                txtMultiplier.Enabled = False
                Label18.Enabled = False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "rdoUserUnits_CheckedChanged")
        End Try
    End Sub

    Private Sub btnCadFontPath_Click(sender As Object, e As EventArgs) Handles btnCadFontPath.Click
        Dim fPath As String
        Dim FP_Exists As Boolean

        Try
            FP_Exists = False
            ' An empty result from GetPathFor is treated as nothing chosen, and the list is left
            ' alone.
            fPath = GetPathFor("CadFontPath", "")
            If fPath <> "" Then
                ' Duplicates are found case-insensitively, so "C:\Fonts" and "c:\fonts" count as
                ' the same path and the second is not added. Any list item that is not a String
                ' makes DirectCast throw, and the Catch reports it.
                For ndx As Integer = 0 To lstFontPath.Items.Count - 1
                    If UCase(DirectCast(lstFontPath.Items(ndx), String)) = UCase(fPath) Then
                        FP_Exists = True
                        Exit For
                    End If
                Next
                If FP_Exists = False Then lstFontPath.Items.Add(fPath)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "btnCadFontPath_Click")
        End Try
    End Sub

    Private Sub btnDGNFontLibrary_Click(sender As Object, e As EventArgs) Handles btnDGNFontLibrary.Click
        Dim frmDlg As OpenFileDialog

        Try
            frmDlg = New OpenFileDialog
            frmDlg.Title = "Select a DGN Font Library:"
            frmDlg.Filter = "All Files (*.*)|*.*"

            If txtFontLibrary.Text <> "" AndAlso Directory.Exists(txtFontLibrary.Text) Then
                frmDlg.InitialDirectory = txtFontLibrary.Text
            End If

            If frmDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtFontLibrary.Text = frmDlg.FileName
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "btnDGNFontLibrary_Click")
        End Try
    End Sub

    Private Sub btnXrefPath_Click(sender As Object, e As EventArgs) Handles btnXrefPath.Click
        Dim fPath As String
        Dim XF_Exists As Boolean

        Try
            XF_Exists = False
            ' Works like the font-path handler: a non-empty path is added to the xref list only
            ' when no case-insensitive match is already in it.
            fPath = GetPathFor("XrefPath", "")
            If fPath <> "" Then
                For ndx As Integer = 0 To mlstXref.Items.Count - 1
                    If UCase(DirectCast(mlstXref.Items(ndx), String)) = UCase(fPath) Then
                        XF_Exists = True
                        Exit For
                    End If
                Next
                If XF_Exists = False Then mlstXref.Items.Add(fPath)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "btnXrefPath_Click")
        End Try
    End Sub

    Private Sub btnFLPCPSettings_Click(sender As Object, e As EventArgs) Handles btnFLPCPSettings.Click
        ' Backs up FL.PCP if needed and switches the configuration to FL mode with the path in the
        ' text box.
        FLPCPSettingsDialog()
    End Sub

    'The user wants to paste an option into the stamp box:
    Private Sub btnSV_Click(sender As Object, e As EventArgs) Handles btnSV_Date.Click, btnSV_Time.Click, btnSV_Path.Click, btnSV_FileName.Click, btnSV_FLuser.Click, btnSV_WinUser.Click, btnSV_Return.Click
        Dim mnuItem As ButtonItem
        Dim sToPaste As String = ""

        ' The button's Name selects the token to insert. An unrecognised name appends an empty
        ' string, which changes nothing.
        mnuItem = DirectCast(sender, ButtonItem)
        Select Case mnuItem.Name
            Case "btnSV_Date"
                sToPaste = "[Date]"
            Case "btnSV_Time"
                sToPaste = "[Time]"
            Case "btnSV_Path"
                sToPaste = "[Path]"
            Case "btnSV_FileName"
                sToPaste = "[Filename]"
            Case "btnSV_FLuser"
                sToPaste = "[FLUserName]"
            Case "btnSV_WinUser"
                sToPaste = "[WinUserName]"
            Case "btnSV_Return"
                sToPaste = "[Return]"
        End Select
        ' AppendText always adds at the end of the text, whatever the caret position, so clicking
        ' Date then Time gives "...[Date][Time]".
        txtStamp.AppendText(sToPaste)
    End Sub

    'Assign the appropriate stamp information to the text box data when the dropdown changes.
    Private Sub cboStampPosition_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboStampPosition.SelectedIndexChanged
        Dim stamp As PRINT_STAMP
        Dim item As Object

        Try
            ' Tag holds the stamp that was shown before this change. The text box values are
            ' written into it before the new stamp is loaded, because loading overwrites those
            ' boxes. On the first selection Tag is Nothing, and nothing is written back.
            If cboStampPosition.Tag IsNot Nothing Then
                stamp = DirectCast(cboStampPosition.Tag, PRINT_STAMP)
                stamp.Text = txtStamp.Text
                stamp.FontName = txtStampFont.Text
                stamp.Transparent = rdoTransparent.Checked
            End If

            If cboStampPosition.SelectedItem IsNot Nothing Then
                item = cboStampPosition.SelectedItem

                stamp = DirectCast(item, PRINT_STAMP)
                txtStamp.Text = stamp.Text
                txtStampFont.Text = stamp.FontName
                rdoTransparent.Checked = stamp.Transparent
                ' Both radio buttons are set explicitly, so Opaque always shows the opposite of
                ' Transparent.
                If rdoTransparent.Checked Then
                    rdoOpaque.Checked = False
                Else
                    rdoOpaque.Checked = True
                End If

                ' Records the stamp now shown, so the next position change writes the edits back
                ' into it.
                cboStampPosition.Tag = stamp
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "cboStampPosition_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub btnStampFont_Click(sender As Object, e As EventArgs) Handles btnStampFont.Click
        Dim fontBox As FontSelectionForm
        Dim stamp As PRINT_STAMP

        Try
            fontBox = New FontSelectionForm
            ' The font applies to the stamp selected in the position dropdown.
            stamp = DirectCast(cboStampPosition.SelectedItem, PRINT_STAMP)

            'If we already have a font assigned then use it as the Initial font when showing the FontDialogBox
            If stamp.MyFont IsNot Nothing Then
                fontBox.SelectedFont = stamp.MyFont
            End If

            If fontBox.ShowDialog = DialogResult.OK Then
                ' Only MyFont stores the full font. The text box shows just the family name,
                ' without size or style.
                stamp.MyFont = fontBox.SelectedFont
                txtStampFont.Text = fontBox.SelectedFont.FontFamily.Name
            End If
            fontBox.Close()
        Catch ex As Exception
            HandleError(True, ex, "", "btnStampFont_Click")
        End Try
    End Sub

    Private Sub rdoACADCTB_CheckedChanged(sender As Object, e As EventArgs) Handles rdoACADCTB.CheckedChanged
        Try
            ' CTB mode hides the pen-width input, enables the file box and its browse button, and
            ' disables the FL.PCP settings button.
            If rdoACADCTB.Checked = True Then
                Label34.Enabled = False
                Label35.Enabled = False
                txtPenWidth.Enabled = False
                txtPCPFile.Enabled = True
                btnPCPFile.Enabled = True
                btnFLPCPSettings.Enabled = False

                ' While settings are being loaded from code, the handler only updates the controls
                ' and opens no file dialog.
                If InGetSettings = True Then Exit Sub

                ' The user is prompted only when the box is empty or holds a .pcp path. A path
                ' that is already a .ctb is kept as it is.
                If txtPCPFile.Text = "" Or LCase(GetExtension(txtPCPFile.Text)) = ".pcp" Then
                    'Select an ACAD CTB File:
                    Dim fileForm As OpenFileDialog

                    fileForm = New OpenFileDialog
                    fileForm.Title = "Select an ACAD CTB file:"
                    fileForm.Filter = "AutoCAD CTB File (*.ctb)|*.ctb"

                    If fileForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        txtPCPFile.Text = fileForm.FileName
                        PCPsettings.LastSelectedOption = rdoACADCTB
                    Else
                        ' Cancelling re-checks the previously chosen option, so the radio
                        ' selection reverts instead of leaving CTB chosen without a file.
                        PCPsettings.LastSelectedOption.Checked = True
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "rdoACADPCP_CheckedChanged")
        End Try
    End Sub

    Private Sub rdoFLPCP_CheckedChanged(sender As Object, e As EventArgs) Handles rdoFLPCP.CheckedChanged
        Try
            If rdoFLPCP.Checked = True Then
                Label34.Enabled = False
                Label35.Enabled = False
                txtPenWidth.Enabled = False
                txtPCPFile.Enabled = True
                btnPCPFile.Enabled = True
                btnFLPCPSettings.Enabled = True

                If InGetSettings = True Then Exit Sub

                ' No prompt appears when the box already names an existing file called fl.pcp in
                ' any case, such as an existing "D:\Plot\FL.PCP". In that case only the option is
                ' recorded. An empty box, a missing file or any other file name opens the folder
                ' dialog.
                If txtPCPFile.Text = "" Or File.Exists(txtPCPFile.Text) = False Or LCase(GetExtension(txtPCPFile.Text)) = ".ctb" Or LCase(GetFileName(txtPCPFile.Text)) <> "fl.pcp" Then
                    'Select a Folder that contains a FL.PCP or where you can put one.
                    Dim fileForm As FolderBrowserDialog

                    fileForm = New FolderBrowserDialog
                    fileForm.Description = "Select a Folder that contains an FL.PCP or where you would like to create one:"

                    If fileForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' The separator is added only when needed: "C:\" gives "C:\FL.PCP" and
                        ' "D:\Plot" gives "D:\Plot\FL.PCP".
                        If fileForm.SelectedPath.EndsWith("\") Then
                            txtPCPFile.Text = fileForm.SelectedPath & "FL.PCP"
                        Else
                            txtPCPFile.Text = fileForm.SelectedPath & "\FL.PCP"
                        End If
                        ' The backup and mode switch in FLPCPSettingsDialog happen before this
                        ' option is recorded as the fallback.
                        FLPCPSettingsDialog()
                        PCPsettings.LastSelectedOption = rdoFLPCP
                    Else
                        PCPsettings.LastSelectedOption.Checked = True
                    End If
                Else
                    PCPsettings.LastSelectedOption = rdoFLPCP
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "rdoFLPCP_CheckedChanged")
        End Try
    End Sub

    Private Sub FLPCPSettingsDialog()
        Try
            ' An empty box falls back to the app settings folder. The name is concatenated with no
            ' separator, so AppSettingsFolder must already end with one.
            If txtPCPFile.Text = "" Then
                txtPCPFile.Text = gVars.AppSettingsFolder & "FL.PCP"
            End If

            ' At most one backup is made per dialog session. Once TmpFileSaved is True, later
            ' calls keep the first backup, so Cancel restores the file as it was before any FL.PCP
            ' edits. A backup is taken only when the stored mode is 2 and the stored file,
            ' compared case-insensitively, is the one in the box and exists.
            If PCPsettings.TmpFileSaved = False Then
                'Back up the FL.PCP So we can restore if needed:
                If (PCPsettings.UsePCP = 2 And UCase(PCPsettings.PcpFile) = UCase(txtPCPFile.Text)) AndAlso File.Exists(PCPsettings.PcpFile) Then
                    ' File.Copy without the overwrite flag throws if TmpPcpFile already exists.
                    ' The Catch then reports it, and TmpFileSaved stays False.
                    File.Copy(txtPCPFile.Text, PCPsettings.TmpPcpFile)
                    PCPsettings.TmpFileSaved = True
                End If
            End If

            ' From here on the configuration points at the box's file in mode 2. btnCancel_Click
            ' reapplies the original values.
            SetFLConfig(gChannel, CFGTYPE.USE_CTB_MODE, 2, txtPCPFile.Text)  'We set to FL use.
            SetFLConfig(gChannel, 36, 0, "")
        Catch ex As Exception
            HandleError(True, ex, "", "FLPCPSettingsDialog")
        End Try
    End Sub

    Private Sub rdoNoPCP_CheckedChanged(sender As Object, e As EventArgs) Handles rdoNoPCP.CheckedChanged
        Try
            ' This mode needs no file, so it is recorded as the fallback option straight away, and
            ' no InGetSettings check is needed.
            If rdoNoPCP.Checked = True Then
                Label34.Enabled = True
                Label35.Enabled = True
                txtPenWidth.Enabled = True
                txtPCPFile.Enabled = False
                btnPCPFile.Enabled = False
                btnFLPCPSettings.Enabled = False
                PCPsettings.LastSelectedOption = rdoNoPCP
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "rdoNoPCP_CheckedChanged")
        End Try
    End Sub

    Private Sub rdoACADPCP_CheckedChanged(sender As Object, e As EventArgs) Handles rdoACADPCP.CheckedChanged
        Try
            If rdoACADPCP.Checked = True Then
                Label34.Enabled = False
                Label35.Enabled = False
                txtPenWidth.Enabled = False
                txtPCPFile.Enabled = True
                btnPCPFile.Enabled = True
                btnFLPCPSettings.Enabled = False

                If InGetSettings = True Then Exit Sub

                ' The user is prompted when the box is empty or holds an FL.PCP path. An FL.PCP
                ' picked in the dialog is refused with a message, and the previous option is
                ' re-checked.
                If txtPCPFile.Text = "" Or LCase(GetFileName(txtPCPFile.Text)) = "fl.pcp" Then
                    'Select an ACAD PCP File:
                    Dim fileForm As OpenFileDialog

                    fileForm = New OpenFileDialog
                    fileForm.Title = "Select an ACAD PCP file:"
                    fileForm.Filter = "AutoCAD PCP File (*.pcp)|*.pcp"

                    If fileForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If LCase(GetFileName(fileForm.FileName)) = "fl.pcp" Then
                            MsgboxA("You cannot select an FL.PCP file for use as an ACAD PCP.", Nothing, MsgBoxStyle.OkOnly)
                            PCPsettings.LastSelectedOption.Checked = True
                        Else
                            txtPCPFile.Text = fileForm.FileName
                            PCPsettings.LastSelectedOption = rdoACADPCP
                        End If
                    Else
                        PCPsettings.LastSelectedOption.Checked = True
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "rdoACADPCP_CheckedChanged")
        End Try
    End Sub

    ''' <summary>
    ''' What is browsed depends on the radio button that is checked. The ACAD PCP branch refuses
    ''' fl.pcp and .ctb files, and the FL branch builds the FL.PCP path and calls
    ''' FLPCPSettingsDialog. None of the branches changes LastSelectedOption.
    ''' </summary>
    Private Sub btnPCPFile_Click(sender As Object, e As EventArgs) Handles btnPCPFile.Click
        Try
            Dim fileForm As OpenFileDialog

            fileForm = New OpenFileDialog
            If rdoACADPCP.Checked = True Then
                fileForm.Title = "Select an ACAD PCP file:"
                fileForm.Filter = "AutoCAD PCP File (*.pcp)|*.pcp"

                If txtPCPFile.Text <> "" Then
                    ' The dialog starts in the folder of the current entry.
                    fileForm.InitialDirectory = Path.GetDirectoryName(txtPCPFile.Text)
                End If

                If fileForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If LCase(GetFileName(fileForm.FileName)) = "fl.pcp" Then
                        MsgboxA("You cannot select an FL.PCP file for use as an ACAD PCP.", Nothing, MsgBoxStyle.OkOnly)
                    Else
                        If LCase(GetExtension(fileForm.FileName)) = ".ctb" Then
                            MsgboxA("You cannot select a CTB file for use as an ACAD PCP.", Nothing, MsgBoxStyle.OkOnly)
                        Else
                            txtPCPFile.Text = fileForm.FileName
                        End If
                    End If
                End If
            ElseIf rdoFLPCP.Checked = True Then
                Dim folderForm As FolderBrowserDialog

                folderForm = New FolderBrowserDialog
                If txtPCPFile.Text <> "" Then
                    ' The folder dialog is seeded from the current file's folder. The chosen
                    ' folder then gets FL.PCP appended, with the same separator handling as
                    ' rdoFLPCP_CheckedChanged.
                    folderForm.SelectedPath = Path.GetDirectoryName(txtPCPFile.Text)
                End If
                folderForm.Description = "Select a Folder that contains an FL.PCP or where you would like to create one:"

                If folderForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If folderForm.SelectedPath.EndsWith("\") Then
                        txtPCPFile.Text = folderForm.SelectedPath & "FL.PCP"
                    Else
                        txtPCPFile.Text = folderForm.SelectedPath & "\FL.PCP"
                    End If
                    FLPCPSettingsDialog()
                End If
            Else    'ACAD CTB
                ' Reached whenever neither PCP option is checked. While No PCP is selected this
                ' button is disabled by rdoNoPCP_CheckedChanged, so in practice this branch means
                ' CTB.
                fileForm.Title = "Select an ACAD CTB file:"
                fileForm.Filter = "AutoCAD CTB File (*.ctb)|*.ctb"

                If txtPCPFile.Text <> "" Then
                    fileForm.InitialDirectory = Path.GetDirectoryName(txtPCPFile.Text)
                End If

                If fileForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    txtPCPFile.Text = fileForm.FileName
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "btnPCPFile_Click")
        End Try
    End Sub

    Private Sub btnRedFileFolder_Click(sender As Object, e As EventArgs) Handles btnRedFileFolder.Click
        ' The current text is passed to GetPathFor, and its result replaces the box text without
        ' the empty-result check used by the font and xref handlers.
        txtRedFileFolder.Text = GetPathFor("RedFilePath", txtRedFileFolder.Text)
    End Sub

    Private Sub btnRedOptionsFolder_Click(sender As Object, e As EventArgs) Handles btnRedOptionsFolder.Click
        txtRedOptionsFolder.Text = GetPathFor("RedOptionsPath", txtRedOptionsFolder.Text)
    End Sub

    Private Sub btnDefaultRedSymbol_Click(sender As Object, e As EventArgs) Handles btnDefaultRedSymbol.Click
        ' Same pattern as the path buttons, but GetFileFor picks a file rather than a folder.
        txtDefaultRedSymbol.Text = GetFileFor("RedSymbolPath", txtDefaultRedSymbol.Text)
    End Sub

    Private Sub btnLinkFileFolder_Click(sender As Object, e As EventArgs) Handles btnLinkFileFolder.Click
        txtLinkFileFolder.Text = GetPathFor("LinkFilePath", txtLinkFileFolder.Text)
    End Sub

    Private Sub btnDefaultLinkSymbol_Click(sender As Object, e As EventArgs) Handles btnDefaultLinkSymbol.Click
        txtDefaultLinkSymbol.Text = GetFileFor("LinkSymbolPath", txtDefaultLinkSymbol.Text)
    End Sub

#End Region

End Class
