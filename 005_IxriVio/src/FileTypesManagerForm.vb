' Lets the user edit the list of file extensions mapped to import filters, which is stored as
' numbered import entries read and written through FLUser. On load it parses the [filters] section
' of appsetup.inf, and [filters.professional] when FLData.IsFLProfessional is 1, into
' cboStdFileType. It also fills ListBox1 from the saved entries and fills cboFilterType with fixed
' base filters. The user adds standard types, maps a custom extension to a base filter, and edits
' or removes entries through a right-click menu; btnSave then writes the list back in display
' order. Items in ListBox1 are always fresh FilterItem objects, so editing them never alters the
' combo entries they came from.
Option Explicit On 

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO

Public Class FileTypesManagerForm
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Makes the saved sort setting of chkSort apply to ListBox1 once, on the first activation
    ''' after Load has filled the list; later toggles go through chkSort_CheckedChanged.
    ''' </summary>
    Private FirstActivate As Boolean = True

	Private Sub FileTypesManagerForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		If FirstActivate Then
            FirstActivate = False
			ListBox1.Sorted = chkSort.Checked
		End If
	End Sub


	''' <summary>
	''' Reads the whole setup file into memory, then walks it with a String_Buffer from each section
	''' header, one line at a time, until a line starting with "[" or the end of the text. When
	''' appsetup.inf is missing nothing is loaded: both combo boxes stay empty and ListBox1 is not
	''' filled from the saved entries. Any exception goes to HandleError and leaves the lists as far
	''' as they were filled.
	''' </summary>
	Private Sub FileTypesManagerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		Try

            Dim fs As FileStream
            Dim sr As StreamReader
            Dim strTemp As String, sToks(-1) As String
            Dim strAll As String
            Dim sToks2() As String
            Dim srTemp As String_Buffer
            Dim lFilterLoc As Integer
            Dim fItem As FilterItem

            Dim appsetupPath As String = gVars.AppPath & "\appsetup.inf"
			
			If File.Exists(appsetupPath) Then
                fs = New FileStream(appsetupPath, FileMode.Open, FileAccess.Read)
				' The True argument lets the reader detect the file's encoding from a byte order
				' mark.
				sr = New StreamReader(fs, True)
                strAll = sr.ReadToEnd()
                sr.Close()
                srTemp = New String_Buffer(strAll)
				
				' InStr returns the 1-based position of the header, or 0 when it is absent.
				lFilterLoc = InStr(strAll, "[filters]")
                If lFilterLoc > 0 Then
                    ' Skipping the 9 characters of the header means the first line read is
                    ' whatever follows it on that line; an empty remainder splits into one field
                    ' and fails the six-field check, so it is dropped.
                    srTemp.Position = lFilterLoc + 9
                    strTemp = srTemp.ReadLine
                    Do While Not strTemp Is Nothing
                        ' Trimming lets an indented section header still end the loop.
                        strTemp = strTemp.Trim

                        If strTemp.StartsWith("[") Then
                            Exit Do
                        Else
                            ' Only lines with exactly six top-level fields are used: field 1 is
                            ' the description and field 5 must hold three comma-separated parts.
                            ' For example 1,"Drawing, 2D",a,b,c,"Drawing 2D,dwgin,.dwg" gives Desc
                            ' Drawing, 2D and the parts Drawing 2D, dwgin and .dwg. A line whose
                            ' sixth field has any other part count is skipped.
                            If SplitQuotedValues(strTemp, ",", sToks) = 6 Then
                                fItem = New FilterItem
                                fItem.Desc = sToks(1)
                                fItem.DisplayDesc = False
                                sToks2 = sToks(5).Split(",")
                                If sToks2.Length = 3 Then
                                    fItem.DisplayInINI = sToks2(0)
                                    fItem.FilterName = sToks2(1)
                                    fItem.Ext = sToks2(2)
                                    cboStdFileType.Items.Add(fItem)
                                End If
                            End If
                        End If
                        strTemp = srTemp.ReadLine()
                    Loop
                End If
				
                If FLData.IsFLProfessional = 1 Then 'pro
                    ' Math.Max keeps the start at least 1, as InStr requires, when [filters] was
                    ' not found; otherwise the search begins at that section. The same
                    ' String_Buffer is reused, repositioned past the 22-character header.
                    lFilterLoc = InStr(Math.Max(lFilterLoc, 1), strAll, "[filters.professional]")
                    If lFilterLoc > 0 Then
                        srTemp.Position = lFilterLoc + 22
                        strTemp = srTemp.ReadLine
                        Do While Not strTemp Is Nothing
                            strTemp = strTemp.Trim

                            If strTemp.StartsWith("[") Then
                                Exit Do
                            Else
                                If SplitQuotedValues(strTemp, ",", sToks) = 6 Then
                                    fItem = New FilterItem
                                    fItem.Desc = sToks(1)
                                    fItem.DisplayDesc = False
                                    sToks2 = sToks(5).Split(",")
                                    If sToks2.Length = 3 Then
                                        fItem.DisplayInINI = sToks2(0)
                                        fItem.Ext = sToks2(1)
                                        fItem.FilterName = sToks2(2)
                                        cboStdFileType.Items.Add(fItem)
                                    End If
                                End If
                            End If
                            strTemp = srTemp.ReadLine()
                        Loop
                    End If
                End If
				
				' This runs only inside the file check, so saved entries appear only when
				' appsetup.inf exists.
				FillFileTypesListFromINI(ListBox1)

				'add special file types allowed
				'AutoCAD
                fItem = New FilterItem
                ' cboFilterType holds the base filters that a custom extension can be mapped to;
                ' btnAddSpecial copies only FilterName from the chosen entry, never its Desc.
                fItem.Desc = "AutoCAD Drawing File"
                fItem.FilterName = "dwgin"
                cboFilterType.Items.Add(fItem)

				'Microstation
                fItem = New FilterItem
                fItem.Desc = "Microstation Drawing File"
                fItem.FilterName = "dgnin"
                cboFilterType.Items.Add(fItem)
				
				'Cadkey
                fItem = New FilterItem
                fItem.Desc = "Cadkey Drawing File"
                fItem.FilterName = "prtin"
                cboFilterType.Items.Add(fItem)

				'ME10/30
                fItem = New FilterItem
                fItem.Desc = "ME10/30 Drawing File"
                fItem.FilterName = "miin"
                cboFilterType.Items.Add(fItem)
				
				'DXF
                fItem = New FilterItem
                fItem.Desc = "Autodesk DXF File"
                fItem.FilterName = "dxfin"
                cboFilterType.Items.Add(fItem)
				
				'SLD
                fItem = New FilterItem
                fItem.Desc = "AutoCAD Slide File"
                fItem.FilterName = "sldin"
                cboFilterType.Items.Add(fItem)

                'DWF
                fItem = New FilterItem
                fItem.Desc = "AutoCAD Drawing Web Format (dwf)"
                fItem.FilterName = "dwfin"
                cboFilterType.Items.Add(fItem)
				
				'hpgl
                fItem = New FilterItem
                fItem.Desc = "HPGL Plot File"
                fItem.FilterName = "hpglin"
                cboFilterType.Items.Add(fItem)

                'cgm
                fItem = New FilterItem
                fItem.Desc = "Computer Graphics Metafile (cgm)"
                fItem.FilterName = "cgmin"
                cboFilterType.Items.Add(fItem)
				
                'TIFF
                fItem = New FilterItem
                fItem.Desc = "Bitmap (tiff,cals,gtx..)"
                fItem.FilterName = "decfl"
                cboFilterType.Items.Add(fItem)
				
                'GIF
                fItem = New FilterItem
                fItem.Desc = "Compuserve GIF File"
                fItem.FilterName = "gifin"
                cboFilterType.Items.Add(fItem)
				
                'PCX
                fItem = New FilterItem
                fItem.Desc = "PCX Color Bitmap"
                fItem.FilterName = "pcxin"
                cboFilterType.Items.Add(fItem)
				
                'JPEG
                fItem = New FilterItem
                fItem.Desc = "JPEG Bitmap"
                fItem.FilterName = "jpegin"
                cboFilterType.Items.Add(fItem)
				
                'PSD
                fItem = New FilterItem
                fItem.Desc = "PhotoShop files (psd)"
                fItem.FilterName = "psdin"
                cboFilterType.Items.Add(fItem)

                'PNG
                fItem = New FilterItem
                fItem.Desc = "Portable Ntwrk Graphics (png)"
                fItem.FilterName = "pngin"
                cboFilterType.Items.Add(fItem)

                fItem = New FilterItem
                fItem.Desc = "Inventor Drawing (idw)"
                fItem.FilterName = "invent"
                cboFilterType.Items.Add(fItem)

                fItem = New FilterItem
                fItem.Desc = "SolidWorks Drawing, Part, Assm"
                fItem.FilterName = "solidw"
                cboFilterType.Items.Add(fItem)

                'PDF
                fItem = New FilterItem
                fItem.Desc = "Acrobat PDF"
                fItem.FilterName = "ocxin"
                cboFilterType.Items.Add(fItem)

                'documents
                fItem = New FilterItem
                fItem.Desc = "Documents, spreadsheets, etc."
                fItem.FilterName = "flfmt"
                cboFilterType.Items.Add(fItem)

                ' When FLData.IsFLProfessional is 1, further base filters are added; each of them
                ' uses the filter name satin and differs only in Desc.
                If FLData.IsFLProfessional = 1 Then 'pro

                    fItem = New FilterItem
                    fItem.Desc = "Inventor Part/Assembly"
                    fItem.FilterName = "satin"
                    cboFilterType.Items.Add(fItem)

                    fItem = New FilterItem
                    fItem.Desc = "Iges Files"
                    fItem.FilterName = "satin"
                    cboFilterType.Items.Add(fItem)

                    '.ACIS ".SAT", ".SES", ".SAB"
                    fItem = New FilterItem
                    fItem.Desc = "ACIS Files"
                    fItem.FilterName = "satin"
                    cboFilterType.Items.Add(fItem)

                    '.CATIA ".CATPART", ".CATPRODUCT", ".CATDRAWING", ".CGR", ".model", ".dlv"
                    fItem = New FilterItem
                    fItem.Desc = "CATIA Files"
                    fItem.FilterName = "satin"
                    cboFilterType.Items.Add(fItem)

                    '.PRO ".prt", ".asm", ".frm", ".pkg"
                    fItem = New FilterItem
                    fItem.Desc = "Pro-E Files"
                    fItem.FilterName = "satin"
                    cboFilterType.Items.Add(fItem)

                    '.STL 
                    fItem = New FilterItem
                    fItem.Desc = "STL Files"
                    fItem.FilterName = "satin"
                    cboFilterType.Items.Add(fItem)

                    fItem = New FilterItem
                    fItem.Desc = "STL Files"
                    fItem.FilterName = "satin"
                    cboFilterType.Items.Add(fItem)

                    fItem = New FilterItem
                    fItem.Desc = "STEP Files"
                    fItem.FilterName = "satin"
                    cboFilterType.Items.Add(fItem)

                End If

			End If

		Catch ex As Exception
			HandleError(True, ex, "", "FileTypesManagerForm.FileTypesManagerForm_Load")
		End Try

	End Sub
	
	''' <summary>
	''' Builds a fresh menu on each right click so its item states match the current selection.
	''' Removal needs at least one selected item and editing needs exactly one; Remove All and
	''' Restore All are always enabled. The menu opens at the pointer, converted from screen to
	''' ListBox1 coordinates.
	''' </summary>
	Private Sub ShowContextMenu()
		Dim contextMenus As New System.Windows.Forms.ContextMenu
		Dim mi As System.Windows.Forms.MenuItem
		
		Try
			
			'add menu items
			'Delete selected items
			mi = contextMenus.MenuItems.Add("Remove Seleted Items", New EventHandler(AddressOf DeleteContextMenu))
			If ListBox1.SelectedItems.Count = 0 Then
				mi.Enabled = False
			End If
			
			'Edit selected files display names
			mi = contextMenus.MenuItems.Add("Edit Display Description", New EventHandler(AddressOf EditContextMenu))
            mi.Enabled = False
            If ListBox1.SelectedItems.Count = 1 Then
                mi.Enabled = True
            End If
            contextMenus.MenuItems.Add("-")

            'Get rid of all files
            mi = contextMenus.MenuItems.Add("Remove All Items", New EventHandler(AddressOf DeleteAllContextMenu))

            'Get all filds to their default values
            mi = contextMenus.MenuItems.Add("Restore All Items", New EventHandler(AddressOf RestoreAllContextMenu))

            contextMenus.Show(ListBox1, ListBox1.PointToClient(Cursor.Position))
		Catch ex As Exception
			HandleError(True, ex, "", "FileTypesManagerForm.ShowContextMenu")
		End Try
		
	End Sub
	
	''' <summary>
	''' Edits the text that ListBox1 draws and btnSave writes. InputBox returns an empty string when
	''' cancelled, so an empty reply leaves the description unchanged. Refresh repaints because the
	''' items are drawn from DisplayInINI, and the change touches only the list's own object, not
	''' cboStdFileType.
	''' </summary>
	Private Sub EditContextMenu(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			If ListBox1.SelectedItems.Count = 1 Then
				Dim fi As FilterItem = ListBox1.SelectedItems(0)
				Dim retS As String = InputBox("Please enter a new display description:", "Edit Description", fi.DisplayInINI)
				If retS <> "" Then
					fi.DisplayInINI = retS
					ListBox1.Refresh()
				End If
			End If
		Catch ex As Exception
			HandleError(True, ex, "", "FileTypesManagerForm.EditContextMenu")
		End Try
	End Sub
	
	Private Sub DeleteContextMenu(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim lIndex As Integer
		
		Try
			If ListBox1.SelectedItems.Count > 0 Then
				' Removes from the last selected index down, so each removal leaves the lower
				' indices still to be removed in place; with items 1 and 3 selected, item 3 goes
				' first, then item 1.
				For lIndex = ListBox1.SelectedItems.Count - 1 To 0 Step -1
					ListBox1.Items.RemoveAt(ListBox1.SelectedIndices(lIndex))
				Next
			End If
		Catch ex As Exception
			HandleError(True, ex, "", "FileTypesManagerForm.DeleteContextMenu")
		End Try
	End Sub

	Private Sub DeleteAllContextMenu(ByVal sender As Object, ByVal e As System.EventArgs)
        ' No confirmation is asked, but nothing is stored until btnSave, so cancelling keeps the
        ' saved entries.
        ListBox1.Items.Clear()
    End Sub

	''' <summary>
	''' Replaces the list with copies of every entry parsed from appsetup.inf, discarding custom
	''' mappings and edited descriptions. The copies keep later edits from changing the combo's own
	''' items. When the setup file was missing, cboStdFileType is empty and this leaves the list
	''' empty.
	''' </summary>
	Private Sub RestoreAllContextMenu(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim a As Integer
        Dim fItem As FilterItem, newFilterItem As FilterItem

		Try
			ListBox1.Items.Clear()
			
			For a = 0 To cboStdFileType.Items.Count - 1
                fItem = cboStdFileType.Items(a)
                newFilterItem = New FilterItem
                newFilterItem.Desc = fItem.Desc
                newFilterItem.DisplayDesc = fItem.DisplayDesc
                newFilterItem.DisplayInINI = fItem.DisplayInINI
                newFilterItem.Ext = fItem.Ext
                newFilterItem.FilterName = fItem.FilterName
                ListBox1.Items.Add(newFilterItem)
			Next
			
		Catch ex As Exception
			HandleError(True, ex, "", "FileTypesManagerForm.RestoreAllContextMenu")
		End Try
    End Sub

    '-----------------------------------------------------------------------------
    ' procedure : FillFileTypesListFromINI
    ' date      : 4/24/2007
    '-----------------------------------------------------------------------------
    Private Sub FillFileTypesListFromINI(ByRef ThisList As ListBox)
        ' Reads keys import1, import2 and so on through FLUser until the first empty value or past
        ' import200, matching the empty terminator btnSave writes after the last item. Each value
        ' must split on commas into exactly display text, filter name and extension; other values
        ' are skipped, but their key number still counts. An extension of .dxf, in any letter
        ' case, is always mapped to filter dwgin.
        Dim temp As String, a As Integer, sToks() As String
        Dim fItem As FilterItem

        Try

            ThisList.Items.Clear()
            a = 1
            Do
                temp = FLUser.ReadString("import" & a, "")
                If temp = "" Then Exit Do

                sToks = temp.Split(",")
                If sToks.Length = 3 Then
                    If LCase(sToks(2)) = ".dxf" Then
                        sToks(1) = "dwgin"
                    End If

                    fItem = New FilterItem
                    fItem.DisplayDesc = False
                    fItem.DisplayInINI = sToks(0)
                    fItem.FilterName = sToks(1)
                    fItem.Ext = sToks(2)
                    ThisList.Items.Add(fItem)
                End If

                a = a + 1

            Loop Until a > 200

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesManagerForm.FillFileTypesListFromINI")
        End Try

    End Sub

    ''' <summary>
    ''' Splits InputString on a one-character Delimiter, keeping delimiters that sit inside double
    ''' quotes, and returns the field count: the delimiters outside quotes plus one. A quote opens
    ''' quoting only at the start of an empty field and closes it only before a delimiter, a
    ''' carriage return or the end of input; other quotes are kept as text. Leading spaces in a
    ''' field are dropped and trailing ones kept. Empty input gives one empty field, and an
    ''' exception gives 1, so callers expecting six fields skip the line.
    ''' </summary>
    Private Function SplitQuotedValues(ByVal InputString As String, ByVal Delimiter As String, ByRef retArray() As String) As Integer
        Dim a As Integer, lCnt As Integer, FieldCount As Integer, sTempVal As String
        Dim bInQuotes As Boolean

        Try

            ' ReDim leaves element 0 as Nothing; VB string comparison and concatenation treat it
            ' as empty, so the tests below work on a new field.
            ReDim retArray(0)

            FieldCount = 1
            For a = 1 To Len(InputString)
                sTempVal = Mid(InputString, a, 1)
                If sTempVal = Delimiter Then
                    If bInQuotes Then
                        retArray(UBound(retArray)) = retArray(UBound(retArray)) & sTempVal
                    Else
                        FieldCount = FieldCount + 1
                        ReDim Preserve retArray(UBound(retArray) + 1)
                    End If
                ElseIf sTempVal = " " Then
                    If retArray(UBound(retArray)) <> "" Then
                        retArray(UBound(retArray)) = retArray(UBound(retArray)) & sTempVal
                    End If
                Else
                    If sTempVal = """" Then
                        If retArray(UBound(retArray)) = "" Then
                            bInQuotes = True
                        Else
                            If bInQuotes Then
                                ' Example: in "a"b" the middle quote is followed by b, so it is
                                ' kept as text and the field reads a"b; the last quote is at the
                                ' end of input and closes quoting.
                                If (Mid(InputString, a + 1, 1) = Delimiter Or Mid(InputString, a + 1, 1) = vbCr Or a = Len(InputString)) Then
                                    bInQuotes = False
                                Else
                                    retArray(UBound(retArray)) = retArray(UBound(retArray)) & sTempVal
                                End If
                            Else
                                retArray(UBound(retArray)) = retArray(UBound(retArray)) & sTempVal
                            End If
                        End If
                    Else
                        retArray(UBound(retArray)) = retArray(UBound(retArray)) & sTempVal
                    End If
                End If
            Next
            SplitQuotedValues = FieldCount

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesManagerForm.mGetArrayOfValues")

            SplitQuotedValues = 1
        End Try
    End Function

    Private Sub cboStdFileType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStdFileType.SelectedIndexChanged
        ' A standard type can be added only while a combo entry is selected; btnAddStd_Click
        ' resets the selection to -1, and through this handler that disables the button again.
        If cboStdFileType.SelectedIndex > -1 Then
            btnAddStd.Enabled = True
        Else
            btnAddStd.Enabled = False
        End If

    End Sub

    Private Sub txtExt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExt.TextChanged
        EnableAddSpecialButton()
    End Sub

    ''' <summary>
    ''' Enables btnAddSpecial only when an extension, a description and a base filter are all given;
    ''' it runs from each of the three input handlers, and btnAddSpecial_Click repeats the same
    ''' checks before adding.
    ''' </summary>
    Private Sub EnableAddSpecialButton()
        Try
            btnAddSpecial.Enabled = False
            If txtExt.Text <> "" Then
                If txtDesc.Text <> "" Then
                    If cboFilterType.SelectedIndex > -1 Then
                        btnAddSpecial.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesManagerForm.EnableAddSpecialButton")
        End Try
    End Sub

    Private Sub txtDesc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDesc.TextChanged
        EnableAddSpecialButton()
    End Sub

    Private Sub cboFilterType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFilterType.SelectedIndexChanged
        EnableAddSpecialButton()
    End Sub

    Private Sub btnAddStd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStd.Click
        Dim sItem As FilterItem, fItem As FilterItem
        Dim a As Integer

        Try

            ' Adds a copy of the selected standard type unless an entry with the same Ext,
            ' FilterName and DisplayInINI is already listed; Desc plays no part in the comparison,
            ' so a custom entry with those three values also counts as a match.
            If cboStdFileType.SelectedIndex > -1 Then

                sItem = cboStdFileType.SelectedItem
                For a = 0 To ListBox1.Items.Count - 1
                    fItem = ListBox1.Items(a)
                    If fItem.Ext = sItem.Ext AndAlso _
                        fItem.FilterName = sItem.FilterName AndAlso _
                    fItem.DisplayInINI = sItem.DisplayInINI Then
                        MsgboxA("File type is already in the list!", Nothing, MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If
                Next

                fItem = New FilterItem
                fItem.Desc = sItem.Desc
                fItem.DisplayDesc = sItem.DisplayDesc
                fItem.DisplayInINI = sItem.DisplayInINI
                fItem.Ext = sItem.Ext
                fItem.FilterName = sItem.FilterName

                ListBox1.Items.Add(fItem)
                cboStdFileType.SelectedIndex = -1

            End If

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesManagerForm.btnAddStd_Click")
        End Try

    End Sub

    Private Sub btnAddSpecial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSpecial.Click
        Dim fItem As FilterItem

        Try
            If txtExt.Text = "" Then
                MsgboxA("You must enter an extension to mask for!", Nothing, MsgBoxStyle.OkOnly)
                Return
            End If

            If txtDesc.Text = "" Then
                MsgboxA("You must enter an description to put in the list!", Nothing, MsgBoxStyle.OkOnly)
                Return
            End If

            If cboFilterType.SelectedIndex = -1 Then
                MsgboxA("You must select a basic file type so that the file can be viewed!", Nothing, MsgBoxStyle.OkOnly)
                Return
            End If

            fItem = New FilterItem

            ' Leaves exactly one leading dot where there are one or two: dwg becomes .dwg, ..dwg
            ' becomes .dwg, and .dwg stays as it is.
            fItem.Ext = txtExt.Text
            If fItem.Ext.StartsWith(".") = False Then
                fItem.Ext = "." & fItem.Ext
            ElseIf fItem.Ext.Substring(1, 1) = "." Then
                fItem.Ext = fItem.Ext.Substring(1, fItem.Ext.Length - 1)
            End If
            fItem.DisplayInINI = txtDesc.Text
            ' Only the filter name comes from the chosen base filter; Desc stays unset for custom
            ' entries.
            fItem.FilterName = CType(cboFilterType.SelectedItem, FilterItem).FilterName
            fItem.DisplayDesc = False

            ListBox1.Items.Add(fItem)

            ' Clearing the inputs fires their change handlers, which disable btnAddSpecial until
            ' new input is given.
            cboFilterType.SelectedIndex = -1
            txtDesc.Text = ""
            txtExt.Text = ""

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesManagerForm.btnAddSpecial_Click")
        End Try

    End Sub

    Private Sub ListBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem

        ' e.Index is -1 when there is no item to draw, and indexing Items with it would fail.
        If e.Index = -1 Then Exit Sub

        Try
            ' draw the background of the listbox control for each item.
            Dim fItem As FilterItem = ListBox1.Items(e.Index)
            e.DrawBackground()

            ' Each item is shown by its DisplayInINI text, white over the selection background and
            ' black otherwise.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                e.Graphics.DrawString(fItem.DisplayInINI, ListBox1.Font, Brushes.White, e.Bounds.X, e.Bounds.Y)
            Else
                e.Graphics.DrawString(fItem.DisplayInINI, ListBox1.Font, Brushes.Black, e.Bounds.X, e.Bounds.Y)
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesManagerForm.ListBox1_DrawItem")
        End Try

    End Sub

    Private Sub ListBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseUp
        ' Only the right button opens the menu; the current selection decides which of its items
        ' are enabled.
        If e.Button = MouseButtons.Right Then
            ShowContextMenu()
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Writes each item as display text, filter name and extension joined by commas, under keys
    ''' numbered from import1 in the list's current order, so sorting changes the saved order. Keys
    ''' are written one at a time, so a failure partway leaves the earlier keys already written.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim fItem As FilterItem, a As Integer

        Try

            For a = 0 To ListBox1.Items.Count - 1
                fItem = ListBox1.Items(a)
                FLUser.WriteString("import" & (a + 1).ToString, fItem.DisplayInINI & "," & fItem.FilterName & "," & fItem.Ext)
            Next

            ' After the loop a equals the item count, so this clears the key just past the last
            ' item; with three items, import4 is set to empty. Higher keys keep old values but are
            ' never read, since FillFileTypesListFromINI stops at the first empty one.
            FLUser.WriteString("import" & (a + 1).ToString, "")

            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            HandleError(True, ex, "", "FileTypesManagerForm.btnSave_Click")
        Finally
            ' The dialog ends even when saving fails, then as cancelled.
            If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Try
    End Sub

    Private Sub chkSort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSort.CheckedChanged
        ' Setting Sorted to True reorders the items at once; turning it off keeps the order they
        ' are in.
        ListBox1.Sorted = chkSort.Checked
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nothing is written, so the saved import entries stay as they were; the form is hidden
        ' rather than disposed.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub PanelEx1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelEx1.Click

    End Sub
End Class
