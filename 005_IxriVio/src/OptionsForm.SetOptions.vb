' Saves the options dialog by reading its controls, checking the entries that need it, and writing
' each setting to one of several places. Engine settings go through SetFLConfig, SendFLCommand and
' TogglePrintText on gChannel. Per-user values are stored through FLUser, shared flags go into
' gVars, and live objects are updated directly: StatusBar, DirPanel, GroupsObj, SymbolObj,
' RightClickContextObj and frmMain's style manager. SetOptions is the single entry point and runs
' top to bottom in a fixed order. At the first failed check it shows a message and returns False,
' and anything already written before that check stays written. Any exception, including one from
' turning non-numeric text into an Integer, is logged through HandleError and also gives False.
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports DevComponents.DotNetBar
Imports System.IO
Imports Quadavio.FLCore
Imports FLSymbolControl
Imports RedlineEntityControl
Imports System.Convert
Imports Ionic.Zip

Partial Public Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "Save Settings"
    ''' <summary>
    ''' Returns True only when every check passes and every step runs without an exception.
    ''' Returning False does not undo settings that were already sent, because the steps write as
    ''' they go rather than collecting values first.
    ''' </summary>
    Private Function SetOptions() As Boolean
        Dim i As Integer
        Dim LoopString As String
        Dim TempString As String
        Dim stamp As PRINT_STAMP
        Dim MeasureState As Integer

        ' Sets the result to True first, so the only ways to get False are the explicit early
        ' exits and the Catch block.
        SetOptions = True

        Try

            DebugOutput("in SetOptions")

            ' Checkbox options are sent as 1 for checked and 0 for unchecked, so each one is
            ' always written whichever way it is set.
            If chkUseImageBackgroundColor.Checked Then
                SetFLConfig(gChannel, CFGTYPE.USE_BACKGROUND_IMAGE_COLOR, 1)
            Else
                SetFLConfig(gChannel, CFGTYPE.USE_BACKGROUND_IMAGE_COLOR, 0)
            End If

            ' get stamp from combobox
            If cboStampPosition.SelectedItem IsNot Nothing Then
                ' Takes the stamp entry chosen in the combobox. Its text, font name and
                ' transparency are replaced only when the stamp text box is not empty; with empty
                ' text the entry keeps its earlier values.
                stamp = cboStampPosition.SelectedItem
                If txtStamp.Text <> "" Then
                    stamp.Text = txtStamp.Text
                    stamp.FontName = txtStampFont.Text
                    stamp.Transparent = rdoTransparent.Checked
                End If
            End If


            ' Stores whether the engine should ask about missing files.
            If chkPromptForMissingFiles.Checked Then
                SetFLConfig(gChannel, CFGTYPE.VERIFY_FILES, 1)
            Else
                SetFLConfig(gChannel, CFGTYPE.VERIFY_FILES, 0)
            End If


            ' The tile size is sent only when the box is filled in. Assigning the text to an
            ' Integer throws on non-numeric input such as "abc", and the Catch block then ends the
            ' save with False.
            If txtMaxTileSize.Text <> "" Then
                Dim MaxTileSize As Integer = txtMaxTileSize.Text
                SetFLConfig(gChannel, CFGTYPE.MAX_TILE_SIZE, MaxTileSize)
            End If

            ' pen width and PCP file settings
            If rdoNoPCP.Checked Then
                ' In the no-PCP branch the PCP mode is reset to 0 and the file name is cleared, so
                ' the combined call after this If sends 0 with an empty path.
                PCPsettings.UsePCP = 0
                PCPsettings.PcpFile = ""
                ' Val reads only the leading number in the text, so "0.5mm" becomes 0.5 and text
                ' with no leading number becomes 0.
                Dim penWidth As Double = Val(txtPenWidth.Text)
                ' 0 stays allowed: it is what GetOptions shows when no width is set.
                If penWidth < 0 Or penWidth > 1 Then
                    MsgboxA("The pen width must be between .001 and 1!", Nothing, MsgBoxStyle.OkOnly)
                    SetOptions = False
                    Exit Function
                End If
                ' Scales the width to thousandths for the engine. For example, 0.35 becomes 350,
                ' and 0.0004 becomes 0.4, which CInt rounds to 0.
                penWidth = penWidth * 1000
                SetFLConfig(gChannel, CFGTYPE.DEFAULT_PEN_WIDTH, CInt(penWidth))
            Else
                ' A PCP/CTB path is checked only when one is entered; an empty path is accepted
                ' and stored as it is.
                If txtPCPFile.Text <> "" Then
                    If Not VerifyPath(txtPCPFile.Text, Path_Type.PathAndFilename) Then
                        MsgBox("Your entry for the PCP/CTB Path does not exist!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                        SetOptions = False
                        Exit Function
                    End If
                End If
                PCPsettings.PcpFile = txtPCPFile.Text
                ' The modes are 1 for the first PCP choice, 2 for the second and 3 for CTB. A file
                ' whose extension is .ctb in any letter case forces mode 3. For example,
                ' "plot.CTB" becomes ".ctb" after LCase, so mode 3 is used even when a PCP option
                ' is selected. If none of the three radio buttons is checked, UsePCP keeps its
                ' previous value.
                If rdoACADPCP.Checked Then
                    PCPsettings.UsePCP = 1
                    If LCase(Path.GetExtension(PCPsettings.PcpFile)) = ".ctb" Then
                        PCPsettings.UsePCP = 3
                    End If
                ElseIf rdoFLPCP.Checked Then
                    PCPsettings.UsePCP = 2
                    If LCase(Path.GetExtension(PCPsettings.PcpFile)) = ".ctb" Then
                        PCPsettings.UsePCP = 3
                    End If
                ElseIf rdoACADCTB.Checked Then
                    PCPsettings.UsePCP = 3
                    ' With CTB chosen, only a .pcp extension is refused; a file with any other
                    ' extension is still stored.
                    If LCase(Path.GetExtension(PCPsettings.PcpFile)) = ".pcp" Then
                        MsgBox("You cannot use a PCP file when electing to use a CTB!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                        SetOptions = False
                        Exit Function
                    End If
                End If
            End If

            ' Sends both the mode and the file in one call after either branch, so the engine
            ' receives them as a pair.
            SetFLConfig(gChannel, CFGTYPE.USE_CTB_MODE, PCPsettings.UsePCP, PCPsettings.PcpFile)

            DebugOutput("SetOptions: after pen width settings")


            ' save multi email text
            FLUser.WriteString("MailTo", txtTo.Text)
            FLUser.WriteString("MailCc", txtCC.Text)
            FLUser.WriteString("MailSubj", txtSubject.Text)
            ' The note can span several lines, so its line breaks are passed through EncodeReturns
            ' before the note is stored as a single string.
            FLUser.WriteString("MailNote", EncodeReturns(txtNote.Text))

            If chkVerifyPaths.Checked Then
                FLUser.WriteString("ValidateDirectories", "1")
            Else
                FLUser.WriteString("ValidateDirectories", "0")
            End If

            ' These two gVars flags are set here, and SaveInstantResponseSettings runs right after
            ' them.
            gVars.UseStandbyMode = chkStandyEnabled.Checked
            gVars.UseStealthMode = chkAutoRunEnabled.Checked
            SaveInstantResponseSettings()

            DebugOutput("SetOptions: after SaveInstantResponseSettings")


            ' set layout tabs
            If chkUseLayoutTabs.Checked <> CBool(-1 * GetFLStatus(gChannel, STATUSTYPE.LAYOUT_TABS_ON)) Then
                If chkUseLayoutTabs.Checked Then
                    SendFLCommand(gChannel, CMND.LAYOUT_TABS_ON)
                Else
                    SendFLCommand(gChannel, CMND.LAYOUT_TABS_OFF)
                End If
            End If

            ' The gas gauge uses the same compare-then-toggle pattern.
            If chkUseGasGauge.Checked <> CBool(-1 * GetFLStatus(gChannel, STATUSTYPE.GASGAUGE_ON)) Then
                If chkUseGasGauge.Checked Then
                    SendFLCommand(gChannel, CMND.GASGAUGE_ON)
                Else
                    SendFLCommand(gChannel, CMND.GASGAUGE_OFF)
                End If
            End If

            ' set scrollbars
            If chkUseScrollBars.Checked <> CBool(-1 * GetFLStatus(gChannel, STATUSTYPE.SCROLLBARS_ON)) Then
                If chkUseScrollBars.Checked Then
                    SendFLCommand(gChannel, CMND.SCROLLBARS_ON)
                Else
                    SendFLCommand(gChannel, CMND.SCROLLBARS_OFF)
                End If
            End If

            ' set dynamic pan
            If chkUseDynamicPan.Checked Then
                SetFLConfig(gChannel, CFGTYPE.USE_DYNAMIC_PAN, 1)
            Else
                SetFLConfig(gChannel, CFGTYPE.USE_DYNAMIC_PAN, 0)
            End If

            ' set monochrome vector
            If chkMonoVector.Checked <> CBool(-1 * GetFLStatus(gChannel, STATUSTYPE.VECTOR_MONO)) Then
                If chkMonoVector.Checked Then
                    SetFLConfig(gChannel, CFGTYPE.VECTOR_MONO, 1)
                Else
                    SetFLConfig(gChannel, CFGTYPE.VECTOR_MONO, 0)
                End If
            End If


            ' grayscale options
            If chkGrayScaleBWR.Checked Then
                SetFLConfig(gChannel, CFGTYPE.CAD_RED_GRAYSCALE, 1)
            Else
                SetFLConfig(gChannel, CFGTYPE.CAD_RED_GRAYSCALE, 0)
            End If
            If chkGrayScaleCR.Checked Then
                SetFLConfig(gChannel, CFGTYPE.CAD_CYAN_GRAYSCALE, 1)
            Else
                SetFLConfig(gChannel, CFGTYPE.CAD_CYAN_GRAYSCALE, 0)
            End If
            If chkGrayScaleV.Checked Then
                SetFLConfig(gChannel, CFGTYPE.CAD_VIOLET_GRAYSCALE, 1)
            Else
                SetFLConfig(gChannel, CFGTYPE.CAD_VIOLET_GRAYSCALE, 0)
            End If

            ' set raster configuration
            If rdoLastSaved.Checked Then
                SetFLConfig(gChannel, CFGTYPE.IMAGE_DISPLAY, 1, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.IMAGE_DISPLAY, 0, "")
            End If

            ' The brightness default is sent only for the radio button that is checked. If none is
            ' checked, nothing is sent and the engine keeps its value.
            If rdoLightest.Checked Then
                SetFLConfig(gChannel, CFGTYPE.PHOTOMETRIC_DEFAULT, LUMINANCE.BRIGHTEST)
            ElseIf rdoLight.Checked Then
                SetFLConfig(gChannel, CFGTYPE.PHOTOMETRIC_DEFAULT, LUMINANCE.BRIGHT)
            ElseIf rdoDark.Checked Then
                SetFLConfig(gChannel, CFGTYPE.PHOTOMETRIC_DEFAULT, LUMINANCE.DARK)
            ElseIf rdoDarkest.Checked Then
                SetFLConfig(gChannel, CFGTYPE.PHOTOMETRIC_DEFAULT, LUMINANCE.DARKEST)
            End If

            ' The per-user "UsePhotometricFlag" value is written only when SetFLConfig reports
            ' success, so the stored preference does not change when the engine rejects it.
            If chkUsePhotometricFlag.Checked Then
                If SetFLConfig(gChannel, CFGTYPE.MONO_TO_GRAY, 1) Then
                    FLUser.WriteInt("UsePhotometricFlag", 1)
                End If
            Else
                If SetFLConfig(gChannel, CFGTYPE.MONO_TO_GRAY, 0) Then
                    FLUser.WriteInt("UsePhotometricFlag", 0)
                End If
            End If

            DebugOutput("SetOptions: after UsePhotometricFlag")


            ' circle smoothness
            Dim CircleSmoothness As Integer = txtCircleSmoothness.Text
            If CircleSmoothness < 5 Or CircleSmoothness > 100 Then
                MsgboxA("Invalid value for circle Smoothness!" & vbCrLf & "Should be a value between 5 and 100", Nothing, MsgBoxStyle.OkOnly)
                SetOptions = False
                Exit Function
            End If

            ' The engine's reported smoothness is compared with the requested value, and
            ' CIRCLE_QUALITY is sent only when they differ.
            If CircleSmoothness <> GetFLStatus(gChannel, STATUSTYPE.CIRCLE_SMOOTHNESS) Then
                SetFLConfig(gChannel, CFGTYPE.CIRCLE_QUALITY, CircleSmoothness)
            End If

            ' determine file case preservation settings
            DebugOutput("SetOptions: before FFObj.PreserveCase")
            FFObj.PreserveCase = chkPreserveCase.Checked


            DebugOutput("SetOptions: before SmartGroups")


            ' determine if path is valid
            If txtSmartGroups.Text <> "" Then
                ' A trailing backslash is added to the text box itself. For example, "C:\Groups"
                ' becomes "C:\Groups\". The added backslash stays in the box even if the path
                ' check below fails.
                If Not txtSmartGroups.Text.EndsWith("\") Then
                    txtSmartGroups.Text &= "\"
                End If
                ' The SmartGroups folder is only checked here. The checked value is copied into
                ' gVars and GroupsObj near the end, so a failure between here and there leaves the
                ' stored folder as it was.
                If Not VerifyPath(txtSmartGroups.Text, Path_Type.PathOnly) Then
                    MsgBox("Your entry for the SmartGroups Path does not exist!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                    SetOptions = False
                    Exit Function
                End If
            End If


            ' other options

            DebugOutput("SetOptions: after SmartGroups")


            ' These window and browsing flags go straight into gVars, and the status bar is
            ' updated directly.
            gVars.AutoTile = chkAutoTile.Checked
            gVars.OpenFilesInNewWindow = chkOpenInNewWindow.Checked
            gVars.DontAllowSecondInstance = chkDoNotAllowSecondInstance.Checked
            gVars.UseLastDir = chkSaveLastDirectory.Checked
            StatusBar.Visible = chkStatusBarOn.Checked
            StatusBar.DisplayCoordinates = chkShowCoords.Checked
            ' A count outside 1 to 50 is replaced with 12 without a message. For example, both 0
            ' and 75 are stored as 12.
            gVars.MaxNumberOfWindows = txtMaxNumWindows.Text
            If gVars.MaxNumberOfWindows < 1 Or gVars.MaxNumberOfWindows > 50 Then
                gVars.MaxNumberOfWindows = 12
            End If

            ' set ALT pick box size
            SetFLConfig(gChannel, CFGTYPE.PICK_BOX_SIZE, slPickBox.Value)

            ' set Default Units
            If rdoInches.Checked Then
                ' MeasureState stays 0 when none of these radio buttons is checked, and that 0 is
                ' what gets sent as the default unit.
                MeasureState = Units.INCHES
            ElseIf rdoFeet.Checked Then
                MeasureState = Units.FEET
            ElseIf rdoUserUnits.Checked Then
                MeasureState = Units.USER_DEFINED
                Dim ok As Boolean = False
                If txtMultiplier.Text <> "" Then
                    ' IsNumeric is checked before CDbl, so text such as "x" is rejected without a
                    ' conversion exception. The multiplier is sent as text, with 0 in the number
                    ' slot.
                    If IsNumeric(txtMultiplier.Text) AndAlso CDbl(txtMultiplier.Text) > 0 Then
                        ok = True
                        SetFLConfig(gChannel, CFGTYPE.MEASURE_MULTIPLIER, 0, txtMultiplier.Text)
                    End If
                End If
                ' An empty, non-numeric, zero or negative multiplier fails the whole save, but
                ' only when user units are chosen.
                If Not ok Then
                    MsgboxA("The Measure Command Multiplier must be greater than zero!", Nothing, MsgBoxStyle.OkOnly)
                    SetOptions = False
                    Exit Function
                End If
            ElseIf rdoCentimeters.Checked Then
                MeasureState = Units.CENTIMETERS
            ElseIf rdoMeters.Checked Then
                MeasureState = Units.METERS
            End If
            SetFLConfig(gChannel, CFGTYPE.DEFAULT_MEASURE_UNITS, MeasureState)

            ' The DGN multiplier is sent only when it is numeric. Anything else is skipped without
            ' a message, unlike the user-units multiplier above.
            If txtDGNMultiplier.Text <> "" Then
                If IsNumeric(txtDGNMultiplier.Text) Then
                    SetFLConfig(gChannel, CFGTYPE.DGN_MEASURE_MULTIPLIER, 0, txtDGNMultiplier.Text)
                End If
            End If

            ' MeasureState is reused for the CAD unit. If none of these three is checked, it still
            ' holds the measure-units value from above, and that value is sent.
            If rdoMasterUnits.Checked Then
                MeasureState = CADUNIT.MASTER
            ElseIf rdoSubUnits.Checked Then
                MeasureState = CADUNIT.SUB
            ElseIf rdoDesignUnits.Checked Then
                MeasureState = CADUNIT.DESIGN
            End If
            SetFLConfig(gChannel, CFGTYPE.DEFAULT_CAD_UNITS, MeasureState)

            DebugOutput("SetOptions: after Units")

            ' set CAD limits
            If txtMaxSegments.Text <> "" Then
                ' Each limit is sent only when it is numeric, and it is rounded by CInt. For
                ' example, "12.7" is sent as 13, while empty or non-numeric text leaves the engine
                ' limit unchanged.
                If IsNumeric(txtMaxSegments.Text) Then
                    SetFLConfig(gChannel, CFGTYPE.MAX_SEGS_POLYLINE, CInt(Val(txtMaxSegments.Text)))
                End If
            End If

            If txtMaxHatch.Text <> "" Then
                If IsNumeric(txtMaxHatch.Text) Then
                    SetFLConfig(gChannel, CFGTYPE.MAX_HATCH_VERTICES, CInt(Val(txtMaxHatch.Text)))
                End If
            End If

            If txtMaxSpline.Text <> "" Then
                If IsNumeric(txtMaxSpline.Text) Then
                    SetFLConfig(gChannel, CFGTYPE.MAX_SPLINE_VERTICES, CInt(Val(txtMaxSpline.Text)))
                End If
            End If

            DebugOutput("SetOptions: before Font Path")

            ' Joins the non-empty list entries with semicolons and no trailing separator. For
            ' example, "C:\A", "" and "C:\B" give "C:\A;C:\B", and an empty list gives "".
            TempString = ""
            For i = 0 To lstFontPath.Items.Count - 1
                LoopString = lstFontPath.Items(i).ToString
                If LoopString <> "" Then
                    If TempString = "" Then
                        TempString = LoopString
                    Else
                        TempString &= ";" & LoopString
                    End If
                End If
            Next

            ' The font path list is sent in both cases; only the 0/1 flag depends on the checkbox.
            If chkUseCadFonts.Checked Then
                SetFLConfig(gChannel, CFGTYPE.USE_ACAD_FONT, 1, TempString)
            Else
                SetFLConfig(gChannel, CFGTYPE.USE_ACAD_FONT, 0, TempString)
            End If

            DebugOutput("SetOptions: after Font Path")


            If txtFontLibrary.Text <> "" Then
                ' The library file is checked only when one is entered. The setting is then sent
                ' with flag 1 even when the path is empty.
                If Not VerifyPath(txtFontLibrary.Text, Path_Type.PathAndFilename) Then
                    MsgBox("Your entry for the DGN Font Library does not exist!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                    SetOptions = False
                    Exit Function
                End If
            End If
            SetFLConfig(gChannel, CFGTYPE.USE_DGN_FONT_LIBRARY, 1, txtFontLibrary.Text)

            ' Index 0 sends no font name (flag 0); any other entry sends its text with flag 1.
            If cboDefaultfont.SelectedIndex = 0 Then
                SetFLConfig(gChannel, CFGTYPE.USE_DGN_DEFAULT_FONT, 0)
            Else
                ' With no selection the index is -1, so the Items lookup throws and the Catch
                ' block returns False.
                SetFLConfig(gChannel, CFGTYPE.USE_DGN_DEFAULT_FONT, 1, cboDefaultfont.Items(cboDefaultfont.SelectedIndex).ToString)
            End If

            ' The view mode is sent only for the radio button that is checked; with none checked,
            ' the engine keeps its mode.
            If rdoVMModelSpace.Checked Then
                SetFLConfig(gChannel, CFGTYPE.USE_VMVIEW, VMVIEW.MODELSPACE)
            ElseIf rdoVMLastSaved.Checked Then
                SetFLConfig(gChannel, CFGTYPE.USE_VMVIEW, VMVIEW.LASTSAVED)
            ElseIf rdoVMPaperSpace.Checked Then
                SetFLConfig(gChannel, CFGTYPE.USE_VMVIEW, VMVIEW.PAPERSPACE)
            End If


            ' Val turns text with no leading number into view 0, and "3a" into 3.
            SetFLConfig(gChannel, CFGTYPE.DGN_VIEW_NUMBER, CInt(Val(txtDGNView.Text)))

            ' set Dgn, Rdn, Mstn Specific settings
            If chkUseLineTypes.Checked Then
                SetFLConfig(gChannel, CFGTYPE.COMPLEX_LINETYPE, 1, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.COMPLEX_LINETYPE, 0, "")
            End If

            ' set fills
            If chkDisplayFills.Checked Then
                SetFLConfig(gChannel, CFGTYPE.DISPLAY_FILLS, 1, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.DISPLAY_FILLS, 0, "")
            End If

            If chkDisplayAllAttributes.Checked Then
                SetFLConfig(gChannel, CFGTYPE.INVISIBLE_ATTRIBUTE, 1, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.INVISIBLE_ATTRIBUTE, 0, "")
            End If

            If chkDisplayCADLineWeights.Checked Then
                SetFLConfig(gChannel, CFGTYPE.DISPLAY_CAD_LINEWEIGHTS, 1, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.DISPLAY_CAD_LINEWEIGHTS, 0, "")
            End If

            ' Builds the Xref path list the same way as the font paths, reusing the same two
            ' string variables.
            TempString = ""
            For i = 0 To mlstXref.Items.Count - 1
                LoopString = mlstXref.Items(i).ToString
                If LoopString <> "" Then
                    If TempString = "" Then
                        TempString = LoopString
                    Else
                        TempString &= ";" & LoopString
                    End If
                End If
            Next

            If chkDisplayXrefs.Checked Then
                ' CheckState.Checked and CheckState.Unchecked are the WinForms values 1 and 0, so
                ' these calls send the same 0/1 flags as the other options.
                SetFLConfig(gChannel, CFGTYPE.DISPLAY_XREFS, CheckState.Checked, TempString)
            Else
                SetFLConfig(gChannel, CFGTYPE.DISPLAY_XREFS, CheckState.Unchecked, TempString)
            End If

            DebugOutput("SetOptions: after Xref Path")


            ' setup default stamps that can be toggles with CTRL-T
            If chkEnableStamping.Checked Then
                ' Switches the print stamp text on or off for the channel as a whole.
                TogglePrintText(gChannel, 1)
            Else
                TogglePrintText(gChannel, 0)
            End If

            ' Writes every stamp slot from 1 to 6, each with the string that CreateStampString
            ' builds for its index.
            For i = 1 To 6
                SetFLConfig(gChannel, CFGTYPE.PRINT_STAMPS, i, CreateStampString(i))
            Next


            ' setup printing options
            ' Black & White printing option
            If chkPrintBW.Checked Then
                ' Black-and-white printing and forced vector printing are each written as 1 or 0.
                SetFLConfig(gChannel, CFGTYPE.PRINT_BLACKnWHITE, 1, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.PRINT_BLACKnWHITE, 0, "")
            End If

            ' Force vector printing

            If chkForceVector.Checked Then
                SetFLConfig(gChannel, CFGTYPE.FORCE_VECTOR_PRINT, 1, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.FORCE_VECTOR_PRINT, 0, "")
            End If

            ' set Layer Config File Path
            DebugOutput("SetOptions: 1")

            ' Unlike the redline and link folders, this setting is not sent at all when the text
            ' box is empty, so the engine keeps its earlier layer config folder.
            If txtLayerConfigFolder.Text <> "" Then
                If Not txtLayerConfigFolder.Text.EndsWith("\") Then
                    txtLayerConfigFolder.Text &= "\"
                End If
                If Not VerifyPath(txtLayerConfigFolder.Text, Path_Type.PathOnly) Then
                    MsgBox("Your entry for the Layer Config Folder Path does not exist!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                    SetOptions = False
                    Exit Function
                End If
                If chkLayerConfigFolder.Checked Then
                    SetFLConfig(gChannel, CFGTYPE.USE_LAYER_CONFIG_FOLDER, CheckState.Checked, txtLayerConfigFolder.Text)
                Else
                    SetFLConfig(gChannel, CFGTYPE.USE_LAYER_CONFIG_FOLDER, CheckState.Unchecked, txtLayerConfigFolder.Text)
                End If
            End If

            ' setup redline path  
            If chkUseRedFileFolder.Checked Then
                ' The redline folder is checked only when its checkbox is ticked and the text is
                ' not empty. With the box unticked, the text is sent with the Unchecked flag and
                ' is not checked.
                If txtRedFileFolder.Text <> "" Then
                    If Not txtRedFileFolder.Text.EndsWith("\") Then
                        txtRedFileFolder.Text &= "\"
                    End If
                    If Not VerifyPath(txtRedFileFolder.Text, Path_Type.PathOnly) Then
                        MsgBox("Your entry for the Redline File Path does not exist!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                        SetOptions = False
                        Exit Function
                    End If
                End If
                SetFLConfig(gChannel, CFGTYPE.USE_GLOBAL_REDLINE_FOLDER, CheckState.Checked, txtRedFileFolder.Text)
            Else
                SetFLConfig(gChannel, CFGTYPE.USE_GLOBAL_REDLINE_FOLDER, CheckState.Unchecked, txtRedFileFolder.Text)
            End If
            DebugOutput("SetOptions: 2")


            ' The redline options folder follows the same rule: it is checked only when ticked and
            ' filled in.
            If chkUseRedOptionsFolder.Checked Then
                If txtRedOptionsFolder.Text <> "" Then
                    If Not txtRedOptionsFolder.Text.EndsWith("\") Then
                        txtRedOptionsFolder.Text &= "\"
                    End If
                    If Not VerifyPath(txtRedOptionsFolder.Text, Path_Type.PathOnly) Then
                        MsgBox("Your entry for the Redline Options Path does not exist!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                        SetOptions = False
                        Exit Function
                    End If
                End If
                SetFLConfig(gChannel, CFGTYPE.USE_GLOBAL_REDLINE_OPTIONS, CheckState.Checked, txtRedOptionsFolder.Text)
            Else
                SetFLConfig(gChannel, CFGTYPE.USE_GLOBAL_REDLINE_OPTIONS, CheckState.Unchecked, txtRedOptionsFolder.Text)
            End If

            DebugOutput("SetOptions: 3")


            ' The symbol file is checked as a path plus file name, not as a folder.
            If chkUseDefaultRedSymbol.Checked Then
                If txtDefaultRedSymbol.Text <> "" Then
                    If Not VerifyPath(txtDefaultRedSymbol.Text, Path_Type.PathAndFilename) Then
                        MsgBox("Your entry for the Redline Symbol File does not exist!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                        SetOptions = False
                        Exit Function
                    End If
                End If
                SetFLConfig(gChannel, CFGTYPE.DEFAULT_REDLINE_SYMBOL, CheckState.Checked, txtDefaultRedSymbol.Text)
            Else
                SetFLConfig(gChannel, CFGTYPE.DEFAULT_REDLINE_SYMBOL, CheckState.Unchecked, txtDefaultRedSymbol.Text)
            End If
            ' Calls RefreshSymbols(False) on SymbolObj after the default redline symbol setting
            ' has been sent.
            If SymbolObj IsNot Nothing Then
                SymbolObj.RefreshSymbols(False)
            End If

            If chkApplyGlobalDefaults.Checked Then
                SetFLConfig(gChannel, CFGTYPE.USE_GLOBAL_REDLINE_DEFAULTS, CheckState.Checked, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.USE_GLOBAL_REDLINE_DEFAULTS, CheckState.Unchecked, "")
            End If

            DebugOutput("SetOptions: 4")

            ' Sends whether redline view marks are shown.
            If chkShowViewMarks.Checked Then
                SetFLConfig(gChannel, CFGTYPE.REDLINE_SHOW_MARKS, CheckState.Checked, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.REDLINE_SHOW_MARKS, CheckState.Unchecked, "")
            End If

            ' The link folder gets the same backslash-then-check handling as the folder paths
            ' above.
            If chkUseLinkFileFolder.Checked Then
                If txtLinkFileFolder.Text <> "" Then
                    If Not txtLinkFileFolder.Text.EndsWith("\") Then
                        txtLinkFileFolder.Text &= "\"
                    End If
                    If Not VerifyPath(txtLinkFileFolder.Text, Path_Type.PathOnly) Then
                        MsgBox("Your entry for the Link File Path does not exist!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                        SetOptions = False
                        Exit Function
                    End If
                End If
                SetFLConfig(gChannel, CFGTYPE.USE_GLOBAL_LINKFILES, CheckState.Checked, txtLinkFileFolder.Text)
            Else
                SetFLConfig(gChannel, CFGTYPE.USE_GLOBAL_LINKFILES, CheckState.Unchecked, txtLinkFileFolder.Text)
            End If

            DebugOutput("SetOptions: 5")

            ' The link symbol file is checked only when its checkbox is ticked and a path is
            ' entered.
            If chkUseDefaultLinkSymbol.Checked Then
                If txtDefaultLinkSymbol.Text <> "" Then
                    If Not VerifyPath(txtDefaultLinkSymbol.Text, Path_Type.PathAndFilename) Then
                        MsgBox("Your entry for the Link Symbol File does not exist!", MsgBoxStyle.Exclamation, "GalriNex Configuration Error")
                        SetOptions = False
                        Exit Function
                    End If
                End If
                SetFLConfig(gChannel, CFGTYPE.USE_DEFAULT_LINK_SYMBOL, CheckState.Checked, txtDefaultLinkSymbol.Text)
            Else
                SetFLConfig(gChannel, CFGTYPE.USE_DEFAULT_LINK_SYMBOL, CheckState.Unchecked, txtDefaultLinkSymbol.Text)
            End If


            ' Sends whether the link zoom and pan state is restored.
            If chkRestoreLinkZmState.Checked Then
                SetFLConfig(gChannel, CFGTYPE.RESTORE_LINK_ZOOM_PAN_STATUS, CheckState.Checked, "")
            Else
                SetFLConfig(gChannel, CFGTYPE.RESTORE_LINK_ZOOM_PAN_STATUS, CheckState.Unchecked, "")
            End If

            DebugOutput("SetOptions: 6")

            ' The right-click action is chosen in a fixed order: none, then a single command, and
            ' otherwise the context menu held in TempContextMenu.
            If chkRightClickNone.Checked Then
                RightClickContextObj.Action = RightClickAction.ACTION_TYPE.None
            ElseIf chkRightClickCmd.Checked Then
                RightClickContextObj.Action = RightClickAction.ACTION_TYPE.ExecuteCommand
                ' If nothing is selected, DirectCast gives Nothing and reading Command throws,
                ' which goes to the Catch block.
                RightClickContextObj.SingleCommand = DirectCast(cboRightClick.SelectedItem, FLContextMenuItem).Command
            Else
                DebugOutput("SetOptions: 6a")
                RightClickContextObj.Action = RightClickAction.ACTION_TYPE.DisplayMenu
                DebugOutput("SetOptions: 6b")
                RightClickContextObj.CurrentTools = TempContextMenu
                DebugOutput("SetOptions: 6c")
            End If
            ' apply the right click settings of the RightClickContextObj
            FL_Wind_Collection.SetUpRightClickAction(RightClickContextObj, 0)

            DebugOutput("SetOptions: 7")


            ' Set vector display option
            If rdoWireframe.Checked Then
                SetFLConfig(gChannel, CFGTYPE.HIDDEN_LINE_REMOVAL, 0)
            ElseIf rdoHide.Checked Then
                SetFLConfig(gChannel, CFGTYPE.HIDDEN_LINE_REMOVAL, 2, "")
            ElseIf rdoShade.Checked Then
                SetFLConfig(gChannel, CFGTYPE.HIDDEN_LINE_REMOVAL, 3, "")
            ElseIf rdoShadeWOutline.Checked Then
                SetFLConfig(gChannel, CFGTYPE.HIDDEN_LINE_REMOVAL, 4, "")
            End If

            ' set file list display mode
            If gVars.UseSmartFileList <> chkSmartListOn.Checked Then
                gVars.UseSmartFileList = chkSmartListOn.Checked
                If DirPanel IsNot Nothing Then
                    DirPanel.IsSmartList = gVars.UseSmartFileList
                End If
            End If
            DebugOutput("SetOptions: 8")
            ' The checkbox is compared with mUseExplorerSort, not with gVars. The new sort goes to
            ' DirPanel when the panel exists, and otherwise to the engine as SORT_DIR_LISTING.
            If mUseExplorerSort <> chkExplorerSort.Checked Then
                gVars.UseExplorerSort = chkExplorerSort.Checked
                If DirPanel IsNot Nothing Then
                    'explorer sort is applied to the Directory
                    '  panel when DirPanel is not Nothing
                    DirPanel.UseExplorerSort = chkExplorerSort.Checked
                Else
                    If chkExplorerSort.Checked Then
                        SetFLConfig(gChannel, CFGTYPE.SORT_DIR_LISTING, 1)
                    Else
                        SetFLConfig(gChannel, CFGTYPE.SORT_DIR_LISTING, 0)
                    End If

                End If
            End If

            ' The four attachment choices are stored as 1 or 0 under their own FLUser keys.
            If chkDrawing.Checked Then
                FLUser.WriteInt("MailDwg", 1)
            Else
                FLUser.WriteInt("MailDwg", 0)
            End If
            If chkRedline.Checked Then
                FLUser.WriteInt("MailRed", 1)
            Else
                FLUser.WriteInt("MailRed", 0)
            End If
            If chkXrefs.Checked Then
                FLUser.WriteInt("MailXrefs", 1)
            Else
                FLUser.WriteInt("MailXrefs", 0)
            End If
            If chkLink.Checked Then
                FLUser.WriteInt("MailLink", 1)
            Else
                FLUser.WriteInt("MailLink", 0)
            End If

            ' The toolbar and tab flags are stored here, before the visibility refreshes further
            ' down run.
            gVars.UseFunctionToolbar = chkUseFunctionToolBar.Checked
            gVars.UseLinkToolbar = chkUseLinkToolBar.Checked
            gVars.UseRedlineToolbar = chkUseRedlineToolBar.Checked
            gVars.UseRedEntityToolbar = chkUseRedEntityToolbar.Checked

            gVars.UseFilesTab = chkUseFilesTab.Checked
            gVars.UseGroupsTab = chkUseGroupsTab.Checked
            gVars.UseLastViewedTab = chkUseLastViewedTab.Checked
            gVars.UseLayersTab = chkUseLayersTab.Checked
            gVars.UsePreviewTab = chkUsePreviewTab.Checked
            gVars.UseViewsTab = chkUseViewsTab.Checked
            gVars.UseOverLookTab = chkUseOverLookTab.Checked
            ' The redline entities tab has three states: never shown, shown only while editing, or
            ' shown whenever redlines are on.
            If chkUseRedlineEntitiesTab.Checked Then
                If rdoRedEntUseEditOnly.Checked Then
                    gVars.UseRedlineEntitiesTab = USE_TAB.RedlineEditOnly
                Else
                    gVars.UseRedlineEntitiesTab = USE_TAB.RedlineOn
                End If
            Else
                gVars.UseRedlineEntitiesTab = USE_TAB.Never
            End If

            gVars.UseSymbolsTab = chkUseSymbolsTab.Checked
            ' The theme is matched by comparing the selected text with each eStyle name. If
            ' nothing matches, the style manager keeps its current style. If nothing is selected,
            ' calling ToString on Nothing throws.
            Select Case cboTheme.SelectedItem.ToString
                Case eStyle.Office2007Black.ToString
                    frmMain.StyleManager1.ManagerStyle = eStyle.Office2007Black
                Case eStyle.Office2007Blue.ToString
                    frmMain.StyleManager1.ManagerStyle = eStyle.Office2007Blue
                Case eStyle.Office2007Silver.ToString
                    frmMain.StyleManager1.ManagerStyle = eStyle.Office2007Silver
                Case eStyle.Office2007VistaGlass.ToString
                    frmMain.StyleManager1.ManagerStyle = eStyle.Office2007VistaGlass
                Case eStyle.Office2010Black.ToString
                    frmMain.StyleManager1.ManagerStyle = eStyle.Office2010Black
                Case eStyle.Office2010Blue.ToString
                    frmMain.StyleManager1.ManagerStyle = eStyle.Office2010Blue
                Case eStyle.Office2010Silver.ToString
                    frmMain.StyleManager1.ManagerStyle = eStyle.Office2010Silver
                Case eStyle.VisualStudio2010Blue.ToString
                    frmMain.StyleManager1.ManagerStyle = eStyle.VisualStudio2010Blue
                Case eStyle.Windows7Blue.ToString
                    frmMain.StyleManager1.ManagerStyle = eStyle.Windows7Blue
            End Select
            ' gVars.Theme is copied from the style manager rather than from the combobox, so it
            ' matches the style that was actually applied.
            gVars.Theme = frmMain.StyleManager1.ManagerStyle
            ' The tint is applied to the style manager whether it is a colour or Nothing, and then
            ' ChangeGalriNexColors is called.
            If chkUseThemeTint.Checked Then
                gVars.ThemeTint = btnThemeTintColor.SelectedColor
            Else
                gVars.ThemeTint = Nothing
            End If
            frmMain.StyleManager1.ManagerColorTint = gVars.ThemeTint
            gVars.FormColors.ChangeGalriNexColors()

            If chkEnableBanner.Checked Then
                ' The setting is stored inverted: ticking "enable banner" writes DisableBanner =
                ' 0.
                FLUser.WriteInt("DisableBanner", 0)
            Else
                FLUser.WriteInt("DisableBanner", 1)
            End If

            ' set measure decimal places
            Dim dp As Integer = txtMeasureDecimalPlaces.Text
            If dp > 6 Then dp = 6
            If dp < 2 Then dp = 2
            SetFLConfig(gChannel, CFGTYPE.MEASURE_DECIMAL_POINT, dp)

            ' show/hide toolbars 
            'show/hide tabs
            DebugOutput("SetOptions: before SetToolbarVisibility")
            ' Both visibility refreshes run after the toolbar and tab flags above have been
            ' written to gVars.
            Tools.SetToolbarVisibility()

            DebugOutput("SetOptions: before SetDockTabsVisibility")
            Tools.SetDockTabsVisibility()

            ' The folder is taken from the text box, which may have been given a trailing
            ' backslash during the path check.
            gVars.SmartGroupsFolder = txtSmartGroups.Text
            If GroupsObj IsNot Nothing Then
                GroupsObj.GroupsDir = gVars.SmartGroupsFolder
            End If

            'refresh data module setting
            Data_SetOptions()

            ' Application.DoEvents lets pending window messages run after the tool status has been
            ' updated.
            Tools.UpdateToolStatus(TOOL_GROUP.Functions)
            Application.DoEvents()

            ' Glass is changed only when the choice differs from gVars. The new value is passed to
            ' SymbolObj and frmMain, and Invalidate makes the main form repaint.
            If gVars.UseWindowsGlassForForms <> chkEnableGlass.Checked Then
                gVars.UseWindowsGlassForForms = chkEnableGlass.Checked
                If SymbolObj IsNot Nothing Then
                    SymbolObj.UseWindowsGlassForForms = gVars.UseWindowsGlassForForms
                End If
                frmMain.EnableGlass = gVars.UseWindowsGlassForForms
                frmMain.Invalidate()
            End If


            ' The symbol-changed events are raised only when their member flags are set, and each
            ' is sent with a zero pointer.
            If mNotifyLinkSymbolChanged Then

                FL_EventCallBack(gChannel, SystemEvents.LINK_FILE_SYMBOL_CHANGED, IntPtr.Zero)
            End If
            If mNotifyRedSymbolChanged Then

                FL_EventCallBack(gChannel, SystemEvents.REDLINE_SYMBOL_CHANGED, IntPtr.Zero)
            End If

            DebugOutput("finished SetOptions")

            ' Reached only when every step has run, so True means the whole set of options was
            ' applied.
            Return True

        Catch ex As Exception
            ' Any exception in the steps above is passed to HandleError under the name
            ' "SetOptions", and the save reports False.
            HandleError(True, ex, "", "SetOptions")
            Return False
        End Try
    End Function


#End Region
End Class
