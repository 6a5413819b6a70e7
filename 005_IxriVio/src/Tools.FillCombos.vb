' Fills the redline editor's color, layer, font style and line style toolbar combos and can select
' the entry that matches the current entity. Every routine finds its combo by ID in
' frmMain.DotNetBarManager1 and reads names or numbers through a reused StringBuilder buffer d
' from calls on the shared gChannel. Layer, font style and line style names come from a first/next
' pair, where the first call returns the count and fills d with the first name. When RefreshNow is
' True, GetRedEntityProperties is asked for a property code (2 color, 0 layer, 5 font style, 6
' line style), and the result is matched against the items. Every routine sends exceptions to
' HandleError.
Imports DevComponents.DotNetBar
Imports DevComponents.Editors

Partial Module Tools

#Region "Highlight/Redline"

    ''' <summary>
    ''' Rebuilds the color combo as "By Layer", nine fixed colors, the named session colors and a
    ''' trailing "More..." item, then selects an entry.
    ''' </summary>
    Public Sub FillColorCombo(ByVal RefreshNow As Boolean)

        ' Nothing is rebuilt unless redline editing is on.
        If gVars.RedlineEditIsOn = False Then Exit Sub

        Dim Color As String
        Dim ColorNum As Integer
        Dim d As New Text.StringBuilder(100)
        Dim i As Integer
        Try
            DebugOutput("in FillColorCombo, RefreshNow = " & RefreshNow)
            Dim cbColors As DevComponents.DotNetBar.ComboBoxItem = frmMain.DotNetBarManager1.GetItem("ID_RE_Color")
            cbColors.Items.Clear()
            Dim cbItem As New DevComponents.Editors.ComboItem

            'default color
            cbItem.Text = "By Layer"
            ' Item tags hold color numbers, and the selection search compares them with the
            ' entity's color, so -1 marks "By Layer" and never collides with a real color number.
            cbItem.Tag = -1
            cbColors.Items.Add(cbItem)
            ' Called once "By Layer" is in the list, so the helper gets the combo with that item
            ' present.
            SetByLayerColor(cbColors, Nothing)

            'standard colors
            cbItem = New DevComponents.Editors.ComboItem
            ' The fixed colors use tags 0 to 8, and the same number goes to GetColorBitmap with an
            ' empty RGB string.
            cbItem.Text = "Black"
            cbItem.Tag = 0
            cbItem.Image = GetColorBitmap(0, "")
            cbColors.Items.Add(cbItem)

            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "Red"
            cbItem.Tag = 1
            cbItem.Image = GetColorBitmap(1, "")
            cbColors.Items.Add(cbItem)

            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "Yellow"
            cbItem.Tag = 2
            cbItem.Image = GetColorBitmap(2, "")
            cbColors.Items.Add(cbItem)

            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "Green"
            cbItem.Tag = 3
            cbItem.Image = GetColorBitmap(3, "")
            cbColors.Items.Add(cbItem)

            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "Cyan"
            cbItem.Tag = 4
            cbItem.Image = GetColorBitmap(4, "")
            cbColors.Items.Add(cbItem)

            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "Blue"
            cbItem.Tag = 5
            cbItem.Image = GetColorBitmap(5, "")
            cbColors.Items.Add(cbItem)


            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "Magenta"
            cbItem.Tag = 6
            cbItem.Image = GetColorBitmap(6, "")
            cbColors.Items.Add(cbItem)

            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "White"
            cbItem.Tag = 7
            cbItem.Image = GetColorBitmap(7, "")
            cbColors.Items.Add(cbItem)

            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "Dark Gray"
            cbItem.Tag = 8
            cbItem.Image = GetColorBitmap(8, "")
            cbColors.Items.Add(cbItem)

            ' The scan starts at index 1, so element 0 of RedlineSessionColors is never listed.
            ' Entries with an empty name are skipped.
            Dim UpperBound As Integer = UBound(RedlineSessionColors)
            For i = 1 To UpperBound
                If RedlineSessionColors(i).ColorName <> "" Then
                    cbItem = New DevComponents.Editors.ComboItem
                    cbItem.Tag = RedlineSessionColors(i).ColorNumber
                    cbItem.Text = RedlineSessionColors(i).ColorName
                    ' Session colors pass their RGB string for the swatch, unlike the fixed
                    ' colors.
                    cbItem.Image = GetColorBitmap(RedlineSessionColors(i).ColorNumber, RedlineSessionColors(i).RGB)
                    cbColors.Items.Add(cbItem)
                End If
            Next

            If RefreshNow = True Then
                ' Property code 2 is what the debug line below labels the color name. A return
                ' value above zero means the text in d can be used.
                Dim rv As Integer = GetRedEntityProperties(gChannel, "", 2, d)
                Color = d.ToString
                DebugOutput("in FillColorCombo, GetRedEntityProperties: ColorName = " & Color)
                If rv > 0 Then
                    ' Val reads the leading number, so "5" gives 5 and selects Blue (tag 5). Text
                    ' with no leading digits gives 0 and selects Black.
                    ColorNum = CInt(Val(Color))
                    For i = 0 To cbColors.Items.Count - 1
                        cbItem = cbColors.Items.Item(i)
                        If CInt(cbItem.Tag) = ColorNum Then
                            cbColors.SelectedIndex = i
                            Exit For
                        End If
                    Next
                    ' No tag matched, so AddColorToColorCombo is called with the color number and
                    ' True as its last argument.
                    If cbColors.SelectedIndex = -1 Then 'user is using a color number that is not in combo
                        AddColorToColorCombo(ColorNum, "", "", True) 'refill combo with all colors defined in En4_def.ini file, then select current from there
                    End If
                End If
            End If

            ' "More..." is added after the search, so it is always last and can never be picked by
            ' the tag match. Tag -2 sets it apart.
            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "More..."
            cbItem.Tag = -2
            cbColors.Items.Add(cbItem)
            Application.DoEvents()

            ' This falls back to index 0, which is "By Layer".
            If cbColors.SelectedIndex = -1 Then cbColors.SelectedIndex = 0
        Catch ex As Exception
            HandleError(True, ex, "", "FillColorCombo")
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the other fill routines, this one runs even when redline editing is off.
    ''' </summary>
    Public Sub FillLayerCombo(ByVal RefreshNow As Boolean)
        DebugOutput("in FillLayerCombo")
        Dim LayerName As String
        Dim i As Integer
        Dim d As New Text.StringBuilder(100)
        Dim rv As Integer
        Try
            Dim cbLayer As DevComponents.DotNetBar.ComboBoxItem = frmMain.DotNetBarManager1.GetItem("ID_RE_Layer")
            cbLayer.Items.Clear()
            ' The return value is the number of layers. The loop below reads d once per layer and
            ' then asks for the next name.
            rv = GetFirstRedLayerName(gChannel, d)
            Dim cbItem As DevComponents.Editors.ComboItem
            For i = 1 To rv
                LayerName = d.ToString
                cbItem = New DevComponents.Editors.ComboItem
                cbItem.Text = LayerName
                cbLayer.Items.Add(cbItem)
                ' d is cleared before each next call so the names do not run together.
                d.Length = 0
                GetNextRedLayerName(gChannel, d)
            Next
            If RefreshNow = True Then
                If rv > 0 Then
                    d.Length = 0
                    ' Property code 0 gives the entity's layer name. The comparison below ignores
                    ' case.
                    If GetRedEntityProperties(gChannel, "", 0, d) > 0 Then
                        LayerName = d.ToString
                        For i = 0 To cbLayer.Items.Count - 1
                            cbItem = cbLayer.Items.Item(i)
                            If LCase(cbItem.Text) = LCase(LayerName) Then
                                cbLayer.SelectedIndex = i
                                ' A match leaves the routine at once, so the DoEvents call below
                                ' runs only when no match was found.
                                Exit Sub
                            End If
                        Next
                    End If
                    ' When there are no layers (rv = 0) this check is skipped, so the combo is
                    ' left empty with nothing selected.
                    If cbLayer.SelectedIndex = -1 Then cbLayer.SelectedIndex = 0
                End If
                Application.DoEvents()
            End If 'RefreshNow

        Catch ex As Exception
            HandleError(True, ex, "", "FillLayerCombo")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the top of the font style combo as "&lt;default&gt;", the style names and a
    ''' separator, and keeps the items tagged 1 that sit after them.
    ''' </summary>
    Public Sub FillFontStyleCombo(ByVal RefreshNow As Boolean)

        If gVars.RedlineEditIsOn = False Then Exit Sub

        DebugOutput("in FillFontStyleCombo")
        Dim rv As Integer
        Dim i As Integer
        Dim FontStyleName As String
        Dim d As New Text.StringBuilder(100)
        Try
            Dim cbFontStyle As DevComponents.DotNetBar.ComboBoxItem = frmMain.DotNetBarManager1.GetItem("ID_RE_FontStyle")
            Dim cbItem As DevComponents.Editors.ComboItem
            ' With more than two items present, items are removed from the front until one tagged
            ' 1 appears. An item with no tag converts to 0 through CInt, so it is removed too.
            If cbFontStyle.Items.Count > 2 Then
                Do
                    If cbFontStyle.Items.Count = 0 Then Exit Do
                    cbItem = cbFontStyle.Items(0)
                    If CInt(cbItem.Tag) = 1 Then
                        Exit Do
                    Else
                        cbFontStyle.Items.Remove(cbItem)
                    End If
                Loop
            End If
            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "<default>"
            cbItem.Tag = 0
            ' "<default>" goes back in at index 0, ahead of the kept items.
            cbFontStyle.Items.Insert(0, cbItem)

            rv = GetFirstRedFontStyleName(gChannel, d)
            For i = 1 To rv
                FontStyleName = d.ToString
                cbItem = New DevComponents.Editors.ComboItem
                cbItem.Text = FontStyleName
                cbItem.Tag = 0
                ' Each style is inserted at position i, so the styles fill indexes 1 to rv in the
                ' order they were returned.
                cbFontStyle.Items.Insert(i, cbItem)
                d.Length = 0
                GetNextRedFontStyleName(gChannel, d)
            Next i
            cbItem = New DevComponents.Editors.ComboItem
            cbItem.Text = "-------------------------"
            cbItem.Tag = 0
            ' After Next, i is rv + 1. For example, with rv = 3 the combo holds "<default>" at 0,
            ' the styles at 1 to 3, the separator at 4, then the kept items. With rv = 0 the
            ' separator lands at 1.
            cbFontStyle.Items.Insert(i, cbItem)

            If RefreshNow = True Then
                If rv > 0 Then
                    d.Length = 0
                    ' Property code 5 gives the entity's font style name.
                    If GetRedEntityProperties(gChannel, "", 5, d) > 0 Then
                        FontStyleName = d.ToString
                        For i = 0 To cbFontStyle.Items.Count - 1
                            cbItem = cbFontStyle.Items.Item(i)
                            If LCase(cbItem.Text) = LCase(FontStyleName) Then
                                cbFontStyle.SelectedIndex = i
                                ' Exit Sub skips the DoEvents call at the end.
                                Exit Sub
                            End If
                        Next
                        If cbFontStyle.SelectedIndex = -1 Then cbFontStyle.SelectedIndex = 0
                    Else
                        ' A failed property query selects "<default>".
                        cbFontStyle.SelectedIndex = 0
                    End If
                Else
                    ' With no font styles, "<default>" is selected whenever RefreshNow is set.
                    cbFontStyle.SelectedIndex = 0
                End If
            End If 'RefreshNow
            Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, "", "FillFontStyleCombo")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the line style combo, lists the line style names and, when RefreshNow is True,
    ''' selects the entity's current style.
    ''' </summary>
    Public Sub FillLineStyleCombo(ByVal RefreshNow As Boolean)

        If gVars.RedlineEditIsOn = False Then Exit Sub

        Dim rv As Integer
        Dim i As Integer
        Dim LineStyleName As String
        Dim d As New Text.StringBuilder(100)
        Try
            Dim cbLineStyle As DevComponents.DotNetBar.ComboBoxItem = frmMain.DotNetBarManager1.GetItem("ID_RE_LineStyle")
            cbLineStyle.Items.Clear()

            ' As with layers, the return value is the count and d holds the first name.
            rv = GetFirstRedLineStyleName(gChannel, d)
            Dim cbItem As DevComponents.Editors.ComboItem
            For i = 1 To rv
                LineStyleName = d.ToString
                cbItem = New DevComponents.Editors.ComboItem
                cbItem.Text = LineStyleName
                cbLineStyle.Items.Add(cbItem)
                GetNextRedLineStyleName(gChannel, d)
            Next i

            If RefreshNow = True Then
                If rv > 0 Then
                    d.Length = 0
                    ' Property code 6 gives the entity's line style name.
                    If GetRedEntityProperties(gChannel, "", 6, d) > 0 Then
                        LineStyleName = d.ToString
                        For i = 0 To cbLineStyle.Items.Count - 1
                            cbItem = cbLineStyle.Items.Item(i)
                            ' The loop does not stop at a match, so if two names differ only in
                            ' case, the last one is selected.
                            If LCase(cbItem.Text) = LCase(LineStyleName) Then
                                cbLineStyle.SelectedIndex = i
                            End If
                        Next
                    End If
                    ' This falls back to the first line style when nothing matched or the query
                    ' failed.
                    If cbLineStyle.SelectedIndex = -1 Then cbLineStyle.SelectedIndex = 0
                End If
            End If 'RefreshNow
            ' Unlike the layer routine, this call runs whether or not RefreshNow is set.
            Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, "", "FillLineStyleCombo")
        End Try

    End Sub


#End Region

End Module
