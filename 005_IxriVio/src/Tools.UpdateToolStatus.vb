Option Explicit On

Imports System.Drawing.Color
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices
Imports System.IO


Partial Module Tools

    'Reports whether UpdateToolStatus is currently running

    ''' <summary>
    ''' Refreshes enabled, checked and visible states of menu and toolbar items from the document
    ''' status and user permissions. ToolGroup is a flag set, and only the selected groups are
    ''' touched. TOOL_GROUP.All always runs every group, even if its bits do not cover them.
    ''' </summary>
    Sub UpdateToolStatus(Optional ByVal ToolGroup As TOOL_GROUP = TOOL_GROUP.All)

        ' During shutdown the form and its tools may be going away, so nothing is updated.
        If gVars.IsShuttingDown Then
            DebugOutput("in UpdateToolStatus - bailing due to shut down")
            Exit Sub
        End If
        DebugOutput("in UpdateToolStatus")

        Dim DwgName As New System.Text.StringBuilder(256)

        Dim bNoDwg, bAsBlank, TextFindOK, bRasterAnno, bIsCAD3D As Integer
        Dim TempResult, TempResult1, TempResult3, TempResult7, TempResult8, TempResult9, TempResult10 As Integer
        Dim TempResult12, TempResult13, TempResult14, TempResult15, TempResult16, TempResult17 As Integer
        Dim TempResult18, TempResult20, TempResult21, TempResult22, TempResult23, TempResult24 As Integer
        Dim RedSelectEnabled, PageCount, CurPageNumber As Integer
        Dim MonoVectorNo, ClipboardDataOK, Rotate3DOK, EntityIndex As Integer
        Dim RedlineGroupEnabled, LinkGroupEnabled As Boolean

        'variables for buttons
        'nothing currently loaded
        Dim iNoFileLoaded As Integer
        Dim iVectorAvailable As Integer
        Dim iRasterAvailable As Integer
        Dim iPreviousViewAvailable, iHasLayers, iHasSavedView, iHasViewPoint, iCanRotate As Integer
        Dim iCurDrawingType As Integer
        Dim MyString As String

        ' Before the menu exists there are no items to look up by name.
        If MenuHasBeenCreated = False Then Exit Sub

        Dim Menuz = frmMain.MainMenu
        Dim Toolbarz As DotNetBarManager = frmMain.DotNetBarManager1

        Dim ToolBarMaker As New ThisTool(Toolbarz)

        Dim tempstring As String = ""

        Try

            ' tempstring records the last step reached, and the Catch puts it in the error report
            ' to show where a failure happened.
            tempstring = "Before setting Variables"
            IsUpdatingTools = True
            DebugOutput("UpdateToolStatus: GalriNex calls begin")

            GetFLStatus(gChannel, 16)
            TempResult15 = GetFLStatus(gChannel, 41)
            TempResult14 = GetFLStatus(gChannel, 31)
            TempResult16 = GetFLStatus(gChannel, 32)
            TempResult17 = GetFLStatus(gChannel, 33)
            TempResult21 = GetFLStatus(gChannel, 43)
            TempResult20 = GetFLStatus(gChannel, 28)
            TempResult18 = GetFLStatus(gChannel, 40)
            TempResult22 = GetFLStatus(gChannel, 44)
            GetFLStatus(gChannel, 5)
            GetFLStatus(gChannel, 3)
            TempResult10 = GetFLStatus(gChannel, 49)
            iPreviousViewAvailable = GetFLStatus(gChannel, 27)
            TempResult13 = GetFLStatus(gChannel, 19)
            TempResult1 = GetFLStatus(gChannel, 20)
            iHasLayers = GetFLStatus(gChannel, 21)
            DebugOutput("UpdateToolStatus: GalriNex calls 2")
            iHasSavedView = GetFLStatus(gChannel, 22)
            iHasViewPoint = GetFLStatus(gChannel, 23)
            MonoVectorNo = GetFLStatus(gChannel, 48)
            TempResult7 = GetFLStatus(gChannel, 52)
            TempResult23 = GetFLStatus(gChannel, 53)
            bRasterAnno = GetFLStatus(gChannel, 25)
            TempResult8 = GetFLStatus(gChannel, 36)
            GetFLStatus(gChannel, 37)
            TempResult9 = GetFLStatus(gChannel, 38)
            TempResult24 = GetFLStatus(gChannel, 39)
            ClipboardDataOK = GetFLStatus(gChannel, 57)
            RedSelectEnabled = GetFLStatus(gChannel, 89)
            TempResult3 = GetFLStatus(gChannel, 81)
            bIsCAD3D = GetFLStatus(gChannel, 88)
            Rotate3DOK = GetFLStatus(gChannel, 99)
            TempResult12 = GetFLStatus(gChannel, 78)
            PageCount = GetFLStatus(gChannel, 86)
            CurPageNumber = GetFLStatus(gChannel, 58)
            GetFLStatus(gChannel, 101)
            iCurDrawingType = GetFLStatus(gChannel, 47)
            iCanRotate = GetFLStatus(gChannel, 107)

            tempstring = "After setting Variables"

            ' Type 3 is loaded but neither vector nor raster. Any value outside 0 to 3 leaves all
            ' three flags at their default of 0, so even iNoFileLoaded is not set.
            Select Case iCurDrawingType
                Case 0
                    iNoFileLoaded = 1
                    iVectorAvailable = 0
                    iRasterAvailable = 0


                Case 1
                    iNoFileLoaded = 0
                    iVectorAvailable = 1
                    iRasterAvailable = 0


                Case 2
                    iNoFileLoaded = 0
                    iRasterAvailable = 1
                    iVectorAvailable = 0


                Case 3
                    iNoFileLoaded = 0
                    iRasterAvailable = 0
                    iVectorAvailable = 0

            End Select

            tempstring = "before GetDwgName"
            DebugOutput("UpdateToolStatus: GalriNex calls 5")

            GetDwgName(gChannel, DwgName)
            ' With no drawing name, PageCount is forced to 0, so every page command stays off.
            ' bAsBlank also stays 0, which leaves TextFindOK off and skips the file-type query.
            If DwgName.Length = 0 Then
                bNoDwg = 0
                bAsBlank = 0
                PageCount = 0
                MyString = ""
            Else
                bNoDwg = 1  'file name found
                MyString = DwgName.ToString()
                bAsBlank = GetFLStatus(gChannel, 98)
                DebugOutput("UpdateToolStatus: CurFileType = " & bAsBlank.ToString)
            End If

            DebugOutput("UpdateToolStatus: GalriNex calls completed")

            ' Text search is offered only for file types 1 and 2; every other type leaves
            ' TextFindOK at 0.
            If bAsBlank = 1 Or bAsBlank = 2 Then
                DebugOutput("UpdateToolStatus: TextFindOK = 1")
                TextFindOK = 1
            End If

            'Menu file items

            tempstring = "before function group"
            If (ToolGroup And TOOL_GROUP.Functions) = TOOL_GROUP.Functions Or ToolGroup = TOOL_GROUP.All Then
                ' Throughout, an Integer product acts as a logical AND: any zero factor disables
                ' the item. Any nonzero result converts to True when assigned to Enabled or
                ' Checked.
                ToolBarMaker("ID_OpenFile").Enabled = ((CInt(flPerm.FileOpenOK)))

                ' Tabbed MDI mode has no free-floating child windows, so the window arranging
                ' commands are turned off.
                If gVars.UseMDITabs Then
                    ToolBarMaker("mAutoTile").Enabled = False
                    ToolBarMaker("ID_Cascade").Enabled = False
                    ToolBarMaker("ID_Tile").Enabled = False
                    ToolBarMaker("ID_TileVertical").Enabled = False
                    ToolBarMaker("mArrangeIcons").Enabled = False


                Else
                    ToolBarMaker("ID_Cascade").Enabled = True
                    ToolBarMaker("ID_Tile").Enabled = True
                    ToolBarMaker("mAutoTile").Enabled = True
                    ToolBarMaker("ID_TileVertical").Enabled = True
                    ToolBarMaker("mArrangeIcons").Enabled = True

                End If

                ToolBarMaker("mSaveLastDirectory").Checked = gVars.UseLastDir

                ToolBarMaker("mOpenFilesInNewWindow").Checked = gVars.OpenFilesInNewWindow

                ToolBarMaker("mCreateCatalog").Enabled = ((CInt(flPerm.CreateCatalogOK)))

                ToolBarMaker("mFind").Enabled = (TextFindOK)


                ' Login is shown only on a network install with NetworkCountType 0 and permission
                ' to change user; otherwise it is hidden.
                If flPerm.ChangeUserOK And FLData.NetworkCountType = 0 And gVars.IsNetwork Then
                    ToolBarMaker("mLogin").Visible = True
                Else
                    ToolBarMaker("mLogin").Visible = False
                End If

                ToolBarMaker("mChangePassword").Visible = flPerm.ChangePassword

                ToolBarMaker("mCopyBitmap").Enabled = ((CInt(bNoDwg * flPerm.CopyClipOK)))
                ToolBarMaker("mCopyBWVector").Enabled = ((CInt(bNoDwg * iVectorAvailable * flPerm.CopyClipOK)))
                ToolBarMaker("mCopyVector").Enabled = ((CInt(bNoDwg * iVectorAvailable * flPerm.CopyClipOK)))
                ToolBarMaker("mCopyData").Enabled = ((CInt(bNoDwg * flPerm.CopyClipOK * iNoFileLoaded)))
                ToolBarMaker("mClipboardDataOptions").Enabled = ((CInt(bNoDwg * flPerm.CopyClipOK * ClipboardDataOK)))
                ToolBarMaker("mDisplayFileSize").Checked = gVars.DisplayFileSize


                ToolBarMaker("mFileInfo").Enabled = ((CInt(bNoDwg * TempResult7)))
                ToolBarMaker("mBlockAttributeList").Enabled = ((CInt(TempResult8)))
                ToolBarMaker("mObjectData").Enabled = ((CInt(bIsCAD3D)))


                ToolBarMaker("mOptionsDlg").Enabled = ((CInt(flPerm.ConfigOK)))


                ToolBarMaker("mUseTabs").Checked = (gVars.UseMDITabs)

                ToolBarMaker("ID_Print").Enabled = IsOKToPrint()
                ToolBarMaker("ID_OverLook").Enabled = True
                ToolBarMaker("ID_Launch").Enabled = ((CInt(flPerm.LaunchOK)))
                ' E-mail needs both an available MAPI object and the e-mail permission.
                ToolBarMaker("ID_SendMail").Enabled = ((CInt(MapiObj.IsAvailable)) * flPerm.EmailOK)

                ToolBarMaker("ID_Compare").Enabled = (bNoDwg)
                ToolBarMaker("ID_3DRotate").Enabled = ((CInt(Rotate3DOK * bNoDwg)))
                ToolBarMaker("ID_Blocks").Enabled = ((CInt(TempResult1 * bNoDwg)))

                ToolBarMaker("ID_ContrastDark").Enabled = ((CInt(iRasterAvailable * bNoDwg)))
                ToolBarMaker("ID_ContrastDark").Checked = False

                ToolBarMaker("ID_ContrastDarkest").Enabled = ((CInt(iRasterAvailable * bNoDwg)))
                ToolBarMaker("ID_ContrastDarkest").Checked = False

                ToolBarMaker("ID_ContrastLight").Enabled = ((CInt(iRasterAvailable * bNoDwg)))
                ToolBarMaker("ID_ContrastLight").Checked = False

                ToolBarMaker("ID_ContrastLightest").Enabled = ((CInt(iRasterAvailable * bNoDwg)))
                ToolBarMaker("ID_ContrastLightest").Checked = False

                ' All four contrast items are unchecked above, so at most one ends up checked.
                ' Values 2 to 5 pick one; any other value leaves none checked.
                Select Case TempResult23
                    Case 2
                        ToolBarMaker("ID_ContrastLightest").Checked = True

                    Case 3
                        ToolBarMaker("ID_ContrastLight").Checked = True

                    Case 4
                        ToolBarMaker("ID_ContrastDark").Checked = True

                    Case 5
                        ToolBarMaker("ID_ContrastDarkest").Checked = True

                End Select


                ToolBarMaker("ID_DefaultLayerConfig").Enabled = ((CInt(iHasLayers * flPerm.LayerConfigOK * flPerm.LayerManipulateOK)))
                ToolBarMaker("ID_GrayScale").Enabled = ((CInt(TempResult7 * bNoDwg)))

                ToolBarMaker("ID_GrayScale").Checked = ((CInt(TempResult12)))
                TempResult = GetFLStatus(gChannel, 78)

                If TempResult = 1 Then
                    ToolBarMaker("ID_GrayScale").Checked = True
                Else
                    ToolBarMaker("ID_GrayScale").Checked = False
                End If

                ToolBarMaker("ID_InitialView").Checked = ((CInt(GetFLStatus(gChannel, 7))))

                ToolBarMaker("ID_InvertRaster").Enabled = ((CInt(bNoDwg * iRasterAvailable)))


                ToolBarMaker("ID_Layers").Enabled = ((CInt(iHasLayers * (flPerm.LayerManipulateOK))))

                ToolBarMaker("ID_MonoVector").Enabled = ((CInt(iVectorAvailable * bNoDwg)))
                ToolBarMaker("ID_MonoVector").Checked = ((CInt(MonoVectorNo)))

                ' Every page command is disabled first, and then only the ones that fit the
                ' position are enabled. Example: with PageCount 5 and CurPageNumber 1, Go To, Next
                ' and Last come on, while First and Previous stay off. A one-page file enables
                ' none of them.
                ToolBarMaker("ID_FirstPage").Enabled = False
                ToolBarMaker("ID_GoToPage").Enabled = False
                ToolBarMaker("ID_LastPage").Enabled = False
                ToolBarMaker("ID_NextPage").Enabled = False
                ToolBarMaker("ID_PreviousPage").Enabled = False
                If PageCount > 1 Then
                    ToolBarMaker("ID_GoToPage").Enabled = True
                    If CurPageNumber > 1 Then
                        ToolBarMaker("ID_FirstPage").Enabled = True
                        ToolBarMaker("ID_PreviousPage").Enabled = True
                    End If
                    If CurPageNumber < PageCount Then
                        ToolBarMaker("ID_LastPage").Enabled = True
                        ToolBarMaker("ID_NextPage").Enabled = True
                    End If
                End If

                ToolBarMaker("ID_Pan").Enabled = ((CInt(TempResult7 * bNoDwg)))

                ' File types 28 and 29 show "Sheets...", which stays disabled unless status 93 is
                ' at least 2. Other types show "Layouts..." only when status 93 is above 2. With
                ' exactly 2 they fall to "Paper Space", which is enabled by status 81 and checked
                ' from status 80.
                If bAsBlank = 28 Or bAsBlank = 29 Then
                    ToolBarMaker("ID_PaperSpace").Text = "Sheets..."
                    ToolBarMaker("ID_PaperSpace").Enabled = ((CInt(bNoDwg)))
                    ToolBarMaker("ID_PaperSpace").Checked = False
                    TempResult = GetFLStatus(gChannel, 93)
                    If TempResult < 2 Then
                        ToolBarMaker("ID_PaperSpace").Enabled = False
                    End If
                Else
                    TempResult = GetFLStatus(gChannel, 93)
                    If TempResult > 2 Then
                        ToolBarMaker("ID_PaperSpace").Text = "Layouts..."
                        ToolBarMaker("ID_PaperSpace").Enabled = ((CInt(bNoDwg)))
                        ToolBarMaker("ID_PaperSpace").Checked = False
                    Else
                        ToolBarMaker("ID_PaperSpace").Text = "Paper Space"
                        ToolBarMaker("ID_PaperSpace").Enabled = ((CInt(bNoDwg * TempResult3)))
                        TempResult = GetFLStatus(gChannel, 80)
                        If TempResult = 1 Then
                            ToolBarMaker("ID_PaperSpace").Checked = True
                        Else
                            ToolBarMaker("ID_PaperSpace").Checked = False
                        End If
                    End If
                End If

                ToolBarMaker("ID_Redraw").Enabled = ((CInt(bNoDwg)))
                ToolBarMaker("ID_RotateRight").Enabled = ((CInt(iCanRotate * bNoDwg)))
                ToolBarMaker("ID_RotateLeft").Enabled = ((CInt(iCanRotate * bNoDwg)))

                ToolBarMaker("ID_Rotate0").Enabled = ((CInt(iCanRotate * bNoDwg)))
                ToolBarMaker("ID_Rotate180").Enabled = ((CInt(iCanRotate * bNoDwg)))
                ToolBarMaker("ID_Rotate270").Enabled = ((CInt(iCanRotate * bNoDwg)))
                ToolBarMaker("ID_Rotate90").Enabled = ((CInt(iCanRotate * bNoDwg)))

                ToolBarMaker("ID_StoredViews").Enabled = ((CInt(iHasSavedView)))
                ToolBarMaker("ID_ViewPoint").Enabled = ((CInt(iHasViewPoint)))

                ToolBarMaker("ID_ZoomExtents").Enabled = ((CInt(TempResult10 * bNoDwg)))
                ToolBarMaker("ID_ZoomIn").Enabled = ((CInt(TempResult10 * bNoDwg)))
                ToolBarMaker("ID_ZoomLimits").Enabled = ((CInt(TempResult13)))
                ToolBarMaker("ID_ZoomOut").Enabled = ((CInt(TempResult10 * bNoDwg)))
                ToolBarMaker("ID_ZoomPrevious").Enabled = ((CInt(iPreviousViewAvailable)))

                ToolBarMaker("ID_AssocFiles").Enabled = ((CInt(bNoDwg * bRasterAnno)))
                ToolBarMaker("ID_CalcCombDist").Enabled = ((CInt(bNoDwg * TempResult7)))
                ToolBarMaker("ID_CalcDist").Enabled = ((CInt(bNoDwg * TempResult7)))
                ToolBarMaker("ID_CalcPolyArea").Enabled = ((CInt(bNoDwg * TempResult7)))
                ToolBarMaker("ID_CalibrateMeasure").Enabled = ((CInt(bNoDwg * TempResult7)))
                ToolBarMaker("ID_BlockAttr").Enabled = ((CInt(bNoDwg * TempResult8)))
                ToolBarMaker("ID_GetDBLinks").Enabled = ((CInt(bNoDwg * TempResult9)))
                ToolBarMaker("ID_GetExtData").Enabled = ((CInt(bNoDwg * TempResult24)))
                ToolBarMaker("ID_IdentifyEntity").Enabled = ((CInt(bNoDwg * TempResult24)))

                ToolBarMaker("ID_Config").Enabled = ((CInt(flPerm.ConfigOK)))

                ' Item 51 writes the 3D display mode into TempResult and text into DwgName. The
                ' buffer is reused below, which is why it is cleared there. Modes 0, 2, 3 and 4
                ' each check one item; any other value leaves all four unchecked.
                Call GetFLConfig(gChannel, 51, TempResult, DwgName)
                If FLData.IsFLProfessional = 1 Then
                    ToolBarMaker("ID_3D_DisplayMode").Visible = True
                    ToolBarMaker("ID_3D_WireFrame").Checked = False
                    ToolBarMaker("ID_3D_Hide").Checked = False
                    ToolBarMaker("ID_3D_Shade").Checked = False
                    ToolBarMaker("ID_3D_ShadeWOutline").Checked = False
                    Select Case TempResult
                        Case 0      'wireframe

                            ToolBarMaker("ID_3D_WireFrame").Checked = True


                        Case 2      'hide

                            ToolBarMaker("ID_3D_Hide").Checked = True


                        Case 3      'shade
                            ToolBarMaker("ID_3D_Shade").Checked = True


                        Case 4      'Shade w/outlines
                            ToolBarMaker("ID_3D_ShadeWOutline").Checked = True

                    End Select
                Else
                    ToolBarMaker("ID_3D_DisplayMode").Visible = False
                End If

                ToolBarMaker("mUseWin7Glass").Checked = gVars.UseWindowsGlassForForms

                ' LayerObj may not exist yet; when it does, it follows the same rule as the Layers
                ' command.
                If Not (LayerObj Is Nothing) Then
                    LayerObj.Enabled = ((CInt(iHasLayers * (flPerm.LayerManipulateOK))))
                End If
            End If


            tempstring = "before redline group"
            If (ToolGroup And TOOL_GROUP.Redline) = TOOL_GROUP.Redline Or ToolGroup = TOOL_GROUP.All Then
                Dim RL_LayerName As String = ""
                Dim iRL_LayerVisible As Integer
                Dim RL_LayerStatusText As String = ""

                Dim RL_GroupName As String = ""
                Dim iRL_GroupOn As Integer

                'See if Current Redline Layer is Visible.
                DwgName.Length = 0
                TempResult = GetRedLayerSettings(gChannel, "", 0, DwgName)
                If TempResult = 1 Then
                    RL_LayerName = DwgName.ToString
                    'Active RL Layer found return layer name. Now get current layers Visibility
                    DwgName.Length = 0
                    TempResult = GetRedLayerSettings(gChannel, RL_LayerName, 1, DwgName)
                    ' Layer visibility comes back as text, and only "1" counts as visible.
                    If DwgName.ToString = "1" Then
                        iRL_LayerVisible = 1
                    End If
                End If
                'If Not iRL_LayerVisible then we have an invisible layer status.
                If iRL_LayerVisible = 0 Then
                    RL_LayerStatusText = "Disabled - Current Layer is Off"
                End If

                'See if Current Comment Group is known and Visible
                DwgName.Length = 0
                TempResult = GetRedlineGroupProperties(gChannel, "", 0, DwgName) 'just checks if an active group name is found
                If TempResult = 1 Then
                    RL_GroupName = DwgName.ToString
                    ' Only a group that is found, named and reported off blocks drawing. An empty
                    ' name, or a failed lookup, counts as visible.
                    If RL_GroupName = "" Then
                        'If it is Null no known Comment Group is Current.
                        iRL_GroupOn = 1  'proceed as if Group Visible
                    Else
                        'else it has a known name, now see if this group is visible
                        DwgName.Length = 0
                        TempResult = GetRedlineGroupProperties(gChannel, RL_GroupName, 6, DwgName)
                        If DwgName.ToString = "1" Then
                            iRL_GroupOn = 1  'If this group is visible, set iRL_GroupOn flag.
                        End If
                    End If
                Else
                    iRL_GroupOn = 1  'getting groupName failed, proceed as if Group Visible
                End If

                'If Not iRL_GroupOn then we have an invisible group status.
                If iRL_GroupOn = 0 Then
                    If iRL_LayerVisible = 0 Then
                        RL_LayerStatusText = "Disabled - Current Layer and Comment Group are Off"
                    Else
                        RL_LayerStatusText = "Disabled - Current Comment Group is Off"
                    End If
                End If


                ' A compare window never allows redline editing, whatever the permissions or edit
                ' mode.
                If FL_Wind_Collection.WindowIsCompare(gChannel) Then
                    RedlineGroupEnabled = False
                Else
                    ' This Integer product lands in a Boolean, so any nonzero value means enabled.
                    ' In later products True counts as -1, so a negative result is still nonzero
                    ' and still enables.
                    RedlineGroupEnabled = CInt(gVars.RedlineEditIsOn * bNoDwg * TempResult7 * flPerm.MakeRedOK)
                End If

                ToolBarMaker("mOptionsRedline").Enabled = ((CInt(gVars.RedlineEditIsOn * TempResult7 * flPerm.RedGlobalPrefOK)))
                ToolBarMaker("mAutoFill").Enabled = (RedlineGroupEnabled)
                ToolBarMaker("mAutoFill").Checked = ((CInt(TempResult15)))
                ToolBarMaker("mSolidFill").Enabled = (RedlineGroupEnabled)
                ToolBarMaker("mSolidFill").Checked = ((CInt(TempResult17)))
                ToolBarMaker("mDisplaySolidEntities").Enabled = (RedlineGroupEnabled)
                ToolBarMaker("mDisplaySolidEntities").Checked = ((CInt(TempResult14)))
                ToolBarMaker("mHighlightFill").Enabled = (RedlineGroupEnabled)
                ToolBarMaker("mHighlightFill").Checked = ((CInt(TempResult16)))
                ToolBarMaker("mHatchPatern").Enabled = ((CInt(RedlineGroupEnabled * TempResult21)))
                ToolBarMaker("mFilePreferences").Enabled = (RedlineGroupEnabled)
                ToolBarMaker("ID_AdditionalRedlineFiles").Enabled = (RedlineGroupEnabled)

                'if the current layer is invisible or the current comment Group is Off, disable
                'specific tooltips that can't be used
                With ToolBarMaker("ID_R_Arcs")
                    ' Drawing tools also need the current layer visible and the comment group on.
                    ' The tooltip goes back to the item text when both are on, so an old
                    ' "Disabled" reason does not stay after the layer or group is switched back
                    ' on.
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ' Arc sub-commands, like the other non-drawing redline items, check only the group
                ' flag, not layer or group visibility.
                ToolBarMaker("ID_R_Arc_3P").Enabled = (RedlineGroupEnabled)
                ToolBarMaker("ID_R_Arc_CP").Enabled = (RedlineGroupEnabled)
                ToolBarMaker("ID_R_Arc_SER").Enabled = (RedlineGroupEnabled)

                With ToolBarMaker("ID_R_Box")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ToolBarMaker("ID_R_Capture").Enabled = (RedlineGroupEnabled)

                With ToolBarMaker("ID_R_Circle")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ToolBarMaker("ID_R_Cloud")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With


                ToolBarMaker("ID_R_CreateDWG").Enabled = ((CInt(RedlineGroupEnabled * TempResult21)))

                ' MyString is empty when no drawing is open, so the label then ends with no
                ' extension. Any extension starting with .DWG is shown as plain .DWG, e.g. ".DWGX"
                ' becomes ".DWG". Path.GetExtension can throw on invalid path characters; that
                ' lands in the Catch below.
                Dim SourceFileType As String = UCase(Path.GetExtension(MyString))
                If SourceFileType.StartsWith(".DWG") Then SourceFileType = ".DWG"
                ToolBarMaker("ID_R_CreateDWG").Text = "Create Redline " & SourceFileType


                ToolBarMaker("ID_R_CreateSymbol").Enabled = (RedlineGroupEnabled)
                ToolBarMaker("ID_R_DeleteFile").Enabled = ((CInt(RedlineGroupEnabled * TempResult21 * flPerm.DeleteRedOK)))
                ToolBarMaker("ID_DisplayViewMarks").Enabled = (gVars.RedlineViewIsOn)
                ' Edit mode can be toggled without edit mode already on; it only needs status 52
                ' and the redline permission.
                ToolBarMaker("ID_R_EditMode").Enabled = ((CInt(TempResult7 * flPerm.MakeRedOK)))

                ToolBarMaker("ID_R_EditMode").Checked = (gVars.RedlineEditIsOn)
                ToolBarMaker("ID_R_Fill").Enabled = (RedlineGroupEnabled)
                ToolBarMaker("ID_R_Hatch").Enabled = (RedlineGroupEnabled)

                With ToolBarMaker("ID_R_InsertSymbol")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ToolBarMaker("ID_R_Leader")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ToolBarMaker("ID_R_Line")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ToolBarMaker("ID_R_Note")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ' Redline viewing needs status 52 and view permission, not an open drawing name.
                ToolBarMaker("ID_R_On").Enabled = ((CInt(TempResult7 * flPerm.ViewRedOK)))
                ToolBarMaker("ID_R_On").Checked = (gVars.RedlineViewIsOn)
                ToolBarMaker("ID_R_Ortho").Enabled = (RedlineGroupEnabled)

                ToolBarMaker("ID_R_PlaceViewMark").Enabled = (RedlineGroupEnabled)
                With ToolBarMaker("ID_R_Pline")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ToolBarMaker("ID_R_FilePref").Enabled = ((CInt(RedlineGroupEnabled * flPerm.RedPrefOK)))

                ToolBarMaker("ID_R_SelectEntity").Enabled = (RedlineGroupEnabled)
                ' Status 89 is shared with the link group: 1 checks redline Select Entity and 2
                ' checks link Select Entity. Any other value checks neither.
                If RedSelectEnabled = 1 Then
                    ToolBarMaker("ID_R_SelectEntity").Checked = True
                Else
                    ToolBarMaker("ID_R_SelectEntity").Checked = False
                End If

                With ToolBarMaker("ID_R_Sketch")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ToolBarMaker("ID_R_Sticky")
                    .Enabled = ((CInt(RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)))
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ToolBarMaker("ID_R_UndoDelete").Enabled = ((CInt(RedlineGroupEnabled * GetFLStatus(gChannel, 94))))

                ' Each redline entity item is looked up by its GlobalName and follows the group
                ' flag.
                For EntityIndex = 0 To frmMain.RedEntity.Items.Count - 1
                    ToolBarMaker.Item(frmMain.RedEntity.Items(EntityIndex).GlobalName).Enabled = (RedlineGroupEnabled)
                Next EntityIndex

                ' Symbols are turned off only when the drawing type reports no file. SymbolObj may
                ' not exist yet.
                If Not (SymbolObj Is Nothing) Then
                    If iNoFileLoaded = 1 Then
                        SymbolObj.SymbolsEnabled = False
                    Else
                        SymbolObj.SymbolsEnabled = True
                    End If
                End If

            End If


            tempstring = "before link group"
            If (ToolGroup And TOOL_GROUP.Link) = TOOL_GROUP.Link Or ToolGroup = TOOL_GROUP.All Then
                ' A compare window never allows link editing, whatever the permissions or edit
                ' mode.
                If FL_Wind_Collection.WindowIsCompare(gChannel) Then
                    LinkGroupEnabled = False
                Else
                    LinkGroupEnabled = CInt(gVars.LinkEditIsOn * bNoDwg * TempResult7 * flPerm.MakeLinkOK)
                End If
                ToolBarMaker.Item("ID_L_Box").Enabled = (LinkGroupEnabled)
                ToolBarMaker.Item("ID_L_Circle").Enabled = (LinkGroupEnabled)
                ToolBarMaker.Item("ID_L_Cloud").Enabled = (LinkGroupEnabled)
                ToolBarMaker("ID_L_DeleteFile").Enabled = ((CInt(LinkGroupEnabled * TempResult22 * flPerm.DeleteLinkOK)))
                ToolBarMaker("mL_DeleteFile").Enabled = ((CInt(LinkGroupEnabled * TempResult22 * flPerm.DeleteLinkOK)))
                ' Link edit mode can be toggled with only the permission, so the user can switch
                ' it on before the other link tools enable.
                ToolBarMaker("ID_L_EditMode").Enabled = ((CInt(flPerm.MakeLinkOK)))

                ToolBarMaker("ID_L_EditMode").Checked = (gVars.LinkEditIsOn)
                ToolBarMaker.Item("ID_L_On").Enabled = ((CInt(TempResult7 * flPerm.ViewLinkOK)))
                ToolBarMaker("ID_L_On").Checked = (gVars.LinkViewIsOn)
                ToolBarMaker("ID_L_Polyline").Enabled = (LinkGroupEnabled)
                ToolBarMaker("ID_L_Symbol").Enabled = (LinkGroupEnabled)
                ' Link navigation depends on link viewing being on and on status 28, not on edit
                ' mode.
                ToolBarMaker.Item("ID_L_Previous").Enabled = ((CInt(gVars.LinkViewIsOn * TempResult20)))
                ToolBarMaker.Item("ID_L_FirstLink").Enabled = ((CInt(gVars.LinkViewIsOn * TempResult20)))
                ToolBarMaker.Item("ID_L_History").Enabled = ((CInt(gVars.LinkViewIsOn * TempResult20)))

                ToolBarMaker.Item("ID_L_SelectEntity").Enabled = (LinkGroupEnabled)
                If RedSelectEnabled = 2 Then
                    ToolBarMaker("ID_L_SelectEntity").Checked = True
                Else
                    ToolBarMaker("ID_L_SelectEntity").Checked = False
                End If
                ToolBarMaker("ID_L_ShowHidden").Enabled = (LinkGroupEnabled)
                ToolBarMaker("ID_L_ShowHidden").Checked = ((CInt(TempResult18)))

            End If


            tempstring = "after link group"

            ' The status bar indicators are refreshed for every call, whichever ToolGroup was
            ' requested.
            StatusBar.RedlineIndicatorOn = ((CInt(gVars.RedlineViewIsOn * TempResult21)))
            tempstring = "before LinkIndicatorOn"

            StatusBar.LinkIndicatorOn = ((CInt(gVars.LinkViewIsOn * TempResult22)))

            tempstring = "before StatusBar.Refresh"
            StatusBar.Refresh()

            tempstring = "before Data_UpdateToolStatus"
            ' The data module gets the same drawing-present flag used for the menus.
            DataStub.Data_UpdateToolStatus(bNoDwg)


            ' DoEvents lets pending window messages run before this returns. Handlers that fire
            ' here still see IsUpdatingTools as True, because the flag is only cleared on the next
            ' line.
            Application.DoEvents()

            IsUpdatingTools = False
            DebugOutput("UpdateToolStatus: completed")

        Catch ex As Exception
            ' Any failure is reported with the last checkpoint text and then swallowed; the items
            ' set before the failure keep their new state.
            HandleError(True, ex, "", "UpdateToolStatus: ThisLine = " & tempstring)
            DebugOutput("UpdateToolStatus: error")
        End Try

    End Sub

End Module
