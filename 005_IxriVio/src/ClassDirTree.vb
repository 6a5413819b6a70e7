' Wraps two native objects from fltools.dll behind .NET classes: a file-type filter (extension
' list, filename mask, preserve-case flag) and a directory tree window. Each class gets an
' instance pointer from the DLL's GetControl and passes that pointer to every later native call.
' FilesFilterObject also builds the file-types list box from the user INI file and marks its
' selections from the native extension list. DirTreeClass registers a managed callback so native
' tree changes come back as a DirectoryChanged event. The callback can be muted for one
' programmatic path change.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO

''' <summary>
''' Wraps the native filter object. Every property and method forwards to fltools.dll using
''' mFilterHandle, so the constructor must have set that handle before anything else is called.
''' </summary>
Public Class FilesFilterObject
    Const Tools_Dll As String = "fltools.dll"

    ''' <summary>
    ''' Pass True when fltools.dll is already in the process, so the load step is skipped and only
    ''' the filter instance is requested.
    ''' </summary>
    Public Sub New(Optional ByVal FLToolsIsLoaded As Boolean = False)
        Try
            If Not FLToolsIsLoaded Then
                ' The DLL is looked for beside the executing assembly, not on the search path.
                Dim fltools As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\fltools.dll"
                ' The DLL is loaded by full path first, so the Declare statements below, which
                ' give only the file name, can bind to the copy already in the process.
                mFLToolsHandle = LoadLibrary(fltools)
                If mFLToolsHandle = IntPtr.Zero Then
                    ' End stops the whole application, because none of the filter calls can work
                    ' without the library.
                    MsgboxA("Could not load FLTOOLS!", Nothing, MsgBoxStyle.OkOnly)
                    End
                End If
            End If

            ' On failure only a message is shown, and the object is still built with a zero
            ' handle.
            mFilterHandle = GetControl(14)
            If mFilterHandle = IntPtr.Zero Then
                MsgboxA("Could not get a FilesFilterObject Object!", Nothing, MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "FilesFilterObject.New")
        End Try

    End Sub

    ''' <summary>
    ''' Native filter instance passed as iFF to every FF_ call.
    ''' </summary>
    Private mFilterHandle As IntPtr
    ''' <summary>
    ''' Module handle returned by LoadLibrary. It stays zero when the caller said the library was
    ''' already loaded.
    ''' </summary>
    Private mFLToolsHandle As IntPtr

#Region "    Direct FTFfunctions"

    Private Declare Function GetControl Lib "fltools.dll" (ByVal Index As Integer) As IntPtr

    Private Declare Function FF_PreserveCase Lib "fltools.dll" (ByVal iFF As IntPtr) As Integer
    Private Declare Sub FF_SetPreserveCase Lib "fltools.dll" (ByVal iFF As IntPtr, ByVal OnOff As Integer)
    ''' <summary>
    ''' Unicode declares marshal strings as UTF-16. The Get calls fill a StringBuilder buffer that
    ''' the caller sizes in advance.
    ''' </summary>
    Private Declare Unicode Sub FF_GetExtensionList Lib "fltools.dll" (ByVal iFF As IntPtr, ByVal szExtList As StringBuilder)
    Private Declare Unicode Sub FF_SetExtensionList Lib "fltools.dll" (ByVal iFF As IntPtr, ByVal szExtList As String)
    Private Declare Unicode Sub FF_SetFileMask Lib "fltools.dll" (ByVal iFF As IntPtr, ByVal szFileMask As String)
    Private Declare Unicode Sub FF_GetFileMask Lib "fltools.dll" (ByVal iFF As IntPtr, ByVal szFileMask As StringBuilder)
    Private Declare Function FF_LoadFileTypes Lib "fltools.dll" (ByVal iFF As IntPtr) As Integer
    Private Declare Function FF_SaveFileTypes Lib "fltools.dll" (ByVal iFF As IntPtr) As Integer
    Private Declare Function FF_NumExts Lib "fltools.dll" (ByVal iFF As IntPtr) As Integer
    Private Declare Unicode Sub FF_GetExt Lib "fltools.dll" (ByVal iFF As IntPtr, ByVal Index As Integer, ByVal szExt As StringBuilder)
    Private Declare Function FF_FileTypeDlg Lib "fltools.dll" (ByVal iFF As IntPtr, ByVal hWnd As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
    Private Declare Unicode Function FF_UpdateSelectionList Lib "fltools.dll" (ByVal iFF As IntPtr, ByVal szExt As String) As Integer
#End Region

#Region "    PreserveCase"

    ''' <summary>
    ''' Reads and writes the preserve-case switch held inside the native filter.
    ''' </summary>
    Public Property PreserveCase() As Boolean
        Get
            Try
                ' Only a native value of exactly 1 counts as True. Zero or any other value reads
                ' as False.
                If FF_PreserveCase(mFilterHandle) = 1 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.PreserveCase.Get")
                Return False
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                Call DebugOutput("in FilesFilterObject:PreserveCase")
                ' The flag is sent to the DLL as 1 or 0.
                If Value Then
                    FF_SetPreserveCase(mFilterHandle, 1)
                Else
                    FF_SetPreserveCase(mFilterHandle, 0)
                End If
                Call DebugOutput("FilesFilterObject:PreserveCase after FF_PreserveCase")
                ' The folder and file lists are refreshed so they show the new case setting at
                ' once. Without a DirPanel, only the native flag changes.
                If Not DirPanel Is Nothing Then
                    Call DebugOutput("FilesFilterObject:PreserveCase before DirPanel.RefreshFolderList")
                    DirPanel.RefreshFolderList()
                    Call DebugOutput("FilesFilterObject:PreserveCase before DirPanel.RefreshFileList")
                    DirPanel.RefreshFileList()
                End If
                Call DebugOutput("FilesFilterObject:PreserveCase finished")
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.PreserveCase.Set")
            End Try
        End Set
    End Property

#End Region


#Region "    Filter Panel"
    Dim mListIsSorted As Boolean

    Public Property SortFileTypes() As Boolean
        Get
            Return mListIsSorted
        End Get
        Set(ByVal Value As Boolean)
            mListIsSorted = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends an extension to the native extension list unless it is already there. It returns
    ''' True only when the list actually grew. For example, "DWG" becomes ".DWG", matches a stored
    ''' ".dwg" case-insensitively and returns False. An empty argument returns False without
    ''' touching the list.
    ''' </summary>
    Public Function AddViewedExtToList(ByVal Extension As String) As Boolean
        Dim Extlist() As String
        Dim thisext As String
        Call DebugOutput("in AddViewedExtToList: " & Extension)
        Dim AlreadyInList As Boolean = False
        ' add the file extension to the table of extensions

        If Extension = "" Then
            Return False
        Else
            Try
                ' The dot is added so that bare and dotted forms compare equal against the stored
                ' entries.
                If Not Extension.StartsWith(".") Then
                    Extension = "." & Extension
                End If
                ' if its not already in the list add it...
                Extlist = ExtensionList
                ' Every entry is compared in lower case, so case alone never makes a duplicate.
                For Each thisext In Extlist
                    If LCase(thisext) = LCase(Extension) Then
                        AlreadyInList = True
                        Call DebugOutput("AddViewedExtToList: Extension is in list")
                        Exit For
                    End If
                Next thisext
                ' The array is grown by one and written back through the ExtensionList setter,
                ' which joins it with "|" and sends it to the DLL.
                If Not AlreadyInList Then
                    ' resize the array
                    ReDim Preserve Extlist(UBound(Extlist) + 1)
                    ' and copy the var to it
                    Extlist(UBound(Extlist)) = Extension
                    ' If the list was empty, the read gave a one-slot array holding Nothing, so
                    ' the new extension lands in slot 1. The setter still sends just that
                    ' extension.
                    ExtensionList = Extlist
                    Call DebugOutput("AddViewedExtToList: Added Extension to list")
                    Return True ' tell 'em its a diffent ext
                Else
                    Return False
                End If
            Catch ex As Exception
                Call HandleError(True, ex, "", "FilesFilterObject.AddViewedExtToList")
                Return False
            End Try
        End If

    End Function


    ''' <summary>
    ''' Selects every list item whose extension is in the native extension list. It then decides
    ''' whether the mask text box is enabled and what it shows. It leaves the form alone when the
    ''' list box has no items.
    ''' </summary>
    Public Sub SetSelectedItemsInList(ByRef ThisForm As FileTypesForm)
        Try
            ' unselect all items
            Dim x As Integer = 0
            Dim i As Integer = 0
            Dim extlist() As String
            Dim thisext As String
            Dim AllFilesIndex As Integer = -1
            If ThisForm.lstFileTypes.Items.Count = 0 Then
                Exit Sub
            End If
            ' The list is read through FFObj, not through this instance.
            extlist = FFObj.ExtensionList
            ' if the item is in the extensionlist select it
            thisext = ""
            ThisForm.txtExtMask.Text = ""
            ' Clears old selections so that only extensions currently in the list end up selected.
            ThisForm.lstFileTypes.ClearSelected()
            ' The nested loops compare each stored extension with each list item. An item is
            ' selected when it matches any stored entry, in lower case.
            For x = 0 To UBound(extlist)
                For i = 0 To ThisForm.lstFileTypes.Items.Count - 1
                    thisext = LCase(CType(ThisForm.lstFileTypes.Items.Item(i), FileTypesItem).Ext)
                    ' Remembers where the All Files (.*) item sits so it can be chosen when
                    ' nothing else matches. FillFileTypesListFromINI always puts it at index 0.
                    If thisext = ".*" Then
                        AllFilesIndex = i
                    End If
                    If LCase(extlist(x)) = thisext Then
                        ThisForm.lstFileTypes.SetSelected(i, True)
                    End If

                Next i

            Next x
            ' if none were selected select the .* items
            If ThisForm.lstFileTypes.SelectedItems.Count = 0 Then
                ' With no match, All Files is selected and the mask box is enabled. The box shows
                ' the single stored entry, or .* when that entry is empty or .*, and it is left as
                ' cleared when there are several entries.
                Call DebugOutput("selecting AllFilesIndex: " & AllFilesIndex)
                ThisForm.lstFileTypes.SetSelected(AllFilesIndex, True)
                Application.DoEvents()
                ' UBound 0 means exactly one slot. That is also the shape returned for an empty
                ' native list.
                If UBound(extlist) = 0 Then
                    If extlist(0) = "" Or extlist(0) = ".*" Then
                        ThisForm.txtExtMask.Text = ".*"
                    Else
                        ThisForm.txtExtMask.Text = extlist(0)
                    End If
                End If
                ThisForm.txtExtMask.Enabled = True
                ThisForm.Label2.Enabled = True
            Else
                ' if .* is selected allow the edit box
                If extlist(0) = ".*" Then
                    ' At least one item matched here. The mask box stays editable only when the
                    ' first stored extension is .*, and otherwise it is cleared and disabled.
                    ThisForm.txtExtMask.Enabled = True
                    ThisForm.Label2.Enabled = True
                    ThisForm.txtExtMask.Text = ".*"
                Else
                    ThisForm.txtExtMask.Text = ""
                    ThisForm.txtExtMask.Enabled = False
                    ThisForm.Label2.Enabled = False
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.SetSelectedItemsInList")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Filename mask held by the native filter, passed straight through in both directions.
    ''' </summary>
    Public Property FilenameMask() As String
        Get
            Try
                ' The DLL writes the mask into this 256-character buffer.
                Dim myString As New StringBuilder(256)
                FF_GetFileMask(mFilterHandle, myString)
                Return myString.ToString
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.FilenameMask.Get")
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            Try
                FF_SetFileMask(mFilterHandle, Value)
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.FilenameMask.Set")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the list box with an All Files entry followed by import types read from the user
    ''' INI file. An import type is added only when its reader DLL exists in the application folder.
    ''' </summary>
    Public Sub FillFileTypesListFromINI(ByRef ThisList As ListBox)
        Try
            ' read the ini file and put the info in the filetypes list
            ' in the appropriate variables...
            ThisList.Items.Clear()
            ' This entry always goes first, which is what SetSelectedItemsInList relies on to find
            ' .*.
            ThisList.Items.Add(New FileTypesItem(" All Files", ".*"))
            ' Keys import1 to import200 are read in order, and reading stops at the first missing
            ' or empty key. A gap therefore hides every later entry.
            For X As Integer = 1 To 200
                Dim ln As String = FLUser.ReadString("import" & CStr(X), "")
                If ln = "" Then      ' or error reading from ini
                    Exit For
                End If
                ' now get all the good stuff from the line
                Dim bits() As String
                ' A line must hold exactly three comma fields: description, DLL base name and
                ' extension. For example, "Drawing,abc,.abc" is added when AppPath\abc.dll exists.
                bits = ln.Split(CChar(","))
                ' Lines with any other field count are skipped, but the loop goes on to the next
                ' key.
                If UBound(bits) <> 2 Then
                    ' no, didn't read past the imports
                Else
                    ' OK, we are probably on an import line
                    ' do some extra error checking then add to the list
                    ' now make sure the main file exists... probably in the GalriNex dir...
                    If LCase(bits(2)) = LCase(".dxf") Then
                        ' cheat a little... Change the main file, not the file to test
                        bits(1) = "dwgin"   ' dwgin reads dxfs
                    End If

                    Dim MainImportDLL As String
                    ' For .dxf entries the file checked is dwgin.dll, whatever the line names.
                    MainImportDLL = gVars.AppPath & "\" & bits(1) & ".dll"
                    If File.Exists(MainImportDLL) Then
                        ' we only add items that we have a DLL to read 
                        ThisList.Items.Add(New FileTypesItem(bits(0), bits(2)))
                    End If
                End If
            Next X
        Catch ex As Exception
            HandleError(True, ex, "", "FilesFilterObject.FillFileTypesListFromINI")
        End Try

    End Sub

    ''' <summary>
    ''' Asks the DLL to store its file-type settings. The native return value is ignored.
    ''' </summary>
    Public Sub SaveFileTypes()
        Try
            FF_SaveFileTypes(mFilterHandle)
        Catch ex As Exception
            HandleError(True, ex, "", "Directory_Panel.SaveFileTypes")
        End Try

    End Sub

    ''' <summary>
    ''' Converts between the native "|"-separated extension string and a string array.
    ''' </summary>
    Public Property ExtensionList() As String()
        Get
            Dim myString As New StringBuilder(500)
            Dim sExtension As String
            Dim sFileTypes() As String
            ' The array starts with one empty slot, so an empty native list comes back as a
            ' one-element array holding Nothing, never as a zero-length array.
            ReDim sFileTypes(0)

            Try
                Call DebugOutput("in Directory_Panel.ExtensionList")
                Call DebugOutput("Directory_Panel.ExtensionList before FF_GetExtensionList")
                FF_GetExtensionList(mFilterHandle, myString)
                Call DebugOutput("Directory_Panel.ExtensionList after FF_GetExtensionList")

                sExtension = myString.ToString()

                ' remove any trailing |
                If Right(sExtension, 1) = "|" Then
                    ' One trailing separator is removed so that ".dwg|.dxf|" splits to {".dwg",
                    ' ".dxf"} with no empty last element.
                    sExtension = sExtension.Remove(sExtension.Length - 1, 1)
                End If
                ' Splitting is skipped for an empty string, which keeps the one-slot default.
                If Not sExtension = "" Then
                    sFileTypes = sExtension.Split(CChar("|"))
                End If

                Call DebugOutput("finished Directory_Panel.ExtensionList")

                ' In VB, assigning to the property name inside its getter sets the return value.
                ' The catch path does the same, returning whatever was built before the error.
                ExtensionList = sFileTypes
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.ExtensionList.Get")

                ExtensionList = sFileTypes
            End Try

        End Get
        Set(ByVal Value As String())

            ' set the exensions for preserve case
            ' list = "*" or list = "*.txt;*.doc" etc.
            ' the array should be of e.g. "*.txt","*.doc" etc.
            Dim Temp As String = ""
            ' Joins the array with "|" and hands the whole string to the DLL, which replaces the
            ' previous list.
            Try
                Dim x As Integer
                ' Every element from index 0 is joined; empty slots at the start add nothing. For
                ' example, {".dwg", ".dxf"} and {Nothing, ".dwg", ".dxf"} both send ".dwg|.dxf".
                For x = 0 To UBound(Value)
                    ' A separator is added only after some text is already there, so no leading
                    ' "|" is produced.
                    If Temp <> "" Then Temp = Temp & "|"
                    Temp = Temp & Value(x)
                Next x
                Call DebugOutput("Set FF_SetExtensionList = " & Temp)
                ' The string is sent even when it is empty, which empties the native list.
                FF_SetExtensionList(mFilterHandle, Temp)
            Catch ex As Exception
                HandleError(True, ex, "", "Directory_Panel.ExtensionList.Set")
            End Try

        End Set
    End Property
#End Region


#Region "    File Types Dialog"
    ''' <summary>
    ''' Shows the native file-type dialog at X, Y for the given window and returns the DLL's result
    ''' unchanged. This call is not wrapped in error handling.
    ''' </summary>
    Public Function FileTypeBox(ByVal hWnd As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
        Dim Result As Integer

        Result = FF_FileTypeDlg(mFilterHandle, hWnd, X, Y)
        Return Result

    End Function
#End Region

End Class

''' <summary>
''' Hosts the native directory tree window inside a parent window and reports the tree's changes as
''' DirectoryChanged. Every public member checks mDirTreeInstance, so a failed construction leaves a
''' harmless, inactive object.
''' </summary>
Public Class DirTreeClass
    Const Tools_Dll As String = "fltools.dll"

    ' event declarations
    Public Event DirectoryChanged(ByVal sender As Object)

    ''' <summary>
    ''' Native tree instance from GetControl. It stays zero when the DLL could not be found or
    ''' loaded, and every member then does nothing.
    ''' </summary>
    Private mDirTreeInstance As IntPtr
    Private mDirTreeLib As IntPtr
    Private Declare Function GetControl Lib "fltools.dll" (ByVal Index As Integer) As IntPtr

    ''' <summary>
    ''' The delegate is kept in a field so the garbage collector cannot free it while native code
    ''' still holds the callback pointer.
    ''' </summary>
    Private thisDelegate As DirTreeSetTreeCallBack_Delegate
    Private Declare Sub DirTreeCreateWnd Lib "fltools.dll" (ByVal hItree As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hWndParent As IntPtr)
    Private Declare Sub DirTreeSetPos Lib "fltools.dll" (ByVal itree As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
    Private Declare Unicode Sub DirTreeSetCurrentDir Lib "fltools.dll" (ByVal itree As IntPtr, ByVal path As String)
    Private Declare Unicode Sub DirTreeGetCurrentDir Lib "fltools.dll" (ByVal itree As IntPtr, ByVal szFullPath As StringBuilder)
    Private Declare Sub DirTreeEnable Lib "fltools.dll" (ByVal itree As IntPtr, ByVal tf As Integer)
    Private Declare Sub DirTreeVisible Lib "fltools.dll" (ByVal itree As IntPtr, ByVal tf As Integer)
    Private Declare Sub DirTreeFree Lib "fltools.dll" (ByVal itree As IntPtr)
    Private Declare Sub DirTreeSetCallBack Lib "fltools.dll" (ByVal itree As IntPtr, ByVal TreeCallbackProc As Integer, ByVal lParam As Integer)
    Private Declare Sub DirTreeSetTreeCallBack Lib "fltools.dll" (ByVal itree As IntPtr, ByVal TreeCallbackProc As DirTreeSetTreeCallBack_Delegate, ByVal lParam As Integer)
    Private Declare Function FreeLibrary Lib "kernel32.dll" (ByVal LibHandle As IntPtr) As Integer
    <DllImport("kernel32.dll", EntryPoint:="LoadLibrary", CharSet:=CharSet.Unicode)>
    Private Shared Function LoadLibrary(ByVal FLLib As String) As IntPtr
    End Function

    ''' <summary>
    ''' Set by SetCurrentPath to swallow the one callback produced by its own path change.
    ''' </summary>
    Private mSuppressPathChangeEvent As Boolean = False

    ''' <summary>
    ''' Loads the DLL from the executable's folder unless the caller says it is already loaded. It
    ''' then gets a tree instance, creates its window under hWind, registers the callback and shows
    ''' c:\.
    ''' </summary>
    Public Sub New(ByVal hWind As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, Optional ByVal FLToolsIsLoaded As Boolean = False)
        Try

            If Not FLToolsIsLoaded Then

                ' get our working directory
                Dim ThisPath As String = Application.ExecutablePath
                ThisPath = Path.GetDirectoryName(ThisPath)

                ' first check if tools dll is there...
                If Not File.Exists(ThisPath & "\" & "fltools.dll") Then
                    ' It quits before any native call, leaving mDirTreeInstance zero.
                    MsgboxA("Could not find FLTOOLS", Nothing, MsgBoxStyle.OkOnly)
                    Exit Sub
                End If
                ' Load the GalriNex ICAD DirTree Support Library
                mDirTreeLib = LoadLibrary(ThisPath & "\" & "fltools.dll")
                If mDirTreeLib = IntPtr.Zero Then
                    MsgboxA("Failed to load FLTOOLS", Nothing, MsgBoxStyle.OkOnly)
                    Exit Sub
                End If

            End If

            ' The window is created and the callback is registered before the first path is set. A
            ' callback from that first DirTreeSetCurrentDir reaches TreeEvent without suppression.
            mDirTreeInstance = GetControl(1)

            ' Create a Windows Instance.
            DirTreeCreateWnd(mDirTreeInstance, x, y, nWidth, nHeight, hWind)

            ' Set a CallBack Procedure.
            SetCallback(mDirTreeInstance)

            ' Default to drive C:\.
            DirTreeSetCurrentDir(mDirTreeInstance, "c:\")
        Catch ex As Exception
            HandleError(True, ex, "", "DirTreeClass.New")
        End Try
    End Sub
    ''' <summary>
    ''' Reads the path selected in the tree into a 256-character buffer. It returns an empty string
    ''' when there is no tree instance.
    ''' </summary>
    Public Property CurrentPath() As String
        Get
            Try
                If Not (mDirTreeInstance.Equals(IntPtr.Zero)) Then
                    Dim thisString As New StringBuilder(256)
                    DirTreeGetCurrentDir(mDirTreeInstance, thisString)
                    Return thisString.ToString
                Else
                    Return ""
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "DirTreeClass.CurrentPath.Get")
                Return ""
            End Try
        End Get

        Set(ByVal Value As String)
            Try
                ' An empty path is ignored. Unlike SetCurrentPath, this setter does not mute the
                ' callback, so listeners may get DirectoryChanged.
                If Value = "" Then
                    Exit Property
                End If
                If Not (mDirTreeInstance.Equals(IntPtr.Zero)) Then
                    DirTreeSetCurrentDir(mDirTreeInstance, Value)
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "DirTreeClass.CurrentPath.Set")
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Moves the tree to a path and can keep DirectoryChanged from firing for that move.
    ''' </summary>
    Public Sub SetCurrentPath(ByVal CurrentPath As String, ByVal SuppressPathChangeEvent As Boolean)
        Try
            If CurrentPath = "" Then
                Exit Sub
            End If
            If Not (mDirTreeInstance.Equals(IntPtr.Zero)) Then
                ' The flag holds only while the tree answers this call.
                mSuppressPathChangeEvent = SuppressPathChangeEvent
                DirTreeSetCurrentDir(mDirTreeInstance, CurrentPath)
                ' The reset covers the case where the tree raised no callback, so the next real
                ' user change is not swallowed.
                mSuppressPathChangeEvent = False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "DirTreeClass.SetCurrentPath")
        End Try
    End Sub

    ''' <summary>
    ''' Forces the tree to reload by clearing its path and setting it back. Neither call is muted,
    ''' so each may reach TreeEvent.
    ''' </summary>
    Public Sub Refresh()
        Try
            If Not (mDirTreeInstance.Equals(IntPtr.Zero)) Then
                Dim tmpString As String = Me.CurrentPath
                ' Setting an empty path first makes the second call see a change even though the
                ' path is the same.
                DirTreeSetCurrentDir(mDirTreeInstance, "")
                DirTreeSetCurrentDir(mDirTreeInstance, tmpString)
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "DirTreeClass.Refresh")
        End Try

    End Sub

    ''' <summary>
    ''' Repositions and resizes the native tree window in the parent's coordinates.
    ''' </summary>
    Public Sub Move(ByVal X As Integer, ByVal Y As Integer, ByVal width As Integer, ByVal Height As Integer)
        Try
            If Not (mDirTreeInstance.Equals(IntPtr.Zero)) Then
                DirTreeSetPos(mDirTreeInstance, X, Y, width, Height)
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "DirTreeClass.Move")
        End Try

    End Sub

    ''' <summary>
    ''' Native callback for tree changes. After logging, it raises DirectoryChanged, so handlers
    ''' read the new path through CurrentPath.
    ''' </summary>
    Private Sub TreeEvent(ByVal itree As IntPtr, ByVal WParam As IntPtr, ByVal lParam As IntPtr)
        Try
            ' WParam is one if item is selected, otherwise 0
            If (mSuppressPathChangeEvent = True) Then
                ' The flag is cleared here so that only one callback is swallowed for each muted
                ' SetCurrentPath.
                mSuppressPathChangeEvent = False
                Exit Sub
            End If
            Call DebugOutput("TreeEvent: " & WParam.ToString)
            Dim myString As New StringBuilder(256)
            ' The path is read only for the debug log and is not passed on with the event.
            DirTreeGetCurrentDir(itree, myString)
            Call DebugOutput("TreeEvent: " & myString.ToString)

            ' someone clicked on the tree...
            RaiseEvent DirectoryChanged(Me)
        Catch ex As Exception
            HandleError(True, ex, "", "DirTreeClass.TreeEvent")
        End Try
    End Sub


    ''' <summary>
    ''' Registers TreeEvent with the DLL through a typed delegate. The lParam of 0 passes no extra
    ''' data.
    ''' </summary>
    Private Sub SetCallback(ByVal itree As IntPtr)
        Try
            ' Set a CallBack Procedure.
            thisDelegate = New DirTreeSetTreeCallBack_Delegate(AddressOf TreeEvent)
            DirTreeSetTreeCallBack(itree, thisDelegate, 0)
        Catch ex As Exception
            HandleError(True, ex, "", "DirTreeClass.SetCallback")
        End Try
    End Sub

End Class
