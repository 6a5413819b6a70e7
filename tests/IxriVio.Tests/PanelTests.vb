Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' The main window's dock panels (Files, folder tree, file types, Last Viewed, Smart Groups, Preview,
''' Views, Layers, OverLook, Redline Entities, Symbols, link rollover), each started behind the
''' checks through Running and driven as the native panel and the user drive them; and the
''' right-click choices kept in the user settings.
''' </summary>
Public Class PanelTests
    ''' <summary>
    ''' Reaches public and private, instance and shared members, so the helpers below can read
    ''' fields and call handlers that the panels keep private.
    ''' </summary>
    Private Const Any As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    Private Shared Function Field(Of T)(obj As Object, name As String) As T
        ' A WithEvents field is kept as "_" & name.
        Dim f As FieldInfo = If(obj.GetType().GetField(name, Any), obj.GetType().GetField("_" & name, Any))
        ' If neither name exists, f is Nothing and the call fails here, so a misspelt field name
        ' fails the test at this point.
        Return CType(f.GetValue(obj), T)
    End Function

    Private Shared Function Run(obj As Object, name As String, ParamArray args As Object()) As Object
        ' GetMethod looks the method up by name alone, so an overloaded name throws
        ' AmbiguousMatchException; a Sub invoked this way returns Nothing.
        Return obj.GetType().GetMethod(name, Any).Invoke(obj, args)
    End Function

    ''' <summary>What fltools' files panel sends its host: an event code and its data.</summary>
    Private Shared Function PanelEvent(code As FL_PANEL_EVENTS, Optional lParam As IntPtr = Nothing) As Integer
        ' Passes the panel instance read from mFilesPanelInstance, the event code as an IntPtr and
        ' the optional data pointer to the private FilesPanelEvent, and returns its result as an
        ' Integer.
        Return CInt(Run(DirPanel, "FilesPanelEvent", Field(Of IntPtr)(DirPanel, "mFilesPanelInstance"), New IntPtr(code), lParam))
    End Function

    ''' <summary>A click on a menu item or tool, as its view gives it.</summary>
    Private Shared Sub Click(item As BaseItem)
        ' DoClick is not public, so it is invoked through reflection; the item's own click
        ' handling runs as if the user had clicked it.
        GetType(BaseItem).GetMethod("DoClick", Any).Invoke(item, Nothing)
    End Sub

    ''' <summary>Runs act on the first open form of type T that shows up while the caller's dialog runs.</summary>
    Private Shared Function OnDialog(Of T As Form)(act As Action(Of T), Optional ready As Func(Of T, Boolean) = Nothing) As Timer
        ' A tick every 100 ms, and up to 80 ticks, gives a dialog about eight seconds to appear.
        ' Ticks arrive while the caller's modal dialog pumps messages.
        Dim timer As New Timer With {.Interval = 100}
        Dim ticks As Integer = 0
        AddHandler timer.Tick, Sub()
                                   ticks += 1
                                   ' ready filters out visible forms that are not the expected one
                                   ' yet, such as a form with the wrong title, or a form that must
                                   ' first see an activation.
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (ready Is Nothing OrElse ready(x)))
                                   If f IsNot Nothing Then
                                       ' The timer stops before act runs, because act may open a
                                       ' nested modal dialog whose message loop would otherwise
                                       ' run this tick again on the same form.
                                       timer.Stop()
                                       act(f)
                                   ElseIf ticks > 80 Then
                                       ' Never a hang: a dialog the act could not reach is closed.
                                       timer.Stop()
                                       ' ToArray takes a copy first, because closing a form
                                       ' removes it from OpenForms while the loop is still
                                       ' running.
                                       For Each d In Application.OpenForms.OfType(Of T)().Where(Function(x) x.Modal).ToArray()
                                           d.Close()
                                       Next
                                   End If
                               End Sub
        timer.Start()
        ' The caller wraps the returned timer in Using, so it is stopped and disposed once the
        ' dialog has returned, even if no matching form ever appeared.
        Return timer
    End Function

    ''' <summary>The window manager's activation, which a display without one never gives a dialog.</summary>
    Private Shared Function RaiseActivated(f As Form) As Boolean
        ' Returning True lets this method serve as OnDialog's ready predicate, so activation is
        ' raised once on the matched form just before act reads the form's fields.
        Run(f, "OnActivated", EventArgs.Empty)
        Return True
    End Function

    ''' <summary>Running.Start, with the panels a new process starts without (Running leaves module state as it was).</summary>
    Private Shared Function Start(Optional commandLine As String = "", Optional settings As String() = Nothing) As MainForm
        ' These module-level panel objects would otherwise still belong to the previous test's
        ' window, so they are cleared and the next ShowTab builds them again for the new MainForm.
        DirPanel = Nothing : LastViewedObj = Nothing : GroupsObj = Nothing : PreviewObj = Nothing : ThumbNailObj = Nothing
        LayerObj = Nothing : LayoutViewsObj = Nothing : OverLookObj = Nothing : LinkRollOverObj = Nothing
        SymbolObj = Nothing : RedlineEntitiesObj = Nothing
        Return Running.Start(commandLine, settings)
    End Function

    ''' <summary>A folder under Running.Folder holding the named files (DXF drawings or text); answers it with its separator.</summary>
    Private Shared Function MakeFolder(name As String, ParamArray files As String()) As String
        ' The folder is made under Running.Folder, so it shares the lifetime Running gives that
        ' folder.
        Dim dir As String = Path.Combine(Running.Folder, name)
        Directory.CreateDirectory(dir)
        For Each f In files
            If f.EndsWith(".dxf") Then
                ' Running.WriteDxf writes the drawing into Running.Folder, so it is copied into
                ' the new folder and the original is deleted, leaving each named file in one place
                ' only.
                File.Copy(Running.WriteDxf(f), Path.Combine(dir, f), True)
                File.Delete(Path.Combine(Running.Folder, f))
            Else
                ' Text files hold their own name as content, which is enough for listing and
                ' filtering.
                File.WriteAllText(Path.Combine(dir, f), f)
            End If
        Next
        ' The trailing "/" matches the form in which DirPanel reports its path, so tests can
        ' compare dir & "b.dxf" with DirPanel.FullPath directly.
        Return dir & "/"
    End Function

    Private Shared Function Listed() As String()
        Dim files(0) As String
        ' The one-slot array is handed to the panel to fill. The names the tests compare start at
        ' index 1, so Skip(1) drops slot 0.
        DirPanel.GetAllFilesInList(files)
        Return files.Skip(1).ToArray()
    End Function

    Private Shared Sub ShowTab(name As String)
        Dim item As DockContainerItem = frmMain.DotNetBarManager1.GetItem(name)
        Dim bar As Bar = frmMain.DotNetBarManager1.GetItemBar(item)
        ' Either branch shows the named panel: a tab that is already selected is shown again
        ' through DockTabShowNewTab, and any other tab is selected on its bar.
        If bar.SelectedDockContainerItem Is item Then DockTabShowNewTab(name) Else bar.SelectedDockContainerItem = item
    End Sub

    <Fact>
    Public Sub FilesTabListsTheFolderThroughTheFilterAndViewsTheSelection()
        Start()
        Try
            Dim dir As String = MakeFolder("files", "a.dxf", "b.dxf", "c.dxf", "d.dxf", "notes.txt")
            ShowTab("tbFiles")
            Assert.NotNull(DirPanel)
            Dim changedTo As String = Nothing
            AddHandler DirPanel.DirectoryChanged, Sub(p) changedTo = p
            ' Setting the path must raise DirectoryChanged with the same string, trailing "/"
            ' included.
            DirPanel.CurrentPath = dir
            Assert.Equal(dir, changedTo)
            ' The unfiltered list holds every file, sorted by name.
            Assert.Equal(New String() {"a.dxf", "b.dxf", "c.dxf", "d.dxf", "notes.txt"}, Listed())

            ' The file-type filter: drawings only.
            FFObj.ExtensionList = New String() {".dxf"}
            ' The filter takes effect only once the list is refreshed.
            DirPanel.RefreshFileList()
            Assert.Equal(New String() {"a.dxf", "b.dxf", "c.dxf", "d.dxf"}, Listed())

            ' A double click views the selected file.
            DirPanel.SelectedIndex = 1
            Assert.Equal(dir & "b.dxf", DirPanel.FullPath)
            PanelEvent(FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_DBLCLK)
            ' The double-click event must open the selected drawing; WaitForDrawing waits until
            ' b.dxf is the drawing on view.
            Assert.True(Running.WaitForDrawing(dir & "b.dxf"))

            ' Only the first three files of the list may be viewed.
            DirPanel.SelectedIndex = 3
            PanelEvent(FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_DBLCLK)
            Assert.Contains("Demo Limitation", Running.Messages)
            Assert.Equal(LCase(dir & "b.dxf"), gVars.CurrentFile)
            Assert.Equal("", Running.ErrorLog())
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub FilesTabMenusCopyPasteRenameDeleteMakeFoldersAndShowProperties()
        Start()
        Try
            Dim dir As String = MakeFolder("files", "a.dxf", "b.dxf")
            Dim subDir As String = MakeFolder(Path.Combine("files", "sub"))
            ShowTab("tbFiles")
            DirPanel.CurrentPath = dir
            DirPanel.SelectedIndex = 0

            ' The file menu (the panel asks for it at the end of a right-button drag).
            PanelEvent(FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_END_DRAG)
            Dim menu As ButtonItem = Field(Of ButtonItem)(DirPanel, "mFileContextMenu")
            ' And, not AndAlso, is used, so all three items are evaluated; the assertion fails if
            ' any of them is disabled.
            Assert.True(menu.SubItems("cmCopy").Enabled And menu.SubItems("cmRename").Enabled And menu.SubItems("cmProperties").Enabled)
            ' Nothing has been copied yet, so Paste must be disabled.
            Assert.False(menu.SubItems("cmPaste").Enabled)
            Assert.NotNull(menu.SubItems("ID_Print"))
            Assert.NotNull(menu.SubItems("ID_SendMail"))
            Click(menu.SubItems("cmCopy"))
            ' The copied list starts at index 1, so the single copied file is read from
            ' CopiedFiles(1).
            Assert.Equal(dir & "a.dxf", CopiedFiles(1))

            ' Paste into a folder, from the folder menu (lParam: the folder right-clicked).
            Dim folderText As IntPtr = Marshal.StringToHGlobalUni(subDir)
            Try
                PanelEvent(FL_PANEL_EVENTS.FILE_TAB_EVENT_FOLDER_RT_BUTTON, folderText)
            Finally
                Marshal.FreeHGlobal(folderText)
            End Try
            Dim folderMenu As ButtonItem = Field(Of ButtonItem)(DirPanel, "mFolderContextMenu")
            Assert.True(folderMenu.SubItems("cmPasteInFolder").Enabled)
            Click(folderMenu.SubItems("cmPasteInFolder"))
            ' Pasting must copy a.dxf into sub, taking the file name from the copied path.
            Assert.True(File.Exists(subDir & "a.dxf"))

            ' New folder, through FileDialog.
            Using OnDialog(Of FileDialog)(Sub(f)
                                               f.txtNew.Text = "plans"
                                               f.btnOK.PerformClick()
                                           End Sub)
                ' The menu click opens the modal FileDialog; the timer started by OnDialog fills
                ' in the name and presses OK while that dialog runs.
                Click(folderMenu.SubItems("cmNewFolder"))
            End Using
            Assert.True(Directory.Exists(subDir & "plans"))

            ' Properties of the selected file.
            Dim size As String = Nothing, readOnlyShown As Boolean = True
            Using OnDialog(Of FilePropertiesForm)(Sub(f)
                                                       size = f.lblSize.Text
                                                       readOnlyShown = f.chkReadOnly.Checked
                                                       f.ButtonX2.PerformClick()
                                                   End Sub, AddressOf RaiseActivated)
                ' RaiseActivated as the ready predicate makes act wait until the properties form
                ' has been activated, and only then read its size and read-only fields.
                Click(menu.SubItems("cmProperties"))
            End Using
            ' The size label must show the byte length as a plain number.
            Assert.Equal(New FileInfo(dir & "a.dxf").Length.ToString, size)
            Assert.False(readOnlyShown)

            ' Rename b.dxf, then delete it (the confirmation answered Yes).
            DirPanel.SelectedIndex = 1
            Using OnDialog(Of FileDialog)(Sub(f)
                                               f.txtNew.Text = "c.dxf"
                                               f.btnOK.PerformClick()
                                           End Sub)
                Click(menu.SubItems("cmRename"))
            End Using
            Assert.Equal(New String() {"a.dxf", "c.dxf"}, Listed())
            DirPanel.SelectedIndex = 1
            ' Running.Answer supplies the reply to the delete confirmation, so no box waits for a
            ' user.
            Running.Answer = DialogResult.Yes
            Click(menu.SubItems("cmDelete"))
            Assert.Equal(New String() {"a.dxf"}, Listed())
            ' Deleting must remove the file from the disk as well as from the list.
            Assert.False(File.Exists(dir & "c.dxf"))
            Assert.Equal("", Running.ErrorLog())
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub FileTypesDialogsChooseTheTypesAndMaskAndEditTheUserTypes()
        Start()
        Try
            Dim dir As String = MakeFolder("types", "a.dxf", "b.dxf", "a.txt")
            ' The types listed are those whose import library stands in the program folder, here a
            ' folder of the test's own; appsetup.inf there holds only the standard types.
            gVars.AppPath = Running.Folder
            ' An empty file is enough for this check: only its presence under the import library's
            ' name matters.
            File.WriteAllText(Path.Combine(Running.Folder, "dwgin.dll"), "")
            File.WriteAllText(Path.Combine(Running.Folder, "appsetup.inf"), String.Join(vbCrLf,
                "[filters]", "1,AutoCAD Drawing,0,0,0,""AutoCAD Drawing,dwgin,.dwg""", "2,Text,0,0,0,""Text File,txtin,.txt""", "[other]", ""))
            ' The user's own list starts with one entry, stored as import1.
            FLUser.WriteString("import1", "Drawing Exchange,dxfin,.dxf")
            ShowTab("tbFiles")
            DirPanel.CurrentPath = dir

            ' Edit File Types: add the standard AutoCAD type and save the user's list.
            Dim managerTypes As String() = Nothing
            ' This outer timer waits for the manager form, which the inner act opens by clicking
            ' btnEditFileTypes. Index 0 is the AutoCAD type, and Save stores it with the user's
            ' types.
            Using OnDialog(Of FileTypesManagerForm)(Sub(f)
                                                         managerTypes = f.cboStdFileType.Items.Cast(Of FilterItem)().Select(Function(i) i.DisplayInINI).ToArray()
                                                         f.cboStdFileType.SelectedIndex = 0
                                                         f.btnAddStd.PerformClick()
                                                         f.btnSave.PerformClick()
                                                     End Sub)
                ' The file types list: .dxf and the new .dwg, a name mask, OK.
                Dim listed As String() = Nothing
                ' The inner timer handles the file types list that the NEED_FILETYPES event opens.
                ' Its act reads the extensions only after the manager has closed, so the new .dwg
                ' is already in the list.
                Using OnDialog(Of FileTypesForm)(Sub(f)
                                                     f.btnEditFileTypes.PerformClick()
                                                     listed = f.lstFileTypes.Items.Cast(Of FileTypesItem)().Select(Function(i) i.Ext).ToArray()
                                                     f.lstFileTypes.ClearSelected()
                                                     f.lstFileTypes.SetSelected(Array.IndexOf(listed, ".dxf"), True)
                                                     f.txtFileMask.Text = "a*"
                                                     f.btnOK.PerformClick()
                                                 End Sub, AddressOf RaiseActivated)
                    ' The event must return 1 once the list has been closed with OK.
                    Assert.Equal(1, PanelEvent(FL_PANEL_EVENTS.FILE_TAB_EVENT_NEED_FILETYPES))
                End Using
                ' ".*" comes first; .dxf comes from import1 and .dwg from the type just added,
                ' while the Text type is absent.
                Assert.Equal(New String() {".*", ".dxf", ".dwg"}, listed)
            End Using
            Assert.Equal(New String() {"AutoCAD Drawing", "Text File"}, managerTypes)
            ' The added type must be stored as import2, after the user's import1 entry.
            Assert.Equal("AutoCAD Drawing,dwgin,.dwg", FLUser.ReadString("import2", ""))
            ' Reading import3 with the default "x" must give "", not "x".
            Assert.Equal("", FLUser.ReadString("import3", "x"))
            Assert.Equal(New String() {".dxf"}, FFObj.ExtensionList)
            Assert.Equal("a*", FFObj.FilenameMask)
            ' Both the .dxf extension and the "a*" mask must apply: a.txt and b.dxf are left out.
            Assert.Equal(New String() {"a.dxf"}, Listed())
            Assert.False(gVars.ExtensionListIsActive)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub FileTypesManagerReadsTheProfessionalTypesOfASetupFileWithoutFilters()
        Start()
        Try
            gVars.AppPath = Running.Folder
            ' This setup file has only a [filters.professional] section, and its entry puts the
            ' extension second.
            File.WriteAllText(Path.Combine(Running.Folder, "appsetup.inf"), String.Join(vbCrLf,
                "[filters.professional]", "1,Plot File,0,0,0,""Plot File,.plt,pltin""", "[other]", ""))
            FLUser.WriteString("import1", "Drawing Exchange,dxfin,.dxf")
            Dim standard As String() = Nothing, current As Integer
            ' The form is shown directly rather than through a panel event. The timer reads both
            ' lists and cancels, so ShowDialog returns.
            Using f As New FileTypesManagerForm
                Using OnDialog(Of FileTypesManagerForm)(Sub(x)
                                                             standard = x.cboStdFileType.Items.Cast(Of FilterItem)().Select(Function(i) i.Ext).ToArray()
                                                             current = x.ListBox1.Items.Count
                                                             x.btnCancel.PerformClick()
                                                         End Sub)
                    f.ShowDialog()
                End Using
            End Using
            ' The standard list must read the extension from the professional section even though
            ' no [filters] section exists.
            Assert.Equal(New String() {".plt"}, standard)
            ' The user's single import1 entry is the only current type.
            Assert.Equal(1, current)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub FileTypeFilterMasksPickTheFilesListed()
        Start()
        Try
            ' Upper-case and lower-case extensions and a file with no extension test how masks and
            ' extensions match.
            Dim dir As String = MakeFolder("masks", "plan.DXF", "part.dxf", "note.txt", "readme")
            ShowTab("tbFiles")
            DirPanel.CurrentPath = dir
            ' Extensions match without case; a name mask without a dot matches the name alone.
            FFObj.ExtensionList = New String() {".dxf", ".txt"}
            FFObj.FilenameMask = "p*"
            DirPanel.RefreshFileList()
            ' "p*" matches the names only; note.txt passes the extension test but fails the mask.
            Assert.Equal(New String() {"part.dxf", "plan.DXF"}, Listed())
            ' ".*" with no mask lists every file; the list reads back without its trailing "|".
            FFObj.ExtensionList = New String() {".*", ""}
            FFObj.FilenameMask = ""
            DirPanel.RefreshFileList()
            ' With ".*" and no mask, the file without an extension is counted as well, four files
            ' in all.
            Assert.Equal(4, DirPanel.FileCount)
            Assert.Equal(New String() {".*"}, FFObj.ExtensionList)
            ' A viewed file's extension joins the list once, however it is written.
            FFObj.ExtensionList = New String() {".txt"}
            ' An extension given without a dot is stored with one, and it keeps the case it was
            ' given.
            Assert.True(FFObj.AddViewedExtToList("DXF"))
            ' A repeat in another case and an empty extension both return False and add nothing.
            Assert.False(FFObj.AddViewedExtToList(".dxf"))
            Assert.False(FFObj.AddViewedExtToList(""))
            Assert.Equal(New String() {".txt", ".DXF"}, FFObj.ExtensionList)
            DirPanel.RefreshFileList()
            ' The added ".DXF" lets both drawings through again.
            Assert.Equal(New String() {"note.txt", "part.dxf", "plan.DXF"}, Listed())
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub LastViewedTabListsTheDrawingsViewedAndViewsOneAgain()
        Start()
        Try
            ' The stored list is cleared so only the two drawings opened here lead the list.
            FLUser.WriteString("LastViewedFiles", "")
            Dim a As String = Running.WriteDxf("first.dxf"), b As String = Running.WriteDxf("second.dxf")
            Assert.True(Running.OpenDrawing(a))
            Assert.True(Running.OpenDrawing(b))
            ShowTab("tbLastViewed")
            Assert.NotNull(LastViewedObj)
            ' FullPath is read late-bound on each item. Both sides are lower-cased because the
            ' stored path may differ in case from the written one.
            Dim listed = LastViewedObj.Items.Cast(Of Object)().Select(Function(i) LCase(CStr(CallByName(i, "FullPath", CallType.Get)))).ToArray()
            ' Newest first: b was opened last. Take(2) ignores anything listed after these two.
            Assert.Equal(New String() {LCase(b), LCase(a)}, listed.Take(2).ToArray())
            LastViewedObj.SelectedIndex = 1
            ' The private ViewSelectedFiles opens the item at index 1, which is a.
            Run(LastViewedObj, "ViewSelectedFiles")
            Assert.True(Running.WaitForDrawing(a))
        Finally
            Running.Finish()
        End Try
    End Sub

    Private Shared Function GroupFile(name As String) As String()
        ' Reads the group file that the tests place in Running.Folder/groups, the folder
        ' MakeFolder("groups") creates.
        Return File.ReadAllLines(Path.Combine(Running.Folder, "groups", name & ".flg"))
    End Function

    <Fact>
    Public Sub SmartGroupsAreMadeFilledFromTheFilesTabViewedAndEmptied()
        Start()
        Try
            Dim dir As String = MakeFolder("g", "a.dxf", "b.dxf")
            Dim groups As String = MakeFolder("groups")
            ShowTab("tbGroups")
            ' The trailing "/" from MakeFolder is part of the path the group files are written
            ' under.
            GroupsObj.GroupsDir = groups
            ' New group: its name asked for in a small form.
            Using OnDialog(Of Office2007Form)(Sub(f)
                                                  f.Controls.OfType(Of TextBox)().Single().Text = "Site"
                                                  f.Controls.OfType(Of ButtonX)().First(Function(b) b.Text = "OK").PerformClick()
                                              End Sub, Function(f) f.Text = "New Group")
                ' Empty arguments make CreateAGroup ask for the name through the prompt above.
                Assert.True(GroupsObj.CreateAGroup("", ""))
            End Using
            ' A new group's file holds only its name line.
            Assert.Equal(New String() {"Site"}, GroupFile("Site"))

            ' Add to Group from the Files tab's menu: the group picked in GroupsForm.
            ShowTab("tbFiles")
            DirPanel.CurrentPath = dir
            DirPanel.SelectedIndexes = New Integer() {0, 1}
            PanelEvent(FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_END_DRAG)
            Dim menu As ButtonItem = Field(Of ButtonItem)(DirPanel, "mFileContextMenu")
            Assert.True(menu.SubItems("cmAddToGroup").Enabled)
            Using OnDialog(Of GroupsForm)(Sub(f)
                                              f.ListView1.Items(0).Selected = True
                                              f.btnOK.PerformClick()
                                          End Sub)
                Click(menu.SubItems("cmAddToGroup"))
            End Using
            ' Both selected files are appended to the group file as full paths, after the name
            ' line.
            Assert.Equal(New String() {"Site", dir & "a.dxf", dir & "b.dxf"}, GroupFile("Site"))
            ' Both modal dialogs must have closed without leaving the main window disabled.
            Assert.True(frmMain.Enabled)     ' both dialogs gave the main window back

            ' The group's files listed, one viewed, one removed.
            ShowTab("tbGroups")
            Dim files As ListBox = Field(Of ListBox)(GroupsObj, "mFileList")
            Assert.Equal(2, GroupsObj.FileCount)
            GroupsObj.SelectedIndex = 1
            ' The handler is called directly, with the file list as sender, standing in for a
            ' double click on the selected index 1.
            Run(GroupsObj, "mFileList_DoubleClick", files, EventArgs.Empty)
            Assert.True(Running.WaitForDrawing(dir & "b.dxf"))
            Running.Answer = DialogResult.Yes
            ' With the confirmation answered Yes, the selected b.dxf line is removed from the file
            ' and from the list.
            Run(GroupsObj, "DeleteFileMenu_Clicked", Nothing, EventArgs.Empty)
            Assert.Equal(New String() {"Site", dir & "a.dxf"}, GroupFile("Site"))
            Assert.Equal(1, GroupsObj.FileCount)
            Assert.Equal("", Running.ErrorLog())
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub GroupFilesAreReadWithoutBlankLinesAndAddedToWithoutRepeats()
        Start()
        Try
            Dim groups As String = MakeFolder("groups")
            ' A name line, two paths and a blank line between them.
            File.WriteAllText(groups & "one.flg", "Plans" & vbLf & "/x/a.dxf" & vbLf & vbLf & "/x/b.dxf" & vbLf)
            ' An empty file has no name line, so it must not appear as a group.
            File.WriteAllText(groups & "empty.flg", "")
            ShowTab("tbGroups")
            GroupsObj.GroupsDir = groups
            Dim list As ListView = Field(Of ListView)(GroupsObj, "mGroupsList")
            ' A file with no name line is no group.
            Assert.Equal(New String() {"Plans"}, list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
            ' The blank line is not counted as a file.
            Assert.Equal(2, GroupsObj.FileCount)
            ' The group is named in lower case, and the list holds an empty name and a differently
            ' cased repeat of a.dxf.
            Run(GroupsObj, "AddTheseFilesToThisGroup", New String() {"", "/X/A.dxf", "/x/c.dxf"}, "plans", True)
            ' Only c.dxf is appended: the empty name and the case-only repeat are skipped, and the
            ' existing lines, blank line included, stay as they were.
            Assert.Equal(New String() {"Plans", "/x/a.dxf", "", "/x/b.dxf", "/x/c.dxf"}, File.ReadAllLines(groups & "one.flg"))
            Assert.Equal(3, GroupsObj.FileCount)
        Finally
            Running.Finish()
        End Try
    End Sub

    ''' <summary>A catalogue as the catalogue program leaves it: the folder and a thumbnail per drawing.</summary>
    Private Shared Sub Catalog(folderKey As String, ParamArray names As String())
        ' The catalogue lives under the settings folder; the database is created only on the first
        ' call and opened for writing on every call.
        Dim db As String = gVars.AppSettingsFolder & "Preview\"
        Directory.CreateDirectory(db)
        Dim pics As New PictureDBLibrary.PictureClass
        If Not File.Exists(db & "norvevia.dbf") Then Assert.True(pics.CreatePictureDatabase(db, "norvevia"))
        Assert.True(pics.OpenPictureDatabase(db, "norvevia", PictureDBLibrary.PictureClass.Access.ReadWrite))
        Try
            ' The folder record is keyed by folderKey exactly as passed; callers pass it in the
            ' form PreviewObj reports as CurrentFolder.
            Dim info As New PictureDBLibrary.PictureClass.FolderInfo With {.Folder = folderKey, .BitmapSize = New Size(150, 112), .BitmapColor = 7, .DateUpdated = Today.ToShortDateString}
            Assert.True(pics.AddFolderRecord(info))
            For Each name In names
                ' Each thumbnail is a blank 150x112 PNG; the tests check only its size, its name
                ' and whether it shows.
                Using bmp As New Bitmap(150, 112), ms As New MemoryStream
                    bmp.Save(ms, Imaging.ImageFormat.Png)
                    Dim pic As New PictureDBLibrary.PictureClass.PictureInfo With {.FileName = name, .Path = LCase(Path.GetDirectoryName(folderKey & name)),
                        .FileDate = File.GetLastWriteTime(folderKey & name).ToShortDateString, .BitmapType = "PNG", .BitmapSize = New Size(150, 112), .BitmapColor = 7}
                    Assert.True(pics.AddPictureRecord(pic, ms.ToArray()))
                End Using
            Next
        Finally
            ' The database is closed in Finally, so a failed assertion still leaves it closed for
            ' the viewer to open.
            pics.CloseDatabase()
        End Try
    End Sub

    <Fact>
    Public Sub PreviewTabAsksForACatalogueFollowsItsProgressAndShowsTheThumbnails()
        Start()
        Try
            Dim dir As String = MakeFolder("prev", "a.dxf", "b.dxf")
            ShowTab("tbFiles")
            DirPanel.CurrentPath = dir
            ShowTab("tbPreview")
            Assert.NotNull(PreviewObj)
            ' No catalogue exists yet, so the header shows the missing-database text.
            Assert.Equal("The catalog database does not exist!", Field(Of Label)(PreviewObj, "mlblCatalogHeader").Text)

            ' Catalog This Folder: a task for the folder, and the catalogue program started for it from
            ' beside the viewer; with no licence record here it stops at its check.
            ExePath.PointAt(Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "bin", "fl15.exe")))
            Try
                Field(Of ButtonX)(PreviewObj, "mbtnCatalogFolder").PerformClick()
            Finally
                ExePath.Restore(Environment.GetCommandLineArgs())
            End Try
            Assert.Empty(Running.Messages)
            ' The licence error the catalogue program logs shows that it was started for this
            ' task.
            Assert.True(Running.WaitFor(Function() Directory.GetFiles(Running.Folder, "NorveVia_Error.log", SearchOption.AllDirectories).Any(Function(f) File.ReadAllText(f).Contains("not a proper installation"))))
            Dim key As String = LCase(dir) & "\"
            Assert.Equal(key, PreviewObj.CatalogTaskFolder(1))
            Assert.Equal(key, PreviewObj.CurrentFolder)

            ' What the catalogue program posts to the message window: its window, progress, done.
            PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.Bitmap_Task_Handle, New IntPtr(1), New IntPtr(&H4321))
            PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.Bitmap_Task_Update, New IntPtr(1), New IntPtr(40))
            ' Posted messages are handled on a later pass of the message loop, so the test waits
            ' for the bar to reach 40.
            Assert.True(Running.WaitFor(Function() Field(Of Controls.ProgressBarX)(PreviewObj, "mProgressBar").Value = 40))
            Assert.Equal(New IntPtr(&H4321), PreviewObj.CatalogTaskWindowHandle(1))
            ' The catalogue is written before the completion message, so the thumbnails exist when
            ' the tab reads them.
            Catalog(key, "a.dxf", "b.dxf")
            PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.Bitmap_Task_Completed, New IntPtr(1), IntPtr.Zero)
            Dim pictures As PictureItem() = Nothing
            Assert.True(Running.WaitFor(Function()
                                            ' Only visible pictures count; the completed task must
                                            ' show exactly the two catalogued drawings.
                                            pictures = Field(Of PictureItem())(PreviewObj, "mPictureArray").Where(Function(p) p.Visible).ToArray()
                                            Return pictures.Length = 2
                                        End Function))
            Assert.Equal(New String() {key & "a.dxf", key & "b.dxf"}, pictures.Select(Function(p) p.FileName).ToArray())
            ' A completed task leaves its folder slot empty.
            Assert.Equal("", PreviewObj.CatalogTaskFolder(1))
            Assert.Equal("", Running.ErrorLog())
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub PreviewScrollRangeCountsRowsFromTheFirstAfterAResize()
        Start()
        Try
            ' Forty drawings fill more rows than the tab can show, so the scroll bar appears.
            Dim names As String() = Enumerable.Range(1, 40).Select(Function(i) "p" & i & ".dxf").ToArray()
            Dim dir As String = MakeFolder("many", names)
            Catalog(LCase(dir) & "\", names)
            ShowTab("tbFiles")
            DirPanel.CurrentPath = dir
            ShowTab("tbPreview")
            Dim bar As VScrollBar = Field(Of VScrollBar)(PreviewObj, "mScrollBar")
            Assert.True(Running.WaitFor(Function() bar.Visible))
            Dim rows As Integer() = {bar.Minimum, bar.Maximum}
            ' A resize must keep the scroll range as it was, starting at row 0.
            PreviewObj.Resize()
            Assert.Equal(0, rows(0))
            Assert.Equal(rows, {bar.Minimum, bar.Maximum})
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub PreviewWindowStepsThroughTheFilesTabWithF11AndF12()
        Start()
        Try
            Dim dir As String = MakeFolder("step", "a.dxf", "b.dxf", "c.dxf")
            ShowTab("tbFiles")
            DirPanel.CurrentPath = dir
            DirPanel.SelectedIndex = 0
            ' The private menu handler opens the preview window for the selected file, index 0.
            Run(DirPanel, "PreviewMenu_Clicked", Nothing, EventArgs.Empty)
            Assert.True(ThumbNailObj.IsVisible)
            Assert.True(Field(Of Boolean)(ThumbNailObj, "mIsRealBitmap"))
            Dim window As DummyForm = Field(Of DummyForm)(ThumbNailObj, "mPrevForm")
            Dim steps As New List(Of String)
            For Each key In {Keys.F12, Keys.F12, Keys.F12, Keys.F11}
                ' Keys reach the window through OnKeyDown, as a key press would; the file on view
                ' is recorded after each key.
                Run(window, "OnKeyDown", New KeyEventArgs(key))
                steps.Add(Path.GetFileName(ThumbNailObj.CurrentFile))
            Next
            ' F12 stops on the last file.
            Assert.Equal(New String() {"b.dxf", "c.dxf", "c.dxf", "b.dxf"}, steps.ToArray())
            ' Stepping also moves the Files tab's selection, to b.dxf after the last F11.
            Assert.Equal(dir & "b.dxf", DirPanel.FullPath)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub PreviewWindowScalesAThumbnailToFitANarrowTallWindow()
        Start()
        Try
            Dim dir As String = MakeFolder("fit", "a.dxf")
            ShowTab("tbFiles")
            DirPanel.CurrentPath = dir
            DirPanel.SelectedIndex = 0
            Run(DirPanel, "PreviewMenu_Clicked", Nothing, EventArgs.Empty)
            ' A 240x400 thumbnail in a box about 100x200 is 2.4 times too wide but only 2 times too tall.
            GetType(PreviewClass).GetField("mOriginalBitmap", Any).SetValue(ThumbNailObj, New Bitmap(240, 400))
            ' Changing the client size triggers the rescale.
            Field(Of DummyForm)(ThumbNailObj, "mPrevForm").ClientSize = New Size(100, 200)
            Dim box As PictureBox = Field(Of PictureBox)(ThumbNailObj, "mPictBox")
            ' Width is the limit, because 2.4 is more than 2: with a box 100 wide the image is 100
            ' by CInt(100*400/240) = 167.
            Assert.Equal(New Size(box.Width, CInt(box.Width * 400 / 240)), box.Image.Size)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub FolderTreeFollowsTheFilesTabAndTheFilesTabFollowsIt()
        Start()
        Try
            Dim one As String = MakeFolder("one", "a.dxf"), two As String = MakeFolder("two", "b.dxf"), empty As String = MakeFolder("empty")
            ShowTab("tbFiles")
            DirPanel.CurrentPath = one
            ShowTab("tbPreview")
            Dim tree As DirTreeClass = Field(Of DirTreeClass)(PreviewObj, "mDirTreeObj")
            ' The tree keeps its path in lower case with "\" added.
            Assert.Equal(LCase(one) & "\", tree.CurrentPath)
            Dim reported As Integer = 0
            ' Counts the tree's own reports, to tell a move made by the Preview tab from a folder
            ' picked in the tree.
            AddHandler tree.DirectoryChanged, Sub(sender) reported += 1
            ' The Preview tab moves the tree to the Files tab's folder without the tree reporting it,
            ' also when it is there already (shown again).
            DirPanel.CurrentPath = empty
            ShowTab("tbPreview")
            Assert.Equal(LCase(empty) & "\", tree.CurrentPath)
            Assert.Equal(0, reported)
            ' A folder picked in the tree (the tree reports it): the Files tab goes there.
            tree.CurrentPath = two
            Assert.Equal(1, reported)
            Assert.Equal(two, DirPanel.CurrentPath)
            Assert.Equal(New String() {"b.dxf"}, Listed())
            Assert.Equal(LCase(two) & "\", PreviewObj.CurrentFolder)
        Finally
            Running.Finish()
        End Try
    End Sub

    ''' <summary>A drawing with two layers (DOORS off), a named view and a paper-space layout.</summary>
    Private Shared Function WriteLayeredDxf() As String
        Dim file As String = Path.Combine(Running.Folder, "layered.dxf")
        ' DOORS has a negative colour, which in DXF marks a layer as off. The view NORTH is
        ' centred on (50,25) and is 20 high (code 40) and 30 wide (code 41).
        IO.File.WriteAllText(file, String.Join(vbLf, "0", "SECTION", "2", "TABLES",
            "0", "TABLE", "2", "LAYER", "0", "LAYER", "2", "WALLS", "70", "0", "62", "1", "0", "LAYER", "2", "DOORS", "70", "0", "62", "-3", "0", "ENDTAB",
            "0", "TABLE", "2", "VIEW", "0", "VIEW", "2", "NORTH", "10", "50", "20", "25", "40", "20", "41", "30", "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES", "0", "LINE", "8", "WALLS", "10", "0", "20", "0", "11", "100", "21", "50", "0", "ENDSEC",
            "0", "SECTION", "2", "OBJECTS", "0", "LAYOUT", "1", "Model", "0", "LAYOUT", "1", "Sheet1", "0", "ENDSEC", "0", "EOF") & vbLf)
        Return file
    End Function

    <Fact>
    Public Sub ViewsTabListsLayoutsAndViewsAndShowsThem()
        Start()
        Try
            Assert.True(Running.OpenDrawing(WriteLayeredDxf()))
            ShowTab("tbViews")
            Dim tree As TreeView = Field(Of TreeView)(LayoutViewsObj, "mViewsList")
            ' The top nodes are the layouts; views hang under Model.
            Assert.Equal(New String() {"Model", "Sheet1"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
            Dim north As TreeNode = tree.Nodes(0).Nodes(0)
            Assert.Equal("NORTH", north.Text)
            ' A left click on NORTH is passed straight to the private handler.
            Run(LayoutViewsObj, "mViewsList_NodeMouseClick", tree, New TreeNodeMouseClickEventArgs(north, MouseButtons.Left, 1, 0, 0))
            Dim x1, y1, x2, y2 As Double
            GetWindowCoords(gChannel, x1, y1, x2, y2)
            ' NORTH's centre and size give its window: x 50 ± 15 and y 25 ± 10, so 35, 15, 65, 35.
            Assert.Equal(New Double() {35, 15, 65, 35}, New Double() {x1, y1, x2, y2})
            ' A click on the Sheet1 node switches the drawing's current layout.
            Run(LayoutViewsObj, "mViewsList_NodeMouseClick", tree, New TreeNodeMouseClickEventArgs(tree.Nodes(1), MouseButtons.Left, 1, 0, 0))
            Dim layout As New Text.StringBuilder(256)
            GetCurrentLayoutName(gChannel, layout)
            Assert.Equal("Sheet1", layout.ToString)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ViewsTabIsOffInAWindowWithoutADrawingAndOnWithTheNextOne()
        Start()
        Try
            Assert.True(Running.OpenDrawing(WriteLayeredDxf()))
            ShowTab("tbViews")
            Dim tree As TreeView = Field(Of TreeView)(LayoutViewsObj, "mViewsList")
            ' A new window opens with no drawing, so the views tree must turn off.
            Running.ClickItem("ID_NewWindow")
            Assert.False(tree.Enabled)
            ' The next drawing's current layout has the same name as the first one's.
            Assert.True(Running.OpenDrawing(Running.WriteDxf("b.dxf")))
            Assert.True(tree.Enabled)
            Assert.Equal("Model", tree.SelectedNode?.Text)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub LayersTabShowsColourAndStateTogglesAndKeepsConfigurations()
        Start()
        Try
            Assert.True(Running.OpenDrawing(WriteLayeredDxf()))
            ShowTab("tbLayers")
            Dim list As ListBox = Field(Of ListBox)(LayerObj, "mLayerList")
            ' Sorted by name: DOORS (off, colour 3), WALLS (on, colour 1).
            Assert.Equal(New String() {"DOORS False 3", "WALLS True 1"}, list.Items.Cast(Of Object)().Select(Function(i) i.LayerName & " " & i.Checked & " " & i.Color).ToArray())
            list.SelectedIndices.Clear()
            list.SetSelected(1, True)
            Field(Of ButtonX)(LayerObj, "btnTurnOff").PerformClick()
            ' Turn Off only marks WALLS; Apply sends the change to the engine, which then reports
            ' WALLS not visible.
            Field(Of ButtonX)(LayerObj, "btnApply").PerformClick()
            Assert.Equal(0, GetLayerAttributes(gChannel, "WALLS", FLLayerAtt.LA_VISIBLE))

            ' Save As a layer configuration (its name asked for), then choose it.
            Using OnDialog(Of Form)(Sub(f)
                                        f.Controls.OfType(Of TextBox)().Single().Text = "Plain"
                                        f.AcceptButton.PerformClick()
                                    End Sub, Function(f) f.Controls.OfType(Of TextBox)().Count = 1 AndAlso f.AcceptButton IsNot Nothing)
                Field(Of ButtonX)(LayerObj, "btnSaveAs").PerformClick()
            End Using
            Dim configs As Controls.ComboBoxEx = Field(Of Controls.ComboBoxEx)(LayerObj, "cboLayerConfig")
            ' "None" comes first, then the configuration just saved.
            Assert.Equal(New String() {"None", "Plain"}, configs.Items.Cast(Of Object)().Select(Function(i) i.ToString).ToArray())
            ' Choosing the configuration makes it the engine's current layer configuration.
            configs.SelectedIndex = 1
            Dim flag As Integer, name As New Text.StringBuilder(256)
            GetFLConfig(gChannel, FLConfigItem.CI_LAYER_CONFIG_NAME, flag, name)
            Assert.Equal("Plain", name.ToString)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub OverLookFollowsTheCurrentDrawingWindow()
        Start()
        Try
            Assert.True(Running.OpenDrawing(Running.WriteDxf("a.dxf")))
            Dim first As Integer = gChannel
            ShowTab("tbOverLook")
            Assert.NotNull(OverLookObj)
            ' With the tab shown, status 45 of the first channel must read 1.
            Assert.Equal(1, GetFLStatus(first, 45))
            Assert.Equal(first, OverLookObj.FLChannel)
            ' NW_Force opens the second drawing in a new window with its own channel; OverLook
            ' must move to that channel.
            Assert.True(Running.OpenDrawing(Running.WriteDxf("b.dxf"), NEW_WINDOW.NW_Force))
            Assert.NotEqual(first, gChannel)
            Assert.Equal(gChannel, OverLookObj.FLChannel)
        Finally
            Running.Finish()
        End Try
    End Sub

    <Fact>
    Public Sub RedlineEntitiesAndSymbolsTabsFillForTheOpenDrawing()
        ' RedlineEditOn=1 is passed as a setting at start-up.
        Start(, {"RedlineEditOn=1"})
        Try
            Dim symbols As String = Path.Combine(Running.Folder, "symbols.dxf")
            File.WriteAllText(symbols, String.Join(vbLf, "0", "SECTION", "2", "BLOCKS", "0", "BLOCK", "2", "Valve", "70", "0", "0", "ENDBLK",
                "0", "BLOCK", "2", "Pump", "70", "0", "0", "ENDBLK", "0", "ENDSEC", "0", "EOF") & vbLf)
            Assert.True(Running.OpenDrawing(Running.WriteDxf("a.dxf")))
            ' The file written above becomes the redline symbol source for this window.
            SetFLConfig(gChannel, CFGTYPE.DEFAULT_REDLINE_SYMBOL, 1, symbols)
            SendFLCommand(gChannel, eFL_Cmd.RL_LINE, 0)   ' a redline line, as drawn
            ShowTab("tbRedlineEntities")
            Assert.NotNull(RedlineEntitiesObj)
            ' The list shows the entities under their layer's row; the control's table holds one row an entity.
            Dim entities As DataTable = Field(Of DataTable)(RedlineEntitiesObj, "EntDT")
            ' The entity table fills asynchronously, so the test waits for the drawn line's row.
            Assert.True(Running.WaitFor(Function() entities.Rows.Count = 1))
            ShowTab("tbSymbols")
            Assert.NotNull(SymbolObj)
            SymbolObj.RefreshSymbols(True)
            ' ListView1 is read through its property, not a field.
            Dim symbolList = CType(SymbolObj.GetType().GetProperty("ListView1", Any).GetValue(SymbolObj), ListView)
            ' The symbols from the file's BLOCKS section are listed sorted by name.
            Assert.Equal(New String() {"Pump", "Valve"}, symbolList.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())

            ' A double click with nothing selected inserts the symbol; a click in redline selection
            ' mode writes it into the selected entities and leaves that mode.
            Dim mouse = Sub(method As String, name As String)
                            ' Each click lands at the centre of the named item's bounds, using
                            ' integer halves of its width and height.
                            Dim r As Rectangle = symbolList.Items(name).Bounds
                            symbolList.GetType().GetMethod(method, Any).Invoke(symbolList, {New MouseEventArgs(MouseButtons.Left, 1, r.Left + r.Width \ 2, r.Top + r.Height \ 2, 0)})
                        End Sub
            mouse("OnMouseDoubleClick", "Valve")
            ' Inserting Valve adds a second entity row, which carries the symbol name and a
            ' handle.
            Assert.True(Running.WaitFor(Function() entities.Rows.Count = 2))
            Assert.Equal("Valve", entities.Rows(1)("SymbolName"))
            Dim tag As String = CStr(entities.Rows(1)("Handle")), symbol As New System.Text.StringBuilder(256)
            SelectRedlineEntitiesByTag(gChannel, tag, 1)
            ' The entity is selected by its handle, then the command enters the mode in which a
            ' symbol click edits it.
            SendFLCommand(gChannel, eFL_Cmd.RL_EDIT_PIC, 0)
            mouse("OnMouseClick", "Pump")
            ' Property 22 of the entity must now read the symbol clicked, Pump.
            GetRedEntityProperties(gChannel, tag, 22, symbol)
            Assert.Equal("Pump", symbol.ToString)
            ' Status 89 reads 0 once the click has ended the mode.
            Assert.Equal(0, GetFLStatus(gChannel, 89))

        Finally
            Running.Finish()
        End Try
    End Sub

    Private Function Paths(items As IEnumerable) As String()
        ' Reads FullPath late-bound and keeps its case, unlike the lower-casing used in the panel
        ' test.
        Return items.Cast(Of Object)().Select(Function(i) CStr(CallByName(i, "FullPath", CallType.Get))).ToArray()
    End Function

    <Fact>
    Public Sub LastViewedListsNewestFirstWithoutRepeatsAndKeepsThem()
        ' Home creates the settings store and the program title without starting a window.
        Ground.Home()
        FLUser.WriteString("LastViewedFiles", "")
        Dim lastViewed As New LastViewedClass(New PanelDockContainer)
        lastViewed.AddFile("/dwg/a.dxf")
        lastViewed.AddFile("/dwg/b.dxf")
        ' The third add names a.dxf in other case: it replaces the earlier entry, goes first and
        ' keeps the new spelling.
        lastViewed.AddFile("/DWG/A.dxf")
        Assert.Equal(New String() {"/DWG/A.dxf", "/dwg/b.dxf"}, Paths(lastViewed.Items))

        ' A fresh instance reads the same list back from the settings.
        Dim again As New LastViewedClass(New PanelDockContainer)
        Assert.Equal(New String() {"/DWG/A.dxf", "/dwg/b.dxf"}, Paths(again.Items))
        again.SelectedIndex = 1
        Assert.Equal("/dwg/b.dxf", again.SelectedItems(0).FullPath)
        ' An index past the end leaves the selection where it was.
        again.SelectedIndex = 5
        Assert.Equal(1, again.SelectedIndex)
    End Sub

    <Fact>
    Public Sub RightClickChoicesAreSavedAndReadBack()
        Ground.Home()
        FLUser.WriteString("RightClickMenu", "")
        Dim rightClick As New RightClickAction
        ' With the stored choice cleared, the current tools are the defaults.
        Assert.Equal(rightClick.DefaultToolsCollection, rightClick.CurrentTools)

        ' As the options screen sets them: one command, picked from the list of all of them.
        Dim items = rightClick.AllToolsCollection.Where(Function(i) i > 0).Select(Function(i) New FLContextMenuItem(i)).ToList()
        ' Distinct display names make the lookup by name below unambiguous.
        Assert.Equal(items.Count, items.Select(Function(i) i.DisplayStr).Distinct().Count())
        rightClick.Action = RightClickAction.ACTION_TYPE.ExecuteCommand
        rightClick.SingleCommand = items(2).Command
        rightClick.CurrentTools = New Integer() {0, 2, 5}
        ' Save writes the action, the single command and the tool list to the settings that a new
        ' instance reads.
        rightClick.Save()

        Dim back As New RightClickAction
        Assert.Equal(RightClickAction.ACTION_TYPE.ExecuteCommand, back.Action)
        Assert.Equal(items(2).Command, back.SingleCommand)
        Assert.Equal(New Integer() {0, 2, 5}, back.CurrentTools)
        ' The third listed command must be Zoom Out.
        Assert.Equal("Zoom Out", items.First(Function(i) i.Command = back.SingleCommand).DisplayStr)
    End Sub

    ''' <summary>
    ''' A Declare with no Ansi or Unicode modifier passes DataString as an ANSI string.
    ''' </summary>
    Private Declare Function SetLinkData Lib "flengine.dll" (ByVal Channel As Integer, ByVal LinkHandle As Integer, ByVal DataType As Integer, ByVal DataString As String) As Integer

    <Fact>
    Public Sub LinkRollOverShowsTheLinkedDrawingsThumbnailAndHidesItOnRollOff()
        ' Link_DisplayOnRollover=1 is passed as a setting at start-up.
        Start(, {"Link_DisplayOnRollover=1"})
        Try
            Dim dir As String = MakeFolder("roll", "b.dxf")
            Dim key As String = LCase(dir) & "\"
            ' The linked drawing is catalogued so that a thumbnail exists to show.
            Catalog(key, "b.dxf")
            Assert.True(Running.OpenDrawing(Running.WriteDxf("a.dxf")))
            ' A link drawn on the drawing, pointing at the catalogued one.
            Assert.Equal(1, SendFLCommand(gChannel, eFL_Cmd.LL_BOX))
            ' The link just drawn is given the catalogued drawing's path as data type 6.
            Assert.Equal(1, SetLinkData(gChannel, GetLinkHandle(gChannel), 6, key & "b.dxf"))

            ' What the engine reports when the cursor rolls over the link, then off it.
            FL_Event_Handler(gChannel, 33, IntPtr.Zero)
            Assert.NotNull(LinkRollOverObj)
            Dim box As PictureBox = Field(Of PictureBox)(LinkRollOverObj, "mPreviewPanel")
            Assert.True(box.Visible)
            ' The picture shown is the 150x112 thumbnail from the catalogue.
            Assert.Equal(New Size(150, 112), box.Image.Size)
            ' The picture is placed on the panel that holds the drawing's window.
            Assert.Same(FL_Wind_Collection.GetParentPanelForThisWindow(gChannel), box.Parent)
            FL_Event_Handler(gChannel, 34, IntPtr.Zero)
            ' The second event must hide the picture.
            Assert.False(box.Visible)
            Assert.Equal("", Running.ErrorLog())
        Finally
            Running.Finish()
        End Try
    End Sub

End Class
