' Wraps a native file-browser panel from fltools.dll inside a WinForms Panel docked into a
' DotNetBar dock container, and turns the panel's callbacks into events, context menus and file
' operations. The constructor loads the library, obtains a panel instance, creates it inside the
' container and registers FilesPanelEvent as its callback; later members work through the
' mFilesPanelInstance handle, most of them treating IntPtr.Zero as "no panel". The native side
' reports the selection as one pipe-separated string of names. GetFilesPanelSelFileList splits it
' into a list whose slot 0 is an empty placeholder, and GetSelectedFiles joins each name to the
' current directory. The InitialPath setter, its worker SetInitialPath and the FullPath setter
' share mPathLock, ThreadIsRunning and mPathWaitingToBeSet, so a full path requested while the
' initial directory is being applied is set afterwards. Close hides and frees the native panel,
' and frees the library only if this instance loaded it.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Reflection
Imports DevComponents.DotNetBar
Imports System.Text

Public Class Directory_Panel

    ''' <summary>
    ''' The same file name is used by every DllImport below and by the constructor's LoadLibrary
    ''' call, which loads it from the executable's folder so later imported calls find that module
    ''' already loaded.
    ''' </summary>
    Private Const Tools_Dll As String = "fltools.dll"

    ''' <summary>
    ''' Handle of the native panel; IntPtr.Zero means creation failed or Close has run, and most
    ''' members check it before calling into the library.
    ''' </summary>
    Private mFilesPanelInstance As IntPtr
    ''' <summary>
    ''' Assigned in SetFilesPanelCallback and held for the life of this object, alongside the native
    ''' panel that calls back through it.
    ''' </summary>
    Private CB_Delegate As FilesPanelCallBack
    ''' <summary>
    ''' Non-zero only when this instance loaded the library itself in the constructor, which is the
    ''' only case in which Close frees it.
    ''' </summary>
    Private mFLToolsHandle As IntPtr

    <DllImport(Tools_Dll)> Private Shared Function GetControl(ByVal Index As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' Creates the native panel window as a child of hWndParent, at the given position and size
    ''' inside that window.
    ''' </summary>
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelCreate(ByVal ipan As IntPtr, ByVal hWndParent As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, _
        ByVal nHeight As Integer)
    End Sub
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelSetPos(ByVal ipan As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal W As Integer, ByVal h As Integer)
    End Sub
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelHide(ByVal ipan As IntPtr)
    End Sub

    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelShow(ByVal ipan As IntPtr)
    End Sub
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelFree(ByVal ipan As IntPtr)
    End Sub
    ''' <summary>
    ''' Declared with Unicode marshalling like the other string-taking imports, so .NET strings pass
    ''' as UTF-16.
    ''' </summary>
    <DllImport(Tools_Dll, CharSet:=CharSet.Unicode)> Private Shared Function FilesPanelFindString(ByVal ipan As IntPtr, ByVal szDrawingName As String) As IntPtr
    End Function
    ''' <summary>
    ''' Fills the builder with the selected item names as one pipe-separated string; callers join
    ''' these names to the current directory themselves.
    ''' </summary>
    <DllImport(Tools_Dll, CharSet:=CharSet.Unicode)> Private Shared Function FilesPanelGetCurFileSel(ByVal ipan As IntPtr, ByVal selfiles As Text.StringBuilder) As Integer
    End Function
    ''' <summary>
    ''' Same native entry point as FilesPanelGetCurFileSel, declared again with a String argument;
    ''' callers pass Nothing to learn the buffer size, then call the StringBuilder form to fill a
    ''' buffer of that capacity.
    ''' </summary>
    <DllImport(Tools_Dll, EntryPoint:="FilesPanelGetCurFileSel", CharSet:=CharSet.Unicode)> Private Shared Function FilesPanelGetCurFileSel_GetSize(ByVal ipan As IntPtr, ByVal selfiles As String) As Integer
    End Function

    <DllImport(Tools_Dll, CharSet:=CharSet.Unicode)> Private Shared Sub FilesPanelSetCurFileSel(ByVal ipan As IntPtr, ByVal selfiles As String)
    End Sub
    ''' <summary>
    ''' Writes the current directory into szDir, up to maxlen characters; callers pass a
    ''' 256-character builder and maxlen 255.
    ''' </summary>
    <DllImport(Tools_Dll, CharSet:=CharSet.Unicode)> Private Shared Sub FilesPanelGetCurDir(ByVal ipan As IntPtr, ByVal szDir As Text.StringBuilder, ByVal maxlen As Integer)
    End Sub
    <DllImport(Tools_Dll, CharSet:=CharSet.Unicode)> Private Shared Sub FilesPanelSetCurDir(ByVal ipan As IntPtr, ByVal szDir As String)
    End Sub

    ''' <summary>
    ''' Returns 1 for a selected index, which is the value SelectedIndexes and OKForDemo test for.
    ''' </summary>
    <DllImport(Tools_Dll)> Private Shared Function FilesPanelGetSel(ByVal ipan As IntPtr, ByVal Index As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' tf is 1 to select the item at Index and 0 to deselect it.
    ''' </summary>
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelSetSel(ByVal ipan As IntPtr, ByVal Index As Integer, ByVal tf As Integer)
    End Sub
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelSetTopIndex(ByVal ipan As IntPtr, ByVal Index As Integer)
    End Sub
    ''' <summary>
    ''' Returns the current item index as an IntPtr; SelectedIndex treats a negative value as no
    ''' current item.
    ''' </summary>
    <DllImport(Tools_Dll)> Private Shared Function FilesPanelGetCurSel(ByVal ipan As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Item count as an IntPtr; callers convert it with ToInt32 and loop from 0 to count - 1.
    ''' </summary>
    <DllImport(Tools_Dll)> Private Shared Function FilesPanelGetCount(ByVal ipan As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Number of selected items; zero means nothing is selected.
    ''' </summary>
    <DllImport(Tools_Dll)> Private Shared Function FilesPanelGetSelCount(ByVal ipan As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Reloads the file list only; the folder tree is reloaded separately through
    ''' FilesPanelRefreshDirTree.
    ''' </summary>
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelRefreshFileList(ByVal ipan As IntPtr)
    End Sub

    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelRefreshDirTree(ByVal ipan As IntPtr)
    End Sub

    ''' <summary>
    ''' Points the panel at a full file path; used both directly by the FullPath setter and from the
    ''' worker thread in SetInitialPath.
    ''' </summary>
    <DllImport(Tools_Dll, CharSet:=CharSet.Unicode)> Private Shared Sub FilesPanelSetFullPath(ByVal ipan As IntPtr, ByVal szFullPath As String)
    End Sub

    <DllImport(Tools_Dll)> Private Shared Function FilesPanelFileTypeDlg(ByVal ipan As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Copies the text of the item at Index into the builder; GetAllFilesInList reads each list
    ''' entry with it.
    ''' </summary>
    <DllImport(Tools_Dll, CharSet:=CharSet.Unicode)> Private Shared Function FilesPanelGetText(ByVal ipan As IntPtr, _
                        ByVal Index As Integer, ByVal szDrawingName As Text.StringBuilder) As IntPtr
    End Function
    ''' <summary>
    ''' The callback receives the panel handle, an event code in WParam and event data in lParam;
    ''' this class passes zero as lParam here.
    ''' </summary>
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelSetParentEventCallback(ByVal ipan As IntPtr, ByVal FilesPanelCallbackProc As FilesPanelCallBack, ByVal lParam As IntPtr)
    End Sub

    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelSetFileTypeLinkText(ByVal ipan As IntPtr)
    End Sub
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelSetFocus(ByVal iPan As IntPtr)
    End Sub
    ''' <summary>
    ''' SendKeyStroke uses this to post the standard key-down and key-up window messages to the
    ''' panel.
    ''' </summary>
    <DllImport(Tools_Dll)> Private Shared Sub FilesPanelPostMessage(ByVal ipan As IntPtr, ByVal iMessage As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr)
    End Sub
    ''' <summary>
    ''' Besides being posted by SendKeyStroke, this &amp;H100 (256) is reused as the capacity of the
    ''' directory and item StringBuilders.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101


    ''' <summary>
    ''' Public enum whose values start at 1, so 0 is not a member.
    ''' </summary>
    Public Enum NAV_INDEX
        NAV_VIEW = 1
        NAV_PRINT = 2
        NAV_ADD_DATA = 3
    End Enum

    Public NavPopUpIndex As Directory_Panel.NAV_INDEX
    ''' <summary>
    ''' True only while the constructor is creating the native panel.
    ''' </summary>
    Private InTreeCreate As Boolean
    ''' <summary>
    ''' Together with mEnabled, gates the FullPath setter; starts True.
    ''' </summary>
    Private mIsSmartList As Boolean = True
    ''' <summary>
    ''' Starts False, so the InitialPath and FullPath setters do nothing until Enabled is set to
    ''' True.
    ''' </summary>
    Private mEnabled As Boolean = False
    ''' <summary>
    ''' Last bounds given to Move, stored in screen coordinates.
    ''' </summary>
    Private mClientRect As New Drawing.Rectangle
    ''' <summary>
    ''' Dock container that receives the wrapper panel; also used to convert points and rectangles
    ''' to screen coordinates.
    ''' </summary>
    Private mParent As PanelDockContainer
    ''' <summary>
    ''' Directory applied by SetInitialPath on its worker thread; written by the InitialPath setter
    ''' before that thread starts.
    ''' </summary>
    Private mInitialPath As String
    ''' <summary>
    ''' Latest full path requested while the worker thread runs; empty means nothing is pending.
    ''' Only one path is held, so a second request before the worker drains it replaces the first.
    ''' </summary>
    Private mPathWaitingToBeSet As String
    ''' <summary>
    ''' True from the moment InitialPath starts the worker until SetInitialPath finds nothing
    ''' pending; the FullPath setter reads it under mPathLock.
    ''' </summary>
    Private ThreadIsRunning As Boolean
    ''' <summary>
    ''' Guards mPathWaitingToBeSet and ThreadIsRunning between the UI thread and the SetInitialPath
    ''' worker.
    ''' </summary>
    Private ReadOnly mPathLock As New Object
    Private mPreserveCase As Boolean = False
    ''' <summary>
    ''' Target folder for paste, new-folder and rename-folder actions; set to the current directory
    ''' when a drag ends and to the clicked folder on a folder right-click.
    ''' </summary>
    Private mSelectedFolder As String
    ''' <summary>
    ''' WinForms panel whose window handle parents the native panel; it fills the dock container,
    ''' and its Resize handler keeps the native panel the same size.
    ''' </summary>
    Private mContainerPanel As Windows.Forms.Panel
    ''' <summary>
    ''' Mirrors the sort setting last written by UseExplorerSort; starts False.
    ''' </summary>
    Private mUseExplorerSort As Boolean

    ''' <summary>
    ''' RenameFolder is 1 and NewFolder takes 2 by implicit increment.
    ''' </summary>
    Private Enum DIALOG_ACTION
        RenameFolder = 1
        NewFolder
    End Enum

    ''' <summary>
    ''' Both menus are built on first use by CreateContextMenu and CreateDirectoryContextMenu, then
    ''' reused for every later popup.
    ''' </summary>
    Private mFileContextMenu As ButtonItem
    Private mFolderContextMenu As ButtonItem
    ''' <summary>
    ''' Raised with the directory re-read from the panel when the native side reports a
    ''' current-directory change.
    ''' </summary>
    Public Event DirectoryChanged(ByVal NewPath As String)
    ''' <summary>
    ''' Raised from the native got-focus event, after the Print button state has been refreshed.
    ''' </summary>
    Public Event GotFocus()

    ''' <summary>
    ''' Pass FLToolsIsLoaded as True when the library is already loaded elsewhere; then no library
    ''' handle is kept and Close will not free it. x, y, nWidth and nHeight set the initial native
    ''' bounds inside the container, which later resizes it.
    ''' </summary>
    Public Sub New(ByVal Parent As PanelDockContainer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, Optional ByVal FLToolsIsLoaded As Boolean = False)

        Try
            mParent = Parent

            If Not FLToolsIsLoaded Then
                ' The library is looked for next to the executing assembly, not on the search
                ' path.
                Dim FLToolsPath As String = Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location) & "\" & Tools_Dll
                mFLToolsHandle = LoadLibrary(FLToolsPath)
                If mFLToolsHandle = IntPtr.Zero Then
                    ' End terminates the whole application, because no member here can work
                    ' without the library.
                    MsgboxA("Could not load FLTOOLS!")
                    End
                End If
            End If
            ' The container is created first so that its window handle can parent the native
            ' panel.
            mContainerPanel = New Windows.Forms.Panel
            AddHandler mContainerPanel.Resize, AddressOf mContainerPanel_Resize

            InTreeCreate = True

            ' A zero result stops construction before the container is added to the parent,
            ' leaving this object without a panel, so members that check the handle do nothing.
            mFilesPanelInstance = GetControl(20)
            If mFilesPanelInstance = IntPtr.Zero Then
                MsgboxA("Could not get a Files Panel Object!")
                Exit Sub
            End If
            'calling Files Panel size will strategically pick next free control
            FilesPanelCreate(mFilesPanelInstance, mContainerPanel.Handle, x, y, nWidth, nHeight)
            ' The panel is shown before its callback is registered.
            FilesPanelShow(mFilesPanelInstance)
            ' Set the parent event callback function.
            SetFilesPanelCallback(mFilesPanelInstance)
            ' Added and docked last; any size change from docking reaches the native panel through
            ' mContainerPanel_Resize.
            mParent.Controls.Add(mContainerPanel)
            mContainerPanel.Dock = Windows.Forms.DockStyle.Fill
            InTreeCreate = False

        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.New")
        End Try
    End Sub

    ''' <summary>
    ''' Deselects each item in turn from index 0 to count - 1; does nothing when there is no panel
    ''' or the list is empty.
    ''' </summary>
    Public Sub ClearSelections()

        Dim i As Integer
        If Not mFilesPanelInstance = IntPtr.Zero Then
            For i = 0 To FilesPanelGetCount(mFilesPanelInstance).ToInt32 - 1
                FilesPanelSetSel(mFilesPanelInstance, i, 0)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Hides and frees the native panel, then frees the library if this instance loaded it; any
    ''' exception is swallowed.
    ''' </summary>
    Public Sub Close()

        Try
            ' The handle is copied and the field zeroed before freeing, so members called
            ' afterwards see no panel rather than a freed handle.
            Dim pan As IntPtr = mFilesPanelInstance
            mFilesPanelInstance = IntPtr.Zero
            If Not pan = IntPtr.Zero Then
                FilesPanelHide(pan)
                FilesPanelFree(pan)
            End If
            If Not mFLToolsHandle = IntPtr.Zero Then
                FreeLibrary(mFLToolsHandle)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Get returns the panel's current directory, or "" when there is no panel or on error. Set is
    ''' silently ignored when there is no panel or the directory does not exist.
    ''' </summary>
    Public Property CurrentPath() As String
        Get
            Try
                If Not mFilesPanelInstance = IntPtr.Zero Then
                    ' Capacity 256 characters, with maxlen 255 passed to the native call below.
                    Dim szDir As New Text.StringBuilder(WM_KEYDOWN)
                    FilesPanelGetCurDir(mFilesPanelInstance, szDir, 255)
                    Return szDir.ToString
                Else
                    Return ""
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.CurrentPath.Get")
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)

            If Not mFilesPanelInstance = IntPtr.Zero Then
                If Directory.Exists(Value) Then FilesPanelSetCurDir(mFilesPanelInstance, Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only a flag held by this class; it does not enable or disable the native panel, but gates
    ''' the InitialPath and FullPath setters.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal Value As Boolean)
            mEnabled = Value
        End Set
    End Property
    ''' <summary>
    ''' Number of items in the list, or 0 when there is no panel.
    ''' </summary>
    Public ReadOnly Property FileCount() As Integer
        Get
            If Not mFilesPanelInstance = IntPtr.Zero Then
                Return FilesPanelGetCount(mFilesPanelInstance).ToInt32
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Get returns the current directory joined to the first selected name, or "" with no panel, no
    ''' current directory, no selection or on error. For example, directory "C:\Dwg\" and selection
    ''' "a.dwg|b.dwg" give "C:\Dwg\a.dwg".
    ''' </summary>
    Public Property FullPath() As String
        Get
            Try
                If Not mFilesPanelInstance.Equals(IntPtr.Zero) Then
                    Dim strBuff As New Text.StringBuilder
                    Dim sz As Integer
                    Dim filelist() As String
                    Dim ThisDir As String
                    ThisDir = CurrentPath
                    If Not ThisDir = "" Then
                        ' Two-step read: ask for the size, grow the builder to it, then fetch the
                        ' selection string.
                        sz = FilesPanelGetCurFileSel_GetSize(mFilesPanelInstance, Nothing)
                        strBuff.EnsureCapacity(sz)
                        FilesPanelGetCurFileSel(mFilesPanelInstance, strBuff)
                        ' Slot 0 is the empty placeholder; GetFilesPanelSelFileList appends after
                        ' it, so filelist(1) holds the first selected name.
                        ReDim filelist(0)
                        If GetFilesPanelSelFileList(strBuff.ToString, filelist) > 0 Then
                            DebugOutput("ThisDir & FileList(1):" & ThisDir & filelist(1))
                            Return ThisDir & filelist(1)
                        End If
                    Else
                        Return ""
                    End If
                    Return ""

                Else
                    Return ""
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.FullPath")
                Return ""
            End Try

        End Get
        Set(ByVal Value As String)
            ' Set applies the path only when IsSmartList and Enabled are both True and the file
            ' exists; otherwise it is ignored without error.
            Try
                DebugOutput("in FullPath.Set: file = " & Value & ", mIsSmartList = " & mIsSmartList.ToString & ", mEnabled = " & mEnabled.ToString)
                If mIsSmartList And mEnabled Then
                    If File.Exists(Value) Then
                        ' Checking the flag and storing the path under one lock means
                        ' SetInitialPath cannot finish between the check and the store, which
                        ' would leave a queued path that nothing applies.
                        SyncLock mPathLock
                            If ThreadIsRunning Then
                                DebugOutput("in FullPath.Set: thread is running.")
                                ' Overwrites any earlier waiting path; the worker applies this one
                                ' after it has set the initial directory.
                                mPathWaitingToBeSet = Value
                            Else
                                DebugOutput("in FullPath.Set: calling FilesPanelSetFullPath, mFilesPanelInstance = " & mFilesPanelInstance.ToString)
                                FilesPanelSetFullPath(mFilesPanelInstance, Value)
                            End If
                        End SyncLock
                    End If
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.FullPath.Set")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Fills FileList with the text of every item, 1-based with slot 0 empty, and returns True only
    ''' when the current directory is non-empty and there is at least one item. With 3 items,
    ''' FileList gets 4 slots and the names land in 1 to 3; otherwise it stays a one-slot array and
    ''' False is returned.
    ''' </summary>
    Public Function GetAllFilesInList(ByRef FileList() As String) As Boolean
        'Returns true if any files on the list

        Dim ThisDir As New StringBuilder(WM_KEYDOWN)
        Dim ThisFile As New Text.StringBuilder(WM_KEYDOWN)
        Try
            DebugOutput("in Directory_Panel.GetAllFilesInList")
            FilesPanelGetCurDir(mFilesPanelInstance, ThisDir, 255)
            ReDim FileList(0)

            If Not ThisDir.ToString = "" Then
                Dim Items As Integer
                Dim z As Integer
                Items = FilesPanelGetCount(mFilesPanelInstance).ToInt32
                If Items > 0 Then
                    Dim i As Integer
                    ReDim FileList(Items)
                    z = Items - 1
                    For i = 0 To z
                        ' The builder is emptied each pass so one item's text is not appended
                        ' after the previous one.
                        ThisFile.Length = 0
                        FilesPanelGetText(mFilesPanelInstance, i, ThisFile)
                        FileList(i + 1) = ThisFile.ToString
                    Next i
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.GetAllFilesInList")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Ignored when the value is empty, Enabled is False or there is no panel. Otherwise the
    ''' directory is applied on a new background thread through SetInitialPath, and the setter
    ''' returns without waiting for it.
    ''' </summary>
    Public WriteOnly Property InitialPath() As String
        Set(ByVal Value As String)

            Try
                If Value = "" Or Not mEnabled Then Exit Property

                If Not mFilesPanelInstance = IntPtr.Zero Then
                    mInitialPath = Value
                    Dim Thread1 As New Threading.Thread(AddressOf SetInitialPath)
                    ' The flag is set before Start, so a FullPath set arriving straight after is
                    ' queued instead of racing the directory change.
                    ThreadIsRunning = True
                    Thread1.Start()
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.InitialPath.Set")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Here the flag only gates the FullPath setter.
    ''' </summary>
    Public Property IsSmartList() As Boolean
        Get
            Return mIsSmartList
        End Get
        Set(ByVal Value As Boolean)
            mIsSmartList = Value
        End Set
    End Property

    ''' <summary>
    ''' Moves the native panel within its parent window and records the same bounds converted to
    ''' screen coordinates.
    ''' </summary>
    Public Sub Move(ByVal X As Integer, ByVal Y As Integer, ByVal width As Integer, ByVal Height As Integer)

        Try
            If Not mFilesPanelInstance = IntPtr.Zero Then FilesPanelSetPos(mFilesPanelInstance, X, Y, width, Height)
            mClientRect.X = X
            mClientRect.Y = Y
            mClientRect.Width = width
            mClientRect.Height = Height
            ' RectangleToScreen shifts by the container's client origin; if that origin is at
            ' screen (100, 50), Move(10, 20, w, h) stores X = 110 and Y = 70.
            mClientRect = mParent.RectangleToScreen(mClientRect)
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.Move")
        End Try
    End Sub
    ''' <summary>
    ''' Count of selected items, or 0 when there is no panel, nothing is selected or an error
    ''' occurs.
    ''' </summary>
    Public ReadOnly Property NumSelectedFiles() As Integer
        Get
            Try
                If Not mFilesPanelInstance = IntPtr.Zero Then
                    Dim NumSelected As IntPtr = FilesPanelGetSelCount(mFilesPanelInstance)
                    If Not NumSelected = IntPtr.Zero Then
                        Return NumSelected.ToInt32
                    Else
                        Return 0
                    End If
                Else
                    Return 0
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.NumSelectedFiles")
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reloads only the file list; RefreshFolderList below reloads the folder tree. Both do nothing
    ''' when there is no panel.
    ''' </summary>
    Public Sub RefreshFileList()

        Try
            DebugOutput("in DirPanel.RefreshFileList")
            If Not mFilesPanelInstance = IntPtr.Zero Then
                DebugOutput("DirPanel.RefreshFileList - before FilesPanelRefreshDirTree")
                FilesPanelRefreshFileList(mFilesPanelInstance)
            End If
            DebugOutput("finished DirPanel.RefreshFileList")
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.Refresh")
        End Try
    End Sub

    Public Sub RefreshFolderList()

        Try
            DebugOutput("in DirPanel.RefreshFolderList")
            If Not mFilesPanelInstance = IntPtr.Zero Then
                DebugOutput("DirPanel.RefreshFolderList - before FilesPanelRefreshDirTree")
                FilesPanelRefreshDirTree(mFilesPanelInstance)
            End If
            DebugOutput("DirPanel.RefreshFolderList - done")
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.Refresh")
        End Try
    End Sub


    ''' <summary>
    ''' Returns the selected names without their directory in slots 1 to n, with slot 0 empty; when
    ''' nothing is selected, only the placeholder slot is returned.
    ''' </summary>
    Public ReadOnly Property SelectedFiles() As String()
        Get
            Try
                Dim FileList() As String
                Dim strBuff As New Text.StringBuilder()
                ReDim FileList(0)
                Dim sz As Integer = FilesPanelGetCurFileSel_GetSize(mFilesPanelInstance, Nothing)
                strBuff.EnsureCapacity(sz)
                FilesPanelGetCurFileSel(mFilesPanelInstance, strBuff)
                GetFilesPanelSelFileList(strBuff.ToString, FileList)
                Return FileList
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.SelectedFiles.Get")
                ReDim SelectedFiles(0)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Get reports a negative native index, meaning no current item, as 0, the same as the first
    ''' item, and returns 0 with no panel. Set ignores values outside 0 to count - 1; with 5 items,
    ''' 4 is accepted and 5 is ignored.
    ''' </summary>
    Public Property SelectedIndex() As Integer
        Get
            Try
                If Not mFilesPanelInstance = IntPtr.Zero Then
                    Dim Index As IntPtr = FilesPanelGetCurSel(mFilesPanelInstance)
                    If Index.ToInt32 > -1 Then
                        Return Index.ToInt32
                    Else
                        Return 0
                    End If
                Else
                    Return 0
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.SelectedIndex.get")
                Return 0
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                Dim NumFiles As Integer
                NumFiles = FilesPanelGetCount(mFilesPanelInstance).ToInt32
                If Value > -1 And Value <= NumFiles - 1 Then
                    Dim CurSel As Integer
                    CurSel = FilesPanelGetCurSel(mFilesPanelInstance).ToInt32
                    ' Only the current item is deselected before the new one is selected, so other
                    ' items of a multi-selection stay selected.
                    FilesPanelSetSel(mFilesPanelInstance, CurSel, 0)
                    FilesPanelSetSel(mFilesPanelInstance, Value, 1)
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.SelectedIndex.Set")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Get walks every item and writes each selected index, in ascending order, into the front of
    ''' the array, with z counting them; with items 0 to 4 and 1 and 3 selected, the array has
    ''' length 5 and starts 1, 3. With no panel or no selection, a one-element array is returned.
    ''' </summary>
    Public Property SelectedIndexes() As Integer()
        Get
            Dim Selected(0) As Integer
            Try
                If Not mFilesPanelInstance = IntPtr.Zero Then
                    Dim Items As Integer
                    Dim i As Integer
                    Items = FilesPanelGetCount(mFilesPanelInstance).ToInt32
                    If Not FilesPanelGetSelCount(mFilesPanelInstance) = IntPtr.Zero Then
                        ReDim Selected(Items - 1)
                        Dim z As Integer = 0
                        For i = 0 To Items - 1
                            If FilesPanelGetSel(mFilesPanelInstance, i).ToInt32 = 1 Then
                                Selected(z) = i
                                z = z + 1
                            End If
                        Next i
                    End If
                End If
                Return Selected
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.SelectedIndexes.Get")
                Return Selected
            End Try
        End Get
        Set(ByVal Value As Integer())
            'set the array of selected items
            Try
                Dim i As Integer
                Dim Items As Integer = FilesPanelGetCount(mFilesPanelInstance).ToInt32
                For i = 0 To Items - 1
                    FilesPanelSetSel(mFilesPanelInstance, i, 0)
                Next i
                If Not Value Is Nothing Then
                    For Each i In Value
                        FilesPanelSetSel(mFilesPanelInstance, i, 1)
                    Next
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.SelectedIndexes.Set")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Posts a key-down and then a key-up with the same lParam; a zero KeyCode is ignored. The
    ''' messages are posted, so this returns before the panel handles them.
    ''' </summary>
    Public Sub SendKeyStroke(ByVal KeyCode As IntPtr, ByVal lparam As IntPtr)
        Try
            If Not KeyCode.Equals(IntPtr.Zero) Then
                FilesPanelPostMessage(mFilesPanelInstance, WM_KEYDOWN, KeyCode, lparam)
                FilesPanelPostMessage(mFilesPanelInstance, WM_KEYUP, KeyCode, lparam)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.SendKeyStroke")
        End Try
    End Sub

    ''' <summary>
    ''' Hands keyboard focus to the native panel window.
    ''' </summary>
    Public Sub SetFocus()
        Try
            FilesPanelSetFocus(mFilesPanelInstance)
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.SetFocus")
        End Try
    End Sub
    ''' <summary>
    ''' Asks the native panel to refresh its file-type link text; does nothing when there is no
    ''' panel.
    ''' </summary>
    Public Sub UpdateLinkText()

        Try
            If Not mFilesPanelInstance = IntPtr.Zero Then
                FilesPanelSetFileTypeLinkText(mFilesPanelInstance)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.UpdateLinkText")
        End Try
    End Sub
    ''' <summary>
    ''' Set acts only when the value changes: it writes SORT_DIR_LISTING as 1 or 0 for gChannel,
    ''' then refreshes the file list so the new order shows.
    ''' </summary>
    Public Property UseExplorerSort() As Boolean
        Get
            Return mUseExplorerSort
        End Get
        Set(ByVal Value As Boolean)

            Try
                If Not Value = mUseExplorerSort Then
                    mUseExplorerSort = Value
                    If mUseExplorerSort Then
                        SetFLConfig(gChannel, CFGTYPE.SORT_DIR_LISTING, 1)
                    Else
                        SetFLConfig(gChannel, CFGTYPE.SORT_DIR_LISTING, 0)
                    End If
                    RefreshFileList()
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.UseExplorerSort.Set")
            End Try
        End Set
    End Property
#Region "Private Functions"
    ''' <summary>
    ''' Callback from the native panel, with the event code in WParam and event data in lParam. It
    ''' returns 0 for every event except NEED_FILETYPES, which returns 1; errors are reported and
    ''' also give 0.
    ''' </summary>
    Private Function FilesPanelEvent(ByVal ipan As IntPtr, ByVal WParam As IntPtr, ByVal lParam As IntPtr) As Integer

        Try
            DebugOutput("FilesPanel - WParam: " & WParam.ToString & ", lParam: " & lParam.ToString)

            Dim lngCode As Integer
            lngCode = WParam.ToInt32
            Select Case lngCode
                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_SELCHANGE
                    ' The preview changes only when a preview object exists and exactly one file
                    ' is selected; GetSelectedFiles supplies its full path.
                    If Not ThumbNailObj Is Nothing Then
                        Dim filelist() As String
                        ReDim filelist(0)

                        If GetSelectedFiles(filelist) = 1 Then
                            ThumbNailObj.CurrentFile = filelist(1)
                        End If
                    End If
                    Return 0
                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_GOT_FOCUS
                    ' The Print button state is recomputed only when something is selected, but
                    ' GotFocus is raised either way.
                    Dim Count As IntPtr = FilesPanelGetSelCount(ipan)
                    If Count.ToInt32 > 0 Then
                        Dim t As New ThisTool(frmMain.DotNetBarManager1)
                        t("ID_Print").Enabled = IsOKToPrint()
                    End If
                    RaiseEvent GotFocus()
                    Return 0
                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_DBLCLK
                    Try
                        ' When the demo check refuses, Exit Function returns the default 0.
                        If Not OKForDemo("View") Then
                            Exit Function
                        End If
                        ViewFromFilesSelected(ipan)
                        Return 0
                    Catch ex As Exception
                        HandleError(True, ex, "", "Directory_Panel.FilesPanelEvent.FILE_TAB_EVENT_FILE_DBLCLK")
                        Return 0
                    End Try
                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_START_DRAG
                    Return 0
                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_FILE_END_DRAG
                    ' A drag that ends with nothing selected does nothing; otherwise the current
                    ' directory becomes the paste target and the file menu opens at the mouse.
                    Dim Count As IntPtr = FilesPanelGetSelCount(ipan)
                    If Count.ToInt32 = 0 Then Return 0
                    mSelectedFolder = CurrentPath
                    CreateContextMenu()
                    Return 0
                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_NEED_FILETYPES
                    ' The list is placed at (0, 20) in the dock container's client area, converted
                    ' to screen coordinates.
                    Call DisplayFileTypesList(mParent.PointToScreen(New Point(0, 20)))
                    Return 1
                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_FILETYPES_DROPPED
                    gVars.ExtensionListIsActive = False
                    Return 0
                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_FOLDER_RT_BUTTON
                    Dim folderText As String
                    ' lParam points to a UTF-16 string naming the clicked folder; an empty name
                    ' opens no menu.
                    folderText = Marshal.PtrToStringUni(lParam)
                    If Not folderText = "" Then
                        mSelectedFolder = folderText
                        CreateDirectoryContextMenu()
                    End If
                    Return 0
                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_KEYPRESS
                    ' For key presses, lParam carries the key code.
                    Select Case lParam.ToInt32
                        Case 13 'Enter key
                            ViewFromFilesSelected(ipan)
                        Case 46 'Delete
                            DeleteFiles()
                    End Select
                    Return 0

                Case FL_PANEL_EVENTS.FILE_TAB_EVENT_CURDIR_CHANGED
                    ' The new directory is read back from the panel rather than taken from lParam.
                    RaiseEvent DirectoryChanged(CurrentPath)
                    Return 0
                Case Else
                    Return 0
            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.FilesPanelEvent")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Splits a pipe-separated buffer and appends each non-empty piece to FileList, growing it by
    ''' one slot each time, then returns the upper bound. Callers first reset FileList to one slot,
    ''' so the result equals the number of names. For example, "a.dwg||b.dwg|" gives {"", "a.dwg",
    ''' "b.dwg"} and returns 2. An empty buffer returns 0 and leaves FileList as it was.
    ''' </summary>
    Private Function GetFilesPanelSelFileList(ByVal FileBuff As String, ByRef FileList() As String) As Integer

        Dim t() As String
        Dim I As Integer

        Try
            GetFilesPanelSelFileList = 0
            If FileBuff = "" Then Exit Function
            t = FileBuff.Split("|"c)
            For I = 0 To UBound(t)
                If Not t(I) = "" Then
                    ReDim Preserve FileList(UBound(FileList) + 1)
                    FileList(UBound(FileList)) = t(I)
                End If
            Next

            GetFilesPanelSelFileList = UBound(FileList)
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.GetFilesPanelSelFileList")
            GetFilesPanelSelFileList = 0
        End Try

    End Function


    ''' <summary>
    ''' Resets FileList to the placeholder slot, fills slots 1 to n with the current directory text
    ''' followed by each selected name, and returns n. It returns 0 when there is no current
    ''' directory, no selection or an error. Names are appended directly, with no separator added.
    ''' </summary>
    Private Function GetSelectedFiles(ByRef FileList() As String) As Integer
        'Returns the Number of elements of the array
        Dim FileBuff As New System.Text.StringBuilder()
        Dim CurrentDir As String
        Dim cName As New Text.StringBuilder(WM_KEYDOWN)
        Try
            FilesPanelGetCurDir(mFilesPanelInstance, cName, 255)
            CurrentDir = cName.ToString()

            ReDim FileList(0)

            If Not CurrentDir = "" Then
                Dim sz As Integer = FilesPanelGetCurFileSel_GetSize(mFilesPanelInstance, Nothing)
                FileBuff.EnsureCapacity(sz)
                FilesPanelGetCurFileSel(mFilesPanelInstance, FileBuff)

                If GetFilesPanelSelFileList(FileBuff.ToString, FileList) = 0 Then
                    Return 0
                Else
                    Dim index As Integer
                    For index = 1 To UBound(FileList)
                        FileList(index) = CurrentDir & FileList(index)
                    Next
                    Return UBound(FileList)
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.GetSelectedFiles")
            Return 0
        End Try
    End Function

    Private Function OKForDemo(ByVal Action As String) As Boolean
        'We only let them view/print the first three files, but if they select more
        'Than 3, tell them they're messing with the demo

        Dim Value As IntPtr
        Dim max As Integer
        Dim I As Integer

        Try
            Value = FilesPanelGetCount(mFilesPanelInstance)
            max = Value.ToInt32
            ' Indexes are scanned from 3 upward; the first selected one found shows the message
            ' for Action and returns False, so a selection within 0 to 2 passes and any selection
            ' touching index 3 fails. Action strings other than "View" and "Print" get no message
            ' but still return False.
            For I = 3 To max
                Value = FilesPanelGetSel(mFilesPanelInstance, I)
                If Value.ToInt32 = 1 Then
                    Select Case Action
                        Case "View"
                            MsgBox("This Demo will only view the first three files in the File List!", MsgBoxStyle.Exclamation + _
                            MsgBoxStyle.OkOnly, "Demo Limitation")
                        Case "Print"
                            MsgBox("This Demo will only print the first three files in the File List!", MsgBoxStyle.Exclamation + _
                            MsgBoxStyle.OkOnly, "Demo Limitation")
                    End Select
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.OKForDemo")
            ' On error the check passes, so the action goes ahead.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Returns Yes when the target does not exist, the button chosen when it does, and No on error;
    ''' the paste handlers act only on Yes, No and Cancel.
    ''' </summary>
    Private Function OKtoCopy(ByVal DestinationFile As String) As MsgBoxResult
        'Tests for overwrite of existing file and warns user.
        Dim TargetExists As Boolean
        Try
            ' Check to see if file already exists.
            TargetExists = File.Exists(DestinationFile)
            If TargetExists = True Then
                OKtoCopy = MsgBox("This folder already contains a file named: '" & Path.GetFileName(DestinationFile) & "'." & vbCrLf & _
                vbCrLf & "Do you wish to replace this file?", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, "Confirm File Replacement")
            Else
                OKtoCopy = MsgBoxResult.Yes
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.OKtoCopy")
            Return MsgBoxResult.No
        End Try
    End Function

    ''' <summary>
    ''' Keeps the native panel filling the container from its top-left corner on every resize.
    ''' </summary>
    Private Sub mContainerPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            If Not mFilesPanelInstance = IntPtr.Zero Then
                FilesPanelSetPos(mFilesPanelInstance, 0, 0, mContainerPanel.Width, mContainerPanel.Height)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.mContainerPanel_Resize")
        End Try
    End Sub

    ''' <summary>
    ''' Registers FilesPanelEvent as the native callback for ipan; skipped when there is no panel.
    ''' </summary>
    Private Sub SetFilesPanelCallback(ByVal ipan As IntPtr)

        Try
            If Not mFilesPanelInstance = IntPtr.Zero Then
                'Save a reference to ensure that it will not be garbage collected.
                CB_Delegate = New FilesPanelCallBack(AddressOf FilesPanelEvent)
                FilesPanelSetParentEventCallback(ipan, CB_Delegate, IntPtr.Zero)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.SetFilesPanelCallback")
        End Try
    End Sub


    ''' <summary>
    ''' Runs on the worker thread that InitialPath starts. It sets the initial directory, then takes
    ''' and clears the pending full path under the lock and applies it outside the lock, repeating
    ''' until nothing is pending.
    ''' </summary>
    Private Sub SetInitialPath()
        Try
            FilesPanelSetCurDir(mFilesPanelInstance, mInitialPath)

            Dim waiting As String
            Do
                SyncLock mPathLock
                    waiting = mPathWaitingToBeSet
                    mPathWaitingToBeSet = ""
                    ' The flag is cleared in the same locked block that found nothing pending, so
                    ' any later FullPath set calls the panel directly instead of queuing a path
                    ' that no one reads.
                    If waiting = "" Then ThreadIsRunning = False
                End SyncLock
                If Not waiting = "" Then FilesPanelSetFullPath(mFilesPanelInstance, waiting)
            Loop Until waiting = ""
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.SetInitialPath")
        Finally
            ' Clears the flag even when a native call throws, so the FullPath setter stops queuing
            ' paths.
            SyncLock mPathLock
                ThreadIsRunning = False
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' For NewFolder, fills a FileDialog with labels, the current path and the default name "New
    ''' Folder"; RenameFolder has no case here. A trailing backslash is trimmed from the shown path,
    ''' so "C:\Work\" appears as "C:\Work".
    ''' </summary>
    Private Sub ShowFolderDialog(ByVal ActionType As DIALOG_ACTION)
        Dim frmNewFolder As FileDialog
        Try
            frmNewFolder = New FileDialog
            frmNewFolder.Location = frmMain.PointToScreen(New Point(0, 0))


            Select Case ActionType

                Case DIALOG_ACTION.NewFolder
                    frmNewFolder.Label1.Text = "Current Folder:"
                    frmNewFolder.Label2.Text = "Enter the new sub-folder name:"
                    frmNewFolder.txtCurrent.Text = CurrentPath
                    If frmNewFolder.txtCurrent.Text.EndsWith("\") Then
                        frmNewFolder.txtCurrent.Text = Left(frmNewFolder.txtCurrent.Text, frmNewFolder.txtCurrent.Text.Length - 1)
                    End If
                    frmNewFolder.txtNew.Text = "New Folder"
            End Select
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.ShowFolderDialog")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the selection, joins each name to the current directory and passes the result to
    ''' ViewFile with VT_Decide: one file as a string, several as an array. With no current
    ''' directory or no selection it returns without viewing.
    ''' </summary>
    Private Sub ViewFromFilesSelected(ByVal ipan As IntPtr)
        ' View selected stuff

        Dim sz As Integer
        Dim filelist() As String
        Dim ThisDir As String
        Dim strBuff As New Text.StringBuilder()
        Try
            ThisDir = CurrentPath
            If Not ThisDir = "" Then
                sz = FilesPanelGetCurFileSel_GetSize(mFilesPanelInstance, Nothing)
                strBuff.EnsureCapacity(sz)
                FilesPanelGetCurFileSel(ipan, strBuff)
                ReDim filelist(0)
                If GetFilesPanelSelFileList(strBuff.ToString, filelist) = 0 Then
                    Exit Sub
                Else
                    DebugOutput("ThisDir & FileList(1):" & ThisDir & filelist(1))
                    ' A length above 2 means at least two names, since slot 0 is the placeholder;
                    ' lines(0) is left empty to keep the same layout.
                    If filelist.Length > 2 Then
                        Dim lines(UBound(filelist)) As String
                        For i As Integer = 1 To UBound(filelist)
                            lines(i) = ThisDir & filelist(i)
                        Next
                        ViewFile(lines, VT.VT_Decide)
                    Else
                        ViewFile(ThisDir & filelist(1), VT.VT_Decide)

                    End If

                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.ViewFromFilesSelected")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the file menu on the first call and registers it with the DotNetBar manager; every
    ''' call then shows it at the mouse position, and PopupShowing decides which items are enabled.
    ''' </summary>
    Private Sub CreateContextMenu()
        Try
            If mFileContextMenu Is Nothing Then
                Dim manager As DotNetBarManager = frmMain.DotNetBarManager1

                mFileContextMenu = New ButtonItem
                With mFileContextMenu
                    .Style = eDotNetBarStyle.StyleManagerControlled
                    .AutoExpandOnClick = True
                    AddHandler .PopupShowing, AddressOf mFileContextMenu_PopupShowing
                End With

                Dim ThisMenuItem As New ButtonItem
                With ThisMenuItem
                    .Name = "cmView"
                    .Text = "View"
                    AddHandler .Click, AddressOf ViewMenu_Clicked
                End With

                mFileContextMenu.SubItems.Add(ThisMenuItem)

                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .Name = "cmCopy"
                    .Text = "Copy"
                    AddHandler .Click, AddressOf CopyMenu_Clicked
                End With
                mFileContextMenu.SubItems.Add(ThisMenuItem)

                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .Name = "cmPaste"
                    .Text = "Paste"
                    AddHandler .Click, AddressOf PasteMenu_Clicked
                End With
                mFileContextMenu.SubItems.Add(ThisMenuItem)

                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .Name = "cmDelete"
                    .Text = "Delete"
                    AddHandler .Click, AddressOf DeleteMenu_Clicked
                End With
                mFileContextMenu.SubItems.Add(ThisMenuItem)

                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .Name = "cmRename"
                    .Text = "Rename"
                    AddHandler .Click, AddressOf RenameMenu_Clicked
                End With
                mFileContextMenu.SubItems.Add(ThisMenuItem)

                ' The send-mail and print entries are copies of the main toolbar items and keep
                ' their IDs, which PopupShowing uses to find them.
                mFileContextMenu.SubItems.Add(manager.Items("ID_SendMail").Copy())

                mFileContextMenu.SubItems.Add(manager.Items("ID_Print").Copy())

                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .Name = "cmProperties"
                    .Text = "Properties"
                    AddHandler .Click, AddressOf PropertiesMenu_Clicked
                End With
                mFileContextMenu.SubItems.Add(ThisMenuItem)

                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .Name = "cmThumbnailPreview"
                    .Text = "Thumbnail Preview"
                    AddHandler .Click, AddressOf PreviewMenu_Clicked
                End With
                mFileContextMenu.SubItems.Add(ThisMenuItem)
                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .Name = "cmExplorerSort"
                    .Text = "Use Explorer Style Sort"
                    AddHandler .Click, AddressOf ExplorerSortMenu_Clicked
                End With
                mFileContextMenu.SubItems.Add(ThisMenuItem)

                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .BeginGroup = True
                    .Name = "cmAddToGroup"
                    .Text = "Add to Group..."
                    AddHandler .Click, AddressOf AddToGroupsMenu_Clicked
                End With
                mFileContextMenu.SubItems.Add(ThisMenuItem)

                ' Registered only once, inside the build block, so later calls just pop the menu
                ' up again.
                manager.RegisterPopup(mFileContextMenu)

            End If
            Dim p As Point
            p = System.Windows.Forms.Cursor.Position
            mFileContextMenu.PopupMenu(p)

        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.CreateContextMenu")
        End Try
    End Sub

    ''' <summary>
    ''' Runs each time the file menu opens and recomputes every item from the selection count and
    ''' the flPerm permissions: each item is enabled first, then disabled when its rule fails.
    ''' </summary>
    Private Sub mFileContextMenu_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim filelist() As String

            ReDim filelist(0)

            Dim howmany As Integer
            howmany = GetSelectedFiles(filelist)

            Dim isPictureFile As Boolean
            isPictureFile = False

            If howmany = 1 Then
                ' Thumbnail preview is offered only when exactly one file is selected and
                ' IdentifyFileType returns one of the listed codes.
                Select Case IdentifyFileType(filelist(1))
                    Case 1, 2, 4, 28, 29, 32, 33, 34
                        isPictureFile = True
                End Select
            End If

            mFileContextMenu.SubItems("cmView").Enabled = True
            ' View needs at least one selected file.
            If howmany = 0 Then mFileContextMenu.SubItems("cmView").Enabled = False

            mFileContextMenu.SubItems("cmCopy").Enabled = True
            ' Copy needs a selection and copy permission.
            If howmany = 0 Or flPerm.CopyFileOK = 0 Then mFileContextMenu.SubItems("cmCopy").Enabled = False

            mFileContextMenu.SubItems("cmPaste").Enabled = True
            ' CopiedFiles keeps slot 0 as a placeholder, so an upper bound below 1 means nothing
            ' has been copied yet.
            If UBound(CopiedFiles) < 1 Or flPerm.CopyFileOK = 0 Then mFileContextMenu.SubItems("cmPaste").Enabled = False

            mFileContextMenu.SubItems("cmDelete").Enabled = True
            If howmany = 0 Or flPerm.DeleteFileOK = 0 Then mFileContextMenu.SubItems("cmDelete").Enabled = False

            mFileContextMenu.SubItems("cmRename").Enabled = True
            ' Rename needs exactly one selected file and rename permission; Properties below also
            ' needs exactly one.
            If Not howmany = 1 Or flPerm.RenameFileOK = 0 Then mFileContextMenu.SubItems("cmRename").Enabled = False

            mFileContextMenu.SubItems("cmProperties").Enabled = True
            If Not howmany = 1 Then mFileContextMenu.SubItems("cmProperties").Enabled = False

            mFileContextMenu.SubItems("ID_Print").Enabled = IsOKToPrint()

            ' Send mail needs MAPI to be available, at least one selected file and email
            ' permission.
            mFileContextMenu.SubItems("ID_SendMail").Enabled = MapiObj.IsAvailable
            If howmany = 0 Or flPerm.EmailOK = 0 Then mFileContextMenu.SubItems("ID_SendMail").Enabled = False

            mFileContextMenu.SubItems("cmThumbnailPreview").Enabled = isPictureFile
            CType(mFileContextMenu.SubItems("cmExplorerSort"), DevComponents.DotNetBar.ButtonItem).Checked = mUseExplorerSort

            ' When the groups tab is off, Add to Group is hidden entirely; otherwise it needs a
            ' selection and group permission.
            If gVars.UseGroupsTab Then
                mFileContextMenu.SubItems("cmAddToGroup").Enabled = True
                If howmany = 0 Or flPerm.GroupsOK = 0 Then mFileContextMenu.SubItems("cmAddToGroup").Enabled = False
                mFileContextMenu.SubItems("cmAddToGroup").Visible = True
            Else
                mFileContextMenu.SubItems("cmAddToGroup").Visible = False
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.mFileContextMenu_PopupShowing")
        End Try
    End Sub


    Private Sub AddToTableMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Creates the groups object on first use, then passes the full paths, with slot 0 empty, when
    ''' the selection is not empty.
    ''' </summary>
    Private Sub AddToGroupsMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim Files() As String
            ReDim Files(0)
            If GetSelectedFiles(Files) > 0 Then
                If GroupsObj Is Nothing Then CreateGroupsObject()
                GroupsObj.AddTheseFilesToGroup(Files)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.AddToGroupsMenu_Clicked")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the selected full paths in the shared CopiedFiles, slot 0 empty; the paste handlers
    ''' read from slot 1. Copying with nothing selected leaves one empty slot, which keeps Paste
    ''' disabled.
    ''' </summary>
    Private Sub CopyMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        GetSelectedFiles(CopiedFiles)
    End Sub

    Private Sub DeleteMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        DeleteFiles()
    End Sub

    ''' <summary>
    ''' Asks once for the whole selection, then deletes each file that still exists and refreshes
    ''' the list after each success. A failure on one file is reported and the loop goes on to the
    ''' next.
    ''' </summary>
    Private Sub DeleteFiles()
        Dim ThisFile() As String
        ReDim ThisFile(0)
        Dim I As Integer
        Try
            If GetSelectedFiles(ThisFile) > 0 Then
                If MsgboxA("Are you sure you wish to delete these files?", "Confirm Deletion", _
                    MsgBoxStyle.YesNo + MsgBoxStyle.Critical) = Windows.Forms.DialogResult.Yes Then
                    For I = 1 To UBound(ThisFile)
                        If File.Exists(ThisFile(I)) Then
                            Try
                                File.Delete(ThisFile(I))
                                RefreshFileList()
                            Catch ex1 As IO.IOException
                                MsgboxA("Could not delete """ & ThisFile(I) & """. Another application is using this file.")
                            Catch ex2 As System.UnauthorizedAccessException
                                MsgboxA("Could not delete """ & ThisFile(I) & """. Be sure this file is not set as read-only.")
                            Catch ex3 As Exception
                                HandleError(True, ex3, "", "Directory_Panel.DeleteMenu_Clicked")
                            End Try

                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.DeleteFiles")
        End Try
    End Sub

    ''' <summary>
    ''' Copies each path in CopiedFiles into mSelectedFolder under the same file name, asking before
    ''' an overwrite: Cancel stops the rest, No skips this file, and Yes copies with overwrite
    ''' allowed. The list is refreshed once at the end, also after Cancel.
    ''' </summary>
    Private Sub PasteMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim I As Integer
        Dim TargetFile As String
        Try
            For I = 1 To UBound(CopiedFiles)
                ' Folder text and file name are joined with no separator added.
                TargetFile = mSelectedFolder & Path.GetFileName(CopiedFiles(I))

                Select Case OKtoCopy(TargetFile)
                    Case MsgBoxResult.Cancel : Exit For
                    Case MsgBoxResult.No : GoTo LoopBottom1
                    Case MsgBoxResult.Yes
                        File.Copy(CopiedFiles(I), TargetFile, True)
                End Select
LoopBottom1:
            Next
            RefreshFileList()
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.PasteMenu_Clicked")
        End Try

    End Sub

    ''' <summary>
    ''' Sets the opposite of the item's current check state; the property writes the config and
    ''' refreshes, and the check mark is updated the next time the menu opens.
    ''' </summary>
    Private Sub ExplorerSortMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            If CType(sender, ButtonItem).Checked Then
                UseExplorerSort = False
            Else
                UseExplorerSort = True
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.ExplorerSortMenu_Clicked")
        End Try
    End Sub
    ''' <summary>
    ''' The preview object is created on demand, and only a single selected file is loaded into it.
    ''' </summary>
    Private Sub PreviewMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If ThumbNailObj Is Nothing Then ThumbNailObj = New PreviewClass
            Dim files() As String
            ReDim files(0)
            If GetSelectedFiles(files) = 1 Then
                ThumbNailObj.CurrentFile = files(1)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.PreviewMenu_Clicked")
        End Try
    End Sub

    ''' <summary>
    ''' Refused once DemoHasPrinted is set. The first selected file is printed with a last argument
    ''' of 1 and the rest with 0.
    ''' </summary>
    Private Sub PrintMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If DemoHasPrinted Then
                MsgBox("This demo will only print once per session!", MsgBoxStyle.Exclamation + _
                MsgBoxStyle.OkOnly, "Demo Limitation")
                Exit Sub
            End If
            Dim ThisFile() As String
            ReDim ThisFile(0)
            Dim I As Integer
            If GetSelectedFiles(ThisFile) > 0 Then
                Call PrintFile(gChannel, ThisFile(1), 1)
                For I = 2 To UBound(ThisFile)
                    Call PrintFile(gChannel, ThisFile(I), 0)
                Next
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.PrintMenu_Clicked")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on a single selection; the full path travels to the form in Tag, and the modal
    ''' form is disposed after it closes.
    ''' </summary>
    Private Sub PropertiesMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim filelist() As String

        ReDim filelist(0)
        If GetSelectedFiles(filelist) = 1 Then
            Dim f As New FilePropertiesForm
            f.Tag = filelist(1)
            f.ShowDialog()
            f.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Shows the dialog again and again until a rename is attempted or the user cancels or leaves
    ''' the name empty; an existing name brings a message and another round. The new name stays in
    ''' the old file's directory, and both the tree and the list are refreshed afterwards.
    ''' </summary>
    Private Sub RenameMenu_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim NameDialog As FileDialog = New FileDialog
        Dim oldname As String
        Dim newName As String
        Dim isDone As Boolean
        Dim ThisFile(0) As String
        Try
            GetSelectedFiles(ThisFile)
            ' Exactly one selected file is required.
            If Not UBound(ThisFile) = 1 Then Exit Sub

            oldname = ThisFile(1)
            NameDialog.Location = frmMain.PointToScreen(New Point(0, 0))
            NameDialog.Text = "Rename File"
            NameDialog.Label1.Text = "Current Name:"
            NameDialog.Label2.Text = "Enter the new file name:"
            NameDialog.txtCurrent.Text = Path.GetFileName(oldname)
            NameDialog.txtNew.Text = NameDialog.txtCurrent.Text
            NameDialog.txtCurrent.Enabled = False

            isDone = False

            Do Until isDone
                NameDialog.ShowDialog()

                If NameDialog.DialogResult = Windows.Forms.DialogResult.OK And Not NameDialog.txtNew.Text = "" Then

                    newName = Path.GetDirectoryName(oldname) & "\" & NameDialog.txtNew.Text
                    If File.Exists(newName) Then
                        MsgboxA("A file already exists with this name!")
                    Else
                        Try
                            ' isDone is set before Rename, so a failed rename also ends the loop
                            ' after its message.
                            isDone = True
                            Rename(oldname, newName)
                            RefreshFolderList()
                            RefreshFileList()
                        Catch ex As Exception
                            MsgboxA("Cannot rename this folder!")
                        End Try
                    End If
                Else
                    isDone = True
                End If
            Loop
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.RenameMenu_Clicked")
        Finally
            NameDialog.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Hands the selected full paths to SendMailProc when anything is selected.
    ''' </summary>
    Private Sub SendMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim filelist() As String
        ReDim filelist(0)
        If GetSelectedFiles(filelist) > 0 Then SendMailProc(filelist)

    End Sub


    ''' <summary>
    ''' Runs the demo check first, then views a single selection as a string and anything else as
    ''' the whole array.
    ''' </summary>
    Private Sub ViewMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim filelist(0) As String

            If Not OKForDemo("View") Then Exit Sub

            If GetSelectedFiles(filelist) = 1 Then
                ViewFile(filelist(1), VT.VT_Decide)
            Else
                ViewFile(filelist, VT.VT_Decide)
            End If


        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.ViewMenu_Clicked")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the folder menu once and shows it at the mouse on each folder right-click; its
    ''' actions work on mSelectedFolder.
    ''' </summary>
    Private Sub CreateDirectoryContextMenu()
        Try
            If mFolderContextMenu Is Nothing Then
                Dim manager As DotNetBarManager = frmMain.DotNetBarManager1

                mFolderContextMenu = New ButtonItem
                With mFolderContextMenu
                    .Style = eDotNetBarStyle.StyleManagerControlled
                    .AutoExpandOnClick = True
                    AddHandler .PopupShowing, AddressOf mFolderContextMenu_PopupShowing
                End With


                Dim ThisMenuItem As New ButtonItem
                With ThisMenuItem
                    .BeginGroup = True
                    .Name = "cmNewFolder"
                    .Text = "New Folder"
                    AddHandler .Click, AddressOf NewDirectoryMenu_Clicked
                End With
                mFolderContextMenu.SubItems.Add(ThisMenuItem)

                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .BeginGroup = True
                    .Name = "cmRenameFolder"
                    .Text = "Rename"
                    AddHandler .Click, AddressOf RenameDirectoryMenu_Clicked
                End With
                mFolderContextMenu.SubItems.Add(ThisMenuItem)

                ThisMenuItem = New ButtonItem
                With ThisMenuItem
                    .BeginGroup = True
                    .Name = "cmPasteInFolder"
                    .Text = "Paste"
                    AddHandler .Click, AddressOf PasteDirectoryMenu_Clicked
                End With
                mFolderContextMenu.SubItems.Add(ThisMenuItem)

                manager.RegisterPopup(mFolderContextMenu)
            End If
            Dim p As Point
            p = System.Windows.Forms.Cursor.Position
            mFolderContextMenu.PopupMenu(p)
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.CreateDirectoryContextMenu")
        End Try
    End Sub

    ''' <summary>
    ''' All three items are disabled for an FTP site or without copy permission; Paste also needs
    ''' CopiedFiles to hold at least one path beyond slot 0.
    ''' </summary>
    Private Sub mFolderContextMenu_PopupShowing(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim IsFTP As Boolean
            IsFTP = IsFTPSite(mSelectedFolder)
            mFolderContextMenu.SubItems("cmNewFolder").Enabled = True
            If IsFTP Or flPerm.CopyFileOK = 0 Then mFolderContextMenu.SubItems("cmNewFolder").Enabled = False

            mFolderContextMenu.SubItems("cmRenameFolder").Enabled = True
            If IsFTP Or flPerm.CopyFileOK = 0 Then mFolderContextMenu.SubItems("cmRenameFolder").Enabled = False

            mFolderContextMenu.SubItems("cmPasteInFolder").Enabled = True
            If IsFTP Or CopiedFiles.Length < 2 Or flPerm.CopyFileOK = 0 Then mFolderContextMenu.SubItems("cmPasteInFolder").Enabled = False

        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.mFolderContextMenu_PopupShowing")
        End Try
    End Sub

    ''' <summary>
    ''' Shows only the last name of mSelectedFolder, so "C:\Work\" appears as "Work" and the default
    ''' name creates "C:\Work\New Folder". An existing name brings a message and another round;
    ''' cancel or an empty name closes the dialog.
    ''' </summary>
    Private Sub NewDirectoryMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmNewFolder As FileDialog = New FileDialog
        Try
            frmNewFolder.Location = frmMain.PointToScreen(New Point(0, 0))
            frmNewFolder.Text = "New Folder"
            frmNewFolder.Label1.Text = "Current Folder:"
            frmNewFolder.Label2.Text = "Enter the new sub-folder name:"
            Dim folderPath As String = mSelectedFolder

            If folderPath.EndsWith("\") Then folderPath = Left(folderPath, folderPath.Length - 1)

            frmNewFolder.txtCurrent.Text = folderPath.Substring(folderPath.LastIndexOf("\") + 1)
            frmNewFolder.txtNew.Text = "New Folder"
            frmNewFolder.txtCurrent.Enabled = False

            Dim isDone As Boolean

            isDone = False
            Do Until isDone
                frmNewFolder.ShowDialog()

                If frmNewFolder.DialogResult = Windows.Forms.DialogResult.OK And Not frmNewFolder.txtNew.Text = "" Then
                    ' The trailing backslash removed earlier for display is restored here, so the
                    ' new name is joined as a child folder.
                    If Not folderPath.EndsWith("\") Then folderPath = folderPath & "\"
                    If Directory.Exists(folderPath & frmNewFolder.txtNew.Text) Then

                        MsgboxA("This folder already Exists!")

                    Else
                        isDone = True
                        Directory.CreateDirectory(folderPath & frmNewFolder.txtNew.Text)
                        RefreshFolderList()
                    End If



                Else
                    isDone = True

                End If
            Loop
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.NewDirectoryMenu_Clicked")
        Finally
            frmNewFolder.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as PasteMenu_Clicked, but started from the folder menu, with the right-clicked
    ''' folder as the target.
    ''' </summary>
    Private Sub PasteDirectoryMenu_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim I As Integer

        Dim TargetFile As String
        Try
            For I = 1 To UBound(CopiedFiles)

                TargetFile = mSelectedFolder & Path.GetFileName(CopiedFiles(I))

                Select Case OKtoCopy(TargetFile)
                    Case MsgBoxResult.Cancel : Exit For
                    Case MsgBoxResult.No : GoTo LoopBottom1

                    Case MsgBoxResult.Yes
                        File.Copy(CopiedFiles(I), TargetFile, True)

                End Select
LoopBottom1:
            Next
            RefreshFileList()
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.PasteDirectoryMenu_Clicked")
        End Try
    End Sub

    ''' <summary>
    ''' For "C:\Work\Old\" the path is trimmed to "C:\Work\Old", giving title "Old" and parentPath
    ''' "C:\Work\"; entering "New" renames "C:\Work\Old" to "C:\Work\New". Only the folder tree is
    ''' refreshed.
    ''' </summary>
    Private Sub RenameDirectoryMenu_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim title As String
        Dim frmNewFolder As FileDialog = New FileDialog
        Try
            frmNewFolder.Location = frmMain.PointToScreen(New Point(0, 0))
            frmNewFolder.Text = "Rename Folder"
            frmNewFolder.Label1.Text = "Current Name:"
            frmNewFolder.Label2.Text = "Enter the new folder name:"

            Dim folderPath As String = mSelectedFolder
            If folderPath.EndsWith("\") Then folderPath = Left(folderPath, folderPath.Length - 1)

            title = folderPath.Substring(folderPath.LastIndexOf("\") + 1)
            Dim parentPath As String = Left(folderPath, folderPath.LastIndexOf("\") + 1)

            frmNewFolder.txtCurrent.Text = title
            frmNewFolder.txtNew.Text = frmNewFolder.txtCurrent.Text
            frmNewFolder.txtCurrent.Enabled = False

            Dim isDone As Boolean

            isDone = False
            Do Until isDone
                frmNewFolder.ShowDialog()

                If frmNewFolder.DialogResult = Windows.Forms.DialogResult.OK And Not frmNewFolder.txtNew.Text = "" Then

                    If Not parentPath.EndsWith("\") Then parentPath = parentPath & "\"
                    If Directory.Exists(parentPath & frmNewFolder.txtNew.Text) Then
                        MsgboxA("A folder already exists with this name!")
                    Else
                        Try
                            ' isDone is set before Rename, so a failure also ends the loop after
                            ' its message.
                            isDone = True
                            Rename(parentPath & frmNewFolder.txtCurrent.Text, parentPath & frmNewFolder.txtNew.Text)
                            RefreshFolderList()
                        Catch ex As Exception
                            MsgboxA("Cannot rename this folder!")
                        End Try
                    End If


                Else
                    isDone = True

                End If
            Loop
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.RenameDirectoryMenu_Clicked")
        Finally
            frmNewFolder.Dispose()
        End Try
    End Sub

#End Region

End Class
