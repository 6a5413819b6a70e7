' Event handlers for the options dialog. They enable or disable dependent controls as check boxes
' and radio buttons change, edit the print stamp objects held as items of cboStampPosition,
' maintain the font and xref path lists, open sub-dialogs for the right-click menu and the user
' settings template, and rebuild the main window toolbars. Several handlers read mInFormLoad so
' that values filled in while the form loads do not count as user edits. Only user edits set
' mNotifyRedSymbolChanged and mNotifyLinkSymbolChanged. The nested types hold per-position stamp
' settings, a snapshot of live display settings that can be restored, and PCP file state.
Imports System.IO
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors.DateTimeAdv

Partial Public Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

#Region " Declares "



#Region " Structures "

    ''' <summary>
    ''' Settings for one stamp position. It is a class, so the object returned by
    ''' cboStampPosition.SelectedItem is the stored item itself, and the stamp handlers below change
    ''' it in place without writing it back.
    ''' </summary>
    Private Class PRINT_STAMP
        Public Position As Integer
        Public Transparent As Boolean
        Public FontName As String = ""
        Public FontStyle As Integer = 0
        Public OldFontStyle As String = ""
        Public FontSize As Integer
        Public MyFont As Font
        Public Text As String = ""
        ''' <summary>
        ''' A new stamp starts transparent with empty text, so ToString shows no "(Has Stamp)"
        ''' suffix until text is assigned.
        ''' </summary>
        Public Sub New(ByVal Location As Integer)
            Position = Location
            Transparent = True
        End Sub
        ''' <summary>
        ''' Gives the display text for the combo box. For example, an UpperRight stamp whose Text is
        ''' "DRAFT" shows as "Upper Right (Has Stamp)". A Position that matches none of the six
        ''' cases gives an empty name, plus the suffix if there is text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim PositionName As String = ""
            Select Case Position
                Case FLPrintPositionType.UpperLeft
                    PositionName = "Upper Left"
                Case FLPrintPositionType.UpperCenter
                    PositionName = "Upper Center"
                Case FLPrintPositionType.UpperRight
                    PositionName = "Upper Right"
                Case FLPrintPositionType.LowerLeft
                    PositionName = "Lower Left"
                Case FLPrintPositionType.LowerCenter
                    PositionName = "Lower Center"
                Case FLPrintPositionType.LowerRight
                    PositionName = "Lower Right"
            End Select
            If Text <> "" Then PositionName = PositionName & " (Has Stamp)"
            Return PositionName
        End Function
    End Class

    ''' <summary>
    ''' Takes a snapshot of the global background colour and the MDI tab setting when it is
    ''' constructed. RevertToPreviousSettings can then undo live changes made while the dialog is
    ''' open, so it must be created before those changes are applied.
    ''' </summary>
    Private Class DYNAMIC_SETTINGS
        Private mBackgroundColor As Color
        Private mUseNavPanel As Boolean
        Private mNavPnlIsFixed As Boolean
        Private mUseMDITabs As Boolean

        Public Sub New()
            mBackgroundColor = gVars.BGColor
            mUseMDITabs = FL_Wind_Collection.UseMDITabs
        End Sub

        ''' <summary>
        ''' Each setting is restored only if it differs from the snapshot, so SetFLBackgroundColor
        ''' and UpdateToolStatus run only when something actually changed.
        ''' </summary>
        Public Sub RevertToPreviousSettings()
            If Not mBackgroundColor.Equals(gVars.BGColor) Then
                gVars.BGColor = mBackgroundColor
                SetFLBackgroundColor()
            End If

            If FL_Wind_Collection.UseMDITabs <> mUseMDITabs Then
                FL_Wind_Collection.UseMDITabs = mUseMDITabs
                ' FL_Wind_Collection and gVars both hold the tab setting, so both are reset to
                ' keep them the same before the menu tools are refreshed.
                gVars.UseMDITabs = mUseMDITabs
                UpdateToolStatus(TOOL_GROUP.Menu)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' This is a Structure, so assigning it to another variable or passing it ByVal copies its
    ''' fields, and a change to the copy does not reach the original.
    ''' </summary>
    Private Structure PCP_SETTINGS
        Public UsePCP As Integer
        Public PcpFile As String
        Public TmpPcpFile As String
        Public TmpFileSaved As Boolean
        Public LastSelectedOption As DevComponents.DotNetBar.Controls.CheckBoxX
    End Structure

    ''' <summary>
    ''' Members start at 1, so the default value 0 of a Path_Type variable matches no named member.
    ''' </summary>
    Private Enum Path_Type As Byte
        PathOnly = 1
        PathAndFilename = 2
    End Enum
#End Region

#End Region

    ''' <summary>
    ''' The dialog works on TempContextMenu and copies its result back only on OK, so Cancel leaves
    ''' TempContextMenu unchanged. The form is disposed after the Try block, so it is disposed
    ''' whether or not an error was handled.
    ''' </summary>
    Private Sub btnConfigureRightClick_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConfigureRightClick.Click

        Dim frm As New RightClickForm

        Try
            frm.RightClickMenu = TempContextMenu
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                TempContextMenu = frm.RightClickMenu
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "btnConfigureRightClick_Click")
        End Try

        frm.Dispose()

    End Sub

    ''' <summary>
    ''' This handler and the next two form one three-way choice. Each acts only when its own box
    ''' becomes checked, because the handler for the box being checked sets the final enabled state
    ''' of cboRightClick and btnConfigureRightClick.
    ''' </summary>
    Private Sub chkRightClickNone_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRightClickNone.CheckedChanged

        Try
            If chkRightClickNone.Checked = True Then
                cboRightClick.Enabled = False
                btnConfigureRightClick.Enabled = False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "chkRightClickNone_CheckedChanged")
        End Try

    End Sub

    Private Sub chkRightClickCmd_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRightClickCmd.CheckedChanged

        Try
            If chkRightClickCmd.Checked = True Then
                cboRightClick.Enabled = True
                btnConfigureRightClick.Enabled = False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "chkRightClickCmd_CheckedChanged")
        End Try

    End Sub

    Private Sub chkRightClickMenu_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRightClickMenu.CheckedChanged

        Try
            If chkRightClickMenu.Checked = True Then
                cboRightClick.Enabled = False
                btnConfigureRightClick.Enabled = True
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "chkRightClickMenu_CheckedChanged")
        End Try

    End Sub

    ''' <summary>
    ''' One Leave handler is shared by all the path and symbol text boxes, so sender identifies
    ''' which box is being reformatted.
    ''' </summary>
    Private Sub txtPath_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtDefaultLinkSymbol.Leave, txtFontLibrary.Leave, _
                                       txtPCPFile.Leave, txtSmartGroups.Leave, txtDefaultRedSymbol.Leave, txtLinkFileFolder.Leave, _
                                       txtRedFileFolder.Leave, txtRedOptionsFolder.Leave

        Dim txt As TextBox
        txt = DirectCast(sender, TextBoxX)

        'Update the text to get proper case formatting.
        txt.Text = txt.Text

    End Sub

	''' <summary>
	''' Removing needs a selected row, so the remove button follows the selection. SelectedIndex is
	''' -1 when nothing is selected.
	''' </summary>
	Private Sub lstFontPath_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstFontPath.SelectedIndexChanged
		If lstFontPath.SelectedIndex > -1 Then
			btnRemoveFontPath.Enabled = True
		Else
			btnRemoveFontPath.Enabled = False
		End If
	End Sub

	''' <summary>
	''' The guard skips RemoveAt when nothing is selected, because RemoveAt would throw for index
	''' -1.
	''' </summary>
	Private Sub btnRemoveFontPath_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveFontPath.Click
		If lstFontPath.SelectedIndex > -1 Then
			lstFontPath.Items.RemoveAt(lstFontPath.SelectedIndex)
		End If
	End Sub

    ''' <summary>
    ''' Draws a one-pixel border just outside each list box on the panel. For example, a list at
    ''' Left 10 with Width 100 covers pixels 10 to 109, and the rectangle drawn from x 9 with width
    ''' 101 runs from 9 to 110, so it encloses the list on both sides. The pen is disposed only on
    ''' the normal path.
    ''' </summary>
    Private Sub pnlAccuracy_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlAccuracy.Paint
        Try
            Dim myPen As New Pen(gVars.FormColors.ListBoxBorder)

            'The region in the listbox where the drawn rectangle migh be is easy to refresh.
            e.Graphics.DrawRectangle(myPen, lstFontPath.Left - 1, lstFontPath.Top - 1, lstFontPath.Width + 1, lstFontPath.Height + 1)
            e.Graphics.DrawRectangle(myPen, mlstXref.Left - 1, mlstXref.Top - 1, mlstXref.Width + 1, mlstXref.Height + 1)
            myPen.Dispose()
        Catch ex As Exception
            HandleError(True, ex, "", "pnlAccuracy_Paint")
        End Try
    End Sub


    ''' <summary>
    ''' The same selection guard as btnRemoveFontPath_Click, applied to the xref list.
    ''' </summary>
    Private Sub btnRemoveXrefPath_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveXrefPath.Click
        If mlstXref.SelectedIndex > -1 Then
            mlstXref.Items.RemoveAt(mlstXref.SelectedIndex)
        End If
    End Sub

    Private Sub lstXrefPath_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstXrefPath.SelectedIndexChanged
        If mlstXref.SelectedIndex > -1 Then
            btnRemoveXrefPath.Enabled = True
        Else
            btnRemoveXrefPath.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When the feature is turned back on, the remove button is not simply enabled. It again
    ''' follows whether a font path is currently selected.
    ''' </summary>
    Private Sub chkUseCadFonts_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseCadFonts.CheckedChanged

        If chkUseCadFonts.Checked = True Then
            lstFontPath.Enabled = True
            btnCadFontPath.Enabled = True
            txtFontLibrary.Enabled = True
            btnDGNFontLibrary.Enabled = True
            If lstFontPath.SelectedIndex > -1 Then
                btnRemoveFontPath.Enabled = True
            Else
                btnRemoveFontPath.Enabled = False
            End If
        Else
            lstFontPath.Enabled = False
            btnRemoveFontPath.Enabled = False
            btnCadFontPath.Enabled = False
            txtFontLibrary.Enabled = False
            btnDGNFontLibrary.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' GetPathFor receives a key and the current text, and whatever it returns replaces the text
    ''' box contents.
    ''' </summary>
    Private Sub btnLayerConfigFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLayerConfigFolder.Click
        txtLayerConfigFolder.Text = GetPathFor("LayerConfigFolder", txtLayerConfigFolder.Text)
    End Sub

    ''' <summary>
    ''' The font name is written into whichever stamp position is currently selected. The check on
    ''' an empty combo avoids reading SelectedItem when no stamps have been loaded.
    ''' </summary>
    Private Sub txtStampFont_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStampFont.TextChanged
        Try
            If cboStampPosition.Items.Count = 0 Then Exit Sub
            Dim stamp As PRINT_STAMP = cboStampPosition.SelectedItem
            stamp.FontName = txtStampFont.Text
        Catch ex As Exception
            HandleError(True, ex, "", "txtStampFont_TextChanged")
        End Try
    End Sub

    ''' <summary>
    ''' This handler and rdoOpaque_CheckedChanged each act only on the button that becomes checked,
    ''' so one change of choice writes Transparent once rather than twice.
    ''' </summary>
    Private Sub rdoTransparent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoTransparent.CheckedChanged
        Try
            If cboStampPosition.Items.Count = 0 Then Exit Sub
            If rdoTransparent.Checked = True Then
                Dim stamp As PRINT_STAMP = cboStampPosition.SelectedItem
                stamp.Transparent = True
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "rdoTransparent_CheckedChanged")
        End Try
    End Sub

    Private Sub rdoOpaque_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoOpaque.CheckedChanged
        Try
            If cboStampPosition.Items.Count = 0 Then Exit Sub
            If rdoOpaque.Checked = True Then
                Dim stamp As PRINT_STAMP = cboStampPosition.SelectedItem
                stamp.Transparent = False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "rdoOpaque_CheckedChanged")
        End Try
    End Sub

	''' <summary>
	''' Stamp text is stored on Leave, not on every keystroke, so it is written once when focus
	''' moves away. This stored Text is what makes ToString add "(Has Stamp)".
	''' </summary>
	Private Sub txtStamp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStamp.Leave
		Try
            If cboStampPosition.Items.Count = 0 Then Exit Sub
            Dim stamp As PRINT_STAMP = cboStampPosition.SelectedItem
            stamp.Text = txtStamp.Text
        Catch ex As Exception
			HandleError(True, ex, "", "txtStamp_Leave")
		End Try
	End Sub


	Private Sub chkUseRedFileFolder_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseRedFileFolder.CheckedChanged
		If chkUseRedFileFolder.Checked Then
			txtRedFileFolder.Enabled = True
			btnRedFileFolder.Enabled = True
		Else
			txtRedFileFolder.Enabled = False
			btnRedFileFolder.Enabled = False
		End If
	End Sub

	Private Sub chkUseRedOptionsFolder_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseRedOptionsFolder.CheckedChanged
		If chkUseRedOptionsFolder.Checked Then
			txtRedOptionsFolder.Enabled = True
			btnRedOptionsFolder.Enabled = True
		Else
			txtRedOptionsFolder.Enabled = False
			btnRedOptionsFolder.Enabled = False
		End If
	End Sub

	Private Sub chkUseDefaultRedSymbol_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseDefaultRedSymbol.CheckedChanged
		If chkUseDefaultRedSymbol.Checked Then
			txtDefaultRedSymbol.Enabled = True
			btnDefaultRedSymbol.Enabled = True
		Else
			txtDefaultRedSymbol.Enabled = False
			btnDefaultRedSymbol.Enabled = False
		End If

		' Only a change made by the user marks the red symbol as changed. Setting the box while
		' the form loads leaves the flag alone.
		If Not mInFormLoad Then
			mNotifyRedSymbolChanged = True
		End If

	End Sub

	Private Sub chkUseLinkFileFolder_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseLinkFileFolder.CheckedChanged
		If chkUseLinkFileFolder.Checked Then
			txtLinkFileFolder.Enabled = True
			btnLinkFileFolder.Enabled = True
		Else
			txtLinkFileFolder.Enabled = False
			btnLinkFileFolder.Enabled = False
		End If
	End Sub

	Private Sub chkUseDefaultLinkSymbol_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseDefaultLinkSymbol.CheckedChanged
		If chkUseDefaultLinkSymbol.Checked Then
			txtDefaultLinkSymbol.Enabled = True
			btnDefaultLinkSymbol.Enabled = True
		Else
			txtDefaultLinkSymbol.Enabled = False
			btnDefaultLinkSymbol.Enabled = False
		End If

		If Not mInFormLoad Then
			mNotifyLinkSymbolChanged = True
		End If
	End Sub


	''' <summary>
	''' The existence check means a missing file is not treated as an error. If the delete fails, a
	''' message is shown, but the toolbars are still rebuilt.
	''' </summary>
	Private Sub btnRemoveToolbarSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveToolbarSettings.Click

		If System.IO.File.Exists(gVars.AppSettingsFolder & gVars.ToolBarDatFile) Then
            Try
                File.Delete(gVars.AppSettingsFolder & gVars.ToolBarDatFile)
            Catch ex As Exception
                MsgboxA("Could not remove the toolbar DAT file!", Nothing, MsgBoxStyle.OkOnly)
            End Try

		End If

		'That will delete the data file, now change the toolbar to update the settings file immediately
		RecreateToolbars()

	End Sub

	''' <summary>
	''' Items are removed from the last index down to 0, so each removal does not shift the
	''' positions of the items still to be removed. Any error stops the rebuild and is passed to
	''' HandleError.
	''' </summary>
	Private Sub RecreateToolbars()
		Dim i As Integer
		Try

            'Redline Toolbar
			For i = frmMain.RedlineBar.Items.Count - 1 To 0 Step -1
				frmMain.RedlineBar.Items.Remove(i)
			Next

			'Link Toolbar
			For i = frmMain.LinkBar.Items.Count - 1 To 0 Step -1
				frmMain.LinkBar.Items.Remove(i)
			Next

			'Function Toolbar
			For i = frmMain.FunctionBar.Items.Count - 1 To 0 Step -1
				frmMain.FunctionBar.Items.Remove(i)
			Next

			'Recreate the toolbars
			CreateRedlineToolbar()
			CreateLinkToolbar()
			CreateFunctionToolbar()
		Catch ex As Exception
			HandleError(True, ex, "", "RecreateToolbars")
		End Try
	End Sub


#Region " Button Funtions "

	''' <summary>
	''' The name of the selected tab is stored in gVars.LastOptionPanel. The guard skips both the
	''' focus call and the store when no panel is selected.
	''' </summary>
	Private Sub SuperTabControl1_SelectedTabChanged(ByVal sender As Object, ByVal e As SuperTabStripSelectedTabChangedEventArgs) Handles SuperTabControl1.SelectedTabChanged
		If SuperTabControl1.SelectedPanel Is Nothing = False Then
			SuperTabControl1.SelectedPanel.Focus()

			'Get the name of the selected tab and store it.
			gVars.LastOptionPanel = SuperTabControl1.SelectedTab.Name
		End If
	End Sub

	Private Sub SuperTabControlPanel2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SuperTabControlPanel2.Click

	End Sub

    ''' <summary>
    ''' Ignored while the form loads. Otherwise the three Files tab options are usable only while
    ''' the Files tab itself is enabled.
    ''' </summary>
    Private Sub chkUseFilesTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseFilesTab.CheckedChanged

        If mInFormLoad = False Then
            Try
                If chkUseFilesTab.Checked = True Then
                    chkSmartListOn.Enabled = True
                    chkPreserveCase.Enabled = True
                    chkExplorerSort.Enabled = True
                Else
                    chkSmartListOn.Enabled = False
                    chkPreserveCase.Enabled = False
                    chkExplorerSort.Enabled = False
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "chkUseFilesTab_CheckedChanged")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Ignored while the form loads. The smart groups path box, its label and the browse button
    ''' follow the Groups tab check box.
    ''' </summary>
    Private Sub chkUseGroupsTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseGroupsTab.CheckedChanged

        If mInFormLoad = False Then
            Try
                If chkUseGroupsTab.Checked = True Then
                    txtSmartGroups.Enabled = True
                    Label3.Enabled = True
                    btnSGBrowse.Enabled = True
                Else
                    txtSmartGroups.Enabled = False
                    Label3.Enabled = False
                    btnSGBrowse.Enabled = False
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "chkUseGroupsTab_CheckedChanged")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Typing in the default symbol boxes sets the matching notify flag, but only outside form
    ''' load, the same way the Use check boxes do.
    ''' </summary>
    Private Sub txtDefaultRedSymbol_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDefaultRedSymbol.TextChanged
        If mInFormLoad = False Then
            mNotifyRedSymbolChanged = True
        End If
    End Sub

    Private Sub txtDefaultLinkSymbol_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDefaultLinkSymbol.TextChanged
        If mInFormLoad = False Then
            mNotifyLinkSymbolChanged = True
        End If
    End Sub

    ''' <summary>
    ''' On enabling, if neither radio button is chosen, Edit Only is selected so that one option is
    ''' always set. Disabling keeps the current choice.
    ''' </summary>
    Private Sub chkUseRedlineEntitiesTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseRedlineEntitiesTab.CheckedChanged

        If chkUseRedlineEntitiesTab.Checked = True Then
            rdoRedEntUseRedOn.Enabled = True
            rdoRedEntUseEditOnly.Enabled = True
            If rdoRedEntUseRedOn.Checked = False And rdoRedEntUseEditOnly.Checked = False Then
                rdoRedEntUseEditOnly.Checked = True
            End If
        Else
            rdoRedEntUseRedOn.Enabled = False
            rdoRedEntUseEditOnly.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' The template path is the chosen folder plus fluser.ini, with a backslash added only when one
    ''' is missing. For example, both "C:\Temp" and "C:\Temp\" give "C:\Temp\fluser.ini". Nothing is
    ''' written when the dialog is not confirmed or the path is empty, and the message appears only
    ''' when WriteSettingsToFile returns True.
    ''' </summary>
    Private Sub btnCreateUserSettingsTemplate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreateUserSettingsTemplate.Click

        Dim myForm As New CreateUserSettingsTemplateForm
        Dim TemplateFile As String

        If myForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            If myForm.txtPath.Text <> "" Then

                'Save the choice we made for User Settings Folder
                If myForm.txtPath.Text.EndsWith("\") = False Then
                    TemplateFile = myForm.txtPath.Text & "\fluser.ini"
                Else
                    TemplateFile = myForm.txtPath.Text & "fluser.ini"
                End If

                If FLUser.WriteSettingsToFile(TemplateFile) Then
                    MsgboxA("Template was created.", Nothing, MsgBoxStyle.OkOnly)
                End If

            End If
        End If

        myForm.Close()
        myForm.Dispose()

    End Sub

    ''' <summary>
    ''' This follows the same pattern as chkUseCadFonts_CheckedChanged. On enabling, the remove
    ''' button again depends on whether an xref path is selected.
    ''' </summary>
    Private Sub chkDisplayXrefs_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDisplayXrefs.CheckedChanged
        If chkDisplayXrefs.Checked Then
            mlstXref.Enabled = True
            btnXrefPath.Enabled = True
            If mlstXref.SelectedIndex > -1 Then
                btnRemoveXrefPath.Enabled = True
            Else
                btnRemoveXrefPath.Enabled = False
            End If

        Else
            mlstXref.Enabled = False
            btnRemoveXrefPath.Enabled = False
            btnXrefPath.Enabled = False
        End If
    End Sub
#End Region

End Class
