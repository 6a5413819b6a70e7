' Creates a hidden top-level Win32 window under a fixed class name so that other processes can
' find it and send it custom message numbers. The constructor registers the class with WndProc as
' its window procedure and then creates the window. WndProc raises MessageReceived for the
' recognised custom numbers, answers the standby query itself from gVars, and hands everything
' else to DefWindowProc. AnotherInstanceIsRunning enumerates top-level windows for the same class
' name on a different handle. CloseMessageWindow destroys the window and unregisters the class,
' and the finalizer calls it while a handle is held.
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' Window which listens for messages from other applications
''' Used to implement single instance of FL, i.e. when another app is opened it sends a message to this window to bring FL to top of Zorder and then the other application quit
''' </summary>
''' <remarks></remarks>
Public Class MessageWindowClass
    Private Const cSet = CharSet.Unicode
    Private Const eSpell = False
    ''' <summary>
    ''' The registered class name is also the key EnumWinProc matches on, so windows of this kind
    ''' are recognised across processes only while every copy uses the same string.
    ''' </summary>
    Private Const CLASS_NAME As String = "FL15_MSGWINDOW"
    Private Const APP_TITLE As String = "API Window from VB.NET"

    Private Const WS_CAPTION = &HC00000
    Private Const WS_MAXIMIZEBOX = &H10000
    Private Const WS_MINIMIZEBOX = &H20000
    Private Const WS_OVERLAPPED = &H0
    Private Const WS_SYSMENU = &H80000
    Private Const WS_THICKFRAME = &H40000
    ''' <summary>
    ''' Standard overlapped style: caption, system menu, sizing frame, and minimize and maximize
    ''' boxes.
    ''' </summary>
    Private Const WS_OVERLAPPEDWINDOW = (WS_OVERLAPPED Or WS_CAPTION Or WS_SYSMENU Or WS_THICKFRAME Or WS_MINIMIZEBOX Or WS_MAXIMIZEBOX)
    Private Const CS_HREDRAW = &H2
    Private Const CS_VREDRAW = &H1
    Private Const IDI_APPLICATION = &H7F00
    Private Const IDC_ARROW = &H7F00
    Private Const LTGRAY_BRUSH = 1
    Private Const SW_SHOWNORMAL = 1
    Private Const WM_DESTROY = &H2
    Private Const WM_LBUTTONDOWN = &H201
    Private Const WM_RBUTTONDOWN = &H204
    Private Const MB_OK = &H0

#Region "Variables"
    Private Structure POINTAPI
        Public x As Integer
        Public y As Integer
    End Structure
    ''' <summary>
    ''' Sequential layout keeps the fields in the order RegisterClassEx reads them, and cbSize is
    ''' filled from Marshal.SizeOf of this same structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Structure WNDCLASSEX
        Public cbSize As Integer
        Public style As Integer
        ''' <summary>
        ''' Marshalled as a function pointer to WndProc; storing the structure in the wndClass field
        ''' keeps the delegate reachable for as long as this object lives.
        ''' </summary>
        Public lpfnWndProc As WndProcDelgate
        Public cbClsExtra As Integer
        Public cbWndExtra As Integer
        Public hInstance As IntPtr
        Public hIcon As IntPtr
        Public hCursor As IntPtr
        Public hbrBackground As IntPtr
        Public lpszMenuName As String
        Public lpszClassName As String
        Public hIconSm As IntPtr
    End Structure

    Private wndClass As WNDCLASSEX
    Private hWnd As IntPtr
    Private retVal As Integer
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Structure MSG
        Public hWnd As IntPtr
        Public Message As Integer
        Public wParam As IntPtr
        Public lParam As IntPtr
        Public time As Integer
        Public pt As POINTAPI
    End Structure

    Private message As MSG
    Private hInstance As IntPtr
    Private mWindowHandle As IntPtr

    Private Delegate Function WndProcDelgate(ByVal hWnd As IntPtr, ByVal Message As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Message numbers exchanged with the window; the later members are aliases, e.g.
    ''' NEW_COMMANDLINE equals FL_Another_App (55555), so either name lands in the same WndProc
    ''' branch.
    ''' </summary>
    Public Enum MSG_TYPE
        FL_Another_App = 55555
        Bitmap_Task_NewTask = 15554
        Bitmap_Task_Completed = 15557
        Bitmap_Task_Aborted = 15558
        Bitmap_Task_Update = 15559
        Bitmap_Task_Kill = 15560
        Bitmap_Task_Handle = 15561
        FL_BringToTop = 15562
        IsFLInStandbyMode = 15563
        FL_Event_Finished = 15564
        FL_ChangeChannel = 15565
        SEARCH_TASK_COMPETED = 16001
        SEARCH_TASK_ABORTED = 16002
        SEARCH_TASK_UPDATE = 16003
        SEARCH_TASK_ADDITEM = 16004
        NEW_COMMANDLINE = FL_Another_App
        FL_BitMap_Task_Completed = Bitmap_Task_Completed
        FL_BitMap_Task_Aborted = Bitmap_Task_Aborted
        FL_BitMap_Task_Update = Bitmap_Task_Update
        FL_BitMap_Task_Release = Bitmap_Task_Kill
        FL_Send_Catalog_Task_Window = Bitmap_Task_Handle
        FL_ProcessNextEventQueue = FL_Event_Finished
        FL_IdleApp = 15566
        FL_InLoop = 15567
    End Enum


#End Region

    'Imported functions to register and implement the window
    Private Declare Auto Function LoadCursor Lib "user32" (ByVal hInstance As System.IntPtr, ByVal lpCursorName As System.IntPtr) As System.IntPtr
    Private Declare Auto Function LoadIcon Lib "user32" (ByVal hInstance As System.IntPtr, ByVal lpIconName As System.IntPtr) As System.IntPtr
    Private Declare Auto Function RegisterClassEx Lib "user32" (ByRef pcWndClassEx As WNDCLASSEX) As Integer
    Private Declare Auto Function CreateWindowEx Lib "user32" (ByVal dwExStyle As Integer, _
    ByVal lpClassName As String, ByVal lpWindowName As String, ByVal dwStyle As Integer, _
    ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, _
    ByVal hWndParent As IntPtr, ByVal hMenu As IntPtr, ByVal hInstance As IntPtr, ByVal lpParam As IntPtr) As IntPtr
    Private Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Private Declare Function UpdateWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean
    Private Declare Auto Function GetMessage Lib "user32" (ByRef lpMsg As MSG, ByVal hWnd As IntPtr, ByVal wMsgFilterMin As Integer, ByVal wMsgFilterMax As Integer) As Boolean
    Private Declare Function TranslateMessage Lib "user32" (ByRef lpMsg As MSG) As Boolean
    Private Declare Auto Function DispatchMessage Lib "user32" (ByRef lpMsg As MSG) As IntPtr
    Private Declare Sub PostQuitMessage Lib "user32" (ByVal nExitCode As Integer)
    Private Declare Function GetStockObject Lib "gdi32" (ByVal nIndex As Integer) As IntPtr
    Private Declare Auto Function MessageBox Lib "user32" (ByVal hWnd As IntPtr, ByVal lpText As String, ByVal lpCaption As String, ByVal wType As Integer) As Integer
    Private Declare Function SetFocus Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    Private Declare Auto Function DefWindowProc Lib "user32" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    Private Declare Function DestroyWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
    Private Declare Function GetLastError Lib "kernel32.dll" () As Integer
    <DllImport("user32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function UnregisterClass(ByVal lpClassName As String, ByVal hInstance As IntPtr) As Integer
    End Function
    Private Declare Function EnumWindows Lib "user32" _
       (ByVal lpEnumFunc As EnumWinProcDel, _
       ByVal lParam As IntPtr) As Integer


    Public Delegate Function EnumWinProcDel(ByVal lhWnd As IntPtr, _
            ByVal lParam As Integer) As Integer

    <DllImport("user32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetClassName(ByVal hwnd As IntPtr, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer
    End Function

    'An event to be raised when a message is received
    Public Event MessageReceived(ByVal Message As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr)

    Sub New()
        ' The same module handle is used for registration, window creation and UnregisterClass,
        ' and these must match for the class to be found and removed.
        hInstance = Marshal.GetHINSTANCE(GetType(MessageWindowClass).Module)
        With wndClass
            .cbSize = Marshal.SizeOf(wndClass)
            .style = CS_HREDRAW Or CS_VREDRAW
            .lpfnWndProc = AddressOf WndProc
            .cbClsExtra = 0
            .cbWndExtra = 0
            .hInstance = hInstance
            .hIcon = IntPtr.Zero
            .hIconSm = IntPtr.Zero
            .hCursor = IntPtr.Zero
            .hbrBackground = IntPtr.Zero
            .lpszMenuName = Nothing
            .lpszClassName = CLASS_NAME
        End With

        ' RegisterClassEx returns zero on failure; the result is kept in retVal but nothing here
        ' branches on it.
        retVal = RegisterClassEx(wndClass)

        ' No parent and no ShowWindow call here, so the window serves only as a message target;
        ' its handle feeds Handle, the duplicate check and cleanup.
        hWnd = CreateWindowEx(0, CLASS_NAME, APP_TITLE, WS_OVERLAPPEDWINDOW, 0, 0, 640, 480, IntPtr.Zero, IntPtr.Zero, hInstance, IntPtr.Zero)
        mWindowHandle = hWnd
    End Sub

    ''' <summary>
    ''' Runs on the thread that created the window, whenever that thread's message loop dispatches
    ''' to it; the IntPtr returned becomes the result seen by a sender using SendMessage.
    ''' </summary>
    Private Function WndProc(ByVal hWnd As IntPtr, ByVal Message As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        Select Case Message
            ' In VB an empty Case still matches and leaves the Select, so these three messages
            ' return Nothing (zero) without reaching DefWindowProc.
            Case WM_LBUTTONDOWN

            Case WM_RBUTTONDOWN

            Case WM_DESTROY

            Case MSG_TYPE.FL_Another_App
                ' Handlers run synchronously before the zero result goes back to the sender.
                RaiseEvent MessageReceived(Message, wParam, lParam)
                Return Nothing
            ' Bitmap_Task_NewTask (15554) and Bitmap_Task_Kill (15560) are not listed here and
            ' fall outside 16000 To 16005, so they go to DefWindowProc.
            Case MSG_TYPE.Bitmap_Task_Aborted, MSG_TYPE.Bitmap_Task_Completed, MSG_TYPE.Bitmap_Task_Update, MSG_TYPE.Bitmap_Task_Handle
                RaiseEvent MessageReceived(Message, wParam, lParam)
                Return Nothing
            Case MSG_TYPE.FL_BringToTop
                RaiseEvent MessageReceived(Message, wParam, lParam)
                Return Nothing
            Case MSG_TYPE.IsFLInStandbyMode
                ' Answered directly with no event: a SendMessage caller gets 1 while
                ' gVars.InStandbyMode is true and 0 otherwise.
                If gVars.InStandbyMode Then
                    Return New IntPtr(1)
                Else
                    Return IntPtr.Zero
                End If
            Case MSG_TYPE.FL_Event_Finished
                RaiseEvent MessageReceived(Message, wParam, lParam)
                Return Nothing
            Case MSG_TYPE.FL_ChangeChannel
                RaiseEvent MessageReceived(Message, wParam, lParam)
                Return Nothing
            ' Covers the SEARCH_TASK values 16001 to 16004, and also accepts 16000 and 16005.
            Case 16000 To 16005
                RaiseEvent MessageReceived(Message, wParam, lParam)
                Return Nothing
            Case Else
                Return DefWindowProc(hWnd, Message, wParam, lParam)
        End Select
    End Function

    ''' <summary>
    ''' Zero when CreateWindowEx failed.
    ''' </summary>
    Public ReadOnly Property Handle() As IntPtr
        Get
            Return mWindowHandle
        End Get
    End Property

    Public Sub CloseMessageWindow()
        ' Nothing converts to IntPtr.Zero here, so destruction is skipped only when no window was
        ' created.
        If mWindowHandle <> Nothing Then
            DebugOutput("destroying message window")
            DestroyWindow(mWindowHandle)
        End If

        ' Runs even when no window exists, using the same name and module handle as the
        ' registration.
        retVal = UnregisterClass(CLASS_NAME, hInstance)

    End Sub

    Dim mAnotherWindowExists As Boolean
    ''' <summary>
    ''' Each read enumerates the windows again, so the result reflects the moment of the call.
    ''' </summary>
    Public ReadOnly Property AnotherInstanceIsRunning() As Boolean
        Get
            Dim EnumProc As EnumWinProcDel

            EnumProc = New EnumWinProcDel(AddressOf Me.EnumWinProc)
            ' Reset first because EnumWinProc only ever sets the flag to True.
            mAnotherWindowExists = False
            ' EnumWindows calls EnumWinProc synchronously for each top-level window, so the flag
            ' is final once it returns; the local EnumProc keeps the delegate alive for the
            ' duration of the call.
            Call EnumWindows(EnumProc, Nothing)

            Return mAnotherWindowExists
        End Get
    End Property

    ''' <summary>
    ''' Returning 0 tells EnumWindows to stop at the first match, and 1 to continue.
    ''' </summary>
    Private Function EnumWinProc(ByVal lhWnd As IntPtr, ByVal lParam As Integer) As Integer
        Dim fRet As Integer
        Dim sClassName As New StringBuilder(256) 'Windows class names are limited to 256chars.
        Call GetClassName(lhWnd, sClassName, 256 - 1) 'Last char reserved for the terminating null.

        ' The own-handle test leaves this process's window out, so with two processes running,
        ' each one sees only the other's window and reports True.
        If sClassName.ToString = CLASS_NAME AndAlso lhWnd <> mWindowHandle Then
            mAnotherWindowExists = True
            fRet = 0
        Else
            fRet = 1
        End If

        Return fRet
    End Function

    ''' <summary>
    ''' Any exception from cleanup is swallowed so that it cannot escape the finalizer.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Try
            If mWindowHandle <> Nothing Then CloseMessageWindow()
        Catch ex As Exception
        End Try
    End Sub
End Class
