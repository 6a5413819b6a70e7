Imports System.Runtime.InteropServices

''' <summary>
''' Shows a folder's drawings as a scrolling grid of PictureItem thumbnails read from the catalog
''' database. When a folder can't be shown that way, it shows a message page with catalog buttons
''' instead. m.IsPresentingBitmaps records which of the two layouts is current, and each resize
''' rebuilds that one. It also keeps a table of the folder catalog tasks started from here and
''' launches the external catalog executable.
''' </summary>
Public Class FLBitmapClass
    Private Const cSet As CharSet = CharSet.Unicode
    Private Const eSpell As Boolean = False
    Private mParent As DevComponents.DotNetBar.PanelDockContainer
    ''' <summary>
    ''' Filled into the parent container. The directory strip, scrollbar, button strip, footer,
    ''' catalog page controls and every picture item are its children, so its size drives both
    ''' layouts.
    ''' </summary>
    Private WithEvents mDisplayPanel As DevComponents.DotNetBar.PanelEx
    Private WithEvents mButtonPanel As DevComponents.DotNetBar.PanelEx
    Private WithEvents mScrollBar As VScrollBar
    Private WithEvents mProgressBar As DevComponents.DotNetBar.Controls.ProgressBarX
    Private mtxtCatalogFolder As Label
    Private mlblCatalogHeader As Label
    Private mtxtCatalogAll As Label
    Private mlblFooter As Label
    Private WithEvents mbtnCatalogFolder As DevComponents.DotNetBar.ButtonX
    Private WithEvents mbtnCatalogAll As DevComponents.DotNetBar.ButtonX
    Private WithEvents mbtnEndCatalog As DevComponents.DotNetBar.ButtonX
    Private WithEvents mbtnCatalogFolderGraphic As DevComponents.DotNetBar.ButtonX
    Private WithEvents mbtnCatalogAllGraphic As DevComponents.DotNetBar.ButtonX
    Private mPicturBoxArray() As Panel
    Private mBitmapWidth As Integer
    Private mBitmapHeight As Integer
    Private mBitmapBackground As Color
    Private mBitmapForground As Color
    Private mBitMapChannel As Integer = 0
    ''' <summary>
    ''' The three placeholder images are drawn lazily at the bitmap size and colours current at that
    ''' moment, then shared by every box that needs them. The unsupported and uncataloged ones are
    ''' disposed when a new folder is displayed, so they are redrawn for that folder.
    ''' </summary>
    Private mUnsupportedBitmap As Bitmap
    Private mUncatalogedBitmap As Bitmap
    Private mSupportedInProBitmap As Bitmap
    ''' <summary>
    ''' Set once a file list has been drawn into the grid; Clear resets it. SetUpPictureBoxGrid
    ''' refills thumbnails after a change of grid shape only while this is True.
    ''' </summary>
    Private FilesAreBeingDisplayed As Boolean
    ''' <summary>
    ''' One-based: slot 0 is never filled. Index i here matches the ListIndex of the picture item
    ''' showing file i and the values returned by SelectedIndexes.
    ''' </summary>
    Private mFileList() As FILE_LIST_W_INFO
    Private mFileLables() As Label
    ''' <summary>
    ''' While True, the panel resize handler only records the new size and rebuilds nothing. It is
    ''' set during construction and by callers through IgnoreResizeEvent.
    ''' </summary>
    Private mIgnoreResizeEvent As Boolean
    Private m As VARS
    Private mToolTip As ToolTip
    Private mCBObj As PictureDBLibrary.PictureClass
    Private mHadError As Boolean = False
    Private mDirTreeObj As DirTreeClass
    Private mDirPanel As DevComponents.DotNetBar.ExpandablePanel
    ''' <summary>
    ''' Catalog tasks started from this view. Slot 0 is a placeholder created in the constructor and
    ''' real tasks start at 1. A cancelled or removed task keeps its slot with an empty Folder, so
    ''' the indexes handed to the external process keep pointing at the same entries.
    ''' </summary>
    Private mFoldersBeingCataloged() As CATALOG_TASK
    Private mMessageWindowClass As String
    ''' <summary>
    ''' The grid's picture items in row-major order. It starts empty (upper bound -1) and is grown
    ''' or shrunk by SetUpPictureBoxGrid to NumRows times NumCols items.
    ''' </summary>
    Private mPictureArray() As PictureItem
    Private WithEvents mContextMenu As System.Windows.Forms.ContextMenu
    Private mMouseDelta As Integer
    ''' <summary>
    ''' The first three are the Windows virtual-key codes for Shift, Ctrl and Alt. The click handler
    ''' compares the key code the picture item reports against these and against VK_RIGHT_CLICK.
    ''' </summary>
    Private Const VK_SHIFT As Integer = &H10
    Private Const VK_CONTROL As Integer = &H11
    Private Const VK_MENU As Integer = &H12
    Private Const VK_RIGHT_CLICK As Integer = 9999
    Private mLastSelectedIndex As Integer 'contains the index of the last clicked pictureObject
    ''' <summary>
    ''' Records a left-button press on a picture item so MouseMove can start a drag once the pointer
    ''' has travelled far enough.
    ''' </summary>
    Private LeftMouseDown As Mouse_Down
    ''' <summary>
    ''' Chooses the drag payload: a real file-drop list when True, otherwise a text string prefixed
    ''' with FLFILES=.
    ''' </summary>
    Private mFileCopyIsAllowed As Boolean

    ''' <summary>
    ''' Win32 PostMessage. It is used here only to ask a running catalog task to stop; it queues the
    ''' message and returns without waiting.
    ''' </summary>
    Private Declare Unicode Function PostMessage Lib "user32.dll" _
                                    Alias "PostMessage" (ByVal hWnd As IntPtr, _
                                                         ByVal Msg As Int32, _
                                                         ByVal wParam As IntPtr, _
                                                         ByVal lParam As IntPtr) As Integer

    ''' <summary>
    ''' Result of looking up one file's thumbnail: the image to show, plus the flags that decide its
    ''' placeholder, the red out-of-date footer and whether View and Print stay enabled.
    ''' </summary>
    Private Structure BITMAP_RECORD
        Dim Bitmap As Bitmap 'If equal to MustPayVBCAD then the drawing is supported in pro version only
        Dim Cataloged As Boolean
        Dim OutOfDate As Boolean
        Dim FileTypeSupported As Boolean
    End Structure
    ''' <summary>
    ''' One entry in mFoldersBeingCataloged. Lookups lower-case the folder and add a trailing
    ''' backslash before an exact string compare, so Folder must be stored in that form to match.
    ''' </summary>
    Public Structure CATALOG_TASK
        Dim Folder As String
        Dim Task_Window As IntPtr
        Dim PercentComplete As Integer
    End Structure
    ''' <summary>
    ''' One displayed file: a bare file name with no folder, and its selection state, kept in
    ''' file-list order.
    ''' </summary>
    Public Structure FILE_LIST_W_INFO
        Dim FileName As String
        Dim IsSelected As Boolean
    End Structure
    ''' <summary>
    ''' Shared layout and status values. ListStartIndex is the one-based file shown in the first
    ''' box. NumRows counts a partly visible last row, while NumCompleteRows does not. PanelWidth
    ''' and PanelHeight stay 0 until a size is known, and the grid is not laid out until both are
    ''' set.
    ''' </summary>
    Private Structure VARS
        Dim NumRows As Integer
        Dim NumCompleteRows As Integer
        Dim NumCols As Integer
        Dim NumFiles As Integer
        Dim CurFolder As String
        Dim ListStartIndex As Integer
        Dim ListLastIndex As Integer
        Dim PanelWidth As Integer
        Dim PanelHeight As Integer
        Dim Initialized As Boolean
        Dim BitmapDBPath As String
        Dim BitmapDBName As String
        Dim BitmapDBExists As Boolean
        Dim BitMapDBIsOpen As Boolean
        Dim WaitingForScrollEnd As Boolean
        Dim WaitingForThumbScrollEnd As Boolean
        Dim CreateBitmapEXE As String
        Dim OkToCatalog As Boolean
        Dim IsPresentingBitmaps As Boolean
    End Structure
    ''' <summary>
    ''' Holds whether a left-button press is pending and where it happened, in the picture item's
    ''' coordinates from MouseEventArgs.
    ''' </summary>
    Private Class Mouse_Down
        Private mMouseIsDown As Boolean = False
        Private m_X As Single = 0.0
        Private m_Y As Single = 0.0
        Public Property MouseIsDown() As Boolean
            Get
                Return mMouseIsDown
            End Get
            Set(ByVal value As Boolean)
                mMouseIsDown = value
            End Set
        End Property
        Public Property X() As Single
            Get
                Return m_X
            End Get
            Set(ByVal value As Single)
                m_X = value
            End Set
        End Property
        Public Property Y() As Single
            Get
                Return m_Y
            End Get
            Set(ByVal value As Single)
                m_Y = value
            End Set
        End Property
        Public Sub New(ByVal MouseIsDown As Boolean, Optional ByVal X As Single = 0.0, Optional ByVal Y As Single = 0.0)
            mMouseIsDown = MouseIsDown
            m_X = X
            m_Y = Y
        End Sub
    End Class
    ''' <summary>
    ''' Width and Height give the starting panel size. If either is not positive, the panel takes
    ''' the parent's size but PanelWidth and PanelHeight stay 0, so the grid is not laid out until
    ''' the first resize event supplies them. BitmapSize is the thumbnail size until a folder's
    ''' catalog entry replaces it.
    ''' </summary>
    Public Sub New(ByVal Parent As DevComponents.DotNetBar.PanelDockContainer, ByVal Width As Integer, ByVal Height As Integer, ByVal BitmapSize As Size, ByVal HasCatalogPermission As Boolean)
        Try
            mMessageWindowClass = "FL15_CREATE_BM"
            m.CreateBitmapEXE = "NorveVia.exe"
            m.IsPresentingBitmaps = False
            LeftMouseDown = New Mouse_Down(False)
            mCBObj = New PictureDBLibrary.PictureClass
            ' If the picture library reports an error on creation, construction stops here with
            ' HadError set and no controls built. Callers must check HadError before using the
            ' object.
            If mCBObj.GetLastError.Number <> PictureDBLibrary.PictureClass.ERR_NUMBER.eNoError Then
                mHadError = True
                Exit Sub
            End If
            ' Decides whether the options page offers the catalog buttons or only a permission
            ' message.
            m.OkToCatalog = HasCatalogPermission
            ' Creates only placeholder slot 0; task slots begin at 1.
            ReDim mFoldersBeingCataloged(0)
            If TextMeasurer Is Nothing Then
                TextMeasurer = New MeasureTextClass()
            End If
            ' Suppresses resize-driven layout while the controls are being created and docked.
            mIgnoreResizeEvent = True
            mParent = Parent
            mParent.Visible = True
            mParent.AutoScroll = False
            mDisplayPanel = New DevComponents.DotNetBar.PanelEx
            With mDisplayPanel
                .Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
                .Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
                .ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
            End With
            mDisplayPanel.Location = New Point(0, 0)
            If Width > 0 And Height > 0 Then
                m.PanelWidth = Width
                m.PanelHeight = Height
                mDisplayPanel.Size = New Size(Width, Height)
            Else
                mDisplayPanel.Size = mParent.Size
            End If
            ' Docking to fill overrides the size set just above, so that explicit size matters
            ' only until the parent lays the panel out.
            mDisplayPanel.Dock = DockStyle.Fill
            mScrollBar = New VScrollBar
            mDisplayPanel.Controls.Add(mScrollBar)
            ' The handler methods have no Handles clause, so these events are wired here
            ' explicitly.
            AddHandler mDisplayPanel.Resize, AddressOf mDisplayPanel_Resize
            AddHandler mScrollBar.ValueChanged, AddressOf mScrollBar_ValueChanged
            AddHandler mDisplayPanel.MouseWheel, AddressOf mDisplayPanel_MouseWheel

            mBitmapWidth = BitmapSize.Width
            mBitmapHeight = BitmapSize.Height

            ' An empty array (upper bound -1), so the first grid setup creates every picture item.
            ReDim mPictureArray(-1)

            mParent.Controls.Add(mDisplayPanel)
            ' Kept inactive until the pointer enters a picture item.
            mToolTip = New System.Windows.Forms.ToolTip()
            mToolTip.Active = False

            mIgnoreResizeEvent = False

            'Initialize our scrollbar to a 100 no matter what and set our min to 0
            mScrollBar.Minimum = 0
            mScrollBar.Maximum = 100

            ' Base name of the catalog database. BitmapDBPath and the display code look for this
            ' name with a .dbf extension.
            m.BitmapDBName = "norvevia"

            ' Shared by every picture item. Order matters: Popup enables or disables items 0 and 1
            ' by position, which are View and Print as added here.
            mContextMenu = New System.Windows.Forms.ContextMenu
            AddHandler mContextMenu.Popup, AddressOf mContextMenu_Popup
            mContextMenu.MenuItems.Add("View", New System.EventHandler(AddressOf mContextMenu_View))
            mContextMenu.MenuItems.Add("Print", New System.EventHandler(AddressOf mContextMenu_Print))

            ' IsPresentingBitmaps was set False above, so construction always builds the catalog
            ' page. The grid is built only when a cataloged folder is displayed.
            If m.IsPresentingBitmaps = True Then
                SetUpPictureBoxGrid()
            Else
                SetUpCatalogPage()
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.New")
        End Try

    End Sub
    ''' <summary>
    ''' Each wheel event moves one row whatever the size of Delta; see Scroll.
    ''' </summary>
    Private Sub mDisplayPanel_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        Scroll(e.Delta)
    End Sub

    ''' <summary>
    ''' Starts the catalog program for the current folder in its interactive mode, the same as the
    ''' Run Catalog Program buttons.
    ''' </summary>
    Public Sub LaunchCatalogExe()
        CatalogAll()
    End Sub
    Public ReadOnly Property HadError() As Boolean
        Get
            HadError = mHadError
        End Get

    End Property
    ''' <summary>
    ''' Default property, so obj(i) returns task i's folder. Valid indexes run from 1 to the upper
    ''' bound; slot 0 and out-of-range indexes give an empty string rather than throwing.
    ''' </summary>
    Default Public ReadOnly Property CatalogTaskFolder(ByVal TaskIndex As Integer) As String
        Get
            If TaskIndex > 0 And TaskIndex <= UBound(mFoldersBeingCataloged) Then
                CatalogTaskFolder = mFoldersBeingCataloged(TaskIndex).Folder
            Else
                CatalogTaskFolder = ""
            End If
        End Get

    End Property
    ''' <summary>
    ''' Blanks the folder instead of removing the slot, so the indexes of other tasks do not shift.
    ''' A blank folder matches no lookup, so that folder stops showing the in-progress page.
    ''' </summary>
    Public Sub RemoveCatalogTask(ByVal TaskIndex As Integer)
        If TaskIndex > 0 And TaskIndex <= UBound(mFoldersBeingCataloged) Then
            mFoldersBeingCataloged(TaskIndex).Folder = ""
        End If
    End Sub
    ''' <summary>
    ''' Progress of task i as set by the caller; out-of-range reads return 0 and writes are ignored.
    ''' PresentInProgressPage copies this value into the progress bar when the page is shown.
    ''' </summary>
    Public Property CatalogTaskPercentComplete(ByVal TaskIndex As Integer) As Integer
        Get
            If TaskIndex > 0 And TaskIndex <= UBound(mFoldersBeingCataloged) Then
                CatalogTaskPercentComplete = mFoldersBeingCataloged(TaskIndex).PercentComplete
            Else
                CatalogTaskPercentComplete = 0
            End If
        End Get
        Set(ByVal Value As Integer)
            If TaskIndex > 0 And TaskIndex <= UBound(mFoldersBeingCataloged) Then
                mFoldersBeingCataloged(TaskIndex).PercentComplete = Value
            End If
        End Set

    End Property
    ''' <summary>
    ''' Window of the running catalog task, used by Cancel to post the kill message. IntPtr.Zero
    ''' means unknown, in which case Cancel only forgets the task.
    ''' </summary>
    Public Property CatalogTaskWindowHandle(ByVal TaskIndex As Integer) As IntPtr
        Get
            If TaskIndex > 0 And TaskIndex <= UBound(mFoldersBeingCataloged) Then
                CatalogTaskWindowHandle = mFoldersBeingCataloged(TaskIndex).Task_Window
            Else
                CatalogTaskWindowHandle = IntPtr.Zero
            End If
        End Get
        Set(ByVal Value As IntPtr)
            If TaskIndex > 0 And TaskIndex <= UBound(mFoldersBeingCataloged) Then
                mFoldersBeingCataloged(TaskIndex).Task_Window = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Moves the scrollbar by one row, kept within 0 to Maximum. A positive MouseDelta scrolls up;
    ''' zero or negative scrolls down. Changing Value raises ValueChanged, which redraws the grid
    ''' from the new row. Does nothing while the scrollbar is hidden.
    ''' </summary>
    Public Sub Scroll(ByVal MouseDelta As Integer)
        Try
            DebugOutput("Sub Scroll")
            If (mScrollBar Is Nothing) Then Exit Sub
            If Not mScrollBar.Visible Then
                Exit Sub
            End If
            If MouseDelta > 0 Then
                If mScrollBar.Value > 0 Then
                    mScrollBar.Value -= 1
                End If
            Else
                If mScrollBar.Value < mScrollBar.Maximum Then
                    mScrollBar.Value += 1
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.Scroll")
        End Try
    End Sub
    Public WriteOnly Property TaskProgress() As Integer

        Set(ByVal NewValue As Integer)
            ' Values of 101 or more are ignored and leave the bar unchanged.
            If Val(NewValue) < 101 Then
                DebugOutput("TaskProgress: " & NewValue)
                mProgressBar.Text = NewValue.ToString & " %"
                DebugOutput("mProgressBar.Text: " & mProgressBar.Text)
                mProgressBar.Value = NewValue
                ' Lets the bar repaint at once even when this is called from a busy loop on the UI
                ' thread.
                System.Windows.Forms.Application.DoEvents()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting the path adds a trailing backslash and sets BitmapDBExists only when the folder
    ''' exists and holds BitmapDBName plus .dbf. For example, C:\Db becomes C:\Db\ and the file
    ''' checked is C:\Db\ plus that name. A missing folder leaves the path stored as given, with
    ''' BitmapDBExists False.
    ''' </summary>
    Public Property BitmapDBPath() As String
        Get
            BitmapDBPath = m.BitmapDBPath
        End Get
        Set(ByVal NewValue As String)
            Try
                m.BitmapDBPath = NewValue
                m.BitmapDBExists = False
                If m.BitmapDBPath <> "" Then
                    If IO.Directory.Exists(m.BitmapDBPath) Then
                        If m.BitmapDBPath.EndsWith("\") = False Then
                            m.BitmapDBPath = m.BitmapDBPath & "\"
                        End If
                        If IO.File.Exists(m.BitmapDBPath & m.BitmapDBName & ".dbf") Then
                            m.BitmapDBExists = True
                        End If
                    End If
                End If
            Catch ex As Exception
                HandleError(True, ex, , "FLBitmapClass.BitmapDBPath.Set")
            End Try

        End Set
    End Property
    ''' <summary>
    ''' Accepts only an existing directory and stores it with a trailing backslash. Empty or
    ''' nonexistent values leave the current folder unchanged.
    ''' </summary>
    Public Property CurrentFolder() As String
        Get
            CurrentFolder = m.CurFolder
        End Get
        Set(ByVal NewValue As String)
            If NewValue <> "" Then
                If IO.Directory.Exists(NewValue) Then
                    m.CurFolder = NewValue
                    If m.CurFolder.EndsWith("\") = False Then
                        m.CurFolder = m.CurFolder & "\"
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the one-based indexes of every selected file. Slot 0 of the result is a 0 filler, so
    ''' the array is never empty and callers read from index 1. For example, files 2 and 5 selected
    ''' gives {0, 2, 5}.
    ''' </summary>
    Public ReadOnly Property SelectedIndexes() As Integer()
        Get
            Dim SelectedItems() As Integer = New Integer(0) {}
            If mFileList IsNot Nothing Then
                For i As Integer = 1 To UBound(mFileList)
                    If mFileList(i).IsSelected Then
                        ReDim Preserve SelectedItems(UBound(SelectedItems) + 1)
                        SelectedItems(UBound(SelectedItems)) = i
                    End If
                Next i
            End If
            SelectedIndexes = SelectedItems
        End Get
    End Property
    Public WriteOnly Property IgnoreResizeEvent() As Boolean
        Set(ByVal NewValue As Boolean)
            mIgnoreResizeEvent = NewValue
        End Set
    End Property
    ''' <summary>
    ''' Public re-layout. It rebuilds whichever layout is current, then, for the grid, shows the
    ''' scrollbar only when there are at least as many files as picture boxes, since the upper bound
    ''' is one less than the box count.
    ''' </summary>
    Public Sub Resize()
        Try
            DebugOutput("In FLBitmapClass.Resize")

            mDisplayPanel.AutoScroll = False


            If m.IsPresentingBitmaps = True Then
                SetUpPictureBoxGrid()
            Else

                SetUpCatalogPage()
            End If
            If m.IsPresentingBitmaps = True Then

                If m.NumFiles > UBound(mPictureArray) Then

                    mScrollBar.Minimum = 0
                    ' One scroll step per row of NumCols files, plus one. CInt rounds halves to
                    ' even, so 50 files in 4 columns gives 12 + 1 = 13.
                    mScrollBar.Maximum = CInt(m.NumFiles / m.NumCols) + 1
                    mScrollBar.Visible = True

                Else
                    mScrollBar.Visible = False
                End If
            Else
                ' The message page scrolls as a whole so long wrapped texts stay reachable.
                mDisplayPanel.AutoScroll = True
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.Resize")
        End Try
    End Sub
    ''' <summary>
    ''' Resets to a blank view. It forgets the folder and the file list (leaving just slot 0) and
    ''' hides every picture item, the scrollbar, the message controls, the button strip and the
    ''' footer. Controls are hidden, not disposed, so the pages reuse them.
    ''' </summary>
    Public Sub Clear()
        Try

            FilesAreBeingDisplayed = False
            m.ListStartIndex = 0
            m.ListLastIndex = 0
            m.CurFolder = ""
            ReDim mFileList(0)
            If mPictureArray IsNot Nothing Then
                For i As Integer = 0 To UBound(mPictureArray)
                    mPictureArray(i).Visible = False
                Next i
            End If

            If mScrollBar IsNot Nothing Then
                mScrollBar.Visible = False
            End If
            ' All message-page controls are created together with the header, so testing the
            ' header covers them all.
            If mlblCatalogHeader IsNot Nothing Then
                mlblCatalogHeader.Visible = False
                mtxtCatalogFolder.Visible = False
                mbtnCatalogFolder.Visible = False
                mtxtCatalogAll.Visible = False
                mbtnCatalogAll.Visible = False
                mProgressBar.Visible = False
                mbtnEndCatalog.Visible = False

            End If
            ' The button strip is created together with this button, so the button's existence
            ' implies the strip's.
            If mbtnCatalogFolderGraphic IsNot Nothing Then
                mButtonPanel.Visible = False
            End If

            If Not mlblFooter Is Nothing Then
                mlblFooter.Visible = False
            End If
            ' Lets the hidden controls repaint before the next page is drawn.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.Clear")
        End Try

    End Sub
    ''' <summary>
    ''' Chooses the page for a folder in priority order: a running catalog task for it, then an FTP
    ''' path, then the thumbnail grid when the list holds at least one file, otherwise the no-files
    ''' page. FileList and SelList are one-based and index 0 is ignored, so an upper bound of 0
    ''' means no files.
    ''' </summary>
    Public Sub DisplayBitmapsForThisFolder(ByVal Folder As String, ByVal FileList() As String, ByVal SelList() As String)

        DebugOutput("in DisplayBitmapsForThisFolder")
        Try
            If CatalogIsInProcess(Folder) = True Then
                PresentInProgressPage(Folder)
            Else

                If IsFTPSite(Folder) Then
                    PresentFTPPage(Folder)
                Else
                    If UBound(FileList) > 0 Then

                        DisplayBitmapsForThisList(Folder, FileList, SelList)
                        ' Keeps the directory tree on the folder just shown.
                        mDirTreeObj.CurrentPath = m.CurFolder
                    Else
                        PresentNoFilesPage(Folder)
                    End If
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.DisplayBitmapsForThisFolder")
        End Try
    End Sub
    ''' <summary>
    ''' Shows thumbnails only after confirming that the database exists, opens, and lists the folder
    ''' as cataloged; any failure shows the catalog options page instead. The folder is lower-cased
    ''' and given a trailing backslash first, matching the form used for the current folder and for
    ''' catalog task entries.
    ''' </summary>
    Private Sub DisplayBitmapsForThisList(ByVal Folder As String, ByVal FileList() As String, ByVal SelList() As String)
        Try
            Dim WeHaveError As Boolean = False
            Dim FolderInfo As PictureDBLibrary.PictureClass.FolderInfo = New PictureDBLibrary.PictureClass.FolderInfo

            ' An empty folder skips the existence check and is used as given.
            If Folder <> "" Then
                If Not IO.Directory.Exists(Folder) Then
                    MsgboxA("Directory does not exist!", Nothing, MsgBoxStyle.OkOnly)
                    Exit Sub
                Else
                    Folder = LCase(Folder)
                    If Folder.EndsWith("\") = False Then
                        Folder = Folder & "\"
                    End If
                End If
            End If
            'We're looking at the same directory with the same number of files 
            'in mFileList as the previous display
            If ((m.CurFolder IsNot Nothing) And (mFileList IsNot Nothing)) Then
                ' Only the folder and the file count are compared against the previous display.
                If ((Folder = m.CurFolder) And (UBound(FileList) = UBound(mFileList))) Then
                    Exit Sub
                End If
            End If

            ' IsPresentingBitmaps stays False until the catalog check passes, so a resize in
            ' between rebuilds the message page rather than the grid.
            Clear()
            m.IsPresentingBitmaps = False
            m.CurFolder = Folder
            ' Existence is checked again on every display, so a database created after
            ' BitmapDBPath was set is still found.
            m.BitmapDBExists = IO.File.Exists(m.BitmapDBPath & m.BitmapDBName & ".dbf")
            If m.BitmapDBExists = True Then
                ' Opened read-write only to ask whether the folder is cataloged, then closed at
                ' once; DisplayBitmaps opens it again for the lookups. FolderInfo is filled by
                ' this call and supplies the colours and thumbnail size used below.
                If mCBObj.OpenPictureDatabase(m.BitmapDBPath, m.BitmapDBName, PictureDBLibrary.PictureClass.Access.ReadWrite) = True Then
                    If mCBObj.FolderHasBeenCataloged(Folder, FolderInfo) = False Then
                        WeHaveError = True
                    End If
                    mCBObj.CloseDatabase()
                Else
                    WeHaveError = True
                End If
            Else
                WeHaveError = True
            End If
            If WeHaveError Then
                PresentCatalogOptions(Folder)
                Exit Sub
            End If
            m.IsPresentingBitmaps = True
            If mlblCatalogHeader IsNot Nothing Then
                mlblCatalogHeader.Visible = False
                mtxtCatalogFolder.Visible = False
                mbtnCatalogFolder.Visible = False
                mtxtCatalogAll.Visible = False
                mbtnCatalogAll.Visible = False
                mProgressBar.Visible = False
                mbtnEndCatalog.Visible = False
            End If
            ' These placeholders were drawn at the previous folder's size and colours. Dropping
            ' them makes the next request redraw them.
            If mUnsupportedBitmap IsNot Nothing Then
                mUnsupportedBitmap.Dispose()
                mUnsupportedBitmap = Nothing
            End If
            If mUncatalogedBitmap IsNot Nothing Then
                mUncatalogedBitmap.Dispose()
                mUncatalogedBitmap = Nothing
            End If
            ' A BitmapColor of 7 draws placeholders black on white. Any other value, including 0
            ' from an unfilled FolderInfo, draws them white on black.
            Select Case FolderInfo.BitmapColor
                Case 7
                    mBitmapBackground = System.Drawing.Color.White
                    mBitmapForground = System.Drawing.Color.Black
                Case Else
                    mBitmapBackground = System.Drawing.Color.Black
                    mBitmapForground = System.Drawing.Color.White
            End Select
            ' Refresh the cached panel size and take the folder's thumbnail size before building
            ' the grid, since both feed the row and column counts.
            m.PanelHeight = mDisplayPanel.Height
            m.PanelWidth = mDisplayPanel.Width
            mBitmapWidth = FolderInfo.BitmapSize.Width
            mBitmapHeight = FolderInfo.BitmapSize.Height
            SetUpPictureBoxGrid()
            ' The strip was created hidden; it appears only while thumbnails are presented.
            If mButtonPanel IsNot Nothing Then
                mButtonPanel.Visible = True
            End If
            ' An empty picture array means the grid could not be laid out, for example while the
            ' stored panel size is still 0.
            If (UBound(mPictureArray) = -1) Then
                MsgboxA("No pictureboxes to fill!", Nothing, MsgBoxStyle.OkOnly)

                Exit Sub
            End If

            If UBound(FileList) = 0 Then
                MsgboxA("No files to display!", Nothing, MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            ' Copies the names into the one-based file list and marks as selected every name that
            ' also appears in SelList, comparing each file against each selection.
            ReDim mFileList(UBound(FileList))
            For i As Integer = 1 To UBound(FileList)
                mFileList(i).FileName = FileList(i)
                'Find out if it's selected
                For ii As Integer = 1 To UBound(SelList)
                    If SelList(ii) = FileList(i) Then
                        mFileList(i).IsSelected = True
                    End If
                Next ii
            Next i
            ' The one-based upper bound equals the number of files.
            m.NumFiles = UBound(mFileList)
            ShowVScrollbarIfNeeded()
            mDirPanel.TitleText = m.CurFolder
            ' Starts at the first file; later pages come from the scrollbar.
            DisplayBitmaps(1)
            FilesAreBeingDisplayed = True

        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.DisplayBitmapsForThisList")

        End Try


    End Sub
    ''' <summary>
    ''' Builds the collapsible directory strip at the top of the display panel and places a
    ''' DirTreeClass inside it by window handle. The tree sits below the title bar and fills the
    ''' rest of the expanded area. Its DirectoryChanged event is how folder navigation reaches this
    ''' class. Whichever layout is built first creates the strip.
    ''' </summary>
    Private Sub CreateDirectoryPanel()
        Try

            DebugOutput("In CreateDirectoryPanel")
            mDirPanel = New DevComponents.DotNetBar.ExpandablePanel()
            With mDirPanel
                .CanvasColor = SystemColors.Control
                .ColorScheme.ItemDesignTimeBorder = Color.Black
                .ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
                .Style.Alignment = StringAlignment.Center
                .Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
                .Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
                .Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
                .Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
                .Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
                .Style.GradientAngle = 90
                .TitleStyle.Alignment = StringAlignment.Center
                .TitleStyle.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
                .TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
                .TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
                .TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
                .TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
                .TitleStyle.GradientAngle = 90
            End With
            AddHandler mDirPanel.ExpandedChanging, AddressOf mDirPanel_ExpandedChanging
            mDisplayPanel.Controls.Add(mDirPanel)
            mDirTreeObj = New DirTreeClass(mDirPanel.Handle, 0, _
                                           mDirPanel.Height, _
                                           mDirPanel.ExpandedBounds.Width, _
                                           mDirPanel.ExpandedBounds.Height - mDirPanel.Height, True)
            AddHandler mDirTreeObj.DirectoryChanged, AddressOf mDirTreeObj_DirectoryChanged
            DebugOutput("Finished CreateDirectoryPanel")
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.CreateDirectoryPanel")
        End Try
    End Sub
    ''' <summary>
    ''' Re-sizes the strip and the tree just before the panel opens, so the expanded area matches
    ''' the current panel size.
    ''' </summary>
    Private Sub mDirPanel_ExpandedChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ExpandedChangeEventArgs)
        If e.NewExpandedValue = True Then
            ResizeDirPanel()
        End If
    End Sub
    ''' <summary>
    ''' Works out how many thumbnail rows and columns fit the panel, grows or shrinks the picture
    ''' array to match, and positions every item. It stops early when the panel size is unknown, or
    ''' when the new grid has the same shape as the last one; in that case nothing below the shape
    ''' check is redone.
    ''' </summary>
    Private Sub SetUpPictureBoxGrid()
        'refresh numrows and numcols
        'Make sure the picturebox button is in the right location
        Try
            DebugOutput("In SetUpPictureBoxGrid")

            If mDirPanel Is Nothing Then CreateDirectoryPanel()
            ' Without a known panel size no row or column count can be derived.
            If m.PanelWidth = 0 Or m.PanelHeight = 0 Then
                Exit Sub
            End If
            ' The bottom button strip and its two icon buttons are created once and reuse the
            ' message page's click handlers.
            If mbtnCatalogFolderGraphic Is Nothing Then

                DebugOutput("Creating PictureBox Page items")
                mButtonPanel = New DevComponents.DotNetBar.PanelEx
                With (mButtonPanel)
                    .Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
                    .Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
                    .ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
                    .Height = 24
                    .Dock = DockStyle.Bottom
                End With
                mDisplayPanel.Controls.Add(mButtonPanel)

                mbtnCatalogFolderGraphic = New DevComponents.DotNetBar.ButtonX
                mButtonPanel.Controls.Add(mbtnCatalogFolderGraphic)
                mbtnCatalogAllGraphic = New DevComponents.DotNetBar.ButtonX
                mButtonPanel.Controls.Add(mbtnCatalogAllGraphic)

                AddHandler mbtnCatalogFolderGraphic.Click, AddressOf mbtnCatalogFolder_Click
                AddHandler mbtnCatalogAllGraphic.Click, AddressOf mbtnCatalogAll_Click

                mButtonPanel.Visible = False
            End If

            ' Repositions the directory strip first, because the scrollbar and the grid are placed
            ' below it.
            ResizeDirPanel()
            'Determine how many columns we can display
            Dim ThisBitmapWidth As Integer
            Dim ThisBitmapHeight As Integer
            Dim gap As Integer
            Dim margin As Integer
            Dim NumRows As Single
            Dim NumCols As Single
            Dim PrevNumPictures As Integer
            Dim NewNumPictures As Integer
            Dim UsableHeight As Integer
            Dim ThisPicLeft As Integer
            Dim ThisPicTop As Integer
            Dim i As Integer


            With (mScrollBar)
                ' The scrollbar runs along the right edge from just below the directory strip to
                ' the bottom of the panel.
                .Top = mDirPanel.Top + mDirPanel.Height + 5
                .Width = 16
                .Left = mDisplayPanel.Width - .Width
                .Height = mDisplayPanel.Height - .Top
            End With

            With (mbtnCatalogFolderGraphic)
                .Tooltip = "Re-Catalog This Folder"
                .Image = frmMain.Ilist_Buttons.Images(111)
                .Height = 20
                .Width = 20
                .Top = 2
                ' Centres the pair of 20-pixel buttons with a 10-pixel gap between them. With a
                ' 500-pixel panel the first starts at (500 - 40 - 10) / 2 = 225 and the second at
                ' 255.
                .Left = (mDisplayPanel.Width - (.Width * 2) - 10) / 2
            End With

            With (mbtnCatalogAllGraphic)
                .Tooltip = "Run Catalog Program"
                .Image = frmMain.Ilist_Buttons.Images(112)
                .Top = mbtnCatalogFolderGraphic.Top
                .Width = mbtnCatalogFolderGraphic.Width
                .Left = mbtnCatalogFolderGraphic.Left + mbtnCatalogFolderGraphic.Width + 10
                .Height = mbtnCatalogFolderGraphic.Height
            End With


            ' Height left for thumbnails after the directory strip, its top offset and the bottom
            ' button strip.
            UsableHeight = m.PanelHeight - mDirPanel.Height - mDirPanel.Top - mButtonPanel.Height
            gap = 10
            margin = 1
            ' Each cell is the bitmap plus 4 pixels across and 25 pixels down, with a 10-pixel gap
            ' between cells and a 1-pixel margin.
            ThisBitmapWidth = mBitmapWidth + 2 + 2
            ThisBitmapHeight = mBitmapHeight + 25
            ' Rows that fit, as a fraction; each row costs its cell height plus one gap.
            NumRows = (UsableHeight - margin) / (ThisBitmapHeight + gap)

            'If the difference is big enough, use the fractional row
            DebugOutput("NumRows = " & NumRows)
            ' A fractional row is added only if the leftover height is worth it: the first test
            ' checks for room for one more whole row, the second for a partial row more than a
            ' tenth of a bitmap high. For example, with bitmap height 100 (cell 125) and
            ' UsableHeight 350: NumRows = 349 / 135 = 2.59. 328 is not above 375 but is above
            ' 262.5, so 3 rows are laid out, 2 of them complete.
            If NumRows - Int(NumRows) > 0 Then
                DebugOutput("NumRows: " & NumRows & " - checking further - Int(NumRows): " & Int(NumRows))
                DebugOutput("UsableHeight - (Margin * 2) - (Space * Int(NumRows)): " & _
                   UsableHeight - margin * 2 - gap * Int(NumRows))
                DebugOutput("ThisHeight * (Int(NumRows) + 1): " & _
                   (ThisBitmapHeight * (Int(NumRows) + 1)))

                If UsableHeight - margin * 2 - gap * Int(NumRows) > _
                ThisBitmapHeight * (Int(NumRows) + 1) Then
                    m.NumCompleteRows = Int(NumRows)
                    NumRows = Int(NumRows) + 1
                ElseIf UsableHeight - margin * 2 - gap * Int(NumRows) > _
                ThisBitmapHeight * Int(NumRows) + ThisBitmapHeight * 0.1 Then

                    m.NumCompleteRows = Int(NumRows)
                    NumRows = Int(NumRows) + 1

                Else
                    m.NumCompleteRows = Int(NumRows)
                    NumRows = Int(NumRows)
                End If
            Else
                m.NumCompleteRows = Int(NumRows)
                NumRows = Int(NumRows)
            End If
            ' Columns: the width less the scrollbar and both margins, plus one gap since the last
            ' column needs none, divided by cell width plus gap. A column more than a quarter
            ' visible is kept. For example, bitmap width 100 (cell 104) in a 500-pixel panel gives
            ' (500 - 16 - 2 + 10) / 114 = 4.32, so 5 columns, the last one clipped.
            NumCols = (m.PanelWidth - mScrollBar.Width - (margin * 2) + gap) / (ThisBitmapWidth + gap)
            If (NumCols - Int(NumCols)) > 0.25 Then
                NumCols = Int(NumCols) + 1
            Else
                NumCols = Int(NumCols)
            End If

            ' Same shape as last time, so the existing items and positions still fit and the
            ' relayout is skipped.
            If (NumRows = m.NumRows) And (NumCols = m.NumCols) Then
                DebugOutput("NumRows = m.NumRows And NumCols = m.NumCols")
                Exit Sub
            End If
            ' Forces at least one column even in a very narrow panel.
            If NumCols = 0 Then
                NumCols = 1
            End If

            DebugOutput("NumRows = " & NumRows & ", NumCols = " & NumCols)
            ' PrevNumPictures comes from the shape stored by the previous call, before m.NumRows
            ' and m.NumCols are updated below.
            PrevNumPictures = m.NumRows * m.NumCols
            NewNumPictures = NumRows * NumCols
            'Redim the array ONLY if the new array size is smaller than the existing array
            'Or Ubound of the picture array is less than the new array size
            If (mPictureArray.Length > 0) AndAlso (PrevNumPictures > NewNumPictures) Then
                For i = NewNumPictures To UBound(mPictureArray)
                    DebugOutput("Disposing: " & i)
                    mPictureArray(i).Dispose()
                Next i
                ReDim Preserve mPictureArray(NewNumPictures - 1)
            End If
            ' Growing appends new items, each hidden, sharing the context menu and wired to the
            ' same handlers. When the array is already big enough this loop runs zero times.
            For i = UBound(mPictureArray) + 1 To (NewNumPictures - 1)
                DebugOutput("Adding: " & i)
                ReDim Preserve mPictureArray(UBound(mPictureArray) + 1)
                mPictureArray(UBound(mPictureArray)) = New PictureItem(mBitmapWidth, mBitmapHeight)
                mDisplayPanel.Controls.Add(mPictureArray(i).Panel)
                With (mPictureArray(UBound(mPictureArray)))
                    .Visible = False
                    .ContextMenu = mContextMenu
                End With
                AddHandler mPictureArray(UBound(mPictureArray)).Click, AddressOf PictureObj_Click
                AddHandler mPictureArray(UBound(mPictureArray)).DoubleClick, AddressOf PictureObj_DoubleClick
                AddHandler mPictureArray(UBound(mPictureArray)).MouseEnter, AddressOf PictureObj_MouseEnter
                AddHandler mPictureArray(UBound(mPictureArray)).MouseLeave, AddressOf PictureObj_MouseLeave
                AddHandler mPictureArray(UBound(mPictureArray)).MouseDown, AddressOf PictureObj_MouseDown
                AddHandler mPictureArray(UBound(mPictureArray)).MouseMove, AddressOf PictureObj_MouseMove
            Next i
            Dim BitmapSize As System.Drawing.Size
            BitmapSize = New Size(mBitmapWidth, mBitmapHeight)
            ' Every item, old or new, gets the current thumbnail size, since a new folder may use
            ' a different size.
            For i = 0 To UBound(mPictureArray)
                mPictureArray(i).BitmapSize = BitmapSize
            Next i
            If mlblFooter Is Nothing Then
                mlblFooter = New Label
                mDisplayPanel.Controls.Add(mlblFooter)
            End If
            With (mlblFooter)
                .AutoSize = True
                ' The footer sits 13 pixels above the panel bottom. DisplayBitmaps shows it only
                ' when some thumbnail is out of date.
                .Location = New Point(5, m.PanelHeight - 13)
                .ForeColor = Color.Red
            End With

            ' Stored only now, so the shape check at the next call compares against the grid
            ' actually laid out.
            m.NumRows = NumRows
            m.NumCols = NumCols
            'Now layout the pictureboxes
            ThisPicLeft = margin
            ' Items are placed row by row, starting below the directory strip, so item index =
            ' (row - 1) * NumCols + (column - 1). With 4 columns, item 5 is row 2, column 2.
            ThisPicTop = margin + mDirPanel.Top + mDirPanel.Height
            Dim WhichPicBox As Integer = 0
            For R As Integer = 1 To m.NumRows

                For C As Integer = 1 To m.NumCols


                    mPictureArray(WhichPicBox).Location = New Point(ThisPicLeft, ThisPicTop)
                    WhichPicBox = WhichPicBox + 1
                    ThisPicLeft = ThisPicLeft + ThisBitmapWidth + gap

                Next C
                ThisPicLeft = margin
                ThisPicTop = ThisPicTop + ThisBitmapHeight + gap
            Next R

            mScrollBar.SmallChange = 1
            ' A page click on the scrollbar moves by the rows that are fully visible.
            mScrollBar.LargeChange = m.NumCompleteRows
            DebugOutput("FilesAreBeingDisplayed: " & FilesAreBeingDisplayed)
            ' After the picture count changes, the boxes are refilled from the same first file so
            ' the view keeps its place.
            If FilesAreBeingDisplayed = True Then
                DebugOutput("m.ListStartIndex: " & m.ListStartIndex)
                If PrevNumPictures <> NewNumPictures Then
                    DebugOutput("PrevNumPictures <> NewNumPictures")

                    DisplayBitmaps(m.ListStartIndex)
                End If

            End If
            m.Initialized = True
            DebugOutput("SetUpPictureBoxGrid - end")
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.SetUpPictureBoxGrid")
        End Try

    End Sub
    ''' <summary>
    ''' Keeps the directory strip collapsed to a 26-pixel bar at (5, 5), spanning the panel less 10
    ''' pixels. Its expanded area is 60 percent of the panel height, for example 300 pixels for a
    ''' 500-pixel panel. The tree below the title is narrowed to leave room for the scrollbar while
    ''' the scrollbar is showing.
    ''' </summary>
    Private Sub ResizeDirPanel()
        DebugOutput("In ResizeDirPanel, mDisplayPanel.Height = " & mDisplayPanel.Height.ToString)
        Try
            Dim ExpandedHeight As Integer = CInt(mDisplayPanel.Height * 0.6)
            Dim UnExpandedWidth As Integer = m.PanelWidth - 10
            Dim DirTreeWidth As Integer
            If mScrollBar.Visible Then
                DirTreeWidth = m.PanelWidth - 19
            Else
                DirTreeWidth = UnExpandedWidth
            End If

            With (mDirPanel)
                .Location = New Point(5, 5)
                .Size = New Size(UnExpandedWidth, 26)
                .ExpandedBounds = New Rectangle(5, 5, UnExpandedWidth, ExpandedHeight)
                .Expanded = False
                mDirTreeObj.Move(0, .Height, (DirTreeWidth), (.ExpandedBounds.Height) - .Height)
            End With
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.ResizeDirPanel")
        End Try
    End Sub
    ''' <summary>
    ''' Creates the message-page controls on first use and stacks them under the directory strip.
    ''' Each label's height is measured from its current text wrapped to the label width, so callers
    ''' set the texts before calling this. The progress bar and Cancel button share a band with the
    ''' folder text and button; the pages here never show both groups at once.
    ''' </summary>
    Private Sub SetUpCatalogPage()
        DebugOutput("In SetUpCatalogPage")
        Try
            If mDirPanel Is Nothing Then CreateDirectoryPanel()
            ResizeDirPanel()
            Dim g As Graphics = mDisplayPanel.CreateGraphics
            If mlblCatalogHeader Is Nothing Then

                DebugOutput("Creating CatalogPage items")
                'Create the controls for the Catalog page
                mlblCatalogHeader = New Label
                mDisplayPanel.Controls.Add(mlblCatalogHeader)
                mtxtCatalogFolder = New Label
                mDisplayPanel.Controls.Add(mtxtCatalogFolder)
                mtxtCatalogAll = New Label
                mDisplayPanel.Controls.Add(mtxtCatalogAll)
                mbtnCatalogFolder = New DevComponents.DotNetBar.ButtonX
                mDisplayPanel.Controls.Add(mbtnCatalogFolder)
                mbtnCatalogAll = New DevComponents.DotNetBar.ButtonX
                mDisplayPanel.Controls.Add(mbtnCatalogAll)
                mProgressBar = New DevComponents.DotNetBar.Controls.ProgressBarX
                mDisplayPanel.Controls.Add(mProgressBar)
                mbtnEndCatalog = New DevComponents.DotNetBar.ButtonX
                mDisplayPanel.Controls.Add(mbtnEndCatalog)
                AddHandler mbtnCatalogFolder.Click, AddressOf mbtnCatalogFolder_Click
                AddHandler mbtnCatalogAll.Click, AddressOf mbtnCatalogAll_Click
                AddHandler mbtnEndCatalog.Click, AddressOf mbtnEndCatalog_Click
                mlblCatalogHeader.Visible = False
                mtxtCatalogFolder.Visible = False
                mbtnCatalogFolder.Visible = False
                mtxtCatalogAll.Visible = False
                mbtnCatalogAll.Visible = False
                mProgressBar.Visible = False
                mbtnEndCatalog.Visible = False
            End If
            With (mlblCatalogHeader)
                ' The header starts 20 pixels below the directory strip; everything else is placed
                ' relative to it.
                .Top = mDirPanel.Top + mDirPanel.Height + 20
                .Left = 8
                .Width = mDisplayPanel.Width - (.Left * 2)
                Dim size As SizeF = g.MeasureString(mlblCatalogHeader.Text, mlblCatalogHeader.Font, .Width)

                .Height = CInt(size.Height)
            End With
            With (mProgressBar)
                .Top = mlblCatalogHeader.Top + mlblCatalogHeader.Height + 20
                .Left = 8
                .Width = mDisplayPanel.Width - (.Left * 2)
                .Height = 20
                .Minimum = 0
                .Maximum = 100
                .Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
            End With
            With (mbtnEndCatalog)
                .Text = "Cancel"
                .Top = mProgressBar.Top + mProgressBar.Height + 20
                .Width = 150
                .Height = 24
                .Left = (mDisplayPanel.Width - .Width) / 2
            End With
            With (mtxtCatalogFolder)
                ' The folder text starts 25 pixels under the header, 5 pixels below the top of the
                ' progress bar, in the same band.
                .Top = mlblCatalogHeader.Top + mlblCatalogHeader.Height + 25
                .Left = 8
                .Width = mDisplayPanel.Width - (.Left * 2)
                Dim size As SizeF = g.MeasureString(mtxtCatalogFolder.Text, mtxtCatalogFolder.Font, .Width)

                .Height = CInt(size.Height)
            End With
            With (mbtnCatalogFolder)
                .Text = "Catalog This Folder"
                .Top = mtxtCatalogFolder.Top + mtxtCatalogFolder.Height + 10
                .Width = 150
                .Left = (mDisplayPanel.Width - .Width) / 2
                .Height = 24
                .ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
                .Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
            End With
            With (mtxtCatalogAll)
                ' The second text and button sit 70 pixels below the first button.
                .Top = mbtnCatalogFolder.Top + mbtnCatalogFolder.Height + 70
                .Left = mtxtCatalogFolder.Left
                .Width = mtxtCatalogFolder.Width
                Dim size As SizeF = g.MeasureString(mtxtCatalogAll.Text, mtxtCatalogAll.Font, .Width)

                .Height = CInt(size.Height)
            End With

            With (mbtnCatalogAll)
                .Text = "Run Catalog Program"
                .Top = mtxtCatalogAll.Top + mtxtCatalogAll.Height + 10
                .Width = 150
                .Left = (mDisplayPanel.Width - .Width) / 2
                .Height = 24
                .ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
                .Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
            End With
            System.Windows.Forms.Application.DoEvents()
            DebugOutput("SetUpCatalogPage - End")
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.SetUpCatalogPage")
        End Try
    End Sub
    ''' <summary>
    ''' Shows the cataloging-in-progress page: the header, a progress bar primed from the task
    ''' table, and the Cancel button. The folder is normalised the same way as task entries so the
    ''' progress lookup can match.
    ''' </summary>
    Private Sub PresentInProgressPage(ByVal Folder As String)
        Try

            DebugOutput("In PresentInProgressPage")
            Dim MessageText As String
            Clear()
            Folder = LCase(Folder)
            If Not Folder.EndsWith("\") Then
                Folder = Folder & "\"
            End If
            m.CurFolder = Folder
            SetUpCatalogPage()
            mDirPanel.TitleText = m.CurFolder
            mDirTreeObj.SetCurrentPath(m.CurFolder, True)
            mProgressBar.Value = GetProgressForThisFolder(m.CurFolder)
            MessageText = "This folder is currently being cataloged!"
            mlblCatalogHeader.Text = MessageText
            mlblCatalogHeader.Visible = True
            mProgressBar.Visible = True
            mbtnEndCatalog.Visible = True
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.PresentInProgressPage")
        End Try
    End Sub
    ''' <summary>
    ''' Percent complete of the first task whose folder matches after normalisation, or 0 when none
    ''' matches or on error.
    ''' </summary>
    Private Function GetProgressForThisFolder(ByVal Folder As String) As Integer
        Try
            Folder = LCase(Folder)
            If Not Folder.EndsWith("\") Then
                Folder = Folder & "\"
            End If

            For i As Integer = 1 To UBound(mFoldersBeingCataloged)
                If (mFoldersBeingCataloged(i).Folder = Folder) Then
                    Return mFoldersBeingCataloged(i).PercentComplete
                End If
            Next
            Return 0
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.GetProgressForThisFolder")
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Message page for FTP paths. The folder is only lower-cased; no trailing backslash is added.
    ''' </summary>
    Private Sub PresentFTPPage(ByVal Folder As String)
        Try
            Dim MessageText As String
            DebugOutput("In PresentFTPPage")
            Clear()
            Folder = LCase(Folder)
            m.CurFolder = Folder
            SetUpCatalogPage()
            mDirPanel.TitleText = m.CurFolder
            mDirTreeObj.SetCurrentPath(m.CurFolder, True)
            MessageText = "FTP sites are not supported for Preview!"
            mlblCatalogHeader.Text = MessageText
            mlblCatalogHeader.Visible = True
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.PresentFTPPage")
        End Try
    End Sub
    ''' <summary>
    ''' Shown when the caller's file list is empty. The header text is set before SetUpCatalogPage
    ''' so its height is measured for this message.
    ''' </summary>
    Private Sub PresentNoFilesPage(ByVal Folder As String)
        Try
            Dim MessageText As String
            DebugOutput("In PresentNoFilesPage")
            Clear()
            Folder = LCase(Folder)
            If Folder.EndsWith("\") = False Then
                Folder = Folder & "\"
            End If
            m.CurFolder = Folder
            MessageText = "There are no files in this folder which match your current File Types selection!"
            mlblCatalogHeader.Text = MessageText
            SetUpCatalogPage()
            mDirPanel.TitleText = m.CurFolder
            mDirTreeObj.SetCurrentPath(m.CurFolder, True)
            mlblCatalogHeader.Visible = True
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.PresentNoFilesPage")
        End Try
    End Sub
    ''' <summary>
    ''' Page shown when thumbnails cannot be displayed. The header says whether the database is
    ''' missing or the folder is uncataloged, using BitmapDBExists from the last check. Users with
    ''' catalog permission get both catalog buttons; others see only the permission message.
    ''' </summary>
    Private Sub PresentCatalogOptions(ByVal Folder As String)
        Try
            Dim MessageText As String
            DebugOutput("In PresentCatalogOptions")
            Clear()
            Folder = LCase(Folder)
            If Folder.EndsWith("\") = False Then
                Folder = Folder & "\"
            End If
            m.CurFolder = Folder
            mDirPanel.TitleText = m.CurFolder
            mDirTreeObj.SetCurrentPath(m.CurFolder, True)
            If m.BitmapDBExists = True Then
                MessageText = "The current folder has not yet been cataloged!"
            Else
                MessageText = "The catalog database does not exist!"
            End If
            mlblCatalogHeader.Text = MessageText

            ' Texts are set before SetUpCatalogPage in both branches, so the label heights fit the
            ' new messages.
            If m.OkToCatalog = True Then
                MessageText = "If you wish to silently catalog the current folder in order to be able to " & _
                    "preview the drawings in this folder, "
                MessageText = MessageText & "press the button below.  You will be notified when the cataloging is complete."
                mtxtCatalogFolder.Text = MessageText
                MessageText = "If you wish to catalog multiple folders in order to be able to preview your drawings, "
                MessageText = MessageText & "press the button below.  You will be presented an interface from which to " & _
                   "select the folders to be cataloged."
                mtxtCatalogAll.Text = MessageText
                mDirPanel.TitleText = m.CurFolder
                SetUpCatalogPage()
                mlblCatalogHeader.Visible = True
                mtxtCatalogFolder.Visible = True
                mbtnCatalogFolder.Visible = True
                mtxtCatalogAll.Visible = True
                mbtnCatalogAll.Visible = True
                If mButtonPanel IsNot Nothing Then
                    mButtonPanel.Visible = False
                End If
            Else
                MessageText = "You do not currently have permissions to catalog drawings. "
                MessageText = MessageText + "Contact your administrator if you feel this is in error."
                mtxtCatalogFolder.Text = MessageText
                mDirPanel.TitleText = m.CurFolder
                SetUpCatalogPage()
                mlblCatalogHeader.Visible = True
                mtxtCatalogFolder.Visible = True
                mbtnCatalogFolder.Visible = False
                mtxtCatalogAll.Visible = False
                mbtnCatalogAll.Visible = False
                If mButtonPanel IsNot Nothing Then
                    mButtonPanel.Visible = False
                End If
            End If
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.PresentCatalogOptions")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the picture boxes from the one-based StartingIndex: box i shows file StartingIndex + i
    ''' until the list ends, and leftover boxes stay hidden. For example, with 12 boxes, 20 files
    ''' and start 13, boxes 0 to 7 show files 13 to 20 and boxes 8 to 11 stay hidden. Out-of-range
    ''' starts return before anything changes.
    ''' </summary>
    Private Sub DisplayBitmaps(ByVal StartingIndex As Integer)
        mDisplayPanel.AutoScroll = False
        Dim HasOutOfDateBitmaps As Boolean
        Dim StartFileIndex As Integer

        Try
            DebugOutput("StartingIndex: " & StartingIndex)
            If StartingIndex > UBound(mFileList) Or (StartingIndex < 1) Then
                Exit Sub
            End If

            Dim tBitmapRecord As BITMAP_RECORD

            Dim ThisPictureIndex As Integer

            Dim ThisFileName As String

            ' Resetting ListIndex to -1 marks an empty box, which the click handler skips when
            ' copying selection onto boxes.
            If mPictureArray.Length > 0 Then
                'Make sure all the boxes are hidden before we start making them visible again with new files
                For ThisPictureIndex = 0 To UBound(mPictureArray)
                    mPictureArray(ThisPictureIndex).Visible = False
                    mPictureArray(ThisPictureIndex).Selected = False
                    mPictureArray(ThisPictureIndex).FileName = ""
                    mPictureArray(ThisPictureIndex).ListIndex = -1
                    DebugOutput("mPictureArray(" & ThisPictureIndex & ").Visible = False")
                Next
            End If

            ' Recorded first so the scrollbar handler and the grid relayout know the current first
            ' file.
            m.ListStartIndex = StartingIndex
            StartFileIndex = m.ListStartIndex
            'Open the Database
            If m.BitmapDBPath <> "" Then
                ' Opened once for the whole page. GetBitMapFromDB reads BitMapDBIsOpen and returns
                ' uncataloged records while it is False.
                m.BitMapDBIsOpen = mCBObj.OpenPictureDatabase(m.BitmapDBPath, m.BitmapDBName, PictureDBLibrary.PictureClass.Access.ReadWrite)
            Else
                m.BitMapDBIsOpen = False
            End If
            
            For ThisPictureIndex = 0 To (UBound(mPictureArray))

                DebugOutput("DisplayBitmaps, i = " & ThisPictureIndex & ", a = " & StartFileIndex)

                ' A file with an empty name still uses up a box and an index, leaving that box
                ' hidden.
                If mFileList(StartFileIndex).FileName <> "" Then
                    ThisFileName = m.CurFolder & mFileList(StartFileIndex).FileName

                    tBitmapRecord = GetBitMapForThisDrawing(ThisFileName)
                    If tBitmapRecord.Bitmap IsNot Nothing Then

                        mPictureArray(ThisPictureIndex).ListIndex = StartFileIndex
                        mPictureArray(ThisPictureIndex).Image = tBitmapRecord.Bitmap
                        mPictureArray(ThisPictureIndex).FileName = ThisFileName
                        mPictureArray(ThisPictureIndex).Visible = True
                        ' If a bitmap is selected then gray it out
                        mPictureArray(ThisPictureIndex).Selected = mFileList(StartFileIndex).IsSelected
                        DebugOutput("mPictureArray(" & ThisPictureIndex & ").Visible = True")
                    End If
                    ' Indicate if the bitmap is out of date
                    If tBitmapRecord.OutOfDate Then
                        HasOutOfDateBitmaps = True
                    End If
                    ' Flags are copied even when no image came back, so a hidden box still carries
                    ' the last lookup's state.
                    mPictureArray(ThisPictureIndex).OutOfDate = tBitmapRecord.OutOfDate

                    ' Indicate if the file type is not supported
                    mPictureArray(ThisPictureIndex).FileTypeSupported = tBitmapRecord.FileTypeSupported

                End If

                ' Stops at the last file so StartFileIndex never passes the list's upper bound.
                If StartFileIndex = UBound(mFileList) Then
                    Exit For
                End If
                StartFileIndex = StartFileIndex + 1

            Next

            ' Closed only if the open succeeded.
            If m.BitMapDBIsOpen = True Then
                m.BitMapDBIsOpen = False
                mCBObj.CloseDatabase()
            End If

            If HasOutOfDateBitmaps Then
                mlblFooter.Text = "Red = Bitmap is out of date"
                mlblFooter.Visible = True
            Else
                mlblFooter.Visible = False
            End If

            FilesAreBeingDisplayed = True
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.DisplayBitmaps")
        End Try
    End Sub
    ''' <summary>
    ''' Cataloged files keep their database bitmap. For uncataloged files the placeholder follows
    ''' FLCanHandleThisFile: its three named results pick the unsupported, not-cataloged or pro-only
    ''' image, overriding the first choice. Any other positive result keeps the not-cataloged image;
    ''' any other result keeps the unsupported one.
    ''' </summary>
    Private Function GetBitMapForThisDrawing(ByVal FileName As String) As BITMAP_RECORD
        Dim tBitmapRecord As BITMAP_RECORD
        Try
            tBitmapRecord = GetBitMapFromDB(FileName)
            If tBitmapRecord.Cataloged = False Then

                tBitmapRecord.FileTypeSupported = False
                ' FileTypeSupported later decides the context-menu enabling and the double-click
                ' action.
                If FLCanHandleThisFile(FileName) > 0 Then tBitmapRecord.FileTypeSupported = True

                ' Get the default bitmap for files that are not supported or are not cataloged
                If tBitmapRecord.FileTypeSupported = True Then
                    tBitmapRecord.Bitmap = GetUnCatalogedBitmap()
                Else
                    tBitmapRecord.Bitmap = GetUnsupportedBitmap()
                End If

                Select Case FLCanHandleThisFile(FileName)
                    Case Result.None_DoesNotHandlethisfileExtension
                        tBitmapRecord.Bitmap = GetUnsupportedBitmap()
                    Case Result.Fast_viewcanHandlethisfileExtension
                        tBitmapRecord.Bitmap = GetUnCatalogedBitmap()
                    Case Result.RequiresPro
                        tBitmapRecord.Bitmap = GetSupportedInProBitmap()
                End Select
            End If
            GetBitMapForThisDrawing = tBitmapRecord
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.GetBitMapForThisDrawing")
            GetBitMapForThisDrawing = tBitmapRecord
        End Try

    End Function
    ''' <summary>
    ''' Draws the pro-only placeholder once, at the size and colours current at that moment, and
    ''' returns that same bitmap on every later call. The two lines are centred: with a 100-pixel
    ''' bitmap and a 19-pixel font height, the first line starts at (100 - 38) / 2 = 31, and the
    ''' second starts one measured line height lower.
    ''' </summary>
    Private Function GetSupportedInProBitmap() As Bitmap
        Try
            If mSupportedInProBitmap Is Nothing Then
                mSupportedInProBitmap = New Bitmap(mBitmapWidth, mBitmapHeight)
                Dim g As Graphics = Graphics.FromImage(mSupportedInProBitmap)
                Dim TextX As Integer
                Dim TextY As Integer
                Dim b As New SolidBrush(mBitmapForground)
                g.Clear(mBitmapBackground)
                Dim CaptionFont As New Font("Arial", 12, FontStyle.Bold)
                Dim size As New SizeF
                size = g.MeasureString("Supported in", CaptionFont)
                TextX = (mBitmapWidth - size.Width) / 2
                TextY = (mBitmapHeight - CaptionFont.Height * 2) / 2
                g.DrawString("Supported in", CaptionFont, b, TextX, TextY)

                'Now draw the next line
                size = g.MeasureString("Pro Version", CaptionFont)
                TextX = (mBitmapWidth - size.Width) / 2
                TextY = TextY + size.Height
                g.DrawString("Pro Version", CaptionFont, b, TextX, TextY)

            End If
            GetSupportedInProBitmap = mSupportedInProBitmap
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.GetSupportedInProBitmap")
            GetSupportedInProBitmap = mSupportedInProBitmap
        End Try
    End Function
    ''' <summary>
    ''' Same build-once pattern for unsupported file types; this cache is cleared whenever a new
    ''' folder is displayed.
    ''' </summary>
    Private Function GetUnsupportedBitmap() As Bitmap
        Try
            If mUnsupportedBitmap Is Nothing Then
                mUnsupportedBitmap = New Bitmap(mBitmapWidth, mBitmapHeight)
                Dim g As Graphics = Graphics.FromImage(mUnsupportedBitmap)
                Dim TextX As Integer
                Dim TextY As Integer
                Dim b As New SolidBrush(mBitmapForground)
                g.Clear(mBitmapBackground)
                Dim CaptionFont As New Font("Arial", 12, FontStyle.Bold)
                Dim size As New SizeF
                size = g.MeasureString("Unsupported", CaptionFont)
                TextX = (mBitmapWidth - size.Width) / 2
                TextY = (mBitmapHeight - CaptionFont.Height * 2) / 2
                g.DrawString("Unsupported", CaptionFont, b, TextX, TextY)

                'Now draw the next line
                size = g.MeasureString("FileType", CaptionFont)
                TextX = (mBitmapWidth - size.Width) / 2
                TextY = TextY + size.Height
                g.DrawString("FileType", CaptionFont, b, TextX, TextY)

            End If
            GetUnsupportedBitmap = mUnsupportedBitmap
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.GetUnsupportedBitmap")
            GetUnsupportedBitmap = mUnsupportedBitmap
        End Try
    End Function
    ''' <summary>
    ''' Single-line placeholder for supported but uncataloged files, centred vertically on one font
    ''' height. It is cleared together with the unsupported image for each new folder.
    ''' </summary>
    Private Function GetUnCatalogedBitmap() As Bitmap
        Try
            If mUncatalogedBitmap Is Nothing Then
                mUncatalogedBitmap = New Bitmap(mBitmapWidth, mBitmapHeight)
                Dim g As Graphics = Graphics.FromImage(mUncatalogedBitmap)
                g.Clear(mBitmapBackground)

                Dim TextX As Integer
                Dim TextY As Integer
                Dim CaptionFont As New Font("Arial", 12, FontStyle.Bold)
                Dim size As New SizeF
                size = g.MeasureString("Not Cataloged", CaptionFont)
                TextX = (mBitmapWidth - size.Width) / 2
                TextY = (mBitmapHeight - CaptionFont.Height) / 2
                g.DrawString("Not Cataloged", CaptionFont, New SolidBrush(mBitmapForground), TextX, TextY)
            End If
            GetUnCatalogedBitmap = mUncatalogedBitmap
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.GetUnCatalogedBitmap")
            GetUnCatalogedBitmap = mUncatalogedBitmap
        End Try
    End Function
    ''' <summary>
    ''' Looks one file up in the open database by directory and bare file name. It passes the file's
    ''' last-write date as a short date string so the library can report a stale entry. A returned
    ''' bitmap marks the file cataloged. The out-of-date flag comes from the library's last error,
    ''' which is cleared just before the call so an earlier error cannot carry over.
    ''' </summary>
    Private Function GetBitMapFromDB(ByVal FileName As String) As BITMAP_RECORD
        Dim Result As BITMAP_RECORD
        Dim vDateModified As String
        Dim FilePath As String
        Try
            Result.Cataloged = False
            Result.FileTypeSupported = True

            Result.OutOfDate = False
            vDateModified = IO.File.GetLastWriteTime(FileName).ToShortDateString
            FilePath = IO.Path.GetDirectoryName(FileName)
            FileName = IO.Path.GetFileName(FileName)

            ' With the database closed, the record stays uncataloged and DisplayBitmaps falls back
            ' to a placeholder.
            If m.BitMapDBIsOpen Then
                mCBObj.ClearErrors()
                Result.Bitmap = mCBObj.GetBitmapForThisFile(FilePath, FileName, vDateModified)
                If Not Result.Bitmap Is Nothing Then
                    Result.Cataloged = True
                End If
                If mCBObj.GetLastError.Number = PictureDBLibrary.PictureClass.ERR_NUMBER.eBitmapOutOfDate Then
                    Result.OutOfDate = True
                End If
            End If
            GetBitMapFromDB = Result
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.GetBitMapFromDB")
            ' On failure an empty record is returned: no bitmap, not cataloged, and
            ' FileTypeSupported False.
            GetBitMapFromDB = New BITMAP_RECORD
        End Try
    End Function
    ''' <summary>
    ''' True when any task entry holds this folder, compared after lower-casing and adding a
    ''' trailing backslash. Cancelled or removed tasks have an empty folder and never match.
    ''' </summary>
    Private Function CatalogIsInProcess(ByVal Folder As String) As Boolean
        Try
            DebugOutput("in CatalogIsInProcess: UBound(mFoldersBeingCataloged) = " & UBound(mFoldersBeingCataloged).ToString)
            Folder = LCase(Folder)
            If Not Folder.EndsWith("\") Then
                Folder = Folder & "\"
            End If
            For i As Integer = 1 To UBound(mFoldersBeingCataloged)
                If mFoldersBeingCataloged(i).Folder = Folder Then
                    CatalogIsInProcess = True
                    Exit Function
                End If
            Next
            CatalogIsInProcess = False
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.CatalogIsInProcess")
            CatalogIsInProcess = False
        End Try
    End Function
    ''' <summary>
    ''' The size is stored even while resize handling is suppressed, so the next layout uses the
    ''' real size.
    ''' </summary>
    Private Sub mDisplayPanel_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            DebugOutput("mDisplayPanel_Resize, mIgnoreResizeEvent = " & mIgnoreResizeEvent)
            m.PanelWidth = mDisplayPanel.Width
            m.PanelHeight = mDisplayPanel.Height
            If (mIgnoreResizeEvent = True) Then Exit Sub
            If m.IsPresentingBitmaps = True Then
                SetUpPictureBoxGrid()

                ShowVScrollbarIfNeeded()
            Else

                SetUpCatalogPage()
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.mDisplayPanel_Resize")
        End Try

    End Sub
    ''' <summary>
    ''' Shows the scrollbar only when there are at least as many files as picture boxes and more
    ''' files than the complete rows can show. For example, 3 complete rows of 4 columns show 12
    ''' files, so 20 files need the scrollbar, and Maximum becomes CInt(20 / 4) + 1 = 6.
    ''' </summary>
    Private Sub ShowVScrollbarIfNeeded()
        Try
            If m.NumFiles >= mPictureArray.Length Then

                'If the number of thumbnails that can be displayed is less than the number of thumbs that should be displayed, show the scroll bar
                If (m.NumCompleteRows * m.NumCols < m.NumFiles) Then
                    mScrollBar.Minimum = 0
                    mScrollBar.Maximum = CInt(m.NumFiles / m.NumCols) + 1
                    mScrollBar.Visible = True
                Else
                    mScrollBar.Visible = False
                End If
            Else
                mScrollBar.Visible = False
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.ShowVScrollbarIfNeeded")
        End Try
    End Sub
    ''' <summary>
    ''' Maps the scroll position to the first file shown: value v starts at file v * NumCols + 1, so
    ''' with 4 columns value 2 starts at file 9. An unchanged start is skipped so the same page is
    ''' not redrawn.
    ''' </summary>
    Private Sub mScrollBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim NextIndex As Integer
        NextIndex = (mScrollBar.Value * m.NumCols) + 1
        If NextIndex <> m.ListStartIndex Then
            DebugOutput("NextIndex: " & NextIndex)
            DisplayBitmaps(NextIndex)
        End If
    End Sub
    ''' <summary>
    ''' The menu state follows only the first selected item found among the boxes; when no box is
    ''' selected, the menu keeps its previous enabled state.
    ''' </summary>
    Private Sub mContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' We need to enable and disable the view and print menu options if the item selected does not support these options
            ' NOTE: We will enable these options if mutiple items are selected even if one of the files is not supported
            ' The Viewfile method will only launch the list of files that are supported
            For ThisPictureIndex As Integer = 0 To UBound(mPictureArray)
                If mPictureArray(ThisPictureIndex).Selected Then
                    If mPictureArray(ThisPictureIndex).FileTypeSupported Then
                        mContextMenu.MenuItems.Item(0).Enabled = True
                        mContextMenu.MenuItems.Item(1).Enabled = True
                    Else
                        mContextMenu.MenuItems.Item(0).Enabled = False
                        mContextMenu.MenuItems.Item(1).Enabled = False
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.mContextMenu_Popup")
        End Try
    End Sub
    ''' <summary>
    ''' Collects the full paths of every selected file into a one-based list with an empty slot 0,
    ''' and opens them only if at least one is selected. Selection is read from the file list, so
    ''' selected files scrolled out of view are included.
    ''' </summary>
    Private Sub mContextMenu_View(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MyList() As String = New String(0) {}
        For i As Integer = 1 To UBound(mFileList)
            If mFileList(i).IsSelected Then
                ReDim Preserve MyList(UBound(MyList) + 1)
                MyList(UBound(MyList)) = m.CurFolder & mFileList(i).FileName
            End If
        Next i
        If UBound(MyList) > 0 Then
            ViewFile(MyList, VT.View)
        End If

    End Sub
    Private Sub mContextMenu_Print(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The one-print-per-session demo check comes before any list is built.
            If DemoHasPrinted Then
                MsgBox("This demo will only print once per session!", MsgBoxStyle.Exclamation, "Demo Limitation")
                Exit Sub
            End If
            Dim MyList() As String = New String(0) {}
            For i As Integer = 1 To UBound(mFileList)
                If mFileList(i).IsSelected Then
                    ReDim Preserve MyList(UBound(MyList) + 1)
                    MyList(UBound(MyList)) = m.CurFolder & mFileList(i).FileName
                End If
            Next i
            If UBound(MyList) > 0 Then

                PrintListOfDrawings(gChannel, MyList)
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.mContextMenu_Print")
        End Try
    End Sub
    ''' <summary>
    ''' Runs the catalog executable in interactive mode. Arguments are pipe-separated switches: /F
    ''' with the current folder and /ISF=1. The user name and password are appended when a user name
    ''' is set, and /debug when IsDebug is set. This run is not recorded in the task table, so no
    ''' in-progress page follows.
    ''' </summary>
    Private Sub CatalogAll()
        Try
            Dim CmdLineParams As String

            CmdLineParams = "/F=" & m.CurFolder & "|/ISF=1"

            If gVars.UserName <> "" Then
                CmdLineParams = CmdLineParams & "|/U=" & gVars.UserName & "|/P=" & gVars.UserPassword
            End If

            If IsDebug Then
                CmdLineParams = CmdLineParams & "|/debug"
            End If

            ' The executable is looked for only in the application's own directory.
            Dim AppPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), m.CreateBitmapEXE)

            If IO.File.Exists(AppPath) Then
                System.Diagnostics.Process.Start(AppPath, CmdLineParams)
            Else
                MsgboxA("Cannot find " & m.CreateBitmapEXE & "!", Nothing, MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.CatalogAll")
        End Try
    End Sub
    Private Sub mbtnCatalogAll_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        CatalogAll()
    End Sub

    ''' <summary>
    ''' Cancels the task for the current folder. If its window is known, a kill message is posted
    ''' with the task index as wParam. The entry's folder is then blanked so the folder no longer
    ''' shows as in progress, and the options page is redrawn. Only the first matching entry is
    ''' handled.
    ''' </summary>
    Private Sub mbtnEndCatalog_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        'Find the current folder and terminate the task if found
        Try
            For i As Integer = 0 To UBound(mFoldersBeingCataloged)
                If mFoldersBeingCataloged(i).Folder = m.CurFolder Then
                    If mFoldersBeingCataloged(i).Task_Window <> IntPtr.Zero Then
                        DebugOutput("mbtnEndCatalog_Click, PostMessage: " & CInt(MessageWindowClass.MSG_TYPE.Bitmap_Task_Kill) & " for hWnd: " & mFoldersBeingCataloged(i).Task_Window.ToString())
                        PostMessage(mFoldersBeingCataloged(i).Task_Window, MessageWindowClass.MSG_TYPE.Bitmap_Task_Kill, New IntPtr(i), IntPtr.Zero)
                    End If
                    mFoldersBeingCataloged(i).Folder = ""
                    Exit For
                End If
            Next
            ' Runs even when no task matched, so Cancel always leaves the options page showing
            ' unless an error occurs.
            PresentCatalogOptions(m.CurFolder)
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.mbtnEndCatalog_Click")
        End Try

    End Sub
    ''' <summary>
    ''' Starts a silent (/S, /ISF=0) catalog run of the current folder. A new task slot is appended
    ''' first so its index can be passed as /CI; /H passes MsgWindow's handle. That same index is
    ''' what the CatalogTask properties take. When the executable is found, the in-progress page is
    ''' shown at once.
    ''' </summary>
    Private Sub mbtnCatalogFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CmdLineParams As String
        Try
            ReDim Preserve mFoldersBeingCataloged(UBound(mFoldersBeingCataloged) + 1)
            mFoldersBeingCataloged(UBound(mFoldersBeingCataloged)).Folder = m.CurFolder
            CmdLineParams = "/S|/F=" & m.CurFolder & "|/ISF=0|/CI=" & UBound(mFoldersBeingCataloged) & _
                                       "|/H=" & MsgWindow.Handle.ToString

            If gVars.UserName <> "" Then
                CmdLineParams = CmdLineParams & "|/U=" & gVars.UserName & "|/P=" & gVars.UserPassword
            End If

            If IsDebug Then
                CmdLineParams = CmdLineParams & "|/debug"
            End If
            Dim AppPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), m.CreateBitmapEXE)


            If IO.File.Exists(AppPath) Then
                System.Diagnostics.Process.Start(AppPath, CmdLineParams)
                PresentInProgressPage(m.CurFolder)
            Else
                MsgboxA("Cannot find " & m.CreateBitmapEXE & "!", Nothing, MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.mbtnCatalogFolder_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Runs when the user picks a folder in the tree. A path equal to the current folder is
    ''' ignored. Otherwise the strip is collapsed, DirPanel is moved to the new path and asked for
    ''' its files and selection, and the page is rebuilt through DisplayBitmapsForThisFolder.
    ''' </summary>
    Private Sub mDirTreeObj_DirectoryChanged(ByVal sender As Object)
        Try
            ' Any one instance of the subclass directory tree tool can answer with any subsequent change, even before it is displayed
            Dim MeDirTree As DirTreeClass = CType(sender, DirTreeClass)
            DebugOutput("mDirTreeObj_DirectoryChanged: " & MeDirTree.CurrentPath)
            If MeDirTree.CurrentPath = m.CurFolder Then
                DebugOutput("mDirTreeObj_DirectoryChanged: exiting because path didn't change")
                Exit Sub
            End If
            mDirPanel.TitleText = MeDirTree.CurrentPath
            mDirPanel.Expanded = False
            DirPanel.CurrentPath = MeDirTree.CurrentPath
            Dim ThisDirFiles As String() = New String(0) {}
            ' Resize handling is switched back on so later panel resizes relayout the new page.
            IgnoreResizeEvent = False
            DirPanel.GetAllFilesInList(ThisDirFiles)
            DisplayBitmapsForThisFolder(DirPanel.CurrentPath, ThisDirFiles, DirPanel.SelectedFiles)
            DebugOutput("mDirTreeObj_DirectoryChanged: finished")
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.mDirTreeObj_DirectoryChanged")
        End Try
    End Sub
    ''' <summary>
    ''' Updates selection in the file list, then copies it onto the visible boxes. A plain click
    ''' selects only this file and makes it the anchor. Shift selects the range between the anchor
    ''' and this file (anchor 3, click 7 selects 3 to 7) without moving the anchor. Ctrl toggles
    ''' this file alone. A right-click on a selected file keeps the selection so the menu acts on
    ''' all of it; otherwise it selects only that file.
    ''' </summary>
    Private Sub PictureObj_Click(ByVal sender As Object, ByVal VirtualKey As Integer)
        Dim PictureObj_Object As PictureItem = CType(sender, PictureItem)
        Dim i As Integer
        Dim RangeL As Integer
        Dim RangeH As Integer
        Try
            DebugOutput("PictureObj_Click, VirtualKey = " & VirtualKey & ", this.ListIndex = " & PictureObj_Object.ListIndex)
            Select Case VirtualKey

                Case 0 'Normal click, not extended selected
                    mLastSelectedIndex = PictureObj_Object.ListIndex
                    RangeL = mLastSelectedIndex
                    RangeH = mLastSelectedIndex
                Case VK_SHIFT
                    ' An anchor of 0 means there is none yet, since file indexes start at 1.
                    If mLastSelectedIndex = 0 Then
                        mLastSelectedIndex = PictureObj_Object.ListIndex
                        RangeL = mLastSelectedIndex
                        RangeH = mLastSelectedIndex
                    ElseIf PictureObj_Object.ListIndex > mLastSelectedIndex Then
                        RangeL = mLastSelectedIndex
                        RangeH = PictureObj_Object.ListIndex
                    Else
                        RangeL = PictureObj_Object.ListIndex
                        RangeH = mLastSelectedIndex
                    End If
                Case VK_CONTROL
                    ' A RangeL of -1 skips the rebuild below, leaving all other selections as they
                    ' are.
                    RangeL = -1
                    If PictureObj_Object.Selected = True Then
                        PictureObj_Object.Selected = False
                        mFileList(PictureObj_Object.ListIndex).IsSelected = False
                    Else
                        PictureObj_Object.Selected = True
                        mFileList(PictureObj_Object.ListIndex).IsSelected = True
                    End If

                Case VK_RIGHT_CLICK
                    If PictureObj_Object.Selected = True Then
                        RangeL = -1
                    Else
                        PictureObj_Object.Selected = True
                        mLastSelectedIndex = PictureObj_Object.ListIndex
                        RangeL = mLastSelectedIndex
                        RangeH = mLastSelectedIndex
                    End If
            End Select
            DebugOutput("PictureObj_Click, RangeL = " & RangeL & ", RangeH = " & RangeH)
            ' Every file outside RangeL to RangeH is deselected. A key code not handled above
            ' leaves both bounds at 0, which clears every selection since no file has index 0.
            If RangeL >= 0 Then
                For i = 1 To UBound(mFileList)
                    If (i >= RangeL) And (i <= RangeH) Then
                        mFileList(i).IsSelected = True
                    Else
                        mFileList(i).IsSelected = False
                    End If
                Next
                DebugOutput("PictureObj_Click, After mFileList")
                For i = 0 To UBound(mPictureArray)
                    DebugOutput("PictureObj_Click, mPictureArray(i).ListIndex = " & mPictureArray(i).ListIndex & _
                                ", Ubound(mFileList) = " & UBound(mFileList))
                    ' Skips empty boxes, whose ListIndex is -1.
                    If mPictureArray(i).ListIndex > -1 Then
                        If mFileList(mPictureArray(i).ListIndex).IsSelected Then
                            mPictureArray(i).Selected = True
                        Else
                            mPictureArray(i).Selected = False
                        End If
                    End If

                Next
                DebugOutput("PictureObj_Click, After mPictureArray")
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.PictureObj_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Supported files open in the viewer, with NW_Decide passed for the window choice; unsupported
    ''' types go to DrawDwgFile with an empty name. Either way the item becomes the shift-click
    ''' anchor.
    ''' </summary>
    Private Sub PictureObj_DoubleClick(ByVal sender As Object)
        Dim PictureObj_Object As PictureItem = CType(sender, PictureItem)

        If PictureObj_Object.FileName IsNot Nothing Then
            If PictureObj_Object.FileTypeSupported Then
                ViewFile(PictureObj_Object.FileName, VT.View, NEW_WINDOW.NW_Decide, "")
            Else
                DrawDwgFile(gChannel, "")
            End If
        End If

        mLastSelectedIndex = PictureObj_Object.ListIndex
    End Sub
    Private Sub PictureObj_MouseEnter(ByVal sender As Object)
        Dim PictureObj_Object As PictureItem = CType(sender, PictureItem)
        ' The tooltip shows the item's full path, set in DisplayBitmaps.
        mToolTip.SetToolTip(PictureObj_Object.PictureBox, PictureObj_Object.FileName)
        mToolTip.Active = True

    End Sub
    Private Sub PictureObj_MouseLeave(ByVal sender As Object)
        mToolTip.Active = False
    End Sub
    ''' <summary>
    ''' Arms a possible drag at the point where the left button was pressed.
    ''' </summary>
    Private Sub PictureObj_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If SelectedIndexes.Length > 0 Then
                LeftMouseDown = New Mouse_Down(True, e.X, e.Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a drag once the pointer has moved more than 3 pixels in either direction since the
    ''' press. The press flag is cleared first, so one press starts at most one drag. At least one
    ''' file must be selected, and the selection array carries a filler at index 0. The drag always
    ''' offers Copy and is started from the first picture item's box.
    ''' </summary>
    Private Sub PictureObj_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim mSelectedIndexes() As Integer
        Dim DraggedFileList() As String
        Try
            'User is mouse down and moving the pictureitem.  Launch a drag and drop of the picture item
            If (LeftMouseDown.MouseIsDown = True) AndAlso _
                (Math.Abs(LeftMouseDown.X - CSng(e.X)) > 3.0 Or Math.Abs(LeftMouseDown.Y - CSng(e.Y)) > 3.0) Then

                mSelectedIndexes = Me.SelectedIndexes
                LeftMouseDown.MouseIsDown = False
                If mSelectedIndexes.Length > 1 Then
                    Dim pictureboxData As New DataObject
                    ' Sized to the selection count: 3 selected files give an array length of 4, so
                    ' the upper bound here is 2, leaving 3 slots.
                    ReDim DraggedFileList(mSelectedIndexes.Length - 2)
                    If mFileCopyIsAllowed Then
                        For i As Integer = 1 To mSelectedIndexes.Length - 1
                            'We need to give specify a copy from instead of a move from (we aren't allowed to remove the drawing)
                            ' FL will handle the copy function when it recieves DragEnter without knowing the source
                            ' if we move from a source.
                            DraggedFileList(i - 1) = m.CurFolder & (mFileList(mSelectedIndexes(i)).FileName)
                        Next i
                        pictureboxData.SetData(DataFormats.FileDrop, DraggedFileList)
                    Else
                        ' Text payload: FLFILES= followed by the full paths joined with bars.
                        ' After the trailing bar is trimmed it reads, for example,
                        ' FLFILES=c:\a\x|c:\a\y.
                        Dim str As String = "FLFILES="
                        For iii As Integer = 1 To mSelectedIndexes.Length - 1
                            str += m.CurFolder & (mFileList(mSelectedIndexes(iii)).FileName) & "|"
                        Next

                        If str.EndsWith("|") Then str = Left(str, str.Length - 1)
                        pictureboxData.SetData(DataFormats.Text, str)
                    End If
                    ' Tags the data so a drop target can tell that it came from the thumbnail
                    ' view.
                    pictureboxData.SetData("SourceName", "PictureObj")
                    mPictureArray(0).PictureBox.DoDragDrop(pictureboxData, DragDropEffects.Copy)
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, , "FLBitmapClass.PictureObj_MouseMove")
        End Try
    End Sub
    ''' <summary>
    ''' Treats any path whose first three characters are ftp, in any case, as an FTP site. Strings
    ''' shorter than three characters are compared whole.
    ''' </summary>
    Private Function IsFTPSite(ByVal Folder As String) As Boolean
        If (LCase(Left$(Folder, 3)) = "ftp") Then
            IsFTPSite = True
        Else
            IsFTPSite = False
        End If
    End Function

End Class
