' Creates a small native window whose procedure records every message numbered above 1100, with
' its wParam and lParam, in Messages. A test passes Handle to the program and reads what was
' posted with Got. The window class is registered on the first Create only, and each Create makes
' a new window and empties Messages. PostMessage and the atom calls let a test post messages and
' pass strings as global atoms. Messages is locked on every access because the window procedure
' and the test may run on different threads.
Imports System.Runtime.InteropServices

''' <summary>
''' A window of the caller (as 005 IxriVio has one), made through the user32 stand-in: it keeps the
''' messages NorveVia posts to it. Also the caller's atom and post calls.
''' </summary>
Public Class Receiver
    ''' <summary>
    ''' Sequential layout marshals the fields in their declared order, matching the class record
    ''' that RegisterClassEx reads.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure WNDCLASSEX
        Dim cbSize As Integer
        Dim style As Integer
        ''' <summary>
        ''' Marshalled as a function pointer, which native code calls for each message.
        ''' </summary>
        Dim lpfnWndProc As WndProcDelegate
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
    Private Delegate Function WndProcDelegate(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    ''' <summary>
    ''' The A aliases mark the ANSI entry points, so String arguments are marshalled as ANSI text.
    ''' </summary>
    Private Declare Function RegisterClassEx Lib "user32" Alias "RegisterClassExA" (ByRef wc As WNDCLASSEX) As UShort
    Private Declare Function CreateWindowEx Lib "user32" Alias "CreateWindowExA" (ByVal ExStyle As Integer, ByVal ClassName As String, ByVal Title As String, ByVal Style As Integer, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal Parent As IntPtr, ByVal Menu As IntPtr, ByVal Inst As IntPtr, ByVal Param As IntPtr) As IntPtr
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    Public Declare Function GlobalAddAtom Lib "kernel32" Alias "GlobalAddAtomA" (ByVal Name As String) As UShort
    Public Declare Function GlobalGetAtomName Lib "kernel32" Alias "GlobalGetAtomNameA" (ByVal Atom As UShort, ByVal Buffer As System.Text.StringBuilder, ByVal Size As Integer) As Integer

    ''' <summary>
    ''' The delegate is held in a shared field so it is not garbage collected while native code
    ''' still holds the pointer made from it.
    ''' </summary>
    Private Shared Proc As WndProcDelegate = AddressOf WndProc
    Private Shared Registered As Boolean
    ''' <summary>(message, wParam, lParam) in the order they came.</summary>
    Public Shared Messages As New List(Of Tuple(Of Integer, Long, Long))
    Public Shared Handle As IntPtr

    Private Shared Function WndProc(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        ' Messages numbered 1100 or below are dropped and never reach Messages.
        If Msg > 1100 Then
            SyncLock Messages
                Messages.Add(Tuple.Create(Msg, wParam.ToInt64, lParam.ToInt64))
            End SyncLock
        End If
        ' Returns zero for every message, with no default processing.
        Return IntPtr.Zero
    End Function

    Public Shared Function Create() As IntPtr
        If Not Registered Then
            Dim wc As New WNDCLASSEX With {.lpfnWndProc = Proc, .lpszClassName = "NORVEVIA_TEST_CALLER"}
            ' cbSize must equal the marshalled size of the structure; the field values do not
            ' affect that size.
            wc.cbSize = Marshal.SizeOf(wc)
            ' Registration happens only on the first Create; later calls reuse the class by its
            ' name.
            RegisterClassEx(wc)
            Registered = True
        End If
        ' Each call makes a new window and replaces Handle.
        Handle = CreateWindowEx(0, "NORVEVIA_TEST_CALLER", "caller", 0, 0, 0, 10, 10, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
        ' Cleared after the new window exists, so messages from an earlier test are gone.
        SyncLock Messages
            Messages.Clear()
        End SyncLock
        Return Handle
    End Function

    ''' <summary>
    ''' Returns a copy of the messages with this number, in arrival order. It is built under the
    ''' lock, so the list cannot change while it is being read.
    ''' </summary>
    Public Shared Function Got(ByVal Msg As Integer) As List(Of Tuple(Of Integer, Long, Long))
        SyncLock Messages
            Return Messages.Where(Function(m) m.Item1 = Msg).ToList()
        End SyncLock
    End Function
End Class
