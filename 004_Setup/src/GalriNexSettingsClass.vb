' Finds the installation folder of a requested version through current-user registry values. It
' then reads that folder's galrinex.ini to learn whether user settings live in the registry or in
' an FLUser.ini file, and in which folder, and keeps the key or file path it finds. The
' constructor runs this lookup once and records the result in SettingsFound. ReadString and
' WriteString then use whichever store was chosen and rely on the key or file found there.
Option Compare Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' Finds one installed version's user settings, then reads and writes them in the registry key
''' or INI file that its galrinex.ini points to.
''' </summary>
Public Class GalriNexSettingsClass
    Dim mUseRegistry As Boolean
    Dim mRegKey As RegistryKey
    Dim mIniFile As String
    Dim mSection As String
    Dim mSettingsFound As Boolean

    Public Sub New(ByVal WhichGalriNexVersion As Integer)
        ' A version of zero or less skips the lookup and reports that no settings were found.
        If WhichGalriNexVersion > 0 Then
            mSettingsFound = FindGalriNex(WhichGalriNexVersion)
        Else
            mSettingsFound = False
        End If
    End Sub

    Public ReadOnly Property SettingsFound() As Boolean
        Get
            Return mSettingsFound
        End Get
    End Property

    Private Function FindGalriNex(ByVal WhichVersion As Integer) As Boolean
        Dim galrinexpath As String = ""

        Dim currentUser As RegistryKey = Registry.CurrentUser
        Dim regKey As RegistryKey = currentUser.OpenSubKey("SOFTWARE\Dordevel Software\GalriNex")

        If Not (regKey Is Nothing) Then
            ' CurVer names the current version and Val reads its leading number, so "15" and
            ' "15.0" both match version 15.
            Dim curVer As String = regKey.GetValue("CurVer")

            If Not (curVer Is Nothing) Then
                If Val(curVer) = WhichVersion Then
                    galrinexpath = regKey.GetValue("Path")

                    If galrinexpath Is Nothing Then
                        galrinexpath = ""
                    End If
                End If
            End If
            regKey.Close()
        End If

        ' When the shared key gives no path, only versions 14 and 15 try a key named after the
        ' version; any other version returns False here.
        If galrinexpath = "" Then
            Select Case WhichVersion
                Case 14, 15

                    regKey = currentUser.OpenSubKey("SOFTWARE\Dordevel Software\GalriNex" & WhichVersion.ToString)
                    If Not (regKey Is Nothing) Then
                        ' GetValue returns Nothing when Path is absent, and Nothing compares equal
                        ' to "" in Visual Basic, so the next check still returns False.
                        galrinexpath = regKey.GetValue("Path")
                        regKey.Close()
                    End If
                Case Else
                    Return False
            End Select
        End If

        If galrinexpath = "" Then
            Return False
        End If

        ' Adds a trailing backslash so galrinex.ini can be appended; for example C:\Prog becomes
        ' C:\Prog\.
        If galrinexpath.EndsWith("\") = False Then galrinexpath &= "\"

        If File.Exists(galrinexpath & "galrinex.ini") = False Then
            Return False
        End If

        ' UseRegistry defaults to 1 when missing, so registry storage is chosen unless the INI
        ' sets another value; any other value leaves mUseRegistry at False.
        If GetPrivateProfileInt("GALRINEX", "UseRegistry", 1, galrinexpath & "galrinex.ini") = 1 Then mUseRegistry = True
        Dim rtn As New StringBuilder(256)
        ' IniLocation defaults to CSIDL_APPDATA, and Option Compare Text makes the comparisons
        ' below ignore case.
        GetPrivateProfileString("GALRINEX", "IniLocation", "CSIDL_APPDATA", rtn, 256, galrinexpath & "galrinex.ini")
        Dim IniLoc As String = rtn.ToString

        If IniLoc = "CSIDL_APPDATA" Then
            If mUseRegistry Then
                ' The current-user key is opened writable so WriteString can store values in it.
                mRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Dordevel Software\GalriNex" & WhichVersion.ToString, True)
            Else
                mIniFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Dordevel Software\GalriNex V" & WhichVersion.ToString & "\FLUser.ini"
            End If
        ElseIf IniLoc = "CSIDL_COMMON_APPDATA" Then
            If mUseRegistry Then
                ' The local-machine key is opened read-only, unlike the two current-user keys.
                mRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Dordevel Software\GalriNex" & WhichVersion.ToString)
            Else
                mIniFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Dordevel Software\GalriNex V" & WhichVersion.ToString & "\FLUser.ini"

            End If
        ElseIf IniLoc = "CSIDL_LOCAL_APPDATA" Then
            If mUseRegistry Then
                mRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Dordevel Software\GalriNex" & WhichVersion.ToString, True)
            Else
                mIniFile = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Dordevel Software\GalriNex V" & WhichVersion.ToString & "\FLUser.ini"
            End If
        End If

        ' An IniLocation that matches none of the three names leaves both targets unset, so the
        ' method returns False.
        If mUseRegistry Then
            If Not mRegKey Is Nothing Then
                Return True
            End If
        Else
            ' mIniFile is Nothing when unset, and Nothing also compares equal to "".
            If mIniFile <> "" Then
                If File.Exists(mIniFile) Then
                    ' The section is GALRINEX followed by the version, for example GALRINEX15.
                    ' It is set only once the INI file is confirmed to exist.
                    mSection = "GALRINEX" & WhichVersion.ToString
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Public Function ReadString(ByVal TagName As String) As String

        Try
            If mUseRegistry Then
                ' Registry values come back as objects and ToString turns them into text, so a
                ' numeric value comes back as its digits.
                If mRegKey.GetValue(TagName) Is Nothing Then
                    Return ""
                Else
                    Return mRegKey.GetValue(TagName).ToString
                End If
            Else
                Dim TempString As New StringBuilder(256)
                ' The API returns the number of characters copied. A return of 0 means the key is
                ' missing or empty, and values longer than the 256-character buffer are cut short.
                If GetPrivateProfileString(mSection, TagName, "", TempString, 256, mIniFile) > 0 Then
                    Return TempString.ToString
                Else
                    Return ""
                End If
            End If
        Catch ex As Exception
            ' Errors are logged with the tag name in brackets and return an empty string.
            HandleError(True, Nothing, "[" & TagName & "] " & ex.ToString, "")
            Return ""
        End Try
    End Function

    Public Sub WriteString(ByVal TagName As String, ByVal Value As String)
        DebugOutput("GalriNexSettingsClass: mUsingRegistry = " & mUseRegistry)
        If mUseRegistry Then
            ' Registry values are always stored as strings; unlike ReadString, this method has no
            ' error handling, so failures reach the caller.
            mRegKey.SetValue(TagName, Value)
            DebugOutput("GalriNexSettingsClass: WriteString - " & TagName & "=" & Value)
        Else
            ' The INI API creates the section and key when they do not exist yet.
            WritePrivateProfileString(mSection, TagName, Value, mIniFile)
        End If
    End Sub

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode)> Private Shared Function GetPrivateProfileString(ByVal fieldsection As String, ByVal inifield As String, ByVal DefaultStr As String, ByVal Answer As StringBuilder, ByVal Size As Integer, ByVal UserIni As String) As Integer
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode)> Private Shared Function GetPrivateProfileInt(ByVal fieldsection As String, ByVal inifield As String, ByVal DefaultNo As Integer, ByVal FLUserIni As String) As Integer
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode)> Private Shared Function WritePrivateProfileString(ByVal fieldsection As String, ByVal inifield As String, ByVal FLPath As String, ByVal FLUserIni As String) As Integer
    End Function

End Class
