Option Compare Text

''' <summary>
''' The debug and error logs of Setup and Uninstall (both build this file), written in LogFolder as
''' &lt;program&gt;.log and &lt;program&gt;_Error.log, in the form of 011's Module1.
''' </summary>
Module ErrorLog

    ''' <summary>
    ''' The log files take their name from the running program's file name without extension, so
    ''' Setup and Uninstall each write their own pair; for example an executable at
    ''' C:\Temp\Setup.exe gives Setup.log and Setup_Error.log.
    ''' </summary>
    Private ReadOnly Property LogName As String
        Get
            Return System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)
        End Get
    End Property

    ''' <summary>
    ''' Appends one line to the debug log, and only while IsDebug is set; any failure is swallowed,
    ''' so logging can never stop the caller.
    ''' </summary>
    Public Sub DebugOutput(ByVal OutputStr As String)

        Try
            If IsDebug Then
                Dim LogPath As String, fs As System.IO.FileStream, sw As System.IO.StreamWriter

                ' LogFolder is joined without a separator, so it must already end with one, as the
                ' path from Path.GetTempPath does.
                LogPath = LogFolder & LogName & ".log"
                ' Passing "clear" in any letter case deletes the old log and starts a new one
                ' headed by the time, product version, executable path and runtime version.
                If LCase(OutputStr) = "clear" Then
                    If System.IO.File.Exists(LogPath) Then System.IO.File.Delete(LogPath)
                    OutputStr = Now.ToString
                    OutputStr = OutputStr & vbCrLf & "Version: " & Application.ProductVersion
                    OutputStr = OutputStr & vbCrLf & "EXE: " & Application.ExecutablePath
                    OutputStr = OutputStr & vbCrLf & ".NET Version: " & Environment.Version.ToString()
                    OutputStr = OutputStr & vbCrLf
                End If

                ' OpenOrCreate followed by a seek to the end appends to the file, and creates it
                ' on the first write.
                fs = New System.IO.FileStream(LogPath, System.IO.FileMode.OpenOrCreate)
                sw = New System.IO.StreamWriter(fs)
                fs.Seek(0, System.IO.SeekOrigin.End)
                sw.WriteLine(OutputStr)
                sw.Close()
                fs.Close()
            End If

        Catch ex As Security.SecurityException
            ' Once writing is refused for lack of permission, debug logging is turned off so later
            ' calls do not try again.
            IsDebug = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Appends a timestamped entry to the error log, copies it to the debug log in debug mode, and
    ''' then shows a message if DisplayMsg is set.
    ''' </summary>
    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal exObj As Exception, Optional ByVal ErrorStr As String = "", Optional ByVal Procedure As String = "")

        Dim sw As System.IO.StreamWriter, fs As System.IO.FileStream, LogPath As String, LogStr As String, MsgStr As String

        MsgStr = ""
        Try
            ' With no log folder set, the method returns at once, so no message is shown either,
            ' whatever DisplayMsg says.
            If LogFolder = "" Then Exit Sub
            LogPath = LogFolder & LogName & "_Error.log"
            fs = New System.IO.FileStream(LogPath, System.IO.FileMode.OpenOrCreate)
            ' Past 200000 bytes the error log is deleted and started again, which keeps its size
            ' bounded.
            If fs.Length > 200000 Then
                Try
                    fs.Close()
                    System.IO.File.Delete(LogPath)
                    fs = New System.IO.FileStream(LogPath, System.IO.FileMode.OpenOrCreate)
                Catch ex As Exception
                End Try
            End If
            LogStr = Now.ToShortDateString & " " & Now.ToShortTimeString
            If Procedure <> "" Then LogStr = LogStr & " Procedure: " & Procedure
            ' ErrorStr wins over the exception's message for the summary line, while the full
            ' exception text is still added as the Debug line whenever an exception is given.
            If ErrorStr <> "" Then
                MsgStr = ErrorStr
                LogStr = LogStr & " Error: " & ErrorStr
            ElseIf exObj IsNot Nothing Then
                LogStr = LogStr & " Error: " & exObj.Message
                MsgStr = exObj.Message
            End If
            If exObj IsNot Nothing Then LogStr = LogStr & vbCrLf & " Debug: " & exObj.ToString
            LogStr = LogStr & vbCrLf

            sw = New System.IO.StreamWriter(fs)
            fs.Seek(0, System.IO.SeekOrigin.End)
            sw.WriteLine(LogStr)
            sw.Close()
            fs.Close()

            If IsDebug Then
                If ErrorStr <> "" Then
                    MsgStr = "Error: " & ErrorStr
                ElseIf exObj IsNot Nothing Then
                    MsgStr = "Error: " & exObj.Message
                End If
                Call DebugOutput(MsgStr)
            End If
        Catch ex As Security.SecurityException
            ShowMessage("No permission to write to error log file!")
        Catch ex As Exception
            ShowMessage("No permission to write to error log file!, " & ex.ToString)
        End Try
        ' This runs in its own Try, so the message is still shown when writing the log failed; in
        ' debug mode it shows the full exception text, stack included.
        Try
            If DisplayMsg Then
                If IsDebug Then
                    If exObj IsNot Nothing Then
                        MsgStr = exObj.ToString
                    Else
                        MsgStr = ErrorStr
                    End If
                Else
                    If ErrorStr <> "" Then
                        MsgStr = ErrorStr
                    ElseIf exObj IsNot Nothing Then
                        MsgStr = exObj.Message
                    End If
                End If
                ShowMessage(MsgStr)
            End If
        Catch

        End Try

    End Sub

    Public Sub ShowMessage(ByVal Msg As String)

        ' The application title serves as the caption of every message box.
        MsgBox(Msg, MsgBoxStyle.OkOnly, AppTitle)

    End Sub

End Module
