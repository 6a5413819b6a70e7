Imports Microsoft

Module Module1

    ''' <summary>
    ''' GLOBAL_VARS is a structure, so assigning gVars to another variable copies it. Changes must
    ''' be made through gVars itself.
    ''' </summary>
    Public gVars As GLOBAL_VARS
    Friend mErrorLogFile As String = ""
    Friend mDebugLogFile As String = ""
    Public debugRev As Integer
    Public FormBackgroundColor As System.Drawing.Color
    Friend mIsDebug As Boolean
    Friend mUseWindowsGlassForForms As Boolean = False


    Structure GLOBAL_VARS
        Dim AppPath As String
        Dim AppSettingsFolder As String
        Dim AppTitle As String
        Dim AutoTile As Boolean
        Dim BGColor As System.Drawing.Color 'BGColor is the permanent background color of the app regardless of which file type is being edited
        Dim CoordinatesOn As Boolean
        Dim CurrentFile As String
        Dim DelayedProcedure As String
        Dim DisableNavUpdateUntilViewFinished As Boolean 'When loading a large file, OV is not refreshed as long as there is a big backlog of pages loading
        Dim DisplayFileSize As Boolean
        Dim DisplayPathInCaptionBar As Boolean
        Dim DontAllowSecondInstance As Boolean
        Dim ExtensionListIsActive As Boolean
        Dim FilesToPrint As Boolean
        Dim InStandbyMode As Boolean
        Dim InStealthMode As Boolean 'Stealth mode is when only one window is open at a time and there are buttons at the top left for selecting the main
        'menu items. The navigation panel is also invoked to allow showing the OverLook and Open events. Might want to make the OV able to be low key
        Dim IsNetwork As Boolean
        Dim InitialWorkingDir As String
        Dim LinkEditIsOn As Boolean
        Dim LinkViewIsOn As Boolean
        Dim LoginSuccessful As Boolean
        Dim LogFolder As String
        Dim MaxNumberOfWindows As Integer
        Dim NetworkVersion As Boolean
        Dim OpenFilesInNewWindow As Boolean
        Dim OverLookWindowIsOpen As Boolean
        Dim RedlineEditIsOn As Boolean
        Dim RedlineViewIsOn As Boolean
        Public SmartGroupsFolder As String
        Dim ShutDownAfterPrinting As Boolean
        Dim ToolsAreDisabledWaitingForLastFile As Boolean
        Dim UseLastDir As Boolean
        Dim UseMDITabs As Boolean 'do we show the x in each tab page and give the ability to close the file?
        Dim UseNavPanel As Boolean
        Dim UserName As String
        Dim UserPassword As String
        Dim UseSmartFileList As Boolean 'when on we group files by customer in the Open files dialog
        Dim UseScrollBars As Integer '0=windows, 1=bars all the time, 2=no bars
        Dim UseStandbyMode As Boolean
        Dim UseStealthMode As Boolean
        Dim Version As Integer
    End Structure


    Public Sub MsgboxA(ByVal Msg As String, Optional ByVal Title As String = Nothing, Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal Icon As MessageBoxIcon = MessageBoxIcon.None)
        MsgBox(Msg)
    End Sub
    ''' <summary>
    ''' Use this if you need to get the color of the background of a redline of this FL color number.
    ''' </summary>
    ''' <param name="FLColor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetColorForThisFLColor(ByVal FLColor As Integer) As System.Drawing.Color                'Get the RGB string for the current FLColor
        Try
            ' Nothing for a Color structure is its default value, Color.Empty, which callers can
            ' test with IsEmpty.
            If FLColor < 0 Then
                Return Nothing
            End If
            ' Both builders get 100 characters of capacity for GetColorInfo2 to fill.
            Dim RGBString As New System.Text.StringBuilder(100)    'Get enough room for an RGB string R,G,B
            Dim colorName As New System.Text.StringBuilder(100)
            Declare_APIs.GetColorInfo2(FLColor, RGBString, colorName)
            Return GetColorFromRGBString(RGBString.ToString)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Pass in an RGB string, like for the color "Barely Blue" you would input "198,226,255"
    ''' </summary>
    ''' <param name="RGBstr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetColorFromRGBString(ByVal RGBstr As String) As System.Drawing.Color
        Try
            Dim R, G, B As Integer
            Dim arr() As String
            arr = RGBstr.Split(",") 'turn an intput string of "128,0,0" into an array 
            ' UBound of 2 means exactly three comma-separated parts, e.g. "128,0,0" gives R=128,
            ' G=0, B=0. Any other count returns Color.Empty.
            If UBound(arr) = 2 Then
                ' The parts convert to Integer implicitly. A non-number, or a value outside 0-255
                ' passed to FromArgb, throws, shows a message box and returns Color.Empty.
                R = arr(0)
                G = arr(1)
                B = arr(2)
                Return Drawing.Color.FromArgb(R, G, B)  'MAKE a new color from the R,G,B values
            Else
                Return Nothing 'some error
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing

        End Try

    End Function
    Public Sub HandleError(ByVal DisplayMsg As Boolean, ByVal exObj As Exception, Optional ByVal ErrorStr As String = "", Optional ByVal Procedure As String = "")
        'label both errors in this entry as coming from Redline...ErrorLogFile
        Dim fs As System.IO.FileStream
        Dim strErrorMsg, FinalErrorDisplay As String
        FinalErrorDisplay = ""
        Try
            'user is refusing us the error log file
            If mErrorLogFile = "" Then Exit Sub
            'do we need to start a new error log file?
            If System.IO.File.Exists(mErrorLogFile) = True Then
                fs = New System.IO.FileStream(mErrorLogFile, System.IO.FileMode.Append)
            Else
                fs = New System.IO.FileStream(mErrorLogFile, System.IO.FileMode.Create)
            End If
            ' Once the log passes 200000 bytes it is deleted and started again empty. Failures
            ' during this reset are swallowed here.
            If fs.Length > 200000 Then
                Try
                    fs.Close()
                    System.IO.File.Delete(mErrorLogFile)
                    fs = New System.IO.FileStream(mErrorLogFile, System.IO.FileMode.Create)
                Catch ex As Exception

                End Try
            End If
            'Build the error message...start with date and time
            strErrorMsg = Now.ToShortDateString() & " " & Now.ToShortTimeString()
            If Procedure <> "" Then
                strErrorMsg = strErrorMsg & " Procedure: " & Procedure
            End If
            'add the error message if there is one
            If ErrorStr <> "" Then
                ' ErrorStr takes precedence over the exception message, but exObj.ToString is
                ' still added as the Debug line below.
                FinalErrorDisplay = ErrorStr
                strErrorMsg = strErrorMsg & " Error: " & ErrorStr
            Else
                If Not exObj Is Nothing Then
                    strErrorMsg = strErrorMsg & " Error: " & exObj.Message
                    FinalErrorDisplay = exObj.Message
                End If
            End If

            'Add the debug Error String
            If Not exObj Is Nothing Then
                strErrorMsg = strErrorMsg & vbCrLf & " Debug: " & exObj.ToString
            End If

            strErrorMsg = strErrorMsg & vbCrLf
            'write to the error log file
            Dim sw As System.IO.StreamWriter
            ' The log is written as UTF-16 (Encoding.Unicode).
            sw = New System.IO.StreamWriter(fs, System.Text.Encoding.Unicode)
            ' Seeking to the end makes every entry an append, whichever mode opened the file.
            fs.Seek(0, System.IO.SeekOrigin.End)
            sw.WriteLine(strErrorMsg)
            sw.Close()
            fs.Close()
            ' The debug log gets only the short text with an "Error: " prefix, not the full
            ' exception.
            If mIsDebug = True Then
                If ErrorStr <> "" Then
                    FinalErrorDisplay = "Error: " & ErrorStr
                Else
                    If Not exObj Is Nothing Then
                        FinalErrorDisplay = "Error: " & exObj.Message
                    End If

                End If

                DebugOutput(FinalErrorDisplay) 'changed to put out just the error message for .NET 11/7/06

            End If


        Catch securityex As Security.SecurityException
            MsgboxA("No permission to write to error log file!")
        Catch ex As Exception
            MsgboxA("No permission to write to error log file!, " & ex.ToString)
        End Try
        'now see if we should display the error to the user
        Try
            ' This runs in its own Try, after the logging block, so the message is shown even if
            ' writing the log failed.
            If DisplayMsg = True Then
                'Get the final error message to be displayed
                If mIsDebug = True Then
                    ' In debug mode the full exception text, including the stack trace, is shown.
                    ' Without an exception, ErrorStr is shown.
                    If Not exObj Is Nothing Then
                        FinalErrorDisplay = exObj.ToString
                    Else
                        FinalErrorDisplay = ErrorStr
                    End If
                Else
                    ' Outside debug mode ErrorStr wins, then the exception message. If both are
                    ' empty, an empty message is shown.
                    If ErrorStr <> "" Then
                        FinalErrorDisplay = ErrorStr
                    ElseIf Not exObj Is Nothing Then
                        FinalErrorDisplay = exObj.Message
                    End If
                End If
                'Display the answer to the user
                MsgboxA(FinalErrorDisplay)
            End If
        Catch

        End Try
    End Sub

    Public Sub DebugOutput(ByVal OutputStr As String)
        Try

            ' Nothing is written unless debug mode is on and mDebugLogFile is set.
            If mIsDebug = True Then
                'We may want to send an app open message as well as the logversion.txt stuff so
                'the log file is always started fresh for each run
                If mDebugLogFile = "" Then
                    Exit Sub
                ElseIf LCase(OutputStr) = "clear" Then
                    If System.IO.File.Exists(mDebugLogFile) = True Then
                        FileSystem.Kill(mDebugLogFile) 'delete old log file if it exists
                    End If
                    OutputStr = Now.ToString
                    OutputStr = OutputStr & vbCrLf & "Version: " & Application.ProductVersion
                    OutputStr = OutputStr & vbCrLf & "EXE: " & Application.ExecutablePath
                    OutputStr = OutputStr & vbCrLf & "DebugRev: " & CStr(debugRev)
                    OutputStr = OutputStr & vbCrLf & ".NET Version: " & System.Environment.Version.ToString
                    OutputStr = OutputStr & vbCrLf
                End If

                ' OpenOrCreate followed by seeking to the end appends to an existing log.
                Dim fs As New System.IO.FileStream(mDebugLogFile, IO.FileMode.OpenOrCreate)
                Dim sw As New System.IO.StreamWriter(fs, System.Text.Encoding.Unicode)
                fs.Seek(0, System.IO.SeekOrigin.End)
                sw.WriteLine(OutputStr)
                sw.Close()
                fs.Close()
            End If
        Catch securityex As Security.SecurityException
            ' A SecurityException turns debug mode off for the rest of the run, so later calls
            ' return immediately.
            mIsDebug = False
        Catch ex As Exception
            'At least we tried to give a debug message
        End Try
    End Sub

End Module
