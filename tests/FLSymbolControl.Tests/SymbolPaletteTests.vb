''' <summary>The palette's jobs, through FLSymbolControl as the viewer hosts it, over symbol files each test writes.</summary>
Public Class SymbolPaletteTests

    <Fact>
    Public Sub ListsTheSymbolFileWithThumbnailsSortedOrNot()
        Using h As New Host()
            ' A fresh Host lists the symbols in the order WriteLibrary wrote the blocks (Valve,
            ' Arrow, Pump). Sorting is not set yet, so the file order is what the list shows.
            Assert.Equal({"Valve", "Arrow", "Pump"}, h.Names())
            ' Each of the three symbols gets one large thumbnail. 35 x 35 is the size the control
            ' picks by itself, because Host never sets a large size.
            Assert.Equal(3, h.List.LargeImageList.Images.Count)
            Assert.Equal(New Size(35, 35), h.List.LargeImageList.ImageSize)
            ' The small thumbnails are asked one pixel larger each way.
            Assert.Equal(New Size(17, 17), h.List.SmallImageList.ImageSize)
            ' The small image list holds one thumbnail per symbol too, so both views can be
            ' switched to without a reload.
            Assert.Equal(3, h.List.SmallImageList.Images.Count)

            ' A size set after loading is applied with the same one-pixel growth: 20 x 20 becomes
            ' 21 x 21, just as the unset default gives 17 x 17.
            h.Ctl.SmallImageSize = New Size(20, 20)
            Assert.Equal(New Size(21, 21), h.List.SmallImageList.ImageSize)
            ' ViewStyle uses the control's own enum, which maps onto the ListView's View.
            ' SmallIcon must come out as View.SmallIcon.
            h.Ctl.ViewStyle = View_Styles.SmallIcon
            Assert.Equal(View.SmallIcon, h.List.View)
            ' Turning sorting on reorders the list that is already loaded, at once. Sorted by
            ' name, Arrow < Pump < Valve.
            h.Ctl.SymbolSortAphabetically = True
            Assert.Equal({"Arrow", "Pump", "Valve"}, h.Names())

            ' Link mode lists the channel's link symbol file.
            h.Ctl.SymbolMode = Symbol_Type.Link
            ' Switching the mode reloads from the other file Host set on the channel (config 28,
            ' Links.dxf). None of the three redline names stays in the list.
            Assert.Equal({"Globe", "Pin"}, h.Names())
        End Using
    End Sub

    <Fact>
    Public Sub ClickDoubleClickPressAndInsertRaiseTheSymbolName()
        Using h As New Host()
            ' Each row is hit at its centre through the protected handlers, so the control's
            ' handlers run as they would for a real mouse.
            h.Mouse("OnMouseDown", "Arrow")
            h.Mouse("OnMouseClick", "Arrow")
            ' A click with clicks = 2 must not raise a second Clicked. Only the double-click
            ' handler below reports it.
            h.Mouse("OnMouseClick", "Arrow", clicks:=2)   ' the second click of a double click
            h.Mouse("OnMouseDoubleClick", "Arrow")
            ' A click on empty space below the rows raises nothing, because no row lies under the
            ' point.
            h.Mouse("OnMouseClick", Nothing)              ' below the symbols
            ' A right-button click does not count as a symbol click. Right-clicking is left to the
            ' menu path below.
            h.Mouse("OnMouseClick", "Pump", Windows.Forms.MouseButtons.Right)
            h.RightClick("Pump")
            ' Insert from the symbol menu is reported as a double click of the selected row, Pump.
            h.Menu("cmSymbolInsert")
            ' Order and count both matter here. The second single click, the click below the rows,
            ' the right click and the menu opening add no entry.
            Assert.Equal({"MouseDown Arrow", "Clicked Arrow", "DoubleClicked Arrow", "DoubleClicked Pump"}, h.Events)
        End Using
    End Sub

    <Fact>
    Public Sub DragPlacesTheSymbolThroughTheEngine()
        Using h As New Host()
            ' Scale 1 and a 90-degree rotation are set before the drag, so both drops are placed
            ' with these settings.
            h.Ctl.SymbolScaleFactor = 1
            h.Ctl.SymbolRotation = Rotation.Degrees_90
            ' OnItemDrag is raised directly, which runs the control's drag handler. The handler
            ' places the symbol as a redline entity through the engine.
            Host.Raise(h.List, "OnItemDrag", New ItemDragEventArgs(Windows.Forms.MouseButtons.Left, h.Row("Pump")))
            h.Ctl.SymbolOriginalColors = True
            Host.Raise(h.List, "OnItemDrag", New ItemDragEventArgs(Windows.Forms.MouseButtons.Left, h.Row("Valve")))
            ' A redline symbol takes colour -1 unless it keeps its own colours (then the layer's, 1, shows).
            Assert.Equal({"SYMBOL Pump -1", "SYMBOL Valve 1"}, Entities(h.Channel, 20, 22, 2))
        End Using
        ' A second Host in Link mode gets a new channel number from NextChannel, so it shares no
        ' engine state with the first.
        Using h As New Host(Symbol_Type.Link)
            ' This link type comes back from the engine as "7" in link data type 5. The colour
            ' index 5 set below comes back as data type 1.
            h.Ctl.GalriNexLinkType = FL_Link_Type.Internet
            h.Ctl.SymbolColorIndex = 5
            ' Dropping Pin in link mode creates a link rather than a redline entity. LinkData then
            ' reads it back through GetLinkHandle.
            Host.Raise(h.List, "OnItemDrag", New ItemDragEventArgs(Windows.Forms.MouseButtons.Left, h.Row("Pin")))
            ' caption, data string, link type, colour
            Assert.Equal({"Pin", "Pin", "7", "5"}, LinkData(h.Channel, 7, 6, 5, 1))
        End Using
    End Sub

    <Fact>
    Public Sub DragScalesTheSymbolFromItsBlocksExtents()
        Using h As New Host()
            ' Tank's block spans 20 x 40 (from 5,5), Dot's 0.5 x 0.5; the window shows 100 x 100.
            File.WriteAllText(h.Library, String.Join(vbLf, {"0", "SECTION", "2", "BLOCKS",
                "0", "BLOCK", "2", "Tank", "10", "0", "20", "0", "0", "LINE", "10", "5", "20", "5", "11", "25", "21", "45", "0", "ENDBLK",
                "0", "BLOCK", "2", "Dot", "10", "0", "20", "0", "0", "LINE", "10", "1", "20", "1", "11", "1.5", "21", "1.5", "0", "ENDBLK",
                "0", "ENDSEC", "0", "EOF", ""}))
            ' RefreshSymbols(True) reloads from the file the channel already points at, so Tank
            ' and Dot replace the old rows.
            h.Ctl.RefreshSymbols(True)
            h.Ctl.SymbolScaleFactor = 1
            For Each symbol In {"Tank", "Dot"}
                ' Each dragged symbol becomes one redline entity. Entities then returns them in
                ' the engine's order, Tank first.
                Host.Raise(h.List, "OnItemDrag", New ItemDragEventArgs(Windows.Forms.MouseButtons.Left, h.Row(symbol)))
            Next
            ' Between 3% and 80% of the window a symbol keeps its size; a smaller one is scaled up to 3%.
            Dim sizes = Entities(h.Channel, 15).Select(Function(b)
                                                          ' Property 15 is a comma-separated box: x1, y1, x2,
                                                          ' y2. Width is v(2) - v(0) and height is v(3) -
                                                          ' v(1), and Val parses the text without regard to
                                                          ' culture.
                                                          Dim v = b.Split(","c).Select(Function(x) Val(x)).ToArray()
                                                          ' Rounding to three places removes float noise, so
                                                          ' Dot's 3 x 3 prints as "3 x 3".
                                                          Return Math.Round(v(2) - v(0), 3) & " x " & Math.Round(v(3) - v(1), 3)
                                                      End Function)
            ' On a 100-unit window, Tank's 20 x 40 (20% and 40%) falls inside the kept range.
            ' Dot's 0.5 x 0.5 (0.5%) is below 3%, so it grows to 3 x 3.
            Assert.Equal({"20 x 40", "3 x 3"}, sizes)
        End Using
    End Sub

    <Fact>
    Public Sub RenameDeleteAndCreateChangeTheSymbolFile()
        Using h As New Host()
            h.RightClick("Valve")
            h.Menu("cmSymbolRename")
            ' Rename puts a single TextBox editor inside the ListView. Single() fails if none
            ' opened, or more than one.
            Dim editor = h.List.Controls.OfType(Of TextBox).Single()
            editor.Text = "Gate"
            ' Enter on key-up commits the typed name. The rename reaches the engine's file, not
            ' just the row label.
            Host.Raise(editor, "OnKeyUp", New KeyEventArgs(Keys.Enter))
            ' InFile asks the engine for the names, so this checks the symbol file itself, with
            ' Gate in Valve's place.
            Assert.Equal({"Gate", "Arrow", "Pump"}, h.InFile())
            ' The list must be reloaded to match the file, in the same order.
            Assert.Equal(h.InFile(), h.Names())

            ' Delete asks first: No keeps the symbol, Yes removes it from the file.
            h.Dialogs.Answer(DialogResult.No, DialogResult.Yes)
            h.RightClick("Arrow")
            h.Menu("cmSymbolDelete")
            ' After No, the file still holds Arrow.
            Assert.Equal({"Gate", "Arrow", "Pump"}, h.InFile())
            h.RightClick("Arrow")
            h.Menu("cmSymbolDelete")
            Assert.Equal({"Gate", "Pump"}, h.InFile())
            Assert.Equal(h.InFile(), h.Names())
            ' Each delete showed exactly one prompt, two in all.
            Assert.Equal(2, h.Dialogs.Shown.Count)

            ' Create is an engine command; the viewer refreshes the palette when told the symbols changed,
            ' unless it has suspended refreshing.
            h.RightClick(Nothing)
            h.Menu("cmSymbolCreate")
            ' The engine names the new symbol Symbol1 and appends it to the file.
            Assert.Equal({"Gate", "Pump", "Symbol1"}, h.InFile())
            h.Ctl.SuspendSymbolRefresh()
            ' Without True, a refresh is ignored while suspended. The list keeps the two older
            ' names although the file now holds three.
            h.Ctl.RefreshSymbols()
            Assert.Equal({"Gate", "Pump"}, h.Names())
            h.Ctl.ResumeSymbolRefresh()
            ' After resuming, the same plain refresh reloads, and the list catches up with the
            ' file.
            h.Ctl.RefreshSymbols()
            Assert.Equal(h.InFile(), h.Names())
        End Using
    End Sub

    <Fact>
    Public Sub ConfigFormAppliesItsSettingsAndANewSymbolFile()
        Using h As New Host()
            ' A second library in the same temp folder is removed with the Host. It is written in
            ' Zeta, Beta order so the sort check below means something.
            Dim other = Path.Combine(h.Dir, "Other.dxf")
            WriteLibrary(other, "Zeta", "Beta")
            Dim swatch As Color
            ' The action runs on the ConfigForm when the menu opens it. It fills every field and
            ' clicks OK, so all settings are applied together.
            h.Dialogs.Answer(New Action(Of Form)(
                Sub(f)
                    Dim c = CType(f, ConfigForm)
                    c.cboViewStyle.SelectedIndex = 0                 ' Large Icon
                    c.txtLargeWidth.Text = "48"
                    c.txtLargeHeight.Text = "40"
                    c.pnlBackColor.BackColor = Color.Yellow
                    c.chkUseBackColorAsTransparency.Checked = False
                    c.chkSort.Checked = True
                    c.txtSymbolFile.Text = other
                    c.txtSymbolColorIndex.Text = "3"
                    ' OnClick on the swatch opens the colour palette that the Dialogs helper
                    ' answers. The swatch then shows the chosen index.
                    Host.Raise(c.pnlSymbolColor, "OnClick", EventArgs.Empty)   ' the palette opens on index 3
                    swatch = c.pnlSymbolColor.BackColor
                    c.btnOK.PerformClick()
                End Sub))
            h.RightClick(Nothing)
            h.Menu("cmSymbolConfig")

            ' No dialog was recorded, so none was needed to apply these settings.
            Assert.Empty(h.Dialogs.Shown)
            ' Config 27 is the channel's redline symbol file. It must now name Other.dxf, not
            ' Symbols.dxf.
            Assert.Equal(other, Config(h.Channel, 27))
            ' The new file is loaded and sorted, which puts Beta before Zeta.
            Assert.Equal({"Beta", "Zeta"}, h.Names())
            Assert.Equal(View_Styles.LargeIcon, h.Ctl.ViewStyle)
            Assert.Equal(New Size(48, 40), h.List.LargeImageList.ImageSize)
            Dim thumb = CType(h.List.LargeImageList.Images(0), Bitmap)
            ' With transparency off, the thumbnail's background at (20, 20) keeps the yellow back
            ' colour.
            Assert.Equal(Color.Yellow.ToArgb(), thumb.GetPixel(20, 20).ToArgb())
            Assert.Equal(3, h.Ctl.SymbolColorIndex)
            ' Index 3 is drawn on the swatch as pure green (0, 255, 0).
            Assert.Equal(Color.FromArgb(0, 255, 0), swatch)
        End Using
    End Sub

    <Fact>
    Public Sub FlyoutSettingsApplyOnOk()
        Using h As New Host()
            Dim shownFactor As String = Nothing
            Dim factorBeforeOk As Double
            h.Dialogs.Answer(New Action(Of Form)(
                Sub(f)
                    Dim fo = CType(f, flyout)
                    shownFactor = fo.txtScaleFactor.Text
                    ' Rotation index 2 maps to Degrees_180 once OK is clicked.
                    fo.cboRotation.SelectedIndex = 2
                    fo.rdoPlaceOriginalSize.Checked = True
                    fo.chkUseOriginalColors.Checked = True
                    fo.txtScaleFactor.Text = "2.5"
                    factorBeforeOk = h.Ctl.SymbolScaleFactor
                    fo.btnOK.PerformClick()
                End Sub))
            ' The mouse-up is at x = 8 on the settings bar, over its arrow, which opens the
            ' flyout.
            Host.Raise(h.Ctl.mpnlOptions, "OnMouseUp", New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 8, 8, 0))
            ' The field is read before anything is typed. SymbolScaleFactor is still 0, and the
            ' flyout shows it as "1".
            Assert.Equal("1", shownFactor)       ' an unset factor shows as 1
            Assert.Equal(0.0, factorBeforeOk)    ' the factor waits for OK
            Assert.Equal(Rotation.Degrees_180, h.Ctl.SymbolRotation)
            Assert.Equal(PlacementMode.FixedSize, h.Ctl.SymbolPlacementMode)
            Assert.True(h.Ctl.SymbolOriginalColors)
            Assert.Equal(2.5, h.Ctl.SymbolScaleFactor)
            Assert.True(h.Form.Enabled)          ' the palette takes input again

            ' A blank factor is 1; a click on the bar beyond the arrow opens nothing.
            h.Dialogs.Answer(New Action(Of Form)(
                Sub(f)
                    CType(f, flyout).txtScaleFactor.Text = ""
                    CType(f, flyout).btnOK.PerformClick()
                End Sub))
            Host.Raise(h.Ctl.mpnlOptions, "OnMouseUp", New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 8, 8, 0))
            ' A blank field is saved as 1.0, not 0.
            Assert.Equal(1.0, h.Ctl.SymbolScaleFactor)
            h.Ctl.SymbolScaleFactor = 3
            ' At x = 60 the release is past the arrow. No flyout opens and the factor of 3 set
            ' just before is kept.
            Host.Raise(h.Ctl.mpnlOptions, "OnMouseUp", New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 60, 8, 0))
            Assert.Equal(3.0, h.Ctl.SymbolScaleFactor)
        End Using
    End Sub

    <Fact>
    Public Sub FlyoutStaysOpenOnAScaleFactorThatIsNoNumber()
        Using h As New Host()
            Dim failed As Exception = Nothing, stayedOpen As Boolean
            h.Dialogs.Answer(New Action(Of Form)(
                Sub(f)
                    Dim fo = CType(f, flyout)
                    ' "big" does not parse as a number. OK must neither throw out of the click nor
                    ' close the form.
                    fo.txtScaleFactor.Text = "big"
                    Try
                        fo.btnOK.PerformClick()
                    Catch ex As Exception
                        failed = ex
                    End Try
                    ' DialogResult still None means ShowDialog did not end, so the user can
                    ' correct the value.
                    stayedOpen = fo.DialogResult = DialogResult.None
                    fo.txtScaleFactor.Text = "2"
                    ' A valid value in the same flyout is accepted, and only it reaches the
                    ' control.
                    fo.btnOK.PerformClick()
                End Sub))
            Host.Raise(h.Ctl.mpnlOptions, "OnMouseUp", New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 8, 8, 0))
            Assert.Null(failed)
            Assert.True(stayedOpen)
            Assert.Equal(2.0, h.Ctl.SymbolScaleFactor)
        End Using
    End Sub

    <Fact>
    Public Sub TheViewersNamesWork()
        Using h As New Host(Symbol_Type.Link)
            ' Both lists the redline symbols the viewer places; None hides the settings bar.
            h.Ctl.SymbolMode = Symbol_Type.Both
            ' Both lists the redline file's names, not Links.dxf's, even though the Host started
            ' in Link mode.
            Assert.Equal({"Valve", "Arrow", "Pump"}, h.Names())
            h.Ctl.SettingsBarLocation = SettingsLocation.None
            ' None hides the options panel. Setting a side shows it again, docked to that side.
            Assert.False(h.Ctl.mpnlOptions.Visible)
            h.Ctl.SettingsBarLocation = SettingsLocation.Left
            Assert.True(h.Ctl.mpnlOptions.Visible)
            Assert.Equal(DockStyle.Left, h.Ctl.mpnlOptions.Dock)
        End Using
    End Sub
End Class
