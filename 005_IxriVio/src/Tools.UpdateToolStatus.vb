' Sets the enabled, checked, visible and text state of the main window's menu and toolbar items,
' and two status bar indicators, to match the drawing shown in the current channel. It returns at
' once during shutdown or before the menu exists; otherwise it reads status values for gChannel
' into local Integer flags, then works out whether a drawing is open and whether it is vector or
' raster. Each item group is refreshed only when the ToolGroup bit flags select it: functions,
' redline and link. Most Enabled values are products of 0/1 flags, so any zero factor turns the
' item off. IsUpdatingTools is set for the duration, and the DwgName buffer is reused as scratch
' space by later queries.
Option Explicit On

Imports System.Drawing.Color
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices
Imports System.IO


Partial Module Tools

    'Reports whether UpdateToolStatus is currently running

    Sub UpdateToolStatus(Optional ByVal ToolGroup As TOOL_GROUP = TOOL_GROUP.All)

        ' Shutdown is checked first, so no status query or menu lookup runs while the application
        ' is closing.
        If gVars.IsShuttingDown Then
            DebugOutput("in UpdateToolStatus - bailing due to shut down")
            Exit Sub
        End If
        DebugOutput("in UpdateToolStatus")

        ' One buffer, created with capacity 256, serves first for the drawing name and later as
        ' the output buffer for the 3D config and the redline layer and group queries. Its
        ' contents are therefore only meaningful right after each call that fills it.
        Dim DwgName As New System.Text.StringBuilder(256)

        ' These flags are Integers, not Booleans, so they can be multiplied together. Assigning a
        ' product to Enabled treats any nonzero value as True, which makes a product act as a
        ' logical AND of its factors.
        Dim HasDwg, CurFileType, TextFindOK, bRasterAnno, bIsCAD3D As Integer
        Dim TempResult, BlocksOK, PaperEntitiesOK, PanOK, BlockDataOK, DBLinksOK, ZoomInOK As Integer
        Dim GrayScaleOn, ZoomLimitsOK, SolidEntitiesOn, AutoFillOn, HighlightFillOn, SolidFillOn As Integer
        Dim ShowHiddenLinks, LinkNavOK, HasRedlineFile, HasLinkFile, ContrastLevel, EntityIDOK As Integer
        Dim SelectEntityMode, PageCount, CurPageNumber As Integer
        Dim MonoVectorOn, ClipboardDataOK, Rotate3DOK, EntityIndex As Integer
        ' These Booleans are assigned from Integer products, where any nonzero product becomes
        ' True. When True is multiplied again later, it converts to -1, and the product stays
        ' nonzero as long as every other factor is nonzero.
        Dim RedlineGroupEnabled, LinkGroupEnabled As Boolean

        'variables for buttons
        'nothing currently loaded
        Dim iNoFileLoaded As Integer
        Dim iVectorAvailable As Integer
        Dim iRasterAvailable As Integer
        Dim iPreviousViewAvailable, iHasLayers, iHasSavedView, iHasViewPoint, iCanRotate As Integer
        ' Raw drawing-type status, mapped below onto the iNoFileLoaded, iVectorAvailable and
        ' iRasterAvailable flags.
        Dim iCurDrawingType As Integer
        ' Holds a separate copy of the drawing name, because the DwgName buffer is overwritten by
        ' later queries before the name is used to label ID_R_CreateDWG.
        Dim CurDwgName As String

        ' Every ItemTool lookup below needs the built menu, so the update is skipped entirely
        ' until it exists.
        If MenuHasBeenCreated = False Then Exit Sub

        Dim Menuz = frmMain.MainMenu

        ' Looks up menu and toolbar items by their string name through the form's DotNetBar
        ' manager. The same ItemTool is used for every group.
        Dim ItemTool As New ThisTool(frmMain.DotNetBarManager1)

        Dim Checkpoint As String = ""

        Try

            ' Checkpoint records the last step reached, and the Catch puts it in the error report
            ' to show where a failure happened.
            Checkpoint = "Before setting Variables"
            ' Raised before any query and cleared at the end of the Try block, so other code can
            ' tell that an update is in progress.
            IsUpdatingTools = True
            DebugOutput("UpdateToolStatus: GalriNex calls begin")

            ' All status values are read up front into locals, so the later group sections work
            ' from one consistent snapshot rather than querying again. Some calls here keep no
            ' result.
            GetFLStatus(gChannel, 16)
            AutoFillOn = GetFLStatus(gChannel, 41)
            SolidEntitiesOn = GetFLStatus(gChannel, 31)
            HighlightFillOn = GetFLStatus(gChannel, 32)
            SolidFillOn = GetFLStatus(gChannel, 33)
            HasRedlineFile = GetFLStatus(gChannel, 43)
            LinkNavOK = GetFLStatus(gChannel, 28)
            ShowHiddenLinks = GetFLStatus(gChannel, 40)
            HasLinkFile = GetFLStatus(gChannel, 44)
            GetFLStatus(gChannel, 5)
            GetFLStatus(gChannel, 3)
            ZoomInOK = GetFLStatus(gChannel, 49)
            iPreviousViewAvailable = GetFLStatus(gChannel, 27)
            ZoomLimitsOK = GetFLStatus(gChannel, 19)
            BlocksOK = GetFLStatus(gChannel, 20)
            iHasLayers = GetFLStatus(gChannel, 21)
            DebugOutput("UpdateToolStatus: GalriNex calls 2")
            iHasSavedView = GetFLStatus(gChannel, 22)
            iHasViewPoint = GetFLStatus(gChannel, 23)
            MonoVectorOn = GetFLStatus(gChannel, STATUSTYPE.VECTOR_MONO)
            PanOK = GetFLStatus(gChannel, 52)
            ContrastLevel = GetFLStatus(gChannel, 53)
            bRasterAnno = GetFLStatus(gChannel, 25)
            BlockDataOK = GetFLStatus(gChannel, 36)
            GetFLStatus(gChannel, 37)
            DBLinksOK = GetFLStatus(gChannel, 38)
            EntityIDOK = GetFLStatus(gChannel, 39)
            ClipboardDataOK = GetFLStatus(gChannel, 57)
            SelectEntityMode = GetFLStatus(gChannel, 89)
            PaperEntitiesOK = GetFLStatus(gChannel, eFL_Stat.FI_PAPER_ENTITIES)
            bIsCAD3D = GetFLStatus(gChannel, 88)
            Rotate3DOK = GetFLStatus(gChannel, 99)
            GrayScaleOn = GetFLStatus(gChannel, 78)
            ' PageCount and CurPageNumber drive the page-navigation items further down. PageCount
            ' is reset to 0 when no drawing name is found.
            PageCount = GetFLStatus(gChannel, eFL_Stat.DB_FILE_PAGE_COUNT)
            CurPageNumber = GetFLStatus(gChannel, eFL_Stat.DB_FILE_PNUM)
            GetFLStatus(gChannel, 101)
            iCurDrawingType = GetFLStatus(gChannel, 47)
            iCanRotate = GetFLStatus(gChannel, 107)

            Checkpoint = "After setting Variables"

            ' Locals start at 0, so a drawing type other than 0 to 3 leaves all three flags at 0.
            ' That is the same result as case 3: a file is loaded, but neither vector-only nor
            ' raster-only items are enabled.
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


                ' Type 3 counts as a loaded file but enables neither the vector-only nor the
                ' raster-only commands.
                Case 3
                    iNoFileLoaded = 0
                    iRasterAvailable = 0
                    iVectorAvailable = 0

            End Select

            Checkpoint = "before GetDwgName"
            DebugOutput("UpdateToolStatus: GalriNex calls 5")

            ' Fills the DwgName buffer for the current channel. An empty result is the only thing
            ' that marks "no drawing".
            GetDwgName(gChannel, DwgName)
            ' With no drawing name, PageCount is forced to 0, so every page command stays off.
            ' CurFileType also stays 0, which leaves TextFindOK off and skips the file-type query.
            If DwgName.Length = 0 Then
                HasDwg = 0
                CurFileType = 0
                PageCount = 0
                CurDwgName = ""
            Else
                HasDwg = 1  'file name found
                CurDwgName = DwgName.ToString()
                ' The file-type status is queried only when a drawing name exists, so CurFileType
                ' is 0 for an empty window.
                CurFileType = GetFLStatus(gChannel, eFL_Stat.DB_DWG_FILE_TYPE)
                DebugOutput("UpdateToolStatus: CurFileType = " & CurFileType.ToString)
            End If

            DebugOutput("UpdateToolStatus: GalriNex calls completed")

            ' Only file types 1 and 2 enable text search (mFind). Every other type, including 0
            ' for no drawing, leaves TextFindOK at 0.
            If CurFileType = 1 Or CurFileType = 2 Then
                DebugOutput("UpdateToolStatus: TextFindOK = 1")
                TextFindOK = 1
            End If

            'Menu file items

            Checkpoint = "before function group"
            ' ToolGroup is a bit set. A caller can refresh several groups at once by combining
            ' flags, and TOOL_GROUP.All matches every group section.
            If (ToolGroup And TOOL_GROUP.Functions) = TOOL_GROUP.Functions Or ToolGroup = TOOL_GROUP.All Then
                ItemTool("ID_OpenFile").Enabled = ((CInt(flPerm.FileOpenOK)))

                ' With MDI tabs in use, the window-arrangement commands are disabled. With
                ' separate MDI windows, all five are enabled.
                If gVars.UseMDITabs Then
                    ItemTool("mAutoTile").Enabled = False
                    ItemTool("ID_Cascade").Enabled = False
                    ItemTool("ID_Tile").Enabled = False
                    ItemTool("ID_TileVertical").Enabled = False
                    ItemTool("mArrangeIcons").Enabled = False


                Else
                    ItemTool("ID_Cascade").Enabled = True
                    ItemTool("ID_Tile").Enabled = True
                    ItemTool("mAutoTile").Enabled = True
                    ItemTool("ID_TileVertical").Enabled = True
                    ItemTool("mArrangeIcons").Enabled = True

                End If

                ItemTool("mSaveLastDirectory").Checked = gVars.UseLastDir

                ItemTool("mOpenFilesInNewWindow").Checked = gVars.OpenFilesInNewWindow

                ItemTool("mCreateCatalog").Enabled = ((CInt(flPerm.CreateCatalogOK)))

                ItemTool("mFind").Enabled = (TextFindOK)


                ' Login is shown only when all three conditions hold: the user may change users,
                ' the network count type is 0, and the application is running on a network.
                If flPerm.ChangeUserOK And FLData.NetworkCountType = 0 And gVars.IsNetwork Then
                    ItemTool("mLogin").Visible = True
                Else
                    ItemTool("mLogin").Visible = False
                End If

                ItemTool("mChangePassword").Visible = flPerm.ChangePassword

                ' Multiplying flags ANDs them together. For example, HasDwg = 1 and
                ' iVectorAvailable = 0 give 1 * 0 * CopyClipOK = 0, so the vector copies are
                ' disabled for a raster drawing while mCopyBitmap stays enabled.
                ItemTool("mCopyBitmap").Enabled = (HasDwg * flPerm.CopyClipOK)
                ItemTool("mCopyBWVector").Enabled = (HasDwg * iVectorAvailable * flPerm.CopyClipOK)
                ItemTool("mCopyVector").Enabled = (HasDwg * iVectorAvailable * flPerm.CopyClipOK)
                ItemTool("mCopyData").Enabled = (HasDwg * flPerm.CopyClipOK * iNoFileLoaded)
                ItemTool("mClipboardDataOptions").Enabled = (HasDwg * flPerm.CopyClipOK * ClipboardDataOK)
                ItemTool("mDisplayFileSize").Checked = gVars.DisplayFileSize


                ItemTool("mFileInfo").Enabled = (HasDwg * PanOK)
                ItemTool("mBlockAttributeList").Enabled = (BlockDataOK)
                ItemTool("mObjectData").Enabled = (bIsCAD3D)


                ItemTool("mOptionsDlg").Enabled = ((CInt(flPerm.ConfigOK)))


                ItemTool("mUseTabs").Checked = (gVars.UseMDITabs)

                ItemTool("ID_Print").Enabled = IsOKToPrint()
                ItemTool("ID_OverLook").Enabled = True
                ItemTool("ID_Launch").Enabled = ((CInt(flPerm.LaunchOK)))
                ' MapiObj.IsAvailable is converted to an Integer (True becomes -1) and multiplied
                ' by the email permission. Send Mail is enabled only when both are nonzero.
                ItemTool("ID_SendMail").Enabled = ((CInt(MapiObj.IsAvailable)) * flPerm.EmailOK)

                ItemTool("ID_Compare").Enabled = (HasDwg)
                ItemTool("ID_3DRotate").Enabled = (Rotate3DOK * HasDwg)
                ItemTool("ID_Blocks").Enabled = (BlocksOK * HasDwg)

                ' The four contrast items are enabled only for an open raster drawing. All of them
                ' are unchecked first, so only the level matched below ends up checked.
                ItemTool("ID_ContrastDark").Enabled = (iRasterAvailable * HasDwg)
                ItemTool("ID_ContrastDark").Checked = False

                ItemTool("ID_ContrastDarkest").Enabled = (iRasterAvailable * HasDwg)
                ItemTool("ID_ContrastDarkest").Checked = False

                ItemTool("ID_ContrastLight").Enabled = (iRasterAvailable * HasDwg)
                ItemTool("ID_ContrastLight").Checked = False

                ItemTool("ID_ContrastLightest").Enabled = (iRasterAvailable * HasDwg)
                ItemTool("ID_ContrastLightest").Checked = False

                ' A ContrastLevel that matches none of the four LUMINANCE values leaves every
                ' contrast item unchecked.
                Select Case ContrastLevel
                    Case LUMINANCE.BRIGHTEST
                        ItemTool("ID_ContrastLightest").Checked = True

                    Case LUMINANCE.BRIGHT
                        ItemTool("ID_ContrastLight").Checked = True

                    Case LUMINANCE.DARK
                        ItemTool("ID_ContrastDark").Checked = True

                    Case LUMINANCE.DARKEST
                        ItemTool("ID_ContrastDarkest").Checked = True

                End Select


                ' Needs layers in the drawing plus both layer permissions. A zero in any one of
                ' the three disables the item.
                ItemTool("ID_DefaultLayerConfig").Enabled = (iHasLayers * flPerm.LayerConfigOK * flPerm.LayerManipulateOK)
                ItemTool("ID_GrayScale").Enabled = (PanOK * HasDwg)

                ItemTool("ID_GrayScale").Checked = (GrayScaleOn)
                ' The checked state set from GrayScaleOn is replaced by a fresh read of the same
                ' status. Only a value of exactly 1 leaves ID_GrayScale checked.
                TempResult = GetFLStatus(gChannel, 78)

                If TempResult = 1 Then
                    ItemTool("ID_GrayScale").Checked = True
                Else
                    ItemTool("ID_GrayScale").Checked = False
                End If

                ' The status value is assigned directly, so any nonzero result shows
                ' ID_InitialView as checked.
                ItemTool("ID_InitialView").Checked = (GetFLStatus(gChannel, 7))

                ItemTool("ID_InvertRaster").Enabled = (HasDwg * iRasterAvailable)


                ItemTool("ID_Layers").Enabled = (iHasLayers * (flPerm.LayerManipulateOK))

                ItemTool("ID_MonoVector").Enabled = (iVectorAvailable * HasDwg)
                ItemTool("ID_MonoVector").Checked = (MonoVectorOn)

                ' All page items start disabled, and only the checks below turn them on. With
                ' PageCount of 0 or 1, they all stay off.
                ItemTool("ID_FirstPage").Enabled = False
                ItemTool("ID_GoToPage").Enabled = False
                ItemTool("ID_LastPage").Enabled = False
                ItemTool("ID_NextPage").Enabled = False
                ItemTool("ID_PreviousPage").Enabled = False
                ' Example: with PageCount = 5 and CurPageNumber = 1, GoToPage, NextPage and
                ' LastPage are enabled. With CurPageNumber = 5, GoToPage, FirstPage and
                ' PreviousPage are enabled. With a middle page such as 3, all five are enabled.
                If PageCount > 1 Then
                    ItemTool("ID_GoToPage").Enabled = True
                    If CurPageNumber > 1 Then
                        ItemTool("ID_FirstPage").Enabled = True
                        ItemTool("ID_PreviousPage").Enabled = True
                    End If
                    If CurPageNumber < PageCount Then
                        ItemTool("ID_LastPage").Enabled = True
                        ItemTool("ID_NextPage").Enabled = True
                    End If
                End If

                ItemTool("ID_Pan").Enabled = (PanOK * HasDwg)

                ' File types 28 and 29 relabel the item "Sheets..." and keep it unchecked. It
                ' stays enabled only when status 93 is at least 2.
                If CurFileType = 28 Or CurFileType = 29 Then
                    ItemTool("ID_PaperSpace").Text = "Sheets..."
                    ItemTool("ID_PaperSpace").Enabled = (HasDwg)
                    ItemTool("ID_PaperSpace").Checked = False
                    TempResult = GetFLStatus(gChannel, 93)
                    If TempResult < 2 Then
                        ItemTool("ID_PaperSpace").Enabled = False
                    End If
                Else
                    ' For other file types, status 93 above 2 gives "Layouts...". Otherwise, for
                    ' example at 2, the item reads "Paper Space", is enabled only when paper
                    ' entities are available, and is checked from the page-mark status.
                    TempResult = GetFLStatus(gChannel, 93)
                    If TempResult > 2 Then
                        ItemTool("ID_PaperSpace").Text = "Layouts..."
                        ItemTool("ID_PaperSpace").Enabled = (HasDwg)
                        ItemTool("ID_PaperSpace").Checked = False
                    Else
                        ItemTool("ID_PaperSpace").Text = "Paper Space"
                        ItemTool("ID_PaperSpace").Enabled = (HasDwg * PaperEntitiesOK)
                        ' The check mark follows the page-mark status, and only a value of exactly
                        ' 1 counts as checked.
                        TempResult = GetFLStatus(gChannel, eFL_Stat.PAGE_MARK_DISPLAYED)
                        If TempResult = 1 Then
                            ItemTool("ID_PaperSpace").Checked = True
                        Else
                            ItemTool("ID_PaperSpace").Checked = False
                        End If
                    End If
                End If

                ItemTool("ID_Redraw").Enabled = (HasDwg)
                ' All six rotation commands share one rule: the view must report that it can
                ' rotate, and a drawing must be open.
                ItemTool("ID_RotateRight").Enabled = (iCanRotate * HasDwg)
                ItemTool("ID_RotateLeft").Enabled = (iCanRotate * HasDwg)

                ItemTool("ID_Rotate0").Enabled = (iCanRotate * HasDwg)
                ItemTool("ID_Rotate180").Enabled = (iCanRotate * HasDwg)
                ItemTool("ID_Rotate270").Enabled = (iCanRotate * HasDwg)
                ItemTool("ID_Rotate90").Enabled = (iCanRotate * HasDwg)

                ItemTool("ID_StoredViews").Enabled = (iHasSavedView)
                ItemTool("ID_ViewPoint").Enabled = (iHasViewPoint)

                ItemTool("ID_ZoomExtents").Enabled = (ZoomInOK * HasDwg)
                ItemTool("ID_ZoomIn").Enabled = (ZoomInOK * HasDwg)
                ItemTool("ID_ZoomLimits").Enabled = (ZoomLimitsOK)
                ItemTool("ID_ZoomOut").Enabled = (ZoomInOK * HasDwg)
                ItemTool("ID_ZoomPrevious").Enabled = (iPreviousViewAvailable)

                ItemTool("ID_AssocFiles").Enabled = (HasDwg * bRasterAnno)
                ItemTool("ID_CalcCombDist").Enabled = (HasDwg * PanOK)
                ItemTool("ID_CalcDist").Enabled = (HasDwg * PanOK)
                ItemTool("ID_CalcPolyArea").Enabled = (HasDwg * PanOK)
                ItemTool("ID_CalibrateMeasure").Enabled = (HasDwg * PanOK)
                ItemTool("ID_BlockAttr").Enabled = (HasDwg * BlockDataOK)
                ItemTool("ID_GetDBLinks").Enabled = (HasDwg * DBLinksOK)
                ItemTool("ID_GetExtData").Enabled = (HasDwg * EntityIDOK)
                ItemTool("ID_IdentifyEntity").Enabled = (HasDwg * EntityIDOK)

                ItemTool("ID_Config").Enabled = ((CInt(flPerm.ConfigOK)))

                ' Reads the 3D projection setting into TempResult, using DwgName as the output
                ' buffer. After this call, the buffer no longer holds the drawing name.
                Call GetFLConfig(gChannel, eFL_Config.ID_FL_3D_PROJECTION, TempResult, DwgName)
                ' The 3D display-mode menu appears only when IsFLProfessional equals 1. The four
                ' mode items are unchecked first, so at most one ends up checked.
                If FLData.IsFLProfessional = 1 Then
                    ItemTool("ID_3D_DisplayMode").Visible = True
                    ItemTool("ID_3D_WireFrame").Checked = False
                    ItemTool("ID_3D_Hide").Checked = False
                    ItemTool("ID_3D_Shade").Checked = False
                    ItemTool("ID_3D_ShadeWOutline").Checked = False
                    ' A projection value of 1, or any value not listed, leaves all four 3D mode
                    ' items unchecked.
                    Select Case TempResult
                        Case 0      'wireframe

                            ItemTool("ID_3D_WireFrame").Checked = True


                        Case 2      'hide

                            ItemTool("ID_3D_Hide").Checked = True


                        Case 3      'shade
                            ItemTool("ID_3D_Shade").Checked = True


                        Case 4      'Shade w/outlines
                            ItemTool("ID_3D_ShadeWOutline").Checked = True

                    End Select
                Else
                    ItemTool("ID_3D_DisplayMode").Visible = False
                End If

                ItemTool("mUseWin7Glass").Checked = gVars.UseWindowsGlassForForms

                ' LayerObj may not exist. When it does, it follows the same enable rule as
                ' ID_Layers.
                If Not (LayerObj Is Nothing) Then
                    LayerObj.Enabled = (iHasLayers * (flPerm.LayerManipulateOK))
                End If
            End If


            Checkpoint = "before redline group"
            ' The redline section first works out whether the current redline layer and comment
            ' group are visible. Drawing tools need both, and the status text becomes their
            ' tooltip.
            If (ToolGroup And TOOL_GROUP.Redline) = TOOL_GROUP.Redline Or ToolGroup = TOOL_GROUP.All Then
                Dim RL_LayerName As String = ""
                Dim iRL_LayerVisible As Integer
                Dim RL_LayerStatusText As String = ""

                Dim RL_GroupName As String = ""
                Dim iRL_GroupOn As Integer

                'See if Current Redline Layer is Visible.
                DwgName.Length = 0
                ' With an empty layer name and mode 0, a result of 1 means an active redline layer
                ' was found, and its name is in DwgName. Any other result leaves iRL_LayerVisible
                ' at 0.
                TempResult = GetRedLayerSettings(gChannel, "", 0, DwgName)
                If TempResult = 1 Then
                    RL_LayerName = DwgName.ToString
                    'Active RL Layer found return layer name. Now get current layers Visibility
                    DwgName.Length = 0
                    ' Mode 1 asks for the named layer's visibility. Only the exact string "1"
                    ' counts as visible.
                    TempResult = GetRedLayerSettings(gChannel, RL_LayerName, 1, DwgName)
                    If DwgName.ToString = "1" Then
                        iRL_LayerVisible = 1
                    End If
                End If
                'If Not iRL_LayerVisible then we have an invisible layer status.
                If iRL_LayerVisible = 0 Then
                    ' This text is set whenever the layer is not shown as visible, including when
                    ' no active layer was found at all.
                    RL_LayerStatusText = "Disabled - Current Layer is Off"
                End If

                'See if Current Comment Group is known and Visible
                DwgName.Length = 0
                TempResult = GetRedlineGroupProperties(gChannel, "", 0, DwgName) 'just checks if an active group name is found
                If TempResult = 1 Then
                    RL_GroupName = DwgName.ToString
                    ' An empty group name, like a failed lookup, is treated as visible. Only a
                    ' known group whose property 6 is not "1" turns the group flag off.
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
                    ' Status text combinations: layer off with group on gives the layer message,
                    ' both off gives the combined message, and group off alone gives the group
                    ' message.
                    If iRL_LayerVisible = 0 Then
                        RL_LayerStatusText = "Disabled - Current Layer and Comment Group are Off"
                    Else
                        RL_LayerStatusText = "Disabled - Current Comment Group is Off"
                    End If
                End If


                ' In a compare window, every redline editing command is disabled, whatever the
                ' flags say.
                If FL_Wind_Collection.WindowIsCompare(gChannel) Then
                    RedlineGroupEnabled = False
                Else
                    ' Redline editing requires the edit mode, an open drawing, pan capability and
                    ' the make-redline permission. A zero in any one gives False.
                    RedlineGroupEnabled = CInt(gVars.RedlineEditIsOn * HasDwg * PanOK * flPerm.MakeRedOK)
                End If

                ' The redline options item depends on edit mode, pan capability and the global
                ' preference permission.
                ItemTool("mOptionsRedline").Enabled = (gVars.RedlineEditIsOn * PanOK * flPerm.RedGlobalPrefOK)
                ItemTool("mAutoFill").Enabled = (RedlineGroupEnabled)
                ItemTool("mAutoFill").Checked = (AutoFillOn)
                ItemTool("mSolidFill").Enabled = (RedlineGroupEnabled)
                ItemTool("mSolidFill").Checked = (SolidFillOn)
                ItemTool("mDisplaySolidEntities").Enabled = (RedlineGroupEnabled)
                ItemTool("mDisplaySolidEntities").Checked = (SolidEntitiesOn)
                ItemTool("mHighlightFill").Enabled = (RedlineGroupEnabled)
                ItemTool("mHighlightFill").Checked = (HighlightFillOn)
                ' Hatch pattern also requires an existing redline file for the drawing.
                ItemTool("mHatchPatern").Enabled = (RedlineGroupEnabled * HasRedlineFile)
                ItemTool("mFilePreferences").Enabled = (RedlineGroupEnabled)
                ItemTool("ID_AdditionalRedlineFiles").Enabled = (RedlineGroupEnabled)

                'if the current layer is invisible or the current comment Group is Off, disable
                'specific tooltips that can't be used
                With ItemTool("ID_R_Arcs")
                    ' Drawing tools such as this one also require the current layer and comment
                    ' group to be visible. When either is off, the tooltip shows the reason;
                    ' otherwise it falls back to the item's own text.
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ' The arc sub-variants depend only on RedlineGroupEnabled and not on layer or
                ' group visibility.
                ItemTool("ID_R_Arc_3P").Enabled = (RedlineGroupEnabled)
                ItemTool("ID_R_Arc_CP").Enabled = (RedlineGroupEnabled)
                ItemTool("ID_R_Arc_SER").Enabled = (RedlineGroupEnabled)

                With ItemTool("ID_R_Box")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ItemTool("ID_R_Capture").Enabled = (RedlineGroupEnabled)

                With ItemTool("ID_R_Circle")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ItemTool("ID_R_Cloud")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With


                ' Creating a drawing from redlines requires an existing redline file. The label
                ' below takes the source file's extension.
                ItemTool("ID_R_CreateDWG").Enabled = (RedlineGroupEnabled * HasRedlineFile)

                ' CurDwgName is empty when no drawing is open, so the label then ends with no
                ' extension. Any extension starting with .DWG is shown as plain .DWG, e.g. ".DWGX"
                ' becomes ".DWG". Path.GetExtension can throw on invalid path characters; that
                ' lands in the Catch below.
                Dim SourceFileType As String = UCase(Path.GetExtension(CurDwgName))
                If SourceFileType.StartsWith(".DWG") Then SourceFileType = ".DWG"
                ItemTool("ID_R_CreateDWG").Text = "Create Redline " & SourceFileType


                ItemTool("ID_R_CreateSymbol").Enabled = (RedlineGroupEnabled)
                ' Deleting a redline file requires editing to be enabled, a redline file to exist,
                ' and the delete permission.
                ItemTool("ID_R_DeleteFile").Enabled = (RedlineGroupEnabled * HasRedlineFile * flPerm.DeleteRedOK)
                ItemTool("ID_DisplayViewMarks").Enabled = (gVars.RedlineViewIsOn)
                ' The edit-mode toggle does not depend on RedlineGroupEnabled, so edit mode can
                ' still be switched on when editing is currently off.
                ItemTool("ID_R_EditMode").Enabled = (PanOK * flPerm.MakeRedOK)

                ItemTool("ID_R_EditMode").Checked = (gVars.RedlineEditIsOn)
                ItemTool("ID_R_Fill").Enabled = (RedlineGroupEnabled)
                ItemTool("ID_R_Hatch").Enabled = (RedlineGroupEnabled)

                With ItemTool("ID_R_InsertSymbol")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ItemTool("ID_R_Leader")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ItemTool("ID_R_Line")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ItemTool("ID_R_Note")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ' Redline viewing is controlled separately from editing: it needs only pan
                ' capability and the view permission.
                ItemTool("ID_R_On").Enabled = (PanOK * flPerm.ViewRedOK)
                ItemTool("ID_R_On").Checked = (gVars.RedlineViewIsOn)
                ItemTool("ID_R_Ortho").Enabled = (RedlineGroupEnabled)

                ItemTool("ID_R_PlaceViewMark").Enabled = (RedlineGroupEnabled)
                With ItemTool("ID_R_Pline")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ItemTool("ID_R_FilePref").Enabled = ((CInt(RedlineGroupEnabled * flPerm.RedPrefOK)))

                ItemTool("ID_R_SelectEntity").Enabled = (RedlineGroupEnabled)
                ' SelectEntityMode 1 checks the redline select item. Mode 2 is handled by the link
                ' group below.
                If SelectEntityMode = 1 Then
                    ItemTool("ID_R_SelectEntity").Checked = True
                Else
                    ItemTool("ID_R_SelectEntity").Checked = False
                End If

                With ItemTool("ID_R_Sketch")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                With ItemTool("ID_R_Sticky")
                    .Enabled = (RedlineGroupEnabled * iRL_LayerVisible * iRL_GroupOn)
                    If RL_LayerStatusText <> "" Then
                        .ToolTip = RL_LayerStatusText
                    Else
                        .ToolTip = .Text
                    End If
                End With

                ' Undo Delete is enabled only when editing is enabled and a separate status query,
                ' made here, returns nonzero.
                ItemTool("ID_R_UndoDelete").Enabled = (RedlineGroupEnabled * GetFLStatus(gChannel, 94))

                ' Every entry in the RedEntity list is looked up by its GlobalName and given the
                ' redline group's enabled state. Each GlobalName must therefore match a tool known
                ' to ItemTool.
                For EntityIndex = 0 To frmMain.RedEntity.Items.Count - 1
                    ItemTool.Item(frmMain.RedEntity.Items(EntityIndex).GlobalName).Enabled = (RedlineGroupEnabled)
                Next EntityIndex

                If Not (SymbolObj Is Nothing) Then
                    ' Symbols are turned off only when the drawing type is 0, meaning nothing is
                    ' loaded. They stay on for types 1 to 3.
                    If iNoFileLoaded = 1 Then
                        SymbolObj.SymbolsEnabled = False
                    Else
                        SymbolObj.SymbolsEnabled = True
                    End If
                End If

            End If


            Checkpoint = "before link group"
            ' The link group follows the redline pattern: editing is disabled in compare windows,
            ' otherwise it needs edit mode, a drawing, pan capability and permission.
            If (ToolGroup And TOOL_GROUP.Link) = TOOL_GROUP.Link Or ToolGroup = TOOL_GROUP.All Then
                If FL_Wind_Collection.WindowIsCompare(gChannel) Then
                    LinkGroupEnabled = False
                Else
                    ' The Integer product is stored as a Boolean, so a product of 0 gives False
                    ' and any other value gives True.
                    LinkGroupEnabled = CInt(gVars.LinkEditIsOn * HasDwg * PanOK * flPerm.MakeLinkOK)
                End If
                ItemTool.Item("ID_L_Box").Enabled = (LinkGroupEnabled)
                ItemTool.Item("ID_L_Circle").Enabled = (LinkGroupEnabled)
                ItemTool.Item("ID_L_Cloud").Enabled = (LinkGroupEnabled)
                ' Both delete-link items share one rule: editing must be enabled, a link file must
                ' exist, and the delete-link permission must be granted.
                ItemTool("ID_L_DeleteFile").Enabled = (LinkGroupEnabled * HasLinkFile * flPerm.DeleteLinkOK)
                ItemTool("mL_DeleteFile").Enabled = (LinkGroupEnabled * HasLinkFile * flPerm.DeleteLinkOK)
                ' As with redlines, the link edit toggle depends only on permission, so link
                ' editing can be turned on from a disabled state.
                ItemTool("ID_L_EditMode").Enabled = ((CInt(flPerm.MakeLinkOK)))

                ItemTool("ID_L_EditMode").Checked = (gVars.LinkEditIsOn)
                ItemTool.Item("ID_L_On").Enabled = (PanOK * flPerm.ViewLinkOK)
                ItemTool("ID_L_On").Checked = (gVars.LinkViewIsOn)
                ItemTool("ID_L_Polyline").Enabled = (LinkGroupEnabled)
                ItemTool("ID_L_Symbol").Enabled = (LinkGroupEnabled)
                ' Link navigation needs link viewing switched on and the navigation status. It
                ' does not depend on LinkGroupEnabled.
                ItemTool.Item("ID_L_Previous").Enabled = (gVars.LinkViewIsOn * LinkNavOK)
                ItemTool.Item("ID_L_FirstLink").Enabled = (gVars.LinkViewIsOn * LinkNavOK)
                ItemTool.Item("ID_L_History").Enabled = (gVars.LinkViewIsOn * LinkNavOK)

                ItemTool.Item("ID_L_SelectEntity").Enabled = (LinkGroupEnabled)
                ' Mode 2 checks the link select item, mirroring mode 1 for redlines.
                If SelectEntityMode = 2 Then
                    ItemTool("ID_L_SelectEntity").Checked = True
                Else
                    ItemTool("ID_L_SelectEntity").Checked = False
                End If
                ItemTool("ID_L_ShowHidden").Enabled = (LinkGroupEnabled)
                ItemTool("ID_L_ShowHidden").Checked = (ShowHiddenLinks)

            End If


            Checkpoint = "after link group"

            ' The status bar indicators are set for every ToolGroup. Each is on only when viewing
            ' is on and a matching file exists.
            StatusBar.RedlineIndicatorOn = (gVars.RedlineViewIsOn * HasRedlineFile)
            Checkpoint = "before LinkIndicatorOn"

            StatusBar.LinkIndicatorOn = (gVars.LinkViewIsOn * HasLinkFile)

            Checkpoint = "before StatusBar.Refresh"
            ' Refreshes the status bar after both indicator values are set.
            StatusBar.Refresh()

            Checkpoint = "before Data_UpdateToolStatus"
            ' HasDwg is passed as the 0/1 drawing-present flag worked out above.
            DataStub.Data_UpdateToolStatus(HasDwg)


            ' Processes pending window messages so the updated menu, toolbar and status bar states
            ' can be shown before returning.
            Application.DoEvents()

            ' Cleared only after all selected groups and the status bar have been updated.
            IsUpdatingTools = False
            DebugOutput("UpdateToolStatus: completed")

        Catch ex As Exception
            ' Any failure, including an item name that ItemTool cannot resolve, is reported with
            ' the last Checkpoint reached.
            HandleError(True, ex, "", "UpdateToolStatus: ThisLine = " & Checkpoint)
            DebugOutput("UpdateToolStatus: error")
        End Try

    End Sub

End Module
