' Loads a setup description file written in an INI-like layout and answers questions about it:
' dialog caption, program group and shortcuts, files to copy, INI entries to write, directories to
' create, filters, uninstall settings and values from [data]. OpenFile or OpenFile_Unicode reads
' the whole file into mReadBuffer, and mParseTheINF records each [section] as a start offset and a
' length. Every later query finds its section with mGetThisSection and walks the lines through
' mGetNextLine, which advances the shared cursor mCurPointer and returns "Done" at the section
' end. Lines are split into fields by mGetArrayOfValues, or into a name and a value by
' mSplitString or mGetINIValue. List queries follow a GetFirst/GetNext pattern: GetFirst builds a
' 1-based array and returns its count, and GetNext walks it with mDataIndex, which all lists
' share, so one walk must finish before another GetFirst starts.
Option Compare Text

Imports System.IO

''' <summary>
''' Holds one loaded file at a time. Section choices depend on IsDistributedNetwork and
''' IsProfessional, and "*" expansion depends on InstallDirectory, so these must be set before the
''' queries that read them. Values cached by the properties are not cleared when another file is
''' opened.
''' </summary>
Public Class AppInfClass
    ''' <summary>
    ''' Entire text of the opened file; every StartChar in mSectionList is a 1-based character
    ''' position into this string.
    ''' </summary>
    Private mReadBuffer As String
    ''' <summary>
    ''' Path of the loaded file, compared without regard to case by OpenFile to skip rereading;
    ''' while it is empty, most properties return an empty or False result.
    ''' </summary>
    Private mFileName As String
    ''' <summary>
    ''' Shared line cursor for mGetNextLine: a 1-based position in mReadBuffer, where 0 means no
    ''' section was found. Every section walk first resets it to the section's StartChar, so walks
    ''' must not be interleaved.
    ''' </summary>
    Private mCurPointer As Integer
    Private mCurSection As String
    ''' <summary>
    ''' Position in whichever list the last successful GetFirst call built; each GetNext increments
    ''' it, and a GetFirst that finds entries sets it back to 1, so list walks cannot overlap.
    ''' </summary>
    Private mDataIndex As Integer
    ''' <summary>
    ''' Ends with a backslash once set through InstallDirectory, so values that start with * can be
    ''' appended to it directly.
    ''' </summary>
    Private mInstallDirectory As String
    ''' <summary>
    ''' Filter rows from index 1 upward; slot 0 is an empty placeholder, which matches the indexes
    ''' FileTypeInfo expects.
    ''' </summary>
    Private mFileTypesList(0) As FILTER_STRUCT
    ''' <summary>
    ''' Shared by the default-import and INI-entry walks; a GetFirst of either kind rebuilds it and
    ''' discards the other kind's entries.
    ''' </summary>
    Private INIentryArray() As INI_ENTRY_STRUCT
    ''' <summary>
    ''' Section index built by mParseTheINF; slot 0 is unused and real sections start at 1.
    ''' </summary>
    Private mSectionList() As SECTION_STRUCT
    Private mLogFile As String
    ''' <summary>
    ''' Switches on the trace calls inside mGetNextLine.
    ''' </summary>
    Private IsDebug As Boolean
    Private mShortCuts() As SHORTCUT_STRUCT
    ''' <summary>
    ''' Cached product name from [version]; while it is empty the getter reads the file again.
    ''' </summary>
    Private mProductType As String
    Private mIsDistributedNetwork As Boolean
    Private mServerINIList() As INI_ENTRY_STRUCT
    ''' <summary>
    ''' Besides holding the server address, its emptiness tells InstallFrameworkFromURL,
    ''' VcRuntimePath, VcRuntimePath_INSO and URLtoServer to read [data]. While [data] gives no
    ''' serverurl, that section is read again on each of those calls.
    ''' </summary>
    Private mURLtoServer As String
    Private mPathAndFileNameForNETFramework As String
    Private mDefaultDirectory As String
    Private mCodeGroupZone As String
    Private mIsProfessional As Boolean
    ''' <summary>
    ''' Set True only by installframeworkfromurl=1 and set False only by an empty serverurl, so when
    ''' both lines appear the one that comes later in [data] decides.
    ''' </summary>
    Private mInstallFrameworkFromURL As Boolean
    Private mOverwriteTools As Boolean
    Private mOperatingSystem As String
    Private mVcRuntimePath As String
    Private mVcRuntimePath_INSO As String

    ''' <summary>
    ''' One row of [filters] or [filters.professional]; the six fields are taken in the order they
    ''' appear on the line.
    ''' </summary>
    Public Structure FILTER_STRUCT
        Dim KeyStr As String
        Dim DisplayName As String
        Dim InstCode As String
        Dim INIFile As String
        Dim Section As String
        Dim IniEntry As String
    End Structure

    ''' <summary>
    ''' One file to install. FromPath and InstallToPath come from the section's entry in
    ''' [app.copy.appstuff], and the remaining fields come from the file's own line; see
    ''' GetFileList.
    ''' </summary>
    Public Structure FILE_STRUCT
        Dim KeyStr As String
        Dim FileName As String
        Dim DisplayName As String
        Dim InstCode As String
        Dim FileSize As Integer
        Dim FromPath As String
        Dim InstallToPath As String
        Dim ActionAfterCopy As String
    End Structure

    ''' <summary>
    ''' Built by mGetFileSections: a section that holds file lines, plus the source and target paths
    ''' split from its "from:to" entry.
    ''' </summary>
    Private Structure FILE_SECTION_STRUCT
        Dim Section As String
        Dim FromPath As String
        Dim Path As String
    End Structure

    ''' <summary>
    ''' Display name, program and optional argument taken from one shortcut line.
    ''' </summary>
    Private Structure SHORTCUT_STRUCT
        Dim DisplayName As String
        Dim FileToRun As String
        Dim Argument As String
    End Structure

    ''' <summary>
    ''' Where a section's body lies in mReadBuffer. StartChar is the first character after the
    ''' header line, and StartChar + BufLength is the MaxPointer passed to mGetNextLine. The default
    ''' value, with both fields zero, stands for a missing section.
    ''' </summary>
    Private Structure SECTION_STRUCT
        Dim Name As String
        Dim StartChar As Integer
        Dim BufLength As Integer
    End Structure

    ''' <summary>
    ''' One INI write request; OnlyIfDoesntExist is set when the value name in [ini_entries] starts
    ''' with *.
    ''' </summary>
    Private Structure INI_ENTRY_STRUCT
        Dim INIFile As String
        Dim Section As String
        Dim ValueName As String
        Dim Value As String
        Dim OnlyIfDoesntExist As Boolean
    End Structure

    Public ReadOnly Property OverwriteTools() As Boolean
        Get
            Return mOverwriteTools
        End Get
    End Property

    Public ReadOnly Property CodeGroupZone() As String
        Get
            Return mCodeGroupZone
        End Get
    End Property

    Public WriteOnly Property IsDistributedNetwork() As Boolean
        Set(ByVal Value As Boolean)
            mIsDistributedNetwork = Value
        End Set
    End Property

    Public WriteOnly Property IsProfessional() As Boolean
        Set(ByVal Value As Boolean)
            mIsProfessional = Value
        End Set
    End Property

    ''' <summary>
    ''' Normalises the path to end with a backslash: "C:\App" becomes "C:\App\", and an empty string
    ''' becomes "\".
    ''' </summary>
    Public WriteOnly Property InstallDirectory() As String
        Set(ByVal Value As String)
            mInstallDirectory = Value
            If Right(mInstallDirectory, 1) <> "\" Then
                mInstallDirectory = mInstallDirectory & "\"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads only the first meaningful line of [dialog]; unless that line is a caption entry, the
    ''' result is empty.
    ''' </summary>
    Public ReadOnly Property DialogCaption() As String
        Get
            Dim mSect As SECTION_STRUCT
            Dim strTemp As String
            Dim ValueName As String = ""
            Dim Value As String = ""

            If mFileName = "" Then
                DialogCaption = ""
                Exit Property
            End If

            ' A missing [dialog] gives StartChar 0, so the line read comes back as Done, fails the
            ' caption test and yields an empty result.
            mSect = mGetThisSection("dialog")
            mCurPointer = mSect.StartChar
            ' Spaces around = are tolerated here, because the name is trimmed and mRemoveQuotes
            ' trims the value.
            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            mSplitString(strTemp, "=", 0, ValueName, Value)
            If LCase(Trim(ValueName)) = "caption" Then
                DialogCaption = mRemoveQuotes(Value)
            Else
                DialogCaption = ""
            End If
        End Get
    End Property

    Public ReadOnly Property AutoRunEXE() As String
        Get
            Dim mSect As SECTION_STRUCT
            Dim strTemp As String
            Dim ValueName As String = ""
            Dim Value As String = ""

            If mFileName = "" Then
                AutoRunEXE = ""
                Exit Property
            End If

            mSect = mGetThisSection("autorun.exe")
            ' Unlike DialogCaption, this property tests for a missing section directly through its
            ' zero StartChar.
            If mSect.StartChar = 0 Then
                AutoRunEXE = ""
                Exit Property
            End If

            mCurPointer = mSect.StartChar

            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            mSplitString(strTemp, "=", 0, ValueName, Value)
            If LCase(Trim(ValueName)) = "exe" Then
                AutoRunEXE = mRemoveQuotes(Value)
            Else
                AutoRunEXE = ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the cached value when one exists; otherwise it checks only the first meaningful line
    ''' of [version]. If that line is opsystem rather than software, the operating system is cached
    ''' instead and the product type stays empty. For example, a [version] that starts with
    ''' opsystem=X returns "" here, and OperatingSystem later returns X without reading the file
    ''' again.
    ''' </summary>
    Public Property ProductType() As String
        Get
            Dim mSect As SECTION_STRUCT
            Dim strTemp As String
            Dim ValueName As String = ""
            Dim Value As String = ""

            If mProductType <> "" Then
                ProductType = mProductType
                Exit Property
            End If

            If mFileName = "" Then
                ProductType = ""
                Exit Property
            End If

            mSect = mGetThisSection("version")
            mCurPointer = mSect.StartChar
            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            mSplitString(strTemp, "=", 0, ValueName, Value)
            If LCase(Trim(ValueName)) = "software" Then
                mProductType = mRemoveQuotes(Value)
            ElseIf LCase(Trim(ValueName)) = "opsystem" Then
                mOperatingSystem = mRemoveQuotes(Value)
            End If

            ProductType = mProductType
        End Get

        Set(ByVal newValue As String)
            ' A value set here takes the place of the file's value for all later reads.
            mProductType = newValue
        End Set
    End Property

    ''' <summary>
    ''' Mirror of ProductType: only the first line of [version] is read, and whichever of opsystem
    ''' or software it holds is cached in its own field.
    ''' </summary>
    Public Property OperatingSystem() As String
        Get
            Dim mSect As SECTION_STRUCT
            Dim strTemp As String
            Dim ValueName As String = ""
            Dim Value As String = ""

            If mOperatingSystem <> "" Then
                OperatingSystem = mOperatingSystem
                Exit Property
            End If

            If mFileName = "" Then
                OperatingSystem = ""
                Exit Property
            End If

            mSect = mGetThisSection("version")
            mCurPointer = mSect.StartChar
            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            mSplitString(strTemp, "=", 0, ValueName, Value)
            If LCase(Trim(ValueName)) = "opsystem" Then
                mOperatingSystem = mRemoveQuotes(Value)
            ElseIf LCase(Trim(ValueName)) = "software" Then
                mProductType = mRemoveQuotes(Value)
            End If

            OperatingSystem = mOperatingSystem
        End Get

        Set(ByVal newValue As String)
            mOperatingSystem = newValue
        End Set
    End Property

    ''' <summary>
    ''' Picks the group section by the distributed-network flag and returns the second field of the
    ''' first line that splits into exactly two comma fields. For example, "Main,My Tools" gives "My
    ''' Tools"; lines with one or three fields are passed over. The result is empty when no line
    ''' qualifies.
    ''' </summary>
    Public ReadOnly Property ProgramGroup() As String
        Get
            Dim mSect As SECTION_STRUCT
            Dim strTemp As String
            Dim ArrayOfValues(0) As String

            If mIsDistributedNetwork Then
                mSect = mGetThisSection("distributed.network.groups")
            Else
                mSect = mGetThisSection("progman.groups")
            End If
            mCurPointer = mSect.StartChar
            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            While strTemp <> "Done"
                If mGetArrayOfValues(strTemp, ",", ArrayOfValues) = 2 Then
                    ProgramGroup = ArrayOfValues(1)
                    Exit Property
                End If

                strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            End While
            ProgramGroup = ""
        End Get
    End Property

    ''' <summary>
    ''' Reads [data] only while the cached directory is empty, so the value from the first read is
    ''' the one kept.
    ''' </summary>
    Public ReadOnly Property DefaultDirectory() As String
        Get
            If mFileName = "" Then
                DefaultDirectory = ""
                Exit Property
            End If

            If mDefaultDirectory = "" Then
                Call mReadDataSection()
            End If

            DefaultDirectory = mDefaultDirectory
        End Get
    End Property

    Public ReadOnly Property URLtoServer() As String
        Get
            If mFileName = "" Then
                URLtoServer = ""
                Exit Property
            End If

            If mURLtoServer = "" Then
                Call mReadDataSection()
                ' When this call triggers the [data] read and the framework is not installed from
                ' a URL, the result is a local path. It joins the install directory and
                ' frameworkinstallpath after removing one leading backslash: "C:\App\" and
                ' "\redist\fw.exe" give "C:\App\redist\fw.exe". The stripped path is stored back
                ' into the field.
                If Not mInstallFrameworkFromURL Then
                    If Left(mPathAndFileNameForNETFramework, 1) = "\" Then
                        mPathAndFileNameForNETFramework = Right(mPathAndFileNameForNETFramework, Len(mPathAndFileNameForNETFramework) - 1)
                    End If
                    URLtoServer = mInstallDirectory & mPathAndFileNameForNETFramework
                    Exit Property
                End If
            End If

            URLtoServer = mURLtoServer
        End Get
    End Property

    Public ReadOnly Property InstallFrameworkFromURL() As Boolean
        Get
            If mFileName = "" Then
                InstallFrameworkFromURL = False
                Exit Property
            End If

            ' An empty mURLtoServer is taken as the sign that [data] has not been read yet.
            If mURLtoServer = "" Then
                Call mReadDataSection()
            End If

            InstallFrameworkFromURL = mInstallFrameworkFromURL
        End Get
    End Property

    Public ReadOnly Property VcRuntimePath() As String
        Get
            If mFileName = "" Then
                VcRuntimePath = ""
                Exit Property
            End If

            ' Uses the same lazy [data] read as InstallFrameworkFromURL; VcRuntimePath_INSO below
            ' works the same way.
            If mURLtoServer = "" Then
                Call mReadDataSection()
            End If

            VcRuntimePath = mVcRuntimePath
        End Get
    End Property

    Public ReadOnly Property VcRuntimePath_INSO() As String
        Get
            If mFileName = "" Then
                VcRuntimePath_INSO = ""
                Exit Property
            End If

            If mURLtoServer = "" Then
                Call mReadDataSection()
            End If

            VcRuntimePath_INSO = mVcRuntimePath_INSO
        End Get
    End Property

    Public ReadOnly Property PathAndFileNameForNETFramework() As String
        Get
            If mFileName = "" Then
                PathAndFileNameForNETFramework = ""
                Exit Property
            End If

            ' Reads [data] again while the path is empty; a URLtoServer call may already have
            ' removed the path's leading backslash.
            If mPathAndFileNameForNETFramework = "" Then
                Call mReadDataSection()
            End If

            PathAndFileNameForNETFramework = mPathAndFileNameForNETFramework
        End Get
    End Property

    ''' <summary>
    ''' Collects name=value lines from [GALRINEXn] and then [LAUNCHER] into a 1-based list, and
    ''' returns its count. The ByRef outputs receive the first entry. Str gives non-negative numbers
    ''' a leading space, hence Trim: 5 gives "GALRINEX5".
    ''' </summary>
    Public Function GetFirstServerINIentry(ByVal ThisVersion As Integer, ByRef Section As String, ByRef ValueName As String, ByRef Value As String) As Integer
        Dim mSect As SECTION_STRUCT
        Dim strTemp, SectionName As String
        Dim ValueParam As String = ""
        Dim ValueData As String = ""

        ' Slot 0 stays empty so entries are numbered from 1 and UBound equals the entry count.
        ReDim mServerINIList(0)

        ' First do the sections specific to this galrinex version
        SectionName = "GALRINEX" & Trim(Str(ThisVersion))
        mSect = mGetThisSection(SectionName)

        ' A missing section has BufLength 0 and is skipped. mGetINIValue drops lines without =,
        ' and names and values are kept untrimmed.
        If mSect.BufLength <> 0 Then
            mCurPointer = mSect.StartChar
            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            While strTemp <> "Done"
                If mGetINIValue(strTemp, ValueParam, ValueData) Then
                    ReDim Preserve mServerINIList(UBound(mServerINIList) + 1)
                    mServerINIList(UBound(mServerINIList)).ValueName = ValueParam
                    mServerINIList(UBound(mServerINIList)).Value = ValueData
                    mServerINIList(UBound(mServerINIList)).Section = SectionName
                End If

                strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)

            End While
        End If

        SectionName = "LAUNCHER"
        mSect = mGetThisSection(SectionName)

        If mSect.BufLength <> 0 Then
            mCurPointer = mSect.StartChar
            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            While strTemp <> "Done"
                If mGetINIValue(strTemp, ValueParam, ValueData) Then
                    ReDim Preserve mServerINIList(UBound(mServerINIList) + 1)
                    mServerINIList(UBound(mServerINIList)).ValueName = ValueParam
                    mServerINIList(UBound(mServerINIList)).Value = ValueData
                    mServerINIList(UBound(mServerINIList)).Section = SectionName
                End If

                strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)

            End While
        End If

        ' With no entries, the ByRef outputs keep the caller's values and mDataIndex keeps its old
        ' value.
        If UBound(mServerINIList) > 0 Then
            mDataIndex = 1
            ValueName = mServerINIList(mDataIndex).ValueName
            Section = mServerINIList(mDataIndex).Section
            Value = mServerINIList(mDataIndex).Value
        End If

        GetFirstServerINIentry = UBound(mServerINIList)
    End Function


    ''' <summary>
    ''' Steps mDataIndex through the list built by GetFirstServerINIentry. It returns 1 with the
    ''' outputs filled, or 0 with them untouched once past the end. Any other GetFirst call in
    ''' between moves the shared index onto its own list.
    ''' </summary>
    Public Function GetNextServerINIentry(ByRef Section As String, ByRef ValueName As String, ByRef Value As String) As Integer
        mDataIndex = mDataIndex + 1

        If mDataIndex <= UBound(mServerINIList) Then
            ValueName = mServerINIList(mDataIndex).ValueName
            Section = mServerINIList(mDataIndex).Section
            Value = mServerINIList(mDataIndex).Value
            GetNextServerINIentry = 1
            Exit Function
        End If

        GetNextServerINIentry = 0
    End Function


    ''' <summary>
    ''' Fills only the outputs whose keys appear; absent keys or a missing section leave the
    ''' caller's values as they were passed in.
    ''' </summary>
    Public Sub GetUninstallInfo(ByRef AddToRegistry As Boolean, ByRef AppTitle As String, ByRef INIsection As String)
        Dim strTemp As String
        Dim ArrayOfValues() As String
        Dim mSect As SECTION_STRUCT


        If mIsDistributedNetwork Then
            mSect = mGetThisSection("distributed.Uninstall")
        Else
            mSect = mGetThisSection("Uninstall")
        End If

        If mSect.BufLength = 0 Then
            Return
        End If

        mCurPointer = mSect.StartChar
        strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        While strTemp <> "Done"
            ReDim ArrayOfValues(0)
            ' A line must split into exactly two = fields, so a value with an unquoted = gives
            ' three and is ignored. The key keeps any space before =: "AppTitle = Foo" has the key
            ' "AppTitle " and matches no case, while "AppTitle=Foo" does.
            If mGetArrayOfValues(strTemp, "=", ArrayOfValues) = 2 Then
                Select Case LCase(ArrayOfValues(1))
                    Case "adduninstalltoregistry"
                        ' Only the exact text 1 turns registration on; any other value, including
                        ' 0 or yes, turns it off.
                        If ArrayOfValues(2) = "1" Then
                            AddToRegistry = True
                        Else
                            AddToRegistry = False
                        End If

                    Case "apptitle"
                        AppTitle = ArrayOfValues(2)
                    Case "inisection"
                        INIsection = ArrayOfValues(2)
                End Select
            End If

            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        End While

    End Sub

    ''' <summary>
    ''' Collects the shortcuts listed in the section named by ProgramGroup, so the group line
    ''' decides which section is read.
    ''' </summary>
    Public Function GetFirstShortcut(ByRef DisplayName As String, ByRef ExeToLaunch As String, ByRef Argument As String) As Integer
        Dim mSect As SECTION_STRUCT
        Dim strTemp As String
        Dim iReturn As Integer
        Dim ArrayOfValues(0) As String

        ' ProgramGroup moves mCurPointer, which is why the cursor is reset below before this
        ' section is walked.
        strTemp = ProgramGroup
        ReDim mShortCuts(0)
        ' Argument is cleared up front, while DisplayName and ExeToLaunch keep their incoming
        ' values if no row qualifies.
        Argument = ""

        mSect = mGetThisSection(strTemp)
        If mSect.BufLength = 0 Then
            Return 0
        End If

        mCurPointer = mSect.StartChar
        strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        While strTemp <> "Done"
            ReDim ArrayOfValues(0)
            iReturn = mGetArrayOfValues(strTemp, ",", ArrayOfValues)
            ' A row needs at least a display name and a program. The argument is taken only when
            ' the row has exactly three fields, so a fourth field also drops it.
            If iReturn >= 2 Then
                ReDim Preserve mShortCuts(UBound(mShortCuts) + 1)
                mShortCuts(UBound(mShortCuts)).DisplayName = ArrayOfValues(1)
                mShortCuts(UBound(mShortCuts)).FileToRun = ArrayOfValues(2)
                If iReturn = 3 Then
                    mShortCuts(UBound(mShortCuts)).Argument = ArrayOfValues(3)
                End If
            End If

            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        End While

        If UBound(mShortCuts) > 0 Then
            mDataIndex = 1
            DisplayName = mShortCuts(mDataIndex).DisplayName
            ExeToLaunch = mShortCuts(mDataIndex).FileToRun
            Argument = mShortCuts(mDataIndex).Argument
        End If

        GetFirstShortcut = UBound(mShortCuts)
    End Function

    ''' <summary>
    ''' Same stepping as GetNextServerINIentry, over mShortCuts.
    ''' </summary>
    Public Function GetNextShortcut(ByRef DisplayName As String, ByRef ExeToLaunch As String, ByRef Argument As String) As Integer
        mDataIndex = mDataIndex + 1

        If mDataIndex <= UBound(mShortCuts) Then
            DisplayName = mShortCuts(mDataIndex).DisplayName
            ExeToLaunch = mShortCuts(mDataIndex).FileToRun
            Argument = mShortCuts(mDataIndex).Argument
            GetNextShortcut = 1
            Exit Function
        End If

        GetNextShortcut = 0
    End Function

    ''' <summary>
    ''' Indx is a 1-based row from the last GetFilterList. PropertyName is matched without regard to
    ''' case under Option Compare Text, and any other name returns an empty string. An index beyond
    ''' the list raises IndexOutOfRangeException.
    ''' </summary>
    Public Function FileTypeInfo(ByVal Indx As Integer, ByVal PropertyName As String) As String
        Select Case PropertyName
            Case "DisplayName"
                FileTypeInfo = mFileTypesList(Indx).DisplayName
            Case "IniEntry"
                FileTypeInfo = mFileTypesList(Indx).IniEntry
            Case "InstCode"
                FileTypeInfo = mFileTypesList(Indx).InstCode
            Case Else
                FileTypeInfo = ""
        End Select
    End Function

    ''' <summary>
    ''' Reads the file as text with StreamReader's default encoding and indexes its sections. A path
    ''' equal to the loaded one, ignoring case, returns True at once without rereading. A missing
    ''' file returns False and leaves the current file loaded.
    ''' </summary>
    Public Function OpenFile(ByVal FileName As String) As Boolean
        Dim FileStream As System.IO.FileStream = Nothing
        Dim FileReader As System.IO.StreamReader = Nothing

        Try
            If LCase(mFileName) <> LCase(FileName) Then
                If Not System.IO.File.Exists(FileName) Then
                    Return False
                End If

                ' Recorded before reading, so that ProductType, called at the end of mParseTheINF,
                ' passes its empty-file-name check.
                mFileName = FileName

                FileStream = New FileStream(FileName, FileMode.Open, FileAccess.Read)
                FileReader = New StreamReader(FileStream)

                mReadBuffer = FileReader.ReadToEnd

                mParseTheINF()
                Return True
            Else
                Return True
            End If
        Catch ex As Exception
            ' Any open or read error reports False; the Finally block still closes the reader and
            ' the stream.
            OpenFile = False
        Finally
            If Not FileReader Is Nothing Then
                FileReader.Close()
            End If
            If Not FileStream Is Nothing Then
                FileStream.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same as OpenFile, but decodes the text as UTF-16 little-endian, while StreamReader still
    ''' honours a byte order mark. Both methods share mFileName, so reopening the same path with the
    ''' other method does not reread it.
    ''' </summary>
    Public Function OpenFile_Unicode(ByVal FileName As String) As Boolean
        Dim FileStream As System.IO.FileStream = Nothing
        Dim FileReader As System.IO.StreamReader = Nothing

        Try
            If LCase(mFileName) <> LCase(FileName) Then
                If Not System.IO.File.Exists(FileName) Then
                    Return False
                End If

                mFileName = FileName

                FileStream = New FileStream(FileName, FileMode.Open, FileAccess.Read)
                FileReader = New StreamReader(FileStream, System.Text.Encoding.Unicode)

                mReadBuffer = FileReader.ReadToEnd

                mParseTheINF()
                Return True
            Else
                Return True
            End If
        Catch ex As Exception
            OpenFile_Unicode = False
        Finally
            If Not FileReader Is Nothing Then
                FileReader.Close()
            End If
            If Not FileStream Is Nothing Then
                FileStream.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Reads rows of [default_imports] with exactly three comma fields: INI file, section and
    ''' value. A value starting with * gets the install directory put in front of it when it is
    ''' handed out, not when it is stored, so InstallDirectory must be set before the First and Next
    ''' calls.
    ''' </summary>
    Public Function GetFirstDefaultImport(ByRef INIFile As String, ByRef Section As String, ByRef Value As String) As Integer
        Dim mSect As SECTION_STRUCT
        Dim strTemp As String
        Dim ArrayOfValues(0) As String

        ' Replaces any list built by GetFirstIniEntry, since both use INIentryArray.
        ReDim INIentryArray(0)

        mSect = mGetThisSection("default_imports")
        If mSect.BufLength = 0 Then
            Return 0
        End If

        mCurPointer = mSect.StartChar
        strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        While strTemp <> "Done"
            ReDim ArrayOfValues(0)
            If mGetArrayOfValues(strTemp, ",", ArrayOfValues) = 3 Then
                ReDim Preserve INIentryArray(UBound(INIentryArray) + 1)
                INIentryArray(UBound(INIentryArray)).INIFile = ArrayOfValues(1)
                INIentryArray(UBound(INIentryArray)).Section = ArrayOfValues(2)
                INIentryArray(UBound(INIentryArray)).Value = ArrayOfValues(3)
            End If

            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        End While

        If UBound(INIentryArray) > 0 Then
            mDataIndex = 1
            INIFile = INIentryArray(mDataIndex).INIFile
            Section = INIentryArray(mDataIndex).Section
            Value = INIentryArray(mDataIndex).Value
            If Left(Value, 1) = "*" Then
                Value = mInstallDirectory & Value
            End If
        End If

        GetFirstDefaultImport = UBound(INIentryArray)
    End Function

    ''' <summary>
    ''' Same stepping as GetNextServerINIentry, with the same * handling of the value as
    ''' GetFirstDefaultImport.
    ''' </summary>
    Public Function GetNextDefaultImport(ByRef INIFile As String, ByRef Section As String, ByRef Value As String) As Integer
        mDataIndex = mDataIndex + 1

        If mDataIndex <= UBound(INIentryArray) Then
            INIFile = INIentryArray(mDataIndex).INIFile
            Section = INIentryArray(mDataIndex).Section
            Value = INIentryArray(mDataIndex).Value
            If Left(Value, 1) = "*" Then
                Value = mInstallDirectory & Value
            End If
            GetNextDefaultImport = 1
            Exit Function
        End If
        GetNextDefaultImport = 0
    End Function

    ''' <summary>
    ''' Returns a 0-based array, which is empty when [make_dirs] is missing. A leading * is replaced
    ''' by the install directory, so "*Data\Logs" with "C:\App\" gives "C:\App\Data\Logs"; other
    ''' lines are taken as written.
    ''' </summary>
    Public Function GetDirectoriesToCreate() As String()
        Dim mSect As SECTION_STRUCT
        Dim strTemp As String
        ' The bound -1 gives a zero-length array, so the first ReDim Preserve creates index 0.
        Dim DirList(-1) As String

        mSect = mGetThisSection("make_dirs")
        If mSect.BufLength = 0 Then
            Return DirList
        End If

        mCurPointer = mSect.StartChar
        strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        While strTemp <> "Done"
            ' Empty strings that come back for whitespace-only lines are not turned into
            ' directories.
            If strTemp <> "" Then
                ReDim Preserve DirList(UBound(DirList) + 1)
                If Left(strTemp, 1) = "*" Then
                    strTemp = Right(strTemp, Len(strTemp) - 1) 'cut off asterisk
                    strTemp = mInstallDirectory & strTemp
                End If
                DirList(UBound(DirList)) = strTemp
            End If

            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        End While

        GetDirectoriesToCreate = DirList
    End Function

    ''' <summary>
    ''' Adds one FILE_STRUCT per line with at least five fields, across the sections listed by
    ''' mGetFileSections. With AddToArray False the list is reset and filled from index 0. With
    ''' True the caller's array must already be allocated, since its UBound is taken.
    ''' </summary>
    Public Function GetFileList(ByRef ThisFileList() As FILE_STRUCT, _
                                ByVal AddToArray As Boolean) As Boolean
        Dim mSect As SECTION_STRUCT
        Dim strTemp As String
        Dim FileSections(0) As FILE_SECTION_STRUCT
        Dim Indx As Integer
        Dim j As Integer
        Dim ArrayOfValues(0) As String
        Dim iReturn As Integer

        ' With no [app.copy.appstuff], FileSections keeps only its unused slot and the loop below
        ' does nothing.
        Call mGetFileSections(FileSections)
        If AddToArray = False Then
            ReDim ThisFileList(-1)
        End If

        For Indx = 1 To UBound(FileSections)
            mSect = mGetThisSection(FileSections(Indx).Section)
            If mSect.BufLength = 0 Then
                GoTo NextIndx
            End If

            mCurPointer = mSect.StartChar
            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            While strTemp <> "Done"
                iReturn = mGetArrayOfValues(strTemp, ",", ArrayOfValues)
                If iReturn >= 5 Then
                    ReDim Preserve ThisFileList(UBound(ThisFileList) + 1)
                    ThisFileList(UBound(ThisFileList)).InstallToPath = FileSections(Indx).Path
                    ThisFileList(UBound(ThisFileList)).FromPath = FileSections(Indx).FromPath
                    ' Everything up to and including the first colon of the file field is dropped,
                    ' so "2:readme.txt" becomes "readme.txt".
                    j = InStr(1, ArrayOfValues(1), ":", vbTextCompare)
                    If j <> 0 Then
                        ArrayOfValues(1) = Mid(ArrayOfValues(1), j + 1, Len(ArrayOfValues(1)) - j)
                    End If
                    ThisFileList(UBound(ThisFileList)).FileName = ArrayOfValues(1)
                    ThisFileList(UBound(ThisFileList)).DisplayName = ArrayOfValues(2)
                    ' Val reads the leading number, so "2048" gives 2048 and "n/a" gives 0. CInt
                    ' then rounds, and it overflows for values outside the Integer range.
                    ThisFileList(UBound(ThisFileList)).FileSize = CInt(Val(ArrayOfValues(3)))
                    ThisFileList(UBound(ThisFileList)).InstCode = ArrayOfValues(4)
                    ThisFileList(UBound(ThisFileList)).KeyStr = ArrayOfValues(5)
                    ' Field 6 supplies the target path only when the section entry gave none, and
                    ' field 7, if present, sets the after-copy action. Both have outer spaces,
                    ' tabs and quotes stripped, while fields 1 to 5 keep any spaces written before
                    ' their commas.
                    If iReturn >= 6 And ThisFileList(UBound(ThisFileList)).InstallToPath = "" Then
                        ThisFileList(UBound(ThisFileList)).InstallToPath = mRemoveTrashAndQuotes(ArrayOfValues(6))
                    End If
                    If iReturn >= 7 Then
                        ThisFileList(UBound(ThisFileList)).ActionAfterCopy = mRemoveTrashAndQuotes(ArrayOfValues(7))
                    End If
                End If

                strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            End While
NextIndx:
        Next Indx

        ' True when the array holds at least one row, whether it came from this call or an earlier
        ' one.
        GetFileList = (UBound(ThisFileList) >= 0)
    End Function

    ''' <summary>
    ''' Builds the filter list from six-field rows of [filters], then appends rows from
    ''' [filters.professional] when the professional flag is set. Rows with any other field count
    ''' are skipped. The array returned is mFileTypesList itself, with slot 0 empty.
    ''' </summary>
    Public Function GetFilterList() As FILTER_STRUCT()
        Dim mSect As SECTION_STRUCT
        Dim strTemp As String
        Dim ArrayOfValues(0) As String
        Dim iReturn As Integer

        mSect = mGetThisSection("filters")
        If mSect.BufLength <> 0 Then
            mCurPointer = mSect.StartChar
            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            ' The list is reset only when [filters] exists; otherwise its previous contents stay
            ' and professional rows are appended after them.
            ReDim mFileTypesList(0)
            While strTemp <> "Done"
                ReDim ArrayOfValues(0)
                iReturn = mGetArrayOfValues(strTemp, ",", ArrayOfValues)
                If iReturn = 6 Then
                    ReDim Preserve mFileTypesList(UBound(mFileTypesList) + 1)
                    mFileTypesList(UBound(mFileTypesList)).KeyStr = ArrayOfValues(1)
                    mFileTypesList(UBound(mFileTypesList)).DisplayName = ArrayOfValues(2)
                    mFileTypesList(UBound(mFileTypesList)).InstCode = ArrayOfValues(3)
                    mFileTypesList(UBound(mFileTypesList)).INIFile = ArrayOfValues(4)
                    mFileTypesList(UBound(mFileTypesList)).Section = ArrayOfValues(5)
                    mFileTypesList(UBound(mFileTypesList)).IniEntry = ArrayOfValues(6)
                End If
                strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
            End While
        End If

        If mIsProfessional Then
            mSect = mGetThisSection("filters.professional")
            If mSect.BufLength <> 0 Then
                mCurPointer = mSect.StartChar
                strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
                While strTemp <> "Done"
                    iReturn = mGetArrayOfValues(strTemp, ",", ArrayOfValues)
                    If iReturn = 6 Then
                        ReDim Preserve mFileTypesList(UBound(mFileTypesList) + 1)
                        mFileTypesList(UBound(mFileTypesList)).KeyStr = ArrayOfValues(1)
                        mFileTypesList(UBound(mFileTypesList)).DisplayName = ArrayOfValues(2)
                        mFileTypesList(UBound(mFileTypesList)).InstCode = ArrayOfValues(3)
                        mFileTypesList(UBound(mFileTypesList)).INIFile = ArrayOfValues(4)
                        mFileTypesList(UBound(mFileTypesList)).Section = ArrayOfValues(5)
                        mFileTypesList(UBound(mFileTypesList)).IniEntry = ArrayOfValues(6)
                    End If
                    strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
                End While
            End If

        End If

        Return mFileTypesList
    End Function

    ''' <summary>
    ''' Reads the first line of [update_ini] as "file, from, to". It is split on every comma with no
    ''' quote handling, the parts are trimmed, and only exactly three parts count. The entries then
    ''' come verbatim from the section named from.to, so "users.ini, Old, New" reads [Old.New].
    ''' Returns the number of entries, which are stored from index 1 of ListOfEntries.
    ''' </summary>
    Public Function GetINIUpdateList(ByRef INIFile As String, _
                                                ByRef FromSection As String, _
                                                ByRef ToSection As String, _
                                                ByRef ListOfEntries() As String) As Integer
        Dim mSect As SECTION_STRUCT
        Dim strTemp As String
        Dim ArrayValues() As String

        Try
            mSect = mGetThisSection("update_ini")
            If mSect.BufLength <> 0 Then
                mCurPointer = mSect.StartChar
                strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)

                ReDim ArrayValues(-1)
                ' String.Split gives 0-based parts, unlike mGetArrayOfValues, hence indexes 0 to 2
                ' below.
                ArrayValues = strTemp.Split(","c)

                If ArrayValues.Length = 3 Then
                    INIFile = Trim(ArrayValues(0))
                    FromSection = Trim(ArrayValues(1))
                    ToSection = Trim(ArrayValues(2))

                    mSect = mGetThisSection(FromSection & "." & ToSection)
                    If mSect.BufLength <> 0 Then
                        mCurPointer = mSect.StartChar
                        strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
                        ' ListOfEntries is rebuilt only when the from.to section exists; otherwise
                        ' the caller's array and its UBound come back unchanged.
                        ReDim ListOfEntries(0)
                        While strTemp <> "Done"
                            ReDim Preserve ListOfEntries(UBound(ListOfEntries) + 1)
                            ListOfEntries(UBound(ListOfEntries)) = strTemp
                            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
                        End While
                    End If
                End If

            End If

            GetINIUpdateList = UBound(ListOfEntries)
        Catch ex As Exception
            GetINIUpdateList = 0
        End Try
    End Function

    ''' <summary>
    ''' Walks every line of [data] and stores the recognised keys. Names are trimmed and compared
    ''' without regard to case, and each line is split at its first = only, so "a=b=c" has name a
    ''' and value b=c. Unknown keys and lines without = are ignored. Reading the section again
    ''' overwrites the strings with the same values, and overwritetools can only be raised here,
    ''' never cleared.
    ''' </summary>
    Private Sub mReadDataSection()
        Dim mSect As SECTION_STRUCT
        Dim strTemp As String
        Dim ValueName As String = ""
        Dim Value As String = ""

        mSect = mGetThisSection("data")
        mCurPointer = mSect.StartChar
        strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        While strTemp <> "Done"
            mSplitString(strTemp, "=", 0, ValueName, Value)

            Select Case LCase(Trim(ValueName))
                Case "defdir"
                    mDefaultDirectory = mRemoveQuotes(Value)
                Case "serverurl"
                    mURLtoServer = mRemoveQuotes(Value)
                    ' An empty serverurl forces the URL install off, but a later
                    ' installframeworkfromurl=1 line raises it again.
                    If mURLtoServer = "" Then
                        mInstallFrameworkFromURL = False
                    End If
                Case "frameworkinstallpath"
                    mPathAndFileNameForNETFramework = mRemoveQuotes(Value)
                Case "installframeworkfromurl"
                    ' Val lets 1, " 1" or 1.0 count as on, whereas overwritetools below needs
                    ' exactly the text 1.
                    If Val(mRemoveQuotes(Value)) = 1 Then
                        mInstallFrameworkFromURL = True
                    End If
                Case "codegroupzone"
                    mCodeGroupZone = mRemoveQuotes(Value)
                Case "overwritetools"
                    If mRemoveQuotes(Value) = "1" Then
                        mOverwriteTools = True
                    End If
                Case "vcruntimepath"
                    mVcRuntimePath = mRemoveQuotes(Value)
                Case "vcruntimepath_inso"
                    mVcRuntimePath_INSO = mRemoveQuotes(Value)
            End Select

            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        End While
    End Sub

    ''' <summary>
    ''' Reads rows of [ini_entries] with exactly four comma fields: INI file, section, value name
    ''' and value. A * before the name is removed and marks the entry as written only if absent. A *
    ''' before the value is replaced by the install directory while the list is built, so
    ''' InstallDirectory must be set first. For example, with "C:\App\",
    ''' "app.ini,Paths,*DataDir,*Data" gives name DataDir, value C:\App\Data and DoNotOverwrite
    ''' True.
    ''' </summary>
    Public Function GetFirstIniEntry(ByRef INIFile As String, _
                                ByRef Section As String, _
                                ByRef ValueName As String, _
                                ByRef Value As String, _
                                ByRef DoNotOverwrite As Boolean) As Integer

        Dim mSect As SECTION_STRUCT
        Dim strTemp As String
        Dim ArrayOfValues(0) As String

        ' Rebuilding INIentryArray discards any list built by GetFirstDefaultImport.
        ReDim INIentryArray(0)

        ' No BufLength test is needed here: a missing section has StartChar 0, so the first read
        ' already returns Done.
        mSect = mGetThisSection("ini_entries")
        mCurPointer = mSect.StartChar
        strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        While strTemp <> "Done"
            If mGetArrayOfValues(strTemp, ",", ArrayOfValues) = 4 Then
                ReDim Preserve INIentryArray(UBound(INIentryArray) + 1)
                INIentryArray(UBound(INIentryArray)).INIFile = ArrayOfValues(1)
                INIentryArray(UBound(INIentryArray)).Section = ArrayOfValues(2)
                If Left(ArrayOfValues(3), 1) = "*" Then
                    ArrayOfValues(3) = Right(ArrayOfValues(3), Len(ArrayOfValues(3)) - 1)
                    INIentryArray(UBound(INIentryArray)).OnlyIfDoesntExist = True
                End If
                INIentryArray(UBound(INIentryArray)).ValueName = ArrayOfValues(3)
                If Left(ArrayOfValues(4), 1) = "*" Then
                    ArrayOfValues(4) = mInstallDirectory & Right(ArrayOfValues(4), Len(ArrayOfValues(4)) - 1)
                End If
                INIentryArray(UBound(INIentryArray)).Value = ArrayOfValues(4)
            End If

            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        End While

        If UBound(INIentryArray) > 0 Then
            mDataIndex = 1
            INIFile = INIentryArray(mDataIndex).INIFile
            Section = INIentryArray(mDataIndex).Section
            ValueName = INIentryArray(mDataIndex).ValueName
            Value = INIentryArray(mDataIndex).Value
            DoNotOverwrite = INIentryArray(mDataIndex).OnlyIfDoesntExist
            If Left(Value, 1) = "*" Then
                Value = mInstallDirectory & Value
            End If
        End If

        GetFirstIniEntry = UBound(INIentryArray)
    End Function

    ''' <summary>
    ''' Same stepping as GetNextServerINIentry, over INIentryArray; past the end it returns 0 and
    ''' leaves the outputs unchanged.
    ''' </summary>
    Public Function GetNextIniEntry(ByRef INIFile As String, _
                            ByRef Section As String, _
                            ByRef ValueName As String, _
                            ByRef Value As String, _
                            ByRef DoNotOverwrite As Boolean) As Integer

        mDataIndex = mDataIndex + 1

        GetNextIniEntry = 0
        If mDataIndex <= UBound(INIentryArray) Then
            INIFile = INIentryArray(mDataIndex).INIFile
            Section = INIentryArray(mDataIndex).Section
            ValueName = INIentryArray(mDataIndex).ValueName
            Value = INIentryArray(mDataIndex).Value
            If Left(Value, 1) = "*" Then
                Value = mInstallDirectory & Value
            End If
            DoNotOverwrite = INIentryArray(mDataIndex).OnlyIfDoesntExist
            GetNextIniEntry = 1
        End If
    End Function

    ''' <summary>
    ''' Reads [app.copy.appstuff], where each line with exactly two comma fields names a file
    ''' section and its "from:to" paths. Names containing distributed.network are skipped unless the
    ''' distributed flag is set, and names containing professional are skipped unless the
    ''' professional flag is set. When the section is missing, ThisList is left as the caller passed
    ''' it.
    ''' </summary>
    Private Sub mGetFileSections(ByRef ThisList() As FILE_SECTION_STRUCT)
        Dim mSect As SECTION_STRUCT
        Dim strTemp As String
        Dim IsExcluded As Boolean
        Dim ArrayOfValues(0) As String

        mSect = mGetThisSection("app.copy.appstuff")
        If mSect.BufLength = 0 Then
            Return
        End If

        mCurPointer = mSect.StartChar
        strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        ReDim ThisList(0)
        While strTemp <> "Done"
            ReDim ArrayOfValues(0)
            If mGetArrayOfValues(strTemp, ",", ArrayOfValues) = 2 Then
                IsExcluded = False
                If InStr(1, LCase(ArrayOfValues(1)), "distributed.network", vbTextCompare) <> 0 Then
                    If Not mIsDistributedNetwork Then
                        DebugOutput("*** excluding distributed.network section")
                        IsExcluded = True
                    End If
                End If
                If InStr(1, LCase(ArrayOfValues(1)), "professional", vbTextCompare) <> 0 Then
                    If Not mIsProfessional Then
                        IsExcluded = True
                    End If
                End If
                If Not IsExcluded Then
                    ReDim Preserve ThisList(UBound(ThisList) + 1)
                    ' A leading # is stripped only after the exclusion tests, and the stripped
                    ' name is what mGetThisSection later looks up.
                    If Left(ArrayOfValues(1), 1) = "#" Then
                        ArrayOfValues(1) = Right(ArrayOfValues(1), Len(ArrayOfValues(1)) - 1)
                    End If
                    ThisList(UBound(ThisList)).Section = ArrayOfValues(1)
                    Dim ThisPath As String = ""
                    Dim ThisFromPath As String = ""
                    ' The field is split at its first colon only, so "0:C:\Prog" gives the source
                    ' "0", meaning no source path, and the target "C:\Prog". With no colon, the
                    ' whole field becomes the source and the target is empty, which lets the sixth
                    ' field of each file line supply it.
                    Call mSplitString(ArrayOfValues(2), ":", 0, ThisFromPath, ThisPath)
                    If ThisFromPath = "0" Then
                        ThisList(UBound(ThisList)).FromPath = ""
                    Else
                        ThisList(UBound(ThisList)).FromPath = ThisFromPath
                    End If
                    ThisList(UBound(ThisList)).Path = ThisPath
                End If

            End If
            strTemp = mGetNextLine(mReadBuffer, mSect.StartChar + mSect.BufLength)
        End While
    End Sub

    ''' <summary>
    ''' Splits at the first = and leaves both parts untrimmed: "Port=80" gives Port and 80, and
    ''' "Key=" gives Key and an empty value. Returns False, with both outputs cleared, for an empty
    ''' line or one without =.
    ''' </summary>
    Private Function mGetINIValue(ByVal InputString As String, ByRef ValueName As String, ByRef Value As String) As Boolean
        Dim i As Integer

        Try
            ValueName = ""
            Value = ""

            If InputString = "" Then
                Return False
            End If

            i = InStr(1, InputString, "=", vbTextCompare)

            If i = 0 Then
                Return False
            End If

            ValueName = Mid(InputString, 1, i - 1)
            If i < Len(InputString) Then
                Value = Mid(InputString, i + 1, Len(InputString) - i)
            End If

            mGetINIValue = True
        Catch ex As Exception
            mGetINIValue = False
        End Try
    End Function

    ''' <summary>
    ''' Splits a line into fields at Delimiter, stores them from retArray(1) and returns the field
    ''' count. The count is the number of delimiters outside quotes plus one, so an empty line gives
    ''' 1. Leading spaces of a field are dropped, while later spaces, including those just before a
    ''' delimiter, are kept.
    ''' </summary>
    Private Function mGetArrayOfValues(ByVal InputString As String, ByVal Delimiter As String, ByRef retArray() As String) As Integer
        Dim i As Integer
        Dim ValueCount As Integer
        Dim strTemp As String
        Dim InQuote As Boolean

        ' Bound 1 makes index 0 an unused slot and index 1 the first field; each delimiter outside
        ' quotes adds one slot.
        ReDim retArray(1)
        ValueCount = 1
        For i = 1 To Len(InputString)
            strTemp = Mid(InputString, i, 1)
            If strTemp = Delimiter Then
                If InQuote Then
                    retArray(UBound(retArray)) = retArray(UBound(retArray)) & strTemp
                Else
                    ValueCount = ValueCount + 1
                    ReDim Preserve retArray(UBound(retArray) + 1)
                End If
            ElseIf strTemp = " " Then
                If retArray(UBound(retArray)) <> "" Then
                    retArray(UBound(retArray)) = retArray(UBound(retArray)) & strTemp
                End If
            ElseIf strTemp = """" Then
                ' A quote that opens an empty field starts quoted mode and is not stored, and
                ' inside that mode delimiters are kept as text. A quote ends the mode, and is
                ' dropped, only when the delimiter, a CR or the end of the line follows it; other
                ' quotes are kept. Trace of "a,b", c with a comma delimiter: field 1 is a,b, field
                ' 2 is c, and the result is 2.
                If retArray(UBound(retArray)) = "" Then
                    InQuote = True
                ElseIf InQuote Then
                    If Mid(InputString, i + 1, 1) = Delimiter Or _
                        Mid(InputString, i + 1, 1) = vbCr Or _
                        i = Len(InputString) Then
                        InQuote = False
                    Else
                        retArray(UBound(retArray)) = retArray(UBound(retArray)) & strTemp
                    End If
                Else
                    retArray(UBound(retArray)) = retArray(UBound(retArray)) & strTemp
                End If
            Else
                retArray(UBound(retArray)) = retArray(UBound(retArray)) & strTemp
            End If
        Next i

        Return ValueCount
    End Function

    ''' <summary>
    ''' Trims spaces, then drops at most one quote at each end, each end tested on its own, so an
    ''' unbalanced "abc becomes abc.
    ''' </summary>
    Private Function mRemoveQuotes(ByVal ThisString As String) As String
        ThisString = Trim(ThisString)
        If Left(ThisString, 1) = """" Then
            ThisString = Right(ThisString, Len(ThisString) - 1)
        End If

        If Right(ThisString, 1) = """" Then
            ThisString = Left(ThisString, Len(ThisString) - 1)
        End If

        mRemoveQuotes = ThisString
    End Function

    ''' <summary>
    ''' A linear search from slot 1 that ignores case; with duplicate names, the first section wins.
    ''' An unknown name returns the zero-valued structure, whose StartChar 0 makes mGetNextLine
    ''' return Done at once.
    ''' </summary>
    Private Function mGetThisSection(ByVal SectionName As String) As SECTION_STRUCT
        Dim Indx As Integer

        For Indx = 1 To UBound(mSectionList)
            If LCase(mSectionList(Indx).Name) = LCase(SectionName) Then
                mGetThisSection = mSectionList(Indx)
                Exit Function
            End If
        Next Indx

        mGetThisSection = New SECTION_STRUCT

    End Function

    ''' <summary>
    ''' Returns the next meaningful line at mCurPointer and moves the cursor past it. Blank lines
    ''' are skipped, and so are lines whose first character after spaces and tabs is ";". Only CR LF
    ''' ends a line, so text with bare LF endings reads as one long line. The result is the
    ''' sentinel "Done" when mCurPointer is 0, which is what an unknown section gives, and once
    ''' mCurPointer reaches MaxPointer. Under Option Compare Text, a content line reading "done" in
    ''' any case cannot be told apart from the end.
    ''' </summary>
    Private Function mGetNextLine(ByRef ThisBuffer As String, _
            Optional ByVal MaxPointer As Integer = 0) As String
        Dim NextPointer As Integer
        Dim TmpStr As String
        Dim TmpStr2 As String = ""

        Try
            If mCurPointer = 0 Then
                mGetNextLine = "Done"
                Exit Function
            End If

            ' A MaxPointer of 0 means the limit is the end of the buffer; mParseTheINF relies on
            ' this.
            If MaxPointer = 0 Then
                MaxPointer = Len(ThisBuffer)
            End If

            If mCurPointer >= MaxPointer Then
                If IsDebug Then
                    mLogProgress("Done at beginning")
                End If
                mGetNextLine = "Done"
                Exit Function
            End If

            If IsDebug Then
                mLogProgress("MaxPointer = " & MaxPointer)
            End If

            Do While TmpStr2 = ""
                NextPointer = InStr(mCurPointer, ThisBuffer, vbCrLf, _
                    vbTextCompare)
                If IsDebug Then
                    mLogProgress("NextPointer = " & NextPointer)
                End If
                If IsDebug Then
                    mLogProgress("mCurPointer = " & mCurPointer)
                End If
                If NextPointer <> 0 Then
                    If IsDebug Then
                        mLogProgress("Mid(ThisBuffer, mCurPointer, NextPointer - mCurPointer)")
                    End If
                    TmpStr = Mid(ThisBuffer, mCurPointer, NextPointer - mCurPointer)
                    ' Adding 2 steps over the CR LF pair, so the cursor lands on the first
                    ' character of the next line.
                    mCurPointer = NextPointer + 2
                Else
                    If IsDebug Then
                        mLogProgress("Mid(ThisBuffer, mCurPointer, MaxPointer)")
                    End If
                    ' No CR LF remains, so the rest of the buffer is the last line (Mid stops at
                    ' the string end). The cursor is parked at MaxPointer so that the next call
                    ' returns Done.
                    TmpStr = Mid(ThisBuffer, mCurPointer, MaxPointer)
                    mCurPointer = MaxPointer
                End If
                If IsDebug Then
                    mLogProgress("tmpStr = " & TmpStr)
                End If
                If IsDebug Then
                    mLogProgress("mCurPointer = " & mCurPointer)
                End If
                If TmpStr <> "" Then
                    If IsDebug Then
                        mLogProgress("mRemoveBeginningTrash")
                    End If
                    TmpStr = mRemoveBeginningTrash(TmpStr)
                    ' A ; line leaves TmpStr2 empty, so the loop reads the next segment. A line of
                    ' only spaces or tabs comes through both trims unchanged, leaves the loop and
                    ' is returned instead of being skipped; the final Trim turns an all-space line
                    ' into an empty string.
                    If Left(TmpStr, 1) <> ";" Then
                        If IsDebug Then
                            mLogProgress("mRemoveEndingTrash")
                        End If
                        TmpStr2 = mRemoveEndingTrash(TmpStr)
                    End If
                Else
                    ' An empty segment ends the walk only once the cursor has reached MaxPointer;
                    ' before that, the loop reads on.
                    If mCurPointer >= MaxPointer Then
                        TmpStr2 = "Done"
                        If IsDebug Then
                            mLogProgress("Done at end")
                        End If
                    End If
                End If
            Loop

            mGetNextLine = Trim(TmpStr2)

        Catch ex As Exception
            ' Any exception makes the result an empty string, not Done.
            mGetNextLine = ""
        End Try
    End Function

    ''' <summary>
    ''' Strips spaces and tabs at both ends before removing quotes, so tabs around a quoted value
    ''' are removed too.
    ''' </summary>
    Private Function mRemoveTrashAndQuotes(ByVal inputStr As String) As String
        If inputStr = "" Then
            mRemoveTrashAndQuotes = ""
            Exit Function
        End If

        inputStr = mRemoveBeginningTrash(inputStr)
        inputStr = mRemoveEndingTrash(inputStr)
        inputStr = mRemoveQuotes(inputStr)

        mRemoveTrashAndQuotes = inputStr
    End Function

    ''' <summary>
    ''' Returns the text up to its last character that is neither a space nor a tab. An input made
    ''' only of spaces and tabs comes back unchanged rather than empty.
    ''' </summary>
    Private Function mRemoveEndingTrash(ByVal InputStr As String) As String
        Dim Indx As Integer
        Dim strTemp As String

        If InputStr = "" Then
            mRemoveEndingTrash = ""
            Exit Function
        End If

        For Indx = Len(InputStr) To 1 Step -1
            strTemp = Mid(InputStr, Indx, 1)
            If strTemp <> " " AndAlso strTemp <> vbTab Then
                mRemoveEndingTrash = Mid(InputStr, 1, Indx)
                Exit Function
            End If
        Next Indx

        mRemoveEndingTrash = InputStr
    End Function

    ''' <summary>
    ''' Mirror of mRemoveEndingTrash for the front. All-whitespace input is likewise returned
    ''' unchanged, which is why whitespace-only lines get past the blank-line skip in mGetNextLine.
    ''' </summary>
    Private Function mRemoveBeginningTrash(ByVal InputStr As String) As String
        Dim Indx As Integer
        Dim strTemp As String

        If InputStr = "" Then
            mRemoveBeginningTrash = InputStr
            Exit Function
        End If

        For Indx = 1 To Len(InputStr)
            strTemp = Mid(InputStr, Indx, 1)
            If strTemp <> " " AndAlso strTemp <> vbTab Then
                mRemoveBeginningTrash = Mid(InputStr, Indx, Len(InputStr) - Indx + 1)
                Exit Function
            End If
        Next Indx

        mRemoveBeginningTrash = InputStr
    End Function

    ''' <summary>
    ''' Builds mSectionList by reading the whole buffer line by line. A [name] line opens a section
    ''' and closes the previous one at LastPointer, and text before the first header belongs to no
    ''' section.
    ''' </summary>
    Private Sub mParseTheINF()
        mCurPointer = 1
        Dim strTemp As String
        Dim SectionName As String
        Dim LastPointer As Integer

        LastPointer = 1

        Try
            ReDim mSectionList(0)

            strTemp = mGetNextLine(mReadBuffer)

            While strTemp <> "Done"
                If Left(strTemp, 1) = "[" Then
                    SectionName = mGetSectionName(strTemp)
                    If SectionName <> "" Then
                        If UBound(mSectionList) > 0 Then
                            ' Worked example: for "[a]" CR LF "x=1" CR LF "[b]" CR LF "y" CR LF
                            ' (18 characters), a starts at 6 and LastPointer is 11 when [b] is
                            ' read. So a's length is 5, and its MaxPointer of 11 covers just
                            ' "x=1"; b starts at 16 with length 18 - 16 = 2.
                            mSectionList(UBound(mSectionList)).BufLength = (LastPointer - mSectionList(UBound(mSectionList)).StartChar)
                        End If
                        ReDim Preserve mSectionList(UBound(mSectionList) + 1)
                        mSectionList(UBound(mSectionList)).Name = SectionName
                        ' After the header is read, the cursor sits past the header's CR LF, which
                        ' is where the body starts.
                        mSectionList(UBound(mSectionList)).StartChar = mCurPointer
                    End If
                End If
                ' Records where the line just read ended, so that when a header arrives,
                ' LastPointer marks the start of that header line or of the blank and comment
                ' lines skipped before it.
                LastPointer = mCurPointer
                strTemp = mGetNextLine(mReadBuffer)
            End While
            If UBound(mSectionList) > 0 Then
                ' The final section runs to the end of the buffer.
                mSectionList(UBound(mSectionList)).BufLength = Len(mReadBuffer) - mSectionList(UBound(mSectionList)).StartChar
            End If

            ' Fills mProductType from the first line of [version]; a value already cached, for
            ' example from an earlier file, is kept instead.
            mProductType = Me.ProductType
        Catch ex As Exception
            HandleError(True, ex, "", "mParseTheINF")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text between the leading [ and the first ], ignoring anything after it. "[]" or
    ''' a line with no ] gives an empty name, which mParseTheINF ignores, so the lines that follow
    ''' stay in the previous section.
    ''' </summary>
    Private Function mGetSectionName(ByVal ThisLine As String) As String
        Dim i As Integer

        If Left(ThisLine, 1) = "[" Then
            i = InStr(1, ThisLine, "]", vbTextCompare)
            If i <> 0 Then
                mGetSectionName = Mid(ThisLine, 2, i - 2)
                Exit Function
            End If
        End If

        mGetSectionName = ""
    End Function

    ''' <summary>
    ''' Splits at the first occurrence of DelimiterStr. IncludeDelimiter 0 drops the delimiter, 1
    ''' keeps it at the end of FirstString, and 2 starts SecondString with it: "a=b" gives a and b,
    ''' a= and b, or a and =b. Other modes leave both parts empty. Returns the number of non-empty
    ''' parts; with no delimiter the whole text is FirstString and the result is 1, and an empty
    ''' input or delimiter gives 0.
    ''' </summary>
    Private Function mSplitString(ByVal StringToSplit As String, _
                                  ByVal DelimiterStr As String, _
                                  ByVal IncludeDelimiter As Integer, _
                                  ByRef FirstString As String, _
                                  ByRef SecondString As String) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim LoadCount As Integer

        FirstString = ""
        SecondString = ""
        LoadCount = 0

        If StringToSplit = "" Or DelimiterStr = "" Then
            mSplitString = 0
            Exit Function
        End If

        i = InStr(1, StringToSplit, DelimiterStr, vbTextCompare)

        If i > 0 Then
            Select Case IncludeDelimiter
                Case 0
                    FirstString = Mid(StringToSplit, 1, i - 1)
                    j = i + Len(DelimiterStr)
                    SecondString = Mid(StringToSplit, j, Len(StringToSplit) - j + 1)
                Case 1
                    FirstString = Mid(StringToSplit, 1, i + Len(DelimiterStr) - 1)
                    j = i + Len(DelimiterStr)
                    SecondString = Mid(StringToSplit, j, Len(StringToSplit) - j + 1)
                Case 2
                    FirstString = Mid(StringToSplit, 1, i - 1)
                    SecondString = Mid(StringToSplit, i, Len(StringToSplit) - i + 1)
            End Select
            If FirstString <> "" Then
                LoadCount = 1
            End If
            If SecondString <> "" Then
                LoadCount = LoadCount + 1
            End If
        Else
            LoadCount = 1
            FirstString = StringToSplit
        End If

        mSplitString = LoadCount

    End Function

    ''' <summary>
    ''' Returns the text before the first null character, or an empty string when there is none or
    ''' it is the first character. An error is shown in a message box and the result stays empty.
    ''' </summary>
    Private Function mConvertString(ByVal OldString As String) As String
        Dim i As Integer

        On Error GoTo ErrorHandler
        mConvertString = ""
        i = InStr(1, OldString, vbNullChar, vbTextCompare)
        If i > 1 Then
            mConvertString = Mid(OldString, 1, i - 1)
        End If

        Exit Function
ErrorHandler:
        MsgBox(Err.Description)
    End Function

    ''' <summary>
    ''' Forwards to DebugOutput; mGetNextLine calls it only while IsDebug is set.
    ''' </summary>
    Private Sub mLogProgress(ByVal StringToLog As String)

        DebugOutput(StringToLog)

    End Sub
End Class
