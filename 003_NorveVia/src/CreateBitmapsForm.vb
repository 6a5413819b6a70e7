' Lets the user pick folders, a bitmap size and a background, then catalogs those folders into
' preview bitmaps. On first activation it opens a channel, builds the folder list view, and either
' catalogs at once in silent mode or fills the list from previous folders. Each list row's Tag is
' an index into FolderItems, which the check, toggle and menu handlers read and update. Task
' messages reach MsgFilter_MessageReceived and lead to BitmapCreated_CallBack, while Timer1 forces
' the same callback once FileTimeOut ticks pass. Closing saves the timeout, closes channels, frees
' the engine library and aborts worker threads.
Imports System.ComponentModel

Public Class CreateBitmapsForm

    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag keeps the one-time setup in
    ''' frmCreateBitmaps_Activated to the first activation only.
    ''' </summary>
    Private FirstActivate As Boolean = True

    'Handles Form Load event
    Private Sub frmCreateBitmaps_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Silent mode runs the catalog with no visible form; Activated hides the form again
        ' because it runs later.
        If InSilentMode Then Me.Visible = False
		
        ' Theme, tint and glass are read from stored user settings before any control is filled.
        GetThemeAndTint()
		
        'Use the log
        LogObj.LogProgress("in frmCreateBitmaps_Load", False)

        Try
            'Fill combo with bitmap sizes
            With optIncremental
                .Text = "Add New, or Updated, files from the selected folders to the Catalog database, " & vbCrLf & _
                        "while maintaining previously cataloged files."
            End With

            ' Each size item keeps its pixel dimensions in Tag as a Size, so code reading the
            ' selection should use Tag rather than parse Text. Every offered size has a 4:3 ratio.
            Dim oItem As New DevComponents.Editors.ComboItem
            With oItem
                .Text = "Pixels: 200 x 150"
                .Tag = New System.Drawing.Size(200, 150)
            End With
            cboBitmapSize.Items.Add(oItem)

            oItem = New DevComponents.Editors.ComboItem
            With oItem
                .Text = "Pixels: 180 x 135"
                .Tag = New System.Drawing.Size(180, 135)
            End With
            cboBitmapSize.Items.Add(oItem)

            oItem = New DevComponents.Editors.ComboItem
            With oItem
                .Text = "Pixels: 160 x 120"
                .Tag = New System.Drawing.Size(160, 120)
            End With
            cboBitmapSize.Items.Add(oItem)

            oItem = New DevComponents.Editors.ComboItem
            With oItem
                .Text = "Pixels: 140 x 105"
                .Tag = New System.Drawing.Size(140, 105)
            End With
            cboBitmapSize.Items.Add(oItem)

            ' Index 2 makes 160 x 120 the default size.
            cboBitmapSize.SelectedIndex = 2

            'Fill the background combo
            oItem = New DevComponents.Editors.ComboItem
            ' Background items hold an integer code in Tag, not a Color, so whatever reads the
            ' selection must interpret these codes.
            With oItem
                .Text = "Black"
                .Tag = 0
            End With
            cboBackgroundColor.Items.Add(oItem)

            oItem = New DevComponents.Editors.ComboItem
            With oItem
                .Text = "White"
                .Tag = 7
            End With
            cboBackgroundColor.Items.Add(oItem)

            oItem = New DevComponents.Editors.ComboItem
            With oItem
                .Text = "Inventor Gray"
                .Tag = 8
            End With
            cboBackgroundColor.Items.Add(oItem)
            cboBackgroundColor.SelectedIndex = 0
            LogObj.LogProgress("finished frmCreateBitmaps_Load", False)
            ' The timeout is shown in Timer1 ticks, the unit that Timer1_Tick counts in
            ' MinutesWaited.
            txtTimeOut.Text = FileTimeOut.ToString
        Catch ex As Exception
            LogObj.HandleError(True, ex, "frmCreateBitmaps_Load")
        End Try

    End Sub

    ''' <summary>
    ''' Builds a new menu holding the same four commands as ContextMenu1_Popup and shows it at the
    ''' cursor, converted to frmMain's client coordinates. Commands that need a selected row are
    ''' disabled when nothing is selected.
    ''' </summary>
    Private Sub ShowContextMenu()

        'Sub-routine to create context menu with GalriNex commands
        Dim cm As ContextMenu
        Dim ms As MenuItem
        Dim SelCount As Integer

        Try
            'Create new menu
            cm = New ContextMenu()

            SelCount = listView1.SelectedItems.Count

            cm.MenuItems.Clear()
            ' ms is reused for each added item so the enabled and checked state can be set right
            ' after adding.
            ms = cm.MenuItems.Add("Add Folder", New EventHandler(AddressOf AddFolderMenu_Clicked))

            ms = cm.MenuItems.Add("Include Sub-Folders", New EventHandler(AddressOf SubFoldersMenu_Clicked))
            If SelCount = 0 Then
                ms.Enabled = False
            Else
                ' The selected row's Tag indexes FolderItems, so the check mark mirrors that
                ' entry's IncludeSubFolders.
                ms.Checked = FolderItems(listView1.SelectedItems(0).Tag).IncludeSubFolders
            End If

            ms = cm.MenuItems.Add("Edit Folder", New EventHandler(AddressOf EditFolderMenu_Clicked))
            If SelCount = 0 Then
                ms.Enabled = False
            End If

            ms = cm.MenuItems.Add("Remove Folder", New EventHandler(AddressOf RemoveFolderMenu_Clicked))
            If SelCount = 0 Then
                ms.Enabled = False
            End If

            'Show context menu
            cm.Show(frmMain, frmMain.PointToClient(Cursor.Position))

        Catch ex As Exception
            LogObj.HandleError(True, ex, "ShowContextMenu")
        End Try

    End Sub

    Private Sub AddFolderMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        AddDirectoryToList()
    End Sub

    ''' <summary>
    ''' Flips IncludeSubFolders for the selected folder and keeps the second column in step with it,
    ''' showing "True" in blue and "False" in red. Nothing happens with no selection.
    ''' </summary>
    Private Sub SubFoldersMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)

        Try
            If listView1.SelectedItems.Count > 0 Then
                Dim iIndex As Integer = listView1.SelectedItems(0).Tag
                If FolderItems(iIndex).IncludeSubFolders Then
                    FolderItems(iIndex).IncludeSubFolders = False
                    listView1.SelectedItems(0).SubItems(1).Text = "False"
                    listView1.SelectedItems(0).SubItems(1).ForeColor = Color.Red
                Else
                    FolderItems(iIndex).IncludeSubFolders = True
                    listView1.SelectedItems(0).SubItems(1).Text = "True"
                    listView1.SelectedItems(0).SubItems(1).ForeColor = Color.Blue
                End If
            End If

        Catch ex As Exception
            LogObj.HandleError(True, ex, "SubFoldersMenu_Clicked")
        End Try

    End Sub

    Private Sub EditFolderMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        EditDirectoryItem()
    End Sub

    Private Sub RemoveFolderMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        RemoveDirectoryFromList()
    End Sub

    Private Sub GetThemeAndTint()
        Dim themeId As Integer

        'Use stored theme if available
        themeId = FLUser.ReadInt("Theme", -1)
        If themeId >= 0 Then
            StyleManager1.ManagerStyle = themeId
        Else
            StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Office2007Black
        End If
        'Theme tint
        Dim sTint As String = FLUser.ReadString("ThemeTint", "69,98,135")
        If sTint <> "" Then
            StyleManager1.ManagerColorTint = ColorFromRGBString(sTint)
        Else
            StyleManager1.ManagerColorTint = ColorFromRGBString(sTint)
        End If

        'Windows Glass
        UseWindowsGlassForForms = False
        ' Glass is turned on only when the stored value is exactly 1; any other value leaves it
        ' off.
        If FLUser.ReadInt("UseWindowsGlassForForms", 0) = 1 Then UseWindowsGlassForForms = True

        Me.EnableGlass = UseWindowsGlassForForms
    End Sub

    ''' <summary>
    ''' Splits the string on commas and needs exactly three parts, so "69,98,135" gives a color with
    ''' red 69, green 98 and blue 135. A wrong part count, a non-numeric part or a value outside 0
    ''' to 255 makes it return Nothing, which is an empty Color.
    ''' </summary>
    Private Function ColorFromRGBString(ByVal RGBString As String) As Color
        Try
            Dim args As String() = RGBString.Split(","c)
            If args.Length = 3 Then
                Return Color.FromArgb(CInt(args(0)), CInt(args(1)), CInt(args(2)))
            Else
                Return Nothing
            End If
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' wParam carries the index of the file a message refers to. Only a message whose index matches
    ''' gFileIndex runs BitmapCreated_CallBack, so a late message for an earlier file is logged and
    ''' ignored. Completed and failed messages both advance through the same callback.
    ''' </summary>
    Private Sub MsgFilter_MessageReceived(ByVal Message As Integer, ByVal wParam As Integer, ByVal lParam As Integer)

        Try
            Select Case Message
                Case MSG_TYPE.Task_IN_Completed
                    LogObj.LogProgress("    Finish Message Recieved for Index: " & wParam.ToString & _
                                       ", BMPHandle = " & bObj.BitmapHandle.ToString, False)
                    If gFileIndex <> wParam Then
                        LogObj.LogProgress("****** Index: " & wParam.ToString & " does not match gFileIndex: " & _
                                            gFileIndex.ToString, False)
                    Else
                        BitmapCreated_CallBack()
                    End If
                Case MSG_TYPE.Task_IN_Failed
                    LogObj.LogProgress("***** Failed Message Recieved for Index: " & wParam.ToString & _
                                       ", BMPHandle = " & bObj.BitmapHandle.ToString, False)
                    If gFileIndex <> wParam Then
                        LogObj.LogProgress("****** Index: " & wParam.ToString & " does not match gFileIndex: " & _
                                            gFileIndex.ToString, False)
                    Else
                        BitmapCreated_CallBack()
                    End If
                Case MSG_TYPE.Task_IN_Kill
                    LogObj.LogProgress("****** GalriNex posted a quit message", False)
                    ' A kill message only raises NeedToClose; the form is not closed here.
                    NeedToClose = True
            End Select

        Catch ex As Exception
            LogObj.HandleError(True, ex, "MsgFilter_MessageReceived")
        End Try

    End Sub

    Private Sub frmCreateBitmaps_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If Not FirstActivate Then Exit Sub
        Try
            LogObj.LogProgress("in frmCreateBitmaps_Activated", False)
            FirstActivate = False
            If InSilentMode Then Me.Visible = False

            ' Without a channel nothing can be cataloged, so silent mode aborts the whole process
            ' while interactive mode just closes the form.
            If Not OpenNewChannel() Then
                'Something went wrong
                LogObj.LogProgress("OpenWindow failed - closing form", False)
                If InSilentMode Then
                    AbortingProcess()
                Else
                    Me.Close()
                End If
                Exit Sub
            End If

            'Set up the preview ListView
            Dim iLeft As Integer = 10
            Dim iTop As Integer = 10
            ' The list fills the client width with 10 pixel margins and stops 10 pixels above
            ' btnAdd; a 600 pixel client width gives a width of 580.
            Dim iWidth As Integer = Me.ClientSize.Width - iLeft * 2
            Dim iHeight As Integer = btnAdd.Top - iTop - 10
            listView1.Bounds = New Rectangle(New System.Drawing.Point(iLeft, iTop), _
                                    New Size(iWidth, iHeight))

            ' Set out the property 
            listView1.View = View.Details
            listView1.LabelEdit = False
            listView1.AllowColumnReorder = False
            listView1.CheckBoxes = True
            listView1.FullRowSelect = True
            listView1.GridLines = True
            listView1.Sorting = SortOrder.Ascending
            listView1.MultiSelect = False
            listView1.ContextMenu = Me.ContextMenu1

            ' Add columns in listView1
            listView1.Columns.Add("Folder to Catalog", -2, HorizontalAlignment.Left)
            listView1.Columns.Add("Incl. Sub-folders", 100, HorizontalAlignment.Center)
            listView1.Columns.Add("Last Upd.", 75, HorizontalAlignment.Center)
            ' The first column takes whatever width the other two leave, minus 4 pixels; a list
            ' 580 wide gives 580 - 100 - 75 - 4 = 401.
            listView1.Columns(0).Width = listView1.Width - listView1.Columns(1).Width - listView1.Columns(2).Width - 4

            ' Change main form text
            Me.Text = "Catalog Folders for Preview"

            '  Add 'listView1' to the panel
            Me.PanelEx1.Controls.Add(Me.listView1)

            ' Handle the click on a columns 
            AddHandler listView1.ColumnClick, AddressOf ListView2_ColumnClick
            ' Add handlers to handle the ListView's events.
            AddHandler listView1.SelectedIndexChanged, AddressOf ListView2_SelectedIndexChanged
            AddHandler listView1.ItemCheck, AddressOf ListView2_ItemCheck
            ' Handle MouseDown event
            AddHandler listView1.MouseDown, AddressOf ListView2_MouseDown

            ' Silent mode skips the folder list and catalogs at once, passing True, the same value
            ' the Catalog Now button passes when frmMain.optIncremental is checked.
            If InSilentMode Then
                LogObj.LogProgress("before CatalogNow", False)
                CatalogNow(True)
            Else
                FillListWithPrevFolders()
            End If

            LogObj.LogProgress("finished frmCreateBitmaps_Activated", False)

        Catch ex As Exception
            LogObj.HandleError(True, ex, "frmCreateBitmaps_Activated")

        End Try

    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim lvs As ListView
        Try
            lvs = DirectCast(sender, ListView)
            ' Both buttons are disabled first and enabled again only when a row is selected, so
            ' they can never act on no folder.
            btnEdit.Enabled = False
            btnRemove.Enabled = False
            If (Not lvs.SelectedItems Is Nothing) AndAlso lvs.SelectedItems.Count > 0 Then
                btnEdit.Enabled = True
                btnRemove.Enabled = True
            End If

        Catch ex As Exception
            LogObj.HandleError(True, ex, "ListView2_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub ListView2_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)


    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        AddDirectoryToList()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        RemoveDirectoryFromList()
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so e.NewValue is used rather than the item's
    ''' Checked property. CBool treats Unchecked as False and both Checked and Indeterminate as
    ''' True.
    ''' </summary>
    Private Sub ListView2_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        Try
            Dim iIndex As Integer = DirectCast(sender, ListView).Items.Item(e.Index).Tag
            FolderItems(iIndex).Selected = CBool(e.NewValue)

        Catch ex As Exception
            LogObj.HandleError(True, ex, "ListView2_ItemCheck")
        End Try

    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEdit.Click
        EditDirectoryItem()
    End Sub

    Private Sub ListView2_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Handle generated Mouse message

    End Sub

    ''' <summary>
    ''' The menu is rebuilt every time it opens so its enabled and checked states match the current
    ''' selection.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenu1.Popup
        Dim ms As MenuItem, SelCount As Integer
        'Context menu popup

        Try
            SelCount = listView1.SelectedItems.Count

            With ContextMenu1
                .MenuItems.Clear()
                ms = .MenuItems.Add("Add Folder", New EventHandler(AddressOf AddFolderMenu_Clicked))

                ms = .MenuItems.Add("Include Sub-Folders", New EventHandler(AddressOf SubFoldersMenu_Clicked))
                If SelCount = 0 Then
                    ms.Enabled = False
                Else
                    ms.Checked = FolderItems(listView1.SelectedItems(0).Tag).IncludeSubFolders
                End If

                ms = .MenuItems.Add("Edit Folder", New EventHandler(AddressOf EditFolderMenu_Clicked))
                If SelCount = 0 Then
                    ms.Enabled = False
                End If

                ms = .MenuItems.Add("Remove Folder", New EventHandler(AddressOf RemoveFolderMenu_Clicked))
                If SelCount = 0 Then
                    ms.Enabled = False
                End If
            End With

        Catch ex As Exception
            LogObj.HandleError(True, ex, "ContextMenu1_Popup")
        End Try

    End Sub

    Private Sub ButtonX2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCatalogNow.Click
        '"Catalog Now" button

        Try
            ' An empty folder list starts nothing. Otherwise the buttons on frmMain, the option
            ' buttons and the list are disabled so the folder set cannot change during the run.
            If listView1.Items.Count > 0 Then
                'Disable main form's buttons
                frmMain.btnEdit.Enabled = False
                frmMain.btnAdd.Enabled = False
                frmMain.btnRemove.Enabled = False
                frmMain.btnCatalogNow.Enabled = False

                'Disable option buttons 
                optIncremental.Enabled = False
                optRebuildAll.Enabled = False
                listView1.Enabled = False

                ' Val returns 0 for text that is not a number, so the timeout is raised to a
                ' minimum of 1; typing "abc" gives 0, which becomes 1 and is written back to the
                ' box.
                FileTimeOut = Val(txtTimeOut.Text)
                If FileTimeOut < 1 Then
                    FileTimeOut = 1
                    txtTimeOut.Text = "1"
                End If

                ' In a full rebuild, each unchecked folder from index 1 to the upper bound is
                ' flagged Removed and its row is removed. Rows are matched by folder text, and
                ' Exit For stops after the first match so the loop never reads past the shortened
                ' list.
                If optRebuildAll.Checked Then
                    'Flag items that are not marked as selected
                    For i As Integer = 1 To UBound(FolderItems)
                        If Not FolderItems(i).Selected Then
                            FolderItems(i).Removed = True

                            'Remove the item from the listview
                            For k As Integer = 0 To (listView1.Items.Count - 1)
                                If listView1.Items.Item(k).SubItems(0).Text = FolderItems(i).Folder Then
                                    listView1.Items.RemoveAt(k)
                                    Exit For
                                End If
                            Next k
                        End If
                    Next i

                End If
                CatalogNow(frmMain.optIncremental.Checked)
            End If

        Catch ex As Exception
            LogObj.HandleError(True, ex, "ButtonX2_Click")
        End Try

    End Sub

    ''' <summary>
    ''' Each tick adds one to MinutesWaited. With FileTimeOut 3, the third tick resets the count,
    ''' stops the timer, sets GalriNexMayHaveCrashed and calls BitmapCreated_CallBack as though the
    ''' task had finished, so cataloging can go on without it.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick

        Try
            MinutesWaited += 1
            If MinutesWaited >= FileTimeOut Then
                MinutesWaited = 0
                Timer1.Enabled = False
                GalriNexMayHaveCrashed = True
                LogObj.LogProgress("********* Timer fired - Aborted thread *******", False)
                BitmapCreated_CallBack()
                Exit Sub
            End If

        Catch ex As Exception
            LogObj.HandleError(True, ex, "Timer1_Tick")
        End Try

    End Sub

    ''' <summary>
    ''' Saves the timeout under "CB_FileTimeOut", closes any open channels, frees the engine library
    ''' only if a handle was loaded, then aborts worker threads from index 1. If any step throws,
    ''' the error is logged and End stops the application.
    ''' </summary>
    Private Sub frmCreateBitmaps_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

        Try
			LogObj.LogProgress("Form_Closed - CatalogInProgress: " & CatalogInProgress, False)
	
			'Save the FileTimeOut value
			FLUser.WriteInt("CB_FileTimeOut", FileTimeOut)
			
            'Close any channels that are still open
            CloseDeadChannels()
			
            If StartGalriNex.FLEngineHndl <> IntPtr.Zero Then
                Declare_APIs.FreeLibrary(StartGalriNex.FLEngineHndl)
            End If
            For i As Integer = 1 To UBound(bThread)
                bThread(i).Abort()
            Next i

        Catch ex As Exception
            LogObj.HandleError(True, ex, "frmCreateBitmaps_Closed")
            End
        End Try

    End Sub

    ''' <summary>
    ''' While a catalog is running, this only sets NeedToClose; the form closes directly only when
    ''' nothing is in progress.
    ''' </summary>
    Private Sub ButtonX3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonX3.Click
        If CatalogInProgress Then
            NeedToClose = True
        Else
            Me.Close()
        End If
    End Sub

    Private Sub frmCreateBitmaps_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            LogObj.LogProgress("Form_Closing - CatalogInProgress: " & CatalogInProgress, False)
  
        Catch ex As Exception
            LogObj.HandleError(True, ex, "frmCreateBitmaps_Closing")
        End Try

    End Sub

    Private Sub tmrEnd_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrEnd.Tick

        ' The timer disables itself first, so it acts on one tick only.
        tmrEnd.Enabled = False

        LogObj.LogProgress("tmrEnd_Tick - WaitingForTask: " & WaitingForTask, False)

        'check to see if the user cancelled
        If WaitingForTask Then
            Me.Close()
        End If

    End Sub

    Private Sub frmCreateBitmaps_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        'Catch KeyUp event
        If e.KeyCode = Keys.D AndAlso (e.Alt And e.Control) Then
            If IsDebug Then
                'In debug mode - close debug mode
                MsgBoxA("Exiting Debug mode.", MsgBoxStyle.OkOnly)
                IsDebug = False
            Else
                'not in debug mode - open debug form
                MsgBoxA("Entering Debug mode.", MsgBoxStyle.OkOnly)
                IsDebug = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs CloseDeadChannels on each tick of tmrDeadChannel, the same cleanup the Closed handler
    ''' does once.
    ''' </summary>
    Private Sub tmrDeadChannel_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrDeadChannel.Tick
        LogObj.LogProgress("in tmrDeadChannel_Tick", False)
        CloseDeadChannels()
    End Sub

End Class
