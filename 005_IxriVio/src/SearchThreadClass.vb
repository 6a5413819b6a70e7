' Walks a directory tree, or every logical drive when the path is "All", for files matching a
' wildcard filter, and reports progress by posting Win32 messages to MsgWindow. GetMatchingFiles
' is the entry point, and Quit may be called meanwhile to stop the walk. Each status text and each
' file path is copied to unmanaged Unicode memory, and its pointer is sent as wParam. The walk
' ends with TASK_COMPETED or TASK_ABORTED.
Imports System.Windows.Forms
Imports System.Console
Imports System.IO
Imports System.Runtime.InteropServices
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Public Class SearchThreadClass
    Private Const cSet As CharSet = CharSet.Unicode
    Private Const eSpell As Boolean = False
    Dim mSearchPath As String
    Dim mFilter As String
    Dim mStatus As String
    Dim mMainHwnd As IntPtr
    Dim mThisList As ListView
    Dim mNeedToQuit As Boolean
    Dim mStatusLabel As LabelItem

    Public Enum MSG_TYPE
        TASK_COMPETED = &H3E81
        TASK_ABORTED = &H3E82
        TASK_UPDATE = &H3E83
        TASK_ADDITEM = &H3E84
    End Enum

    Public Sub New(ByVal MainHwnd As IntPtr, ByVal ThisList As ListView, ByVal StatusLabel As LabelItem, ByVal SearchPath As String, ByVal Filter As String)
        mSearchPath = SearchPath
        mFilter = Filter
        mMainHwnd = MainHwnd
        mThisList = ThisList
        mStatusLabel = StatusLabel
    End Sub

    <Runtime.InteropServices.DllImport("user32.dll", CharSet:=CharSet.Unicode)> _
    Public Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Int32
    End Function

    Public Sub Quit()
        mNeedToQuit = True
    End Sub
    Public Sub GetMatchingFiles()
        Try
            ' "All" searches each root from GetLogicalDrives in turn. This loop does not check the
            ' quit flag.
            If mSearchPath = "All" Then
                Dim root As String
                Dim drives() As String = Directory.GetLogicalDrives
                For Each root In drives
                    GetFilesFromThisPath(mThisList, root, mFilter)
                Next
            Else
                GetFilesFromThisPath(mThisList, mSearchPath, mFilter)
            End If
            ' Also posted after Quit, because stopping only returns from the recursion.
            PostMessage(MsgWindow.Handle, MSG_TYPE.TASK_COMPETED, IntPtr.Zero, IntPtr.Zero)
        Catch Err As Exception
            ' Exceptions that escape, such as one from GetDirectories deeper in the recursion,
            ' post TASK_ABORTED before they are logged.
            PostMessage(MsgWindow.Handle, MSG_TYPE.TASK_ABORTED, IntPtr.Zero, IntPtr.Zero)
            HandleError(False, Err, "", "SearchForFilesForm.GetMatchingFiles")
        End Try
    End Sub
    Private Sub GetFilesFromThisPath(ByVal ThisList As ListView, ByVal thisPath As String, ByVal Filter As String)
        Dim Files() As String
        Try
            ' An unreadable directory is skipped with its whole subtree, and no message is sent.
            Files = Directory.GetFiles(thisPath, Filter)
        Catch
            Exit Sub
        End Try
        Console.WriteLine("The number of files matching " + Filter + "is {0}.", Files.Length)
        ' The pointer goes out in wParam. This method keeps no reference to the buffer after
        ' posting.
        Dim buffer As IntPtr = Marshal.StringToHGlobalUni("Searching: " + thisPath)
        PostMessage(MsgWindow.Handle, MSG_TYPE.TASK_UPDATE, buffer, IntPtr.Zero)
        For Each path As String In Files
            Dim buffer2 As IntPtr = Marshal.StringToHGlobalUni(path)
            PostMessage(MsgWindow.Handle, MSG_TYPE.TASK_ADDITEM, buffer2, IntPtr.Zero)
            ' The flag is checked after posting, so the item just sent is still delivered.
            If mNeedToQuit Then
                Exit Sub
            End If
        Next
        Dim subdir As String
        ' Depth-first order: a directory's files are reported before its subdirectories are
        ' entered.
        For Each subdir In Directory.GetDirectories(thisPath)
            If mNeedToQuit Then
                Exit Sub
            End If
            WriteLine(subdir)
            GetFilesFromThisPath(ThisList, subdir, Filter)
        Next subdir
    End Sub

End Class
