' Reacts to value changes in toolbar combo boxes and text boxes, and draws the small bitmaps those
' combos show. ComboToolValueChanged and TextToolValueChanged branch on the tool's GlobalName. The
' theme and layout combos restyle or reload the main form. The entity combos pass the chosen value
' to SetRedEntityProperties: with "-1" and mode 2 when entities are selected, and with an empty id
' and mode 0 otherwise. The shared flags IsUpdatingTools, IsInToolDropdown and
' LoadingToolDefinition are set around changes made by code, so these handlers skip them.
' AddColorToColorCombo grows the color combo and the RedlineSessionColors array together, using
' GetColorBitmap, which reads "R,G,B" text through GetColorFromRGBString.
Option Strict Off
Option Explicit On

Imports DevComponents.DotNetBar
Imports System.Text
Imports System.IO

Partial Module Tools

    ''' <summary>
    ''' Single entry point for combo edits. It returns at once while tools are being refreshed by
    ''' code, for unnamed tools, or while a dropdown is open, so programmatic selection changes are
    ''' not sent back out as property changes.
    ''' </summary>
    Public Sub ComboToolValueChanged(ByVal Tool As DevComponents.DotNetBar.ComboBoxItem)

        Dim j As Integer
        Dim StrValue As String
        Dim NumSelEntities As Integer
        Dim CBItem As DevComponents.Editors.ComboItem

        If IsUpdatingTools = True Then Exit Sub
        If Tool.GlobalName = "" Then Exit Sub
        If IsInToolDropdown = True Then Exit Sub

        DebugOutput("in ComboToolValueChanged: " & Tool.GlobalName)
        Try
            ' The selected-entity count stays 0 unless status 89 reports 1. That zero makes every
            ' entity branch below take the empty-id, mode-0 form of the call.
            NumSelEntities = 0
            If GetFLStatus(gChannel, 89) = 1 Then
                NumSelEntities = GetNumSelectedEntities(gChannel)
            End If

            Select Case Tool.GlobalName
                Case "cboThemes"
                    ' Skipped while the theme list is being filled or a layout is loading, so
                    ' filling the combo or restoring a layout does not restyle the form. Text that
                    ' matches no listed style leaves the style unchanged, but the tint is still
                    ' cleared and the current style is saved again.
                    If mInFillThemeCombo = False And LoadingToolDefinition = False Then
                        Select Case Tool.SelectedItem.ToString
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
                            Case eStyle.Office2013.ToString
                                frmMain.StyleManager1.ManagerStyle = eStyle.Office2013
                            Case eStyle.Office2016.ToString
                                frmMain.StyleManager1.ManagerStyle = eStyle.Office2016
                            Case eStyle.OfficeMobile2014.ToString
                                frmMain.StyleManager1.ManagerStyle = eStyle.OfficeMobile2014
                            Case eStyle.VisualStudio2010Blue.ToString
                                frmMain.StyleManager1.ManagerStyle = eStyle.VisualStudio2010Blue
                            Case eStyle.VisualStudio2012Dark.ToString
                                frmMain.StyleManager1.ManagerStyle = eStyle.VisualStudio2012Dark
                            Case eStyle.VisualStudio2012Light.ToString
                                frmMain.StyleManager1.ManagerStyle = eStyle.VisualStudio2012Light
                            Case eStyle.Windows7Blue.ToString
                                frmMain.StyleManager1.ManagerStyle = eStyle.Windows7Blue
                        End Select
                        gVars.Theme = frmMain.StyleManager1.ManagerStyle
                        frmMain.StyleManager1.ManagerColorTint = System.Drawing.Color.Empty
                        gVars.ThemeTint = System.Drawing.Color.Empty
                        gVars.FormColors.ChangeGalriNexColors()
                    End If
                Case "cboInterfaceStyle"
                    ' The And terms are grouped left to right before AndAlso, so File.Exists is
                    ' checked only when the placeholder text is not selected and neither flag is
                    ' set. The layout file name is the settings folder plus the selected text plus
                    ' ".fis".
                    If (Tool.SelectedItem.ToString <> "Select One") And _
                            (mInFillInterfaceStyleCombo = False) And (LoadingToolDefinition = False) AndAlso _
                             System.IO.File.Exists(gVars.AppSettingsFolder & Tool.SelectedItem.ToString & ".fis") Then
                        ' The flag stays raised while the layout loads, so combo events fired by
                        ' the load (theme or style combos) are ignored. The Finally block clears
                        ' it even if LoadLayout throws.
                        LoadingToolDefinition = True
                        Try
                            frmMain.DotNetBarManager1.LoadLayout(gVars.AppSettingsFolder & Tool.SelectedItem.ToString & ".fis")
                        Finally
                            LoadingToolDefinition = False
                        End Try
                        SetOverLookButtonStatus()
                        Dim Bar As DevComponents.DotNetBar.Bar
                        Dim DockItem As DevComponents.DotNetBar.DockContainerItem
                        ' After the load, each docked container bar outside the document area
                        ' shows its selected tab. A bar with no selected tab but exactly one
                        ' visible item shows the first visible item instead. Every bar is then
                        ' relaid out and repainted.
                        For Each Bar In frmMain.DotNetBarManager1.Bars
                            If (Bar.LayoutType = eLayoutType.DockContainer) And (Not Bar.DockSide = eDockSide.Document) Then
                                If Bar.SelectedDockTab >= 0 Then
                                    DockTabShowNewTab(Bar.SelectedDockContainerItem.Name)
                                ElseIf Bar.VisibleItemCount = 1 Then
                                    For Each DockItem In Bar.Items
                                        If DockItem.Visible = True Then
                                            DockTabShowNewTab(DockItem.Name)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                            Bar.RecalcLayout()
                            Bar.Refresh()
                        Next

                    End If
                Case "cboBackColor"
                    If mFillingBackgroundColorCombo = True Then Exit Sub
                    If Tool.SelectedIndex < 0 Then Exit Sub
                    Dim BGItem As BG_COLOR_ITEM
                    BGItem = CType(Tool.SelectedItem, BG_COLOR_ITEM)
                    ' ColorIndex -1 exits without applying anything. Index 100 hands the combo to
                    ' SetColorFromDialog instead of using the item's own Color. Every other item
                    ' copies its Color into gVars.BGColor before the background is applied.
                    Select Case BGItem.ColorIndex
                        Case -1
                            Exit Sub
                        Case 100
                            SetColorFromDialog(Tool.ComboBoxEx)
                        Case Else
                            gVars.BGColor = BGItem.Color
                    End Select
                    SetFLBackgroundColor()

                    'EntityS ToolBar Combos
                Case "ID_RE_LineStyle"
                    If Tool.SelectedIndex < 0 Then Exit Sub
                    ' Sends the displayed text of the chosen line style as property 6.
                    StrValue = CType(Tool.SelectedItem, DevComponents.Editors.ComboItem).Text
                    If NumSelEntities > 0 Then
                        SetRedEntityProperties(gChannel, "-1", 6, StrValue, 2)
                    Else
                        SetRedEntityProperties(gChannel, "", 6, StrValue, 0)
                    End If

                Case "ID_RE_FontStyle"
                    If Tool.SelectedIndex < 0 Then Exit Sub
                    CBItem = CType(Tool.SelectedItem, DevComponents.Editors.ComboItem)
                    StrValue = CBItem.Text
                    ' Tool.Tag keeps the last non-heading index. Example: with Tag = 3, picking a
                    ' heading at index 5 moves the selection back to 3. With no Tag yet, it goes
                    ' to index 0. Nothing is sent in either case.
                    If Left$(StrValue, 3) = "---" Then 'we are in a heading so set us back to the top of the list and return
                        If Not Tool.Tag Is Nothing Then
                            Tool.SelectedIndex = CInt(Tool.Tag)
                        Else : Tool.SelectedIndex = 0
                        End If
                        Exit Sub
                    End If
                    Tool.Tag = Tool.SelectedIndex
                    ' An empty entry is remembered in Tag but not applied.
                    If StrValue <> "" Then
                        If NumSelEntities > 0 Then
                            SetRedEntityProperties(gChannel, "-1", 5, StrValue, 2)
                        Else
                            SetRedEntityProperties(gChannel, "", 5, StrValue, 0)
                        End If
                    End If
                Case "ID_RE_LineWidth"
                    ' Tool.Tag holds the last width sent, so the call is made only when the typed
                    ' value differs. Example: Tag = 2 and text "2" sends nothing; text "3" sends
                    ' "3" and sets Tag to 3. With no Tag the baseline is 0, so "0" is never sent
                    ' first. Val reads leading digits and gives 0 for non-numeric text, so such
                    ' text passes the >= 0 test and is compared with the baseline.
                    Dim CurVal As Double
                    If Val(Tool.ComboBoxEx.Text) >= 0 Then
                        CurVal = 0.0#
                        If Not Tool.Tag Is Nothing Then
                            DebugOutput("ComboToolValueChanged: Tool.Tag = " & CStr(Tool.Tag))
                            If IsNumeric(Tool.Tag) Then
                                CurVal = CDbl(Tool.Tag)
                            End If
                        End If
                        If Val(Tool.ComboBoxEx.Text) <> CurVal Then
                            StrValue = Tool.ComboBoxEx.Text
                            If NumSelEntities > 0 Then
                                SetRedEntityProperties(gChannel, "-1", 7, StrValue, 2)
                            Else
                                SetRedEntityProperties(gChannel, "", 7, StrValue, 0)
                            End If
                            ' The numeric value is stored rather than the raw text, so "3.0" and
                            ' "3" count as the same width next time.
                            Tool.Tag = Val(Tool.ComboBoxEx.Text)
                        End If
                        DebugOutput("ComboToolValueChanged: finished ID_RE_LineWidth")
                    End If
                Case "ID_RE_Rotation"
                    ' Only values from 0 up to but not including 360 are sent. "360" and "-5" are
                    ' ignored, and the raw text, not the parsed number, is what gets passed.
                    If Val(Tool.ComboBoxEx.Text) >= 0 And Val(Tool.ComboBoxEx.Text) < 360 Then
                        StrValue = Tool.ComboBoxEx.Text
                        If NumSelEntities > 0 Then
                            SetRedEntityProperties(gChannel, "-1", 14, StrValue, 2)
                        Else
                            SetRedEntityProperties(gChannel, "", 14, StrValue, 0)
                        End If
                    End If
                Case "ID_RE_Layer"
                    If Tool.SelectedIndex < 0 Then Exit Sub
                    CBItem = CType(Tool.Items(Tool.SelectedIndex), DevComponents.Editors.ComboItem)
                    StrValue = CBItem.Text
                    If StrValue <> "" Then
                        If NumSelEntities > 0 Then
                            SetRedEntityProperties(gChannel, "-1", 9, StrValue, 2)
                        Else
                            SetRedEntityProperties(gChannel, "", 9, StrValue, 0)
                        End If
                        ' After a layer change the entity toolbar is refreshed through
                        ' RefreshRedlineEntityToolBar.
                        RefreshRedlineEntityToolBar()
                    End If
                Case "ID_RE_Color"
                    If Tool.SelectedIndex < 0 Then Exit Sub
                    CBItem = CType(Tool.Items(Tool.SelectedIndex), DevComponents.Editors.ComboItem)
                    ' Each color item carries its color number in Tag. Items without a Tag are
                    ' ignored, and Tag -2 marks the entry that opens the palette.
                    If CBItem.Tag Is Nothing Then Exit Sub
                    If CInt(CBItem.Tag) = -2 Then
                        Dim MyItem As DevComponents.DotNetBar.ComboBoxItem
                        Dim MyRGB As StringBuilder
                        Dim mColorName As StringBuilder
                        Dim ColorNum As Integer
                        Dim ColorNumInt As Integer

                        MyRGB = New StringBuilder(20)
                        mColorName = New StringBuilder(50)
                        ' Reads the current color number through the name buffer. CInt throws if
                        ' that text is not numeric, and the outer handler catches it.
                        GetRedEntityProperties(gChannel, "", 2, mColorName)
                        ColorNum = CInt(mColorName.ToString)
                        ColorNumInt = ColorNum
                        MyItem = CType(frmMain.DotNetBarManager1.GetItem("ID_RE_Color"), DevComponents.DotNetBar.ComboBoxItem)
                        Dim ScreenPoint As System.Drawing.Point
                        ' The palette position comes from the combo's on-screen rectangle and the
                        ' configured palette size. The buffers are then emptied so
                        ' GetPaletteIndex2 fills them from scratch.
                        ScreenPoint = GetStartPointForDisplayingAForm(frmMain.DotNetBarManager1.GetItemBar(MyItem).RectangleToScreen(MyItem.DisplayRectangle), _
                                         gVars.ColorPaletteSize)
                        mColorName.Length = 0
                        MyRGB.Length = 0
                        If GetPaletteIndex2(frmMain.Handle, ScreenPoint.X, ScreenPoint.Y, ColorNumInt, MyRGB, mColorName) = 1 Then
                            ' Str$ puts a leading space before non-negative numbers, so color 5 is
                            ' sent as " 5". The non-custom branch below builds its value the same
                            ' way.
                            StrValue = Str$(ColorNumInt)
                            Dim AddNewColor As Boolean = True
                            ' If the chosen color is already listed, it is selected with
                            ' IsUpdatingTools raised, so this handler does not process the
                            ' selection a second time. Otherwise AddColorToColorCombo adds and
                            ' selects it.
                            For j = 0 To Tool.Items.Count - 1
                                CBItem = CType(Tool.Items(j), DevComponents.Editors.ComboItem)
                                If CInt(CBItem.Tag) = ColorNumInt Then
                                    AddNewColor = False
                                    IsUpdatingTools = True
                                    Tool.SelectedIndex = j
                                    IsUpdatingTools = False
                                    Exit For
                                End If
                            Next
                            If AddNewColor = True Then
                                StrValue = Str$(ColorNumInt)
                                AddColorToColorCombo(ColorNumInt, mColorName.ToString, MyRGB.ToString, True)
                            End If
                        Else
                            ' When the palette does not return 1, the item for the previous color
                            ' number is selected again and the handler exits without setting any
                            ' property.
                            For j = 0 To Tool.Items.Count - 1
                                CBItem = CType(Tool.Items(j), DevComponents.Editors.ComboItem)
                                If CInt(CBItem.Tag) = ColorNum Then
                                    Tool.SelectedIndex = j
                                    Exit For
                                End If
                            Next
                            Exit Sub
                        End If
                    Else
                        StrValue = Str(CType(Tool.SelectedItem, DevComponents.Editors.ComboItem).Tag)
                    End If
                    If NumSelEntities > 0 Then
                        SetRedEntityProperties(gChannel, "-1", 2, StrValue, 2)
                    Else
                        SetRedEntityProperties(gChannel, "", 2, StrValue, 0)
                    End If
                    'End of EntityS ToolBar Combos
                Case "ID_RE_FillType"
                    If Tool.SelectedIndex < 0 Then Exit Sub
                    ' With entities selected, the list index itself is sent as property 11.
                    ' Without a selection, index 0 turns auto fill off, index 1 turns auto fill on
                    ' with solid fill, and index 2 turns auto fill on with toggle fill. Any higher
                    ' index sends nothing.
                    If NumSelEntities > 0 Then
                        StrValue = Tool.SelectedIndex.ToString
                        SetRedEntityProperties(gChannel, "-1", 11, StrValue, 2)
                    Else
                        Select Case Tool.SelectedIndex
                            Case 0
                                SendFLCommand(gChannel, eFL_Cmd.AUTO_FILL_OFF, 0)
                            Case 1
                                SendFLCommand(gChannel, eFL_Cmd.AUTO_FILL, 0)
                                SendFLCommand(gChannel, eFL_Cmd.SOLID_FILL_ON, 0)
                            Case 2
                                SendFLCommand(gChannel, eFL_Cmd.AUTO_FILL, 0)
                                SendFLCommand(gChannel, eFL_Cmd.TOGGLE_FILL_ON, 0)
                        End Select
                    End If

                Case Else
                    MsgboxA(Tool.GlobalName & " needs to be emplemented!", Nothing, MsgBoxStyle.OkOnly)
            End Select
            ' Lets pending window messages run so the toolbar and view repaint before the handler
            ' returns. Any exception in the dispatch goes to HandleError under this method's name.
            Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, "", "ComboToolValueChanged")
        End Try

    End Sub
    ''' <summary>
    ''' Adds one color to both the session color array and the color combo. When ColorName is empty,
    ''' GetColorInfo2 supplies the name and also replaces RGBstr.
    ''' </summary>
    Public Sub AddColorToColorCombo(ByVal ColorIndex As Integer, ByVal ColorName As String, ByVal RGBstr As String, ByVal MakeCurrent As Boolean)
        Try
            Dim MyItem As DevComponents.DotNetBar.ComboBoxItem
            MyItem = CType(frmMain.DotNetBarManager1.GetItem("ID_RE_Color"), DevComponents.DotNetBar.ComboBoxItem)
            Dim ComboItem As DevComponents.Editors.ComboItem
            Dim mColorName As StringBuilder

            mColorName = New StringBuilder(50)
            mColorName.Append(ColorName)
            Dim MyRGB As StringBuilder
            MyRGB = New StringBuilder(20)
            MyRGB.Append(RGBstr)
            If ColorName = "" Then
                GetColorInfo2(ColorIndex, MyRGB, mColorName)
                RGBstr = MyRGB.ToString
                ColorName = mColorName.ToString
            End If

            ' The array grows by one slot each call, and UBound needs it to exist already.
            ' Duplicate color numbers are not checked, so repeated calls add repeated entries.
            ReDim Preserve RedlineSessionColors(UBound(RedlineSessionColors) + 1)
            RedlineSessionColors(UBound(RedlineSessionColors)).ColorName = ColorName
            RedlineSessionColors(UBound(RedlineSessionColors)).ColorNumber = ColorIndex
            RedlineSessionColors(UBound(RedlineSessionColors)).RGB = RGBstr
            ComboItem = New DevComponents.Editors.ComboItem

            ComboItem.Text = ColorName
            ComboItem.Tag = ColorIndex
            ComboItem.Image = GetColorBitmap(ColorIndex, RGBstr)
            ' On an empty combo, Count - 1 is -1 and Insert throws. The catch block below reports
            ' it.
            MyItem.Items.Insert(MyItem.Items.Count - 1, ComboItem) ' make it before the custom selection
            Application.DoEvents()
            If MakeCurrent = True Then
                ' The flag is raised so ComboToolValueChanged, which returns early while it is
                ' set, ignores this selection change. The first item whose Tag matches ColorIndex
                ' is selected, which can be an older entry with the same number.
                IsUpdatingTools = True
                For j As Integer = 0 To MyItem.Items.Count - 1
                    ComboItem = CType(MyItem.Items(j), DevComponents.Editors.ComboItem)
                    If CInt(ComboItem.Tag) = ColorIndex Then
                        MyItem.SelectedIndex = j
                        Application.DoEvents()
                        Exit For
                    End If

                Next
                IsUpdatingTools = False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "AddColorToColorCombo")
        End Try
    End Sub
    ''' <summary>
    ''' Applies text box edits the same way the combo handler does: typed height goes out as
    ''' property 4 and scale as property 8. The "-1"/2 form is used when entities are selected, and
    ''' the ""/0 form otherwise.
    ''' </summary>
    Public Sub TextToolValueChanged(ByVal Tool As DevComponents.DotNetBar.TextBoxItem)
        Try
            If IsUpdatingTools = True Then Exit Sub
            DebugOutput("in TextToolValueChanged: " & Tool.GlobalName)

            Dim StrValue As String
            Dim NumSelEntities As Integer
            NumSelEntities = 0
            If GetFLStatus(gChannel, 89) = 1 Then
                NumSelEntities = GetNumSelectedEntities(gChannel)
            End If
            Select Case Tool.GlobalName
                Case "ID_RE_TextHeight"
                    ' Negative values are dropped. Val returns 0 for non-numeric text, so that
                    ' text passes the test and is sent unchanged.
                    If Val(Tool.Text) >= 0 Then
                        StrValue = Tool.Text
                        If NumSelEntities > 0 Then
                            SetRedEntityProperties(gChannel, "-1", 4, StrValue, 2)
                        Else
                            SetRedEntityProperties(gChannel, "", 4, StrValue, 0)
                        End If
                    End If
                Case "ID_RE_Scale"
                    If Val(Tool.Text) >= 0 Then
                        StrValue = Tool.Text
                        If NumSelEntities > 0 Then
                            SetRedEntityProperties(gChannel, "-1", 8, StrValue, 2)
                        Else
                            SetRedEntityProperties(gChannel, "", 8, StrValue, 0)
                        End If
                    End If
                Case Else
                    MsgboxA(Tool.GlobalName & " needs to be emplemented!", Nothing, MsgBoxStyle.OkOnly)
            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "TextToolValueChanged")
        End Try

    End Sub
    ''' <summary>
    ''' Draws a 16x12 white swatch with Thickness black one-pixel rows, centred vertically. Example:
    ''' Thickness 4 starts at row CInt(8/2) = 4 and fills rows 4 to 7. Thickness 3 gives CInt(4.5),
    ''' which banker's rounding makes 4, so rows 4 to 6 are filled. Thickness 12 or more fills all
    ''' rows from 0, and 0 leaves the swatch white.
    ''' </summary>
    Public Function GetLineThicknessBitmap(ByVal Thickness As Byte) As System.Drawing.Bitmap

        Dim bmp As System.Drawing.Bitmap

        bmp = New System.Drawing.Bitmap(16, 12, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Try
            Dim g As System.Drawing.Graphics
            g = System.Drawing.Graphics.FromImage(bmp)
            Dim p As New System.Drawing.Pen(System.Drawing.Color.Black)
            Dim j As Integer
            Dim LineCount As Integer
            g.Clear(System.Drawing.Color.White)
            If Thickness >= bmp.Height Then
                LineCount = 0
                Thickness = CByte(bmp.Height)
            Else
                LineCount = CInt((bmp.Height - Thickness) / 2)
            End If
            For j = 1 To Thickness
                g.DrawLine(p, 0, LineCount, bmp.Width, LineCount)
                LineCount = LineCount + 1
            Next
            p.Dispose()
            g.Dispose()
            GetLineThicknessBitmap = bmp
        Catch ex As Exception
            HandleError(True, ex, "", "GetLineThicknessBitmap")
            ' On failure the bitmap is still returned, in whatever state drawing left it.
            Return bmp
        End Try

    End Function
    ''' <summary>
    ''' Builds a 14x12 swatch filled with the color and a one-pixel black border. A negative color
    ''' number returns Nothing. An empty RGBstr is looked up through GetColorInfo2, where the name
    ''' buffer is needed only as an output argument.
    ''' </summary>
    Public Function GetColorBitmap(ByVal ColorNum As Integer, ByVal RGBstr As String) As System.Drawing.Bitmap


        Dim bmp As System.Drawing.Bitmap
        bmp = New System.Drawing.Bitmap(14, 12, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Try
            Dim g As System.Drawing.Graphics
            g = System.Drawing.Graphics.FromImage(bmp)
            Dim NewColor As System.Drawing.Color
            Dim MyRGB As StringBuilder
            Dim mColorName As StringBuilder

            MyRGB = New StringBuilder(20)
            If ColorNum < 0 Then
                g.Dispose()
                bmp.Dispose()
                Return Nothing
            End If
            If RGBstr = "" Then
                mColorName = New StringBuilder(50)
                GetColorInfo2(ColorNum, MyRGB, mColorName)
                RGBstr = MyRGB.ToString
            End If
            NewColor = GetColorFromRGBString(RGBstr)
            g.Clear(NewColor)
            With bmp
                Using BorderPen As New Pen(Color.Black)
                    ' The rectangle is drawn at Width - 1 and Height - 1 because DrawRectangle
                    ' covers one pixel more than its size, so the border lands on the last column
                    ' and row.
                    g.DrawRectangle(BorderPen, 0, 0, .Width - 1, .Height - 1)
                End Using
            End With
            g.Dispose()

            GetColorBitmap = bmp

        Catch ex As Exception
            HandleError(True, ex, "", "GetColorBitmap")
            Return bmp
        End Try

    End Function
    ''' <summary>
    ''' Parses "R,G,B" text. Example: "255,128,0" splits into three parts, so UBound is 2 and the
    ''' result is FromArgb(255, 128, 0). "1,2" has UBound 1 and returns an empty Color. Non-numeric
    ''' parts, or values outside 0 to 255, throw inside the Try, so HandleError is called and an
    ''' empty Color is returned.
    ''' </summary>
    Public Function GetColorFromRGBString(ByVal RGBstr As String) As System.Drawing.Color
        Try
            Dim SplitRGB() As String
            Dim R, G, B As Integer
            SplitRGB = RGBstr.Split(CChar(","))
            If UBound(SplitRGB) = 2 Then
                R = CInt(SplitRGB(0))
                G = CInt(SplitRGB(1))
                B = CInt(SplitRGB(2))
                Return System.Drawing.Color.FromArgb(R, G, B)
            End If
            Return New System.Drawing.Color
        Catch ex As Exception
            HandleError(True, ex, "", "GetColorFromRGBString")
            Return New System.Drawing.Color
        End Try
    End Function

End Module
