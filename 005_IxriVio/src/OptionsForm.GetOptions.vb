' Fills the options dialog with the current settings before the user sees it. Values come from
' three places: the engine through GetFLConfig and GetFLStatus on gChannel, the per-user store
' through FLUser, and shared objects such as gVars, StatusBar and RightClickContextObj. GetOptions
' makes one long pass that reuses one StringBuilder and one integer for every engine read, so
' string-valued reads clear the builder first. After each group of values is loaded, it sets the
' Enabled state of dependent controls from the checkboxes just filled. The photometric flag is the
' one setting that is also written back, to the engine and to the user store.
Imports System.Text
Imports FLSupportLib
Imports FLObjectLib
Imports System.Runtime.InteropServices
Imports FLCommand
Imports System.IO
Imports DevComponents.DotNetBar


Partial Public Class OptionsForm
    Inherits OfficeForm

    ''' <summary>
    ''' Reads every option in a fixed order. An exception anywhere stops the remaining reads and
    ''' goes to HandleError, so controls after the failing step keep whatever state they already
    ''' had.
    ''' </summary>
    Private Sub GetOptions()

        ' Shared output buffer for every string-valued engine read. It starts with room for 256
        ' characters and is reused throughout rather than recreated.
        Dim strTemp As New StringBuilder(256)
        ' Receives the integer part of nearly every GetFLConfig call and is overwritten by each
        ' one, so each result must be used before the next call.
        Dim lValue As Integer
        Dim i As Integer
        ' Has two roles: it holds the font-path flag, and later the combo index of the selected
        ' right-click command.
        Dim lIntVal As Integer
        ' Index into cboDefaultfont, where 0 is the FL FastFont entry added ahead of the system
        ' fonts.
        Dim lFontIndex As Integer = 0


        ' Set before any control is touched and cleared only in the Finally block. It therefore
        ' stays True through every Checked and Text assignment below, even when an exception is
        ' caught.
        InGetSettings = True

        Try
            ' Each load of the options replaces any earlier DYNAMIC_SETTINGS instance with a new
            ' one.
            DynamicSettings = New DYNAMIC_SETTINGS

            GetFLConfig(gChannel, FTI_USE_BACKGROUND_IMAGE_COLOR, lValue, strTemp)

            'Use Background Image Color...check box

            If lValue = 0 Then
                ' Only zero leaves this box clear; any nonzero value, such as 1 or -1, checks it.
                ' The missing-files box below, by contrast, checks only on exactly 1.
                Me.chkUseImageBackgroundColor.Checked = False
            Else
                Me.chkUseImageBackgroundColor.Checked = True
            End If

            'Prompt for Missing xrefs and attached files
            GetFLConfig(gChannel, FTI_PROMPTFORMISSINGFILES, lValue, strTemp)

            ' Only exactly 1 checks the box; 0, -1 or any other value leaves it clear.
            If lValue = 1 Then
                Me.chkPromptForMissingFiles.Checked = True
            Else
                Me.chkPromptForMissingFiles.Checked = False
            End If

            'Verify Paths
            Me.chkVerifyPaths.Checked = CBool(FLUser.ReadInt("ValidateDirectories", CInt(True)))

            'Do standby check box
            Me.chkStandyEnabled.Checked = gVars.UseStandbyMode

            'Stealth mode...auto run at startup
            Me.chkAutoRunEnabled.Checked = gVars.UseStealthMode

            'Use MDI Tabs
            Me.chkUseMDITabs.Checked = gVars.UseMDITabs
            Me.chkAutoTile.Checked = gVars.AutoTile

            'Use Explorer Sort
            Me.chkExplorerSort.Checked = gVars.UseExplorerSort
            ' The loaded explorer-sort value goes into the form field mUseExplorerSort as well as
            ' the checkbox, so the form keeps the starting value in a field of its own.
            Me.mUseExplorerSort = gVars.UseExplorerSort

            Me.chkSmartListOn.Checked = gVars.UseSmartFileList

            'Preserve case
            Me.chkPreserveCase.Checked = FFObj.PreserveCase

            ' Smart list groups folder
            Me.txtSmartGroups.Text = gVars.SmartGroupsFolder

            'File opening behavior
            Me.chkOpenInNewWindow.Checked = gVars.OpenFilesInNewWindow

            'Allow/Disallow second instance
            Me.chkDoNotAllowSecondInstance.Checked = gVars.DontAllowSecondInstance

            'Save last dircetory information
            Me.chkSaveLastDirectory.Checked = gVars.UseLastDir

            'Show status bar
            Me.chkStatusBarOn.Checked = StatusBar.Visible

            'Show coordinates in status bar
            Me.chkShowCoords.Checked = StatusBar.DisplayCoordinates

            Me.txtMaxNumWindows.Text = gVars.MaxNumberOfWindows.ToString

            ' load alarm preferences
            Me.chkDrawing.Checked = CBool(FLUser.ReadInt("MailDwg", CInt(True)))
            ' CInt(True) is -1 in Visual Basic, so a missing key reads as -1 and CBool turns it
            ' into True. Each mail option, like the path-verification box above, therefore starts
            ' checked when the user store has no entry for it.
            Me.chkXrefs.Checked = CBool(FLUser.ReadInt("MailXrefs", CInt(True)))
            Me.chkRedline.Checked = CBool(FLUser.ReadInt("MailRed", CInt(True)))
            Me.chkLink.Checked = CBool(FLUser.ReadInt("MailLink", CInt(True)))

            ' A missing mail key gives an empty string, so To, CC and Subject start blank.
            Me.txtTo.Text = FLUser.ReadString("MailTo", "")
            Me.txtCC.Text = FLUser.ReadString("MailCc", "")
            Me.txtSubject.Text = FLUser.ReadString("MailSubj", "")
            Me.txtNote.Text = DecodeReturns(FLUser.ReadString("MailNote", ""))

            'Use gas gauge
            Me.chkUseGasGauge.Checked = CBool(GetFLStatus(gChannel, FTS_USEPICGAGE))

            'Use Layout tabs
            Me.chkUseLayoutTabs.Checked = CBool(GetFLStatus(gChannel, FTS_GUITABSENABLED))

            ' Scroll Bars option
            Me.chkUseScrollBars.Checked = GetFLStatus(gChannel, FTS_USESCROLLBAR)

            'Dynamic Pan/Zoom
            Me.chkUseDynamicPan.Checked = CBool(GetFLStatus(gChannel, FTS_DYNAMIC_PAN))

            'Print options

            'Monchrome Vector
            Me.chkMonoVector.Checked = GetFLStatus(gChannel, FTS_MONO)

            ' The three grayscale reads each reuse lValue, and CBool turns any nonzero result into
            ' a checked box.
            GetFLConfig(gChannel, FTI_GRAYSCALEBWR, lValue, strTemp)

            'Gray Scale B/W Raster
            Me.chkGrayScaleBWR.Checked = CBool(lValue)

            GetFLConfig(gChannel, FTI_GRAYSCALECR, lValue, strTemp)

            'Gray Scale Color Raster
            Me.chkGrayScaleCR.Checked = CBool(lValue)

            GetFLConfig(gChannel, FTI_GRAYSCALEVECTOR, lValue, strTemp)

            'Gray Scale Vector
            Me.chkGrayScaleV.Checked = CBool(lValue)

            'Printing zoom extends
            Me.rdoZoomExtents.Checked = True

            'Printing last saved
            Me.rdoLastSaved.Checked = CBool(GetFLStatus(gChannel, FTS_PLOTLOADED))

            GetFLConfig(gChannel, FTI_RASTER_CONTRAST, lValue, strTemp)

            ' Raster contrast maps to one of four radio buttons. A value matching none of the four
            ' LUMINANCE members leaves all four as they were.
            Select Case lValue
                Case LUMINANCE.BRIGHTEST
                    Me.rdoLightest.Checked = True
                Case LUMINANCE.BRIGHT
                    Me.rdoLight.Checked = True
                Case LUMINANCE.DARK
                    Me.rdoDark.Checked = True
                Case LUMINANCE.DARKEST
                    Me.rdoDarkest.Checked = True
            End Select

            ' Cleared first, so the two branches below only ever need to turn the box on.
            Me.chkUsePhotometricFlag.Checked = False

            ' A return of 0 is taken to mean the engine supplied lValue, and then only 1 checks
            ' the box. Any other return falls back to the per-user UsePhotometricFlag value, whose
            ' default of 1 checks the box when the key is absent.
            If GetFLConfig(gChannel, FTI_USE_PHOTOMETRICFLAG, lValue, strTemp) = 0 Then
                If lValue = 1 Then Me.chkUsePhotometricFlag.Checked = True
            Else
                If CBool(FLUser.ReadInt("UsePhotometricFlag", 1)) Then Me.chkUsePhotometricFlag.Checked = True
            End If


            ' The resolved choice is pushed back to the engine and, when SetFLConfig returns a
            ' value that converts to True, also saved per user. Example: the engine read returns
            ' nonzero and the user key is missing, so the default 1 checks the box, SetFLConfig is
            ' called with 1, and on a True result UsePhotometricFlag is written as 1.
            If chkUsePhotometricFlag.Checked Then
                If SetFLConfig(gChannel, FTI_USE_PHOTOMETRICFLAG, 1) Then FLUser.WriteInt("UsePhotometricFlag", 1)
            Else
                If SetFLConfig(gChannel, FTI_USE_PHOTOMETRICFLAG, 0) Then FLUser.WriteInt("UsePhotometricFlag", 0)
            End If

            ' Circle smoothness
            Me.txtCircleSmoothness.Text = Str(GetFLStatus(gChannel, FTS_CIRCLE_SMOOTHNESS))


            'Pick Box Definition 
            GetFLConfig(gChannel, FTI_PICKBOX_SIZE, lValue, strTemp)
            ' The raw pick-box size goes straight to the slider, and DrawPickBox is given the same
            ' number.
            Me.slPickBox.Value = (lValue)
            DrawPickBox(lValue)


            'Long Distance Multiplier
            strTemp.Length = 0
            ' Passing a literal 0 instead of lValue discards the integer reply, so only the text
            ' is used. The builder was cleared just before, so the multiplier text holds nothing
            ' left over from earlier reads.
            GetFLConfig(gChannel, FTI_LONG_DIST_MULTIPLIER, 0, strTemp)
            Me.txtMultiplier.Text = strTemp.ToString

            'Long Distance Units
            GetFLConfig(gChannel, FTI_LONG_DIST_UNITS, lValue, strTemp)
            ' The multiplier box is disabled by default and enabled only in the USER_DEFINED
            ' branch. For example, a FEET setting shows the multiplier text but keeps the box
            ' disabled. A unit value matching no case leaves every unit radio button untouched.
            Me.txtMultiplier.Enabled = False
            Select Case lValue
                Case Units.INCHES ' Inches 
                    Me.rdoInches.Checked = True
                Case Units.FEET ' Feet 
                    Me.rdoFeet.Checked = True
                Case Units.USER_DEFINED ' Other 
                    Me.rdoUserUnits.Checked = True
                    Me.txtMultiplier.Enabled = True
                Case Units.CENTIMETERS 'Centimeters
                    Me.rdoCentimeters.Checked = True
                Case Units.METERS 'Meters
                    Me.rdoMeters.Checked = True
            End Select

            ' DGN Multiplier
            strTemp.Length = 0
            ' As with the long-distance multiplier, only the text reply is used.
            GetFLConfig(gChannel, FTI_DGN_MULTIPLIER, 0, strTemp)
            Me.txtDGNMultiplier.Text = strTemp.ToString

            ' Measure Units
            GetFLConfig(gChannel, FTI_MEASUREUNITS, lValue, strTemp)
            ' A value matching none of MASTER, SUB or DESIGN leaves all three radio buttons as
            ' they were.
            Select Case lValue
                Case CADUNIT.MASTER ' DGN Master
                    Me.rdoMasterUnits.Checked = True
                Case CADUNIT.SUB ' DGN Sub
                    Me.rdoSubUnits.Checked = True
                Case CADUNIT.DESIGN ' Drawing
                    Me.rdoDesignUnits.Checked = True
            End Select

            ' Max number of segments
            GetFLConfig(gChannel, FTI_MAXSEGMENTLIMIT, lValue, strTemp)
            ' The three limit reads share lValue, so each is converted to text right after its own
            ' call.
            Me.txtMaxSegments.Text = lValue.ToString

            ' Max number of hatch
            GetFLConfig(gChannel, FTI_MAXHATCHLIMIT, lValue, strTemp)
            Me.txtMaxHatch.Text = lValue.ToString

            ' Max number of Spline
            GetFLConfig(gChannel, FTI_MAXSPLINELIMIT, lValue, strTemp)
            Me.txtMaxSpline.Text = lValue.ToString

            'Use CAD Font Paths
            strTemp.Length = 0
            ' One call returns both the on/off flag, in lIntVal, and the semicolon-separated font
            ' folders, in strTemp. The builder is cleared first so the list holds only this reply.
            GetFLConfig(gChannel, FTI_USEFONTPATH, lIntVal, strTemp)

            Me.chkUseCadFonts.Checked = CBool(lIntVal)

            'Font Path
            Dim fontpath As String
            Dim fontPathList As String()
            Dim i2 As Integer
            ' Each piece of the split becomes its own list entry, in order. For example,
            ' "C:\Fonts;D:\Cad" gives two entries, while a trailing semicolon adds an empty last
            ' entry because Split keeps empty pieces. An empty reply adds nothing.
            If Not strTemp.ToString = "" Then
                fontPathList = strTemp.ToString.Split(";"c)
                i2 = 0
                While i2 < fontPathList.Length
                    fontpath = fontPathList(i2)
                    lstFontPath.Items.Add(fontpath)
                    i2 += 1
                End While
            End If

            'Font library
            strTemp.Length = 0
            GetFLConfig(gChannel, FTI_FONTLIBRARY, 0, strTemp)
            Me.txtFontLibrary.Text = strTemp.ToString

            'Get Default Font Name
            strTemp.Length = 0
            ' Reads the stored default font name; the integer reply is discarded.
            GetFLConfig(gChannel, FTI_DEFAULTFONT, 0, strTemp)
            lFontIndex = 0
            ' This ListBox is never placed on the form. It is used only for its Sorted property,
            ' so the installed font family names come out in alphabetical order.
            Dim fontList As ListBox = New ListBox()
            fontList.Sorted = True

            Dim family As FontFamily
            For Each family In FontFamily.Families
                fontList.Items.Add(family.Name)
            Next family

            ' The combo itself stays unsorted, so FL FastFont remains at index 0 and the sorted
            ' family at position i lands at combo index i + 1.
            Me.cboDefaultfont.Sorted = False
            Me.cboDefaultfont.Items.Clear()

            Me.cboDefaultfont.Items.Add("FL FastFont")

            For i = 0 To fontList.Items.Count - 1
                Me.cboDefaultfont.Items.Add(fontList.Items.Item(i))
                If strTemp.ToString <> "" Then
                    ' The comparison ignores case. Example: with sorted families Arial and Calibri
                    ' and a stored name of "calibri", the match is at i = 1, giving index 2. An
                    ' empty or unmatched name keeps index 0, which selects FL FastFont.
                    If LCase(strTemp.ToString) = LCase(CStr(fontList.Items.Item(i))) Then
                        lFontIndex = i + 1
                    End If
                End If
            Next

            Me.cboDefaultfont.SelectedIndex = lFontIndex

            'Get the vwr metafile open option
            GetFLConfig(gChannel, FTI_FILEOPENMODE, lValue, strTemp)

            ' A value outside the three VMVIEW members selects none of the radio buttons.
            Select Case lValue
                Case VMVIEW.MODELSPACE 'model space
                    rdoVMModelSpace.Checked = True
                Case VMVIEW.LASTSAVED 'last saved
                    rdoVMLastSaved.Checked = True
                Case VMVIEW.PAPERSPACE 'Paper space
                    rdoVMPaperSpace.Checked = True
            End Select

            'DGN View
            GetFLConfig(gChannel, FTI_DEFAULT_DGN_VIEW, lValue, strTemp)
            Me.txtDGNView.Text = lValue.ToString

            'USE DGN Line Types
            Me.chkUseLineTypes.Checked = CBool(GetFLStatus(gChannel, FTS_USE_DGN_LINETYPES))

            'Display Fill
            Me.chkDisplayFills.Checked = CBool(GetFLStatus(gChannel, FTS_DISPLAY_FILL))

            'RDP Options...Display all attributes
            GetFLConfig(gChannel, FTI_DISPLAY_ATTRIBUTES, lValue, strTemp)
            Me.chkDisplayAllAttributes.Checked = CBool(lValue)

            'Use CAD Line Weights
            strTemp.Length = 0
            GetFLConfig(gChannel, FTI_USE_LINEWEIGHT, lValue, strTemp)
            Me.chkDisplayCADLineWeights.Checked = CBool(lValue)

            'Load Xrefs config parameters
            strTemp.Length = 0
            GetFLConfig(gChannel, FTI_DISPLAYXREFS, lValue, strTemp)
            Me.chkDisplayXrefs.Checked = CBool(lValue)
            Dim xrefpath As String
            Dim xrefcollection As String()
            Dim i3 As Integer

            ' The xref list and add button follow the checkbox, and the remove button also needs a
            ' selected entry. These states are set before the stored paths are added below, so
            ' SelectedIndex reflects the list as it stands at this point.
            If Me.chkDisplayXrefs.Checked Then
                Me.mlstXref.Enabled = True
                Me.btnXrefPath.Enabled = True
                If Me.mlstXref.SelectedIndex > -1 Then
                    Me.btnRemoveXrefPath.Enabled = True
                Else
                    Me.btnRemoveXrefPath.Enabled = False
                End If
            Else
                Me.mlstXref.Enabled = False
                Me.btnRemoveXrefPath.Enabled = False
                Me.btnXrefPath.Enabled = False
            End If

            ' Uses the same semicolon splitting as the font folders: each piece becomes one list
            ' entry, empty pieces included, and an empty reply adds none.
            If Not strTemp.ToString = "" Then
                xrefcollection = strTemp.ToString.Split(";"c)
                i3 = 0
                While i3 < xrefcollection.Length
                    xrefpath = xrefcollection(i3)
                    Me.mlstXref.Items.Add(xrefpath)
                    i3 += 1
                End While
            End If

            'Print stamping options
            'Enable stamping
            Me.chkEnableStamping.Checked = GetFLStatus(gChannel, FTS_ENABLE_STAMPING)

            'Print stamp upper left position
            For i = 1 To 6
                ' Six stamp positions, built from the numbers 1 to 6, are added before
                ' GetPrintStampInfo runs and before index 0 is selected, so the combo already has
                ' entries when both happen.
                Me.cboStampPosition.Items.Add(New PRINT_STAMP(i))
            Next

            GetPrintStampInfo()

            Me.cboStampPosition.SelectedIndex = 0

            'Print black and white
            GetFLConfig(gChannel, FTI_PRINT_BLACK_WHITE, lValue, strTemp)
            Me.chkPrintBW.Checked = CBool(lValue)

            'Force Vector Printing
            GetFLConfig(gChannel, FTI_FORCE_VECTOR_PRINT, lValue, strTemp)
            Me.chkForceVector.Checked = CBool(lValue)

            'Get Print Pen Width Options
            strTemp.Length = 0
            GetFLConfig(gChannel, FTI_PRINT_AS_MONO_MIN_PEN, lValue, strTemp)

            If lValue > 0 Then
                ' The minimum pen width is held in thousandths and shown with three decimals: 250
                ' shows as 0.250 and 1500 as 1.500, using the current culture's decimal separator.
                ' Zero or a negative value shows as 0.
                Me.txtPenWidth.Text = Format$((lValue / 1000), "0.000")
            Else
                Me.txtPenWidth.Text = "0"
            End If

            'Get Max Tiling Size
            strTemp.Length = 0
            GetFLConfig(gChannel, FTI_TILE_MAX_PRT_SIZE, lValue, strTemp)

            Me.txtMaxTileSize.Text = lValue.ToString

            'Get PCP file settings
            strTemp.Length = 0
            ' One reply gives the PCP mode in lValue and the file path in strTemp. Both are kept
            ' in PCPsettings as well as shown.
            GetFLConfig(gChannel, FTI_USE_PCP, lValue, strTemp)
            PCPsettings.UsePCP = lValue
            PCPsettings.PcpFile = strTemp.ToString
            Me.txtPCPFile.Text = PCPsettings.PcpFile

            ' GetTempFileName creates a uniquely named empty file in the system temp folder. Only
            ' its file name is kept and joined to FL_TempPath, so TmpPcpFile names a path in that
            ' folder rather than the file just created.
            PCPsettings.TmpPcpFile = gVars.FL_TempPath & "\" & IO.Path.GetFileName(IO.Path.GetTempFileName)

            'This is so if the PCP file becomes null - Use the last saved option
            'so if set to the user will not have to change the button

            Select Case PCPsettings.UsePCP
                ' Mode 0, and any value not listed below, both select no PCP file.
                Case 0
                    Me.rdoNoPCP.Checked = True
                    PCPsettings.LastSelectedOption = rdoNoPCP
                ' Modes 1 and 2 each pick their own button unless the stored file has a .ctb
                ' extension, compared without case, which switches the choice to rdoACADCTB.
                ' Example: mode 1 with "Plot.CTB" ends on rdoACADCTB.
                Case 1
                    Me.rdoACADPCP.Checked = True
                    PCPsettings.LastSelectedOption = rdoACADPCP
                    If Not PCPsettings.PcpFile = "" Then
                        If LCase(IO.Path.GetExtension(PCPsettings.PcpFile)) = ".ctb" Then
                            Me.rdoACADCTB.Checked = True
                            PCPsettings.LastSelectedOption = rdoACADCTB
                        End If
                    End If
                Case 2
                    Me.rdoFLPCP.Checked = True
                    PCPsettings.LastSelectedOption = rdoFLPCP
                    If Not PCPsettings.PcpFile = "" Then
                        If LCase(IO.Path.GetExtension(PCPsettings.PcpFile)) = ".ctb" Then
                            Me.rdoACADCTB.Checked = True
                            PCPsettings.LastSelectedOption = rdoACADCTB
                        End If
                    End If
                ' Mode 3 selects rdoACADCTB whatever the file name or extension; every branch
                ' inside sets the same button and LastSelectedOption.
                Case 3
                    Me.rdoACADCTB.Checked = True
                    PCPsettings.LastSelectedOption = rdoACADCTB
                    If Not PCPsettings.PcpFile = "" Then
                        If LCase(IO.Path.GetExtension(PCPsettings.PcpFile)) = ".pcp" Then
                            If LCase(IO.Path.GetFileName(PCPsettings.PcpFile)) = "fl.pcp" Then
                                Me.rdoACADCTB.Checked = True
                                PCPsettings.LastSelectedOption = rdoACADCTB
                            Else
                                Me.rdoACADCTB.Checked = True
                                PCPsettings.LastSelectedOption = rdoACADCTB
                            End If
                        End If
                    End If
                Case Else
                    Me.rdoNoPCP.Checked = True
                    PCPsettings.LastSelectedOption = rdoNoPCP
            End Select

            'SET LAYER CONFIG PATH
            strTemp.Length = 0
            ' Each of the four folder settings returns an on/off flag and a path in one reply, so
            ' the builder is cleared before each read.
            GetFLConfig(gChannel, FTI_USE_LAYER_CONFIG_FOLDER, lValue, strTemp)
            Me.chkLayerConfigFolder.Checked = CBool(lValue)
            Me.txtLayerConfigFolder.Text = strTemp.ToString

            strTemp.Length = 0
            GetFLConfig(gChannel, FTI_USE_DEFAULT_REDFILE_FOLDER, lValue, strTemp)
            Me.chkUseRedFileFolder.Checked = CBool(lValue)
            Me.txtRedFileFolder.Text = strTemp.ToString

            strTemp.Length = 0
            GetFLConfig(gChannel, FTI_USE_DEFAULT_REDCONFIG_FOLDER, lValue, strTemp)
            Me.chkUseRedOptionsFolder.Checked = CBool(lValue)
            Me.txtRedOptionsFolder.Text = strTemp.ToString

            strTemp.Length = 0
            GetFLConfig(gChannel, FTI_USE_DEFAULT_REDCELL, lValue, strTemp)
            Me.chkUseDefaultRedSymbol.Checked = CBool(lValue)
            Me.txtDefaultRedSymbol.Text = strTemp.ToString

            ' Each path box and browse button is enabled only while its checkbox is on.
            If Me.chkUseRedFileFolder.Checked = True Then
                Me.txtRedFileFolder.Enabled = True
                Me.btnRedFileFolder.Enabled = True
            Else
                Me.txtRedFileFolder.Enabled = False
                Me.btnRedFileFolder.Enabled = False
            End If

            If Me.chkUseRedOptionsFolder.Checked = True Then
                Me.txtRedOptionsFolder.Enabled = True
                Me.btnRedOptionsFolder.Enabled = True
            Else
                Me.txtRedOptionsFolder.Enabled = False
                Me.btnRedOptionsFolder.Enabled = False
            End If

            If Me.chkUseDefaultRedSymbol.Checked = True Then
                Me.txtDefaultRedSymbol.Enabled = True
                Me.btnDefaultRedSymbol.Enabled = True
            Else
                Me.txtDefaultRedSymbol.Enabled = False
                Me.btnDefaultRedSymbol.Enabled = False
            End If

            ' The two link blocks run before the link folder and link symbol settings are read
            ' further down. They therefore use whatever check state those boxes hold at this
            ' point.
            If Me.chkUseLinkFileFolder.Checked = True Then
                Me.txtLinkFileFolder.Enabled = True
                Me.btnLinkFileFolder.Enabled = True
            Else
                Me.txtLinkFileFolder.Enabled = False
                Me.btnLinkFileFolder.Enabled = False
            End If

            If Me.chkUseDefaultLinkSymbol.Checked = True Then
                Me.txtDefaultLinkSymbol.Enabled = True
                Me.btnDefaultLinkSymbol.Enabled = True
            Else
                Me.txtDefaultLinkSymbol.Enabled = False
                Me.btnDefaultLinkSymbol.Enabled = False
            End If

            'Get the Global Defaults Option
            GetFLConfig(gChannel, FTI_APPLY_GLOBAL_SETTINGS, lValue, strTemp)
            Me.chkApplyGlobalDefaults.Checked = CBool(lValue)

            'Get Show View Marks Option
            GetFLConfig(gChannel, FTI_DISPLAY_VIEW_SYMBOLS, lValue, strTemp)
            Me.chkShowViewMarks.Checked = CBool(lValue)

            'Link file folder
            strTemp.Length = 0
            ' The link file folder is read with CFGTYPE.USE_GLOBAL_LINKFILES, and the flag and
            ' path arrive in one reply.
            GetFLConfig(gChannel, CFGTYPE.USE_GLOBAL_LINKFILES, lValue, strTemp)
            Me.chkUseLinkFileFolder.Checked = CBool(lValue)
            Me.txtLinkFileFolder.Text = strTemp.ToString

            strTemp.Length = 0
            GetFLConfig(gChannel, FTI_USE_DEFAULT_LINKCELL, lValue, strTemp)
            Me.chkUseDefaultLinkSymbol.Checked = CBool(lValue)
            Me.txtDefaultLinkSymbol.Text = strTemp.ToString

            ' Restore Link Zoom State
            GetFLConfig(gChannel, FTI_RESTORE_LINK_ZMSTATE, lValue, strTemp)
            Me.chkRestoreLinkZmState.Checked = CBool(lValue)

            ' Right button options
            Me.cboRightClick.Items.Clear()

            ' Load the combo box of available context menu options
            lIntVal = 0
            ' Only tools above 0 get a menu item. lIntVal records the combo index of the last item
            ' whose command equals SingleCommand.
            For Each tool In RightClickContextObj.AllToolsCollection
                If (tool > 0) Then
                    Dim NewObj As New FLContextMenuItem(tool)
                    Me.cboRightClick.Items.Add(NewObj)
                    If NewObj.Command = RightClickContextObj.SingleCommand Then
                        lIntVal = Me.cboRightClick.Items.Count - 1
                    End If
                End If
            Next

            ' A match at index 0 and no match at all both select the first entry.
            If lIntVal > 0 Then
                Me.cboRightClick.SelectedIndex = lIntVal
            Else
                Me.cboRightClick.SelectedIndex = 0
            End If


            'Set the current right click context menu state
            TempContextMenu = RightClickContextObj.CurrentTools

            ' Any action other than None or ExecuteCommand checks the menu option.
            If RightClickContextObj.Action = RightClickAction.ACTION_TYPE.None Then
                Me.chkRightClickNone.Checked = True
            ElseIf RightClickContextObj.Action = RightClickAction.ACTION_TYPE.ExecuteCommand Then
                Me.chkRightClickCmd.Checked = True
            Else
                Me.chkRightClickMenu.Checked = True
            End If

            'Get 3D View
            GetFLConfig(gChannel, FTI_DEFAULT_3D_VIEW, lValue, strTemp)

            ' Only 0, 2, 3 and 4 are mapped. Any other value, including 1, leaves all four buttons
            ' unchanged.
            Select Case lValue
                Case 0 'wireframe
                    Me.rdoWireframe.Checked = True
                Case 2  'Hidden
                    Me.rdoHide.Checked = True
                Case 3 ' shade
                    Me.rdoShade.Checked = True
                Case 4 'shade with wireframe
                    Me.rdoShadeWOutline.Checked = True
            End Select


            ' Coordinates can be toggled only while the status bar box is checked.
            Me.chkShowCoords.Enabled = Me.chkStatusBarOn.Checked

            'Font Path
            If Me.chkUseCadFonts.Checked = True Then
                ' The font folders, the font library and their buttons follow chkUseCadFonts. The
                ' remove button also needs a selected folder.
                Me.lstFontPath.Enabled = True
                Me.btnCadFontPath.Enabled = True
                Me.txtFontLibrary.Enabled = True
                Me.btnDGNFontLibrary.Enabled = True
                If Me.lstFontPath.SelectedIndex > -1 Then
                    Me.btnRemoveFontPath.Enabled = True
                Else
                    Me.btnRemoveFontPath.Enabled = False
                End If
            Else
                Me.lstFontPath.Enabled = False
                Me.btnRemoveFontPath.Enabled = False
                Me.btnCadFontPath.Enabled = False
                Me.txtFontLibrary.Enabled = False
                Me.btnDGNFontLibrary.Enabled = False
            End If

            Me.chkUseFunctionToolBar.Checked = gVars.UseFunctionToolbar
            Me.chkUseLinkToolBar.Checked = gVars.UseLinkToolbar
            Me.chkUseRedlineToolBar.Checked = gVars.UseRedlineToolbar
            Me.chkUseRedEntityToolbar.Checked = gVars.UseRedEntityToolbar
            Me.chkUseFilesTab.Checked = gVars.UseFilesTab
            Me.chkUseGroupsTab.Checked = gVars.UseGroupsTab
            Me.chkUseLastViewedTab.Checked = gVars.UseLastViewedTab
            Me.chkUseLayersTab.Checked = gVars.UseLayersTab
            Me.chkUsePreviewTab.Checked = gVars.UsePreviewTab
            Me.chkUseViewsTab.Checked = gVars.UseViewsTab
            Me.chkUseOverLookTab.Checked = gVars.UseOverLookTab
            ' UseRedlineEntitiesTab is numeric, so any nonzero value checks the tab box.
            Me.chkUseRedlineEntitiesTab.Checked = CBool(gVars.UseRedlineEntitiesTab)

            'Redline editing of redline symbols enhancement
            If gVars.UseRedlineEntitiesTab = USE_TAB.RedlineEditOnly Then
                ' RedlineEditOnly selects the edit-only button. Every other value, including 0
                ' when the tab is off, selects the redline-on button.
                Me.rdoRedEntUseEditOnly.Checked = True
                Me.rdoRedEntUseRedOn.Checked = False
            Else
                Me.rdoRedEntUseEditOnly.Checked = False
                Me.rdoRedEntUseRedOn.Checked = True
            End If

            Me.chkUseSymbolsTab.Checked = gVars.UseSymbolsTab

            ' The files-tab box controls whether its three list options can be changed.
            If chkUseFilesTab.Checked = True Then
                Me.chkSmartListOn.Enabled = True
                Me.chkPreserveCase.Enabled = True
                Me.chkExplorerSort.Enabled = True
            Else
                Me.chkSmartListOn.Enabled = False
                Me.chkPreserveCase.Enabled = False
                Me.chkExplorerSort.Enabled = False
            End If

            ' The groups-tab box controls, in the same way, the smart groups folder box, its label
            ' and its browse button.
            If chkUseGroupsTab.Checked = True Then
                Me.txtSmartGroups.Enabled = True
                Me.Label3.Enabled = True
                Me.btnSGBrowse.Enabled = True
            Else
                Me.txtSmartGroups.Enabled = False
                Me.Label3.Enabled = False
                Me.btnSGBrowse.Enabled = False
            End If

            'Load the Theme Combobox
            Me.cboTheme.Items.Add(eStyle.Office2007Black.ToString)
            ' Theme names are added as strings from the eStyle enum, so the selection below
            ' matches on the text of gVars.Theme.ToString.
            Me.cboTheme.Items.Add(eStyle.Office2007Blue.ToString)
            Me.cboTheme.Items.Add(eStyle.Office2007Silver.ToString)
            Me.cboTheme.Items.Add(eStyle.Office2007VistaGlass.ToString)
            Me.cboTheme.Items.Add(eStyle.Office2010Black.ToString)
            Me.cboTheme.Items.Add(eStyle.Office2010Blue.ToString)
            Me.cboTheme.Items.Add(eStyle.Office2010Silver.ToString)
            Me.cboTheme.Items.Add(eStyle.VisualStudio2010Blue.ToString)
            Me.cboTheme.Items.Add(eStyle.Windows7Blue.ToString)

            ' Theme Selection
            Me.cboTheme.SelectedItem = gVars.Theme.ToString

            'Use a theme tint toget colors on the icons of the ribbon
            If gVars.ThemeTint = Color.Empty Then
                ' Color.Empty means no tint. The color button is set only when a tint is present.
                Me.chkUseThemeTint.Checked = False
            Else
                Me.btnThemeTintColor.SelectedColor = gVars.ThemeTint
                Me.chkUseThemeTint.Checked = True
            End If

            ' DisableBanner defaults to 0, so the banner box starts checked when the key is
            ' missing.
            If CBool(FLUser.ReadInt("DisableBanner", 0)) = False Then

                Me.chkEnableBanner.Checked = True
            Else
                Me.chkEnableBanner.Checked = False
            End If

            Select Case IxriVio.GetOSVersion
                Case OS.Unknown, OS.Vista, OS.Win2008Server, OS.Win7
                    ' Glass is offered only for the OS values listed. On any other OS the box is
                    ' disabled and its Checked value is left as it was.
                    Me.chkEnableGlass.Checked = gVars.UseWindowsGlassForForms
                Case Else
                    'Unable to use form glass
                    chkEnableGlass.Enabled = False

            End Select

            ' Visibility depends on a network install and Enabled on admin rights, so a non-admin
            ' on a network install sees the template controls greyed out.
            Me.btnCreateUserSettingsTemplate.Visible = gVars.IsNetwork
            Me.Label2.Visible = gVars.IsNetwork
            Me.PanelEx27.Visible = gVars.IsNetwork
            Me.btnCreateUserSettingsTemplate.Enabled = flPerm.IsAdmin
            Me.Label2.Enabled = flPerm.IsAdmin
            Me.PanelEx27.Enabled = flPerm.IsAdmin

            'Decimal Places on Measure
            GetFLConfig(gChannel, FTI_MEASURE_DECIMAL_PLACES, lValue, strTemp)
            ' Decimal places for measurements are shown as plain text.
            Me.txtMeasureDecimalPlaces.Text = lValue.ToString

        Catch ex As Exception
            ' The third, optional argument is omitted. The Finally block still clears
            ' InGetSettings afterwards.
            HandleError(True, ex, , "GetOptions")
        Finally
            InGetSettings = False
        End Try

    End Sub


End Class
