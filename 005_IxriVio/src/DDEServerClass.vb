' Acts as a DDE server through the DDEML functions in user32, forwarding selected execute commands
' to .NET code as an event. The constructor must run first: it initializes a DDEML instance with
' DDECallback as its callback, creates string handles for the service and optional topic, and
' registers the service name. DDECallback then runs for each incoming transaction and raises
' DDE_ExecuteReceived for accepted execute strings. Close undoes the setup in reverse order and
' runs at most once, because it is guarded by HasClosed.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Text

Public Class DDEServerClass

    Public Const DDE_ADVISE As String = "MyAdvise"
    Public Const DDE_REQUEST As String = "MyRequest"
    Public Const DDE_POKE As String = "MyPoke"
    Public Const MAGIC_NUMBER As Integer = 3
    Private mTopic As String
    Public Const DDE_REQUEST_STRING As String = "The server input window is empty."
    Public lInstID As IntPtr, hszDDEItemAdvise As Integer
    'DdeInitialize
    Public Declare Unicode Function DdeInitialize Lib "user32.dll" ( _
        ByRef pidInst As IntPtr, _
        ByVal pfnCallback As DDECallbackDelegate, _
        ByVal afCmd As Integer, _
        ByVal ulRes As Integer) As Short
    'DdeUninitialize
    Public Declare Function DdeUninitialize Lib "user32.dll" ( _
       ByVal idInst As IntPtr) As Integer
    'DdeNameService
    Public Declare Function DdeNameService Lib "user32.dll" ( _
        ByVal idInst As IntPtr, _
        ByVal hsz1 As Integer, _
        ByVal hsz2 As Integer, _
        ByVal afCmd As Integer) As Integer
    'DdeConnect
    Public Declare Function DdeConnect Lib "user32.dll" ( _
       ByVal idInst As IntPtr, _
       ByVal hszService As Integer, _
       ByVal hszTopic As Integer, _
       ByRef pCC As Integer) As Integer
    'DdeDisconnect
    Public Declare Function DdeDisconnect Lib "user32.dll" ( _
        ByVal hConv As IntPtr) As Integer
    'DdeCreateStringHandle
    Public Declare Unicode Function DdeCreateStringHandle Lib "user32.dll" ( _
        ByVal idInst As IntPtr, _
        ByVal psz As String, _
        ByVal iCodePage As Integer) As Integer
    'DdeFreeStringHandle
    Public Declare Function DdeFreeStringHandle Lib "user32.dll" ( _
        ByVal idInst As IntPtr, _
        ByVal hsz As Integer) As Integer
    'DdeQueryString
    Public Declare Unicode Function DdeQueryString Lib "user32.dll" ( _
        ByVal idInst As IntPtr, _
        ByVal hsz As Integer, _
        ByVal psz As StringBuilder, _
        ByVal cchMax As Integer, _
        ByVal iCodePage As Integer) As Integer
    'DdeCreateDataHandle
    Public Declare Unicode Function DdeCreateDataHandle Lib "user32.dll" ( _
        ByVal idInst As IntPtr, _
        ByVal pSrc As String, _
        ByVal cb As Integer, _
        ByVal cbOff As Integer, _
        ByVal hszItem As Integer, _
        ByVal wFmt As Integer, _
        ByVal afCmd As Integer) As Integer
    'DdeClientTransaction
    Public Declare Function DdeClientTransaction Lib "user32.dll" ( _
        ByVal pData As String, _
        ByVal cbData As Integer, _
        ByVal hConv As IntPtr, _
        ByVal hszItem As Integer, _
        ByVal wFmt As Integer, _
        ByVal wType As Integer, _
        ByVal dwTimeout As Integer, _
        ByRef pdwResult As Integer) As Integer
    'DdeGetData
    Public Declare Function DdeGetData Lib "user32.dll" ( _
        ByVal hData As IntPtr, _
        ByVal pDst As StringBuilder, _
        ByVal cbMax As Integer, _
        ByVal cbOff As Integer) As Integer
    'DdeFreeDataHandle
    Public Declare Function DdeFreeDataHandle Lib "user32.dll" ( _
        ByVal hData As IntPtr) As Integer
    'DdeGetLastError
    Public Declare Function DdeGetLastError Lib "user32.dll" ( _
        ByVal idInst As IntPtr) As Integer
    'DdePostAdvise
    Public Declare Function DdePostAdvise Lib "user32.dll" ( _
        ByVal idInst As IntPtr, _
        ByVal hszTopic As Integer, _
        ByVal hszItem As Integer) As Integer

    'Constants
    'DMLERR constants
    Public Const DMLERR_NO_ERROR As Integer = &H0
    ''' <summary>
    ''' DDEML error codes; the shown code compares results only against DMLERR_NO_ERROR.
    ''' </summary>
    Public Const DMLERR_ADVACKTIMEOUT As Integer = &H4000
    Public Const DMLERR_BUSY As Integer = &H4001
    Public Const DMLERR_DATAACKTIMEOUT As Integer = &H4002
    Public Const DMLERR_DLL_NOT_INITIALIZED As Integer = &H4003
    Public Const DMLERR_DLL_USAGE As Integer = &H4004
    Public Const DMLERR_EXECACKTIMEOUT As Integer = &H4005
    Public Const DMLERR_INVALIDPARAMETER As Integer = &H4006
    Public Const DMLERR_LOW_MEMORY As Integer = &H4007
    Public Const DMLERR_MEMORY_ERROR As Integer = &H4008
    Public Const DMLERR_NOTPROCESSED As Integer = &H4009
    Public Const DMLERR_NO_CONV_ESTABLISHED As Integer = &H400A
    Public Const DMLERR_POKEACKTIMEOUT As Integer = &H400B
    Public Const DMLERR_POSTMSG_FAILED As Integer = &H400C
    Public Const DMLERR_REENTRANCY As Integer = &H400D
    Public Const DMLERR_SERVER_DIED As Integer = &H400E
    Public Const DMLERR_SYS_ERROR As Integer = &H400F
    Public Const DMLERR_UNADVACKTIMEOUT As Integer = &H4010
    Public Const DMLERR_UNFOUND_QUEUE_ID As Integer = &H4011
    ''' <summary>
    ''' Passed to DdeInitialize so that DDEML holds back connect transactions until the service name
    ''' has been registered with DdeNameService.
    ''' </summary>
    Public Const APPCMD_FILTERINITS As Integer = &H20
    'XCLASS flags
    Public Const XCLASS_BOOL As Integer = &H1000
    Public Const XCLASS_DATA As Integer = &H2000
    Public Const XCLASS_FLAGS As Integer = &H4000
    ''' <summary>
    ''' As a VB Integer this literal is -32768; it is the nonzero value DDECallback returns for the
    ''' transactions it handles.
    ''' </summary>
    Public Const XCLASS_NOTIFICATION As Integer = &HFFFF8000
    'XTYPF flags
    Public Const XTYPF_NOBLOCK As Integer = &H2
    'transaction type constants
    Public Const XTYP_ADVDATA As Integer = &H4010
    ''' <summary>
    ''' &amp;H2022 already has bit &amp;H2 set, so the Or leaves the value at &amp;H2022.
    ''' </summary>
    Public Const XTYP_ADVREQ As Integer = &H2022 Or XTYPF_NOBLOCK
    Public Const XTYP_ADVSTART As Integer = &H1030
    Public Const XTYP_ADVSTOP As Integer = &HFFFF8040
    ''' <summary>
    ''' Built as XCLASS_BOOL &amp;H1000 plus &amp;H60 plus XTYPF_NOBLOCK &amp;H2, giving &amp;H1062.
    ''' </summary>
    Public Const XTYP_CONNECT As Integer = &H1062
    Public Const XTYP_CONNECT_CONFIRM As Integer = &HFFFF8072
    Public Const XTYP_DISCONNECT As Integer = &HFFFF80C2
    Public Const XTYP_ERROR As Integer = &HFFFF8002
    Public Const XTYP_EXECUTE As Integer = &H4050
    ''' <summary>
    ''' Masking a type with &amp;HF0 and shifting right by XTYP_SHIFT isolates its index; for
    ''' XTYP_EXECUTE, &amp;H4050 And &amp;HF0 is &amp;H50, which shifts to 5.
    ''' </summary>
    Public Const XTYP_MASK As Integer = &HF0
    Public Const XTYP_MONITOR As Integer = &HFFFF80F2
    Public Const XTYP_POKE As Integer = &H4090
    Public Const XTYP_REGISTER As Integer = &HFFFF80A2
    Public Const XTYP_REQUEST As Integer = &H20B0
    Public Const XTYP_SHIFT As Short = 4
    Public Const XTYP_UNREGISTER As Integer = &HFFFF80D2
    Public Const XTYP_WILDCONNECT As Integer = &H20E2
    Public Const XTYP_XACT_COMPLETE As Integer = &HFFFF8080
    'code page constants
    Public Const CP_WINANSI As Integer = &H3EC
    Public Const CP_WINUNICODE As Integer = &H4B0
    'Clipboard format
    Public Const CF_TEXT As Integer = 1
    Public Const CBF_SKIP_ALLNOTIFICATIONS As Integer = &H3C0000
    ''' <summary>
    ''' As an Integer this literal is -1.
    ''' </summary>
    Public Const TIMEOUT_ASYNC As Integer = &HFFFFFFFF
    Public Const DNS_REGISTER As Integer = &H1
    Public Const DNS_UNREGISTER As Integer = &H2
    'DDEACK structure
    Public Const DDE_FACK As Short = &H8000S
    Public Const DDE_FBUSY As Integer = &H4000
    Public Const DDE_FNOTPROCESSED As Integer = &H0
    'For DDE data handle
    Public Const HDATA_APPOWNED As Integer = &H1
    Const cSet As CharSet = CharSet.Unicode
    Private Const eSpell As Boolean = False

    ' Callback as delegate
    Public Delegate Function DDECallbackDelegate(ByVal uType As Int32, ByVal uFmt As Int32, ByVal hConv As Int32, ByVal hszString1 As Int32, ByVal hszString2 As Int32, ByVal hData As IntPtr, ByVal dwData1 As Int32, ByVal dwData2 As Int32) As Int32
    ''' <summary>
    ''' The delegate is held in a field so it stays referenced for the object's lifetime while
    ''' native code keeps the pointer passed to DdeInitialize.
    ''' </summary>
    Private DDE_Delegate As DDECallbackDelegate
    ''' <summary>
    ''' Zero means the handle was never created; Close frees only handles greater than zero.
    ''' </summary>
    Private hszDDEServer, hszDDETopic, hszDDEItemPoke As Int32
    ''' <summary>
    ''' Set only after DdeNameService succeeds, so Close unregisters the name only when it was
    ''' registered.
    ''' </summary>
    Private bRunning As Boolean
    ''' <summary>
    ''' Set at the start of Close, so a second call returns at once, even if the first one failed
    ''' partway through.
    ''' </summary>
    Private HasClosed As Boolean = False
    ' Declare event
    Public Event DDE_ExecuteReceived(ByVal sender As DDEServerClass, ByVal ReceivedData As String)

    Sub New(ByVal ServerName As String, Optional ByVal Topic As String = "")
        Try
            'Register callback AddressOf delegate
            DDE_Delegate = AddressOf DDECallback
            'Initialize DDE service
            If (DdeInitialize(lInstID, DDE_Delegate, APPCMD_FILTERINITS, 0) <> DMLERR_NO_ERROR) Then
                ' On failure the constructor stops with no string handles and bRunning still
                ' False.
                Exit Sub
            End If
            hszDDEServer = DdeCreateStringHandle(lInstID, ServerName, CP_WINANSI)
            ' An empty Topic leaves hszDDETopic at zero, and DdeConnect then receives a zero topic
            ' handle.
            If (Topic <> "") Then hszDDETopic = DdeCreateStringHandle(lInstID, Topic, CP_WINANSI)
            mTopic = Topic
            'Check connection
            Dim pCC As Integer = 0
            ' A nonzero DdeConnect result makes the constructor call Close and stop before the
            ' service name is registered.
            If (DdeConnect(lInstID, hszDDEServer, hszDDETopic, pCC) <> DMLERR_NO_ERROR) Then
                Close()
                Exit Sub
            End If
            ' DdeNameService returns nonzero on success, which is recorded in bRunning for Close.
            If (DdeNameService(lInstID, hszDDEServer, 0, DNS_REGISTER) <> 0) Then
                bRunning = True
            End If
        Catch ex As Exception
            ' Exceptions are reported and swallowed, so the object can exist only partly set up.
            HandleError(True, ex, "", "DDEServerClass.New")
        End Try
    End Sub

    ''' <summary>
    ''' Handles only connect and execute transactions; any other type returns the function's default
    ''' value of 0.
    ''' </summary>
    Public Function DDECallback(ByVal uType As Int32, ByVal uFmt As Int32, ByVal hConv As Int32, ByVal hszString1 As Int32, ByVal hszString2 As Int32, ByVal hData As IntPtr, ByVal dwData1 As Int32, ByVal dwData2 As Int32) As Int32
        Dim hDataLen As Integer
        Dim pszText As New StringBuilder(vbNullString)
        Dim DDE_Execute_String As String
        Try
            Select Case (uType)
                Case XTYP_CONNECT
                    ' Any nonzero result accepts the connection, so every connect request is
                    ' accepted.
                    DDECallback = XCLASS_NOTIFICATION
                Case XTYP_EXECUTE
                    ' The first call, with a zero byte limit, sizes the builder; the second call
                    ' copies up to hDataLen bytes into it.
                    hDataLen = DdeGetData(hData, pszText, 0, 0)
                    pszText.Capacity = hDataLen
                    DdeGetData(hData, pszText, hDataLen, 0)
                    DDE_Execute_String = pszText.ToString
                    ' Trimming removes leading spaces that would otherwise defeat the StartsWith
                    ' test.
                    DDE_Execute_String = Trim(DDE_Execute_String)
                    ' Or evaluates both tests. "/PN x" passes; "Open(a)" passes because "(" is at
                    ' index 4; "(a)" fails because the index is 0; text with no parenthesis and no
                    ' "/PN" prefix fails.
                    If (DDE_Execute_String.StartsWith("/PN") Or DDE_Execute_String.IndexOf("(") > 0) Then
                        RaiseEvent DDE_ExecuteReceived(Me, DDE_Execute_String)
                    End If
                    ' The same value is returned whether or not the event was raised, so the
                    ' client cannot tell a filtered command from a forwarded one.
                    DDECallback = XCLASS_NOTIFICATION
            End Select
        Catch ex As Exception
            ' On an exception the function returns whatever it held so far, which is 0 if nothing
            ' was assigned yet.
            HandleError(True, ex, "", "DDECallback")
            Return DDECallback
        End Try
    End Function

    ''' <summary>
    ''' Releases resources in reverse order of creation: the name is unregistered while its string
    ''' handle still exists, and the instance is uninitialized last because all the handles belong
    ''' to it.
    ''' </summary>
    Public Sub Close()
        If HasClosed Then Exit Sub
        Try
            HasClosed = True
            If (bRunning) Then
                DdeNameService(lInstID, hszDDEServer, 0, DNS_UNREGISTER)
            End If
            If (hszDDEServer > 0) Then
                DdeFreeStringHandle(lInstID, hszDDEServer)
            End If
            If (hszDDETopic > 0) Then
                DdeFreeStringHandle(lInstID, hszDDETopic)
            End If
            DdeUninitialize(lInstID)
        Catch ex As Exception
            HandleError(True, ex, "", "DDEServerClass.Close")
        End Try
    End Sub
End Class
