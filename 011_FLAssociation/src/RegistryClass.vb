Public Class RegistryClass

    Private mHadError As Boolean
    Private mRootKey As Microsoft.Win32.RegistryKey

    Private Const SHCNE_ASSOCCHANGED As Integer = &H8000000
    Private Const SHCNF_IDLIST As Integer = &H0

    Public Sub New()
        mRootKey = Microsoft.Win32.Registry.CurrentUser
    End Sub

    Public ReadOnly Property HadError() As Boolean
        Get
            Return mHadError
        End Get
    End Property

    Public WriteOnly Property RootKey() As REG_KEY
        Set(ByVal value As REG_KEY)
            ' Only these three roots are accepted. Any other REG_KEY sets HadError and keeps the
            ' previous root, which starts as CurrentUser.
            mHadError = False

            Select Case value
                Case REG_KEY.HKEY_LOCAL_MACHINE
                    mRootKey = Microsoft.Win32.Registry.LocalMachine
                Case REG_KEY.HKEY_CLASSES_ROOT
                    mRootKey = Microsoft.Win32.Registry.ClassesRoot
                Case REG_KEY.HKEY_CURRENT_USER
                    mRootKey = Microsoft.Win32.Registry.CurrentUser
                Case Else
                    mHadError = True
            End Select

        End Set
    End Property

    Public Sub NotifySystemThatAssociationChanged()
        ' With SHCNE_ASSOCCHANGED both item arguments must be zero. This tells the shell to
        ' refresh its file type associations, for example icons, after they were written.
        SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_IDLIST, 0, 0)


    End Sub

    Private Declare Sub SHChangeNotify Lib "shell32.dll" _
        (ByVal wEventId As Integer, _
        ByVal uFlags As Integer, _
        ByVal dwItem1 As Integer, _
        ByVal dwItem2 As Integer)

    ' Gets a DWORD value, returns 0 on failure
    Public Function GetDWORDValue(ByVal strPath As String, _
                                    ByVal strValueName As String) As Integer

        ' Each public call except KeyExists clears the flag first, so HadError reflects only the
        ' most recent call.
        mHadError = False
        If strPath = "" Then
            mHadError = True
            'if no path specified just return 
            Return 0
        End If

        Dim rkResult As Microsoft.Win32.RegistryKey = Nothing

        Try
            rkResult = mRootKey.OpenSubKey(strPath, False)

            If Not rkResult Is Nothing Then
                ' A key with no values returns 0 here without setting HadError. A missing key does
                ' the same, so a result of 0 with HadError False does not prove the value exists.
                If rkResult.ValueCount > 0 Then
                    ' If the key has values but not this one, GetValueKind throws an IOException.
                    ' The catch below turns that into 0 with HadError True.
                    If rkResult.GetValueKind(strValueName) = Microsoft.Win32.RegistryValueKind.DWord Then
                        Return CInt(rkResult.GetValue(strValueName, 0))
                    Else
                        mHadError = True
                    End If
                End If
            End If

            'either path/ value was not found, or value is of wrong kind
            Return 0
        Catch ex As Exception
            mHadError = True
            Return 0
        Finally
            If Not (rkResult Is Nothing) Then
                rkResult.Close()
            End If
        End Try
    End Function


    ' Get a string value from the registry.
    ' Returns empty string value on error
    ' If HadError is true something went wrong

    Public Function GetStringValue( _
            ByVal strPath As String, _
            ByVal strValueName As String) As String

        mHadError = False
        If strPath = "" Then
            mHadError = True
            'if no path specified just return 
            Return ""
        End If

        Dim rkResult As Microsoft.Win32.RegistryKey = Nothing

        Try

            rkResult = mRootKey.OpenSubKey(strPath, False)

            If Not rkResult Is Nothing Then
                If rkResult.ValueCount > 0 Then
                    ' Only the plain String kind is accepted. ExpandString and MultiString values
                    ' count as the wrong kind and set HadError.
                    If rkResult.GetValueKind(strValueName) = Microsoft.Win32.RegistryValueKind.String Then
                        Return CStr(rkResult.GetValue(strValueName, ""))
                    Else
                        mHadError = True
                    End If
                End If
            End If

            'either path/ value was not found, or value is of wrong kind
            Return ""

            ' Handle any exceptions
        Catch ex As Exception
            mHadError = True
            Return ""
            ' Finally, close the key (if it is open)
        Finally
            If Not (rkResult Is Nothing) Then
                rkResult.Close()
            End If
        End Try

    End Function

    ' Save a string to registry based on current root key, path and value name
    ' If HadError is true something went wrong

    Public Sub SaveStringValue( _
            ByVal strPath As String, _
            ByVal strValueName As String, _
            ByVal strData As String)

        mHadError = False

        If strPath = "" Then
            mHadError = True
            'if no path specified just return 
            Exit Sub
        End If

        Dim rkResult As Microsoft.Win32.RegistryKey = Nothing

        Try
            ' Open or create the key with write access
            rkResult = mRootKey.CreateSubKey(strPath, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)

            If Not rkResult Is Nothing Then
                ' Create value for path already set, use SetValue on path
                rkResult.SetValue(strValueName, strData)
            End If
        Catch ex As Exception
            mHadError = True

        Finally
            If Not (rkResult Is Nothing) Then
                rkResult.Close()
            End If
        End Try
    End Sub

    Public Sub SaveDWORDValue( _
            ByVal strPath As String, _
            ByVal strValueName As String, _
            ByVal lData As Integer)

        mHadError = False

        If strPath = "" Then
            mHadError = True
            'if no path specified just return 
            Exit Sub
        End If

        Dim rkResult As Microsoft.Win32.RegistryKey = Nothing

        Try
            ' Open or create the key with write access
            rkResult = mRootKey.CreateSubKey(strPath, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)

            If Not rkResult Is Nothing Then
                ' Create new value (automatically of type DWORD)
                rkResult.SetValue(strValueName, lData)
            End If

        Catch ex As Exception
            mHadError = True
        Finally
            If Not (rkResult Is Nothing) Then
                rkResult.Close()
            End If
        End Try
    End Sub

    Public Sub DeleteValue( _
            ByVal strPath As String, _
            ByVal strValueName As String)

        mHadError = False

        If strPath = "" Then
            mHadError = True
            'if no path specified just return 
            Exit Sub
        End If

        Dim rkResult As Microsoft.Win32.RegistryKey = Nothing

        Try

            ' Open key with write access
            rkResult = mRootKey.OpenSubKey(strPath, True)

            If Not rkResult Is Nothing Then
                'delete value_name
                rkResult.DeleteValue(strValueName, False)
            End If

        Catch ex As Exception
            mHadError = True
        Finally
            If Not (rkResult Is Nothing) Then
                rkResult.Close()
            End If
        End Try
    End Sub

    Public Sub DeleteKey( _
            ByVal strPath As String, ByVal IncludeSubKeys As Boolean)

        mHadError = False
        If strPath = "" Then
            mHadError = True
            'if no path specified just return 
            Exit Sub
        End If

        Dim rkResult As Microsoft.Win32.RegistryKey = Nothing

        Try

            If IncludeSubKeys Then
                ' DeleteSubKeyTree throws if the key does not exist, so a missing key sets
                ' HadError.
                mRootKey.DeleteSubKeyTree(strPath)
            Else
                ' False means a missing key is ignored. A key that still has subkeys throws, which
                ' sets HadError.
                mRootKey.DeleteSubKey(strPath, False)
            End If
        Catch ex As Exception
            mHadError = True
        Finally
            If Not (rkResult Is Nothing) Then
                rkResult.Close()
            End If
        End Try
    End Sub

    ' Returns TRUE if path exists, FALSE if not

    Public Function KeyExists(ByVal strPath As String) As Boolean
        ' This function never clears mHadError. It can only set it, so check HadError after
        ' KeyExists only if it was cleared by an earlier call.
        KeyExists = False

        Dim rkResult As Microsoft.Win32.RegistryKey = Nothing

        Try
            rkResult = mRootKey.OpenSubKey(strPath, False)

            ' OpenSubKey will return nothing if key name specified doesn't exist

            If Not rkResult Is Nothing Then
                KeyExists = True
            Else
                ' Ensure FALSE return value
                KeyExists = False
            End If

        Catch ex As Exception
            ' An exception also returns False, for example when access to the key is denied.
            ' HadError tells this case apart from a key that simply does not exist.
            mHadError = True
            KeyExists = False
        Finally
            If Not (rkResult Is Nothing) Then
                rkResult.Close()
            End If
        End Try

        Return KeyExists
    End Function

    ''' <summary>
    ''' The RootKey property accepts only HKEY_CURRENT_USER, HKEY_CLASSES_ROOT and
    ''' HKEY_LOCAL_MACHINE. Any other member sets HadError.
    ''' </summary>
    Public Enum REG_KEY As Integer
        HKEY_CURRENT_USER = &H80000001
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
        HKEY_CURRENT_CONFIG = &H80000005
        HKEY_DYN_DATA = &H80000006
    End Enum

End Class
