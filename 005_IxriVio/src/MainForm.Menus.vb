' Builds the main menu bar at runtime by filling the existing top-level items (mFile, mEdit,
' mDisplay, mRedline, mRedlineEdit, mLinks, mInfo, mOptions, mWindow, mHelp, mTest) with entries.
' Each entry is either a new ButtonItem identified by its name and GlobalName, or a copy of a
' command already defined in the DotNetBarManager items catalog, so menus reuse the commands the
' bars already carry. Two cursor variables walk the tree: setting the root to a just-added child
' opens a nested submenu, and setting it back to a top-level item returns. Several entries read
' global flags, licensing values and a user setting once while being built, so that state must be
' loaded before this runs. Option Strict Off lets the untyped results of catalog lookups and Copy
' be passed straight to SubItems.Add without explicit casts.
Option Strict Off
Option Explicit On

Partial Public Class MainForm
	Inherits DevComponents.DotNetBar.Office2007Form

	''' <summary>
	''' Entries appear in the order their Add calls run, so moving a block of statements reorders
	''' the menu. Any exception stops the build at that point: entries added before it stay, the
	''' rest are skipped, and the error goes to HandleError.
	''' </summary>
	Private Sub CreateMainMenus()
        ' Parent that the following Add calls append to; it is reassigned to a child whenever a
        ' nested submenu is filled.
        Dim btnRoot As DevComponents.DotNetBar.ButtonItem
        ' Most recently created or copied entry; it is reused for every entry and may become the
        ' next parent.
        Dim btnSub As DevComponents.DotNetBar.ButtonItem
        ' Items catalog of the main form's DotNetBarManager, looked up by command name such as
        ' "ID_Print".
        Dim objDBI As DevComponents.DotNetBar.Items

        ' Catalog is taken from frmMain, so the main form and its DotNetBarManager must already
        ' exist when this runs.
        objDBI = frmMain.DotNetBarManager1.Items


        Try
            '******************************************************
            'File
            '******************************************************
            btnRoot = mFile
            ' Constructor arguments are the item name and its displayed text. GlobalItem with
            ' GlobalName "mTest" ties this entry to others of the same global name for shared
            ' property changes.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mTest", "Test...")
            ' Image is picked by position in the manager's image list, so this depends on that
            ' list's order.
            btnSub.ImageIndex = 89
            btnSub.GlobalItem = True
            btnSub.GlobalName = "mTest"
            btnRoot.SubItems.Add(btnSub)

            ' These four catalog items are added as returned by the lookup rather than through
            ' Copy, so the menu receives the item instance the catalog hands back.
            btnRoot.SubItems.Add(CType(objDBI.Item("ID_OpenFile"), object))
            btnRoot.SubItems.Add(CType(objDBI.Item("ID_OverLook"), object))
            btnRoot.SubItems.Add(CType(objDBI.Item("ID_SearchForFile"), object))
            btnRoot.SubItems.Add(CType(objDBI.Item("ID_Compare"), object))

            ' "File Types" gets a GlobalName and no children here; any entries under it come from
            ' elsewhere.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mFileType", "File Types")
            btnSub.GlobalName = "mFileType"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem
            ' Copy produces a separate item, so setting BeginGroup below draws a separator above
            ' this menu entry without touching the catalog's own ID_SendMail item.
            btnSub = CType(objDBI.Item("ID_SendMail").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem
            ' Export starts its own separator group; the same copy-then-group pattern repeats for
            ' Print.
            btnSub = CType(objDBI.Item("ID_Export").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem
            btnSub = CType(objDBI.Item("ID_Print").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mSetupPrinter", "Setup Printer")
            btnSub.GlobalName = "mSetupPrinter"
            btnRoot.SubItems.Add(btnSub)

            ' Catalog creation starts a new group, separated from the printer entries above it.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mCreateCatalog", "Create Preview Catalog")
            btnSub.BeginGroup = True
            btnSub.GlobalName = "mCreateCatalog"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem
            ' Launch is copied from the catalog and starts a group of its own, ahead of the login
            ' entries.
            btnSub = CType(objDBI.Item("ID_Launch").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            ' Login and Change Password form one group, the separator appearing only above Login.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mLogin", "Login...")
            btnSub.BeginGroup = True
            btnSub.GlobalName = "mLogin"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mChangePassword", "Change Password...")
            btnSub.GlobalName = "mChangePassword"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("ID_Exit", "Exit")
            btnSub.BeginGroup = True
            btnSub.GlobalName = "ID_Exit"
            btnRoot.SubItems.Add(btnSub)

            ' Exit becomes a parent: the next two entries are added to Exit's SubItems, giving it
            ' a two-choice submenu instead of acting as a plain command.
            btnRoot = btnSub
            btnSub = New DevComponents.DotNetBar.ButtonItem("mExitToStandby", "Exit to Standby")
            btnSub.GlobalName = "mExitToStandby"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mExitAndClose", "Exit And Close")
            btnSub.GlobalName = "mExitAndClose"
            btnRoot.SubItems.Add(btnSub)

            '*******************************************************
            'Edit
            '*******************************************************
            btnRoot = mEdit

            ' Three clipboard copy variants share one group at the top of Edit.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mCopyBitmap", "Copy (Bitmap)")
            btnSub.GlobalName = "mCopyBitmap"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mCopyVector", "Copy (Vector)")
            btnSub.GlobalName = "mCopyVector"
            btnRoot.SubItems.Add(btnSub)

            ' A doubled ampersand shows one literal "&" in the text; a single one would mark the
            ' next letter as the access key.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mCopyBWVector", "Copy (B&&W Vector)")
            btnSub.GlobalName = "mCopyBWVector"
            btnRoot.SubItems.Add(btnSub)

            ' Data-copy entries start a second group, separated from the image copy entries.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mCopyData", "Copy Selected Data to Clipboard")
            btnSub.BeginGroup = True
            btnSub.GlobalName = "mCopyData"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mClipboardDataOptions", "Clipboard Data Options")
            btnSub.GlobalName = "mClipboardDataOptions"
            btnRoot.SubItems.Add(btnSub)

            ' Find sits alone in the last group of Edit.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mFind", "Find...")
            btnSub.BeginGroup = True
            btnSub.GlobalName = "mFind"
            btnRoot.SubItems.Add(btnSub)

            '*******************************************************
            'Display
            '*******************************************************
            btnRoot = mDisplay
            ' Zoom commands are copied from the catalog and added without a cast or group change,
            ' so their original properties carry over.
            btnRoot.SubItems.Add(objDBI.Item("ID_ZoomExtents").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_ZoomIn").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_ZoomOut").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_ZoomPrevious").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_ZoomLimits").Copy)

            btnSub = New DevComponents.DotNetBar.ButtonItem
            ' Blocks starts the layer and view group; the three plain copies after it belong to
            ' the same group.
            btnSub = CType(objDBI.Item("ID_Blocks").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            btnRoot.SubItems.Add(objDBI.Item("ID_Layers").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_DefaultLayerConfig").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_StoredViews").Copy)

            btnSub = New DevComponents.DotNetBar.ButtonItem
            ' Pan and Paper Space each start their own separator group.
            btnSub = CType(objDBI.Item("ID_Pan").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem
            btnSub = CType(objDBI.Item("ID_PaperSpace").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            ' Rotate 2D has no GlobalName; it serves only as the parent of the rotation commands
            ' below.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mRotate", "Rotate 2D")
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            ' Root moves into Rotate 2D, so the next six entries form its submenu until the root
            ' is reset to mDisplay.
            btnRoot = btnSub
            btnSub = New DevComponents.DotNetBar.ButtonItem
            btnSub = CType(objDBI.Item("ID_RotateRight").Copy, DevComponents.DotNetBar.ButtonItem)
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem
            btnSub = CType(objDBI.Item("ID_RotateLeft").Copy, DevComponents.DotNetBar.ButtonItem)
            btnRoot.SubItems.Add(btnSub)

            btnRoot.SubItems.Add(objDBI.Item("ID_Rotate0").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_Rotate90").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_Rotate180").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_Rotate270").Copy)

            ' Back on the top-level Display menu for the 3D, color and page commands.
            btnRoot = mDisplay
            btnRoot.SubItems.Add(objDBI.Item("ID_3DRotate").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_ViewPoint").Copy)
            btnSub = New DevComponents.DotNetBar.ButtonItem
            btnSub = CType(objDBI.Item("ID_3D_DisplayMode").Copy, DevComponents.DotNetBar.ButtonItem)
            ' Edition flag chooses where the separator falls: with IsFLProfessional = 1 the group
            ' starts at 3D Display Mode, with 0 it starts at Gray Scale. Any other value puts a
            ' separator above neither.
            If FLData.IsFLProfessional = 1 Then
                btnSub.BeginGroup = True
            End If
            btnRoot.SubItems.Add(btnSub)

            ' No New is needed here because the copy itself is assigned; the separator check below
            ' is the opposite of the one above.
            btnSub = CType(objDBI.Item("ID_GrayScale").Copy, DevComponents.DotNetBar.ButtonItem)
            If FLData.IsFLProfessional = 0 Then
                btnSub.BeginGroup = True
            End If
            btnRoot.SubItems.Add(btnSub)

            btnRoot.SubItems.Add(objDBI.Item("ID_MonoVector").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_InvertRaster").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_Contrast").Copy)

            ' Page is a parent only; the five page-navigation commands go into its submenu.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mPage", "Page")
            btnRoot.SubItems.Add(btnSub)

            btnRoot = btnSub
            btnRoot.SubItems.Add(objDBI.Item("ID_FirstPage").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_PreviousPage").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_NextPage").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_LastPage").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_GoToPage").Copy)

            ' Root returns to mDisplay so Redraw closes the Display menu in its own group.
            btnRoot = mDisplay
            btnSub = New DevComponents.DotNetBar.ButtonItem
            btnSub = CType(objDBI.Item("ID_Redraw").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            '******************************************************
            'Redline
            '******************************************************
            btnRoot = mRedline
            ' Redline on/off and edit-mode toggles are always visible; the tool entries below
            ' depend on the edit flag.
            btnRoot.SubItems.Add(objDBI.Item("ID_R_On").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_R_EditMode").Copy)

            ' Each drawing tool is copied from the catalog and renamed with an "mR_" prefix so the
            ' menu entry can be found apart from the catalog's ID_ item. GlobalItem False keeps
            ' property changes, visibility above all, from spreading to other items with the
            ' shared name.
            btnSub = CType(objDBI.Item("ID_R_PlaceViewMark").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnSub.Name = "mR_PlaceViewMark"
            btnSub.GlobalItem = False
            ' Visibility is copied from RedlineEditIsOn once, at build time; this method does not
            ' follow later changes of the flag.
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            ' View-mark display stays visible whatever the edit state, unlike the tools on both
            ' sides of it.
            btnSub = CType(objDBI.Item("ID_DisplayViewMarks").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mDisplayViewMarks"
            btnSub.GlobalItem = False
            btnRoot.SubItems.Add(btnSub)

            ' Leader opens the group of drawing tools; the nine entries after it repeat the
            ' rename, unlink and show-when-editing pattern.
            btnSub = CType(objDBI.Item("ID_R_Leader").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnSub.Name = "mR_Leader"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_Note").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_Note"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_Line").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_Line"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_Box").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_Box"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_Circle").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_Circle"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_Arcs").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_Arcs"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_Pline").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_Pline"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_Cloud").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_Cloud"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_Sketch").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_Sketch"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_Sticky").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_Sticky"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_R_InsertSymbol").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mR_InsertSymbol"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.RedlineEditIsOn
            btnRoot.SubItems.Add(btnSub)

            ' mRedlineEdit takes the selection, fill, hatch and file commands; the whole menu is
            ' hidden further down unless redline editing is on.
            btnRoot = mRedlineEdit
            btnRoot.SubItems.Add(objDBI.Item("ID_R_SelectEntity").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_R_UndoDelete").Copy)

            ' Additional Modes has no GlobalName; it only holds the submenu filled next.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mR_AdditionalModes", "Additional Modes")
            btnRoot.SubItems.Add(btnSub)

            ' Root moves into Additional Modes for the display, fill-type and ortho entries.
            btnRoot = btnSub
            btnSub = New DevComponents.DotNetBar.ButtonItem("mDisplaySolidEntities", "Display Solid Entities")
            btnSub.GlobalName = "mDisplaySolidEntities"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mAutoFill", "Auto Fill")
            btnSub.GlobalName = "mAutoFill"
            btnRoot.SubItems.Add(btnSub)

            ' Items sharing OptionGroup "RedFillType" act as option buttons: checking Highlight
            ' Fill or Solid Fill unchecks the other.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mHighlightFill", "Highlight Fill")
            btnSub.OptionGroup = "RedFillType"
            btnSub.GlobalName = "mHighlightFill"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mSolidFill", "Solid Fill")
            btnSub.OptionGroup = "RedFillType"
            btnSub.GlobalName = "mSolidFill"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem
            ' Ortho is copied into the Additional Modes submenu and starts a separator group
            ' there.
            btnSub = CType(objDBI.Item("ID_R_Ortho").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            ' Root returns to mRedlineEdit for the remaining top-level redline commands.
            btnRoot = mRedlineEdit
            btnSub = CType(objDBI.Item("ID_R_Fill").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            btnRoot.SubItems.Add(objDBI.Item("ID_R_Hatch").Copy)

            ' GlobalName is "mHatchPatern" with this spelling, and code that looks the entry up
            ' must use the same text.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mHatchPatern", "Hatch Pattern")
            btnSub.GlobalName = "mHatchPatern"
            btnRoot.SubItems.Add(btnSub)

            ' Capture and Create Symbol share a group; File Preferences starts the next one.
            btnSub = CType(objDBI.Item("ID_R_Capture").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            btnRoot.SubItems.Add(objDBI.Item("ID_R_CreateSymbol").Copy)

            btnSub = CType(objDBI.Item("ID_R_FilePref").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            ' Additional Redline Files is added as looked up, without Copy, unlike its neighbours.
            btnRoot.SubItems.Add(objDBI.Item("ID_AdditionalRedlineFiles"))
            btnRoot.SubItems.Add(objDBI.Item("ID_R_DeleteFile").Copy)

            ' Create DWG sits alone in the last group of the redline edit menu.
            btnSub = CType(objDBI.Item("ID_R_CreateDWG").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            ' Hides the whole redline edit menu when editing is off, which also hides every entry
            ' just built under it.
            mRedlineEdit.Visible = gVars.RedlineEditIsOn

            '*******************************************************
            'Links
            '*******************************************************
            btnRoot = mLinks
            ' Link on/off and edit-mode toggles are always shown; the link drawing tools below
            ' depend on LinkEditIsOn.
            btnRoot.SubItems.Add(objDBI.Item("ID_L_On").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_L_EditMode").Copy)

            ' Previous, First Link and History form the navigation group that is always visible.
            btnSub = CType(objDBI.Item("ID_L_Previous").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            btnRoot.SubItems.Add(objDBI.Item("ID_L_FirstLink").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_L_History").Copy)

            ' Link tools follow the same pattern as the redline tools: an "mL_" name, GlobalItem
            ' False, and visibility taken once from LinkEditIsOn.
            btnSub = CType(objDBI.Item("ID_L_Box").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mL_Box"
            btnSub.BeginGroup = True
            btnSub.Visible = gVars.LinkEditIsOn
            btnSub.GlobalItem = False
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_L_Polyline").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mL_Polyline"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.LinkEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_L_Circle").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mL_Circle"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.LinkEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_L_Cloud").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mL_Cloud"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.LinkEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_L_Symbol").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mL_Symbol"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.LinkEditIsOn
            btnRoot.SubItems.Add(btnSub)

            ' Select Entity, and Show Hidden after it, each start a group of their own while still
            ' following LinkEditIsOn.
            btnSub = CType(objDBI.Item("ID_L_SelectEntity").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mL_SelectEntity"
            btnSub.BeginGroup = True
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.LinkEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_L_ShowHidden").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mL_ShowHidden"
            btnSub.BeginGroup = True
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.LinkEditIsOn
            btnRoot.SubItems.Add(btnSub)

            btnSub = CType(objDBI.Item("ID_L_DeleteFile").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.Name = "mL_DeleteFile"
            btnSub.GlobalItem = False
            btnSub.Visible = gVars.LinkEditIsOn
            btnRoot.SubItems.Add(btnSub)

            '******************************************************
            'Info
            '******************************************************
            btnRoot = mInfo
            ' File Info is a new item rather than a catalog copy, so its handling is keyed on
            ' GlobalName "mFileInfo".
            btnSub = New DevComponents.DotNetBar.ButtonItem("mFileInfo", "File Info...")
            btnSub.GlobalName = "mFileInfo"
            btnRoot.SubItems.Add(btnSub)

            ' Measure is only a parent; root moves into it for the three calculation commands.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mMeasure", "Measure")
            btnRoot.SubItems.Add(btnSub)

            btnRoot = btnSub
            btnRoot.SubItems.Add(objDBI.Item("ID_CalcDist").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_CalcCombDist").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_CalcPolyArea").Copy)

            ' Back on mInfo; calibration follows the Measure submenu without a separator.
            btnRoot = mInfo
            btnRoot.SubItems.Add(objDBI.Item("ID_CalibrateMeasure").Copy)

            btnSub = CType(objDBI.Item("ID_AssocFiles").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            ' Attribute list, block attribute, extended data, object data, database links and
            ' entity identification all share one group.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mBlockAttributeList", "Block Attribute List...")
            btnSub.BeginGroup = True
            btnSub.GlobalName = "mBlockAttributeList"
            btnRoot.SubItems.Add(btnSub)

            btnRoot.SubItems.Add(objDBI.Item("ID_BlockAttr").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_GetExtData").Copy)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mObjectData", "Get Object Data")
            btnSub.GlobalName = "mObjectData"
            btnRoot.SubItems.Add(btnSub)

            btnRoot.SubItems.Add(objDBI.Item("ID_GetDBLinks").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_IdentifyEntity").Copy)

            '******************************************************
            'Options
            '******************************************************
            btnRoot = mOptions
            ' The first entries in Options open dialogs.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mOptionsRedline", "Redlining...")
            btnSub.GlobalName = "mOptionsRedline"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mEditFTPSites", "Edit FTP Sites...")
            btnSub.GlobalName = "mEditFTPSites"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mSaveLastDirectory", "Save Last Directory Used")
            btnSub.GlobalName = "mSaveLastDirectory"
            ' Check mark starts out matching UseLastDir; toggling it afterwards is handled outside
            ' this method.
            btnSub.Checked = gVars.UseLastDir
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mDisplayFileSize", "Display File Size")
            btnSub.GlobalName = "mDisplayFileSize"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mOpenFilesInNewWindow", "Open Files in New Window")
            btnSub.GlobalName = "mOpenFilesInNewWindow"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mAutoTile", "Auto Tile New Windows")
            btnSub.GlobalName = "mAutoTile"
            ' Auto Tile starts out checked from gVars.AutoTile, the same way as Save Last
            ' Directory.
            btnSub.Checked = gVars.AutoTile
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mHPGLPenColors", "Set HPGL Pen Colors...")
            btnSub.GlobalName = "mHPGLPenColors"
            btnRoot.SubItems.Add(btnSub)

            ' Dockable Tabs becomes the parent of one toggle per dockable tab.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars", "Dockable Tabs")
            btnSub.GlobalName = "mBars"
            btnRoot.SubItems.Add(btnSub)

            ' Root stays on mBars through the OverLook tab entry, so all nine tab entries land in
            ' this submenu.
            btnRoot = btnSub
            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars_Files", "File Tab")
            btnSub.GlobalName = "mBars_Files"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars_LastViewed", "Last Viewed Tab")
            btnSub.GlobalName = "mBars_LastViewed"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars_Groups", "Groups Tab")
            btnSub.GlobalName = "mBars_Groups"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars_Preview", "Preview Tab")
            btnSub.GlobalName = "mBars_Preview"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars_Views", "Views/Layouts Tab")
            btnSub.GlobalName = "mBars_Views"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars_Layers", "Layers Tab")
            btnSub.GlobalName = "mBars_Layers"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars_RedlineEntities", "RedlineEntities Tab")
            btnSub.GlobalName = "mBars_RedlineEntities"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars_Symbols", "Symbols Tab")
            btnSub.GlobalName = "mBars_Symbols"
            btnRoot.SubItems.Add(btnSub)


            btnSub = New DevComponents.DotNetBar.ButtonItem("mBars_OverLook", "OverLook Tab")
            btnSub.GlobalName = "mBars_OverLook"

        btnRoot.SubItems.Add(btnSub)

        ' Back on mOptions; the Options dialog and Save Options each start their own group.
        btnRoot = mOptions
            btnSub = New DevComponents.DotNetBar.ButtonItem("mOptionsDlg", "Options...")
            btnSub.BeginGroup = True
            btnSub.GlobalName = "mOptionsDlg"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mSaveOptions", "Save Options")
            btnSub.BeginGroup = True
            btnSub.GlobalName = "mSaveOptions"
            btnRoot.SubItems.Add(btnSub)

            '******************************************************
            'Window
            '******************************************************
            btnRoot = mWindow
            ' Window arrangement commands are copied from the catalog and added in this order.
            btnRoot.SubItems.Add(objDBI.Item("ID_Cascade").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_Tile").Copy)
            btnRoot.SubItems.Add(objDBI.Item("ID_TileVertical").Copy)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mArrangeIcons", "Arrange Icons")
            btnSub.GlobalName = "mArrangeIcons"
            btnRoot.SubItems.Add(btnSub)

            btnSub = New DevComponents.DotNetBar.ButtonItem("mUseTabs", "Use Tabs for Windows")
            btnSub.GlobalName = "mUseTabs"
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)

            ' New Window and Close All Windows share a group below the tab toggle.
            btnSub = CType(objDBI.Item("ID_NewWindow").Copy, DevComponents.DotNetBar.ButtonItem)
            btnSub.BeginGroup = True
            btnRoot.SubItems.Add(btnSub)
            btnRoot.SubItems.Add(objDBI.Item("ID_CloseAllWindows").Copy)

            'this item is auto populated with list of windows
            Dim WindowsList As New DevComponents.DotNetBar.MdiWindowListItem("mMDIWindowList")
            ' Separator keeps the generated window list apart from the commands; window icons are
            ' turned off in that list.
            WindowsList.BeginGroup = True
            WindowsList.ShowWindowIcons = False
            btnRoot.SubItems.Add(WindowsList)

            '******************************************************
            'Help
            '******************************************************
            btnRoot = mHelp
            btnSub = New DevComponents.DotNetBar.ButtonItem("mHelpDlg", "Help...")
            btnSub.GlobalName = "mHelpDlg"
            btnRoot.SubItems.Add(btnSub)

            ' VB Or and And evaluate both sides. Updates is offered on a standalone install, or on
            ' a network install only when NetworkCountType is 1; for example IsNetwork True with
            ' NetworkCountType 2 leaves it out.
            If Not gVars.IsNetwork Or (gVars.IsNetwork And FLData.NetworkCountType = 1) Then
                btnSub = New DevComponents.DotNetBar.ButtonItem("mUpdates", "Updates...")
                btnSub.GlobalName = "mUpdates"
                btnRoot.SubItems.Add(btnSub)
            End If

            btnSub = New DevComponents.DotNetBar.ButtonItem("mReportProblem", "Report a Problem...")
            btnSub.GlobalName = "mReportProblem"
            btnRoot.SubItems.Add(btnSub)

            ' About is the last fixed Help entry and always appears.
            btnSub = New DevComponents.DotNetBar.ButtonItem("mAbout", "About GalriNex...")
            btnSub.GlobalName = "mAbout"
            btnRoot.SubItems.Add(btnSub)


            '******************************************************
            'Test
            '******************************************************
            btnRoot = mTest

            ' The stored "ShowTestMenu" value must be exactly 1 to fill the Test menu; the default
            ' 0 applies when the setting is missing, and then the whole menu is hidden.
            If FLUser.ReadInt("ShowTestMenu", 0) = 1 Then

                ' Test entries are plain items with GlobalName only; their actions are wired
                ' elsewhere by these names.
                btnSub = New DevComponents.DotNetBar.ButtonItem("mTest_GetINIPath", "Get INI Path...")
                btnSub.GlobalName = "mTest_GetINIPath"
                btnRoot.SubItems.Add(btnSub)

                btnSub = New DevComponents.DotNetBar.ButtonItem("mTest_MsgBox", "MsgBox...")
                btnSub.GlobalName = "mTest_MsgBox"
                btnRoot.SubItems.Add(btnSub)

                btnSub = New DevComponents.DotNetBar.ButtonItem("mTest_Layout_Save", "Layout Save")
                btnSub.GlobalName = "mTest_Layout_Save"
                btnRoot.SubItems.Add(btnSub)

                btnSub = New DevComponents.DotNetBar.ButtonItem("mTest_Dialog", "Test Dialog")
                btnSub.GlobalName = "mTest_Dialog"
                btnRoot.SubItems.Add(btnSub)

                btnSub = New DevComponents.DotNetBar.ButtonItem("mTest_OverLook", "Test OverLook")
                btnSub.GlobalName = "mTest_OverLook"
                btnRoot.SubItems.Add(btnSub)

                ' Layout is recalculated after the test entries are added, so the menu bar resizes
                ' for the newly filled menu.
                frmMain.MainMenu.RecalcLayout()

                ' Dropping items onto the main menu is turned off only in this branch; when the
                ' test menu is hidden the setting is left as it was.
                frmMain.MainMenu.AcceptDropItems = False
            Else
                ' Hiding mTest also hides the "mTest" entry with its image that was added to File
                ' at the start.
                btnRoot.Visible = False
            End If


        Catch ex As System.Exception
            ' The first argument, the exception, empty text and the method name go to the shared
            ' error handler; nothing is retried and nothing after the failing entry is built.
            HandleError(True, ex, "", "CreateMainMenus")
        End Try


	End Sub

End Class
