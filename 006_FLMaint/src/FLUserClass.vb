' Keeps per-user settings for one numbered version either in a writable registry key under the
' current user or in a versioned FLUser.ini file. The constructor picks the store once, from
' galrinex.ini in the executable's folder, and every later read and write branches on that choice.
' The integer methods only convert to and from text and pass through the string methods, so both
' stores hold every value as text.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Class FLUserClass
    Private Declare Function GetWindowsDirectory Lib "kernel32.dll" Alias _
                            "GetWindowsDirectoryA" _
                            (ByVal WinPath As String, ByVal Size As Int32) _
                            As Int32

    ''' <summary>
    ''' The Answer string is passed as a preallocated buffer that the call fills; the return value
    ''' is the number of characters copied, not counting the terminating null.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" _
                             Alias "GetPrivateProfileStringA" _
                             (ByVal FieldSection As String, _
                             ByVal IniField As String, _
                             ByVal DefaultStr As String, _
                             ByVal Answer As String, _
                             ByVal Size As Int32, _
                             ByVal UserINI As String) As Int32

    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" _
                             Alias "WritePrivateProfileStringA" _
                             (ByVal FieldSection As String, _
                             ByVal IniField As String, _
                             ByVal Value As String, _
                             ByVal UserINI As String) As Int32

    Private Declare Function GetPrivateProfileInt Lib "kernel32.dll" _
                             Alias "GetPrivateProfileIntA" _
                             (ByVal FieldSection As String, _
                             ByVal IniField As String, _
                             ByVal DefaultInt As Int32, _
                             ByVal FLUserINI As String) As Int32

    ''' <summary>
    ''' Buffer length for every profile read, so a longer INI value comes back cut to fit the
    ''' buffer.
    ''' </summary>
    Private mSize As Integer = 256
    Private mIniFile As String
    Private mFieldSection As String
    Private mUseRegistry As Boolean
    Private mFLKey As RegistryKey

    Public Sub New(ByVal GalriNexVersion As Integer)
        Dim TempPath As String
        Dim IniLocationBuffer As String
        Dim IniLocation As String = Nothing
        Dim UserRoot As RegistryKey = Registry.CurrentUser

        ' first determine if we will use windows registry or the galrinex.ini file for local storage
        ' -----------------------------------------------------------------------------------------

        TempPath = Path.GetDirectoryName(Application.ExecutablePath)
        Dim INIFile As String = TempPath & "\galrinex.ini"

        ' The buffer is prefilled with nulls so that InStr can find where the copied text ends.
        IniLocationBuffer = New String(ControlChars.NullChar, mSize)
        GetPrivateProfileString("GALRINEX", "IniLocation", "CSIDL_APPDATA", IniLocationBuffer, mSize, INIFile)

        ' Keeps only the text before the first null; for the default "CSIDL_APPDATA" the result is
        ' the 13 characters of that name.
        IniLocation = Left(IniLocationBuffer, InStr(IniLocationBuffer, ControlChars.NullChar) - 1)

        ' The chosen folder is used only to build the INI path below; any unrecognised name falls
        ' back to roaming application data, like the default.
        Select Case IniLocation
            Case "CSIDL_LOCAL_APPDATA"
                TempPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)
            Case "CSIDL_COMMON_APPDATA"
                TempPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
            Case "CSIDL_APPDATA"
                TempPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            Case Else
                TempPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
        End Select

        ' UseRegistry defaults to 1, so the registry is used whenever galrinex.ini or that entry
        ' is missing.
        If GetPrivateProfileInt("GALRINEX", "UseRegistry", 1, INIFile) = 1 Then
            mUseRegistry = True
            ' The version number is appended directly to the key name, so version 15 opens
            ' "...\galrinex15"; the key is opened writable and created if absent.
            mFLKey = UserRoot.OpenSubKey("Software\dordevel software\galrinex" & GalriNexVersion.ToString, True) ' create or open established key
            If mFLKey Is Nothing Then
                mFLKey = UserRoot.CreateSubKey("Software\dordevel software\galrinex" & GalriNexVersion.ToString)
            End If
        Else
            mUseRegistry = False
            ' The section name also carries the version, e.g. "GALRINEX15".
            mFieldSection = "GALRINEX" & GalriNexVersion.ToString
            ' The settings file is FLUser.ini in the versioned folder, e.g. "...\galrinex v15\FLUser.ini".
            mIniFile = TempPath & "\dordevel software\galrinex v" & GalriNexVersion.ToString & "\FLUser.ini"
        End If
    End Sub

    Public Function ReadStrValue(ByVal ValueName As String, Optional ByVal DefaultValue As String = "") As String
        Dim ReturnedValue As String
        Dim Answer As String

        If mUseRegistry Then
            If mFLKey Is Nothing Then
                ReadStrValue = DefaultValue
            Else
                ' In VB, an empty string compares equal to Nothing, so an empty stored value also
                ' yields DefaultValue.
                Answer = mFLKey.GetValue(ValueName, DefaultValue)
                If Answer = Nothing Then
                    ReadStrValue = DefaultValue
                Else
                    ReadStrValue = Answer
                End If
            End If
        Else
            ReturnedValue = New String(ControlChars.NullChar, mSize)
            ' If the file path, the section or the value name is empty, DefaultValue is returned
            ' without calling the API.
            If mIniFile <> "" And mFieldSection <> "" And ValueName <> "" Then
                ' A count of zero, whether from an empty entry or an empty default, falls back to
                ' DefaultValue.
                If GetPrivateProfileString(mFieldSection, ValueName, DefaultValue, ReturnedValue, mSize, mIniFile) > 0 Then  ' ini read
                    ReadStrValue = Left(ReturnedValue, InStr(ReturnedValue, ControlChars.NullChar) - 1)
                Else
                    ReadStrValue = DefaultValue
                End If
            Else
                ReadStrValue = DefaultValue
            End If
        End If
    End Function

    Public Function ReadIntValue(ByVal ValueName As String, Optional ByVal DefaultValue As Integer = 0) As Integer
        ' Val reads only the leading numeric text, so a stored "7abc" gives 7 and "abc" gives 0.
        Return Val(ReadStrValue(ValueName, DefaultValue.ToString))
    End Function

    Public Sub WriteIntValue(ByVal ValueName As String, ByVal Value As Integer)
        WriteStrValue(ValueName, Value.ToString)
    End Sub

    Public Sub WriteStrValue(ByVal ValueName As String, ByVal Value As String)

        If mUseRegistry Then
            If mFLKey Is Nothing Then
                Exit Sub
            End If
            ' The registry value is written as a string, which ReadStrValue then reads back
            ' directly.
            mFLKey.SetValue(ValueName, Value)
        Else
            ' Makes sure the versioned folder exists before the profile API writes the file.
            Directory.CreateDirectory(Path.GetDirectoryName(mIniFile))
            WritePrivateProfileString(mFieldSection, ValueName, Value, mIniFile)
        End If
    End Sub
End Class
