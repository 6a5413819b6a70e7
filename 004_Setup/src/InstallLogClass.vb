' Keeps install log entries as named strings, either as values under a Windows uninstall registry
' key or in the "SETTINGS" section of a settings file. Setting FileName always switches to file
' mode. Setting UninstallKey switches to registry mode only when the key opens. ReadString,
' WriteString and RemoveLogInfo then go to whichever store is active.
Option Compare Text
Imports Microsoft.Win32
Imports System.IO
Public Class InstallLogClass

    Private mUninstallKey As String
    Public WriteOnly Property UninstallKey() As String
        Set(ByVal Value As String)
            mUninstallKey = Value
            If mUninstallKey <> "" Then
                ' Closes the key opened by an earlier assignment so that reassigning does not
                ' leave its handle open.
                If mRegObj IsNot Nothing Then
                    mRegObj.Close()
                    mRegObj = Nothing
                End If
                mRegistryPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & mUninstallKey
                mRootKey = Registry.LocalMachine
                Try
                    ' The key is opened writable; a missing key returns Nothing, so CurrentUser is
                    ' tried next.
                    mRegObj = mRootKey.OpenSubKey(mRegistryPath, True)
                    If mRegObj Is Nothing Then
                        mRootKey = Registry.CurrentUser
                        mRegObj = mRootKey.OpenSubKey(mRegistryPath, True)
                    End If
                    DebugOutput("InstallLogClass: using LocalMachine")
                Catch e As Exception
                    mRootKey = Registry.CurrentUser
                    mRegObj = mRootKey.OpenSubKey(mRegistryPath, True)
                    DebugOutput("InstallLogClass: using CurrentUser")
                End Try
                ' If neither hive holds the key, the current mode is left unchanged.
                If mRegObj Is Nothing Then
                    DebugOutput("InstallLogClass: mRegObj Is Nothing")
                Else
                    DebugOutput("InstallLogClass: using Registry")
                    mUsingRegistry = True
                End If
            End If
        End Set
    End Property

    Private mHaveInitialized As Boolean
    Private mUsingRegistry As Boolean
    Private mRegistryPath As String
    Private mLogObj As AppSettings
    Private mLogRegDir As String
    Private mLogFile As String
    Private mRegObj, mRootKey As RegistryKey

    Public WriteOnly Property FileName() As String
        Set(ByVal Value As String)
            mUsingRegistry = False
            DebugOutput("Setting filename: " & Value)
            If Value <> "" Then
                DebugOutput("InstallLogClass: Setting mLogObj")
                mLogObj = New AppSettings(True)
                DebugOutput("InstallLogClass: Setting mLogObj.Filename")
                mLogObj.FileName = Value
                DebugOutput("InstallLogClass: Setting mLogObj.Section")
                mLogObj.Section = "SETTINGS"
                mLogFile = Value
            End If
        End Set
    End Property

    Public Sub RemoveLogInfo()
        If mUsingRegistry Then
            ' Deletes the uninstall key itself rather than single values; DeleteSubKey throws if
            ' the key has subkeys.
            mRootKey.DeleteSubKey(mRegistryPath)
        Else
            File.Delete(mLogFile)
        End If
    End Sub

    Public Function ReadString(ByVal TagName As String) As String
        If mUsingRegistry Then
            ' A missing value comes back as Nothing here, while the file branch returns "".
            Return CType(mRegObj.GetValue(TagName), String)
        Else
            Return mLogObj.ReadString(TagName, "")
        End If
    End Function

    Public Sub WriteString(ByVal TagName As String, ByVal Value As String)
        DebugOutput("InstallLogClass: mUsingRegistry = " & mUsingRegistry)
        If mUsingRegistry Then
            DebugOutput("InstallLogClass: SaveStringValue = " & TagName & "=" & Value)
            mRegObj.SetValue(TagName, Value)
        Else
            mLogObj.WriteString(TagName, Value)
        End If
    End Sub

End Class
