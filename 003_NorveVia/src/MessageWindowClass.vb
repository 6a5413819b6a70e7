''' <summary>
''' Creates a hidden top-level Win32 window of its own registered class and turns the high-numbered
''' messages it receives into a .NET event. The constructor first creates a Control, then registers
''' the class with WndProc as its window procedure and creates the window, whose handle the Handle
''' property exposes so other code can send or post messages to it. WndProc passes message numbers
''' up to 1100 to DefWindowProc and raises MessageReceived for larger ones, first moving the call
''' onto the Control's thread with BeginInvoke when needed. CloseMessageWindow, also reached from
''' Finalize, destroys the window and unregisters the class.
''' </summary>
Public Class MessageWindowClass

    'Originally obtained from MSDN website:
    'How to subclass a window to handle messages in Visual Basic .NET
    'http://support.microsoft.com/kb/299273

    '---------------------------------------------------------------------------------------------------------
    'Declare all the necessary variables:
    '---------------------------------------------------------------------------------------------------------

    Private wndClass As WNDCLASSEX
    Private hWnd As IntPtr
    Private retVal As Integer
    Private currentMessage As MSG
    Private hInstance As IntPtr

    ''' <summary>
    ''' Copy of the handle returned by CreateWindowEx; it stays IntPtr.Zero if creation failed,
    ''' which CloseMessageWindow and Finalize test before destroying anything.
    ''' </summary>
    Private mWindowHandle As IntPtr
    ''' <summary>
    ''' Used only for its thread: InvokeRequired and BeginInvoke in WndProc compare against and
    ''' marshal to the thread that ran the constructor.
    ''' </summary>
    Private mOwner As Control

    ''' <summary>
    ''' Raised only from WndProc, only for message numbers above 1100, and only on mOwner's thread.
    ''' </summary>
    Public Event MessageReceived(ByVal Message As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr)

    Private Const CLASS_NAME As String = "FL15_CREATE_BM"
    Private Const APP_TITLE As String = "API Window from VB.NET"

    Private Const WS_CAPTION As Integer = &HC00000
    Private Const WS_MAXIMIZEBOX As Integer = &H10000
    Private Const WS_MINIMIZEBOX As Integer = &H20000
    Private Const WS_OVERLAPPED As Integer = &H0
    Private Const WS_SYSMENU As Integer = &H80000
    Private Const WS_THICKFRAME As Integer = &H40000
    ''' <summary>
    ''' ORing the flags gives &amp;H0 Or &amp;HC00000 Or &amp;H80000 Or &amp;H40000 Or &amp;H20000
    ''' Or &amp;H10000 = &amp;HCF0000.
    ''' </summary>
    Private Const WS_OVERLAPPEDWINDOW As Integer = _
        (WS_OVERLAPPED Or WS_CAPTION Or WS_SYSMENU Or WS_THICKFRAME Or WS_MINIMIZEBOX Or WS_MAXIMIZEBOX)

    Private Const CS_HREDRAW As Integer = 2
    Private Const CS_VREDRAW As Integer = 1
    Private Const IDI_APPLICATION As Integer = &H7F00S
    Private Const IDC_ARROW As Integer = &H7F00S
    Private Const LTGRAY_BRUSH As Integer = 1
    Private Const SW_SHOWNORMAL As Integer = 1
    Private Const WM_DESTROY As Integer = 2
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_RBUTTONDOWN As Integer = &H204
    Private Const MB_OK As Integer = 0

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Auto)> _
    Private Structure WNDCLASSEX
        Dim cbSize As Integer
        Dim style As Integer
        Dim lpfnWndProc As WndProcDelgate
        Dim cbClsExtra As Integer
        Dim cbWndExtra As Integer
        Dim hInstance As IntPtr
        Dim hIcon As IntPtr
        Dim hCursor As IntPtr
        Dim hbrBackground As IntPtr
        Dim lpszMenuName As String
        Dim lpszClassName As String
        Dim hIconSm As IntPtr
    End Structure

    Private Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Auto)> _
    Private Structure MSG
        Dim hWnd As IntPtr
        Dim Message As Integer
        Dim wParam As IntPtr
        Dim lParam As IntPtr
        Dim time As Integer
        Dim pt As POINTAPI
    End Structure

    ''' <summary>
    ''' Matches the native window procedure signature; BeginInvoke in WndProc also uses this type to
    ''' call WndProc again on the owner thread.
    ''' </summary>
    Private Delegate Function WndProcDelgate _
    (ByVal hWnd As IntPtr, _
     ByVal Message As Integer, _
     ByVal wParam As IntPtr, _
     ByVal lParam As IntPtr) _
     As IntPtr

    'Declare API functions that are not included in the .NET Framework
    Private Declare Auto Function LoadCursor Lib "user32" _
    (ByVal hInstance As IntPtr, _
     ByVal lpCursorName As IntPtr) As IntPtr

    Private Declare Auto Function LoadIcon Lib "user32" _
    (ByVal hInstance As IntPtr, _
     ByVal lpIconName As IntPtr) As IntPtr

    Private Declare Auto Function RegisterClassEx Lib "user32" _
    (ByRef pcWndClassEx As WNDCLASSEX) As Integer

    Private Declare Auto Function CreateWindowEx Lib "user32" _
    (ByVal dwExStyle As Integer, _
     ByVal lpClassName As String, _
     ByVal lpWindowName As String, _
     ByVal dwStyle As Integer, _
     ByVal x As Integer, _
     ByVal y As Integer, _
     ByVal nWidth As Integer, _
     ByVal nHeight As Integer, _
     ByVal hWndParent As IntPtr, _
     ByVal hMenu As IntPtr, _
     ByVal hInstance As IntPtr, _
     ByVal lpParam As IntPtr) _
     As IntPtr

    Private Declare Function ShowWindow Lib "user32" _
    (ByVal hWnd As IntPtr, _
     ByVal nCmdShow As Integer) As Boolean

    Private Declare Function UpdateWindow Lib "user32" _
    (ByVal hWnd As IntPtr) As Boolean

    Private Declare Auto Function GetMessage Lib "user32" _
    (ByRef lpMsg As MSG, _
     ByVal hWnd As IntPtr, _
     ByVal wMsgFilterMin As Integer, _
     ByVal wMsgFilterMax As Integer) As Boolean

    Private Declare Function TranslateMessage Lib "user32" _
    (ByRef lpMsg As MSG) As Boolean

    Private Declare Auto Function DispatchMessage Lib "user32" _
    (ByRef lpMsg As MSG) As IntPtr

    Private Declare Sub PostQuitMessage Lib "user32" _
    (ByVal nExitCode As Integer)

    Private Declare Function GetStockObject Lib "gdi32" _
    (ByVal nIndex As Integer) As IntPtr

    Private Declare Auto Function MessageBox Lib "user32" _
    (ByVal hWnd As IntPtr, _
     ByVal lpText As String, _
     ByVal lpCaption As String, _
     ByVal wType As Integer) As Integer

    Private Declare Function SetFocus Lib "user32" _
    (ByVal hWnd As IntPtr) As IntPtr

    Private Declare Auto Function DefWindowProc Lib "user32" _
    (ByVal hWnd As IntPtr, _
     ByVal wMsg As Integer, _
     ByVal wParam As IntPtr, _
     ByVal lParam As IntPtr) _
     As IntPtr

    Public Sub New()

        ' The user32 stand-in runs the window procedure on the posting thread. A message posted from
        ' another thread is handed to the thread that made this window, where Windows queues it.
        mOwner = New Control
        ' Creating the control here ties it to the constructing thread, which WndProc relies on
        ' when it decides whether to marshal.
        mOwner.CreateControl()

        'Let this object be a receiver of messages
        hInstance = Runtime.InteropServices.Marshal.GetHINSTANCE( _
           GetType(MessageWindowClass).Module)


        With wndClass
            ' Measured on the marshaled layout, where the delegate and strings count as pointers,
            ' not on the managed structure.
            .cbSize = Runtime.InteropServices.Marshal.SizeOf(wndClass)
            .style = (CS_HREDRAW Or CS_VREDRAW)
            ' Native code keeps only a function pointer; holding the delegate in the wndClass
            ' field keeps it referenced for as long as this object lives.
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

        retVal = RegisterClassEx(wndClass)

        ' The class has no WS_VISIBLE style and this class never calls ShowWindow, so the 640 by
        ' 480 window stays hidden and serves only as a message target.
        hWnd = CreateWindowEx( _
            0, _
            CLASS_NAME, _
            APP_TITLE, _
            WS_OVERLAPPEDWINDOW, _
            0, _
            0, _
            640, _
            480, _
            IntPtr.Zero, _
            IntPtr.Zero, _
            hInstance, _
            IntPtr.Zero)

        ' the window handle is used to access the window
        ' and receive messages.


        mWindowHandle = hWnd


    End Sub

    Private Function WndProc(ByVal hWnd As IntPtr, ByVal Message As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

        'Receives the messages.

        If Message > 1100 Then
            ' A call arriving on a thread other than the constructor's is re-queued to that thread
            ' with the same four arguments, and this call returns zero at once without raising the
            ' event.
            If mOwner.InvokeRequired Then
                ' For example, message 1200 arriving on a worker thread returns IntPtr.Zero here;
                ' the queued WndProc then runs on the owner thread, finds InvokeRequired false,
                ' and raises MessageReceived with 1200.
                mOwner.BeginInvoke(New WndProcDelgate(AddressOf WndProc), hWnd, Message, wParam, lParam)
                Return IntPtr.Zero
            End If
            ' wParam is logged as an index. After the event the function reaches its end without a
            ' Return, so it yields the IntPtr default, IntPtr.Zero.
            LogObj.LogProgress("    WndProc - RaiseEvent MessageReceived: " & Message.ToString & " for index: " & wParam.ToString, False)
            RaiseEvent MessageReceived(Message, wParam, lParam)
        Else
            ' Lower message numbers, including creation and destruction messages, get the default
            ' handling Windows needs to build and tear down the window.
            Return DefWindowProc(hWnd, Message, wParam, lParam)
        End If


    End Function

    Public ReadOnly Property Handle() As IntPtr
        Get
            Return mWindowHandle
        End Get
    End Property

    Public Sub CloseMessageWindow()
        ' Destroying the window comes first because Windows refuses to unregister a class while a
        ' window of that class still exists.
        If mWindowHandle <> IntPtr.Zero Then
            DestroyWindow(mWindowHandle)
        End If
        ' Uses the same class name and module instance as RegisterClassEx, so it removes the class
        ' registered in the constructor.
        retVal = UnregisterClass(CLASS_NAME, hInstance)
    End Sub

    Protected Overrides Sub Finalize()
        'The compiler automatically translates this method to the Finalize 
        'method, the override of the Object's Finalize method.
        Try
            ' Any exception is swallowed, so a failure during cleanup at finalization cannot
            ' escape the finalizer thread.
            If mWindowHandle <> IntPtr.Zero Then CloseMessageWindow()
        Catch ex As Exception
        End Try
    End Sub

    <Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function GetLastError() As Integer
    End Function

    <Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function DestroyWindow(ByVal hWnd As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Declared without Auto and aliased to the A entry point, so the class name is passed as ANSI
    ''' text.
    ''' </summary>
    Private Declare Function UnregisterClass Lib "user32.dll" Alias "UnregisterClassA" _
    (ByVal lpClassName As String, _
     ByVal hInstance As IntPtr) _
     As Integer

End Class
