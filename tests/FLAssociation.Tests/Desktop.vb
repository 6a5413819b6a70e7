' Test helpers that reach outside the process under test: another process's window on the X display,
' and the rights this process runs with.

''' <summary>Finds a top-level window of another process by title and asks it to close, as a window
''' manager's close button does (WM_DELETE_WINDOW).</summary>
Friend Module X11
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal display As IntPtr, ByVal w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11.so.6" (ByVal display As IntPtr, ByVal w As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Function XFree Lib "libX11.so.6" (ByVal data As IntPtr) As Integer
    Private Declare Ansi Function XInternAtom Lib "libX11.so.6" (ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Integer) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal display As IntPtr, ByVal w As IntPtr, ByVal propagate As Integer, ByVal mask As IntPtr, ByVal ev() As Long) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal display As IntPtr) As Integer

    Friend Function WaitForWindow(title As String, timeoutMs As Integer) As IntPtr
        Dim until As Date = Now.AddMilliseconds(timeoutMs)
        Do
            Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
            Try
                Dim w As IntPtr = Find(d, XDefaultRootWindow(d), title)
                If w <> IntPtr.Zero Then Return w
            Finally
                XCloseDisplay(d)
            End Try
            Threading.Thread.Sleep(200)
        Loop While Now < until
        Return IntPtr.Zero
    End Function

    Private Function Find(d As IntPtr, w As IntPtr, title As String) As IntPtr
        Dim name As IntPtr
        If XFetchName(d, w, name) <> 0 AndAlso name <> IntPtr.Zero Then
            Dim s As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(name)
            XFree(name)
            If s = title Then Return w
        End If
        Dim root, parent, children As IntPtr, count As Integer
        If XQueryTree(d, w, root, parent, children, count) = 0 Then Return IntPtr.Zero
        Try
            For i As Integer = 0 To count - 1
                Dim found As IntPtr = Find(d, Runtime.InteropServices.Marshal.ReadIntPtr(children, i * IntPtr.Size), title)
                If found <> IntPtr.Zero Then Return found
            Next
        Finally
            If children <> IntPtr.Zero Then XFree(children)
        End Try
        Return IntPtr.Zero
    End Function

    Friend Sub Close(w As IntPtr)
        Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' XClientMessageEvent in a 24-long XEvent: type, serial, send_event, display, window,
        ' message_type, format, data.l(0..4).
        Dim ev(23) As Long
        ev(0) = 33                                  ' ClientMessage
        ev(2) = 1
        ev(3) = d.ToInt64()
        ev(4) = w.ToInt64()
        ev(5) = XInternAtom(d, "WM_PROTOCOLS", 0).ToInt64()
        ev(6) = 32
        ev(7) = XInternAtom(d, "WM_DELETE_WINDOW", 0).ToInt64()
        XSendEvent(d, w, 0, IntPtr.Zero, ev)
        XFlush(d)
        XCloseDisplay(d)
    End Sub
End Module

''' <summary>While it lives, this process runs without administrator rights: under Mono those are
''' root's, so a test run as root sets its effective user to nobody, and back.</summary>
Friend Class NotAdministrator
    Implements IDisposable
    Private Declare Function geteuid Lib "libc" () As Integer
    Private Declare Function seteuid Lib "libc" (ByVal uid As Integer) As Integer
    Private ReadOnly mWasRoot As Boolean

    Friend Sub New()
        mWasRoot = (geteuid() = 0)
        If mWasRoot Then Assert.Equal(0, seteuid(65534))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mWasRoot Then seteuid(0)
    End Sub
End Class
