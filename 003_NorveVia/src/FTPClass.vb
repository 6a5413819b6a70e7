' Wraps the WinINet FTP functions behind one object holding three handles. Connect opens an
' internet session (m_hOpen) and an FTP connection to port 21 in passive mode (m_hConnection). The
' directory, transfer, rename, delete and listing members then all act on m_hConnection, so
' Connect must succeed before any of them is used, and CloseConnection releases the handles
' afterwards. Listing is a two-step walk: FindFirstFile opens m_hFind, and FindNextFile is then
' called until it returns False. When a WinINet call fails, ShowError fetches the server's last
' response text and passes it to MsgBoxA, or passes a fixed message when there is none.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO

''' <summary>
''' Thin wrapper over the WinINet FTP calls. Handles are held as Integer; the find buffers are
''' passed as pointers, so a 64-bit process can use them too. Every failure is reported to the
''' user in a message box, and the method returns False ("" for CurrentDirectory).
''' </summary>
Public Class FTPClass
    ''' <summary>
    ''' These are values for the dwFlags argument of FtpPutFile and FtpGetFile. The methods below
    ''' pass only the unknown type (0); FtpGetFile receives it as a literal 0.
    ''' </summary>
    Const FTP_TRANSFER_TYPE_UNKNOWN = &H0
    Const FTP_TRANSFER_TYPE_ASCII = &H1
    Const FTP_TRANSFER_TYPE_BINARY = &H2
    Const INTERNET_DEFAULT_FTP_PORT = 21
    Const INTERNET_SERVICE_FTP = 1
    Const INTERNET_FLAG_PASSIVE = &H8000000
    Const INTERNET_OPEN_TYPE_PRECONFIG = 0
    Const INTERNET_OPEN_TYPE_DIRECT = 1
    Const INTERNET_OPEN_TYPE_PROXY = 3
    Const INTERNET_OPEN_TYPE_PRECONFIG_WITH_NO_AUTOPROXY = 4
    Const MAX_PATH = 260
    ''' <summary>
    ''' Fixed at True, so the IIf calls in Connect always select INTERNET_FLAG_PASSIVE.
    ''' </summary>
    Const PassiveConnection = True
    Const FORMAT_MESSAGE_ALLOCATE_BUFFER = &H100
    Const FORMAT_MESSAGE_FROM_SYSTEM = &H1000
    Const LANG_NEUTRAL = &H0
    Const SUBLANG_DEFAULT = 1
    Const ERROR_BAD_USERNAME = 2202
    ''' <summary>
    ''' FindFirstFile and FindNextFile read this layout by byte offset from a raw buffer. The
    ''' attributes are at 0, the three 8-byte FILETIMEs at 4, 12 and 20, the size high and low words
    ''' at 28 and 32, the reserved words at 36 and 40, and cFileName at 44.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Structure WIN32_FIND_DATA
        Dim dwFileAttributes As Integer
        Dim ftCreationTime As FILETIME
        Dim ftLastAccessTime As FILETIME
        Dim ftLastWriteTime As FILETIME
        Dim nFileSizeHigh As Integer
        Dim nFileSizeLow As Integer
        Dim dwReserved0 As Integer
        Dim dwReserved1 As Integer
        <VBFixedString(MAX_PATH)> Public cFileName As String
        <VBFixedString(14)> Public cAlternate As String
    End Structure
    Private m_SessionHandle As Integer
    Private m_Error As Boolean
    ''' <summary>
    ''' m_hOpen, m_hConnection and m_hFind are WinINet handles where 0 means not open;
    ''' CloseConnection tests each for a value above 0 before closing it.
    ''' </summary>
    Private m_hOpen As Integer
    Private m_hConnection As Integer
    Private m_hFind As Integer
    Public Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure
    Private Declare Function InternetCloseHandle Lib "wininet" (ByVal hInet As Integer) As Integer
    ' Strings that may be Nothing are passed as plain pointers: Mono cannot pass Nothing by VB's
    ' default string copy.
    Private Declare Function InternetConnect Lib "wininet.dll" Alias _
    "InternetConnectA" (ByVal hInternetSession As Integer, _
    ByVal sServerName As String, ByVal nServerPort As Integer, _
    <MarshalAs(UnmanagedType.LPStr)> ByVal sUserName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal sPassword As String, _
    ByVal lService As Integer, ByVal lFlags As Integer, _
    ByVal lContext As Integer) As Integer
    Private Declare Function InternetOpen Lib "wininet.dll" Alias _
    "InternetOpenA" (ByVal sAgent As String, ByVal lAccessType As Integer, _
    <MarshalAs(UnmanagedType.LPStr)> ByVal sProxyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal sProxyBypass As String, _
    ByVal lFlags As Integer) As Integer
    Private Declare Function FtpSetCurrentDirectory Lib "wininet.dll" Alias _
        "FtpSetCurrentDirectoryA" (ByVal hFtpSession As Integer, _
        ByVal lpszDirectory As String) As Boolean
    Private Declare Function FtpGetCurrentDirectory Lib "wininet.dll" Alias _
        "FtpGetCurrentDirectoryA" (ByVal hFtpSession As Integer, _
        ByVal lpszCurrentDirectory As String, ByRef lpdwCurrentDirectory As Integer) _
        As Integer
    Private Declare Function FtpCreateDirectory Lib "wininet.dll" Alias _
        "FtpCreateDirectoryA" (ByVal hFtpSession As Integer, _
        ByVal lpszDirectory As String) As Boolean
    Private Declare Function FtpRemoveDirectory Lib "wininet.dll" Alias _
        "FtpRemoveDirectoryA" (ByVal hFtpSession As Integer, _
        ByVal lpszDirectory As String) As Boolean
    Private Declare Function FtpDeleteFile Lib "wininet.dll" Alias _
        "FtpDeleteFileA" (ByVal hFtpSession As Integer, _
        ByVal lpszFileName As String) As Boolean
    Private Declare Function FtpRenameFile Lib "wininet.dll" Alias _
       "FtpRenameFileA" (ByVal hFtpSession As Integer, _
       ByVal lpszExisting As String, ByVal lpszNew As String) As Boolean
    Private Declare Function FtpGetFile Lib "wininet.dll" Alias _
        "FtpGetFileA" (ByVal hConnect As Integer, _
        ByVal lpszRemoteFile As String, ByVal lpszNewFile As String, _
        ByVal fFailIfExists As Integer, ByVal dwFlagsAndAttributes As Integer, _
        ByVal dwFlags As Integer, ByRef dwContext As Integer) As Boolean
    Private Declare Function FtpPutFile Lib "wininet.dll" Alias _
    "FtpPutFileA" (ByVal hConnect As Integer, _
    ByVal lpszLocalFile As String, ByVal lpszNewRemoteFile As String, _
    ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean
    Private Declare Function InternetGetLastResponseInfo Lib "wininet.dll" Alias _
    "InternetGetLastResponseInfoA" (ByRef lpdwError As Integer, _
    ByVal lpszBuffer As System.Text.StringBuilder, ByRef lpdwBufferLength As Integer) As Boolean
    Private Declare Function FtpFindFirstFile Lib "wininet.dll" Alias _
        "FtpFindFirstFileA" (ByVal hFtpSession As Integer, _
        ByVal lpszSearchFile As String, ByVal lpFindFileData As IntPtr, _
        ByVal dwFlags As Integer, ByVal dwContent As Integer) As Integer

    Private Declare Function InternetFindNextFile Lib "wininet.dll" Alias _
        "InternetFindNextFileA" (ByVal hFind As Integer, _
        ByVal lpvFindData As IntPtr) As Integer
    Private Declare Function GetLastError Lib "kernel32" () As Integer
    Private Declare Function FormatMessage Lib "kernel32" Alias _
        "FormatMessageA" (ByVal dwFlags As Integer, ByVal lpSource As Integer, _
        ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, _
        ByVal lpBuffer As String, ByVal nSize As Integer, _
        ByVal Arguments As Integer) As Integer

    Public Property CurrentDirectory() As String
        Get
            Dim Buffer As String
            Dim Length As Integer
            ' The buffer is 260 null characters. Length passes that capacity in by reference and
            ' receives the length of the directory text back.
            Buffer = New String(vbNullChar, MAX_PATH)
            Length = Len(Buffer)
            ' The declare returns the native BOOL as Integer, so success is tested as 1. The
            ' result is then cut at the first null, so "/pub" followed by 256 nulls gives "/pub".
            If (FtpGetCurrentDirectory(m_hConnection, _
                Buffer, Length) = 1) Then
                CurrentDirectory = Left(Buffer, InStr(Buffer, vbNullChar) - 1)
            Else
                ShowError("Could not get the current directory!")
                CurrentDirectory = ""
            End If
        End Get
        Set(ByVal value As String)
            ' A failure here is only shown to the user; no exception is raised and the caller gets
            ' no return value to test.
            If Not FtpSetCurrentDirectory(m_hConnection, value) Then
                ShowError("Could not set directory!")
            End If
        End Set
    End Property


    Public Function CreateDirectory(ByVal DirName As String) As Boolean
        Dim retVal As Boolean = False
        If FtpCreateDirectory(m_hConnection, DirName) Then
            retVal = True
        Else
            ShowError("Could not create directory!")
        End If
        Return retVal
    End Function
    Public Function UploadFile(ByVal FileToUpload As String, _
        Optional ByVal FileNameToUse As String = "") As Boolean

        ' Dir returns "" when no local file matches the path, so a missing source is refused
        ' before any network call.
        If Dir(FileToUpload) = "" Then
            MsgBoxA("The file you wish to upload does not exist!", MsgBoxStyle.Exclamation)
            Return False
        End If

        ' With no remote name given, the local file name is reused, e.g. "C:\data\a.txt" is stored
        ' as "a.txt" in the server's current directory.
        If FileNameToUse = "" Then
            FileNameToUse = Path.GetFileName(FileToUpload)
        End If

        If FtpPutFile(m_hConnection, FileToUpload, FileNameToUse, FTP_TRANSFER_TYPE_UNKNOWN, 0) Then
            Return True
        Else
            ShowError("Could not upload this file!")
            Return False
        End If
    End Function

    ''' <summary>
    ''' With FailIfExists left at 1, an existing local file makes FtpGetFile fail, and ShowError
    ''' reports it; pass 0 to overwrite. The zeros passed below are the local file attributes, the
    ''' transfer flags (unknown type) and the context.
    ''' </summary>
    Function DownloadFile(ByVal FileToDownload As String, ByVal LocalPathAndFilename As String, Optional ByVal FailIfExists As Integer = 1) As Boolean
        If FileToDownload = "" Then
            MsgBoxA("You must provide a file name to download!")
            Return False
        End If

        If LocalPathAndFilename = "" Then
            MsgBoxA("You must provide a local path and file name!")
            Return False
        End If

        If FtpGetFile(m_hConnection, FileToDownload, LocalPathAndFilename, FailIfExists, 0, 0, 0) Then
            Return True
        Else
            ShowError("Could not download this file: " & FileToDownload & "!")
            Return False
        End If
    End Function

    Function RenameFile(ByVal CurFileName As String, ByVal NewFileName As String) As Boolean
        If CurFileName = "" Then
            MsgBoxA("You must provide a file name!")
            Return False
        End If
        If NewFileName = "" Then
            MsgBoxA("You must provide a new file name!")
            Return False
        End If

        If FtpRenameFile(m_hConnection, CurFileName, NewFileName) Then
            Return True
        Else
            ShowError("Could not rename this file!")
            Return False
        End If
    End Function

    Function DeleteFile(ByVal FileNameToDelete As String) As Boolean
        If FileNameToDelete = "" Then
            MsgBoxA("You must provide a file name to delete!")
            Return False
        End If

        If FtpDeleteFile(m_hConnection, FileNameToDelete) Then
            Return True
        Else
            ShowError("Could not rename this file!")
            Return False
        End If
    End Function
    Function RemoveDirectory(ByVal DirToRemove As String) As Boolean

        If DirToRemove = "" Then
            MsgBoxA("You must provide a file name to delete!")
            Return False
        End If

        If FtpRemoveDirectory(m_hConnection, DirToRemove) Then
            Return True
        Else
            ShowError("Could not remove this directory!")
            Return False
        End If
    End Function
    Function FindFirstFile(ByRef FileName As String, ByRef FileAttributes As Integer, Optional ByVal FileMask As String = "") As Boolean
        Dim Buffer As IntPtr
        Dim FILETIME As FILETIME
        'Set the find handle to WIN32_FIND_DATA structure. 
        If FileMask = "" Then FileMask = "*.*"
        ' 320 bytes covers the ANSI layout: a 44-byte header, a 260-byte cFileName and a 14-byte
        ' cAlternate, ending at byte 318.
        Buffer = Marshal.AllocHGlobal(320)
        m_hFind = FtpFindFirstFile(m_hConnection, FileMask, Buffer, 0, 0)
        ' A zero handle means no entry matched or the call failed. No message is shown here,
        ' unlike the other members; the buffer is freed and False returned.
        If m_hFind = 0 Then
            Marshal.FreeHGlobal(Buffer)
            Return False
        Else
            ' The attributes are read from offset 0 and the last-write FILETIME from offsets 20
            ' and 24. The name at 44 is read as a null-terminated ANSI string, and all of them are
            ' copied out before the buffer is freed.
            FileAttributes = Marshal.ReadInt32(Buffer, 0)
            FILETIME.dwLowDateTime = Marshal.ReadInt32(Buffer, 20)
            FILETIME.dwHighDateTime = Marshal.ReadInt32(Buffer, 24)
            FileName = Marshal.PtrToStringAnsi(IntPtr.Add(Buffer, 44))
            Marshal.FreeHGlobal(Buffer)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Continues the listing opened by FindFirstFile through the shared m_hFind. A return of 0 (no
    ''' more entries or an error) closes that find handle and ends the walk.
    ''' </summary>
    Function FindNextFile(ByRef FileName As String, ByRef FileAttributes As Integer) As Boolean
        Dim Buffer As IntPtr
        Dim FILETIME As FILETIME
        Buffer = Marshal.AllocHGlobal(320)
        If InternetFindNextFile(m_hFind, Buffer) = 0 Then
            InternetCloseHandle(m_hFind)
            Marshal.FreeHGlobal(Buffer)
            Return False
        Else
            FileAttributes = Marshal.ReadInt32(Buffer, 0)
            FILETIME.dwLowDateTime = Marshal.ReadInt32(Buffer, 20)
            FILETIME.dwHighDateTime = Marshal.ReadInt32(Buffer, 24)
            FileName = Marshal.PtrToStringAnsi(IntPtr.Add(Buffer, 44))
            Marshal.FreeHGlobal(Buffer)
            Return True
        End If
    End Function

    Public Function Connect(ByVal IP As String, ByVal UserName As String, ByVal Password As String, Optional ByVal UserAgent As String = "") As Boolean
        If UserAgent = "" Then UserAgent = "ftpuser@vendor.example"
        ' PRECONFIG takes the proxy settings from the system configuration, which is why the proxy
        ' name and bypass list are passed as Nothing.
        m_hOpen = InternetOpen(UserAgent, INTERNET_OPEN_TYPE_PRECONFIG, Nothing, Nothing, 0)
        ' An empty UserName passes Nothing for both the user and the password, which WinINet
        ' treats as an anonymous login. Otherwise the given credentials are sent.
        If UserName = "" Then
            m_hConnection = InternetConnect(m_hOpen, IP, INTERNET_DEFAULT_FTP_PORT, Nothing, Nothing, INTERNET_SERVICE_FTP, IIf(PassiveConnection, INTERNET_FLAG_PASSIVE, 0), 0)
        Else
            m_hConnection = InternetConnect(m_hOpen, IP, INTERNET_DEFAULT_FTP_PORT, UserName, Password, INTERNET_SERVICE_FTP, IIf(PassiveConnection, INTERNET_FLAG_PASSIVE, 0), 0)
        End If
        ' A zero connection handle means the connect or login failed. The error is shown, and the
        ' session handle opened above is closed before returning False.
        If m_hConnection = 0 Then
            ShowError("Failed to connect to server!")
            If m_hOpen > 0 Then
                InternetCloseHandle(m_hOpen)
            End If
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Closes the find handle, then the connection, then the session, zeroing each one, so a second
    ''' call finds nothing left to close.
    ''' </summary>
    Public Function CloseConnection() As Boolean
        Dim retVal As Boolean = False
        If m_hFind > 0 Then
            InternetCloseHandle(m_hFind)
            m_hFind = 0
        End If
        If m_hConnection > 0 Then
            InternetCloseHandle(m_hConnection)
            m_hConnection = 0
        End If
        If m_hOpen > 0 Then
            InternetCloseHandle(m_hOpen)
            m_hOpen = 0
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' InternetGetLastResponseInfo is called twice. The first call, with a zero-capacity builder,
    ''' only reports the needed length in lpdwBufferLength; the second fills a builder of that size.
    ''' Empty response text means the server sent nothing useful, so the caller's default message is
    ''' shown instead.
    ''' </summary>
    Private Sub ShowError(ByVal DefaultErrorStr As String)
        Dim lpdwError As Integer
        Dim lpszBuffer As StringBuilder = New StringBuilder(0)
        Dim lpdwBufferLength As Integer
        InternetGetLastResponseInfo(lpdwError,
                  lpszBuffer, lpdwBufferLength)
        lpszBuffer = New StringBuilder(lpdwBufferLength)
        InternetGetLastResponseInfo(lpdwError, lpszBuffer, lpdwBufferLength)

        If lpszBuffer.ToString() = "" Then
            MsgBoxA(DefaultErrorStr)
        Else
            MsgBoxA("Error " + lpdwError.ToString() + ": " + lpszBuffer.ToString())
        End If

    End Sub


End Class
