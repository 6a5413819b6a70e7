Imports System.Runtime.InteropServices

''' <summary>
''' Looks at the top-level windows of the test's X display, for a program run in a process of its own
''' (whose message box a WinForms timer of this process cannot reach): finds one by title, lists the names
''' of its child windows, and closes it as a window manager would (WM_DELETE_WINDOW).
''' </summary>
Friend NotInheritable Class X11
    Implements IDisposable

    Private Declare Function XOpenDisplay Lib "libX11" (name As IntPtr) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11" (d As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11" (d As IntPtr, w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef n As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11" (d As IntPtr, w As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Function XFree Lib "libX11" (p As IntPtr) As Integer
    Private Declare Function XInternAtom Lib "libX11" (d As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11" (d As IntPtr, w As IntPtr, propagate As Boolean, mask As IntPtr, ByRef ev As ClientMessage) As Integer
    Private Declare Function XFlush Lib "libX11" (d As IntPtr) As Integer
    Private Declare Function XCloseDisplay Lib "libX11" (d As IntPtr) As Integer

    <StructLayout(LayoutKind.Explicit, Size:=192)>
    Private Structure ClientMessage
        <FieldOffset(0)> Public type As Integer
        <FieldOffset(32)> Public window As IntPtr
        <FieldOffset(40)> Public messageType As IntPtr
        <FieldOffset(48)> Public format As Integer
        <FieldOffset(56)> Public data0 As IntPtr
    End Structure

    Private ReadOnly D As IntPtr = XOpenDisplay(IntPtr.Zero)

    Private Function Children(w As IntPtr) As IntPtr()
        Dim root, parent, list As IntPtr, n As Integer
        If XQueryTree(D, w, root, parent, list, n) = 0 Then Return {}
        Dim r(n - 1) As IntPtr
        If n > 0 Then Marshal.Copy(list, r, 0, n) : XFree(list)
        Return r
    End Function

    Private Function Name(w As IntPtr) As String
        Dim p As IntPtr
        If XFetchName(D, w, p) = 0 OrElse p = IntPtr.Zero Then Return ""
        Dim s = Marshal.PtrToStringAnsi(p)
        XFree(p)
        Return s
    End Function

    Private ReadOnly Before As New HashSet(Of IntPtr)(Children(XDefaultRootWindow(D)))

    ''' <summary>A top-level window with this title made since this object was, once it has child windows, waiting up to ms for it; Zero when none.</summary>
    Public Function Find(title As String, ms As Integer) As IntPtr
        Dim watch = Stopwatch.StartNew()
        Do
            ' A window manager puts each top-level window in a frame of its own: look one level down too.
            For Each w In Children(XDefaultRootWindow(D)).SelectMany(Function(t) Children(t).Prepend(t))
                If Not Before.Contains(w) AndAlso Name(w) = title AndAlso Names(w).Count > 0 Then Return w
            Next
            Threading.Thread.Sleep(50)
        Loop While watch.ElapsedMilliseconds < ms
        Return IntPtr.Zero
    End Function

    ''' <summary>Names of the window's descendants, in tree order.</summary>
    Public Function Names(w As IntPtr) As List(Of String)
        Dim r As New List(Of String)
        For Each c In Children(w)
            If Name(c) <> "" Then r.Add(Name(c))
            r.AddRange(Names(c))
        Next
        Return r
    End Function

    Public Sub Close(w As IntPtr)
        Dim ev As New ClientMessage With {.type = 33, .window = w, .format = 32,
            .messageType = XInternAtom(D, "WM_PROTOCOLS", False), .data0 = XInternAtom(D, "WM_DELETE_WINDOW", False)}
        XSendEvent(D, w, False, IntPtr.Zero, ev)
        XFlush(D)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        XCloseDisplay(D)
    End Sub
End Class
