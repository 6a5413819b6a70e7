''' <summary>
''' Writes timestamped error entries and debug progress messages to two text log files, and can show
''' errors to the user through MsgBoxA. The HandleError overloads build one entry and write it to
''' both files. The error log restarts once it passes 200000 bytes, and the progress log once it
''' passes 20000000. LogProgress writes only to the progress log, and only while IsDebug is set. All
''' file access goes through WriteToFile, which appends to the file and restarts it when oversize.
''' InSilentMode suppresses every MsgBoxA call, including those reporting the logger's own failures.
''' </summary>
Public Class LoggingClass

    Private mErrorLogFile As String
    Private mProgressLogFile As String
    Private mIsDebug As Boolean
    Private mInSilentMode As Boolean

    ''' <summary>
    ''' This leaves both paths Nothing. Nothing compares equal to "" in VB, so HandleError and
    ''' LogProgress do nothing until ErrorLogFile and ProgressLogFile are set.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal ErrorLogFile As String, ByVal ProgressLogFile As String, ByVal InSilentMode As Boolean)
        mErrorLogFile = ErrorLogFile
        mProgressLogFile = ProgressLogFile
        mInSilentMode = InSilentMode
    End Sub

    Public Property ErrorLogFile() As String
        Get
            Return mErrorLogFile
        End Get
        Set(ByVal Value As String)
            mErrorLogFile = Value
        End Set
    End Property

    Public Property ProgressLogFile() As String
        Get
            Return mProgressLogFile
        End Get
        Set(ByVal Value As String)
            mProgressLogFile = Value
        End Set
    End Property

    Public Property InSilentMode() As Boolean
        Get
            Return mInSilentMode
        End Get
        Set(ByVal Value As Boolean)
            mInSilentMode = Value
        End Set
    End Property

    Public Property IsDebug() As Boolean
        Get
            Return mIsDebug
        End Get
        Set(ByVal Value As Boolean)
            mIsDebug = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is logged or shown when there is no error log path or no exception. The entry is the
    ''' date and time with " Error: " and the message, then a line holding " Debug: " and the full
    ''' exception text. It goes to the progress log too, even when IsDebug is off.
    ''' </summary>
    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal ex As Exception)

        If mErrorLogFile = "" Then Exit Sub
        If ex Is Nothing Then
            Exit Sub
        End If

        Try
            Dim LogStr = Now.ToShortDateString + " " + Now.ToShortTimeString

            LogStr = LogStr & " Error: " & ex.Message

            LogStr = LogStr & vbCrLf & " Debug: " & ex.ToString()
            LogStr = LogStr & vbCrLf

            If (DisplayMsg = True) And (InSilentMode = False) Then

                Dim StrToDisplay As String
                ' In debug mode the user sees the full exception text, including the stack trace;
                ' otherwise only the message.
                If (IsDebug = True) Then
                    StrToDisplay = ex.ToString
                Else
                    StrToDisplay = ex.Message
                End If
                MsgBoxA(StrToDisplay)
            End If

            WriteToFile(mErrorLogFile, LogStr, 200000)
            WriteToFile(mProgressLogFile, LogStr, 20000000)

        Catch ex2 As Exception
            If InSilentMode = False Then
                MsgBoxA(ex2.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Works like the two-argument overload, but a non-empty Procedure is inserted after the
    ''' timestamp as " Procedure: " followed by its name.
    ''' </summary>
    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal ex As Exception, ByVal Procedure As String)
        'Log error to log file
        If mErrorLogFile = "" Then Exit Sub
        If ex Is Nothing Then
            Exit Sub
        End If

        Try
            Dim LogStr = Now.ToShortDateString + " " + Now.ToShortTimeString

            If Procedure <> "" Then
                LogStr = LogStr & " Procedure: " & Procedure
            End If
            LogStr = LogStr & " Error: " & ex.Message

            LogStr = LogStr & vbCrLf & " Debug: " & ex.ToString()
            LogStr = LogStr & vbCrLf

            If (DisplayMsg = True) And (InSilentMode = False) Then

                Dim StrToDisplay As String
                If (IsDebug = True) Then
                    StrToDisplay = ex.ToString
                Else
                    StrToDisplay = ex.Message
                End If
                MsgBoxA(StrToDisplay)
            End If

            WriteToFile(mErrorLogFile, LogStr, 200000)
            WriteToFile(mProgressLogFile, LogStr, 20000000)

        Catch ex2 As Exception
            If InSilentMode = False Then
                MsgBoxA(ex2.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other overloads, the entry holds either the message (outside debug) or the full
    ''' exception text (in debug), never both. A given Procedure ends with a line break.
    ''' </summary>
    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal ex As Exception, ByVal DisplayStr As String, ByVal Procedure As String)
        'Log error to log file
        If mErrorLogFile = "" Then Exit Sub

        Try
            Dim LogStr = Now.ToShortDateString + " " + Now.ToShortTimeString

            If Procedure <> "" Then
                LogStr = LogStr & " Procedure: " & Procedure & vbCrLf
            End If
            If (IsDebug = False) Then
                LogStr = LogStr & " Error: " & ex.Message
            Else
                LogStr = LogStr & vbCrLf & " Debug: " & ex.ToString()
            End If

            If (DisplayMsg = True) And (mInSilentMode = False) Then
                ' In debug mode the user sees the whole log entry; otherwise the caller's
                ' DisplayStr is shown in place of the exception text.
                If (IsDebug = True) Then
                    MsgBoxA(LogStr)
                Else
                    MsgBoxA(DisplayStr)
                End If
            End If

            WriteToFile(mErrorLogFile, LogStr, 200000)
            WriteToFile(mProgressLogFile, LogStr, 20000000)

        Catch ex2 As Exception
            If mInSilentMode = False Then
                MsgBoxA(ex2.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' For errors without an exception, the same ErrorStr is both logged and shown.
    ''' </summary>
    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal ErrorStr As String, ByVal Procedure As String)
        'Log error to log file
        If mErrorLogFile = "" Then Exit Sub

        Try
            Dim LogStr = Now.ToShortDateString + " " + Now.ToShortTimeString

            If Procedure <> "" Then
                LogStr = LogStr & " Procedure: " & Procedure
            End If
            LogStr = LogStr & " Error: " & ErrorStr

            LogStr = LogStr & vbCrLf

            If (DisplayMsg = True) And (mInSilentMode = False) Then
                MsgBoxA(ErrorStr)
            End If

            WriteToFile(mErrorLogFile, LogStr, 200000)
            WriteToFile(mProgressLogFile, LogStr, 20000000)
        Catch ex As Exception
            If mInSilentMode = False Then
                MsgBoxA(ex.ToString)
            End If
        End Try
    End Sub
    Public Sub LogProgress(ByVal ProgressStr As String, Optional ByVal NewLog As Boolean = False)
        Try
            ' Progress is recorded only in debug mode with a progress path set; otherwise the call
            ' returns at once.
            If (IsDebug = False) Or (mProgressLogFile = "") Then Exit Sub

            ' NewLog deletes the existing file first, so this message starts a fresh log. A failed
            ' delete is ignored, and the message is then appended to the old file.
            If NewLog = True Then
                If System.IO.File.Exists(mProgressLogFile) = True Then
                    Try
                        System.IO.File.Delete(mProgressLogFile)
                    Catch ex As Exception
                        'might already have been deleted so don't return error message if not exist
                    End Try
                End If
            End If

            WriteToFile(mProgressLogFile, ProgressStr, 20000000)

        Catch ex As Exception
            If mInSilentMode = False Then
                MsgBoxA(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The size cap is checked before writing, so a file can exceed it by one entry. For example,
    ''' with the 200000 cap, a 200050-byte error log is deleted and reopened empty, and the new
    ''' entry becomes its first line.
    ''' </summary>
    Private Sub WriteToFile(ByVal FileName As String, ByVal LogStr As String, Optional ByVal MaxFileLen As Integer = 20000000)
        Dim fs As System.IO.FileStream = Nothing
        Dim sw As System.IO.StreamWriter = Nothing

        Try
            If LogStr = "" Then Exit Sub

            ' OpenOrCreate together with the seek to the end below makes every write an append.
            fs = New System.IO.FileStream(FileName, IO.FileMode.OpenOrCreate)

            'if file is more than MaxFileLen make it start over
            If (fs.Length > MaxFileLen) Then
                Try
                    fs.Close()
                    IO.File.Delete(FileName)
                    fs = New System.IO.FileStream(FileName, System.IO.FileMode.OpenOrCreate)
                Catch ex As Exception
                    'this may be called simultaneously from two processes
                    'in which case it could have been deleted already
                End Try

            End If
            sw = New System.IO.StreamWriter(fs)

            'write to the end of file
            fs.Seek(0, System.IO.SeekOrigin.End)
            'write the data
            sw.WriteLine(LogStr)
        Catch ex As Exception
            ' Failures such as an empty or invalid path are reported through MsgBoxA unless silent
            ' mode is on. They never reach the caller.
            If mInSilentMode = False Then
                MsgBoxA(ex.ToString)
            End If
        Finally
            ' The writer is closed first so its buffered text is flushed to the stream before the
            ' stream is closed.
            If Not sw Is Nothing Then sw.Close()
            If Not fs Is Nothing Then fs.Close()
        End Try
    End Sub

End Class
