' Prepares the contents of toolbar drop-downs and the redline-entity toolbar, and keeps the symbol
' and redline-entity panes in step with the current view. The background-color list lives in
' gVars.BackgroundColorList and is shared across calls: CreateBackgroundColorList must build it
' before FillBackgroundColorCombo reads it, and the fill step may append a custom entry that
' persists. ToolDropDown dispatches on the button name, rebuilding or reusing the control held by
' the button's first subitem. While it runs it holds the module flags IsInToolDropdown and
' mFillingBackgroundColorCombo. The refresh routines compare each pane object's GalriNexChannel
' with gChannel to choose between a full channel switch and a lighter refresh.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.Editors
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.SuperGrid.Style
Imports System.Text
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports System.Math

Partial Module Tools

#Region "ToolDropDown Events"

    ''' <summary>
    ''' Builds the six preset entries only when the shared array is still Nothing. A later call
    ''' therefore keeps the existing array, including any custom entry that FillBackgroundColorCombo
    ''' appended. Each ReDim Preserve grows the array by one slot, so the presets end at indexes 0
    ''' to 5.
    ''' </summary>
    Public Sub CreateBackgroundColorList()

        Dim color As BG_COLOR_ITEM
        Dim I As Integer

        'fill combo with background colors
        If gVars.BackgroundColorList Is Nothing Then
            'set colors
            I = 0
            color = New BG_COLOR_ITEM
            color.ColorIndexName = BG_COLOR_ITEM.ColorName.Black
            ReDim Preserve gVars.BackgroundColorList(I)
            gVars.BackgroundColorList(I) = color
            I += 1
            color = New BG_COLOR_ITEM
            color.ColorIndexName = BG_COLOR_ITEM.ColorName.White
            ReDim Preserve gVars.BackgroundColorList(I)
            gVars.BackgroundColorList(I) = color
            I += 1
            color = New BG_COLOR_ITEM
            color.ColorIndexName = BG_COLOR_ITEM.ColorName.SolidWorksGray
            ReDim Preserve gVars.BackgroundColorList(I)
            gVars.BackgroundColorList(I) = color
            I += 1
            color = New BG_COLOR_ITEM
            color.ColorIndexName = BG_COLOR_ITEM.ColorName.InventorGray
            ReDim Preserve gVars.BackgroundColorList(I)
            gVars.BackgroundColorList(I) = color
            I += 1
            color = New BG_COLOR_ITEM
            color.ColorIndexName = BG_COLOR_ITEM.ColorName.AutoCadDarkGray
            ReDim Preserve gVars.BackgroundColorList(I)
            gVars.BackgroundColorList(I) = color
            I += 1
            color = New BG_COLOR_ITEM
            color.ColorIndexName = BG_COLOR_ITEM.ColorName.Dark_VisualStudio
            ReDim Preserve gVars.BackgroundColorList(I)
            gVars.BackgroundColorList(I) = color
            I += 1
        End If

    End Sub

    ''' <summary>
    ''' Requires gVars.BackgroundColorList to be already built, because both the For Each and UBound
    ''' need a non-Nothing array. An entry whose Color matches gVars.BGColor is selected. If none
    ''' matches, a ColorIndex 99 entry is appended permanently to the shared list, so the next call
    ''' with the same BGColor finds it instead of adding another.
    ''' </summary>
    Public Sub FillBackgroundColorCombo(ByRef thisCombo As Controls.ComboBoxEx)
        'fill combo with background colors
        Dim color As BG_COLOR_ITEM
        Dim bgItem As BG_COLOR_ITEM
        Dim found As Boolean

        bgItem = Nothing
        found = False

        For Each color In gVars.BackgroundColorList
            ' The first matching entry wins, so a duplicate color later in the list is never
            ' selected.
            If color.Color.Equals(gVars.BGColor) Then
                found = True
                bgItem = color
                Exit For
            End If
        Next

        If found = False Then
            'add the custom to the collection
            color = New BG_COLOR_ITEM
            color.ColorIndex = 99 'custom color
            color.Color = gVars.BGColor
            ' With the six presets, UBound is 5, so the array is resized to 0..6 and the custom
            ' entry lands at index 6.
            ReDim Preserve gVars.BackgroundColorList(UBound(gVars.BackgroundColorList) + 1)
            gVars.BackgroundColorList(UBound(gVars.BackgroundColorList)) = color
            bgItem = color
        End If

        'fill combo
        thisCombo.Items.Clear()
        For Each color In gVars.BackgroundColorList
            thisCombo.Items.Add(color)
        Next
        'set custom choice
        color = New BG_COLOR_ITEM
        ' The ColorIndex 100 entry is added only to the combo, never to the shared list. It is
        ' recreated on each fill, so it always sits last.
        color.ColorIndex = 100 'custom choice
        thisCombo.Items.Add(color)
        ' ToolDropDown calls this while mFillingBackgroundColorCombo is True, so the
        ' SelectedIndexChanged raised by this assignment happens with that flag set.
        thisCombo.SelectedItem = bgItem

    End Sub

    ''' <summary>
    ''' Fills the first subitem of the dropped-down button according to the button's name; names not
    ''' listed do nothing. Errors go to HandleError, and the Finally block clears both module flags
    ''' whether the work succeeds or fails.
    ''' </summary>
    Public Sub ToolDropDown(ByVal b As ButtonItem)
        Dim channel As Integer
        Dim name As String
        Dim filename As StringBuilder
        Dim LinkHistoryLB As ListBox
        Dim item As List_Item
        Dim csi As ControlContainerItem
        Dim cboBG As ComboBoxEx
        Dim MaxTextWidth As Integer
        Dim history As String
        Dim sz As Size
        Dim textWid As Integer
        Const MAX_COUNT As Integer = 256

        Try

            ' Exit Sub inside the Try still runs the Finally block, so both flags are also cleared
            ' on this early exit.
            If IsUpdatingTools Then Exit Sub
            IsInToolDropdown = True
            DebugOutput("in ToolDropDown: " & b.Name)

            Select Case b.Name

                Case "ID_Theme"

                    ' Shows the stored theme tint in the picker each time the menu opens.
                    Dim tnt As ColorPickerDropDown = frmMain.DotNetBarManager1.GetItem("SetThemeTint")
                    tnt.SelectedColor = gVars.ThemeTint

                Case "ID_L_Prev_History"

                    'set history
                    filename = New StringBuilder(MAX_COUNT)

                    'get the control
                    history = ""
                    ' The list box is created and its four handlers attached only on the first
                    ' opening. Later openings reuse the same control, so the handlers are never
                    ' attached twice.
                    csi = b.SubItems(0)
                    If mToolTip Is Nothing Then InitializeToolTip()
                    If csi.Control Is Nothing Then
                        LinkHistoryLB = New ListBox
                        csi.Control = LinkHistoryLB
                        AddHandler LinkHistoryLB.SelectedIndexChanged, AddressOf LinkHistory_Clicked
                        AddHandler LinkHistoryLB.MouseHover, AddressOf LinkHistory_MouseHover
                        AddHandler LinkHistoryLB.MouseLeave, AddressOf LinkHistory_MouseLeave
                        AddHandler LinkHistoryLB.MouseMove, AddressOf LinkHistory_MouseMove

                    Else
                        LinkHistoryLB = csi.Control
                    End If
                    ' The list is emptied on each opening so it shows only the history of the
                    ' current gChannel.
                    LinkHistoryLB.Items.Clear()
                    If TextMeasurer Is Nothing Then
                        TextMeasurer = New MeasureTextClass
                    End If

                    'get the size (unfortunately, there is no alternative to doing this)
                    LinkHistoryLB.Size = New Size(300, 70)

                    'add items to the control
                    LinkHistoryLB.BorderStyle = BorderStyle.None
                    LinkHistoryLB.HorizontalScrollbar = True

                    ' Walks the history with a first/next pair into a 256-character buffer. The
                    ' loop ends when the returned value drops below 1, and entries with empty text
                    ' are skipped.
                    channel = LinkHistoryGetFirst(gChannel, filename, MAX_COUNT)
                    Do While channel >= 1

                        If filename.ToString <> "" Then
                            'add the full path name
                            item = New List_Item(filename.ToString)
                            LinkHistoryLB.Items.Add(item)
                            'get width based on filename
                            name = Path.GetFileName(filename.ToString)
                            ' Only the file name part is measured, while the item holds the full
                            ' path. A longer path is reached through the horizontal scrollbar.
                            sz = TextMeasurer.MeasureString(name, LinkHistoryLB.Font)
                            textWid = CInt(sz.Width)
                            ' MaxTextWidth starts at 0 and keeps the widest name in pixels.
                            If textWid > MaxTextWidth Then MaxTextWidth = textWid
                        End If

                        ' Empties the buffer so text from this entry cannot carry over into the
                        ' next read.
                        filename.Length = 0
                        channel = LinkHistoryGetNext(gChannel, filename, MAX_COUNT)

                    Loop

                    If LinkHistoryLB.Items.Count > 0 Then
                        LinkHistoryLB.IntegralHeight = True
                        ' For example, 4 items at an ItemHeight of 13 give 10 + 52 = 62 pixels,
                        ' and a widest name of 140 pixels gives a width of 145. With no items, the
                        ' box keeps its 300 by 70 size.
                        LinkHistoryLB.Height = 10 + (LinkHistoryLB.Items.Count * LinkHistoryLB.ItemHeight)
                        LinkHistoryLB.Width = MaxTextWidth + 5
                    End If

                Case "ID_BackgroundColor"
                    'fill combo
                    mFillingBackgroundColorCombo = True
                    ' Unlike the history list, the combo is replaced on each opening. The old
                    ' control is disposed and a fresh ComboBoxEx gets its own handlers.
                    csi = b.SubItems(0)
                    If Not csi.Control Is Nothing Then
                        csi.Control.Dispose()
                    End If
                    cboBG = New ComboBoxEx
                    cboBG.DropDownStyle = ComboBoxStyle.DropDownList
                    cboBG.Width = 180
                    ' Owner drawing with internal drawing disabled leaves all item painting to
                    ' cboBackgroundColor_DrawItem.
                    cboBG.DrawMode = DrawMode.OwnerDrawFixed
                    cboBG.DisableInternalDrawing = True
                    csi.Control = cboBG
                    AddHandler cboBG.SelectedIndexChanged, AddressOf cboBackgroundColor_SelectedIndexChanged
                    AddHandler cboBG.DrawItem, AddressOf cboBackgroundColor_DrawItem
                    'fill combo
                    FillBackgroundColorCombo(cboBG)

            End Select


        Catch ex As Exception
            HandleError(True, ex, "", "ToolDropDown")
        Finally
            IsInToolDropdown = False
            mFillingBackgroundColorCombo = False
        End Try

    End Sub

#End Region

#Region "RE Tools"

    ''' <summary>
    ''' Looks up each redline-entity toolbar item by name and sets its dropdown and edit widths. It
    ''' hides the font style, text height and rotation items, and fills the fixed rotation and
    ''' fill-type choices. A failed lookup or cast is reported through HandleError, and any steps
    ''' after it are skipped.
    ''' </summary>
    Public Sub InitializeRedlineEntityToolBar()

        Dim cbi As ComboBoxItem
        Dim tbi As TextBoxItem

        Try

            DebugOutput("in DisableToolsBeforeViewing")

            'initialize
            cbi = frmMain.DotNetBarManager1.GetItem("ID_RE_FontStyle")
            cbi.Visible = False
            cbi.DropDownHeight = 106
            cbi.DropDownWidth = 150
            cbi.ComboWidth = 90
            cbi.Tag = 0 'flag for style not changed
            FillFontStyleWithBaseFonts(cbi)
            cbi = frmMain.DotNetBarManager1.GetItem("ID_RE_LineStyle")
            cbi.DropDownHeight = 106
            cbi.ComboWidth = 90
            tbi = frmMain.DotNetBarManager1.GetItem("ID_RE_TextHeight")
            tbi.Visible = False
            tbi.TextBoxWidth = 50
            tbi = CType(frmMain.RedEntity.Items.Item("ID_RE_Scale"), TextBoxItem)
            tbi = frmMain.DotNetBarManager1.GetItem("ID_RE_Scale")
            tbi.TextBoxWidth = 50
            cbi = frmMain.DotNetBarManager1.GetItem("ID_RE_Rotation")
            cbi.Items.Clear()
            ' Items are plain degree strings, so indexes 0 to 3 correspond to 0, 90, 180 and 270.
            cbi.Items.Add("0") 'Horizontal
            cbi.Items.Add("90") 'Reading From Bottom
            cbi.Items.Add("180") 'Horizontal Non-Readable
            cbi.Items.Add("270") 'Reading From Top
            cbi.DropDownHeight = 80
            cbi.ComboWidth = 55
            cbi.Visible = False
            cbi = frmMain.DotNetBarManager1.GetItem("ID_RE_LineWidth")
            cbi.DropDownHeight = 106
            cbi.ComboWidth = 55
            cbi.DropDownWidth = 80
            cbi = frmMain.DotNetBarManager1.GetItem("ID_RE_Color")
            cbi.DropDownHeight = 106
            cbi.ComboWidth = 93
            cbi = frmMain.DotNetBarManager1.GetItem("ID_RE_Layer")
            cbi.DropDownHeight = 106
            cbi.ComboWidth = 100
            cbi = frmMain.DotNetBarManager1.GetItem("ID_RE_FillType")
            cbi.Items.Clear()
            cbi.Items.Add("No Fill")
            cbi.Items.Add("Solid Fill")
            cbi.Items.Add("Highlight Fill")
            cbi.DropDownHeight = 60
            cbi.ComboWidth = 90

            ' Stops items from being dropped onto the redline-entity bar.
            frmMain.RedEntity.AcceptDropItems = False

        Catch ex As Exception
            HandleError(True, ex, "", "InitializeRedlineEntityToolBar")
        End Try

    End Sub

    ''' <summary>
    ''' Sorts the installed font family names alphabetically through a hidden ListBox with Sorted
    ''' set, then copies them in that order into new combo items. Any existing combo items are
    ''' removed first.
    ''' </summary>
    Public Sub FillFontStyleWithBaseFonts(ByVal Ctool As ComboBoxItem)
        Dim SortedFontNames As ListBox
        Dim FontName As String
        Dim fnt As FontFamily
        Dim FontItem As DevComponents.Editors.ComboItem
        Dim x As Integer

        Try
            SortedFontNames = New ListBox
            SortedFontNames.Sorted = True

            'Fill list
            For Each fnt In FontFamily.Families
                SortedFontNames.Items.Add(fnt.Name)
            Next

            'Fill combo
            Ctool.Items.Clear()
            For x = 0 To SortedFontNames.Items.Count - 1
                FontItem = New DevComponents.Editors.ComboItem
                FontName = SortedFontNames.Items.Item(x).ToString()
                FontItem.Text = FontName
                FontItem.Tag = 1 '(flag for basic windows font)
                Ctool.Items.Add(FontItem)
            Next

        Catch ex As Exception
            HandleError(True, ex, "", "FillFontStyleWithBaseFonts")
        End Try

    End Sub

    ''' <summary>
    ''' Updates the image of the first combo item tagged -1 to show a layer's color. The combo
    ''' defaults to ID_RE_Color, and the layer name defaults to the one returned by
    ''' GetRedLayerSettings with an empty name and 0. An empty layer name clears the image instead.
    ''' </summary>
    Public Sub SetByLayerColor(ByVal Ctool As ComboBoxItem, Optional ByVal CurLayerName As String = Nothing)
        Dim thisItem As DevComponents.Editors.ComboItem
        Dim colorname As StringBuilder
        Dim intColor As Integer
        Dim layer As StringBuilder

        Try

            'set up
            If Ctool Is Nothing Then
                Ctool = CType(frmMain.DotNetBarManager1.GetItem("ID_RE_Color"), ComboBoxItem)
            End If
            If CurLayerName Is Nothing Then
                layer = New StringBuilder(256)
                GetRedLayerSettings(gChannel, "", 0, layer)
                CurLayerName = layer.ToString
            End If
            colorname = New StringBuilder(100)

            'find MISSING or by layer color
            For Each thisItem In Ctool.Items
                If CInt(thisItem.Tag) = -1 Then

                    If CurLayerName = "" Then
                        thisItem.Image = Nothing
                        Exit For
                    End If

                    'get the layer color
                    GetRedLayerSettings(gChannel, CurLayerName, 2, colorname)
                    ' Val reads the leading number of the returned text, so text that does not
                    ' start with a number yields 0.
                    intColor = CInt(Val(colorname.ToString))

                    ' Colors 0 to 8 are drawn with an empty RGB string. Colors 9 to 255 first get
                    ' their RGB text from GetColorInfo2. Any value outside 0 to 255 leaves the
                    ' image unchanged.
                    If intColor >= 0 And intColor < 9 Then
                        'get the basic colors
                        thisItem.Image = GetColorBitmap(intColor, "")

                    ElseIf intColor > 8 And intColor < 256 Then
                        'get the basic colors
                        Dim RGBStr As StringBuilder = New StringBuilder(20)
                        ' colorname is reused as an output buffer here, so it is emptied before
                        ' the lookup.
                        colorname.Length = 0
                        GetColorInfo2(intColor, RGBStr, colorname)

                        'Add the image to the combo
                        thisItem.Image = GetColorBitmap(intColor, RGBStr.ToString)

                    End If
                    ' Only the first item tagged -1 is processed, even when several carry that
                    ' tag.
                    Exit For
                End If
            Next

        Catch ex As Exception
            HandleError(True, ex, "", "SetByLayerColor")
        End Try

    End Sub

#End Region

#Region "Tabs"

    ''' <summary>
    ''' Does nothing unless redline edit is on, the symbols tab is in use, the object exists and its
    ''' pane is visible. A channel change assigns the new channel. On the same channel, symbols are
    ''' refreshed only when SymbolFileChanged is True; otherwise nothing happens.
    ''' </summary>
    Public Sub RefreshSymbolObj(Optional ByVal SymbolFileChanged As Boolean = False)

        Try

            'make sure the object exists
            If gVars.RedlineEditIsOn = False Then Exit Sub
            If gVars.UseSymbolsTab = False Then Exit Sub
            If SymbolObj Is Nothing Then Exit Sub

            'make sure the ribbon pane is visible
            If CType(frmMain.DotNetBarManager1.GetItem("tbSymbols"), DockContainerItem).Visible <> True Then Exit Sub

            'did we change views or only load a new symbol file?
            If SymbolObj.GalriNexChannel <> gChannel Then
                'different view so reset everything
                SymbolObj.GalriNexChannel = gChannel

            ElseIf SymbolFileChanged Then
                'only changed the file
                SymbolObj.RefreshSymbols(False)

            End If
        Catch ex As Exception
            HandleError(True, ex, "", "RefreshSymbolObj")
        End Try

    End Sub

    ''' <summary>
    ''' Runs only with an open file, redline view on, an existing object and a visible pane. A
    ''' channel change assigns the new channel. A layout-only change reloads the current sheet.
    ''' Anything else refreshes the list and the selection. InEditMode is then synced on every path
    ''' that passes the checks.
    ''' </summary>
    Public Sub RefreshRedlineEntitiesObj(Optional ByVal OnlyIfLayoutChanged As Boolean = False)

        Try

            'make sure the object exists
            If gVars.CurrentFile = "" Then Exit Sub
            If gVars.RedlineViewIsOn = False Then Exit Sub
            If RedlineEntitiesObj Is Nothing Then Exit Sub

            'make sure the ribbon pane is visible
            If CType(frmMain.DotNetBarManager1.GetItem("tbRedlineEntities"), DockContainerItem).Visible <> True Then Exit Sub

            'did we change views or change layout?
            If RedlineEntitiesObj.GalriNexChannel <> gChannel Then

                'different view so reset everything
                RedlineEntitiesObj.GalriNexChannel = gChannel

            ElseIf OnlyIfLayoutChanged Then

                'only changed the layout
                RedlineEntitiesObj.CurrentLayout = GetCurrentSheet()

            Else

                'changed just a layer - no need to recompute pixel per unit
                RedlineEntitiesObj.RefreshList(True)
                ' The selection is reapplied after the list is rebuilt, so it refers to the
                ' refreshed entries.
                RedlineEntitiesObj.RefreshEntitySelection()

            End If

            'are we in redline edit mode
            RedlineEntitiesObj.InEditMode = gVars.RedlineEditIsOn

        Catch ex As Exception
            HandleError(True, ex, "", "RefreshRedlineEntitiesObj")
        End Try

    End Sub

#End Region

End Module
