' Reads and writes application settings through a native settings library, passing the pointer of
' the currently selected native object on every call. The constructor loads the library from the
' application folder unless told it is already loaded. IsGalriNex or FileName then choose the
' object through GetControl. FileName picks between two indexes by UseRegistry, so UseRegistry or
' UseINI must be set before FileName to matter. String reads fill fixed-size buffers, and section
' listings come back as XML that is parsed into INIEntry pairs. Most failures go to HandleError
' and yield an empty or False result.
Option Strict On
Option Explicit On


Imports System.Runtime.InteropServices

''' <summary>
''' Wraps a settings object owned by the native tools library. Every read and write goes through
''' mThisObj, which stays zero until IsGalriNex or FileName selects an object, so set one of those
''' first.
''' </summary>
Public Class AppSettings
    ''' <summary>
    ''' Every import that passes or fills a string uses this, so text crosses to the native side as
    ''' UTF-16.
    ''' </summary>
    Private Const cSet As System.Runtime.InteropServices.CharSet = CharSet.Unicode
    Const eSpell As Boolean = False

    ''' <summary>
    ''' The constructor loads this file explicitly from the application folder, so the DllImport
    ''' calls below bind to that already loaded module.
    ''' </summary>
    Const Tools_Dll As String = "fltools.dll"


    <DllImport("kernel32.dll", EntryPoint:="FreeLibrary")>
    Private Shared Function FreeLibrary(ByVal LibHandle As IntPtr) As Integer
    End Function
    <DllImport("kernel32.dll", EntryPoint:="LoadLibrary", CharSet:=cSet)>
    Private Shared Function LoadLibrary(ByVal FLLib As String) As IntPtr
    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetWindowsDirectory", CharSet:=cSet)>
    Private Shared Function GetWindowsDirectory(ByVal WinPath As System.Text.StringBuilder, ByVal Size As Integer) As Integer
    End Function


    ''' <summary>
    ''' The native call signals success with 1. Any other result is shown to the user as a
    ''' permission problem and returns False. Exceptions, such as a missing entry point, are routed
    ''' to HandleError.
    ''' </summary>
    Function WriteSettingsToFile(ByVal FileToCreate As String) As Boolean
        Try
            If FLUserWriteSelfToFileByName(mThisObj, FileToCreate) = 1 Then
                Return True
            Else
                MsgboxA("You do not have proper permission to write to this folder!", Nothing, MsgBoxStyle.OkOnly)
                Return False
            End If
        Catch ex As Exception
            Call HandleError(True, ex, "", "AppSettings.WriteSettingsToFile")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Works in two passes. The first call passes size 0 to learn how much buffer is needed, and
    ''' the second passes that size to get the data. The result is XML whose E elements each hold a
    ''' key child and a value child. An empty array comes back when the section has no entries, the
    ''' buffer is too short, or anything throws.
    ''' </summary>
    Function GetTotalIniEntriesInSection(ByVal Section As String) As INIEntry()
        Dim Entries As Integer
        ' Bounds of -1 make a zero-length array, so UBound starts at -1 and the first ReDim
        ' creates index 0.
        Dim Items(-1) As INIEntry
        Try
            Dim Buff As New Text.StringBuilder
            Entries = FLUserGetTotalIniEntriesInSection(mThisObj, Section, Buff, 0)
            If Entries > 0 Then
                ' The count from the first pass becomes both the buffer capacity and the size
                ' handed to the second call.
                Buff.EnsureCapacity(Entries)
                Entries = FLUserGetTotalIniEntriesInSection(mThisObj, Section, Buff, Entries)
                ' Skips parsing when the buffer is too short to hold an XML document, which would
                ' otherwise throw in LoadXml.
                If Buff.Length > 2 Then
                    Dim XDoc As New Xml.XmlDocument
                    XDoc.LoadXml(Buff.ToString)

                    ' Selects E elements that are direct children of an INI element anywhere in
                    ' the document.
                    Dim Nodes As Xml.XmlNodeList = XDoc.SelectNodes("//INI/E")
                    Dim N As Xml.XmlNode
                    For Each N In Nodes
                        ' Elements without exactly two children are skipped silently rather than
                        ' producing a partial entry.
                        If N.ChildNodes.Count = 2 Then
                            ' The array grows by one per accepted node. For example, three valid
                            ' nodes move UBound from -1 to 0, 1, then 2, giving three entries.
                            ReDim Preserve Items(UBound(Items) + 1)
                            Items(UBound(Items)) = New INIEntry(N.ChildNodes(0).InnerText, N.ChildNodes(1).InnerText)
                        End If
                    Next N

                End If
            End If
            Return Items
        Catch ex As Exception
            Call HandleError(True, ex, "", "AppSettings.GetTotalIniEntriesInSection")
            Return Items
        End Try
    End Function

    <DllImport(Tools_Dll, EntryPoint:="FLUserGetString", CharSet:=cSet)>
    Private Shared Function FLUserGetString(ByVal iset As System.IntPtr, ByVal szKeyName As String, ByVal szDefault As String, ByVal szReturnString As System.Text.StringBuilder, ByVal nSize As Integer) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserGetStringInSection", CharSet:=cSet)>
    Private Shared Function FLUserGetStringInSection(ByVal iset As System.IntPtr, ByVal szSection As String, ByVal szKeyName As String, ByVal szDefault As String, ByVal szReturnString As System.Text.StringBuilder, ByVal nSize As Integer) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserGetInt", CharSet:=cSet)>
    Private Shared Function FLUserGetInt(ByVal iset As IntPtr, ByVal szKeyName As String, ByVal nDefault As Integer) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserGetIntInSection", CharSet:=cSet)>
    Private Shared Function FLUserGetIntInSection(ByVal iset As IntPtr, ByVal szSection As String, ByVal szKeyName As String, ByVal nDefault As Integer) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserWriteString", CharSet:=cSet)>
    Private Shared Function FLUserWriteString(ByVal iset As System.IntPtr, ByVal szKeyName As String, ByVal szString As String) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserWriteStringToSection", CharSet:=cSet)>
    Private Shared Function FLUserWriteStringToSection(ByVal iset As System.IntPtr, ByVal szSection As String, ByVal szKeyName As String, ByVal szString As String) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserGetTotalIniEntries", CharSet:=cSet)>
    Private Shared Function FLUserGetTotalIniEntries(ByVal iset As System.IntPtr, ByVal BuffStr As System.Text.StringBuilder, ByVal Size As Integer) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserGetTotalIniEntriesInSection", CharSet:=cSet)>
    Private Shared Function FLUserGetTotalIniEntriesInSection(ByVal iset As System.IntPtr, ByVal szSection As String, ByVal szBuffer As System.Text.StringBuilder, ByVal Size As Integer) As Integer
    End Function


    <DllImport(Tools_Dll, EntryPoint:="FLUserSetSectionName", CharSet:=cSet)>
    Private Shared Sub FLUserSetSectionName(ByVal iset As System.IntPtr, ByVal szSectionName As String)
    End Sub
    <DllImport(Tools_Dll, EntryPoint:="FLUserGetSectionName", CharSet:=cSet)>
    Private Shared Function FLUserGetSectionName(ByVal iset As System.IntPtr, ByVal szSectionName As System.Text.StringBuilder) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserSetProfilePath", CharSet:=cSet)>
    Private Shared Sub FLUserSetProfilePath(ByVal iset As System.IntPtr, ByVal szProfilePath As String)
    End Sub
    <DllImport(Tools_Dll, EntryPoint:="FLUserGetProfilePath", CharSet:=cSet)>
    Private Shared Function FLUserGetProfilePath(ByVal iset As System.IntPtr, ByVal szProfilePath As System.Text.StringBuilder) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserWriteSelfToFile")>
    Private Shared Function FLUserWriteSelfToFile(ByVal iset As System.IntPtr, ByVal hFileHandle As Int32) As Integer
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserWriteSelfToFileByName", CharSet:=cSet)>
    Private Shared Function FLUserWriteSelfToFileByName(ByVal iset As System.IntPtr, ByVal FileName As String) As Integer
    End Function


    <DllImport(Tools_Dll, EntryPoint:="GetControl")>
    Private Shared Function GetControl(ByVal Index As Integer) As IntPtr
    End Function
    <DllImport(Tools_Dll, EntryPoint:="FLUserFree")>
    Private Shared Sub FLUserFree(ByVal iset As System.IntPtr)
    End Sub


    ''' <summary>
    ''' This is both the capacity of the read buffers and the size the native string reads are told
    ''' they may fill.
    ''' </summary>
    Private mSize As Integer = 256

    ''' <summary>
    ''' Stays empty until IsGalriNex is assigned.
    ''' </summary>
    Private mGalriNexIniFile As String = ""

    Private mFieldSection As String
    ''' <summary>
    ''' Holds the module handle from LoadLibrary. It stays zero when the constructor is told the
    ''' library is already loaded.
    ''' </summary>
    Private mFLToolsHandle As System.IntPtr
    Private mThisObj As System.IntPtr
    ''' <summary>
    ''' mUseRegistry and mUseINI are kept opposite by both setters, but both start False until one
    ''' of them is assigned.
    ''' </summary>
    Private mUseRegistry As Boolean
    Private mUseINI As Boolean

    Private mGalriNexPath As String
    Private mGalriNexUsesReg As Boolean

    ''' <summary>
    ''' Pass True when another part of the program has already loaded the library. Otherwise it is
    ''' loaded from gVars.AppPath.
    ''' </summary>
    Sub New(Optional ByVal FLToolsIsLoaded As Boolean = False)
        Try
            'Sets the Link to the DLL 'FLTools.DLL' 
            If FLToolsIsLoaded = False Then
                mFLToolsHandle = LoadLibrary(gVars.AppPath & "\" & Tools_Dll)
                ' A failed load shows a message and then End stops the whole process at once, so
                ' no caller ever sees a half-built instance.
                If mFLToolsHandle = IntPtr.Zero Then
                    MsgboxA("Cannot load FLTOOLS!", Nothing, MsgBoxStyle.OkOnly)
                    End
                End If
            End If
        Catch ex As Exception
            Call HandleError(True, ex, "", "AppSettings.FLToolsIsLoaded")
        End Try
    End Sub

    ''' <summary>
    ''' True selects native control 12. False keeps the current object. Either way, GalriNexIniFile
    ''' is refreshed from that object's profile path.
    ''' </summary>
    WriteOnly Property IsGalriNex() As Boolean
        Set(ByVal value As Boolean)
            ' The 256-character buffer is passed without a size argument, so the native side
            ' decides how much it writes.
            Try
                Dim temp As New System.Text.StringBuilder(256)
                If value = True Then
                    ' Replaces whatever object FileName may have selected with the one returned
                    ' for index 12.
                    mThisObj = GetControl(12)
                End If
                FLUserGetProfilePath(mThisObj, temp)
                mGalriNexIniFile = temp.ToString
            Catch ex As Exception
                Call HandleError(True, ex, "", "AppSettings.IsGalriNex")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Setting this flips UseINI to the opposite value. It only affects the next FileName
    ''' assignment and leaves an already selected object in place.
    ''' </summary>
    Property UseRegistry() As Boolean
        Get
            Return mUseRegistry
        End Get
        Set(ByVal Value As Boolean)
            Try
                mUseRegistry = Value

                If mUseRegistry = True Then
                    mUseINI = False
                Else
                    mUseINI = True
                End If

            Catch ex As Exception
                Call HandleError(True, ex, "", "AppSettings.UseRegistry")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Mirrors UseRegistry: True means INI, and any other value switches mUseRegistry on.
    ''' </summary>
    Property UseINI() As Boolean
        Get
            Return mUseINI
        End Get
        Set(ByVal Value As Boolean)
            mUseINI = Value
            Select Case Value

                Case True 'Use INI
                    mUseRegistry = False

                Case Else 'Use Registry
                    mUseRegistry = True
            End Select

        End Set
    End Property

    Public ReadOnly Property GalriNexIniFile() As String
        Get
            Return mGalriNexIniFile
        End Get
    End Property

    ''' <summary>
    ''' A non-empty value selects index 10 when mUseRegistry is True and index 11 otherwise, then
    ''' sets that object's profile path. For example, after UseINI = True, FileName = "app.ini"
    ''' selects index 11. An empty value keeps the current object and sets its profile path to "".
    ''' </summary>
    WriteOnly Property FileName() As String
        Set(ByVal Value As String)
            Try
                If Value <> "" Then
                    If mUseRegistry = True Then
                        mThisObj = GetControl(10)
                    Else
                        mThisObj = GetControl(11)
                    End If
                End If

                FLUserSetProfilePath(mThisObj, Value)
            Catch ex As Exception
                Call HandleError(True, ex, "", "AppSettings.FileName")
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Appends a backslash when the returned directory lacks one, so callers can concatenate file
    ''' names directly. Exceptions return "" without going through HandleError.
    ''' </summary>
    ReadOnly Property WinPath() As String
        Get
            Try
                Dim WinBuff As New System.Text.StringBuilder(256)
                GetWindowsDirectory(WinBuff, WinBuff.Capacity)
                Dim WinDir As String = WinBuff.ToString
                If Right(WinDir, 1) <> "\" Then WinDir &= "\"
                Return WinDir
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Sets the default section on the current native object, so assign it after IsGalriNex or
    ''' FileName, or it targets a zero pointer.
    ''' </summary>
    WriteOnly Property Section() As String
        Set(ByVal Value As String)
            Try
                mFieldSection = Value
                FLUserSetSectionName(mThisObj, mFieldSection)
            Catch ex As Exception
                Call HandleError(True, ex, "", "AppSettings.Section")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The default is handed to the native call, and the result is whatever it wrote into the mSize
    ''' buffer. Exceptions return "" rather than the default.
    ''' </summary>
    Public Function ReadString(ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        'Reads std strings
        Try
            Dim RetString As New System.Text.StringBuilder(mSize)

            FLUserGetString(mThisObj, ValueName, DefaultValue, RetString, mSize)
            Return RetString.ToString

        Catch ex As Exception
            Call HandleError(True, ex, "", "AppSettings.ReadString")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Names the section on each call instead of relying on the Section property.
    ''' </summary>
    Public Function ReadStringInSection(ByVal Section As String, ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        'Reads std strings
        Try
            Dim RetString As New System.Text.StringBuilder(mSize)

            FLUserGetStringInSection(mThisObj, Section, ValueName, DefaultValue, RetString, mSize)
            Return RetString.ToString

        Catch ex As Exception
            Call HandleError(True, ex, "", "AppSettings.ReadStringInSection")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' There is no Try here, so native or marshalling exceptions propagate to the caller, unlike in
    ''' the string reads.
    ''' </summary>
    Public Function ReadInt(ByVal ValueName As String, Optional ByVal DefaultValue As Integer = 0) As Integer
        ReadInt = FLUserGetInt(mThisObj, ValueName, DefaultValue)
    End Function

    Public Function ReadIntInSection(ByVal Section As String, ByVal ValueName As String, Optional ByVal DefaultValue As Integer = 0) As Integer
        ' Like ReadInt, this has no error handling and returns the native result directly.
        ReadIntInSection = FLUserGetIntInSection(mThisObj, Section, ValueName, DefaultValue)

    End Function

    ''' <summary>
    ''' Stored as text through the string writer. For example, 42 is written as "42" and read back
    ''' by ReadInt.
    ''' </summary>
    Public Sub WriteInt(ByVal ValueName As String, ByVal Value As Integer)
        Call FLUserWriteString(mThisObj, ValueName, Value.ToString)
    End Sub

    Public Sub WriteString(ByVal ValueName As String, ByVal Value As String)
        ' The native result is discarded, so a failed write goes unreported.
        FLUserWriteString(mThisObj, ValueName, Value)
    End Sub

    ''' <summary>
    ''' Writes to the named section without changing the section set through the Section property.
    ''' </summary>
    Public Sub WriteStringToSection(ByVal Section As String, ByVal ValueName As String, ByVal Value As String)
        FLUserWriteStringToSection(mThisObj, Section, ValueName, Value)
    End Sub

    ''' <summary>
    ''' Key/value pair built by GetTotalIniEntriesInSection. The first XML child becomes the key and
    ''' the second becomes the value.
    ''' </summary>
    Public Class INIEntry
        Private mKeyName As String
        Private mValue As String

        Public Sub New(ByVal keyname As String, ByVal Value As String)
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
