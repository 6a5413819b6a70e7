' Lets the user search for files by wildcard pattern under a chosen location and open the matches
' in a viewer. Load builds a drop-down of locations: three special places, each usable drive, a
' Browse entry and, when it is not already listed, the current folder. Each item's Tag holds the
' path that btnSearch_Click hands to a SearchThreadClass on a new thread. The worker reports back
' through window messages that MsgFilter_MessageReceived handles; that handler is attached once in
' Activated, after Load. A pattern history, read from and written back to FLUser under
' "SearchPattern" as pipe-separated text, is shown as a borderless list under the pattern box.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO

Public Class SearchForFilesForm
    ''' <summary>
    ''' With ExactSpelling False and Unicode, the runtime binds these imports to the wide-character
    ''' W exports, so StringBuilder buffers carry UTF-16 text and sizes are counted in characters.
    ''' </summary>
    Private Const cSet As Runtime.InteropServices.CharSet = Runtime.InteropServices.CharSet.Unicode
    Private Const eSpell As Boolean = False

    ''' <summary>
    ''' Codes returned by GetDriveType; FillDriveCombo switches on them to decide whether a drive is
    ''' listed and how it is titled.
    ''' </summary>
    Public Const DRIVE_UNKNOWN As Integer = 0
    Public Const DRIVE_NO_ROOT_DIR As Integer = 1
    Public Const DRIVE_REMOVABLE As Integer = 2
    Public Const DRIVE_FIXED As Integer = 3
    Public Const DRIVE_REMOTE As Integer = 4
    Public Const DRIVE_CDROM As Integer = 5
    Public Const DRIVE_RAMDISK As Integer = 6

    ''' <summary>
    ''' Writes the volume label into lpVolumeNameBuffer; the return value is ignored, and an empty
    ''' label leads to a generic title.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetVolumeInformation", CharSet:=cSet, ExactSpelling:=eSpell)> _
    Private Shared Function GetVolumeInformation(ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As StringBuilder, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As StringBuilder, ByVal nFileSystemNameSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' Takes a root path such as "C:\", which is the form Directory.GetLogicalDrives returns.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetDriveType", CharSet:=cSet, ExactSpelling:=eSpell)> _
    Private Shared Function GetDriveType(ByVal nDrive As String) As Integer
    End Function

    ''' <summary>
    ''' Maps a local name without a trailing backslash, such as "Z:", to the remote name it is
    ''' connected to; lpnLength is passed ByRef as the buffer size in characters.
    ''' </summary>
    <DllImport("mpr.dll", EntryPoint:="WNetGetConnection", CharSet:=cSet, ExactSpelling:=eSpell)> _
    Private Shared Function WNetGetConnection(ByVal lpLocalName As String, ByVal lpRemoteName As StringBuilder, ByRef lpnLength As Integer) As Integer
    End Function

    ''' <summary>
    ''' Supplies the icons for the location items; created in Load before FillDriveCombo needs it.
    ''' </summary>
    Private Folderimages As FolderImageClass
    ''' <summary>
    ''' True from the start of a search until a done or abort message; btnSearch_Click reads it to
    ''' decide whether a click starts a search or ends the running one.
    ''' </summary>
    Private SearchInProcess As Boolean = False
    Private NeedToQuit As Boolean = False
    ''' <summary>
    ''' Worker running SearchThreadClass.GetMatchingFiles; a new thread is assigned for each search.
    ''' </summary>
    Private ThisThread As System.Threading.Thread
    ''' <summary>
    ''' Set in Activated once the message handler is attached, so the handler is added only once per
    ''' form instance.
    ''' </summary>
    Private mFormIsLoaded As Boolean = False
    ''' <summary>
    ''' Raw result of splitting the stored history; it can hold empty strings, which are skipped
    ''' when filling the list.
    ''' </summary>
    Private mSearchPatterns As String()
    ''' <summary>
    ''' Refreshed from the renderer's colour table on each activation and used to restore the button
    ''' when a search ends by message.
    ''' </summary>
    Private mSearchButtonForecolor As System.Drawing.Color
    ''' <summary>
    ''' Overlaid just below txtFilePattern as a drop-down of earlier patterns.
    ''' </summary>
    Private WithEvents mPaternListBox As System.Windows.Forms.ListBox

    Private Sub SearchForFilesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Applied before the loaded check, so each Load sets glass even when the rest is
            ' skipped.
            Me.EnableGlass = gVars.UseWindowsGlassForForms

            If mFormIsLoaded Then Return
            Me.Icon = frmMain.Icon
            Dim item1 As New DevComponents.Editors.ComboItem

            Folderimages = New FolderImageClass(gVars.FLToolsHandle)

            ' Example: stored "*.txt|*.vb" gives two entries; an empty stored string splits into
            ' one empty element, which the loop below skips, so the list starts empty.
            Dim PatternList As String = FLUser.ReadString("SearchPattern", "")
            mSearchPatterns = PatternList.Split("|"c)
            mPaternListBox = New ListBox
            Dim p1 As Point
            ' The text box's bottom-left corner is taken as a point in GroupPanel1's client area
            ' and converted through screen coordinates into form coordinates, since the list is
            ' added to the form itself.
            p1.Y = Me.txtFilePattern.Top + Me.txtFilePattern.Height
            p1.X = Me.txtFilePattern.Left
            p1 = GroupPanel1.PointToScreen(p1)
            p1 = Me.PointToClient(p1)
            With mPaternListBox
                .BorderStyle = BorderStyle.None
                .Location = p1
                .Width = txtFilePattern.Width
                .Height = 100
                ' Sorted, so patterns added later in btnSearch_Click fall into alphabetical place.
                .Sorted = True
                .Visible = False
                Dim pattern As String
                For Each pattern In mSearchPatterns
                    If pattern <> "" Then mPaternListBox.Items.Add(pattern)
                Next
            End With
            ' Living on the form, not the group panel, lets the list overlap other controls when
            ' brought to front.
            Me.Controls.Add(mPaternListBox)
            ' The field is WithEvents but the handler has no Handles clause, so the event is wired
            ' here.
            AddHandler mPaternListBox.SelectedIndexChanged, AddressOf mPaternListBox_SelectedIndexChanged
            txtFilePattern.Text = "*.*"
            cboLookIn.ItemHeight = 16
            ' DropDownList allows only listed items; other folders enter the list through the
            ' Browse entry.
            cboLookIn.DropDownStyle = ComboBoxStyle.DropDownList
            ' Must follow the creation of Folderimages, which FillDriveCombo uses for every item's
            ' image.
            Call FillDriveCombo(cboLookIn)


            ListView1.Sorting = SortOrder.None
            ListView1.View = View.Details
            LabelItem1.Text = ""
        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.SearchForFilesForm_Load")
        End Try
    End Sub

    Private Sub mPaternListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If mPaternListBox.SelectedIndex > -1 Then
            Me.txtFilePattern.Text = mPaternListBox.Items(mPaternListBox.SelectedIndex).ToString
            mPaternListBox.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Adds items in a fixed order: My Computer (Tag "All"), My Documents, Desktop, the drives in
    ''' GetLogicalDrives order, "Browse...", then the current folder if it is not already a Tag.
    ''' </summary>
    Private Sub FillDriveCombo(ByVal ThisCombo As DevComponents.DotNetBar.Controls.ComboBoxEx)

        Dim TheseDrives As String()
        Dim ThisDrive As String
        Dim Title As String
        Dim Path As String
        ' Both buffers hold 256 characters and are reused for every drive; sb.Capacity is passed
        ' as the label buffer size.
        Dim iSize As Integer = 256
        Dim VolumeLabel As String
        Dim sb As StringBuilder = New StringBuilder(iSize)
        Dim sbp As StringBuilder = New StringBuilder(iSize)
        Dim Parts As String()
        Dim sn As Integer, mcl As Integer, flgs As Integer
        Try
            Dim LookInItem As New DevComponents.Editors.ComboItem
            LookInItem.Text = "My Computer"
            LookInItem.Tag = "All"
            LookInItem.Image = Folderimages.FolderImage(FolderImageClass.FolderType.MYCOMPUTER)
            ThisCombo.Items.Add(LookInItem)

            LookInItem = New DevComponents.Editors.ComboItem
            LookInItem.Text = "My Documents"
            LookInItem.Tag = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            LookInItem.Image = Folderimages.FolderImage(FolderImageClass.FolderType.MYDOCUMENTS)
            ThisCombo.Items.Add(LookInItem)

            LookInItem = New DevComponents.Editors.ComboItem
            LookInItem.Text = "Desktop"
            LookInItem.Tag = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            LookInItem.Image = Folderimages.FolderImage(FolderImageClass.FolderType.DESKTOP)
            ThisCombo.Items.Add(LookInItem)

            TheseDrives = Directory.GetLogicalDrives
            For Each ThisDrive In TheseDrives
                Select Case GetDriveType(ThisDrive)
                    ' Unknown, rootless and RAM-disk drives are not offered as search locations.
                    Case DRIVE_UNKNOWN, DRIVE_NO_ROOT_DIR, DRIVE_RAMDISK
                        Continue For
                    Case DRIVE_REMOVABLE
                        Path = ThisDrive
                        ' The trailing backslash is removed so titles and Tags read "E:";
                        ' btnSearch_Click adds it back for any Tag ending in ":".
                        If Path.EndsWith("\") Then Path = Strings.Left(Path, Path.Length - 1)
                        GetVolumeInformation(ThisDrive, sb, sb.Capacity, sn, mcl, flgs, sbp, 0)
                        VolumeLabel = sb.ToString
                        If VolumeLabel = "" Then
                            ' A removable drive lettered A with no volume label is titled as a
                            ' floppy.
                            If (ThisDrive.StartsWith("a")) Or (ThisDrive.StartsWith("A")) Then
                                Title = "3.5 Floppy"
                            Else
                                Title = "Removable Drive"
                            End If
                        Else
                            Title = VolumeLabel
                        End If
                        ' Example: label "DATA" on "E:\" gives "DATA (E:)".
                        Title += " (" + Path + ")"
                        LookInItem = New DevComponents.Editors.ComboItem
                        LookInItem.Text = Title
                        LookInItem.Image = Folderimages.FolderImage(FolderImageClass.FolderType.HARDDRIVE)
                        LookInItem.Tag = Path
                        ThisCombo.Items.Add(LookInItem)
                        Continue For
                    Case DRIVE_FIXED
                        Path = ThisDrive
                        If Path.EndsWith("\") Then Path = Strings.Left(Path, Path.Length - 1)
                        GetVolumeInformation(ThisDrive, sb, sb.Capacity, sn, mcl, flgs, sbp, 0)
                        VolumeLabel = sb.ToString
                        If VolumeLabel = "" Then
                            Title = "Local Drive"
                        Else
                            Title = VolumeLabel
                        End If
                        Title += " (" + Path + ")"
                        LookInItem = New DevComponents.Editors.ComboItem
                        LookInItem.Text = Title
                        LookInItem.Image = Folderimages.FolderImage(FolderImageClass.FolderType.HARDDRIVE)
                        LookInItem.Tag = Path
                        ThisCombo.Items.Add(LookInItem)
                        Continue For
                    Case DRIVE_REMOTE
                        Path = ThisDrive
                        If Path.EndsWith("\") Then Path = Strings.Left(Path, Path.Length - 1)
                        ' Fills sb with the remote name, e.g. "\\fileserver\docs" for "Z:".
                        WNetGetConnection(Path, sb, iSize)
                        Title = sb.ToString
                        ' Example: "\\fileserver\docs" becomes "fileserver\docs", split into
                        ' "fileserver" and "docs", titled "DOCS on 'Fileserver' (Z:)". A remote
                        ' name not starting with "\\" is used as the title unchanged.
                        If Title.StartsWith("\\") Then
                            Title = Title.Substring(2)
                            Parts = Title.Split("\"c)
                            Title = UCase(Parts(1)) + " on " + "'" + UCase(Parts(0)(0)) + Parts(0).Substring(1) + "'" + " (" + Path + ")"
                        End If
                        LookInItem = New DevComponents.Editors.ComboItem
                        LookInItem.Text = Title
                        LookInItem.Image = Folderimages.FolderImage(FolderImageClass.FolderType.MAPPEDDRIVE)
                        LookInItem.Tag = Path
                        ThisCombo.Items.Add(LookInItem)
                        Continue For
                    ' This empty case leaves the Select and falls through to the CD-ROM code after
                    ' End Select; every other unlisted type is skipped by Case Else.
                    Case DRIVE_CDROM
                    Case Else
                        Continue For
                End Select
                ' Only CD/DVD drives reach this point; the title rules match fixed drives with a
                ' different default.
                Path = ThisDrive
                If Path.EndsWith("\") Then Path = Strings.Left(Path, Path.Length - 1)
                GetVolumeInformation(ThisDrive, sb, sb.Capacity, sn, mcl, flgs, sbp, 0)
                VolumeLabel = sb.ToString
                If VolumeLabel = "" Then
                    Title = "CD/DVD Drive"
                Else
                    Title = VolumeLabel
                End If
                Title += " (" + Path + ")"
                LookInItem = New DevComponents.Editors.ComboItem
                LookInItem.Text = Title
                LookInItem.Image = Folderimages.FolderImage(FolderImageClass.FolderType.CDROM)
                LookInItem.Tag = Path
                ThisCombo.Items.Add(LookInItem)
            Next
            ' Marker item; selecting it opens a folder dialog in cboLookIn_SelectedIndexChanged.
            LookInItem = New DevComponents.Editors.ComboItem
            LookInItem.Text = "Browse..."
            LookInItem.Tag = "Browse"
            ThisCombo.Items.Add(LookInItem)

            Dim CurrentPath As String

            ' The current folder is taken from DirPanel when it exists, otherwise from the
            ' process's current directory.
            If Not DirPanel Is Nothing Then
                CurrentPath = DirPanel.CurrentPath
            Else
                CurrentPath = CurDir()
            End If
            If CurrentPath.EndsWith("\") Then CurrentPath = Strings.Left(CurrentPath, CurrentPath.Length - 1)
            ' Added and selected only when no Tag already matches. Example: "C:\" trims to "C:",
            ' which matches the drive item, so nothing is added and nothing is selected here.
            ' "C:\Work\Src" is added with the text "Src".
            If Not ItemIsInList(CurrentPath) Then
                LookInItem = New DevComponents.Editors.ComboItem
                LookInItem.Text = CurrentPath.Substring(CurrentPath.LastIndexOf("\") + 1)
                LookInItem.Tag = CurrentPath
                LookInItem.Image = Folderimages.FolderImage(FolderImageClass.FolderType.FOLDERCLOSED)
                ThisCombo.Items.Add(LookInItem)
                ThisCombo.SelectedItem = LookInItem
            End If
            Application.DoEvents()

        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.FillDriveCombo")
        End Try
    End Sub

    ''' <summary>
    ''' Selecting the Browse marker shows a folder dialog; a new folder is appended and selected,
    ''' which raises this event again for an ordinary item.
    ''' </summary>
    Private Sub cboLookIn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLookIn.SelectedIndexChanged
        Try
            If CType(cboLookIn.Items(cboLookIn.SelectedIndex), DevComponents.Editors.ComboItem).Tag Is "Browse" Then
                Dim iBrowse As New FolderBrowserDialog
                iBrowse.ShowNewFolderButton = False
                If iBrowse.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' Folders already present by Tag are not added again.
                    If Not ItemIsInList(iBrowse.SelectedPath) Then
                        Dim ibrowseitem As New DevComponents.Editors.ComboItem
                        ibrowseitem.Text = iBrowse.SelectedPath.Substring(iBrowse.SelectedPath.LastIndexOf("\") + 1)
                        ibrowseitem.Tag = iBrowse.SelectedPath
                        ibrowseitem.Image = Folderimages.FolderImage(FolderImageClass.FolderType.FOLDERCLOSED)
                        cboLookIn.Items.Add(ibrowseitem)
                        cboLookIn.SelectedItem = ibrowseitem
                    End If
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.cboLookIn_SelectedIndexChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Compares the path, with one trailing backslash removed, to each item's Tag as a
    ''' case-sensitive string, so "c:" does not match "C:". Any exception is reported and treated as
    ''' not found.
    ''' </summary>
    Private Function ItemIsInList(ByVal ThisPath As String) As Boolean
        Try
            If ThisPath.EndsWith("\") Then ThisPath = Strings.Left(ThisPath, ThisPath.Length - 1)
            Dim c1 As Integer
            For c1 = 0 To cboLookIn.Items.Count - 1
                If CStr(CType(cboLookIn.Items(c1), DevComponents.Editors.ComboItem).Tag) = ThisPath Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.ItemIsInList")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Serves as both start and stop: while a search runs the button reads "End Search" and a click
    ''' ends it.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click

        Dim SearchFolder As String
        Dim Pattern As String
        Dim tCount As Integer
        Dim FoundIt As Boolean

        Try
            mPaternListBox.Visible = False

            ' Second click during a search: clears the state, restores the button and aborts the
            ' worker before any new search starts.
            If SearchInProcess Then
                SearchInProcess = False
                NeedToQuit = True
                Me.btnSearch.Text = "Search"
                Me.btnSearch.ForeColor = Color.CornflowerBlue
                If Not ThisThread Is Nothing Then ThisThread.Abort()
                LabelItem1.Text = "User Aborted."
                Exit Sub
            End If
            Me.ListView1.Items.Clear()

            ' The button switches to "End Search" here, before the location and pattern are
            ' checked.
            SearchInProcess = True
            Me.btnSearch.Text = "End Search"
            Me.btnSearch.ForeColor = Color.Red

            If cboLookIn.SelectedItem Is Nothing Then Exit Sub
            Pattern = txtFilePattern.Text
            ' An empty pattern is replaced by "*.*" in both the search and the text box.
            If Pattern = "" Then
                Pattern = "*.*"
                txtFilePattern.Text = "*.*"
            End If
            ' Case-insensitive check, so "*.TXT" does not add a second entry beside "*.txt"; a new
            ' pattern joins the history saved on close.
            For tCount = 0 To mPaternListBox.Items.Count - 1
                If LCase(CStr(mPaternListBox.Items(tCount))) = LCase(Pattern) Then
                    FoundIt = True
                    Exit For
                End If
            Next
            If Not FoundIt Then
                mPaternListBox.Items.Add(Pattern)
            End If

            ' The selected item's Tag is the search root; "All" from My Computer is passed
            ' unchanged.
            SearchFolder = CType(cboLookIn.SelectedItem, DevComponents.Editors.ComboItem).Tag.ToString
            If SearchFolder = "" Then Exit Sub
            ' Example: Tag "C:" becomes "C:\", so the search starts at the drive root.
            If SearchFolder.EndsWith(":") Then SearchFolder = SearchFolder + "\"

            Application.DoEvents()

            ' The worker gets the form's handle so it can post messages back, plus the result
            ' list, the status label, the root and the pattern.
            Dim Searcher As New SearchThreadClass(Me.Handle, ListView1, LabelItem1, SearchFolder, Pattern)
            ' GetMatchingFiles runs off the UI thread; results arrive through
            ' MsgFilter_MessageReceived.
            ThisThread = New System.Threading.Thread(AddressOf Searcher.GetMatchingFiles)
            ThisThread.Start()

        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.btnSearch_Click")
        End Try
    End Sub

    ''' <summary>
    ''' View is enabled only while at least one result is selected.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedItems.Count > 0 Then
            Me.btnView.Enabled = True
        Else
            Me.btnView.Enabled = False
        End If
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Try
            If ListView1.SelectedItems.Count = 1 Then
                ' The full path joins the directory column, item 1, with the file name in the
                ' item's text.
                ViewFile(ListView1.SelectedItems(0).SubItems(1).Text + "\" + ListView1.SelectedItems(0).Text, VT.NotSet, NEW_WINDOW.NW_Decide, "")
            End If
            ListView1.Focus()
        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.ListView1_DoubleClick")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        mPaternListBox.Visible = False
        ' Setting DialogResult closes the form when it is shown modally.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click

        Try
            mPaternListBox.Visible = False
            Dim ThisFile As String
            ' One selected result uses the single-path ViewFile; several are collected into an
            ' array for the array overload.
            If ListView1.SelectedItems.Count = 1 Then
                ThisFile = ListView1.SelectedItems(0).SubItems(1).Text + "\" + ListView1.SelectedItems(0).Text
                ViewFile(ThisFile, VT.NotSet, NEW_WINDOW.NW_Decide, "")
            ElseIf ListView1.SelectedItems.Count > 1 Then
                Dim tCount As Integer
                Dim FileLoad() As String = New String() {}
                For tCount = 0 To ListView1.SelectedItems.Count - 1
                    ' The array starts empty, UBound -1, and grows by one element per selected
                    ' item.
                    ReDim Preserve FileLoad(UBound(FileLoad) + 1)
                    ThisFile = ListView1.SelectedItems(tCount).SubItems(1).Text + "\" + ListView1.SelectedItems(tCount).Text
                    FileLoad(UBound(FileLoad)) = ThisFile
                Next
                ViewFile(FileLoad, VT.NotSet)
            End If
            ListView1.Focus()
        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.btnView_Click")
        End Try
    End Sub

    Private Sub SearchForFilesForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ' The orange button text colour is read on each activation; the message handler below
            ' is attached only on the first.
            Dim r1 As DevComponents.DotNetBar.Rendering.Office2007Renderer = CType(DevComponents.DotNetBar.Rendering.GlobalManager.Renderer, DevComponents.DotNetBar.Rendering.Office2007Renderer)
            mSearchButtonForecolor = r1.ColorTable.ButtonItemColors("OrangeWithBackground").Default.Text
            If mFormIsLoaded Then Return
            AddHandler MsgWindow.MessageReceived, AddressOf MsgFilter_MessageReceived
            mFormIsLoaded = True
        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.Form1_Activated")
        End Try
    End Sub
    ''' <summary>
    ''' Handles the worker's messages: abort and done end the search and reset the button;
    ''' update-label and accept-file carry a string in wParam.
    ''' </summary>
    Private Sub MsgFilter_MessageReceived(ByVal Message As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr)

        Try
            ' A message posted from the search thread is handled on the form's own thread, in order.
            If Me.InvokeRequired Then Me.BeginInvoke(New Action(Sub() MsgFilter_MessageReceived(Message, wParam, lParam))) : Return
            Dim ThisFile As String
            Select Case Message
                Case CInt(gVars.MessageConsts.USERABORT)
                    LabelItem1.Text = "Task Aborted."
                    SearchInProcess = False
                    NeedToQuit = True
                    Me.btnSearch.Text = "Search"
                    Me.btnSearch.ForeColor = mSearchButtonForecolor
                    If Not ThisThread Is Nothing Then ThisThread.Abort()
                Case gVars.MessageConsts.SEARCHDONE
                    ' The count is the number of items in the list when the done message is
                    ' handled.
                    LabelItem1.Text = "Found " & ListView1.Items.Count & " files."
                    SearchInProcess = False
                    NeedToQuit = True
                    Me.btnSearch.Text = "Search"
                    Me.btnSearch.ForeColor = mSearchButtonForecolor
                    If Not ThisThread Is Nothing Then ThisThread.Abort()
                Case gVars.MessageConsts.SEARCHUPDATELABEL
                    ' wParam points to an unmanaged Unicode string; it is read and then released
                    ' with FreeHGlobal, so the sender must allocate it from the global heap and
                    ' must not free it itself.
                    ThisFile = Marshal.PtrToStringUni(wParam)
                    Marshal.FreeHGlobal(wParam)
                    LabelItem1.Text = ThisFile
                Case gVars.MessageConsts.SEARCHACCEPTFILE
                    ThisFile = Marshal.PtrToStringUni(wParam)
                    Marshal.FreeHGlobal(wParam)
                    ' Example: "C:\Docs\a.txt" gives name "a.txt" and directory "C:\Docs\".
                    Dim lv As New ListViewItem(System.IO.Path.GetFileName(ThisFile))
                    lv.SubItems.Add(System.IO.Path.GetDirectoryName(ThisFile) + "\")
                    ListView1.Items.Add(lv)
            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.MsgFilter_MessageReceived")
        End Try
    End Sub

    Private Sub SearchForFilesForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Any running worker is aborted as the form closes; exceptions here are swallowed.
            If Not ThisThread Is Nothing Then ThisThread.Abort()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only the first column toggles sorting: the first click sets Ascending, and later clicks
    ''' alternate Descending and Ascending. ListView sorts by item text, the file name.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Dim index As Integer = e.Column
        Select Case index
            Case 0
                Select Case Me.ListView1.Sorting
                    Case SortOrder.None
                        Me.ListView1.Sorting = SortOrder.Ascending
                    Case SortOrder.Ascending
                        Me.ListView1.Sorting = SortOrder.Descending
                    Case SortOrder.Descending
                        Me.ListView1.Sorting = SortOrder.Ascending
                End Select
        End Select
    End Sub

    Private Sub txtFilePattern_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilePattern.TextChanged
        ' Typing or picking a history entry hides the list.
        mPaternListBox.Visible = False
    End Sub

    Private Sub txtFilePattern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilePattern.Click
        ' The history is shown only when it has entries; BringToFront keeps it above neighbouring
        ' controls.
        If mPaternListBox.Items.Count > 0 Then
            mPaternListBox.Visible = True
            mPaternListBox.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Joins non-empty history entries with "|" in the list's sorted order, e.g. "*.txt" and "*.vb"
    ''' give "*.txt|*.vb", the form that Load splits back apart.
    ''' </summary>
    Private Sub SearchForFilesForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            Dim pList As String = ""
            Dim tCount As Integer
            For tCount = 0 To mPaternListBox.Items.Count - 1
                If mPaternListBox.Items(tCount) Is "" Then
                ElseIf pList <> "" Then
                    pList += "|" + CStr(mPaternListBox.Items(tCount))
                Else
                    pList = mPaternListBox.Items(tCount).ToString
                End If
            Next
            FLUser.WriteString("SearchPattern", pList)
        Catch ex As Exception
            HandleError(True, ex, "", "SearchForFilesForm.SearchForFilesForm_Closed")
        End Try
    End Sub

    Private Sub cboLookIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLookIn.Click
        ' Clicks on other parts of the form hide the history list, as a drop-down would.
        mPaternListBox.Visible = False
    End Sub

    Private Sub GroupPanel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupPanel1.Click
        mPaternListBox.Visible = False
    End Sub

    Private Sub GroupPanel2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupPanel2.Click
        mPaternListBox.Visible = False
    End Sub

    Private Sub SearchForFilesForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        mPaternListBox.Visible = False
    End Sub

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        mPaternListBox.Visible = False
    End Sub

    Private Sub PanelEx1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelEx1.Click

    End Sub
End Class
