' Manages a picture catalog kept in a single dBASE-style table through the CodeBase engine,
' storing each picture's thumbnail bitmap, search text and metadata alongside folder records and
' one revision record. The constructor loads the native engine library that matches the process
' bitness, initializes the engine and prepares a log folder. Callers then create or open a table,
' which sets the shared current-table handle that every lookup and update method checks first. All
' lookups go through the FILE_NAME index: picture records are keyed by the lowercased file name,
' folder records by the marker "*f" and the revision record by "*r", with FILE_PATH telling apart
' records that share a key. Failures are reported through return values plus an error object that
' persists until ClearErrors, and progress lines and exceptions are appended to text logs.
Imports System.IO
Imports System.Drawing
Imports System.Reflection


Public Class PictureClass

    ''' <summary>
    ''' CB holds the engine handle returned by code4init and is passed to every engine-wide setting
    ''' call. mCurFileID is the handle of the open table, and IntPtr.Zero means no table is open,
    ''' which each data method tests before touching the table.
    ''' </summary>
    Private CB, mCurFileID As IntPtr
    ''' <summary>
    ''' Full path of the open table without the .dbf extension, built by OpenPictureDatabase from
    ''' the folder and name.
    ''' </summary>
    Private mDBPath As String
    ''' <summary>
    ''' Last error recorded, where Number 0 means no error. Methods only ever set it, so a value
    ''' stays across later calls until ClearErrors resets it.
    ''' </summary>
    Private errObj As ERROR_OBJ
    Private CBLibraryHandle As IntPtr
    ''' <summary>
    ''' Snapshot of folder records filled by GetFirstFolderRecord. Element 0 is never filled, so
    ''' entries start at index 1 and UBound equals the number of folder records found.
    ''' </summary>
    Private mFolderList() As FolderInfo
    ''' <summary>
    ''' Position of the last folder entry handed out; GetNextFolderRecord increments it before
    ''' reading.
    ''' </summary>
    Private mFolderListIndx As Integer
    ''' <summary>
    ''' Directory, ending in a backslash, that receives both log files. An empty string or Nothing
    ''' turns logging off, because VB treats Nothing = "" as True.
    ''' </summary>
    Private mLogFolder As String
    Private IsDebug As Boolean = False   ' IsDebug controls whether or not to log "Progress" records when the program runs.
    ''' <summary>
    ''' Version number embedded in the log folder path built by the constructor.
    ''' </summary>
    Private FLVersion As Integer

    Private Declare Function FreeLibrary Lib "kernel32.dll" (ByVal LibHandle As IntPtr) As Integer

    ''' <summary>
    ''' The ANSI entry point is used, so the library path is passed as a narrow string.
    ''' </summary>
    Private Declare Function LoadLibrary Lib "kernel32.dll" Alias "LoadLibraryA" (ByVal FLLib As String) As IntPtr

    ''' <summary>
    ''' Aliased so it does not clash with the class's own public GetLastError method, which returns
    ''' the catalog error object instead.
    ''' </summary>
    Private Declare Function WinGetLastError Lib "kernel32.dll" Alias "GetLastError" () As Integer

    ''' <summary>
    ''' Runs three setup steps in order: loading the native library, creating the engine handle and
    ''' creating the log folder. Each step is attempted only while errObj.Number is still 0, so the
    ''' first failure records its error and the later steps are skipped. Failures show a message box
    ''' instead of throwing, which leaves the object usable with CB possibly zero; the open and
    ''' create methods retry code4init in that case.
    ''' </summary>
    Public Sub New()
        ' Overrides the field initializer, so progress logging is on for every instance.
        IsDebug = True
        FLVersion = 15
        Dim DBLibraryName As String
        Dim DLLDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        ' IntPtr.Size is 8 only in a 64-bit process, which needs the 64-bit build of the engine. A
        ' 32-bit process loads the 32-bit build from the same folder as this assembly.
        If IntPtr.Size = 8 Then
            CodeBase.Is64Bit = True
            DBLibraryName = DLLDirectory & "\c4dll.dll"
        Else
            DBLibraryName = DLLDirectory & "\c4dll32.dll"
        End If
        Dim ErrNum As Integer
        ' Loads the engine from this assembly's folder before code4init is called. A zero handle
        ' means the load failed, and the Windows error code is read at once because later API
        ' calls can overwrite it.
        CBLibraryHandle = LoadLibrary(DBLibraryName)
        If CBLibraryHandle = IntPtr.Zero Then
            ErrNum = WinGetLastError()
            MsgBox("Could not load the database library (" & ErrNum.ToString & ")! " & DBLibraryName)
            errObj.Number = ERR_NUMBER.COULD_NOT_LOAD_C4DLL
            errObj.Desc = "Could not load the database library!"
        End If

        ' Number is still 0 here only if the library loaded, because the structure starts zeroed.
        If errObj.Number = 0 Then

            ' Initialize the CodeBase class to work with our CodeBase engine:
            CB = CodeBase.code4init()
            If CB = IntPtr.Zero Then
                MsgBox("Could not initialize Database class!")
                errObj.Number = ERR_NUMBER.COULD_NOT_INITIALIZE_DBCLASS
                errObj.Desc = "Could not initialize Database class!"
            End If
        End If

        If errObj.Number = 0 Then
            ' Builds the per-version log folder under the current user's application-data folder;
            ' with FLVersion 15 the path ends in V15\Logs\.
            mLogFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Dordevel Software\GalriNex V" & FLVersion.ToString & "\Logs\"
            If Directory.Exists(mLogFolder) = False Then
                Try
                    Directory.CreateDirectory(mLogFolder)

                Catch ex As Exception
                    MsgBox("Cannot create DB log path!")
                    errObj.Number = ERR_NUMBER.COULD_NOT_CREATE_DBFOLDER
                    errObj.Desc = "Cannot create DB log path!"
                    ' Clearing the path disables both LogProgress and HandleError, because both
                    ' return early on an empty log folder.
                    mLogFolder = ""
                End Try
            End If
        End If
        ' NewLog True deletes the previous progress log, so each instance starts a fresh log whose
        ' first line is the current time. Nothing is written if the log folder could not be
        ' prepared.
        LogProgress(Now.ToString, True)
    End Sub

#Region "Public Enums, Structures, and Classes"
#Region "Public Structures"
    ''' <summary>
    ''' Error state returned by GetLastError. Number uses ERR_NUMBER, where 0 (eNoError) means no
    ''' error.
    ''' </summary>
    Public Structure ERROR_OBJ
        Dim Number As ERR_NUMBER
        Dim Desc As String
    End Structure

    ''' <summary>
    ''' Values held in a folder record: Folder maps to FILE_PATH, DateUpdated to FILE_DATE, Settings
    ''' to SETTING_1, BitmapSize to BMAP_SIZE and BitmapColor to BMAP_COLOR.
    ''' </summary>
    Public Structure FolderInfo
        Dim Folder As String
        Dim DateUpdated As String
        Dim Settings As Int32
        Dim BitmapSize As Size
        Dim BitmapColor As Byte
        Dim Reserved As String
    End Structure

    ''' <summary>
    ''' Values written for one picture by AddPictureRecord. FileName becomes the index key, and
    ''' Path, when not empty, tells apart pictures that have the same name.
    ''' </summary>
    Public Structure PictureInfo
        Dim FileName As String
        Dim Path As String
        Dim FileDate As String
        Dim BitmapType As String
        Dim Settings As Int32
        Dim BitmapSize As Size
        Dim BitmapColor As Byte
        Dim SearchText As String
    End Structure
#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Engine sharing modes passed to code4accessMode. The last three members are aliases of the
    ''' first three and carry the same numbers.
    ''' </summary>
    Public Enum Access As Int16
        OPEN4DENY_NONE = 0
        OPEN4DENY_RW = 1
        OPEN4DENY_WRITE = 2
        None = OPEN4DENY_NONE
        ReadWrite = OPEN4DENY_RW
        Read_Only = OPEN4DENY_WRITE
    End Enum

    ''' <summary>
    ''' The members after FILE_NOT_OPEN count up from 1, so COULD_NOT_CREATE_DBFOLDER is 10.
    ''' eNoError is 0, and both out-of-date aliases equal BITMAP_OUT_OF_DATE, which is 4.
    ''' </summary>
    Public Enum ERR_NUMBER
        FILE_NOT_OPEN = 1
        NO_RECORDS_IN_DB
        NO_MATCHING_RECORD
        BITMAP_OUT_OF_DATE
        BITMAP_NOT_FOUND
        RECORD_LOCKED_BY_OTHER_USER
        RECORD_COULD_NOT_BE_LOCKED
        COULD_NOT_LOAD_C4DLL
        COULD_NOT_INITIALIZE_DBCLASS
        COULD_NOT_CREATE_DBFOLDER
        eNoError = 0
        eBitmapOutOfDate = BITMAP_OUT_OF_DATE
        Out_Of_Date = BITMAP_OUT_OF_DATE
    End Enum
#End Region
#End Region

    ''' <summary>
    ''' Creates the table file, then reopens it to write the revision record and closes it again, so
    ''' on success no table is left open; any table already open is closed by that reopen. Returns
    ''' False if the folder is missing, the engine cannot start, the file cannot be created or the
    ''' revision record cannot be added.
    ''' </summary>
    Public Function CreatePictureDatabase(ByVal DatabasePath As String, ByVal DatabaseName As String) As Boolean
        LogProgress("in CreatePictureDatabase")
        Try
            If Directory.Exists(DatabasePath) = False Then
                MsgBox("Path does not exist!")
                Return False
            End If

            ' A backslash is appended so the name can be concatenated directly;
            ' OpenPictureDatabase does the same.
            If DatabasePath.EndsWith("\") = False Then
                DatabasePath = DatabasePath & "\"
            End If

            If CB = IntPtr.Zero Then
                ' Initialize the CodeBase class to work with our CodeBase engine:
                CB = CodeBase.code4init()

                If CB = IntPtr.Zero Then
                    MsgBox("Could not initialize Database class!")
                    Return False
                End If
            End If
            ' Ten slots are declared (indices 0 to 9); nine columns are filled and slot 9 keeps
            ' default values. Types use dBASE codes: C is fixed-width character, N is numeric and
            ' M is a memo, so BITMAP and SEARCH_TXT can hold more than their nominal width of 10.
            Dim NewFields(9) As CodeBase.FIELD4INFO

            ' File Fields
            NewFields(0).fName = "FILE_NAME"
            NewFields(0).ftype = "C"
            NewFields(0).flength = 100
            NewFields(0).fdecimals = 0

            NewFields(1).fName = "FILE_PATH"
            NewFields(1).ftype = "C"
            NewFields(1).flength = 250
            NewFields(1).fdecimals = 0

            ' FILE_DATE = SQL Date
            NewFields(2).fName = "FILE_DATE"
            ' The date is kept as text of at most ten characters, and readers compare it through
            ' Date.Parse rather than as raw text.
            NewFields(2).ftype = "C"
            NewFields(2).flength = 10
            NewFields(2).fdecimals = 0

            ' BMAP_TYPE = SQL Char * 4
            NewFields(3).fName = "BMAP_TYPE"
            NewFields(3).ftype = "C"
            NewFields(3).flength = 4
            NewFields(3).fdecimals = 0

            ' BITMAP = SQL Image
            NewFields(4).fName = "BITMAP"
            ' The thumbnail bytes are written here with f4memoAssignBinary and read back with
            ' f4memoBinary.
            NewFields(4).ftype = "M"
            NewFields(4).flength = 10
            NewFields(4).fdecimals = 0

            ' SETTING_1 = C long
            NewFields(5).fName = "SETTING_1"
            ' Holds the folder Settings value; ResetFolderStatus sets it back to 0 on every folder
            ' record.
            NewFields(5).ftype = "N"
            NewFields(5).flength = 6
            NewFields(5).fdecimals = 0

            ' BMAP_SIZE = SQL char * 7
            NewFields(6).fName = "BMAP_SIZE"
            ' Holds the size as width,height text, for example "64,48" for a 64 by 48 thumbnail,
            ' which SizeFromString parses back.
            NewFields(6).ftype = "C"
            NewFields(6).flength = 7
            NewFields(6).fdecimals = 0

            ' BMAP_COLOR = numeric (3,0)
            NewFields(7).fName = "BMAP_COLOR"
            NewFields(7).ftype = "N"
            NewFields(7).flength = 3
            NewFields(7).fdecimals = 0

            ' SEARCH_TXT = SQL Text type
            NewFields(8).fName = "SEARCH_TXT"
            NewFields(8).ftype = "M"
            NewFields(8).flength = 10
            NewFields(8).fdecimals = 0

            ' One index over FILE_NAME serves every lookup in the class, including the "*f" folder
            ' and "*r" revision markers. unique = 0 lets many records share a key, which the
            ' folder records and same-named pictures in different folders need.
            Dim createTags(1) As CodeBase.TAG4INFO
            createTags(0).name = "FILE_NAME"
            createTags(0).expression = "FILE_NAME"
            createTags(0).unique = 0        ' DuplicateMode = Yes
            ' The new table is created for exclusive use.
            CodeBase.code4accessMode(CB, Access.OPEN4DENY_RW)
            ' With safety on, the engine will not overwrite an existing file of the same name, so
            ' creating over an existing catalog fails instead of erasing it. The later write
            ' methods turn safety off again.
            CodeBase.code4safety(CB, 1)

            Dim FileHndl As IntPtr
            ' A zero handle means the create failed, which falls through to Return False.
            FileHndl = CodeBase.d4create(CB, DatabasePath & DatabaseName, NewFields, createTags)

            If (FileHndl <> IntPtr.Zero) Then
                CodeBase.d4close(FileHndl)
                ' Reopened with writes denied to other users so that the revision record can be
                ' appended.
                If OpenPictureDatabase(DatabasePath, DatabaseName, Access.OPEN4DENY_WRITE) Then
                    If AddRevisionRecord() Then
                        CloseDatabase()
                        Return True
                    End If
                End If
            End If

            Return False

        Catch ex As Exception
            HandleError(False, ex, , "CreatePictureDatabase")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the FILE_PATH text of the "*r" record, which is "1.0" for catalogs made by
    ''' CreatePictureDatabase. Returns an empty string when no table is open, when no revision
    ''' record exists or when an exception is thrown, and exceptions here are not logged.
    ''' </summary>
    Public Function GetRevisionString() As String
        LogProgress("in GetRevisionString")
        Try
            CodeBase.code4safety(CB, 0)
            If mCurFileID = IntPtr.Zero Then
                Return ""
            End If
            Dim TagHndl, fldHndl As IntPtr
            TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")
            CodeBase.d4tagSelect(mCurFileID, TagHndl)

            ' d4seek returns 0 only on an exact key match, so any other result means there is no
            ' revision record.
            If (CodeBase.d4seek(mCurFileID, "*r") = 0) Then
                fldHndl = CodeBase.d4field(mCurFileID, "FILE_PATH")
                LogProgress("finished GetRevisionString")
                Return Trim(CodeBase.f4str(fldHndl))
            Else
                LogProgress("GetRevisionString: Revision not found")
                Return ""
            End If

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Makes sure the "*r" revision record exists. An existing record is left unchanged and counts
    ''' as success.
    ''' </summary>
    Private Function AddRevisionRecord() As Boolean
        Try
            LogProgress("in AddRevisionRecord")
            CodeBase.code4safety(CB, 0)
            If mCurFileID = IntPtr.Zero Then
                Return False
            End If

            Dim TagHndl, FNfld, FPfld, FDfld, BMTfld, BHfld, BSfld, S1fld, BCfld As IntPtr
            TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")
            CodeBase.d4tagSelect(mCurFileID, TagHndl)

            If CodeBase.d4seek(mCurFileID, "*r") = 0 Then
                Return True
            Else
                ' A nonzero result means the append buffer could not be prepared, so the record is
                ' blanked and the method reports failure.
                If CodeBase.d4appendStart(mCurFileID, 0) Then
                    CodeBase.d4blank(mCurFileID)
                    Return False
                End If
                FNfld = CodeBase.d4field(mCurFileID, "FILE_NAME")
                FPfld = CodeBase.d4field(mCurFileID, "FILE_PATH")
                FDfld = CodeBase.d4field(mCurFileID, "FILE_DATE")
                BMTfld = CodeBase.d4field(mCurFileID, "BMAP_TYPE")
                BHfld = CodeBase.d4field(mCurFileID, "BITMAP")
                BSfld = CodeBase.d4field(mCurFileID, "BMAP_SIZE")
                S1fld = CodeBase.d4field(mCurFileID, "SETTING_1")
                BCfld = CodeBase.d4field(mCurFileID, "BMAP_COLOR")
                ' The revision record reuses the picture columns: the marker goes into FILE_NAME
                ' and the version text into FILE_PATH.
                CodeBase.f4assign(FNfld, "*r")
                CodeBase.f4assign(FPfld, "1.0")
                CodeBase.f4assignLong(S1fld, 0)
                CodeBase.f4assign(FDfld, Date.Today.ToShortDateString)
                CodeBase.f4assign(BSfld, "0")
                CodeBase.f4assign(BMTfld, "")
                CodeBase.f4assign(BCfld, "0")
                CodeBase.d4append(mCurFileID)
                LogProgress("finished AddRevisionRecord")
                Return True
            End If

        Catch ex As Exception

            HandleError(False, ex, , "AddRevisionRecord")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Any table already open is closed first, even if the new open then fails, so a failed call
    ''' leaves no table open. The file must exist with a .dbf extension, and the engine handle is
    ''' recreated if the constructor could not make it.
    ''' </summary>
    Public Function OpenPictureDatabase(ByVal DatabasePath As String, ByVal DatabaseName As String, ByVal AccessType As Access) As Boolean
        Try
            LogProgress("in OpenPictureDatabase")
            If mCurFileID <> IntPtr.Zero Then
                CodeBase.d4close(mCurFileID)
                mCurFileID = IntPtr.Zero
            End If
            ' DatabasePath: the directory the database resides in
            ' DatabaseName: the name of the database
            ' AccessType: see Access enumeration

            If Directory.Exists(DatabasePath) = False Then
                MsgBox("Path does not exist!")
                Return False
            End If

            If DatabasePath.EndsWith("\") = False Then
                DatabasePath = DatabasePath & "\"
            End If
            mDBPath = DatabasePath & DatabaseName

            If File.Exists(mDBPath & ".dbf") = False Then
                Return False
            End If

            If CB = IntPtr.Zero Then
                ' Initialize the CodeBase class to work with our CodeBase engine:
                CB = CodeBase.code4init()
                If CB = IntPtr.Zero Then
                    MsgBox("Could not initialize Database class!")
                    Return False
                End If
            End If

            ' The sharing mode is an engine-wide setting, so it has to be set before d4open for it
            ' to apply to this table.
            CodeBase.code4accessMode(CB, AccessType)

            mCurFileID = CodeBase.d4open(CB, mDBPath)
            If mCurFileID <> IntPtr.Zero Then
                LogProgress("finished OpenPictureDatabase")
                Return True
            Else
                LogProgress("failed OpenPictureDatabase")
                Return False
            End If
        Catch ex As Exception
            HandleError(False, ex, , "OpenPictureDatabase")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks for a folder record whose FILE_PATH equals Folder; if found, copies it into InfoStruct
    ''' and returns True. Folder is lowercased and loses one trailing backslash, the same way
    ''' AddFolderRecord stores it, so "C:\Pics\" and "c:\pics" find the same record.
    ''' </summary>
    Public Function FolderHasBeenCataloged(ByVal Folder As String, ByRef InfoStruct As FolderInfo) As Boolean
        Try
            Dim FolderHndl, TagHndl As IntPtr
            Dim FolderStr As String
            LogProgress("in FolderHasBeenCataloged")
            Folder = LCase(Folder)
            If Folder.EndsWith("\") Then
                Folder = Left(Folder, Folder.Length - 1)
            End If

            If mCurFileID = IntPtr.Zero Then
                errObj.Number = ERR_NUMBER.FILE_NOT_OPEN
                errObj.Desc = "File is not open"
                Return False
            End If

            ' An empty table sets NO_RECORDS_IN_DB. A table that lacks this folder returns False
            ' and leaves errObj unchanged.
            If CodeBase.d4recCount(mCurFileID) = 0 Then
                errObj.Number = ERR_NUMBER.NO_RECORDS_IN_DB
                errObj.Desc = "No records in this file"
                Return False
            End If

            TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")
            CodeBase.d4tagSelect(mCurFileID, TagHndl)

            Dim SeekResult As Short
            SeekResult = CodeBase.d4seek(mCurFileID, "*f")
            ' All folder records share the "*f" key, so they are walked with d4seekNext and
            ' compared one by one on FILE_PATH.
            Do While SeekResult = 0
                FolderHndl = CodeBase.d4field(mCurFileID, "FILE_PATH")
                FolderStr = Trim(CodeBase.f4str(FolderHndl))
                If Folder = FolderStr Then
                    FillFolderInfoFromCurRecord(InfoStruct)
                    LogProgress("FolderHasBeenCataloged: true")
                    Return True
                End If
                SeekResult = CodeBase.d4seekNext(mCurFileID, "*f")
            Loop

            LogProgress("FolderHasBeenCataloged: false ")
            Return False

        Catch ex As Exception
            HandleError(False, ex, , "FolderHasBeenCataloged")
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Copies the folder columns of the record the table is currently positioned on, so callers
    ''' must seek first. Reserved is left as it was, and a parse error in the size text propagates
    ''' to the caller's handler.
    ''' </summary>
    Private Sub FillFolderInfoFromCurRecord(ByRef InfoStruct As FolderInfo)
        LogProgress("in FillFolderInfoFromCurRecord")
        Dim FieldHndl As IntPtr
        Dim SizeStr As String

        FieldHndl = CodeBase.d4field(mCurFileID, "FILE_PATH")
        InfoStruct.Folder = Trim(CodeBase.f4str(FieldHndl))

        FieldHndl = CodeBase.d4field(mCurFileID, "BMAP_SIZE")
        SizeStr = Trim(CodeBase.f4str(FieldHndl))
        InfoStruct.BitmapSize = SizeFromString(SizeStr)

        FieldHndl = CodeBase.d4field(mCurFileID, "SETTING_1")
        InfoStruct.Settings = CodeBase.f4long(FieldHndl)

        FieldHndl = CodeBase.d4field(mCurFileID, "FILE_DATE")
        InfoStruct.DateUpdated = Trim(CodeBase.f4str(FieldHndl))

        FieldHndl = CodeBase.d4field(mCurFileID, "BMAP_COLOR")
        ' BMAP_COLOR is a three-digit numeric column, read as an integer and then narrowed to a
        ' byte.
        InfoStruct.BitmapColor = CByte(CodeBase.f4int(FieldHndl))
        LogProgress("finished FillFolderInfoFromCurRecord")
    End Sub

    ''' <summary>
    ''' Returns a copy of the structure, so later errors do not change a value that was already
    ''' returned.
    ''' </summary>
    Public Function GetLastError() As ERROR_OBJ
        Return errObj

    End Function

    ''' <summary>
    ''' Sets Number back to eNoError. No other method clears it, so call this before an operation
    ''' whose error you want to inspect.
    ''' </summary>
    Public Sub ClearErrors()
        errObj.Number = 0
        errObj.Desc = ""

    End Sub

    ''' <summary>
    ''' Walks the records whose FILE_NAME equals the lowercased FileName. With a non-empty FilePath,
    ''' only a record whose FILE_PATH equals the lowercased path counts; with an empty one, every
    ''' record with that name counts. Returns the first stored image longer than 100 bytes, or
    ''' Nothing.
    ''' </summary>
    Public Function GetBitmapForThisFile(ByVal FilePath As String, ByVal FileName As String, ByVal FileDate As String) As Bitmap
        ' Searches the current tag (File_name) for Filename
        'then compares the First record full path to FilePath and the next record for Filedate parameter with 
        ' The date/time value in the Filedate field. If they are not equal than OUT_OF_DATE error is returned.
        Dim fldHndl, TagHndl As IntPtr
        Dim SeekResult As Short
        Dim foundMatch As Boolean = False
        Dim testFilePath As String

        Try
            LogProgress("in GetBitmapForThisFile")
            FilePath = LCase(FilePath)
            FileName = LCase(FileName)
            If mCurFileID = IntPtr.Zero Then
                errObj.Number = ERR_NUMBER.FILE_NOT_OPEN
                errObj.Desc = "File is not open"
                LogProgress("GetBitmapForThisFile: bailed - File is not open")
                Return Nothing
            End If

            If CodeBase.d4recCount(mCurFileID) = 0 Then
                errObj.Number = ERR_NUMBER.NO_RECORDS_IN_DB
                errObj.Desc = "No records in this file"
                LogProgress("GetBitmapForThisFile: bailed - No records in this file")
                Return Nothing
            End If

            TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")
            LogProgress("GetBitmapForThisFile: d4tag returned - " & TagHndl.ToString)
            CodeBase.d4tagSelect(mCurFileID, TagHndl)
            LogProgress("GetBitmapForThisFile: after d4tagSelect")
            SeekResult = CodeBase.d4seek(mCurFileID, FileName)
            LogProgress("GetBitmapForThisFile: d4seek returned - " & SeekResult.ToString)
            Do While SeekResult = 0
                foundMatch = True
                LogProgress("GetBitmapForThisFile: MatchingRecordFound")
                If FilePath <> "" Then
                    fldHndl = CodeBase.d4field(mCurFileID, "FILE_PATH")
                    LogProgress("GetBitmapForThisFile: d4field for FILE_PATH returned - " & fldHndl.ToString)
                    testFilePath = Trim(CodeBase.f4str(fldHndl))
                    LogProgress("GetBitmapForThisFile: after f4str")
                    If FilePath <> testFilePath Then
                        foundMatch = False
                    End If
                End If
                If foundMatch = True Then
                    fldHndl = CodeBase.d4field(mCurFileID, "FILE_DATE")
                    LogProgress("GetBitmapForThisFile: d4field for FILE_DATE returned - " & fldHndl.ToString)
                    ' A different date sets BITMAP_OUT_OF_DATE, but the bitmap is still returned,
                    ' so callers check GetLastError to tell a stale thumbnail from a current one.
                    ' Both sides go through Date.Parse, so only the date values must agree, not
                    ' their text format; text that does not parse throws and ends in the handler.
                    If Date.Parse(Trim(CodeBase.f4str(fldHndl))) <> Date.Parse(FileDate) Then
                        errObj.Number = ERR_NUMBER.BITMAP_OUT_OF_DATE
                        errObj.Desc = "Bitmap out of date"
                    End If

                    fldHndl = CodeBase.d4field(mCurFileID, "BITMAP")
                    LogProgress("GetBitmapForThisFile: d4field for BITMAP returned - " & fldHndl.ToString)
                    Dim ThisBuff() As Byte
                    ThisBuff = CodeBase.f4memoBinary(fldHndl)
                    If Not ThisBuff Is Nothing Then
                        LogProgress("GetBitmapForThisFile: after f4memoBinary, ThisBuff.Length = " & ThisBuff.Length)
                        ' Buffers of 100 bytes or less are passed over without an error, and the
                        ' loop moves on to the next record with the same name.
                        If ThisBuff.Length > 100 Then
                            LogProgress("before MemoryStream")
                            Dim MS As New MemoryStream(ThisBuff.Length)
                            LogProgress("before binary writer")
                            Dim BW As BinaryWriter = New BinaryWriter(MS)
                            LogProgress("before ms.seek")
                            MS.Seek(0, SeekOrigin.Begin)
                            LogProgress("before bw.Write")
                            BW.Write(ThisBuff)
                            LogProgress("before create Bitmap.FromStream")
                            Dim bmap As Bitmap
                            ' The image is copied into a new Bitmap so that the memory stream can
                            ' be closed, because an image made by FromStream needs its stream open
                            ' for its whole life.
                            Using img As Image = Bitmap.FromStream(MS)
                                bmap = New Bitmap(img)
                            End Using
                            BW.Close()
                            MS.Close()
                            LogProgress("GetBitmapForThisFile returning Bitmap")
                            Return bmap
                        End If
                    Else
                        ' we have a zero length bitmap we should report
                        errObj.Number = ERR_NUMBER.BITMAP_NOT_FOUND
                        errObj.Desc = "No bitmap in this record"
                        LogProgress("GetBitmapForThisFile: after f4memoBinary, ThisBuff.Length = 0")
                    End If
                End If
                SeekResult = CodeBase.d4seekNext(mCurFileID, FileName)
            Loop
            ' foundMatch reflects only the last record examined. NO_MATCHING_RECORD is set when no
            ' record had the name or when the last one examined had a different path.
            If foundMatch = False Then
                errObj.Number = ERR_NUMBER.NO_MATCHING_RECORD
                errObj.Desc = "Record Not found"
            End If
            LogProgress("GetBitmapForThisFile: Record Not found")
            Return Nothing
        Catch ex As Exception
            HandleError(False, ex, , "GetBitmapForThisFile")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds the record through RecordExists, which leaves the table positioned on the match so its
    ''' fields can be read directly. When the dates differ, the search text is still returned along
    ''' with the error. A missing record returns an empty string with NO_MATCHING_RECORD.
    ''' </summary>
    Public Function GetSearchTextForThisFile(ByVal FilePath As String, ByVal FileName As String, ByVal FileDate As String) As String
        ' Searches the current tag (File_name) for Filename
        'then compares the First record full path to FilePath and the next record for Filedate parameter with 
        ' The date/time value in the Filedate field. If they are not equal than OUT_OF_DATE error is returned.
        Dim fldHndl, TagHndl As IntPtr

        Try
            LogProgress("in GetSearchTextForThisFile")
            FilePath = LCase(FilePath)
            FileName = LCase(FileName)
            If mCurFileID = IntPtr.Zero Then
                errObj.Number = ERR_NUMBER.FILE_NOT_OPEN
                errObj.Desc = "File is not open"
                Return ""
            End If

            If CodeBase.d4recCount(mCurFileID) = 0 Then
                errObj.Number = ERR_NUMBER.NO_RECORDS_IN_DB
                errObj.Desc = "No records in this file"
                Return ""
            End If

            TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")

            If RecordExists(FileName, FilePath) Then
                fldHndl = CodeBase.d4field(mCurFileID, "FILE_DATE")
                If Date.Parse(Trim(CodeBase.f4str(fldHndl))) <> Date.Parse(FileDate) Then
                    errObj.Number = ERR_NUMBER.BITMAP_OUT_OF_DATE
                    errObj.Desc = "Bitmap out of date"
                End If

                fldHndl = CodeBase.d4field(mCurFileID, "SEARCH_TXT")
                Dim ThisBuff As String
                ThisBuff = CodeBase.f4memoStr(fldHndl)
                LogProgress("GetSearchTextForThisFile: got buffer")
                Return ThisBuff
            Else
                errObj.Number = ERR_NUMBER.NO_MATCHING_RECORD
                errObj.Desc = "Record Not found"
                LogProgress("GetSearchTextForThisFile: Record Not found")
                Return ""
            End If

        Catch ex As Exception
            HandleError(False, ex, , "GetSearchTextForThisFile")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Updates the record that matches the lowercased file name and path, or appends a new one when
    ''' none matches. An empty Info.Path edits the first record with that name and keeps its stored
    ''' path. Returns False if no table is open, the record cannot be locked or the append cannot
    ''' start.
    ''' </summary>
    Public Function AddPictureRecord(ByVal Info As PictureInfo, ByVal PictureBuff() As Byte) As Boolean
        Dim TagHndl, FNfld, FPfld, FDfld, BMTfld, BHfld, BSfld, BCfld, ST1fld As IntPtr
        Dim SizeStr As String
        Dim dbStatus As Short
        Dim testPath As String
        Dim foundMatch, IsEditing As Boolean
        Try
            LogProgress("in AddPictureRecord")
            dbStatus = CodeBase.code4safety(CB, 0)
            If mCurFileID = IntPtr.Zero Then
                Return False
            End If

            ' Stored values are lowercase and lookups lowercase their arguments too, so name and
            ' path matching does not depend on the caller's letter case.
            Info.Path = LCase(Info.Path)
            Info.FileName = LCase(Info.FileName)
            TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")
            CodeBase.d4tagSelect(mCurFileID, TagHndl)
            dbStatus = CodeBase.d4seek(mCurFileID, Info.FileName)

            ' With a non-empty path, the records that share the name are walked until one has
            ' FILE_PATH equal to Info.Path. If none does, IsEditing stays False and a new record
            ' is appended instead.
            If dbStatus = 0 Then
                If Info.Path <> "" Then

                    While dbStatus = 0
                        foundMatch = True
                        FPfld = CodeBase.d4field(mCurFileID, "FILE_PATH")
                        testPath = Trim(CodeBase.f4str(FPfld))
                        If Info.Path <> testPath Then
                            foundMatch = False
                        End If
                        If foundMatch = True Then
                            Exit While
                        End If
                        dbStatus = CodeBase.d4seekNext(mCurFileID, Info.FileName)
                    End While
                    If foundMatch = True Then
                        IsEditing = True
                    End If
                Else
                    IsEditing = True
                End If
            End If
            ' An existing record is locked before its fields change, so that another user cannot
            ' edit it at the same time.
            If IsEditing Then
                ' lock the record, no wait
                If LockCurrentRecord() = False Then
                    LogProgress("AddPictureRecord: could not lock the record")
                    Return False
                End If

            Else

                If CodeBase.d4appendStart(mCurFileID, 0) Then
                    CodeBase.d4blank(mCurFileID)
                    LogProgress("AddPictureRecord: is a new record")
                    Return False
                End If

            End If

            ' we NEED to get the field handles again, because 
            '   they have been changed by the blank/append
            '   (this can change the field staructure of the extended file)

            FNfld = CodeBase.d4field(mCurFileID, "FILE_NAME")
            FDfld = CodeBase.d4field(mCurFileID, "FILE_DATE")
            BMTfld = CodeBase.d4field(mCurFileID, "BMAP_TYPE")
            BHfld = CodeBase.d4field(mCurFileID, "BITMAP")
            BSfld = CodeBase.d4field(mCurFileID, "BMAP_SIZE")
            ' SETTING_1 is not written by this method, so an edited record keeps its old value and
            ' a new one keeps what d4blank or d4appendStart left.
            BCfld = CodeBase.d4field(mCurFileID, "BMAP_COLOR")
            ST1fld = CodeBase.d4field(mCurFileID, "SEARCH_TXT")

            CodeBase.f4assign(FNfld, Info.FileName)
            CodeBase.f4assign(FDfld, Info.FileDate)
            CodeBase.f4assign(BMTfld, Info.BitmapType)
            CodeBase.f4memoAssignBinary(BHfld, PictureBuff)
            ' Written as width,height, so a 640 by 480 picture is stored as "640,480", the form
            ' that SizeFromString and BitmapIsCurrent expect.
            SizeStr = CStr(Info.BitmapSize.Width) & "," & CStr(Info.BitmapSize.Height)
            CodeBase.f4assign(BSfld, SizeStr)
            CodeBase.f4assign(BCfld, Info.BitmapColor.ToString)
            CodeBase.f4memoAssign(ST1fld, Info.SearchText)
            If Info.Path <> "" Then
                FPfld = CodeBase.d4field(mCurFileID, "FILE_PATH")
                CodeBase.f4assign(FPfld, Info.Path)
            End If

            ' apped the changes to the file
            If IsEditing Then
                ' An edited record is released with d4unlock, while a new record is added with
                ' d4append.
                dbStatus = CodeBase.d4unlock(mCurFileID)
            Else
                dbStatus = CodeBase.d4append(mCurFileID)
            End If

            LogProgress("finished AddPictureRecord")
            Return True

        Catch ex As Exception
            HandleError(False, ex, , "AddPictureRecord")
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Locks the record the table is positioned on, so it must follow a successful seek. Status 0
    ''' is success, 50 is reported as held by another user and any other status becomes
    ''' RECORD_COULD_NOT_BE_LOCKED. Exceptions show a message box instead of being logged.
    ''' </summary>
    Private Function LockCurrentRecord() As Boolean
        Try
            Dim dbStatus As Short
            Dim lockStat As Integer

            LogProgress("in LockCurrentRecord")
            ' Lock Current Record

            dbStatus = CodeBase.code4lockAttempts(CB, 25)
            lockStat = CodeBase.d4recNo(mCurFileID)
            dbStatus = CodeBase.d4lock(mCurFileID, lockStat)
            If dbStatus = 0 Then
                LogProgress("LockCurrentRecord: success")
                Return True
            ElseIf dbStatus = 50 Then
                errObj.Number = ERR_NUMBER.RECORD_LOCKED_BY_OTHER_USER
                errObj.Desc = "Record was already locked by another user"
                LogProgress("LockCurrentRecord: failed - Record was already locked by another user")
                Return False
            Else
                errObj.Number = ERR_NUMBER.RECORD_COULD_NOT_BE_LOCKED
                errObj.Desc = "Record could not be locked"
                LogProgress("LockCurrentRecord: failed - Record could not be locked")
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Updates the folder record whose FILE_PATH equals the normalized folder, or appends a new
    ''' "*f" record if there is none. FILE_DATE is set to today's short date in both cases, never
    ''' taken from InfoStructure, and BMAP_TYPE is set to an empty string.
    ''' </summary>
    Public Function AddFolderRecord(ByVal InfoStructure As FolderInfo) As Boolean
        Dim TagHndl, FNfld, FPfld, FDfld, BMTfld, BHfld, BSfld, S1fld, BCfld As IntPtr
        Dim FoundFolder As Boolean
        Dim FolderStr, SizeStr As String
        Dim dbStatus As Short

        Try
            LogProgress("in AddFolderRecord")
            dbStatus = CodeBase.code4safety(CB, 0)
            If mCurFileID = IntPtr.Zero Then
                Return False
            End If

            ' Uses the same normalization as FolderHasBeenCataloged (lowercase, one trailing
            ' backslash removed), so both methods agree on what counts as the same folder.
            InfoStructure.Folder = LCase(InfoStructure.Folder)
            If InfoStructure.Folder.EndsWith("\") Then
                InfoStructure.Folder = Left(InfoStructure.Folder, InfoStructure.Folder.Length - 1)
            End If
            TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")
            CodeBase.d4tagSelect(mCurFileID, TagHndl)
            dbStatus = CodeBase.d4seek(mCurFileID, "*f")

            Do While dbStatus = 0
                FPfld = CodeBase.d4field(mCurFileID, "FILE_PATH")
                FolderStr = Trim(CodeBase.f4str(FPfld))
                If InfoStructure.Folder = FolderStr Then
                    FoundFolder = True
                    Exit Do
                End If
                dbStatus = CodeBase.d4seekNext(mCurFileID, "*f")
            Loop
            If FoundFolder Then
                ' lock the record, no wait
                If LockCurrentRecord() = False Then
                    LogProgress("AddFolderRecord: bailed - could not lock record")
                    Return False
                End If

            Else

                If CodeBase.d4appendStart(mCurFileID, 0) Then
                    CodeBase.d4blank(mCurFileID)
                    LogProgress("AddFolderRecord: new record blanked")
                    Return False
                End If

            End If

            ' we NEED to get the field handles again, because 
            '   they have been changed by the blank/append
            '   (this can change the field staructure of the extended file)

            FNfld = CodeBase.d4field(mCurFileID, "FILE_NAME")
            FPfld = CodeBase.d4field(mCurFileID, "FILE_PATH")
            FDfld = CodeBase.d4field(mCurFileID, "FILE_DATE")
            BMTfld = CodeBase.d4field(mCurFileID, "BMAP_TYPE")
            BHfld = CodeBase.d4field(mCurFileID, "BITMAP")
            BSfld = CodeBase.d4field(mCurFileID, "BMAP_SIZE")
            S1fld = CodeBase.d4field(mCurFileID, "SETTING_1")
            BCfld = CodeBase.d4field(mCurFileID, "BMAP_COLOR")

            SizeStr = CStr(InfoStructure.BitmapSize.Width) & "," & CStr(InfoStructure.BitmapSize.Height)

            CodeBase.f4assign(FNfld, "*f")
            CodeBase.f4assign(FPfld, InfoStructure.Folder)
            CodeBase.f4assignLong(S1fld, InfoStructure.Settings)
            CodeBase.f4assign(FDfld, Date.Today.ToShortDateString)
            CodeBase.f4assign(BSfld, SizeStr)
            CodeBase.f4assign(BMTfld, "")
            CodeBase.f4assign(BCfld, InfoStructure.BitmapColor.ToString)

            If FoundFolder Then
                ' apped the changes to the file
                dbStatus = CodeBase.d4unlock(mCurFileID)
            Else
                dbStatus = CodeBase.d4append(mCurFileID)
            End If

            LogProgress("finished AddFolderRecord")
            Return True

        Catch ex As Exception
            HandleError(False, ex, , "AddFolderRecord")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads every folder record into mFolderList in the order the seek loop meets them, returns
    ''' the first one and sets the cursor so that GetNextFolderRecord continues from the second. An
    ''' unopened or empty table, or one with no folder records, returns an empty FolderInfo whose
    ''' Folder is Nothing.
    ''' </summary>
    Public Function GetFirstFolderRecord() As FolderInfo
        ' Resetting to a single unused element discards the previous snapshot.
        ReDim mFolderList(0)
        Dim TagHndl As IntPtr
        Dim SeekResult As Short
        Dim retStruct As New FolderInfo

        Try
            LogProgress("in GetFirstFolderRecord")
            If mCurFileID = IntPtr.Zero Then
                errObj.Number = ERR_NUMBER.FILE_NOT_OPEN
                errObj.Desc = "File is not open"
                LogProgress("GetFirstFolderRecord: bailed-file is not open")
                Return retStruct
            End If

            If CodeBase.d4recCount(mCurFileID) = 0 Then
                errObj.Number = ERR_NUMBER.NO_RECORDS_IN_DB
                errObj.Desc = "No records in this file"
                LogProgress("GetFirstFolderRecord: bailed-No records in this file")
                Return retStruct
            End If
            TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")
            CodeBase.d4tagSelect(mCurFileID, TagHndl)
            SeekResult = CodeBase.d4seek(mCurFileID, "*f")

            Do While SeekResult = 0
                ' Grows the array by one and fills the new last slot from the current record; with
                ' three folder records, UBound ends at 3.
                ReDim Preserve mFolderList(UBound(mFolderList) + 1)
                FillFolderInfoFromCurRecord(mFolderList(UBound(mFolderList)))

                SeekResult = CodeBase.d4seekNext(mCurFileID, "*f")
            Loop
            If UBound(mFolderList) > 0 Then
                retStruct.Folder = mFolderList(1).Folder
                retStruct.DateUpdated = mFolderList(1).DateUpdated
                retStruct.Settings = mFolderList(1).Settings
                retStruct.BitmapSize = mFolderList(1).BitmapSize
                retStruct.BitmapColor = mFolderList(1).BitmapColor
                mFolderListIndx = 1
            End If
            LogProgress("finished GetFirstFolderRecord")
            Return retStruct
        Catch ex As Exception
            HandleError(False, ex, , "GetFirstFolderRecord")
            Return retStruct
        End Try

    End Function

    ''' <summary>
    ''' Returns the snapshot entry after the last one handed out. With three folders, the calls
    ''' after GetFirstFolderRecord return entries 2 and 3, and the next call returns Nothing, which
    ''' arrives as an empty FolderInfo because the type is a structure.
    ''' </summary>
    Public Function GetNextFolderRecord() As FolderInfo
        Dim retStruct As New FolderInfo
        Try
            mFolderListIndx += 1
            If UBound(mFolderList) >= mFolderListIndx Then
                retStruct.Folder = mFolderList(mFolderListIndx).Folder
                retStruct.DateUpdated = mFolderList(mFolderListIndx).DateUpdated
                retStruct.Settings = mFolderList(mFolderListIndx).Settings
                retStruct.BitmapSize = mFolderList(mFolderListIndx).BitmapSize
                retStruct.BitmapColor = mFolderList(mFolderListIndx).BitmapColor
                Return retStruct
            Else
                Return Nothing
            End If
        Catch ex As Exception
            HandleError(False, ex, , "GetNextFolderRecord")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sets SETTING_1 to 0 on each folder record, walking them through the "*f" key. Fails with
    ''' FILE_NOT_OPEN or NO_RECORDS_IN_DB, while a table with records but no folder records returns
    ''' True.
    ''' </summary>
    Public Function ResetFolderStatus() As Boolean
        Dim TagHndl, S1fld As IntPtr
        Dim SeekResult As Short

        Try
            LogProgress("in ResetFolderStatus")
            '  Check Error
            If mCurFileID = IntPtr.Zero Then
                errObj.Number = ERR_NUMBER.FILE_NOT_OPEN
                errObj.Desc = "File is not open"
                LogProgress("ResetFolderStatus: bailed-File is not open")
                Return False
            End If

            ' Check error
            If CodeBase.d4recCount(mCurFileID) = 0 Then
                errObj.Number = ERR_NUMBER.NO_RECORDS_IN_DB
                errObj.Desc = "No records in this file"
                LogProgress("ResetFolderStatus: bailed-No records in this file")
                Return False
            Else
                TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")
                CodeBase.d4tagSelect(mCurFileID, TagHndl)
                SeekResult = CodeBase.d4seek(mCurFileID, "*f")

                Do While SeekResult = 0
                    S1fld = CodeBase.d4field(mCurFileID, "SETTING_1")
                    CodeBase.f4assignLong(S1fld, 0)
                    SeekResult = CodeBase.d4seekNext(mCurFileID, "*f")
                Loop

            End If
            LogProgress("finished ResetFolderStatus")
            Return True
        Catch ex As Exception
            HandleError(False, ex, , "ResetFolderStatus")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when a record matches the name and path as RecordExists decides, its
    ''' FILE_DATE parses to the same value as FileDate, and the optional checks pass. An empty
    ''' BitmapSize (0 by 0) skips the size check, and a BitmapColor of -1, the default, skips the
    ''' color check.
    ''' </summary>
    Public Function BitmapIsCurrent(ByVal FileName As String, ByVal FilePath As String, ByVal FileDate As String, ByVal BitmapSize As Size, Optional ByVal BitmapColor As Int32 = -1) As Boolean
        ' If the full path exists with given filedate, then it returns True,
        ' otherewise False.
        Try
            LogProgress("in BitmapIsCurrents")
            FilePath = LCase(FilePath)
            FileName = LCase(FileName)
            If mCurFileID = IntPtr.Zero Then
                errObj.Number = ERR_NUMBER.FILE_NOT_OPEN
                errObj.Desc = "File is not open"
                LogProgress("BitmapIsCurrents: bailed-File is not open")
                Return False
            End If

            If CodeBase.d4recCount(mCurFileID) = 0 Then
                errObj.Number = ERR_NUMBER.NO_RECORDS_IN_DB
                errObj.Desc = "No records in this file"
                LogProgress("BitmapIsCurrents: bailed-No records in this file")
                Return False
            End If
            Dim FldHndl, BSfld, BCfld As IntPtr
            Dim RecFound As Boolean = False
            If RecordExists(FileName, FilePath) Then
                FldHndl = CodeBase.d4field(mCurFileID, "FILE_DATE")
                If (Date.Parse(Trim(CodeBase.f4str(FldHndl))) = Date.Parse(FileDate)) Then
                    If BitmapSize.IsEmpty Then
                        RecFound = True
                    Else
                        BSfld = CodeBase.d4field(mCurFileID, "BMAP_SIZE")

                        ' The comparison is on text, so a Size of 120 by 90 must equal the stored
                        ' "120,90" exactly after trimming.
                        If BitmapSize.Width.ToString & "," & BitmapSize.Height.ToString = Trim(CodeBase.f4str(BSfld)) Then RecFound = True
                    End If

                    If RecFound And BitmapColor > -1 Then
                        BCfld = CodeBase.d4field(mCurFileID, "BMAP_COLOR")
                        If BitmapColor <> CodeBase.f4int(BCfld) Then RecFound = False
                    End If
                End If
            End If
            LogProgress("finished BitmapIsCurrents")
            Return RecFound
        Catch ex As Exception
            HandleError(False, ex, , "BitmapIsCurrent - FileName: " & FileName)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' When it returns True, the table is left positioned on the matching record, which
    ''' GetSearchTextForThisFile and BitmapIsCurrent rely on to read fields right afterward. An
    ''' empty FilePath accepts the first record with the name, and both callers lowercase their
    ''' arguments first to match the stored values.
    ''' </summary>
    Private Function RecordExists(ByVal FileName As String, ByVal FilePath As String) As Boolean
        Dim SeekResult As Short
        Dim TagHndl, FldHndl As IntPtr
        Dim ThisString As String
        Dim foundMatch As Boolean = False

        Try
            LogProgress("in RecordExists")

            TagHndl = CodeBase.d4tag(mCurFileID, "FILE_NAME")
            CodeBase.d4tagSelect(mCurFileID, TagHndl)

            SeekResult = CodeBase.d4seek(mCurFileID, FileName)

            While SeekResult = 0
                foundMatch = True
                If FilePath <> "" Then
                    FldHndl = CodeBase.d4field(mCurFileID, "FILE_PATH")
                    ThisString = Trim(CodeBase.f4str(FldHndl))
                    If FilePath <> ThisString Then
                        foundMatch = False
                    End If
                End If
                If foundMatch = True Then
                    LogProgress("RecordExists = True")
                    Return True
                End If
                SeekResult = CodeBase.d4seekNext(mCurFileID, FileName)
            End While
            LogProgress("RecordExists = False")
            Return False
        Catch ex As Exception
            HandleError(False, ex, , "RecordExists")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clearing the handle makes every data method treat the table as closed; CB is kept for a
    ''' later open.
    ''' </summary>
    Public Sub CloseDatabase()
        LogProgress("in CloseDatabase")
        If mCurFileID <> IntPtr.Zero Then
            CodeBase.d4close(mCurFileID)
            mCurFileID = IntPtr.Zero
        End If
        LogProgress("finished CloseDatabase")

    End Sub


    ''' <summary>
    ''' Appends one line to PictDB_Progress.log in the log folder, but only while IsDebug is on and
    ''' a log folder exists. Write failures show a message box instead of propagating, so logging
    ''' does not throw into the calling method.
    ''' </summary>
    Public Sub LogProgress(ByVal ProgressStr As String, Optional ByVal NewLog As Boolean = False)
        'This section of code writes the progress of the program to a text file, useful for debuging and testing
        Try
            If Not IsDebug Or mLogFolder = "" Then
                Exit Sub
            End If

            Dim LogFileName As String
            LogFileName = mLogFolder & "PictDB_Progress.log"
            If NewLog Then
                If File.Exists(LogFileName) Then
                    File.Delete(LogFileName)
                End If
            End If
            ' OpenOrCreate followed by a seek to the end appends to an existing log instead of
            ' overwriting it.
            Dim ProgFS As New FileStream(LogFileName, FileMode.OpenOrCreate)
            Dim ProgSW As New StreamWriter(ProgFS)
            ProgFS.Seek(0, SeekOrigin.End)
            ProgSW.WriteLine(ProgressStr)
            ProgSW.Close()
            ProgFS.Close()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ' Possible Errors
    '   1) Reading Directory for Files (possible privilege violation, illegally formed filenames or pathnames)

    Private Sub HandleError(ByVal DisplayMsg As Boolean, ByVal ex As Exception, Optional ByVal ErrorStr As String = "", Optional ByVal Procedure As String = "")
        ' Appends a timestamped entry with the procedure name, the error text and the full
        ' exception dump to PictureDB_Error.log, and with IsDebug on also writes a short line to
        ' the progress log. ErrorStr, when given, takes precedence over the exception message.
        ' Every call in this class passes False for DisplayMsg, so no message box comes from here.
        Dim LogStr As String
        Dim ErrStr As String

        Try
            Dim ErrorFilename As String

            ErrStr = ""

            If mLogFolder = "" Then
                Exit Sub
            End If

            ErrorFilename = mLogFolder & "PictureDB_Error.log"
            Dim InfoFS As New FileStream(ErrorFilename, FileMode.OpenOrCreate)

            ' Once the log passes 200000 bytes it is deleted and started again, which keeps it at
            ' roughly that size.
            If InfoFS.Length > 200000 Then ' Maxlength of 200k
                Try
                    InfoFS.Close()
                    File.Delete(ErrorFilename)
                    InfoFS = New FileStream(ErrorFilename, FileMode.OpenOrCreate)
                Catch e As Exception
                    'We couldn't delete this file
                End Try
            End If
            LogStr = Date.Now.ToShortDateString & " " & Date.Now.ToShortTimeString

            If Procedure <> "" Then
                LogStr = LogStr & " Procedure: " & Procedure
            End If

            If ErrorStr <> "" Then
                ErrStr = ErrorStr
                LogStr = LogStr & " Error: " & ErrorStr
            ElseIf Not ex Is Nothing Then
                LogStr = LogStr & " Error: " & ex.Message
                ErrStr = ex.Message
            End If

            If Not ex Is Nothing Then
                LogStr = LogStr & vbCrLf & " Debug: " & ex.ToString
            End If
            LogStr = LogStr & vbCrLf

            ' With IsDebug on, the box shows the full exception dump; otherwise it shows ErrorStr
            ' or the exception message.
            If DisplayMsg Then
                ErrStr = ""
                If IsDebug Then
                    If Not ex Is Nothing Then
                        ErrStr = ex.ToString
                    Else
                        ErrStr = ErrorStr
                    End If

                Else
                    If ErrorStr <> "" Then
                        ErrStr = ErrorStr
                    ElseIf Not ex Is Nothing Then
                        ErrStr = ex.Message
                    End If
                End If

                MsgBox(ErrStr)
            End If

            Dim InfoSW As New StreamWriter(InfoFS)
            InfoFS.Seek(0, SeekOrigin.End)
            InfoSW.WriteLine(LogStr)
            InfoSW.Close()
            InfoFS.Close()
            If IsDebug Then
                If ErrorStr <> "" Then
                    ErrStr = "Error: " & ErrorStr
                ElseIf Not ex Is Nothing Then
                    ErrStr = "Error: " & ex.Message
                End If
                LogProgress(ErrStr)
            End If

        Catch handleEx As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Parses the width,height text written by the add methods: "640,480" gives 640 by 480, "640"
    ''' gives 640 by 0 and an empty string gives 0 by 0. A part that is not a number makes CInt
    ''' throw to the caller.
    ''' </summary>
    Private Function SizeFromString(ByVal thisString As String) As Size
        'Return a size object from a width,height encoded string
        Dim SizeStr() As String
        Dim BWidth As Integer
        Dim BHeight As Integer
        If thisString = "" Then
            Return New Size(0, 0)
        End If
        SizeStr = thisString.Split(","c)
        BWidth = CInt(SizeStr(0))
        If SizeStr.Length = 2 Then
            BHeight = CInt(SizeStr(1))
        End If
        Return New Size(BWidth, BHeight)
    End Function

End Class
