' Renders one drawing file through an FL channel, then collects a bitmap handle and the drawing's
' text, and reports back to a parent window by posting a message whose wParam is the item's index.
' The constructor only stores the window handle, channel, file name, index and log path. The
' caller then sets IsDebug if logging is wanted and calls GetBitmap. GetBitmap draws the file and
' fetches the bitmap into mBMPHandle. It then uses GetTextFromFile to walk the file's text and
' block entities into mSearchString. When the completion or failure message arrives, the owner
' reads BitmapHandle, TextInFile and GalriNexMayHaveCrashed.
Imports System.Threading
Imports System.Text

Public Class FLBitmapThreadClass
    Private mFileName As String
    Private mIndex As Integer
    Private mFLChannel As Integer
    ''' <summary>
    ''' Set only when GetBitmap catches an exception, and read through GalriNexMayHaveCrashed once
    ''' the failure message has been posted.
    ''' </summary>
    Private mGalriNexMayHaveCrashed As Boolean = False
    Private mBitmap As Bitmap
    ''' <summary>
    ''' Reset to IntPtr.Zero at the start of each GetBitmap call, and changed only if GetDwgBitMap
    ''' writes to it.
    ''' </summary>
    Private mBMPHandle As IntPtr
    Private mMainHwnd As IntPtr
    Private mSearchString As String
    Private mLogFile As String
    Private mIsDebug As Boolean

    'Specific windows message constants for this app.
    Private Enum MSG_TYPE
        ''' <summary>
        ''' Consecutive codes 15557 through 15561; GetBitmap posts the codes from Module1.MSG_TYPE
        ''' rather than these.
        ''' </summary>
        TASK_COMPETED = 15557
        TASK_ABORTED = TASK_COMPETED + 1
        TASK_UPDATE = TASK_ABORTED + 1
        Task_Kill = TASK_UPDATE + 1
        TASK_HWND = Task_Kill + 1
    End Enum

    ''' <summary>
    ''' Only stores its arguments; no drawing work starts until GetBitmap is called.
    ''' </summary>
    Public Sub New(ByVal MainHwnd As IntPtr, ByVal FLChannel As Integer, ByVal FileName As String, ByVal Index As Integer, ByVal LogFile As String)

        mFileName = FileName
        mIndex = Index
        mMainHwnd = MainHwnd
        mFLChannel = FLChannel
        mLogFile = LogFile


    End Sub

    Public Property IsDebug() As Boolean
        Get
            Return mIsDebug
        End Get
        Set(ByVal Value As Boolean)
            mIsDebug = Value
        End Set
    End Property

    Public ReadOnly Property BitmapHandle() As IntPtr
        Get
            Return mBMPHandle
        End Get
    End Property

    Public ReadOnly Property GalriNexMayHaveCrashed() As Boolean
        Get
            Return mGalriNexMayHaveCrashed
        End Get
    End Property
    Public ReadOnly Property TextInFile() As String
        Get
            Return mSearchString
        End Get
    End Property
    Public Sub GetBitmap()
        'Get the bitmap handle and send back to parent form.
        Dim retVal As Integer

        Try
            LogMyProgress("In GetBitmap: " & mFileName)
            mBMPHandle = IntPtr.Zero
            LogMyProgress("Before DrawDwgFile")
            retVal = DrawDwgFile(mFLChannel, mFileName)
            ' Any non-negative result from DrawDwgFile counts as drawn; on a negative result the
            ' bitmap and text steps are skipped, yet the completion message below is still posted
            ' with the handle left at zero.
            If retVal > -1 Then
                LogMyProgress("Before GetDwgBitMap")
                retVal = GetDwgBitMap(mFLChannel, mBMPHandle)
                mSearchString = GetTextFromFile()
            Else
            End If
            LogMyProgress("Posting Complete message - mMainHwnd: " & mMainHwnd.ToString)
            'Post a message, indicating completion.
            PostMessage(mMainHwnd, Module1.MSG_TYPE.Task_IN_Completed, New IntPtr(mIndex), IntPtr.Zero)
            LogMyProgress("GetBitmap: posted OK")
        Catch ex As Exception
            LogMyProgress("GetBitmap error: " & ex.Message)
            mGalriNexMayHaveCrashed = True
            ' The failure message carries the same index in wParam as the completion message, so
            ' the owner can match it to its item.
            PostMessage(mMainHwnd, Module1.MSG_TYPE.Task_IN_Failed, New IntPtr(mIndex), IntPtr.Zero)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the distinct texts separated by single spaces, with a space at each end, or an empty
    ''' string when no file is open or any exception is thrown.
    ''' </summary>
    Private Function GetTextFromFile() As String
        'Open drawing file and get text from model space only.

        If GetFLStatus(mFLChannel, FLParam.FL_FILEOPENED) <> 1 Then
            Return ""
        End If

        Dim retVal As Integer, BlkVal As Integer, retAttr As Integer
        Dim EntText As New StringBuilder(0)
        Dim sCurrentEntInfo As String
        sCurrentEntInfo = ""

        Try


            'Get all of the text entities.
            retVal = GetFirstEntity(mFLChannel, "MTEXT TEXT INSERT", "*")
            ' Walks entities with GetFirstEntity and GetNextEntity until a result below 1, reading
            ' each entity's type through tag "0".
            Do While retVal >= 1
                Dim EntType As New StringBuilder(100)
                GetEntityInfoByTag(mFLChannel, "0", EntType)
                LogMyProgress("mFileName: " & mFileName & ", EntType: " & EntType.ToString)

                If EntType.ToString <> "" Then
                    'Get the actual text from the drawing entity.
                    Select Case EntType.ToString
                        Case "TEXT", "MTEXT", "INSERT"
                            If EntType.ToString <> "INSERT" Then
                                EntText = New StringBuilder(256)
                                GetEntityInfoByTag(mFLChannel, "1", EntText)
                            Else
                                Dim EName As New StringBuilder(256)
                                GetEntityInfoByTag(mFLChannel, "2", EName)

                                'Retrieve all of the available attributes for this block.
                                BlkVal = LoadBlockInsertAttributes(mFLChannel)
                                LogMyProgress("LoadBlks: " & BlkVal)
                                ' For a block insert, attributes are read only when
                                ' LoadBlockInsertAttributes returns a positive count; each
                                ' non-empty attribute value replaces EntText, so only the last
                                ' non-empty one is added for this insert.
                                If BlkVal > 0 Then
                                    Dim Attrib As New StringBuilder(256)
                                    Dim AttrVal As New StringBuilder(256)
                                    retAttr = GetFirstEntityData(mFLChannel, Attrib, AttrVal)
                                    LogMyProgress("retAttr: " & retAttr)
                                    Do While retAttr >= 1
                                        LogMyProgress("Value: " & AttrVal.ToString)
                                        'prepare the next string.
                                        If AttrVal.ToString <> "" Then
                                            ' A copy: AttrVal is cleared for the next attribute below.
                                            EntText = New StringBuilder(AttrVal.ToString)
                                        End If
                                        ' Both buffers are emptied so each GetNextEntityData call
                                        ' starts from empty strings.
                                        Attrib.Length = 0
                                        AttrVal.Length = 0
                                        retAttr = GetNextEntityData(mFLChannel, Attrib, AttrVal)
                                        LogMyProgress("retAttr: " & retAttr.ToString)
                                    Loop
                                End If
                            End If

                        Case Else
                            'do nothing.
                    End Select
                End If
                ' The padding spaces make the check match whole entries: " A " plus "B" gives " A
                ' B ", and a later "A" is found by InStr and skipped.
                If EntText.ToString <> "" Then
                    If sCurrentEntInfo = "" Then
                        sCurrentEntInfo = " " & EntText.ToString & " "
                    ElseIf InStr(sCurrentEntInfo, " " & EntText.ToString & " ") = 0 Then
                        'Add this text to the total.
                        sCurrentEntInfo = sCurrentEntInfo & EntText.ToString & " "
                    End If
                End If

                retVal = GetNextEntity(mFLChannel)
                LogMyProgress("GetNextEntity retVal: " & retVal)
            Loop

            Return sCurrentEntInfo

        Catch ex As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Writes only when IsDebug is set; the literal string is interned, so every instance locks the
    ''' same object, and a line is silently dropped if the lock isn't taken within 1000 ms.
    ''' </summary>
    Public Sub LogMyProgress(ByVal ProgressStr As String, Optional ByVal NewLog As Boolean = False)
        Dim fs As IO.FileStream
        If mIsDebug = True Then
            Try
                Dim strLock As String = "Try Lock"
                If Monitor.TryEnter(strLock, 1000) Then
                    ' A failed delete is ignored, and the line is then appended to the old file.
                    If NewLog = True Then
                        'Create a new logfile.
                        'Delete old LogFile if Exists.
                        If IO.File.Exists(mLogFile) Then
                            Try
                                IO.File.Delete(mLogFile)
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    fs = New IO.FileStream(mLogFile, IO.FileMode.OpenOrCreate)
                    Dim sr As New IO.StreamWriter(fs)
                    ' OpenOrCreate keeps any existing content, so seeking to the end first makes
                    ' each call append one line; closing the writer flushes it.
                    fs.Seek(0, IO.SeekOrigin.End)
                    sr.WriteLine(ProgressStr)
                    sr.Close()
                    fs.Close()
                    Monitor.Exit(strLock)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
