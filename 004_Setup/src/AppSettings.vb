' Wraps a native settings object from the tools library, which a constructor loads into the
' process, behind read, write and enumeration calls. The FileName or IsGalriNex setter picks a
' handle, mThisObj, through GetControl, and every native call then receives it. Callers therefore
' pick storage with UseRegistry or UseINI first, then set FileName or IsGalriNex, then Section,
' and only then read or write. Reads fill fixed-size StringBuilder buffers, and section
' enumeration returns XML that is parsed into INIEntry pairs.
Option Compare Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Xml
Imports System.Text

''' <summary>
''' Wraps settings access through the native tools library. Every read and write passes
''' mThisObj, which stays IntPtr.Zero until FileName or IsGalriNex sets it, so one of those must
''' be set before any Read or Write call.
''' </summary>
Public Class AppSettings
    ''' <summary>
    ''' Unicode marshaling for the native string imports, so strings cross as UTF-16 and
    ''' StringBuilder buffers are counted in characters.
    ''' </summary>
    Const cSet As CharSet = CharSet.Unicode
    Const eSpell As Boolean = False
    Const FL_TOOLS_DLL = "fltools.dll"

    Dim mGalriNexIniFile As String = ""
    Dim mFieldSection As String
    ''' <summary>
    ''' Buffer capacity in characters for ReadString and ReadStringInSection; the same value is
    ''' passed as nSize so the native side knows how much room it has.
    ''' </summary>
    Dim mSize As Integer = 256
    Dim mFLToolsHandle As IntPtr
    ''' <summary>
    ''' Native settings handle shared by every FLUser call; it is IntPtr.Zero until FileName or
    ''' IsGalriNex assigns it.
    ''' </summary>
    Dim mThisObj As IntPtr
    ''' <summary>
    ''' mUseRegistry and mUseINI are kept opposite by each other's setters, but both are False until
    ''' one of those setters runs.
    ''' </summary>
    Dim mUseRegistry As Boolean
    Dim mUseINI As Boolean
    Dim mGalriNexPath As String
    Dim mGalriNexUsesReg As Boolean

    Public Sub New(Optional ByVal FLToolsIsLoaded As Boolean = False)
        Try
            ' When the caller says the library is already loaded, nothing is loaded here and
            ' mFLToolsHandle stays IntPtr.Zero.
            If FLToolsIsLoaded = False Then
                ' IntPtr.Size is 8 in a 64-bit process and 4 in a 32-bit one, and that picks which
                ' library file is loaded from the application folder.
                If IntPtr.Size = 8 Then
                    mFLToolsHandle = LoadLibrary(AppPath & "\fltools.dll")

                Else
                    mFLToolsHandle = LoadLibrary(AppPath & "\fltools32.dll")
                End If

                ' A failed load shows the message and then End stops the whole application, so no
                ' caller ever receives a half-built instance.
                If mFLToolsHandle = IntPtr.Zero Then
                    MsgBox("Cannot load FLTOOLS!")
                    End
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "AppSettings.New")
        End Try
    End Sub

    Public Sub New(ByVal UseThisFLToolsFile As String)
        Try
            ' Loads the library from the exact path given rather than from the application folder;
            ' a failure ends the application the same way.
            mFLToolsHandle = LoadLibrary(UseThisFLToolsFile)

            If mFLToolsHandle = IntPtr.Zero Then
                MsgBox("Cannot load FLTOOLS!")
                End
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "AppSettings.New")
        End Try
    End Sub
    Public Function WriteSettingsToFile(ByVal FileToCreate As String) As Boolean
        Try
            ' Only a native result of 1 counts as success; any other value is shown to the user as
            ' a permission problem and returns False.
            If FLUserWriteSelfToFileByName(mThisObj, FileToCreate) = 1 Then
                WriteSettingsToFile = True
            Else
                MsgBox("You do not have proper permission to write to this folder!")
                WriteSettingsToFile = False
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "AppSettings.WriteSettingsToFile")
            WriteSettingsToFile = False
        End Try
    End Function

    Public Function GetTotalIniEntriesInSection(ByVal Section As String) As INIEntry()
        ' Starts as an empty array rather than Nothing, so callers always get an array, even when
        ' the section has no entries or an error occurs.
        Dim fields() As INIEntry = {}

        Try
            Dim TotalChars As Integer
            Dim bufferstr As New StringBuilder
            ' This first call passes a size of 0 to ask the native side how many characters the
            ' XML result needs.
            TotalChars = FLUserGetTotalIniEntriesInSection(mThisObj, Section, bufferstr, 0)

            If TotalChars > 0 Then
                ' The second call runs with the buffer grown to that size, so the returned XML
                ' fits.
                bufferstr.EnsureCapacity(TotalChars)
                TotalChars = FLUserGetTotalIniEntriesInSection(mThisObj, Section, bufferstr, TotalChars)

                ' A result of two characters or fewer is treated as holding no entries, which
                ' leaves the empty array.
                If bufferstr.Length > 2 Then
                    Dim doc As New XmlDocument
                    ' With no resolver set, loading the XML does not fetch any external resources.
                    doc.XmlResolver = Nothing
                    doc.LoadXml(bufferstr.ToString)
                    Dim nodeList As XmlNodeList = doc.SelectNodes("//INI/E")

                    For Each node As XmlNode In nodeList
                        ' Each E element must have exactly two children, key then value, and any
                        ' other shape is skipped. For example, an E with children holding Width
                        ' and 640 becomes INIEntry("Width", "640").
                        If node.ChildNodes.Count = 2 Then
                            ' UBound of the empty starting array is -1, so the first entry resizes
                            ' the array to index 0 and each later entry adds one slot.
                            ReDim Preserve fields(UBound(fields) + 1)
                            fields(UBound(fields)) = New INIEntry(node.ChildNodes(0).InnerText, node.ChildNodes(1).InnerText)
                        End If
                    Next
                End If

            End If
            Return fields
        Catch ex As Exception
            HandleError(True, ex, "", "AppSettings.GetTotalIniEntriesInSection")
            Return fields
        End Try
    End Function

    ''' <summary>
    ''' Setting True switches mThisObj to the handle from GetControl(12). Setting False keeps
    ''' the current handle. Either way, GalriNexIniFile is refreshed from that handle's profile
    ''' path.
    ''' </summary>
    Public WriteOnly Property IsGalriNex() As Boolean
        Set(ByVal value As Boolean)
            Try
                Dim sb As New StringBuilder(256)

                ' With False the current handle is reused, so a handle must already exist from
                ' FileName or an earlier True.
                If value = True Then mThisObj = GetControl(12)
                FLUserGetProfilePath(mThisObj, sb)
                mGalriNexIniFile = sb.ToString
            Catch ex As Exception
                HandleError(True, ex, "", "AppSettings.IsGalriNex")
            End Try
        End Set
    End Property
    Public Property UseRegistry() As Boolean
        Get
            Return mUseRegistry
        End Get
        Set(ByVal Value As Boolean)
            Try
                mUseRegistry = Value
                ' Setting UseRegistry also sets UseINI to the opposite value, so after either
                ' setter exactly one of them is True; FileName reads this flag to pick its handle.
                If mUseRegistry = True Then
                    mUseINI = False

                Else
                    mUseINI = True
                End If
            Catch ex As Exception
                HandleError(True, ex, "", "AppSettings.UseRegistry")
            End Try
        End Set
    End Property

    Public Property UseINI() As Boolean
        Get
            UseINI = mUseINI
        End Get
        Set(ByVal Value As Boolean)
            mUseINI = Value
            If mUseINI Then
                mUseRegistry = False
            Else
                mUseRegistry = True
            End If
        End Set
    End Property

    Public ReadOnly Property GalriNexIniFile() As String
        Get
            Return mGalriNexIniFile
        End Get
    End Property

    Public WriteOnly Property FileName() As String
        Set(ByVal Value As String)
            Try
                ' An empty name keeps the current handle and still sends the empty path to it; if
                ' no handle was set earlier, the call goes to IntPtr.Zero.
                If Value <> "" Then
                    ' The storage flag must already be set, because it decides between
                    ' GetControl(10) and GetControl(11) here.
                    If mUseRegistry Then
                        mThisObj = GetControl(10)
                    Else
                        mThisObj = GetControl(11)
                    End If
                End If

                FLUserSetProfilePath(mThisObj, Value)
            Catch ex As Exception
                HandleError(True, ex, "", "AppSettings.FileName")
            End Try
        End Set
    End Property

    Public WriteOnly Property Section() As String
        Set(ByVal Value As String)
            Try
                mFieldSection = Value
                ' The name is kept in mFieldSection and passed to the object behind mThisObj, so
                ' that handle must be set first.
                FLUserSetSectionName(mThisObj, mFieldSection)
            Catch ex As Exception
                HandleError(True, ex, "", "AppSettings.Section")
            End Try
        End Set
    End Property

    Public ReadOnly Property FLProfilePath() As String
        Get
            Dim path As String
            Dim sb As New StringBuilder(256)

            Dim Result As Long = FLUserGetProfilePath(mThisObj, sb)
            path = sb.ToString

            ' A trailing backslash is always added so callers can append a file name; for example
            ' C:\Data becomes C:\Data\, and an empty path becomes \.
            If path.EndsWith("\") = False Then path &= "\"
            Return path
        End Get
    End Property
    Public Function ReadString(ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        Try
            Dim rtn As New StringBuilder(mSize)
            ' The result is whatever text the native call writes into the mSize-character buffer,
            ' including the DefaultValue it was given.
            FLUserGetString(mThisObj, ValueName, DefaultValue, rtn, mSize)
            Return rtn.ToString
        Catch ex As Exception
            HandleError(True, ex, "", "AppSettings.ReadString")
            ' Failures are reported and return an empty string, not DefaultValue.
            Return ""
        End Try
    End Function
    Public Function ReadStringInSection(ByVal Section As String, ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        Try
            Dim rtn As New StringBuilder(mSize)
            FLUserGetStringInSection(mThisObj, Section, ValueName, DefaultValue, rtn, mSize)
            Return rtn.ToString
        Catch ex As Exception
            HandleError(True, ex, "", "AppSettings.ReadStringInSection")
            Return ""
        End Try
    End Function
    Public Function ReadInt(ByVal ValueName As String, Optional ByVal DefaultValue As Integer = 0) As Integer
        ' Unlike the string readers, the integer readers and all the writers have no Try block, so
        ' exceptions from the native call reach the caller.
        Return FLUserGetInt(mThisObj, ValueName, DefaultValue)
    End Function
    Public Function ReadIntInSection(ByVal Section As String, ByVal ValueName As String, Optional ByVal DefaultValue As Integer = 0) As Integer
        Return FLUserGetIntInSection(mThisObj, Section, ValueName, DefaultValue)
    End Function
    Public Sub WriteInt(ByVal ValueName As String, ByVal Value As Integer)
        ' Integers are stored as text; for example 42 is written as "42".
        FLUserWriteString(mThisObj, ValueName, Value.ToString)
    End Sub
    Public Sub WriteString(ByVal ValueName As String, ByVal Value As String)
        FLUserWriteString(mThisObj, ValueName, Value)
    End Sub
    Public Sub WriteStringToSection(ByVal Section As String, ByVal ValueName As String, ByVal Value As String)
        FLUserWriteStringToSection(mThisObj, Section, ValueName, Value)
    End Sub

    <DllImport("kernel32.dll")> Private Shared Function FreeLibrary(ByVal LibHandle As IntPtr) As Integer
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, EntryPoint:="LoadLibrary")> Private Shared Function LoadLibrary(ByVal FLLib As String) As IntPtr
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode)> Private Shared Function GetWindowsDirectory(ByVal WinPath As StringBuilder, ByVal Size As Integer) As Integer
    End Function

    <DllImport("fltools.dll")> Private Shared Function GetControl(ByVal Index As Integer) As IntPtr
    End Function

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserGetString(ByVal iset As IntPtr, ByVal szKeyName As String, ByVal szDefault As String, ByVal szReturnString As StringBuilder, ByVal nSize As Integer) As Integer
    End Function

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserGetStringInSection(ByVal iset As IntPtr, ByVal szSection As String, ByVal szKeyName As String, ByVal szDefault As String, ByVal szReturnString As StringBuilder, ByVal nSize As Integer) As Integer
    End Function

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserGetInt(ByVal iset As IntPtr, ByVal szKeyName As String, ByVal nDefault As Integer) As Integer
    End Function

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserGetIntInSection(ByVal iset As IntPtr, ByVal szSection As String, ByVal szKeyName As String, ByVal nDefault As Integer) As Integer
    End Function

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserWriteString(ByVal iset As IntPtr, ByVal szKeyName As String, ByVal szString As String) As Integer
    End Function

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserWriteStringToSection(ByVal iset As IntPtr, ByVal szSection As String, ByVal szKeyName As String, ByVal szString As String) As Integer
    End Function


    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserGetTotalIniEntries(ByVal iset As IntPtr, ByVal BuffStr As StringBuilder, ByVal Size As Integer) As Integer
    End Function

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserGetTotalIniEntriesInSection(ByVal iset As IntPtr, ByVal szSection As String, ByVal szBuffer As StringBuilder, ByVal Size As Integer) As Integer
    End Function


    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Sub FLUserSetSectionName(ByVal iset As IntPtr, ByVal szSectionName As String)
    End Sub

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserGetSectionName(ByVal iset As IntPtr, ByVal szSectionName As StringBuilder) As Integer
    End Function

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Sub FLUserSetProfilePath(ByVal iset As IntPtr, ByVal szProfilePath As String)
    End Sub

    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserGetProfilePath(ByVal iset As IntPtr, ByVal szProfilePath As StringBuilder) As Integer
    End Function

    <DllImport("fltools.dll")> Private Shared Function FLUserWriteSelfToFile(ByVal iset As IntPtr, ByVal hFileHandle As Integer) As Integer
    End Function
    <DllImport("fltools.dll", CharSet:=cSet)> Private Shared Function FLUserWriteSelfToFileByName(ByVal iset As IntPtr, ByVal FileName As String) As Integer
    End Function

    <DllImport("fltools.dll")> Private Shared Sub FLUserFree(ByVal iset As IntPtr)
    End Sub
    ''' <summary>
    ''' A plain key/value pair that GetTotalIniEntriesInSection builds from each two-child E
    ''' element; both properties can be changed afterwards.
    ''' </summary>
    Public Class INIEntry
        Dim mKeyName As String
        Dim mValue As String
        Sub New(ByVal keyname As String, ByVal Value As String)
            mKeyName = keyname
            mValue = Value
        End Sub

        Public Property KeyName() As String
            Get
                Return mKeyName
            End Get
            Set(ByVal Value As String)
                mKeyName = Value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return mValue
            End Get
            Set(ByVal Value As String)
                mValue = Value
            End Set
        End Property
    End Class
End Class
