' Builds and runs a docked layer panel: an owner-drawn list of the current drawing's layers with a
' visibility checkbox and a color swatch per layer, buttons for bulk on/off/color edits, and a
' combo of saved layer configurations. Refresh reads layer names, visibility and color through the
' channel functions into Layer_Item objects. All edits then change only those in-memory items
' until ApplyChanges writes every item back with SetLayerAttributes and optionally sends a redraw.
' The InRefresh flag is shared between Refresh and the combo handler so that repopulating the
' combo does not switch configurations, and Resize positions every control from the parent's
' current size.
Option Strict On
Imports System.Data.OleDb
Imports System.Text
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Drawing

''' <summary>
''' Owns every control it creates inside the parent dock container; callers construct it once, then
''' call Refresh whenever the current file may have changed.
''' </summary>
Public Class LayersClass
    Private WithEvents mParent As DevComponents.DotNetBar.PanelDockContainer
    Private mLayerList As ListBox
    Private mImageList As ImageList
    ''' <summary>
    ''' Cache pairing a color number with an image index in mImageList; slot 0 is never used because
    ''' the constructor sizes the array to a single element and both lookups scan from index 1.
    ''' </summary>
    Private ImageItem() As Image_Item
    Private btnTurnOn As DevComponents.DotNetBar.ButtonX
    Private btnTurnOff As DevComponents.DotNetBar.ButtonX
    Private btnColor As DevComponents.DotNetBar.ButtonX
    Private btnApply As DevComponents.DotNetBar.ButtonX
    Private btnSelectAll As DevComponents.DotNetBar.ButtonX
    Private btnDeSelectAll As DevComponents.DotNetBar.ButtonX
    Private btnSaveAs As DevComponents.DotNetBar.ButtonX
    Private btnDefaultLayerConfig As DevComponents.DotNetBar.ButtonX
    Private cboLayerConfig As DevComponents.DotNetBar.Controls.ComboBoxEx
    Private lblLayerConfig As DevComponents.DotNetBar.LabelX
    Private mCheckImage As Bitmap
    ''' <summary>
    ''' Starts True so that the final `Enabled = False` in the constructor counts as a change and
    ''' actually disables the controls.
    ''' </summary>
    Private mEnabled As Boolean = True
    ''' <summary>
    ''' File that the list was last filled from; Refresh compares it with gVars.CurrentFile to skip
    ''' reloading the same drawing.
    ''' </summary>
    Private mCurDrawing As String
    ''' <summary>
    ''' Set while Refresh runs so that cboLayerConfig_SelectedIndexChanged ignores the index changes
    ''' caused by refilling the combo.
    ''' </summary>
    Private InRefresh As Boolean
    Private mHasLayerConfigPermission As Boolean = True
    ''' <summary>
    ''' Popup is built lazily on the first right-click and then reused.
    ''' </summary>
    Private mContextMenu As ButtonItem
    Private mDotNetBarManager As DotNetBarManager

    ''' <summary>
    ''' Holds the pending, unapplied state of one layer; ToString returns the name, which the sorted
    ''' ListBox uses both for ordering and for the text drawn in mlayerlist_DrawItem.
    ''' </summary>
    Private Class Layer_Item
        Private mLayerName As String
        ''' <summary>
        ''' Color number as read from GetLayerAttributes; it stays 0 when that call returns a
        ''' negative value.
        ''' </summary>
        Private mColor As Integer
        Private mChecked As Boolean
        Public Sub New(ByVal LayerName As String)
            mLayerName = LayerName
        End Sub
        Public Property Color() As Integer
            Get
                Return mColor
            End Get
            Set(ByVal Value As Integer)
                mColor = Value
            End Set
        End Property
        Public Property Checked() As Boolean
            Get
                Return mChecked
            End Get
            Set(ByVal Value As Boolean)
                mChecked = Value
            End Set
        End Property
        Public Property LayerName() As String
            Get
                Return mLayerName
            End Get
            Set(ByVal Value As String)
                mLayerName = Value
            End Set
        End Property
        Public Overrides Function ToString() As String
            Return mLayerName
        End Function
    End Class

    ''' <summary>
    ''' One cache entry for ImageIndexForThisColor and ColorNoForThisImageIndex.
    ''' </summary>
    Private Structure Image_Item
        Public ColorNumber As Integer
        Public ImageListIndex As Integer
    End Structure

    ''' <summary>
    ''' Creates and lays out all controls, wires their handlers, then starts disabled; the panel
    ''' only becomes enabled when Refresh finds a loaded file.
    ''' </summary>
    Public Sub New(ByVal Parent As DevComponents.DotNetBar.PanelDockContainer, ByVal BarManager As DevComponents.DotNetBar.DotNetBarManager)
        Try
            mDotNetBarManager = BarManager
            mParent = Parent

            Dim flPanel As New DevComponents.DotNetBar.PanelEx()
            flPanel.ColorSchemeStyle = eDotNetBarStyle.StyleManagerControlled
            flPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Dim fFont As Font

            mImageList = New ImageList()

            mLayerList = New ListBox()
            With mLayerList
                .Dock = DockStyle.Top
                ' Provisional height only; Resize later sets it to the parent height minus 110.
                .Height = CInt(mParent.Height * 0.8)
                ' Sorted means item indexes follow layer name order, not the order the layers were
                ' enumerated in.
                .Sorted = True
                .SelectionMode = SelectionMode.MultiExtended
                ' Owner drawing with a fixed 18-pixel height is what lets mlayerlist_DrawItem
                ' place the swatch and checkbox at fixed offsets that mlayerlist_MouseUp
                ' hit-tests.
                .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
                .ItemHeight = 18
                fFont = New Font(.Font.FontFamily, 10)
                .Font = fFont
                .HorizontalScrollbar = True
            End With
            flPanel.Controls.Add(mLayerList)

            ' BUTTON
            btnTurnOn = New DevComponents.DotNetBar.ButtonX()
            btnTurnOff = New DevComponents.DotNetBar.ButtonX()
            btnColor = New DevComponents.DotNetBar.ButtonX()
            btnApply = New DevComponents.DotNetBar.ButtonX()
            btnSelectAll = New DevComponents.DotNetBar.ButtonX()
            btnDeSelectAll = New DevComponents.DotNetBar.ButtonX()
            btnApply = New DevComponents.DotNetBar.ButtonX()

            'BUTTON
            btnSaveAs = New DevComponents.DotNetBar.ButtonX()

            'BUTTON
            btnDefaultLayerConfig = New DevComponents.DotNetBar.ButtonX()

            'COMBOBOX
            cboLayerConfig = New DevComponents.DotNetBar.Controls.ComboBoxEx()

            'LABEL
            lblLayerConfig = New DevComponents.DotNetBar.LabelX()


            With btnTurnOn
                .Image = frmMain.Ilist_Buttons.Images(108)
                .Size = New Size(20, 20)
                .Tooltip = "Turn On selected layers."
                .ColorTable = eButtonColor.OrangeWithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Visible = True
            End With

            With btnTurnOff
                .Image = frmMain.Ilist_Buttons.Images(107)
                .Size = New Size(20, 20)
                .Tooltip = "Turn Off selected layers."
                .ColorTable = eButtonColor.OrangeWithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Visible = True
            End With
            With btnColor
                .Image = frmMain.Ilist_Buttons.Images(106)
                .Size = New Size(20, 20)
                .Tooltip = "Change color of selected layers."
                .ColorTable = eButtonColor.OrangeWithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Visible = True
            End With

            fFont = New Font(btnSelectAll.Font.FontFamily, 8)
            With btnSelectAll
                .Font = fFont
                .Size = New Size(52, 20)
                .Text = "Select All"
                .Tooltip = "Select all layers."
                .ColorTable = eButtonColor.OrangeWithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Visible = True
            End With
            With btnDeSelectAll
                .Font = fFont
                .Size = New Size(64, 20)
                .Text = "Unselect All"
                .Tooltip = "Unselect all layers."
                .ColorTable = eButtonColor.OrangeWithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Visible = True
            End With

            ' SAVE AS Bttn
            With btnSaveAs
                .Image = frmMain.Ilist_Buttons.Images(22)
                .Size = New Size(20, 20)
                .Tooltip = "Save selected layers as a Layer Configuration."
                .ColorTable = eButtonColor.OrangeWithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Visible = True
            End With

            ' DEFAULT LAYER CONFIG Bttn

            With btnDefaultLayerConfig
                .Image = frmMain.Ilist_Buttons.Images(Buttons.ID_DefaultLayerConfig)
                .Size = New Size(20, 20)
                .Tooltip = "Modify Layer Configurations."
                .ColorTable = eButtonColor.OrangeWithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Visible = True
                ' Multiplying by -1 and converting with CBool makes any nonzero value of
                ' LayerConfigOK enable the control, and zero disable it.
                .Enabled = CBool(-1 * flPerm.LayerConfigOK)
            End With
            With lblLayerConfig
                .Text = "Layer Config:"
                .BackColor = System.Drawing.Color.Transparent
                .Enabled = CBool(-1 * flPerm.LayerConfigOK)
            End With

            With cboLayerConfig
                .Height = 20
                .DrawMode = DrawMode.OwnerDrawFixed
                .DropDownStyle = ComboBoxStyle.DropDownList
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Visible = True
                .Enabled = CBool(-1 * flPerm.LayerConfigOK)
            End With
            With btnApply
                .Size = New Size(60, 20)
                .Text = "Apply"
                .Tooltip = "Apply layer changes."
                .ColorTable = eButtonColor.OrangeWithBackground
                .Style = eDotNetBarStyle.StyleManagerControlled
                .Visible = True
            End With
            AddHandler btnTurnOn.Click, AddressOf btnTurnOn_Click
            AddHandler btnTurnOff.Click, AddressOf btnTurnOff_Click
            AddHandler btnColor.Click, AddressOf btnColor_Click
            AddHandler btnApply.Click, AddressOf btnApply_Click
            AddHandler btnSelectAll.Click, AddressOf btnSelectAll_Click
            AddHandler btnDeSelectAll.Click, AddressOf btnDeSelectAll_Click
            ' Keeps the layout in step with the dock container, because Resize computes every
            ' position from mParent's size.
            AddHandler mParent.SizeChanged, AddressOf mParent_SizeChanged

            AddHandler mLayerList.DrawItem, AddressOf mlayerlist_DrawItem
            AddHandler mLayerList.DoubleClick, AddressOf mlayerlist_DoubleClick
            AddHandler mLayerList.MouseUp, AddressOf mlayerlist_MouseUp

            AddHandler btnSaveAs.Click, AddressOf btnSaveAs_Click
            AddHandler btnDefaultLayerConfig.Click, AddressOf btnDefaultLayerConfig_Click

            AddHandler cboLayerConfig.SelectedIndexChanged, AddressOf cboLayerConfig_SelectedIndexChanged

            flPanel.Controls.Add(btnTurnOn)
            flPanel.Controls.Add(btnTurnOff)
            flPanel.Controls.Add(btnColor)
            flPanel.Controls.Add(btnApply)
            flPanel.Controls.Add(btnSelectAll)
            flPanel.Controls.Add(btnDeSelectAll)
            flPanel.Controls.Add(btnSaveAs)
            flPanel.Controls.Add(cboLayerConfig)
            flPanel.Controls.Add(lblLayerConfig)
            flPanel.Controls.Add(btnDefaultLayerConfig)

            mParent.Controls.Add(flPanel)
            ' Creates the single unused slot 0 so that UBound starts at 0 and the cache loops run
            ' zero times until an entry is added.
            ReDim ImageItem(0)
            Resize()
            ' Disables every control through the property setter; the layer-config controls are
            ' additionally gated by mHasLayerConfigPermission.
            Me.Enabled = False
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.New", "")
        End Try
    End Sub
    ''' <summary>
    ''' Setting this re-applies enabling at once, so the layer-config controls reflect the new
    ''' permission without waiting for Enabled to change.
    ''' </summary>
    Public Property HasLayerConfigPermission() As Boolean
        Get
            Return mHasLayerConfigPermission
        End Get
        Set(ByVal Value As Boolean)
            mHasLayerConfigPermission = Value
            ResetPermissions()
        End Set
    End Property
    ''' <summary>
    ''' Enables the four layer-config controls only when the panel is enabled and permission is
    ''' granted. CInt(True) is -1 in VB, so True with permission gives -1 * 1 = -1, which CBool
    ''' turns into True; any zero factor gives False.
    ''' </summary>
    Private Sub ResetPermissions()
        Try
            Dim TempEnabled As Integer
            If Me.mHasLayerConfigPermission = True Then TempEnabled = 1 Else TempEnabled = 0
            btnSaveAs.Enabled = CBool(CInt(mEnabled) * TempEnabled)
            cboLayerConfig.Enabled = CBool(CInt(mEnabled) * TempEnabled)
            lblLayerConfig.Enabled = CBool(CInt(mEnabled) * TempEnabled)
            btnDefaultLayerConfig.Enabled = CBool(CInt(mEnabled) * TempEnabled)
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.ResetPermissions", "")
        End Try
    End Sub
    ''' <summary>
    ''' Acts only on a real change of value; the layer-config controls use the same permission
    ''' product as ResetPermissions, so both places must be kept in step.
    ''' </summary>
    Public Overloads Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mEnabled Then
                Try
                    Me.mEnabled = Value
                    btnTurnOn.Enabled = Value
                    btnTurnOff.Enabled = Value
                    btnColor.Enabled = Value
                    btnApply.Enabled = Value
                    btnSelectAll.Enabled = Value
                    btnDeSelectAll.Enabled = Value
                    mLayerList.Enabled = Value
                    Dim TempEnabled As Integer
                    If Me.mHasLayerConfigPermission = True Then TempEnabled = 1 Else TempEnabled = 0
                    btnSaveAs.Enabled = CBool(CInt(mEnabled) * TempEnabled)
                    cboLayerConfig.Enabled = CBool(CInt(mEnabled) * TempEnabled)
                    lblLayerConfig.Enabled = CBool(CInt(mEnabled) * TempEnabled)
                    btnDefaultLayerConfig.Enabled = CBool(CInt(mEnabled) * TempEnabled)
                Catch ex As Exception
                    HandleError(True, ex, "LayersClass.Enabled.Set", "")
                End Try
            End If
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the layer list from the channel unless the same file is still shown and
    ''' ForceRefresh is False. When no file is loaded, the list is left empty and the panel is
    ''' disabled. Otherwise each layer name is enumerated, its visibility and color are read, the
    ''' widest name is measured for horizontal scrolling, and the configuration combo is refilled.
    ''' </summary>
    Public Overloads Sub Refresh(Optional ByVal ForceRefresh As Boolean = False)
        Dim LayerName As String
        Dim sB As New System.Text.StringBuilder(256)
        Dim li As Layer_Item
        Dim Success As Integer
        Dim MaxWidth As Integer
        Dim textSize As SizeF
        Dim g As Graphics
        Dim w As Integer
        Try
            Me.InRefresh = True
            ' Skips all channel calls when the list already reflects the current file; callers
            ' must pass ForceRefresh after layers change within the same file.
            If mCurDrawing = gVars.CurrentFile And ForceRefresh = False Then
                InRefresh = False
                Exit Sub
            End If
            mCurDrawing = gVars.CurrentFile
            ' Cleared before the load check so that a closed file leaves an empty list.
            mLayerList.Items.Clear()
            If GetFLStatus(gChannel, FLStatus.CMD_ST_FILE_LOADED) = 0 Then
                Enabled = False ' Disable layers button.
                Exit Sub
            End If
            Enabled = True

            Success = GetFirstLayerName(gChannel, sB)
            g = mLayerList.CreateGraphics()
            ' GetFirstLayerName and GetNextLayerName refill the same StringBuilder; the loop stops
            ' when the return value drops below 1, and empty names are skipped.
            While Success >= 1
                LayerName = sB.ToString()
                If LayerName <> "" Then
                    textSize = g.MeasureString(LayerName, mLayerList.Font)
                    If textSize.Width > MaxWidth Then MaxWidth = CInt(textSize.Width)
                    li = New Layer_Item(LayerName)
                    ' Visibility counts as on only when the attribute call returns exactly
                    ' FL_SUCCESS; any other value leaves the checkbox off.
                    If GetLayerAttributes(gChannel, LayerName, FLLayerAtt.LA_VISIBLE) = FLBool.FL_SUCCESS Then
                        li.Checked = True
                    Else
                        li.Checked = False
                    End If
                    w = GetLayerAttributes(gChannel, LayerName, FLLayerAtt.LA_COLOR)
                    If w >= 0 Then li.Color = w
                    mLayerList.Items.Add(li)
                End If
                Success = GetNextLayerName(gChannel, sB)
            End While
            g.Dispose()
            If MaxWidth > 0 Then
                ' The 38 covers the 35-pixel text offset used in mlayerlist_DrawItem plus a small
                ' margin, so the longest name can scroll fully into view.
                mLayerList.HorizontalExtent = MaxWidth + 38
            End If
            ' Runs while InRefresh is still True, so the combo's SelectedIndexChanged events
            ' raised during refilling are ignored.
            RefreshConfigList()
            InRefresh = False
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.Refresh", "")
            InRefresh = False
        End Try
    End Sub
    ''' <summary>
    ''' Refills the combo with "None" at index 0 followed by every non-empty configuration name,
    ''' then selects the entry that equals the configuration name read from CI_LAYER_CONFIG_NAME.
    ''' When nothing matches, for example when that name is empty, "None" stays selected.
    ''' </summary>
    Private Sub RefreshConfigList()
        Dim LayerConfig, curConfig As String
        Dim sB As New System.Text.StringBuilder(200)
        Dim Success, dummy As Integer

        Try
            Success = GetFirstLayerConfigName(gChannel, sB)
            cboLayerConfig.Items.Clear()
            cboLayerConfig.Items.Add("None")
            While Success >= 1
                LayerConfig = sB.ToString()
                If LayerConfig <> "" Then
                    cboLayerConfig.Items.Add(LayerConfig)
                End If
                LayerConfig = New String(Chr(0), 200)
                Success = GetNextLayerConfigName(gChannel, sB)
            End While
            GetFLConfig(gChannel, FLConfigItem.CI_LAYER_CONFIG_NAME, dummy, sB)
            ' Selecting index 0 first guarantees a valid selection whenever the loop below finds
            ' no match.
            cboLayerConfig.SelectedIndex = 0
            curConfig = sB.ToString
            Dim i As Integer
            For i = 0 To cboLayerConfig.Items.Count - 1
                If cboLayerConfig.Items(i).ToString = curConfig Then
                    cboLayerConfig.SelectedIndex = i
                    Exit For
                End If
            Next i
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.RefreshConfigList", "")
        End Try
    End Sub
    ''' <summary>
    ''' Lays out everything from the parent's size. The five-button row is centered under the list,
    ''' Apply is centered below it, and the label, combo and two small buttons follow. For example,
    ''' with a list width of 200, l = CInt((200 - 15 - 60 - 52 - 64) / 2) = CInt(4.5) = 4, since VB
    ''' rounds halves to even. The buttons then start at 4, 59, 129, 152 and 175, and the row ends
    ''' at 195.
    ''' </summary>
    Public Overloads Sub Resize()
        Dim t, l, sp As Integer
        Try
            mLayerList.Height = mParent.Height - 110
            t = mLayerList.Top + mLayerList.Height + 7
            sp = 3
            ' sp is the spacing between buttons. The space between btnDeSelectAll & btnTurnOn is double sp.
            l = CInt((mLayerList.Width - sp * 5 - btnTurnOn.Width * 3 - btnSelectAll.Width - btnDeSelectAll.Width) / 2)
            ' A parent narrower than the button row would give a negative start, so the row is
            ' pinned at 1 and overflows to the right.
            If l < 1 Then l = 1
            btnSelectAll.Top = t
            btnSelectAll.Left = l
            l = l + btnSelectAll.Width + sp
            btnDeSelectAll.Top = t
            btnDeSelectAll.Left = l
            l = l + btnDeSelectAll.Width + sp + sp
            btnTurnOn.Top = t
            btnTurnOn.Left = l
            l = l + btnTurnOn.Width + sp
            btnTurnOff.Top = t
            btnTurnOff.Left = l
            l = l + btnTurnOff.Width + sp
            btnColor.Top = t
            btnColor.Left = l
            With btnApply
                .Top = btnColor.Top + btnColor.Height + 8
                .Left = CInt((mParent.Width - .Width) / 2)
            End With
            l = 10
            With lblLayerConfig
                .Left = l
                .Top = btnApply.Top + btnApply.Height + 10
                .AutoSize = True
            End With
            With cboLayerConfig
                .Left = l
                .Top = lblLayerConfig.Top + lblLayerConfig.Height + 1
                ' Leaves room for the two 20-pixel buttons and their gaps; with a parent width of
                ' 200 the combo is 200 - 20 - 40 - 6 = 134 wide, Save As sits at 147, the config
                ' button at 170, and the row ends at 190, mirroring the 10-pixel left margin.
                .Width = mParent.Width - .Left * 2 - btnSaveAs.Width * 2 - sp * 2
            End With
            With btnSaveAs
                .Left = cboLayerConfig.Left + cboLayerConfig.Width + sp
                .Top = cboLayerConfig.Top
            End With
            With btnDefaultLayerConfig
                .Left = btnSaveAs.Left + btnSaveAs.Width + sp
                .Top = cboLayerConfig.Top
            End With
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.Resize", "")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the mImageList index of a swatch bitmap for a color number, creating and caching it
    ''' on first request. Numbers 0 to 8 are drawn without an RGB string; numbers 9 to 255 use
    ''' RGBstr, which is fetched through GetColorInfo2 when not supplied. On an exception it returns
    ''' 0.
    ''' </summary>
    Private Function ImageIndexForThisColor(ByVal ColorNo As Integer, Optional ByVal RGBstr As String = "") As Integer
        Dim NewBitmap As Image
        Dim i As Integer
        Try
            For i = 1 To UBound(ImageItem)
                If ImageItem(i).ColorNumber = ColorNo Then
                    ImageIndexForThisColor = ImageItem(i).ImageListIndex
                    Exit Function
                End If
            Next i
            ' If we get here, we need to add this Image to mImageList and to the ImageArray
            NewBitmap = Nothing
            If ColorNo >= 0 And ColorNo < 9 Then
                NewBitmap = Tools.GetColorBitmap(ColorNo, "")
            Else
                If ColorNo > 8 And ColorNo < 256 Then
                    If RGBstr = "" Then
                        Dim s1 As New System.Text.StringBuilder(20)
                        Dim s2 As New System.Text.StringBuilder(50)
                        GetColorInfo2(ColorNo, s1, s2)
                        RGBstr = s1.ToString
                    End If
                    NewBitmap = Tools.GetColorBitmap(ColorNo, RGBstr)
                End If
            End If
            mImageList.Images.Add(NewBitmap)

            ' Grows the cache by one; the new entry's index is the last image just added, so the
            ' cache and mImageList stay aligned only if images are added here and nowhere else.
            ReDim Preserve ImageItem(UBound(ImageItem) + 1)
            ImageItem(UBound(ImageItem)).ColorNumber = ColorNo
            ImageItem(UBound(ImageItem)).ImageListIndex = mImageList.Images.Count - 1
            ImageIndexForThisColor = ImageItem(UBound(ImageItem)).ImageListIndex
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.ImageIndexForThisColor", "")
            ImageIndexForThisColor = 0
        End Try
    End Function
    ''' <summary>
    ''' Reverse lookup of the cache; returns 0 when no entry has that image index, which cannot be
    ''' told apart from a real color number of 0.
    ''' </summary>
    Private Function ColorNoForThisImageIndex(ByVal ItemIndex As Integer) As Integer
        Dim i As Integer
        For i = 1 To UBound(ImageItem)
            If ImageItem(i).ImageListIndex = ItemIndex Then
                ColorNoForThisImageIndex = ImageItem(i).ColorNumber
                Exit Function
            End If
        Next i
        ColorNoForThisImageIndex = 0
    End Function
    ''' <summary>
    ''' Converts a color number to a drawing color by asking GetColorInfo2 for its RGB string and
    ''' parsing it. Negative numbers give Color.Empty, and an exception gives black.
    ''' </summary>
    Private Function GetColorForThisFLColor(ByVal FLColor As Integer) As System.Drawing.Color
        Try
            If FLColor < 0 Then Return New Color
            Dim sRGB As New System.Text.StringBuilder(20)
            Dim sN As New System.Text.StringBuilder(50)
            GetColorInfo2(FLColor, sRGB, sN)
            Return Tools.GetColorFromRGBString(sRGB.ToString)
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.GetColorForThisFLColor", "")
            Return Color.Black
        End Try
    End Function

    ''' <summary>
    ''' Builds the four-item popup once, registers it with the bar manager so that it can be shown,
    ''' and opens it at the mouse position each time. The item names set here are the keys that
    ''' mContextMenu_PopupShowing looks up.
    ''' </summary>
    Private Sub ShowContextMenu()
        Try
            Dim cmLoc As Point
            If mContextMenu Is Nothing Then
                mContextMenu = New DevComponents.DotNetBar.ButtonItem
                With mContextMenu
                    .Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
                    .AutoExpandOnClick = True
                End With

                AddHandler mContextMenu.PopupShowing, AddressOf mContextMenu_PopupShowing

                Dim ThisMenuItem As DevComponents.DotNetBar.ButtonItem

                ThisMenuItem = New DevComponents.DotNetBar.ButtonItem
                ThisMenuItem.Name = "cmTurnOn"
                ThisMenuItem.Text = "Turn On Selected Layers"
                AddHandler ThisMenuItem.Click, AddressOf TurnOnMenu_Clicked
                mContextMenu.SubItems.Add(ThisMenuItem)
                ThisMenuItem = New DevComponents.DotNetBar.ButtonItem
                ThisMenuItem.Name = "cmTurnOff"
                ThisMenuItem.Text = "Turn Off Selected Layers"
                AddHandler ThisMenuItem.Click, AddressOf TurnOffMenu_Clicked
                mContextMenu.SubItems.Add(ThisMenuItem)
                ThisMenuItem = New DevComponents.DotNetBar.ButtonItem
                ThisMenuItem.Name = "cmLayerColor"
                ThisMenuItem.Text = "Change Layer Color"
                AddHandler ThisMenuItem.Click, AddressOf LayerColorMenu_Clicked
                mContextMenu.SubItems.Add(ThisMenuItem)
                ThisMenuItem = New DevComponents.DotNetBar.ButtonItem
                ThisMenuItem.Name = "cmApply"
                ThisMenuItem.Text = "Apply Changes"
                AddHandler ThisMenuItem.Click, AddressOf ApplyChangesMenu_Clicked
                mContextMenu.SubItems.Add(ThisMenuItem)
                mDotNetBarManager.RegisterPopup(mContextMenu)
            End If
            cmLoc = Cursor.Position
            mContextMenu.PopupMenu(cmLoc)
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.ShowContextMenu", "")
        End Try
    End Sub
    ''' <summary>
    ''' Runs before each display: the three selection-based commands are enabled only when at least
    ''' one layer is selected, while Apply stays enabled because it writes every layer regardless of
    ''' selection.
    ''' </summary>
    Private Sub mContextMenu_PopupShowing(ByVal sender As Object, ByVal e As EventArgs)
        Try
            mContextMenu.SubItems("cmTurnOn").Enabled = True
            If mLayerList.SelectedItems.Count = 0 Then
                mContextMenu.SubItems("cmTurnOn").Enabled = False
            End If
            mContextMenu.SubItems("cmTurnOff").Enabled = True
            If mLayerList.SelectedItems.Count = 0 Then
                mContextMenu.SubItems("cmTurnOff").Enabled = False
            End If
            mContextMenu.SubItems("cmLayerColor").Enabled = True
            If mLayerList.SelectedItems.Count = 0 Then
                mContextMenu.SubItems("cmLayerColor").Enabled = False
            End If
            mContextMenu.SubItems("cmApply").Enabled = True
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.mContextMenu_PopupShowing", "")
        End Try
    End Sub
    Private Sub TurnOnMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        TurnOnLayers()
    End Sub
    Private Sub TurnOffMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        TurnOffLayers()
    End Sub
    Private Sub ApplyChangesMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        ApplyChanges(True)
    End Sub
    Private Sub LayerColorMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        ChangeColor()
    End Sub

    ''' <summary>
    ''' Paints one row: the background turns steel blue when the row is selected, a 12×12 color
    ''' swatch with a black border sits at x = 3, a checkbox image sits at x = 17, and the name
    ''' starts at x + 35. These offsets are the regions that mlayerlist_MouseUp hit-tests and that
    ''' Refresh's horizontal extent allows for.
    ''' </summary>
    Private Sub mlayerlist_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim sRect As Rectangle = New Rectangle()
        Dim lI As Layer_Item
        Dim c, bkColor As Color
        sRect = e.Bounds
        ' The ListBox can request a draw with index -1 (for example when empty), and there is no
        ' item to cast then.
        If e.Index >= 0 Then
            Try
                sRect.X = sRect.X + 1
                sRect.Width = sRect.Width - 2
                lI = CType(mLayerList.Items(e.Index), Layer_Item)
                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    bkColor = System.Drawing.Color.SteelBlue
                Else
                    bkColor = System.Drawing.Color.White
                End If
                Using bkBrush As New SolidBrush(bkColor)
                    e.Graphics.FillRectangle(bkBrush, sRect)
                End Using
                Dim f As Font = e.Font
                Using fgBrush As New SolidBrush(e.ForeColor)
                    e.Graphics.DrawString(mLayerList.Items(e.Index).ToString(), f, _
                        fgBrush, e.Bounds.X + 35, e.Bounds.Y + 2)
                End Using
                ' Vertically centers the 12-pixel swatch; with the 18-pixel item height this gives
                ' (18 - 12) / 2 = 3.
                Dim yOffset As Integer = CInt((e.Bounds.Height - 12) / 2)
                c = GetColorForThisFLColor(lI.Color)
                Using swBrush As New SolidBrush(c)
                    e.Graphics.FillRectangle(swBrush, 3, e.Bounds.Y + yOffset, 12, 12)
                End Using
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, _
                    3, e.Bounds.Y + yOffset, 12, 12)
                Dim XCheckBox As Integer = 17
                Dim YCheckBox As Integer = e.Bounds.Y
                If lI.Checked Then
                    e.Graphics.DrawImage(frmMain.Ilist_Buttons.Images(109), XCheckBox, YCheckBox)
                Else
                    e.Graphics.DrawImage(frmMain.Ilist_Buttons.Images(110), XCheckBox, YCheckBox)
                End If
            Catch ex As Exception
                HandleError(True, ex, "LayersClass.mlayerlist_DrawItem", "")
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Applies the chosen configuration and reloads the current file so that it takes effect. Index
    ''' 0, "None", is sent as an empty name. Changes made by Refresh are ignored through InRefresh.
    ''' </summary>
    Private Sub cboLayerConfig_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If InRefresh = True Then Exit Sub
            If cboLayerConfig.SelectedIndex > -1 Then
                If cboLayerConfig.SelectedIndex = 0 Then
                    SetFLConfig(gChannel, FLConfigItem.CI_LAYER_CONFIG_NAME, FLBool.FL_SUCCESS, "")
                Else
                    SetFLConfig(gChannel, FLConfigItem.CI_LAYER_CONFIG_NAME, FLBool.FL_SUCCESS, cboLayerConfig.Items(cboLayerConfig.SelectedIndex).ToString())
                End If
                ViewFile(gVars.CurrentFile, CType(0, VT), NEW_WINDOW.NW_None, "")
            End If
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.cboLayerConfig_SelectedIndexChanged", "")
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the pending visibility of the single selected layer and repaints only that row; with
    ''' several layers selected it does nothing.
    ''' </summary>
    Private Sub mlayerlist_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            DebugOutput("mlayerlist_DoubleClick")
            If mLayerList.SelectedItems.Count = 1 Then
                If CType(mLayerList.SelectedItem, Layer_Item).Checked = True Then
                    CType(mLayerList.SelectedItem, Layer_Item).Checked = False
                Else
                    CType(mLayerList.SelectedItem, Layer_Item).Checked = True
                End If
                mLayerList.Invalidate(mLayerList.GetItemRectangle(mLayerList.SelectedIndex))
            End If
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.mlayerlist_DoubleClick", "")
        End Try
    End Sub
    ''' <summary>
    ''' Left-click hit-testing on a single selected row. An x position strictly between 16 and 33
    ''' toggles the checkbox, and strictly between 3 and 16 opens the palette picker next to the
    ''' click point and stores the returned color. Both paths deselect the row first, so the click
    ''' does not leave it highlighted. A right-click opens the context menu.
    ''' </summary>
    Private Sub mlayerlist_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim idx As Integer
        Dim li As Layer_Item
        Dim newPoint As System.Drawing.Point
        Dim RGBstring As New System.Text.StringBuilder(50)
        Dim PaletteIndex As New System.Text.StringBuilder(20)
        Dim x As Integer, y As Integer, ii As Integer

        ' Double-clicks are handled by mlayerlist_DoubleClick; without this check the second
        ' MouseUp would toggle again or reopen the palette.
        If e.Clicks > 1 Then Exit Sub 'Ignore double clicks
        DebugOutput("mlayerlist_MouseUp")
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If mLayerList.SelectedItems.Count = 1 Then
                    ' The bounds are exclusive, so a click at exactly x = 16 matches neither
                    ' region.
                    If e.X > 16 And e.X < 33 Then
                        idx = mLayerList.SelectedIndex
                        li = CType(mLayerList.SelectedItem, Layer_Item)
                        mLayerList.SetSelected(idx, False)
                        If li.Checked = True Then
                            li.Checked = False
                        Else
                            li.Checked = True
                        End If
                    End If
                    If e.X > 3 And e.X < 16 Then

                        li = CType(mLayerList.SelectedItem, Layer_Item)
                        idx = mLayerList.SelectedIndex
                        mLayerList.SetSelected(idx, False)

                        If Not (li Is Nothing) Then
                            newPoint = GetStartPointForDisplayingAForm(mLayerList.RectangleToScreen(New Rectangle(e.X, e.Y, 16, 16)), gVars.ColorPaletteSize)
                            x = newPoint.X
                            y = newPoint.Y
                            ii = li.Color
                            ' ii is seeded with the layer's current color and receives the picked
                            ' one; unlike ChangeColor, the return value is not checked, so
                            ' whatever ends up in ii is stored.
                            GetPaletteIndex2(mParent.Handle, x, y, ii, PaletteIndex, RGBstring)
                            li.Color = ii
                        End If
                    End If
                End If
            ElseIf e.Button = MouseButtons.Right Then
                ShowContextMenu()
            End If
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.mlayerlist_MouseUp", "")
        End Try
    End Sub
    Private Sub mParent_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        Resize()
    End Sub
    ''' <summary>
    ''' Saves the current list state as a new named configuration. It first pushes pending edits
    ''' without a redraw, so that the saved configuration matches what the list shows. Names are
    ''' compared case-insensitively against every combo entry, "None" included, so "none" is
    ''' rejected as a duplicate. An empty reply, including a cancelled InputBox, exits before
    ''' anything is saved.
    ''' </summary>
    Private Sub btnSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim NewName As String
        Dim res, i As Integer
        Dim AlreadyExists As Boolean
        Try
            ApplyChanges(False)
            NewName = InputBox("Please provide a name for this Layer Configuration:", "Save Layer Configuration")
            If NewName = "" Then Exit Sub
            AlreadyExists = False
            For i = 0 To cboLayerConfig.Items.Count - 1
                If LCase(NewName) = LCase(cboLayerConfig.Items(i).ToString()) Then AlreadyExists = True : Exit For
            Next i
            If Not AlreadyExists Then
                res = SaveCurrentLayerConfig(gChannel, NewName)
                If res = FLBool.FL_SUCCESS Then
                    ' The new name is added to the combo but not selected, so no configuration
                    ' switch or file reload is triggered.
                    Me.cboLayerConfig.Items.Add(NewName)
                End If
            Else
                MsgboxA("This name already exists!", Nothing, MsgBoxStyle.OkOnly)
            End If
            ' Redraws so that the attributes pushed by ApplyChanges(False) become visible, whether
            ' or not the save succeeded.
            SendFLCommand(gChannel, FLCommand.CMD_REDRAW, 0)
            Me.mLayerList.Focus()
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.btnSaveAs_Click", "")
        End Try
    End Sub

    Private Sub btnDefaultLayerConfig_Click(ByVal sender As Object, ByVal e As EventArgs)
        SendFLCommand(gChannel, FLCommand.CMD_EDIT_LAYER_CONFIG, 0)
    End Sub
    Private Sub btnTurnOn_Click(ByVal sender As Object, ByVal e As EventArgs)
        TurnOnLayers()
    End Sub
    Private Sub btnTurnOff_Click(ByVal sender As Object, ByVal e As EventArgs)
        TurnOffLayers()
    End Sub
    ''' <summary>
    ''' Marks only the selected layers as visible in the pending state; nothing reaches the drawing
    ''' until ApplyChanges runs.
    ''' </summary>
    Private Sub TurnOnLayers()
        Try
            Dim i As Integer
            For i = 0 To mLayerList.SelectedItems.Count - 1
                CType(mLayerList.SelectedItems(i), Layer_Item).Checked = True
            Next i
            mLayerList.Refresh()
            mLayerList.Focus()
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.TurnOnLayers", "")
        End Try
    End Sub
    ''' <summary>
    ''' Counterpart of TurnOnLayers: clears visibility on the selected items only, again without
    ''' writing to the drawing.
    ''' </summary>
    Private Sub TurnOffLayers()
        Try
            Dim i As Integer
            For i = 0 To mLayerList.SelectedItems.Count - 1
                CType(mLayerList.SelectedItems(i), Layer_Item).Checked = False
            Next i
            mLayerList.Refresh()
            mLayerList.Focus()
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.TurnOffLayers", "")
        End Try
    End Sub
    Private Sub btnColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        ChangeColor()
    End Sub
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs)
        ApplyChanges(True)
    End Sub
    ''' <summary>
    ''' MultiExtended selection mode allows every item to be selected one by one this way.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer
        For i = 0 To (mLayerList.Items.Count - 1)
            mLayerList.SetSelected(i, True)
        Next i
        mLayerList.Focus()
    End Sub
    Private Sub btnDeSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer
        For i = 0 To (mLayerList.Items.Count - 1)
            mLayerList.SetSelected(i, False)
        Next i
        mLayerList.Focus()
    End Sub
    ''' <summary>
    ''' Opens the palette picker beside the color button, seeded with the first selected layer's
    ''' color. Only when the picker returns FL_SUCCESS does every selected layer get the single
    ''' chosen color. With nothing selected it exits before showing the picker.
    ''' </summary>
    Private Sub ChangeColor()
        Try
            Dim x, y, l As Integer, newColor As Integer
            Dim RGBstring As New System.Text.StringBuilder(50)
            Dim PaletteIndex As New System.Text.StringBuilder(20)
            Dim newPoint As System.Drawing.Point

            If mLayerList.SelectedItems.Count = 0 Then Exit Sub
            newPoint = GetStartPointForDisplayingAForm(mParent.RectangleToScreen(btnColor.Bounds), gVars.ColorPaletteSize)
            x = newPoint.X
            y = newPoint.Y
            newColor = CType(mLayerList.SelectedItems(0), Layer_Item).Color
            If GetPaletteIndex2(Me.mParent.Handle, x, y, newColor, PaletteIndex, RGBstring) = FLBool.FL_SUCCESS Then
                For l = 0 To mLayerList.SelectedItems.Count - 1
                    CType(mLayerList.SelectedItems(l), Layer_Item).Color = newColor
                Next l
            End If
            mLayerList.Refresh()
            mLayerList.Focus()
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.ChangeColor", "")
        End Try
    End Sub
    ''' <summary>
    ''' Writes every layer in the list, selected or not, back through SetLayerAttributes using its
    ''' pending visibility and color. Visibility is passed as FL_SUCCESS for on and FL_FAIL for off,
    ''' matching how Refresh read it. RedrawNow is False when the caller issues its own redraw
    ''' later, as btnSaveAs_Click does.
    ''' </summary>
    Private Sub ApplyChanges(ByVal RedrawNow As Boolean)
        Dim LayerColor, Visible, i As Integer
        Dim li As Layer_Item
        Try

            For i = 0 To mLayerList.Items.Count - 1
                li = CType(mLayerList.Items(i), Layer_Item)
                Visible = FLBool.FL_FAIL
                If li.Checked Then Visible = FLBool.FL_SUCCESS
                LayerColor = li.Color
                ' The return value is not checked, so a layer that fails to update is skipped
                ' silently and the loop continues with the rest.
                SetLayerAttributes(gChannel, li.LayerName, Visible, LayerColor)
            Next i
            If RedrawNow Then
                SendFLCommand(gChannel, FLCommand.CMD_REDRAW, 0)
                mLayerList.Focus()
            End If
        Catch ex As Exception
            HandleError(True, ex, "LayersClass.ApplyChanges", "")
        End Try
    End Sub


End Class
