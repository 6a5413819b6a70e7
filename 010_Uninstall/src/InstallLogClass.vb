' Stores install data as name/value strings, either in a registry uninstall key or in the SETTINGS
' section of an INI file, and later reads or removes it. Setting UninstallKey opens that key and
' selects registry mode, while setting FileName always clears registry mode and, when non-empty,
' points the INI reader at that file. ReadString, WriteString and RemoveLogInfo then branch on
' that mode flag, so one of the two properties must be set before they are called.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.IO

Public Class InstallLogClass


    Private mUninstallKey As String  ' to open key HKLM\Software\Microsoft\Windows\CurrentVersion\Uninstall\UninstallKey
    Private mHaveInitialized As Boolean
    Private mUsingRegistry As Boolean
    Private mRegistryPath As String

    Private mLogObj As LogObject      ' using an ini file
    Private mLogRegDir As String      ' using registry
    Private mLogFile As String        ' used if we switch to file

    Private mRegObj As RegistryObject  ' if reg based


    <DllImport("kernel32.dll", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Ansi)> _
     Private Shared Function GetPrivateProfileString(ByVal fieldsection As String, _
     ByVal inifield As String, ByVal DefaultStr As String, _
     ByVal Answer As System.Text.StringBuilder, _
     ByVal Size As Integer, ByVal UserIni As String _
     ) As Integer
    End Function

    <DllImport("kernel32.dll", EntryPoint:="WritePrivateProfileString", CharSet:=CharSet.Ansi)> _
     Private Shared Function WritePrivateProfileString(ByVal fieldsection As String, _
     ByVal inifield As String, ByVal Value As String, ByVal FLUserIni As String _
     ) As Integer

    End Function


    ' Used when setting up installation log file/structure
    Public WriteOnly Property UninstallKey() As String
        Set(ByVal NewVal As String)
            DebugOutput("in UninstallKey")
            mUninstallKey = NewVal
            If mUninstallKey <> "" Then
                mRegistryPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & mUninstallKey
                DebugOutput("in UninstallKey, mRegistryPath = " & mRegistryPath)

                ' create the new object, will be the CurrentUser or the LocalMachine
                mRegObj = New RegistryObject(mRegistryPath)
                ' A constructor never yields Nothing, so any non-empty key selects registry mode
                ' even if neither hive held the key; RegistryObject then reads "" and drops
                ' writes.
                If Not (mRegObj Is Nothing) Then
                    mUsingRegistry = True
                End If
            End If
        End Set
    End Property

    Public WriteOnly Property FileName() As String
        Set(ByVal NewVal As String)
            ' Registry mode is cleared even for an empty name, which leaves mLogObj and mLogFile
            ' as they were, possibly Nothing.
            mUsingRegistry = False
            DebugOutput("Setting filename: " & NewVal)
            If NewVal <> "" Then
                DebugOutput("Setting mLogObj")
                ' Every INI entry goes to the fixed SETTINGS section of the file.
                mLogObj = New LogObject(NewVal, "SETTINGS")
                mLogFile = NewVal
            End If
        End Set
    End Property


    Public Sub RemoveLogInfo()
        ' In registry mode the subkey is deleted from whichever hive RegistryObject actually
        ' opened it under; otherwise the whole INI file named by FileName is removed.
        If mUsingRegistry Then
            ' delete the registry entry, under the root it was opened from
            mRegObj.Root.DeleteSubKey(mRegistryPath)
        Else
            ' delete the log file
            File.Delete(mLogFile)
        End If
    End Sub

    Public Function ReadString(ByVal TagName As String) As String
        If mUsingRegistry Then
            Return mRegObj.GetValue(TagName)
        Else
            Return mLogObj.ReadString(TagName)
        End If

    End Function

    Public Sub WriteString(ByVal TagName As String, ByVal Value As String)

        DebugOutput("mUsingRegistry: " + CStr(mUsingRegistry))
        If mUsingRegistry Then
            mRegObj.SetValue(TagName, Value)
            DebugOutput("SaveStringValue: " & TagName & "=" & Value)
        Else
            mLogObj.WriteString(TagName, Value)
        End If

    End Sub


    ' Nested class for working with INI-file based log
    Private Class LogObject

        ' data
        Private mSection As String
        Private mFileName As String


        ' construction, just save file path and section name
        Sub New(ByVal FilePath As String, ByVal Section As String)
            mSection = Section
            mFileName = FilePath
        End Sub


        Public Function ReadString(ByVal ValueName As String) As String
            Dim ANSWER As System.Text.StringBuilder = New System.Text.StringBuilder(256)
            ' The API copies at most 255 characters plus a terminator into the 256-character
            ' buffer and returns the count copied, so longer values come back truncated.
            Dim cc As Integer = GetPrivateProfileString(mSection, ValueName, "", ANSWER, 256, mFileName)

            ' A zero count covers both a missing entry and an empty value, and both are returned
            ' as "".
            If cc > 0 Then
                Return ANSWER.ToString
            End If
            Return ""
        End Function

        Public Sub WriteString(ByVal ValueName As String, ByVal Value As String)
            ' The API's result is not checked, so a failed write goes unnoticed here.
            WritePrivateProfileString(mSection, ValueName, Value, mFileName)
        End Sub

    End Class  ' LogObject

    Private Class RegistryObject

        Private mKey As RegistryKey
        Public Root As RegistryKey = Registry.LocalMachine

        Sub New(ByVal KeyPath As String)

            DebugOutput("in new RegistryObject")

            ' The key is first opened writable under LocalMachine, in which case Root keeps its
            ' LocalMachine default.
            mKey = Registry.LocalMachine.OpenSubKey(KeyPath, True)
            If mKey Is Nothing Then
                ' Root is switched before the second attempt so that RemoveLogInfo later deletes
                ' from CurrentUser; if this also fails, Root stays CurrentUser with mKey left
                ' Nothing.
                Root = Registry.CurrentUser
                mKey = Root.OpenSubKey(KeyPath, True)
                If mKey Is Nothing Then
                    ' couldn't open it
                    DebugOutput("RegistryObject could not open key")
                End If
            End If

        End Sub


        Public Function GetValue(ByVal ValueName As String) As String
            ' Without an open key every read returns "" rather than failing.
            If Not (mKey Is Nothing) Then
                Return CStr(mKey.GetValue(ValueName))
            End If
            Return ""
        End Function

        Public Sub SetValue(ByVal ValueName As String, ByVal Value As String)
            ' Without an open key the write is skipped silently.
            If Not (mKey Is Nothing) Then
                mKey.SetValue(ValueName, Value)
            End If
        End Sub

    End Class  ' RegistryOBject


End Class
