' Builds and runs a docked panel that lists named groups of file references above a list of the
' paths in the selected group. Each group is one .flg text file in a single folder: the group name
' on the first line, then one full path per line, and every create, append, rewrite and rename
' below keeps that layout. In the groups list an item's Text is the group name and its Tag is the
' file path, or the "|New" marker on the placeholder item. Path arrays passed between methods
' leave index 0 empty and start at 1, so an upper bound of 0 means no files. Context menus, label
' editing, the Delete key and drag and drop lead to the private file methods, which then update
' the two lists.
Imports System.IO

Public Class GroupsClass
    Dim mParent As DevComponents.DotNetBar.PanelDockContainer

    ''' <summary>
    ''' Upper list showing the selected group's paths. Its items are List_Item objects, and only
    ''' their FullPath is read here.
    ''' </summary>
    WithEvents mFileList As ListBox
    ''' <summary>
    ''' Lower list of groups. Text holds the name shown from the file's first line, and Tag holds
    ''' the .flg path, or "|New" on the "No Groups Found" placeholder.
    ''' </summary>
    WithEvents mGroupsList As ListView

    Dim mSplitter As DevComponents.DotNetBar.ExpandableSplitter
    ''' <summary>
    ''' Either "" or an existing folder path ending in "\", as the GroupsDir setter enforces, so
    ''' file names can be appended directly, as in mGroupsDir &amp; GroupName &amp; ".flg".
    ''' </summary>
    Dim mGroupsDir As String

    Dim mToolTip As ToolTip

    Dim mContainerPanel As Panel

    ''' <summary>
    ''' The name dialog is built fresh by AskForGroupName, and the button and key handlers reach it
    ''' through these fields to set its Tag and DialogResult.
    ''' </summary>
    Dim WithEvents mfrmNewGrp As DevComponents.DotNetBar.Office2007Form
    Dim mtxtGroupName As TextBox
    Dim mbOK, mbCancel As DevComponents.DotNetBar.ButtonX

    ''' <summary>
    ''' Index of the file item whose path the tooltip shows now, or -1. MouseMove resets the tooltip
    ''' only when the hovered index changes.
    ''' </summary>
    Dim mLastListIndex As Int32
    ''' <summary>
    ''' Mirrors mFileList.Sorted. It is changed through the SortFileList property so that turning
    ''' sorting off can reload the file order.
    ''' </summary>
    Dim mSortFileList As Boolean = False

    ''' <summary>
    ''' Press state used to start a drag. It is replaced by a new instance on each left press and on
    ''' every release, and it is cleared once a drag begins, so each press starts at most one
    ''' DoDragDrop.
    ''' </summary>
    Dim LeftMouseDown As Mouse_Down
    ''' <summary>
    ''' Chooses the drag format. True sends real FileDrop paths, and False sends the "FLFILES=" text
    ''' that only GetFilesFromDropString reads.
    ''' </summary>
    Dim mFileCopyIsAllowed As Boolean

    ''' <summary>
    ''' Share of the container height given to the file list. The setter, the panel's Resize handler
    ''' and the splitter's SplitterMoved handler keep it and the list height in step.
    ''' </summary>
    Dim mFileListPercentage As Single

    ''' <summary>
    ''' Raised only from GetGroupsDirectory, with the normalized folder. Setting GroupsDir from
    ''' outside does not raise it.
    ''' </summary>
    Event GroupsFolderChanged(ByVal NewFolder As String)
    ''' <summary>
    ''' Raised when either the groups list or the file list takes focus.
    ''' </summary>
    Event GotFocus()

    ''' <summary>
    ''' Holds the state of a left mouse press (whether it is down, and where) so MouseMove can tell
    ''' a drag from a click.
    ''' </summary>
    Private Class Mouse_Down
        Dim mMouseIsDown As Boolean = False
        Dim m_X As Single = 0.0
        Dim m_Y As Single = 0.0

        Property MouseIsDown() As Boolean
            Get
                Return mMouseIsDown
            End Get
            Set(ByVal Value As Boolean)
                mMouseIsDown = Value
            End Set
        End Property

        Property X() As Single
            Get
                Return m_X
            End Get
            Set(ByVal Value As Single)
                m_X = Value
            End Set
        End Property

        Property Y() As Single
            Get
                Return m_Y
            End Get
            Set(ByVal Value As Single)
                m_Y = Value
            End Set
        End Property

        Sub New(ByVal MouseIsDown As Boolean, Optional ByVal X As Single = 0.0, Optional ByVal Y As Single = 0.0)
            mMouseIsDown = MouseIsDown
            m_X = X
            m_Y = Y
        End Sub

    End Class

    ''' <summary>
    ''' Builds no controls and leaves every control field Nothing, so any member that touches the
    ''' lists needs the Parent overload.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Builds the panel from the top down (file list, splitter, groups list), adds it to Parent and
    ''' wires every event by hand. No handler here has a Handles clause, so these AddHandler calls
    ''' are the only wiring.
    ''' </summary>
    Public Sub New(ByVal Parent As DevComponents.DotNetBar.PanelDockContainer)
        Try
            ' With no parent the message is shown and the controls stay unbuilt, so the instance
            ' cannot be used.
            If Parent Is Nothing = True Then
                MsgboxA("Invalid parent for groups panel!", Nothing, MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            LeftMouseDown = New Mouse_Down(False)

            mParent = Parent

            mContainerPanel = New Panel()
            mFileList = New ListBox()
            mSplitter = New DevComponents.DotNetBar.ExpandableSplitter()
            mGroupsList = New ListView()

            mContainerPanel.Dock = DockStyle.Fill

            With mFileList
                .Dock = DockStyle.Top
                .Font = New Font("Arial", 10, FontStyle.Regular)
                ' mContainerPanel_Resize recomputes this height from the same percentage once the
                ' docked panel gets its real size.
                .Height = mFileListPercentage * mContainerPanel.Height
                .TabIndex = 0
                ' MultiExtended lets Shift and Ctrl select several paths, and the copy, print,
                ' send, remove and drag paths all act on the whole selection.
                .SelectionMode = SelectionMode.MultiExtended
                .AllowDrop = True
            End With

            With mSplitter
                .Dock = DockStyle.Top
                .Height = 6
                .TabStop = False
                .TabIndex = 1
                .Style = DevComponents.DotNetBar.eSplitterStyle.Office2007
            End With

            With mGroupsList
                .Dock = DockStyle.Fill
                ' Group items use image 2 when not selected and image 3 when selected, as set in
                ' mGroupsList_SelectedIndexChanged.
                .SmallImageList = frmMain.ImageList1
                .Sorting = SortOrder.Ascending
                .View = View.List
                .MultiSelect = False
                ' Label editing goes through mGroupsList_BeforeLabelEdit, which can veto it, and
                ' mGroupsList_AfterLabelEdit, which renames the group file.
                .LabelEdit = True
                .TabIndex = 2
                ' Keeps the current group highlighted while focus is in the file list, since
                ' paste, drop and remove all act on that selection.
                .HideSelection = False
            End With

            'Us this order to set up the files list at the right height
            mContainerPanel.Controls.AddRange(New Control() {mGroupsList, mSplitter, mFileList})
            ' WinForms docks from the last control in the collection first, so with this AddRange
            ' order the file list takes the top edge, the splitter docks under it and the groups
            ' list fills the rest.
            mParent.Controls.Add(mContainerPanel)

            mToolTip = New System.Windows.Forms.ToolTip()
            mToolTip.ShowAlways = True
            mToolTip.ReshowDelay = 3000
            mToolTip.InitialDelay = 1000
            mToolTip.AutoPopDelay = 2000
            ' Stays inactive until the mouse hovers over the file list, and MouseLeave turns it
            ' off again.
            mToolTip.Active = False


            'Handles from the groups list:
            AddHandler Me.mGroupsList.SelectedIndexChanged, AddressOf mGroupsList_SelectedIndexChanged
            AddHandler Me.mGroupsList.MouseUp, AddressOf mGroupsList_MouseUp
            AddHandler Me.mGroupsList.AfterLabelEdit, AddressOf mGroupsList_AfterLabelEdit
            AddHandler Me.mGroupsList.BeforeLabelEdit, AddressOf mGroupsList_BeforeLabelEdit
            AddHandler Me.mGroupsList.GotFocus, AddressOf mGroupsList_GotFocus

            'Handles from the files list:
            AddHandler Me.mFileList.MouseHover, AddressOf mFileList_MouseHover
            AddHandler Me.mFileList.MouseMove, AddressOf mFileList_MouseMove
            AddHandler Me.mFileList.DoubleClick, AddressOf mFileList_DoubleClick
            AddHandler Me.mFileList.MouseDown, AddressOf mFileList_MouseDown
            AddHandler Me.mFileList.MouseUp, AddressOf mFileList_MouseUp
            AddHandler Me.mFileList.MouseLeave, AddressOf mFileList_MouseLeave
            AddHandler Me.mFileList.DragDrop, AddressOf mFileList_DragDrop
            AddHandler Me.mFileList.DragEnter, AddressOf mFileList_DragEnter
            AddHandler Me.mFileList.KeyUp, AddressOf mFileList_KeyUp
            AddHandler Me.mFileList.GotFocus, AddressOf mFileList_GotFocus

            ' Both handlers keep mFileList.Height and mFileListPercentage consistent: a resize
            ' applies the ratio, and a splitter drag recomputes it.
            AddHandler mSplitter.SplitterMoved, AddressOf mSplitter_SplitterMoved
            AddHandler mContainerPanel.Resize, AddressOf mContainerPanel_Resize

        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.New")
        End Try
    End Sub

    ''' <summary>
    ''' Read at drag start to choose between a FileDrop payload and the "FLFILES=" text payload.
    ''' </summary>
    Public Property FileCopyIsAllowed() As Boolean
        Get
            Return mFileCopyIsAllowed
        End Get
        Set(ByVal Value As Boolean)
            mFileCopyIsAllowed = Value
        End Set
    End Property

    Public Property FileListPercentage() As Single
        Get
            Return mFileListPercentage
        End Get
        Set(ByVal Value As Single)
            ' Values below 0.1 are raised to it, so the file list never gets less than a tenth of
            ' the panel. For example, 0.05 on a 400-pixel panel gives a 40-pixel list.
            If Value < 0.1 Then Value = 0.1
            mFileListPercentage = Value
            mFileList.Height = mContainerPanel.Height * mFileListPercentage
        End Set
    End Property

    Public Property GroupsDir() As String
        Get
            Return mGroupsDir
        End Get
        Set(ByVal Value As String)
            Try
                ' An empty folder clears both lists. FillGroupList then shows only the "No Groups
                ' Found" placeholder.
                If Value = "" Then
                    mGroupsDir = ""
                    mFileList.Items.Clear()
                    FillGroupList()
                ElseIf IO.Directory.Exists(Value) = True Then
                    mGroupsDir = Value
                    ' The trailing backslash is added so paths can be joined directly. For
                    ' example, D:\Groups becomes D:\Groups\ and group files then resolve as
                    ' D:\Groups\Name.flg.
                    If mGroupsDir.EndsWith("\") = False Then mGroupsDir &= "\"
                    FillGroupList()
                Else
                    ' A folder that does not exist is treated like an empty setting rather than
                    ' kept.
                    mGroupsDir = ""
                    mFileList.Items.Clear()
                    FillGroupList()
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "GroupsClass.GroupsDir.Set")
            End Try
        End Set
    End Property

    ReadOnly Property SelectedFiles() As String()
        Get
            ' Slot 0 stays empty, and the selected paths start at index 1. Unlike
            ' GetSelectedFiles, empty FullPath values are kept.
            Dim retval(0) As String

            Try
                For i As Int32 = 0 To mFileList.SelectedItems.Count - 1
                    ReDim Preserve retval(UBound(retval) + 1)
                    retval(UBound(retval)) = CType(mFileList.SelectedItems(i), List_Item).FullPath
                Next
                Return retval
            Catch ex As Exception
                HandleError(True, ex, "", "GroupsClass.SelectedFiles")
                Return retval
            End Try
        End Get
    End Property

    Public Property SortFileList() As Boolean
        Get
            Return mSortFileList
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mSortFileList Then
                mSortFileList = Value
                ' Setting Sorted to True reorders the ListBox items themselves, and setting it
                ' back to False does not restore their order.
                mFileList.Sorted = mSortFileList
                ' To undo sorting, the selected group's file is reloaded, which restores the order
                ' stored on disk.
                If mSortFileList = False Then
                    If mGroupsList.SelectedItems.Count > 0 Then
                        FillFilesList(mGroupsList.SelectedItems(0).Tag.ToString)
                    End If
                End If
            End If
        End Set
    End Property

    ReadOnly Property FileCount() As Int32
        Get
            Return mFileList.Items.Count
        End Get
    End Property

    Public Property SelectedIndex() As Int32
        Get
            Return mFileList.SelectedIndex
        End Get
        Set(ByVal Value As Int32)
            ' Out-of-range values are ignored. The existing selection is cleared first because
            ' MultiExtended would otherwise add the index to the current selection.
            If Value > -1 And Value <= mFileList.Items.Count - 1 Then
                mFileList.SelectedIndices.Clear()
                mFileList.SelectedIndex = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lets the user pick a group for FileList (1-based, slot 0 empty) in a GroupsForm dialog
    ''' filled from the same folder, then appends the files that are not already in the group.
    ''' </summary>
    Public Sub AddTheseFilesToGroup(ByVal FileList() As String)
        Dim GroupPicker As New GroupsForm
        Try
            ' An upper bound of 0 means only the empty slot 0, so there is nothing to add.
            If UBound(FileList) = 0 Then Exit Sub

            'If the groups directory has not been set, request that
            'the user set one up:
            If mGroupsDir = "" Then
                ' With no folder set, the user is asked to choose one. Declining or cancelling
                ' aborts the add.
                If GetGroupsDirectory() = False Then Exit Sub
            End If

            Dim DefInstrText As String
            DefInstrText = "SmartGroups are a method of organizing files from different locations without physically "
            DefInstrText &= "moving the files.  By adding a file to a group, you are merely referencing the file where it currently resides."
            DefInstrText &= vbCrLf & vbCrLf & "If you rename, delete or move the file from it's current location, the "
            DefInstrText &= "SmartGroups reference will no longer be valid."
            GroupPicker.Tag = "Groups"
            With GroupPicker
                .btnNew.Text = "New Group"
                .lblHeader.Text = DefInstrText
                .Text = "Add Files to SmartGroup"
                .MaximizeBox = False
                .MinimizeBox = False
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .StartPosition = FormStartPosition.CenterScreen

                'Set up the ListView:
                GroupPicker.ListView1.SmallImageList = frmMain.ImageList1
                GroupPicker.ListView1.Sorting = SortOrder.Ascending
                GroupPicker.ListView1.View = View.List


            End With

            'Fill the list with current smartgroups:
            FillGroupList(GroupPicker.ListView1)

            GroupPicker.ShowDialog()

            ' Only a Tag that is the same string object as the literal "OK" counts as
            ' confirmation. Anything else, including the "Groups" set above, leaves the files
            ' unadded.
            If GroupPicker.Tag Is "OK" Then
                'The user has selected an action:
                If GroupPicker.ListView1.SelectedItems.Count > 0 Then
                    Dim itm As ListViewItem
                    itm = GroupPicker.ListView1.SelectedItems(0)
                    ' The group is passed by name, and AddTheseFilesToThisGroup finds it in
                    ' mGroupsList case-insensitively. The picker was filled from the same folder,
                    ' so the names match.
                    AddTheseFilesToThisGroup(FileList, itm.Text)
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.AddTheseFilesToGroup")
            GroupPicker.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a name and creates the group file. GroupName returns "" when nothing was created,
    ''' and GroupFile returns the plain name-based path.
    ''' </summary>
    Public Function CreateAGroup(ByRef GroupName As String, ByRef GroupFile As String, Optional ByVal SelectGroup As Boolean = False) As Boolean

        If mGroupsDir = "" Then
            If GetGroupsDirectory() = False Then
                Return False
            End If
        End If

        GroupName = AskForGroupName("Please enter the name for the new SmartGroup", "New Group")

        ' AskForGroupName returns "Canceled" on cancel and "" on error, so a group literally named
        ' Canceled cannot be made through this path.
        If GroupName = "Canceled" Or GroupName = "" Then
            GroupName = ""
            Return False
        Else
            ' CreateThisGroup may add a numeric suffix to the file name when this path is taken,
            ' so GroupFile can differ from the file actually written.
            GroupFile = mGroupsDir & GroupName & ".flg"
            Return CreateThisGroup(GroupName, SelectGroup)
        End If

    End Function

    ''' <summary>
    ''' Prints every path in GroupFile through PrintFile on ChannelNo. Only the first file may use
    ''' the print dialog, which is chosen by UseDialog equal to DialogResult.OK.
    ''' </summary>
    Public Sub PrintGroupFile(ByVal ChannelNo As Int32, ByVal GroupFile As String, ByVal UseDialog As Int32)
        Dim FileList(0) As String
        If DemoHasPrinted Then
            MsgBox("This demo will only print once per session!", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Demo Limitation")
        Else
            Try
                GetFilesFromGroup(GroupFile, FileList)
                ' For a group of three files, FileList(1) is printed with the dialog flag and
                ' FileList(2) and FileList(3) without it. An empty group prints nothing.
                If UBound(FileList) > 0 Then
                    'Bug in the system that causes page boundry error
                    'when using the dialog for multiple files, so this file is printed
                    'without the dialog.
                    If UseDialog = Windows.Forms.DialogResult.OK Then PrintFile(ChannelNo, FileList(1), 1) Else PrintFile(ChannelNo, FileList(1), 0)
                    For i As Int32 = 2 To UBound(FileList)
                        PrintFile(ChannelNo, FileList(i), 0)
                    Next
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "GroupsClass.PrintGroupFile")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the user agrees and picks a folder. The folder goes through the
    ''' GroupsDir setter, so the groups list is refilled before the event fires.
    ''' </summary>
    Public Function GetGroupsDirectory() As Boolean
        Dim FBD As FolderBrowserDialog

        Try
            If MsgboxA("You must first set a directory where your Group files will reside!" & vbCrLf & _
                "Would you like to set this path now?", "Select a SmartGroups Folder", MsgBoxStyle.Information Or MsgBoxStyle.YesNo) = Windows.Forms.DialogResult.Yes Then
                FBD = New FolderBrowserDialog
                FBD.Description = "Select a path to use for your SmartGroup files:"
                FBD.SelectedPath = "c:\"
                FBD.ShowNewFolderButton = True
                If FBD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Assigning the property rather than the field adds the trailing backslash and
                    ' reloads the groups list.
                    GroupsDir = FBD.SelectedPath
                    ' Listeners receive the normalized path with its trailing backslash, not the
                    ' raw dialog value.
                    RaiseEvent GroupsFolderChanged(mGroupsDir)
                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.GetGroupsDirectory")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rescans the folder. This also reselects the first group, which reloads the file list.
    ''' </summary>
    Public Sub Refresh()
        FillGroupList()
    End Sub

    ''' <summary>
    ''' Collects the selected paths into a 1-based array with slot 0 empty, skipping items whose
    ''' FullPath is "". Callers test Length &gt; 1 to see whether anything was selected.
    ''' </summary>
    Private Function GetSelectedFiles() As String()
        Dim FileList(0) As String
        Dim FI As List_Item
        Try
            If mFileList.SelectedItems.Count > 0 Then
                For Each FI In mFileList.SelectedItems
                    If FI.FullPath <> "" Then
                        ReDim Preserve FileList(UBound(FileList) + 1)
                        FileList(UBound(FileList)) = FI.FullPath
                    End If
                Next
            End If

            Return FileList
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.GetSelectedFiles")
            Return FileList
        End Try


    End Function

#Region "Private Group Functions (Update in Groups):"
    ''' <summary>
    ''' Appends to the named group's file the paths in FileList that the group does not already
    ''' hold. When SelectGroup is True it also selects that group and shows its files.
    ''' </summary>
    Private Sub AddTheseFilesToThisGroup(ByVal FileList() As String, ByVal GroupName As String, Optional ByVal SelectGroup As Boolean = True)
        Dim i As Int32
        Dim itm As ListViewItem = Nothing
        Dim GroupFile As String
        Dim NewList(0) As String
        Dim ExistingFiles(0) As String
        Dim RevStream As FileStream = Nothing
        Dim RevWriter As StreamWriter = Nothing
        Dim j As Int32
        Dim Exists As Boolean

        Try
            If UBound(FileList) = 0 Then Exit Sub
            GroupFile = ""
            ' Groups are matched by display name without regard to case. An unknown name leaves
            ' GroupFile empty and nothing is written.
            For Each itm In mGroupsList.Items
                If LCase(itm.Text) = LCase(GroupName) Then
                    GroupFile = itm.Tag.ToString
                    Exit For
                End If
            Next

            If GroupFile <> "" Then
                If IO.File.Exists(GroupFile) = True Then
                    Try
                        GetFilesFromGroup(GroupFile, ExistingFiles)
                        'If there are already files in the file list, then grab
                        'the files from the files passed in that are not there,
                        'essentially masking out the duplicated files:
                        If UBound(ExistingFiles) > 0 Then
                            ' Each incoming path is compared case-insensitively with the stored
                            ' paths. For example, stored C:\a.dwg and incoming C:\A.DWG and
                            ' C:\b.dwg append only C:\b.dwg. Duplicates within FileList itself are
                            ' not removed.
                            For i = 1 To UBound(FileList)
                                Exists = False
                                For j = 1 To UBound(ExistingFiles)
                                    If LCase(FileList(i)) = LCase(ExistingFiles(j)) Then
                                        Exists = True
                                        Exit For
                                    End If
                                Next
                                If Exists = False Then
                                    ReDim Preserve NewList(UBound(NewList) + 1)
                                    NewList(UBound(NewList)) = FileList(i)
                                End If
                            Next
                        Else : NewList = FileList
                        End If

                        ' NewList keeps slot 0 empty too. An upper bound of 0 means every file was
                        ' already present, and the file is not opened.
                        If UBound(NewList) > 0 Then
                            ' Append mode adds new lines after the existing name and paths,
                            ' leaving them untouched.
                            RevStream = New FileStream(GroupFile, FileMode.Append, FileAccess.Write)
                            RevWriter = New StreamWriter(RevStream)
                            RevStream.Seek(0, SeekOrigin.End)
                            For i = 1 To UBound(NewList)
                                RevWriter.WriteLine(NewList(i))
                            Next
                            RevWriter.Close()
                            RevStream.Close()
                        End If

                    Catch IOEx As Exception
                        HandleError(True, IOEx, "", "GroupsClass.AddTheseFilesToThisGroup")
                        ' After a read or write failure the group is not selected or reloaded.
                        Exit Sub
                    End Try
                End If
            End If


            ' When the group was found, itm still refers to the matching item from the lookup
            ' loop. Selecting it and reloading from GroupFile shows the new paths.
            If SelectGroup = True Then
                itm.Selected = True
                FillFilesList(GroupFile)
                mGroupsList.Focus()
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.AddTheseFilesToThisGroup")
        Finally
            If Not RevWriter Is Nothing Then
                RevWriter.Close()
            End If
            If Not RevStream Is Nothing Then
                RevStream.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills ThisList (mGroupsList by default) with one item per *.flg file in mGroupsDir whose
    ''' first line is not empty. An empty result gets the "|New" placeholder.
    ''' </summary>
    Private Sub FillGroupList(Optional ByVal ThisList As ListView = Nothing)
        Dim GroupFileName As String
        Dim GName As String
        Dim FI As ListViewItem

        Try
            If ThisList Is Nothing Then ThisList = mGroupsList
            ThisList.Items.Clear()
            ThisList.Sorting = SortOrder.Ascending
            If mGroupsDir <> "" Then
                ' Dir with a pattern returns the first match, and Dir() with no arguments returns
                ' the next one, until "" ends the loop.
                GroupFileName = Dir(mGroupsDir & "*.flg")
                Do While GroupFileName <> ""
                    GName = GetGroupName(mGroupsDir & GroupFileName)
                    ' Files whose first line is empty or missing are skipped, so they never appear
                    ' as groups.
                    If GName <> "" Then
                        FI = New ListViewItem()
                        FI.ImageIndex = 2
                        FI.Text = GName
                        FI.Tag = mGroupsDir & GroupFileName
                        ThisList.Items.Add(FI)
                    End If
                    GroupFileName = Dir()
                Loop
            End If

            ' The placeholder's "|New" tag is what SelectedIndexChanged and BeforeLabelEdit look
            ' for to treat it differently from a real group.
            If ThisList.Items.Count = 0 Then
                FI = New ListViewItem()
                FI.Text = "No Groups Found"
                FI.Tag = "|New"
                ThisList.Items.Add(FI)
            Else
                ' Selecting the first group in mGroupsList raises SelectedIndexChanged, which
                ' loads that group's files. In the picker list it only highlights the item.
                ThisList.Items(0).Selected = True
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.FillGroupList")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a new group file holding just the name line and adds an item for it. Returns False
    ''' for an empty name, a duplicate name or when no free file name is found.
    ''' </summary>
    Private Function CreateThisGroup(ByVal GroupName As String, Optional ByVal SelectGroup As Boolean = False) As Boolean
        Dim i As Int32
        Dim FI As ListViewItem
        Dim GroupStream As FileStream = Nothing
        Dim GroupWriter As StreamWriter = Nothing
        Dim GroupFile As String
        Dim FileExists, OK As Boolean

        If GroupName = "" Then Return False

        ' Duplicate names are checked case-insensitively against the list, so the name shown on
        ' the first line stays unique.
        If GroupNameExists(GroupName) = True Then
            MsgboxA("This Group Name already exists! Please select" & vbCrLf & "a new name for your group.", Nothing, MsgBoxStyle.OkOnly)
            Return False
        End If

        ' When Name.flg is taken, Name1.flg through Name50.flg are tried in turn. If all 51 exist,
        ' the group is not created.
        GroupFile = mGroupsDir & GroupName & ".flg"
        FileExists = IO.File.Exists(GroupFile)
        If FileExists Then
            'Change the file name:
            For i = 1 To 50
                GroupFile = mGroupsDir & GroupName & CStr(i) & ".flg"
                If IO.File.Exists(GroupFile) = False Then
                    OK = True
                    Exit For
                End If
            Next
            If OK = False Then
                MsgboxA("Could not establish a good file name!", Nothing, MsgBoxStyle.OkOnly)
                Return False
            End If
        End If
        Try
            If FileExists Then
                ' FileMode.Append creates the suffixed file when it is missing, so either branch
                ' leaves a file holding only the name line.
                GroupStream = New FileStream(GroupFile, FileMode.Append, FileAccess.Write)
            Else
                GroupStream = New FileStream(GroupFile, FileMode.CreateNew, FileAccess.ReadWrite)
            End If
            GroupWriter = New StreamWriter(GroupStream)
            GroupWriter.WriteLine(GroupName)
            GroupWriter.Close()
            GroupStream.Close()

            'Remove the "no groups found" item if it exists:
            If mGroupsList.Items.Count = 1 Then
                ' The placeholder is removed only when it is the single item, so a real group is
                ' never cleared here.
                If mGroupsList.Items(0).Tag Is "|New" Then mGroupsList.Items.Clear()
            End If

            FI = New ListViewItem()
            FI.ImageIndex = 2
            FI.Text = GroupName
            FI.Tag = GroupFile
            ' Ascending sorting places the new item alphabetically rather than at the end.
            mGroupsList.Items.Add(FI)

            If SelectGroup = True Then
                FI.Selected = True
                mGroupsList.Focus()
                FillFilesList(GroupFile)
            End If
            Return True
        Catch ex As Exception
            MsgboxA("Could not create Group file, error: " & ex.Message, Nothing, MsgBoxStyle.OkOnly)
            Return False
        Finally
            If GroupWriter Is Nothing = False Then GroupWriter.Close()
            If GroupStream Is Nothing = False Then GroupStream.Close()
        End Try

    End Function

    ''' <summary>
    ''' Case-insensitive match on the shown text, including the placeholder's "No Groups Found" text
    ''' when it is present.
    ''' </summary>
    Private Function GroupNameExists(ByVal GroupName As String) As Boolean
        Dim itm As ListViewItem
        For Each itm In mGroupsList.Items
            If LCase(itm.Text) = LCase(GroupName) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Renames the group at IndxNo by writing a copy of its file under the new name with the first
    ''' line replaced, then deleting the old file. Returns True only when that whole sequence
    ''' finishes.
    ''' </summary>
    Private Function RenameThisGroup(ByVal IndxNo As Int32, ByVal NewName As String) As Boolean
        Dim GroupFile, NewGroupFile, Tmp As String
        Dim FirstLineEnd As Int32
        Dim ReadStream As FileStream = Nothing
        Dim ReadReader As StreamReader = Nothing
        Dim WriteStream As FileStream = Nothing
        Dim WriteWriter As StreamWriter = Nothing
        Dim i As Int32
        Dim OK As Boolean

        If IndxNo >= 0 And NewName <> "" Then
            GroupFile = mGroupsList.Items(IndxNo).Tag.ToString
            NewGroupFile = mGroupsDir & NewName & ".flg"
            If IO.File.Exists(GroupFile) = True Then
                Try
                    ' The check includes the item being renamed, so a change of letter case only
                    ' is refused as a duplicate.
                    If GroupNameExists(NewName) = True Then
                        MsgboxA("This Group Name already exists!  Please use another name.", Nothing, MsgBoxStyle.OkOnly)
                        Return False
                    End If

                    ' An existing file under the new name gets the same suffix search as
                    ' CreateThisGroup, from NewName1.flg to NewName50.flg.
                    If IO.File.Exists(NewGroupFile) Then
                        'Change the file name:
                        For i = 1 To 50
                            NewGroupFile = mGroupsDir & NewName & CStr(i) & ".flg"
                            If IO.File.Exists(NewGroupFile) = False Then
                                OK = True
                                Exit For
                            End If
                        Next
                        If OK = False Then
                            MsgboxA("No file Name was successful!", Nothing, MsgBoxStyle.OkOnly)
                            Return False
                        End If
                    End If
                    'Read the file in, then write it back out.

                    ReadStream = New FileStream(GroupFile, FileMode.Open)
                    ReadReader = New StreamReader(ReadStream, True)
                    ReadStream.Seek(0, SeekOrigin.Begin)
                    Tmp = ReadReader.ReadToEnd
                    ReadReader.Close()
                    ReadStream.Close()

                    ' FirstLineEnd > 0 requires a non-empty first line ended by CRLF. Otherwise the rename
                    ' is refused. The substring keeps that CRLF and every line after it, so "Old"
                    ' + CRLF + "C:\a.dwg" becomes "New" + CRLF + "C:\a.dwg".
                    FirstLineEnd = Tmp.IndexOf(vbCrLf)
                    If FirstLineEnd > 0 Then
                        Tmp = Tmp.Substring(FirstLineEnd)
                        Tmp = NewName & Tmp

                        'Write it back currently existing at the 
                        'group file:
                        WriteStream = New FileStream(NewGroupFile, FileMode.Create)
                        WriteWriter = New StreamWriter(WriteStream)
                        WriteStream.Seek(0, SeekOrigin.Begin)
                        WriteWriter.Write(Tmp)
                        WriteWriter.Close()
                        WriteStream.Close()

                        ' The item is pointed at the new file before the old one is deleted. When
                        ' the label edit finishes, the ListView sets the same text again.
                        mGroupsList.Items(IndxNo).Text = NewName
                        mGroupsList.Items(IndxNo).Tag = NewGroupFile
                        mGroupsList.Focus()
                        'Name the group file:
                        IO.File.Delete(GroupFile)

                        Return True
                    Else
                        Return False

                    End If
                Catch ex As IO.IOException
                    ' IO exceptions from reading, writing or deleting are all reported as a rights
                    ' problem.
                    MsgboxA("You do not have rights to alter the Groups file!", Nothing, MsgBoxStyle.OkOnly)
                    Return False
                Catch ex As Exception
                    HandleError(True, ex, "", "GroupsClass.RenameThisGroup")
                    Return False
                Finally
                    If ReadReader Is Nothing = False Then ReadReader.Close()
                    If ReadStream Is Nothing = False Then ReadStream.Close()
                    If WriteWriter Is Nothing = False Then WriteWriter.Close()
                    If WriteStream Is Nothing = False Then WriteStream.Close()
                End Try
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Deletes the group file, if present, and removes the item at IndxNo. A missing file still
    ''' lets the item be removed, and a failed delete keeps both.
    ''' </summary>
    Private Function DeleteThisGroup(ByVal IndxNo As Int32) As Boolean
        Dim GroupFile As String
        Try
            GroupFile = mGroupsList.Items(IndxNo).Tag.ToString
            If IO.File.Exists(GroupFile) = True Then
                Try
                    IO.File.Delete(GroupFile)
                Catch ex As Exception
                    MsgboxA("You do not have permissions to delete the Groups file!", Nothing, MsgBoxStyle.OkOnly)
                    Return False
                End Try
            End If

            mGroupsList.Items.Remove(mGroupsList.Items(IndxNo))
            mGroupsList.Focus()
            ' The file list belonged to the removed group, so it is emptied rather than left
            ' showing stale paths.
            mFileList.Items.Clear()


            Return True
        Catch ex As Exception
            HandleError(True, ex, "Could delete the Groups file!", "GroupsClass.DeleteThisGroup")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the first line of GroupFile as the group name, or "" for a missing or empty file.
    ''' Read errors are not caught here and reach the caller's handler.
    ''' </summary>
    Private Function GetGroupName(ByVal GroupFile As String) As String
        If IO.File.Exists(GroupFile) Then
            Dim GroupStream As FileStream

            GroupStream = New FileStream(GroupFile, FileMode.Open, FileAccess.Read)
            Dim GroupReader As New StreamReader(GroupStream, True)
            Dim Tmp As String
            Tmp = GroupReader.ReadLine
            GroupReader.Close()
            If Tmp Is Nothing Then
                Return ""
            Else : Return Tmp
            End If
        Else : Return ""
        End If

    End Function

    ''' <summary>
    ''' Replaces the file list with the paths stored in GroupFile, in file order. If Sorted is on,
    ''' the ListBox orders them as they are added.
    ''' </summary>
    Private Sub FillFilesList(ByVal GroupFile As String)
        Dim FileList(0) As String
        GetFilesFromGroup(GroupFile, FileList)

        mFileList.Items.Clear()
        For i As Int32 = 1 To UBound(FileList)
            mFileList.Items.Add(New List_Item(FileList(i)))
        Next
    End Sub

    ''' <summary>
    ''' Reads GroupFile into FileList as a 1-based array with slot 0 empty. The first line is the
    ''' group name and is discarded, and blank lines are dropped.
    ''' </summary>
    Private Sub GetFilesFromGroup(ByVal GroupFile As String, ByRef FileList() As String)
        Dim Tmp As String
        ' The ByRef array is reset first, so callers get an empty result when the file is missing
        ' or reading fails.
        FileList = New String(0) {}

        Dim GroupStream As FileStream = Nothing
        Dim GroupReader As StreamReader = Nothing

        If IO.File.Exists(GroupFile) Then
            Try
                GroupStream = New FileStream(GroupFile, FileMode.Open, FileAccess.Read)
                GroupReader = New StreamReader(GroupStream, True)
                'Dump the group name:
                If GroupReader.ReadLine Is Nothing = False Then
                    ' The loop ends when ReadLine returns Nothing at end of file. Only non-empty
                    ' lines are kept, so "Name", "", "C:\a.dwg" yields one path.
                    Do
                        Tmp = GroupReader.ReadLine
                        If Tmp Is Nothing = False And Tmp <> "" Then
                            ReDim Preserve FileList(UBound(FileList) + 1)
                            FileList(UBound(FileList)) = Tmp
                        End If
                    Loop Until Tmp Is Nothing
                End If
            Catch ex As IOException
                ' An IOException shows a message, and any paths read before it stay in FileList.
                MsgboxA("Could not open your group file!", Nothing, MsgBoxStyle.OkOnly)
            Catch ex As Exception
                HandleError(True, ex, "", "GroupsClass.GetFilesFromGroup")
            Finally
                If Not GroupReader Is Nothing Then
                    GroupReader.Close()
                End If
                If Not GroupStream Is Nothing Then
                    GroupStream.Close()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected paths from the list and rewrites the selected group's file from what
    ''' remains in the list. The list must therefore mirror the file, as FillFilesList leaves it.
    ''' </summary>
    Private Sub DeleteSelectedFilesFromSeletedGroup()
        Dim GName, GFile, FilePath As String
        Dim GroupStream As FileStream = Nothing
        Dim GroupWriter As StreamWriter = Nothing
        Dim i As Int32

        If mFileList.SelectedItems.Count > 0 And mGroupsList.SelectedItems.Count > 0 Then
            GName = mGroupsList.SelectedItems(0).Text
            GFile = mGroupsList.SelectedItems(0).Tag.ToString

            If IO.File.Exists(GFile) = True Then
                Try
                    ' The file is deleted and recreated empty, then rewritten in full, because
                    ' lines cannot be removed in place.
                    IO.File.Delete(GFile)
                    GroupStream = New FileStream(GFile, FileMode.Create)
                    GroupWriter = New StreamWriter(GroupStream)

                    'Indx i goes from the highest index value to the lowest
                    For i = mFileList.SelectedItems.Count - 1 To 0 Step -1
                        ' The loop counts down because each removal also drops the item from
                        ' SelectedItems. Counting up would skip items and run past the end of the
                        ' collection.
                        mFileList.Items.Remove(mFileList.SelectedItems(i))
                    Next

                    GroupStream.Seek(0, SeekOrigin.Begin)
                    'Write the group name as the first item
                    'in the list:
                    GroupWriter.WriteLine(GName)
                    ' The remaining items are written in list order. When sorting is on, the file
                    ' is therefore saved in sorted order.
                    For i = 0 To mFileList.Items.Count - 1
                        FilePath = CType(mFileList.Items(i), List_Item).FullPath
                        If FilePath <> "" Then
                            GroupWriter.WriteLine(FilePath)
                        End If
                    Next

                Catch ex As Exception
                    HandleError(True, ex, "", "GroupsClass.DeleteSelectedFilesFromSeletedGroup")
                    Exit Sub
                Finally
                    If Not GroupWriter Is Nothing Then
                        GroupWriter.Close()
                    End If
                    If Not GroupStream Is Nothing Then
                        GroupStream.Close()
                    End If
                End Try
            End If


        End If
    End Sub
#End Region

#Region "File List ContextMenu Events:"

    ''' <summary>
    ''' Builds a new context menu for the file list on each right-click, enabling items from the
    ''' selection count, CopiedFiles and the flPerm settings, and shows it at the cursor.
    ''' </summary>
    Private Sub CreateFileListContextMenu()
        Dim CntxMenu As ContextMenu
        Dim mi As MenuItem
        Dim SelCnt As Int32
        Try

            CntxMenu = New ContextMenu()
            SelCnt = mFileList.SelectedItems.Count
            'Clear any old menu items from any previous context menus
            CntxMenu.MenuItems.Clear()

            'Add new menu items depending upon the state of the file's properties
            mi = CntxMenu.MenuItems.Add("View", New EventHandler(AddressOf ViewFileMenu_Clicked))
            If SelCnt = 0 Then mi.Enabled = False
            mi = CntxMenu.MenuItems.Add("Copy", New EventHandler(AddressOf CopyFileMenu_Clicked))
            If SelCnt = 0 Then mi.Enabled = False
            mi = CntxMenu.MenuItems.Add("Paste", New EventHandler(AddressOf PasteFileMenu_Clicked))
            mi.Enabled = False
            ' Length > 1 means CopiedFiles holds at least one path after the empty slot 0, and a
            ' target group must be selected.
            If CopiedFiles.Length > 1 Then
                If mGroupsList.SelectedItems.Count > 0 Then
                    mi.Enabled = flPerm.GroupsOK
                End If
            End If
            mi = CntxMenu.MenuItems.Add("Remove from Group", New EventHandler(AddressOf DeleteFileMenu_Clicked))
            mi.Enabled = False
            If SelCnt > 0 Then mi.Enabled = flPerm.GroupsOK
            mi = CntxMenu.MenuItems.Add("Send...", New EventHandler(AddressOf SendFileMenu_Clicked))
            ' MapiObj.IsAvailable sets the starting state, and the next line can only disable the
            ' item, for no selection or EmailOK = 0.
            mi.Enabled = MapiObj.IsAvailable
            If SelCnt = 0 Or flPerm.EmailOK = 0 Then mi.Enabled = False
            mi = CntxMenu.MenuItems.Add("Print", New EventHandler(AddressOf PrintFileMenu_Clicked))
            If SelCnt = 0 Then mi.Enabled = False
            mi = CntxMenu.MenuItems.Add("Properties", New EventHandler(AddressOf PropertiesFileMenu_Clicked))
            ' Properties opens a dialog for one file, so it is enabled only when exactly one path
            ' is selected.
            If SelCnt <> 1 Then mi.Enabled = False
            mi = CntxMenu.MenuItems.Add("-")
            mi = CntxMenu.MenuItems.Add("Sorted", New EventHandler(AddressOf SortFileMenu_Clicked))
            mi.Checked = mSortFileList

            'Finally show the menu
            CntxMenu.Show(frmMain, frmMain.PointToClient(Cursor.Position))

        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.CreateFileListContextMenu")
        End Try
    End Sub

    ''' <summary>
    ''' Passes the selected paths (1-based, slot 0 empty) to ViewFile. Nothing happens when no
    ''' non-empty path is selected.
    ''' </summary>
    Private Sub ViewFileMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim FileList() As String
        FileList = GetSelectedFiles()

        If FileList.Length > 1 Then
            ViewFile(FileList, VT.vtListOfFiles)
        End If

    End Sub

    Private Sub CopyFileMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Stores the selection in CopiedFiles, which both Paste handlers read. It stays there
        ' until the next copy.
        CopiedFiles = GetSelectedFiles()
    End Sub

    Private Sub PasteFileMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Appends the copied paths to the selected group, skipping ones it already has, then
        ' reloads the group's file list.
        If CopiedFiles.Length > 1 Then
            If mGroupsList.SelectedItems.Count > 0 Then
                AddTheseFilesToThisGroup(CopiedFiles, mGroupsList.SelectedItems(0).Text)
                FillFilesList(mGroupsList.SelectedItems(0).Tag.ToString)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for confirmation worded for one or several files, then removes the selected paths from
    ''' the group file. Focus goes back to the file list even when the user says No.
    ''' </summary>
    Private Sub DeleteFileMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim Cnt As Int32
        Try
            Cnt = mFileList.SelectedItems.Count
            If Cnt > 0 Then
                Dim s As String
                If Cnt = 1 Then
                    s = "Are you sure you wish to remove this file from the group?"
                Else : s = "Are you sure you wish to remove these files from the group?"
                End If

                If MsgboxA(s, "Remove a File", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = Windows.Forms.DialogResult.Yes Then
                    DeleteSelectedFilesFromSeletedGroup()
                End If

                'Always set the focus back to the files list
                mFileList.Focus()
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.DeleteFileMenu_Clicked")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a 1-based path array with slot 0 empty from the selection, keeping empty paths, and
    ''' hands it to SendMailProc.
    ''' </summary>
    Private Sub SendFileMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Int32
        Dim FileList(0) As String
        Try
            If mFileList.SelectedItems.Count > 0 Then
                For i = 0 To mFileList.SelectedItems.Count - 1
                    ReDim Preserve FileList(UBound(FileList) + 1)
                    FileList(UBound(FileList)) = CType(mFileList.SelectedItems(i), List_Item).FullPath
                Next
                If UBound(FileList) > 0 Then
                    SendMailProc(FileList)
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.SendFileMenu_Clicked")
        End Try
    End Sub

    ''' <summary>
    ''' Prints the selected non-empty paths on gChannel through PrintListOfDrawings.
    ''' </summary>
    Private Sub PrintFileMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim FileList() As String
        FileList = GetSelectedFiles()

        If FileList.Length > 1 Then
            PrintListOfDrawings(gChannel, FileList)
        End If

    End Sub

    ''' <summary>
    ''' The form receives the single selected path through its Tag.
    ''' </summary>
    Private Sub PropertiesFileMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As FilePropertiesForm
        If mFileList.SelectedItems.Count = 1 Then
            frm = New FilePropertiesForm()
            frm.Tag = CType(mFileList.SelectedItems(0), List_Item).FullPath
            frm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Goes through the SortFileList property so that unsorting reloads the stored file order.
    ''' </summary>
    Private Sub SortFileMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim MI As MenuItem
        MI = CType(sender, MenuItem)
        If mSortFileList = True Then
            SortFileList = False
        Else : SortFileList = True
        End If
    End Sub

#End Region

#Region "Group List ContextMenu Events:"

    ''' <summary>
    ''' Builds the groups context menu on each right-click. New Group depends only on permission,
    ''' and the other items also need a selected group, plus copied files for Paste.
    ''' </summary>
    Private Sub CreateGroupsContextMenu()
        Dim CntxMenu As ContextMenu
        Dim mi As MenuItem
        Dim SelCnt As Int32
        Try

            CntxMenu = New ContextMenu()
            SelCnt = mGroupsList.SelectedItems.Count
            'Clear any old menu items from any previous context menus
            CntxMenu.MenuItems.Clear()

            'Add new menu items depending upon the state of the file's properties
            mi = CntxMenu.MenuItems.Add("New Group", New EventHandler(AddressOf NewGroupMenu_Clicked))
            mi.Enabled = flPerm.GroupsOK
            mi = CntxMenu.MenuItems.Add("Delete", New EventHandler(AddressOf DeleteGroupMenu_Clicked))
            mi.Enabled = False
            If SelCnt > 0 Then mi.Enabled = flPerm.GroupsOK
            mi = CntxMenu.MenuItems.Add("Rename", New EventHandler(AddressOf RenameGroupMenu_Clicked))
            mi.Enabled = False
            If SelCnt > 0 Then mi.Enabled = flPerm.GroupsOK
            mi = CntxMenu.MenuItems.Add("Paste", New EventHandler(AddressOf PasteGroupMenu_Clicked))
            mi.Enabled = False
            If CopiedFiles.Length > 1 Then
                If SelCnt > 0 Then mi.Enabled = flPerm.GroupsOK
            End If
            mi = CntxMenu.MenuItems.Add("Print", New EventHandler(AddressOf PrintGroupMenu_Clicked))
            If SelCnt = 0 Then mi.Enabled = False

            'Finally show the menu
            CntxMenu.Show(frmMain, frmMain.PointToClient(Cursor.Position))

        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.CreateGroupsContextMenu")
        End Try
    End Sub

    ''' <summary>
    ''' SelectGroup is True, so a created group is selected at once and its empty file list is
    ''' shown.
    ''' </summary>
    Private Sub NewGroupMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim GroupName, GroupFile As String
        GroupName = ""
        GroupFile = ""
        CreateAGroup(GroupName, GroupFile, True)
    End Sub

    Private Sub DeleteGroupMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        If mGroupsList.SelectedItems.Count > 0 Then
            If MsgboxA("Are you sure you wish to delete the group '" & mGroupsList.SelectedItems(0).Text & "'?", "Delete a SmartGroup", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = Windows.Forms.DialogResult.Yes Then
                ' The index comes from SelectedIndices, and the user must confirm before the file
                ' is deleted.
                DeleteThisGroup(mGroupsList.SelectedIndices(0))
            End If
        End If
    End Sub

    Private Sub RenameGroupMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim GroupName As String
        If mGroupsList.SelectedItems.Count > 0 Then
            ' The current name is put in the text box. An empty result or "Canceled" leaves the
            ' group as it is.
            GroupName = AskForGroupName("Please enter a new name for this SmartGroup:", "Rename Group", mGroupsList.SelectedItems(0).Text)
            If GroupName <> "" And GroupName <> "Canceled" Then
                RenameThisGroup(mGroupsList.Items.IndexOf(mGroupsList.SelectedItems(0)), GroupName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same action as the file list's Paste: add the copied paths that are not already in the
    ''' selected group, then reload its files.
    ''' </summary>
    Private Sub PasteGroupMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        If CopiedFiles.Length > 1 Then
            If mGroupsList.SelectedItems.Count > 0 Then
                AddTheseFilesToThisGroup(CopiedFiles, mGroupsList.SelectedItems(0).Text)
                FillFilesList(mGroupsList.SelectedItems(0).Tag.ToString)
            End If
        End If
    End Sub

    Private Sub PrintGroupMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        If mGroupsList.SelectedItems.Count > 0 Then
            ' DialogResult.OK tells PrintGroupFile to use the print dialog for the first file.
            PrintGroupFile(gChannel, mGroupsList.SelectedItems(0).Tag.ToString, Windows.Forms.DialogResult.OK)
        End If
    End Sub

#End Region

#Region "-- Splitter Control Events:  --"
    ''' <summary>
    ''' Keeps the file list at the same share of the panel as the panel resizes. For example, 0.3 of
    ''' 500 pixels gives a 150-pixel list.
    ''' </summary>
    Private Sub mContainerPanel_Resize(ByVal sender As Object, ByVal e As EventArgs)
        mFileList.Height = mContainerPanel.Height * mFileListPercentage
    End Sub

    Private Sub mContainerPanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
    End Sub

#End Region

#Region "-- Groups List Events:  --"

    Private Sub mGroupsList_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent GotFocus()
    End Sub


    ''' <summary>
    ''' Loads the chosen group's files, or offers to create a group when the placeholder is chosen,
    ''' and swaps the group icons so only the selected item shows image 3.
    ''' </summary>
    Private Sub mGroupsList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim OtherGroup As ListViewItem
        Dim lst As ListView
        Dim GroupName, GroupFile As String
        lst = CType(sender, ListView)
        Try
            If lst.SelectedItems.Count > 0 Then
                ' Tag Is "|New" compares references. It matches because the tag was assigned from
                ' the same literal, and string literals are interned.
                If lst.SelectedItems(0).Tag Is "|New" Then
                    'A user has elected to create a new group.
                    If flPerm.GroupsOK = 1 Then
                        GroupName = ""
                        GroupFile = ""
                        CreateAGroup(GroupName, GroupFile, False)
                    Else
                        MsgboxA("You do not have permissions to create groups!", Nothing, MsgBoxStyle.OkOnly)
                    End If
                Else
                    'Handles the click through
                    FillFilesList(lst.SelectedItems(0).Tag.ToString)
                    ' Image 3 marks the open group. The loop below resets every other item to
                    ' image 2.
                    lst.SelectedItems(0).ImageIndex = 3
                End If
                ' CreateAGroup may clear the placeholder and add an unselected item, which leaves
                ' SelectedItems empty. The count test inside the loop stops SelectedItems(0) from
                ' being read in that case.
                For Each OtherGroup In lst.Items
                    If lst.SelectedItems.Count > 0 Then 'This test is important
                        If OtherGroup Is lst.SelectedItems(0) = False Then
                            OtherGroup.ImageIndex = 2
                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.lstGroups_SelectedIndexChanged")
        End Try

    End Sub

    Private Sub mGroupsList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            CreateGroupsContextMenu()
        End If
    End Sub

    ''' <summary>
    ''' The placeholder is never renamed. A GroupsOK value of 0 blocks renaming any group.
    ''' </summary>
    Private Sub mGroupsList_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs)
        If mGroupsList.Items(e.Item).Tag Is "|New" Then
            e.CancelEdit = True
        End If
        'Check to ensure that the user has permissions to change the group:
        If flPerm.GroupsOK = 0 Then e.CancelEdit = True
    End Sub


    Private Sub mGroupsList_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs)
        If e.Label <> Nothing Then
            ' e.Label is Nothing when the edit is cancelled, and VB compares Nothing equal to "",
            ' so empty labels are skipped too. A failed rename sets CancelEdit, so the old text
            ' comes back.
            If RenameThisGroup(e.Item, e.Label) = False Then e.CancelEdit = True
        End If
    End Sub

#End Region

#Region "-- Splitter Control Events:  --"

    Private Sub mSplitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        ' Saves the new ratio so later resizes keep the split. For example, a 120-pixel list in a
        ' 400-pixel panel stores 0.3.
        mFileListPercentage = mFileList.Height / mContainerPanel.Height

    End Sub

#End Region

#Region "-- File List Events:  --"

    Private Sub mFileList_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent GotFocus()
    End Sub

    Private Sub mFileList_MouseHover(ByVal sender As Object, ByVal e As EventArgs)
        Try
            mToolTip.Active = True

        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.lstGroupFiles_MouseHover")
        End Try
    End Sub

    ''' <summary>
    ''' While the left button is held after a press on a selection, moving far enough starts a drag
    ''' of the selected paths. With the button up, the tooltip follows the item under the cursor.
    ''' </summary>
    Private Sub mFileList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim lst As ListBox
            Dim i As Int32
            Dim SelectedFile As List_Item
            If LeftMouseDown.MouseIsDown = True Then
                ' Movement of more than 3 pixels on either axis starts a drag. A press at (10,10)
                ' and a move to (14,11) gives a difference of 4 on X, so the drag starts.
                If Math.Abs(LeftMouseDown.X - e.X) > 3 Or Math.Abs(LeftMouseDown.Y - e.Y) > 3 Then
                    ' The press is cleared before DoDragDrop so further moves during this press do
                    ' not start another drag.
                    LeftMouseDown.MouseIsDown = False

                    If mFileList.SelectedItems.Count > 0 Then

                        'Create a new dataObject and add the selected files
                        Dim oData As New DataObject()
                        ' The array is zero-based here because DataFormats.FileDrop takes a plain
                        ' array of all the paths.
                        Dim SelFiles(mFileList.SelectedItems.Count - 1) As String
                        'Put the list of Picture names into a DataObject
                        '(Note: DataObjects can even be placed on the Windows Clipboard to allow pasting between
                        'two applications)
                        If mFileCopyIsAllowed = True Then

                            For i = 0 To mFileList.SelectedItems.Count - 1
                                SelectedFile = CType(mFileList.SelectedItems(i), List_Item)
                                SelFiles(i) = SelectedFile.FullPath
                            Next

                            oData.SetData(DataFormats.FileDrop, SelFiles)
                        Else
                            Dim SelStr As String
                            ' The text payload is "FLFILES=" followed by the paths joined with
                            ' "|", for example FLFILES=C:\a.dwg|C:\b.dwg, which
                            ' GetFilesFromDropString splits back apart.
                            SelStr = "FLFILES="
                            For i = 0 To mFileList.SelectedItems.Count - 1
                                SelectedFile = CType(mFileList.SelectedItems(i), List_Item)
                                SelStr &= SelectedFile.FullPath & "|"
                            Next
                            ' Drops the "|" left after the last path so splitting gives no empty
                            ' final entry.
                            If SelStr.EndsWith("|") = True Then SelStr = Left(SelStr, SelStr.Length - 1)
                            oData.SetData(DataFormats.Text, SelStr)
                        End If

                        ' DragEnter and DragDrop use this marker to ignore drops that come from
                        ' this same list.
                        oData.SetData("SourceName", "grpFileList")
                        ' DoDragDrop returns only after the drop ends, and only Copy is offered,
                        ' so the source items are never removed.
                        mFileList.DoDragDrop(oData, DragDropEffects.Copy)

                    End If
                End If
            Else
                lst = CType(sender, ListBox)
                i = lst.IndexFromPoint(lst.PointToClient(Control.MousePosition))
                If i > -1 Then
                    ' The tooltip text is set only when the hovered item changes, so it does not
                    ' restart on every mouse move.
                    If i <> mLastListIndex Then
                        mToolTip.SetToolTip(lst, CType(lst.Items(i), List_Item).FullPath)
                        mLastListIndex = i
                    End If
                Else
                    ' Over empty space the tooltip text is cleared and the index reset, so
                    ' entering any item shows it again.
                    mToolTip.SetToolTip(lst, "")
                    mLastListIndex = -1
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.lstGroupFiles_MouseMove")
        End Try
    End Sub

    ''' <summary>
    ''' The Delete key follows the same confirm-then-remove path as the Remove from Group menu item.
    ''' </summary>
    Private Sub mFileList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Delete Then
            If mFileList.SelectedItems.Count > 0 Then
                Dim s As String
                If mFileList.SelectedItems.Count = 1 Then
                    s = "Are you sure you wish to remove this file from the group?"
                Else : s = "Are you sure you wish to remove these files from the group?"
                End If
                If MsgboxA(s, "Remove a File", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = Windows.Forms.DialogResult.Yes Then
                    DeleteSelectedFilesFromSeletedGroup()
                End If
                mFileList.Focus()
            End If

        End If
    End Sub

    Private Sub mFileList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Drags that carry this list's own marker are left with no effect. Others are accepted
        ' only when a target group is selected and they carry file paths or text.
        If e.Data.GetDataPresent("SourceName") = False OrElse e.Data.GetData("SourceName").ToString <> "grpFileList" Then
            If mGroupsList.SelectedItems.Count > 0 Then
                If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                    e.Effect = DragDropEffects.All
                ElseIf e.Data.GetDataPresent(DataFormats.Text) Then
                    e.Effect = DragDropEffects.All
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds dropped paths to the selected group. Windows file drops use FileDrop, and drags from
    ''' another instance of this list use the FLFILES text. Drags from this same list are ignored.
    ''' </summary>
    Private Sub mFileList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Try
            If e.Data.GetDataPresent("SourceName") = True Then
                If e.Data.GetData("SourceName").ToString = "grpFileList" Then
                    'User is dragging files within the list.
                    Exit Sub

                End If
            End If
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                If mGroupsList.SelectedItems.Count > 0 Then
                    Dim GroupName As String
                    'This brute force method seems to be the only way to do this.
                    Dim Strs() As String
                    Dim Str, DroppedPath As String
                    ' The dropped paths are copied into the 1-based form with slot 0 empty that
                    ' AddTheseFilesToThisGroup expects, skipping empty strings.
                    Dim MyFiles(0) As String
                    DroppedPath = ""

                    GroupName = mGroupsList.SelectedItems(0).Text
                    Strs = CType(e.Data.GetData(DataFormats.FileDrop), String())
                    If Strs.Length > 0 Then
                        For Each Str In Strs
                            DroppedPath = Str
                            If DroppedPath <> "" Then
                                ReDim Preserve MyFiles(UBound(MyFiles) + 1)
                                MyFiles(UBound(MyFiles)) = DroppedPath
                            End If

                        Next
                        ' SelectGroup True reselects the group and reloads its files so the
                        ' appended paths appear.
                        AddTheseFilesToThisGroup(MyFiles, GroupName, True)
                    End If

                End If
            ElseIf e.Data.GetDataPresent(DataFormats.Text) Then
                If mGroupsList.SelectedItems.Count > 0 Then
                    Dim GroupName As String
                    'This brute force method seems to be the only way to do this.
                    Dim Strs() As String
                    Dim Str, DroppedPath, DroppedText As String
                    Dim MyFiles(0) As String
                    DroppedPath = ""
                    GroupName = mGroupsList.SelectedItems(0).Text
                    DroppedText = CType(e.Data.GetData(DataFormats.Text), String)

                    ' Text that does not follow the FLFILES format gives an empty array, and
                    ' nothing is added.
                    Strs = GetFilesFromDropString(DroppedText)
                    If Strs.Length > 0 Then
                        For Each Str In Strs
                            DroppedPath = Str
                            If DroppedPath <> "" Then
                                ReDim Preserve MyFiles(UBound(MyFiles) + 1)
                                MyFiles(UBound(MyFiles)) = DroppedPath
                            End If

                        Next
                        AddTheseFilesToThisGroup(MyFiles, GroupName, True)

                    End If
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.GetSelectedFiles")
        End Try

    End Sub

    ''' <summary>
    ''' Parses "FLFILES=path|path" into a zero-based path array. Any other prefix, a missing "=", or
    ''' nothing after it returns an empty array.
    ''' </summary>
    Private Function GetFilesFromDropString(ByVal DropString As String) As String()
        Dim EqualsIndex As Int32
        Dim retVal(-1) As String
        Dim SourceName, FileStr As String
        Try
            If DropString <> "" Then
                EqualsIndex = DropString.IndexOf("=")
                ' EqualsIndex > 0 requires a non-empty prefix before "=". A string that starts
                ' with "=" is rejected.
                If EqualsIndex > 0 Then
                    SourceName = DropString.Substring(0, EqualsIndex)
                    If SourceName = "FLFILES" Then
                        ' There must be at least one character after "=". For "FLFILES=" the index
                        ' 7 is not below the length minus 1, also 7, so the result is empty.
                        If EqualsIndex < DropString.Length - 1 Then
                            FileStr = DropString.Substring(EqualsIndex + 1)
                            ' For example, "C:\a.dwg|C:\b.dwg" splits into two entries. An empty
                            ' piece such as the one from "a||b" stays in the array, and the drop
                            ' code filters it out.
                            retVal = FileStr.Split(CType("|", Char))

                        End If
                    End If
                End If
            End If
            Return retVal
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.GetFilesFromDropString")
            Return retVal
        End Try
    End Function

    Private Sub mFileList_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        mToolTip.Active = False
    End Sub

    ''' <summary>
    ''' Opens the double-clicked file's full path through ViewFile. A double-click on empty space
    ''' does nothing.
    ''' </summary>
    Private Sub mFileList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim lst As ListBox
        lst = CType(sender, ListBox)
        If lst.SelectedIndex > -1 Then
            ViewFile(CType(lst.Items(lst.SelectedIndex), List_Item).FullPath, VT.vtListOfFiles, NEW_WINDOW.NW_Decide, "")
        End If
    End Sub

    Private Sub mFileList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The press is recorded only when something is selected, so MouseMove has paths to drag.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            'Mark the mouse down for mouse move operations
            If mFileList.SelectedItems.Count > 0 Then
                LeftMouseDown = New Mouse_Down(True, e.X, e.Y)
            End If
        End If
    End Sub

    Private Sub mFileList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim i As Int32

        ' Any button release ends a possible drag, even one that never moved far enough.
        LeftMouseDown = New Mouse_Down(False)

        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                i = mFileList.IndexFromPoint(e.Location)
                If i > -1 Then
                    ' A right-click on an unselected item replaces the selection with that item. A
                    ' right-click on an already selected item keeps a multiple selection, so the
                    ' menu acts on all of it.
                    If mFileList.GetSelected(i) = False Then
                        mFileList.ClearSelected()
                        mFileList.SetSelected(i, True)
                    End If
                    CreateFileListContextMenu()
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.mFileList_MouseUp")

        End Try
    End Sub

#End Region

#Region "-- Rename Dialog  Functions:  --"

    ''' <summary>
    ''' Shows a modal name dialog and returns the typed text, "Canceled" when the dialog is not
    ''' confirmed with OK (including closing it), or "" if building it fails.
    ''' </summary>
    Private Function AskForGroupName(ByVal DisplayText As String, ByVal Title As String, Optional ByVal DefaultValue As String = "") As String
        Dim FormResults As String
        FormResults = ""
        Try

            ' A new form and controls are made on each call, and the fields point at the latest
            ' ones for the handlers below.
            mfrmNewGrp = New DevComponents.DotNetBar.Office2007Form
            With mfrmNewGrp
                .Text = Title
                .StartPosition = FormStartPosition.CenterScreen
                .Size = New System.Drawing.Size(400, 150)
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .MaximizeBox = False
                .MinimizeBox = False
                ' KeyPreview lets the form see Enter before the text box does, so Enter confirms
                ' like the OK button.
                .KeyPreview = True
            End With


            Dim DispTxt As New Label
            With DispTxt
                .AutoSize = True
                .Text = DisplayText
            End With
            mfrmNewGrp.Controls.Add(DispTxt)


            mtxtGroupName = New TextBox()
            ' SelectedText on an empty box inserts the default, so a rename starts with the
            ' current name.
            If DefaultValue <> "" Then mtxtGroupName.SelectedText = DefaultValue
            mfrmNewGrp.Controls.Add(mtxtGroupName)


            DispTxt.Location = New Point(10, 10)
            mtxtGroupName.Location = New Point(DispTxt.Left, DispTxt.Top + DispTxt.Height + 15)
            ' The box spans the client width minus the 10-pixel left margin on both sides.
            mtxtGroupName.Size = New Size(mfrmNewGrp.ClientSize.Width - (DispTxt.Left * 2), 40)


            mbOK = New DevComponents.DotNetBar.ButtonX
            mbCancel = New DevComponents.DotNetBar.ButtonX

            mfrmNewGrp.Controls.Add(mbOK)
            mfrmNewGrp.Controls.Add(mbCancel)


            With mbOK
                .Size = New System.Drawing.Size(75, 24)
                ' Centres the two 75-pixel buttons and their 25-pixel gap. For a client width of
                ' 385, OK sits at x 105 and Cancel at 205.
                .Location = New Point((mfrmNewGrp.ClientSize.Width - (mbOK.Width * 2) - 25) / 2, mtxtGroupName.Top + mtxtGroupName.Height + 20)
                .Text = "OK"
                .Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
                .ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
            End With

            With mbCancel
                .Size = mbOK.Size 'Make them the same size
                .Location = New Point(mbOK.Left + mbOK.Width + 25, mbOK.Top)
                .Text = "Cancel"
                .Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
                .ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
            End With

            AddHandler Me.mfrmNewGrp.KeyDown, AddressOf Me.mfrmNewGrp_KeyDown
            AddHandler Me.mbOK.Click, AddressOf Me.bOK_Click
            AddHandler Me.mbCancel.Click, AddressOf Me.bCancel_Click

            mfrmNewGrp.ShowDialog()
            ' The Tag is tested by reference against the same "OK" literal that bOK_Click assigns.
            If mfrmNewGrp.Tag Is "OK" Then
                FormResults = mfrmNewGrp.Controls(mfrmNewGrp.Controls.IndexOf(mtxtGroupName)).Text
            Else
                FormResults = "Canceled"
            End If
            mfrmNewGrp.Close()
            Return FormResults
        Catch ex As Exception
            HandleError(True, ex, "", "GroupsClass.AskForGroupName")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Enter is handled exactly like a click on OK.
    ''' </summary>
    Private Sub mfrmNewGrp_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then bOK_Click(Nothing, Nothing)
    End Sub

    Private Sub bOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        mfrmNewGrp.Tag = "OK"
        ' Setting DialogResult ends the modal loop, and the form stays alive.
        ' AskForGroupName can then still read the Tag and the text box before closing it.
        mfrmNewGrp.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub bCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The "Canceled" Tag makes AskForGroupName return the cancel marker.
        mfrmNewGrp.Tag = "Canceled"
        mfrmNewGrp.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

End Class
