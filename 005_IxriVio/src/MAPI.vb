Imports System.Runtime.InteropServices

''' <summary>
''' Mail through Simple MAPI (mapi32.dll): a session is begun, recipients, subject, text and
''' attachments are gathered, and SendMessage hands the message to the mail client.
''' </summary>
Public Class MAPI

    ''' <summary>
    ''' Each value is the recipient class that Simple MAPI reads from ulRecipClass, and AddRecipient
    ''' stores it there unchanged.
    ''' </summary>
    Public Enum Recipient_Type
        MAPI_TO = 1
        MAPI_CC = 2
    End Enum

    ''' <summary>
    ''' MAPILogon and MAPISendMail return 0 on success, and the code treats any other value as
    ''' failure.
    ''' </summary>
    Private Const SUCCESS_SUCCESS As Integer = 0
    ''' <summary>
    ''' MAPI_LOGON_UI lets the mail client show its own logon prompt when needed. MAPI_DIALOG asks
    ''' MAPISendMail to open the compose window instead of sending straight away.
    ''' </summary>
    Private Const MAPI_LOGON_UI As Integer = &H1
    Private Const MAPI_DIALOG As Integer = &H8

    ''' <summary>
    ''' Sequential layout keeps the fields in declared order, so the copied block matches the record
    ''' that mapi32.dll reads. Pointer fields are IntPtr so they take the platform's pointer size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure MapiMessage
        Public ulReserved As Integer
        Public lpszSubject As IntPtr
        Public lpszNoteText As IntPtr
        Public lpszMessageType As IntPtr
        Public lpszDateReceived As IntPtr
        Public lpszConversationID As IntPtr
        Public flFlags As Integer
        Public lpOriginator As IntPtr
        Public nRecipCount As Integer
        Public lpRecips As IntPtr
        Public nFileCount As Integer
        Public lpFiles As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure MapiRecipDesc
        Public ulReserved As Integer
        Public ulRecipClass As Integer
        Public lpszName As IntPtr
        Public lpszAddress As IntPtr
        Public ulEIDSize As Integer
        Public lpEntryID As IntPtr
    End Structure

    ''' <summary>
    ''' SendMessage fills one of these per attachment and copies them end to end into a single
    ''' block.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure MapiFileDesc
        Public ulReserved As Integer
        Public flFlags As Integer
        Public nPosition As Integer
        Public lpszPathName As IntPtr
        Public lpszFileName As IntPtr
        Public lpFileType As IntPtr
    End Structure

    Private Declare Function MAPILogon Lib "mapi32.dll" (ByVal ulUIParam As IntPtr, ByVal lpszProfileName As String, ByVal lpszPassword As String, ByVal flFlags As Integer, ByVal ulReserved As Integer, ByRef lplhSession As IntPtr) As Integer
    Private Declare Function MAPILogoff Lib "mapi32.dll" (ByVal lhSession As IntPtr, ByVal ulUIParam As IntPtr, ByVal flFlags As Integer, ByVal ulReserved As Integer) As Integer
    Private Declare Function MAPISendMail Lib "mapi32.dll" (ByVal lhSession As IntPtr, ByVal ulUIParam As IntPtr, ByRef lpMessage As MapiMessage, ByVal flFlags As Integer, ByVal ulReserved As Integer) As Integer

    ''' <summary>
    ''' The window handle is passed as the parent to every MAPI call. A session handle of
    ''' IntPtr.Zero means BeginSession has nothing to log off.
    ''' </summary>
    Private mHwnd As IntPtr
    Private mSession As IntPtr
    ''' <summary>
    ''' Each stored recipient points at unmanaged ANSI strings made in AddRecipient. SendMessage
    ''' frees them after a successful send.
    ''' </summary>
    Private mRecipients As New List(Of MapiRecipDesc)
    Private mAttachments As New List(Of String)
    Private mSubject As String = ""
    Private mMessageBodyText As String = ""

    Public Sub New(ByVal hWnd As IntPtr)
        mHwnd = hWnd
    End Sub

    ''' <summary>True when a mail client (mapi32.dll) is installed.</summary>
    Public ReadOnly Property IsAvailable() As Boolean
        Get
            Try
                Dim LibHandle As IntPtr = LoadLibrary("mapi32.dll")
                If LibHandle = IntPtr.Zero Then Return False
                FreeLibrary(LibHandle)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>Logs on to the mail client and starts a new, empty message.</summary>
    Public Function BeginSession() As Boolean
        Try
            ' An earlier session is logged off first, so calling BeginSession again leaves only
            ' the new session open.
            If mSession <> IntPtr.Zero Then MAPILogoff(mSession, mHwnd, 0, 0)
            mSession = IntPtr.Zero
            mRecipients.Clear()
            mAttachments.Clear()
            mSubject = ""
            mMessageBodyText = ""
            ' An empty profile and password together with MAPI_LOGON_UI leave the choice of
            ' profile to the mail client.
            Return MAPILogon(mHwnd, "", "", MAPI_LOGON_UI, 0, mSession) = SUCCESS_SUCCESS
        Catch ex As Exception
            HandleError(True, ex, "", "MAPI.BeginSession")
            Return False
        End Try
    End Function

    Public Sub AddRecipient(ByVal Address As String, ByVal Name As String, ByVal RecipType As Recipient_Type)
        Dim Recip As New MapiRecipDesc
        Recip.ulRecipClass = RecipType
        ' An empty Name falls back to the address. The address field always carries the "SMTP:"
        ' prefix, so a Name of "" gives a display name equal to Address.
        Recip.lpszName = Marshal.StringToHGlobalAnsi(If(Name = "", Address, Name))
        Recip.lpszAddress = Marshal.StringToHGlobalAnsi("SMTP:" & Address)
        mRecipients.Add(Recip)
    End Sub

    Public Sub AddAttachment(ByVal FileName As String)
        mAttachments.Add(FileName)
    End Sub

    Public Property Subject() As String
        Get
            Return mSubject
        End Get
        Set(ByVal value As String)
            mSubject = value
        End Set
    End Property

    Public Property MessageBodyText() As String
        Get
            Return mMessageBodyText
        End Get
        Set(ByVal value As String)
            mMessageBodyText = value
        End Set
    End Property

    ''' <summary>
    ''' Hands the message to the mail client, through its compose window when ShowDialog is set.
    ''' Returns True when the client took it; the message is then cleared for the next one.
    ''' </summary>
    Public Function SendMessage(ByVal ShowDialog As Boolean) As Boolean
        Dim Msg As New MapiMessage
        ' Blocks gathers every unmanaged allocation made for this call, so the Finally can release
        ' them whether the send succeeds, fails or throws.
        Dim Blocks As New List(Of IntPtr)
        Try
            Msg.lpszSubject = Marshal.StringToHGlobalAnsi(mSubject)
            Msg.lpszNoteText = Marshal.StringToHGlobalAnsi(mMessageBodyText)
            Blocks.Add(Msg.lpszSubject)
            Blocks.Add(Msg.lpszNoteText)

            ' All recipient records share one block, with record i at lpRecips + i * RecipSize.
            ' With a 24-byte record, the third recipient (i = 2) is written at offset 48.
            Dim RecipSize As Integer = Marshal.SizeOf(GetType(MapiRecipDesc))
            Msg.nRecipCount = mRecipients.Count
            If mRecipients.Count > 0 Then
                Msg.lpRecips = Marshal.AllocHGlobal(RecipSize * mRecipients.Count)
                Blocks.Add(Msg.lpRecips)
                For i As Integer = 0 To mRecipients.Count - 1
                    ' False is passed because the freshly allocated memory holds no earlier
                    ' structure whose strings would need releasing.
                    Marshal.StructureToPtr(mRecipients(i), New IntPtr(Msg.lpRecips.ToInt64 + i * RecipSize), False)
                Next
            End If

            Dim FileSize As Integer = Marshal.SizeOf(GetType(MapiFileDesc))
            Msg.nFileCount = mAttachments.Count
            If mAttachments.Count > 0 Then
                Msg.lpFiles = Marshal.AllocHGlobal(FileSize * mAttachments.Count)
                Blocks.Add(Msg.lpFiles)
                For i As Integer = 0 To mAttachments.Count - 1
                    Dim File As New MapiFileDesc
                    ' An nPosition of -1 tells the client not to place the attachment at a
                    ' character position in the text.
                    File.nPosition = -1
                    File.lpszPathName = Marshal.StringToHGlobalAnsi(mAttachments(i))
                    ' The full path tells the client which file to attach, and the bare file name
                    ' is the name shown in the mail.
                    File.lpszFileName = Marshal.StringToHGlobalAnsi(IO.Path.GetFileName(mAttachments(i)))
                    Blocks.Add(File.lpszPathName)
                    Blocks.Add(File.lpszFileName)
                    Marshal.StructureToPtr(File, New IntPtr(Msg.lpFiles.ToInt64 + i * FileSize), False)
                Next
            End If

            ' MAPI_LOGON_UI is always added, so the client can still log on by itself when no
            ' session was begun.
            Dim Result As Integer = MAPISendMail(mSession, mHwnd, Msg, If(ShowDialog, MAPI_DIALOG, 0) Or MAPI_LOGON_UI, 0)
            If Result <> SUCCESS_SUCCESS Then
                HandleError(True, Nothing, "The mail could not be sent, MAPI error " & Result.ToString & ".", "MAPI.SendMessage")
                Return False
            End If
            ' Only the recipient strings are freed here. The subject, text and attachment strings
            ' are tracked in Blocks and are released in the Finally.
            For Each Recip As MapiRecipDesc In mRecipients
                Marshal.FreeHGlobal(Recip.lpszName)
                Marshal.FreeHGlobal(Recip.lpszAddress)
            Next
            mRecipients.Clear()
            mAttachments.Clear()
            Return True
        Catch ex As Exception
            HandleError(True, ex, "", "MAPI.SendMessage")
            Return False
        Finally
            ' The Finally also runs after each Return, so these blocks are freed on every way out
            ' of the method.
            For Each Block As IntPtr In Blocks
                Marshal.FreeHGlobal(Block)
            Next
        End Try
    End Function

End Class
