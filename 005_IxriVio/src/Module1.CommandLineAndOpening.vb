' Turns command-line arguments into settings in gVars and a 1-based file list in gListOfFiles,
' where slot 0 is unused. The arguments come from this process or from a string forwarded by
' another instance. PrintListOfDrawings then consumes that list and opens a print channel through
' FL_Wind_Collection when none is open. OpenGalriNexWindow opens a viewing channel and reports
' failures by error code. On success it makes the new channel current in gChannel and configures
' it: background color, pan cursors extracted by SetCursors, scroll bars, callbacks, right-click
' handling, link and redline review, the OverLook panel and tiling. OpenFile and SendMailProc pass
' user-chosen or current files on to ViewFile and a MailDialog.
Imports System.Text
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.reflection
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.Threading.thread
Imports System.Drawing.Printing
Imports DevComponents.DotNetBar
Imports System.Text.RegularExpressions
Imports Ionic.Zip
Imports PictureDBLibrary

Partial Module Module1

#If False Then ' also declared in Module1.vb, whose copy is built
    Public FLEVENT_Delegate As EventCallBackEx
    Public FLCOORDS_Delegate As CoordsCallBack
    Public RightClickContextObj As RightClickAction
    Public UsePrintDialog As Integer
    Public DemoHasPrinted As Boolean
    Public AppIsActive As Boolean
    Public WithEvents FL_Wind_Collection As GalriNexWindowCollection
    Public WithEvents GroupsObj As GroupsClass
#End If

    ''' <summary>
    ''' Prints ListOfFiles from index 1 upward on a single channel; index 0 is never printed,
    ''' matching the layout ParseCommandLine builds. Files ending in .flg go to
    ''' GroupsObj.PrintGroupFile and all others go to PrintFile. Any failure is reported through
    ''' HandleError, and the application is closed when ShutDownAfterPrinting is set.
    ''' </summary>
    Public Sub PrintListOfDrawings(Optional ByVal ThisChannel As Integer = 0, Optional ByVal ListOfFiles() As String = Nothing)

        Dim ErrorStep As Integer

        Dim i As Integer
        Try
            DebugOutput("in PrintListOfDrawings")
            ' ErrorStep records how far the routine got, so the error report in the Catch block can
            ' show the failing step.
            ErrorStep = 1

            ' This routine only reads DemoHasPrinted; nothing here sets it.
            If DemoHasPrinted = True Then
                MsgBox("This demo will only print once per session!", vbOKOnly + vbExclamation, "Demo Limitation")
                Exit Sub
            End If

            ' Raised for the duration of printing; the Catch block lowers it again when printing
            ' fails.
            gVars.QueueIncomingPrintJobs = True
            gVars.FilesToPrint = False
            ' With no list passed, the local takes the current global array before it is replaced
            ' below.
            If ListOfFiles Is Nothing Then ListOfFiles = gListOfFiles
            ' ReDim without Preserve gives gListOfFiles a new one-slot array, so the local list
            ' keeps the old entries. For example, {"", "a.dwg", "b.flg"} stays in ListOfFiles
            ' while the global drops to a single empty slot, so the same files are not queued
            ' twice.
            ReDim gListOfFiles(0)
            ErrorStep = 2

            DebugOutput("PrintListOfDrawings: ThisChannel = " & ThisChannel)

            ' Zero means the caller named no channel. The collection's existing print channel is
            ' tried first, and a new print window is opened only if that is also zero.
            If ThisChannel = 0 Then
                ThisChannel = FL_Wind_Collection.PrintChannel
            End If


            DebugOutput("PrintListOfDrawings: Print window not yet open.")

            ErrorStep = 3
            If ThisChannel = 0 Then
                If FL_Wind_Collection.OpenPrintWindow = True Then
                    ThisChannel = FL_Wind_Collection.PrintChannel
                    ' The event callback must be attached to each newly opened print channel
                    ' before files are sent to it.
                    SetEventCallBackEx(ThisChannel, FLEVENT_Delegate)
                    ErrorStep = 4
                    DebugOutput("PrintListOfDrawings: after open window - ThisChannel=" & ThisChannel)

                    ' OpenPrintWindow can report success and still leave the print channel at
                    ' zero, so that case is checked separately.
                    If ThisChannel = 0 Then
                        HandleError(True, Nothing, "Could not open a Print Channel!", "PrintListOfDrawings")
                        If gVars.ShutDownAfterPrinting = True Then
                            CloseApplication()
                        End If
                        Exit Sub
                    End If
                Else
                    Dim ErrMessage As String
                    ErrorStep = 5
                    ErrMessage = "Cannot open a channel for printing!"
                    ' Code 10 is the user-count error, which OpenGalriNexWindow also reports
                    ' as an exhausted user count.
                    If FL_Wind_Collection.WindowOpenError = 10 Then
                        ErrMessage = ErrMessage & vbCrLf & "User count exceeded."
                    Else
                        ErrMessage = ErrMessage & vbCrLf & "Error code: " & FL_Wind_Collection.WindowOpenError.ToString & "."
                    End If
                    HandleError(True, Nothing, ErrMessage, "PrintListOfDrawings")
                    If gVars.ShutDownAfterPrinting = True Then
                        ErrorStep = 6
                        ' The collection is released before CloseApplication when the app was
                        ' started only to print.
                        FL_Wind_Collection = Nothing
                        CloseApplication()
                    Else
                        Exit Sub
                    End If
                End If
            End If


            'OK, it's open.  Set the event callback
            DebugOutput("before SetEventCallBackEx")

            ErrorStep = 7
            ErrorStep = 8
            ' If the list holds only slot 0, reading index 1 throws, and the Catch block reports
            ' it with UBound = 0.
            If LCase(IO.Path.GetExtension(ListOfFiles(1))) = ".flg" Then
                GroupsObj.PrintGroupFile(ThisChannel, ListOfFiles(1), UsePrintDialog)
            Else
                DebugOutput("Printing: " & ListOfFiles(1))
                ' LayoutsToPrint comes from a /pn[l=...] switch and is applied again before every
                ' non-group file.
                If gVars.LayoutsToPrint <> "" Then SetActiveLayout(ThisChannel, gVars.LayoutsToPrint, 0)
                PrintFile(ThisChannel, ListOfFiles(1), UsePrintDialog)
            End If

            ErrorStep = 9

            ' Every file after the first passes 0 as the dialog argument, so UsePrintDialog
            ' affects only the first file.
            For i = 2 To UBound(ListOfFiles)
                If LCase(IO.Path.GetExtension(ListOfFiles(i))) = ".flg" Then
                    GroupsObj.PrintGroupFile(ThisChannel, ListOfFiles(i), 0)
                Else
                    DebugOutput("Printing: " & ListOfFiles(i))
                    If gVars.LayoutsToPrint <> "" Then SetActiveLayout(ThisChannel, gVars.LayoutsToPrint, 0)
                    PrintFile(ThisChannel, ListOfFiles(i), 0)
                End If
            Next

            ErrorStep = 10
        Catch ex As Exception
            gVars.QueueIncomingPrintJobs = False
            ' The report carries the step reached, the list size and the loop index, which
            ' together locate the file being printed when the error occurred.
            HandleError(True, ex, "", "PrintListOfDrawings: errorLocation=" & ErrorStep & ", UBound(ListOfFiles)=" & UBound(ListOfFiles) & ", i=" & i)
            If gVars.ShutDownAfterPrinting = True Then
                CloseApplication()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Switches are read from index 1 on, because slot 0 holds the program path
    ''' (Environment.GetCommandLineArgs) or an empty placeholder (GetCommandArgsFromString). The
    ''' first unrecognized argument ends switch parsing, and it and all later arguments are treated
    ''' as files. Existing files are appended to gListOfFiles, which this routine does not clear
    ''' first.
    ''' </summary>
    Public Sub ParseCommandLine(Optional ByVal InputStr As String = "")

        Dim CommandLineArgs() As String
        Dim ThisArg As String

        Dim SourceFile As String
        Dim IsFromAnotherInstance As Boolean
        Dim i, Idx As Integer

        Try
            ' Values of -p[...] are masked before anything is written to the debug log.
            DebugOutput("ParseCommandLine: Environment.CommandLine = " & MaskPasswordArgs(Environment.CommandLine))

            IsFromAnotherInstance = False

            ' These defaults are reset on every call, including calls forwarded from another
            ' instance.
            UsePrintDialog = 1
            gVars.DisplayPathInCaptionBar = True
            gVars.LayoutsToPrint = ""

            If InputStr <> "" Then
                DebugOutput("ParseCommandLine: Is from another instance - InputStr = " & MaskPasswordArgs(InputStr))
                CommandLineArgs = GetCommandArgsFromString(InputStr)
                IsFromAnotherInstance = True
            Else
                'these are arguments other that viewing, printing, etc.  
                'they may also be viewed, printed etc.. within this loop
                'so - they need to be checked first
                CommandLineArgs = Environment.GetCommandLineArgs
            End If


            ' After a normal finish, i is UBound + 1 and the file loop below does nothing. With
            ' {exe, "/pn", "/nc", "a.dwg", "b.dwg"}, the loop exits at i = 3, so arguments 3 and 4
            ' become files.
            For i = 1 To UBound(CommandLineArgs)
                DebugOutput("ParseCommandLine: ComnmandLineArg(" & i & ") = " & MaskPasswordArgs(CommandLineArgs(i)))
                ' Comparisons use the lowercased copy; user name and password are read from the
                ' original argument so their case is kept.
                ThisArg = LCase(CommandLineArgs(i))

                ' Matches any argument beginning with /p, including "/pn" and "/pn[...]", which
                ' are refined below.
                If Left(ThisArg, 2) = "/p" Then
                    'set to Print
                    DebugOutput("ParseCommandLine: arg = /p")
                    gVars.FLUseTracking.CL_Print += 1
                    gVars.FilesToPrint = True

                    'default to printing back to the calling window (if applicable)
                    'if printing back to calling window
                    'the print () option will be used
                    '  in the PostMessage call
                    'if NOT coming from another instance, this info will used to set
                    '  the ShutDownAfterPrinting value and the WndHandle will be to THIS instance

                    'also - set to print to the calling instance if coming from another instance
                    '- there is currently no UI to set the wanted printer on this instance
                    If IsFromAnotherInstance = False Then
                        ' Only a local launch closes the app after printing; a forwarded request
                        ' leaves ShutDownAfterPrinting as it was.
                        gVars.ShutDownAfterPrinting = True
                    End If

                    DebugOutput("IsFromAnotherInstance: " & IsFromAnotherInstance.ToString)


                    If Left(ThisArg, 3) = "/pn" Then
                        'doing printing with no print dialog
                        'now, check for layout specifics
                        'example: /pn[l=layout name]
                        UsePrintDialog = 0

                        ' Because ThisArg is lowercased, "/pn[l=Sheet 1]" yields the layout "sheet
                        ' 1". An argument containing a space must be quoted to reach this point as
                        ' one argument.
                        If Left(ThisArg, 4) = "/pn[" And ThisArg.EndsWith("]") Then
                            'get the layout(s) now
                            '/pn[l=layout name]
                            gVars.LayoutsToPrint = GetLayoutsFromArgument(ThisArg)
                        End If
                    End If

                ElseIf ThisArg = "/nc" Then
                    'no caption - the file path is not in the caption bar
                    'default value for gVars.DisplayPathInCaptionBar is True
                    gVars.DisplayPathInCaptionBar = False

                ElseIf ThisArg = "/sb" Then
                    'turn on standby mode - see note for functions using this flag in Main Form Load event
                    gVars.UseStandbyMode = True

                ElseIf ThisArg = "/st" Then
                    'turn on the window with no Taskbar presence AKA stealth mode.
                    gVars.InStealthMode = True
                    ' Stealth mode also implies standby mode.
                    gVars.UseStandbyMode = True

                ElseIf Left(ThisArg, 3) = "-u[" Then
                    ' "-u[Admin]" gives "Admin".
                    gVars.UserName = GetUserName_Password(CommandLineArgs(i))
                    DebugOutput("ParseCommandLine: gVars.UserName = " & gVars.UserName)
                ElseIf Left(ThisArg, 3) = "-p[" Then
                    ' The password is never logged, unlike the user name above.
                    gVars.UserPassword = GetUserName_Password(CommandLineArgs(i))
                    DebugOutput("ParseCommandLine: gVars.UserPassword = ****")
                ElseIf ThisArg = "/debug" Then
                    If IsDebug = False Then
                        'sets the debug flag.  Can also be set in the Initialize module
                        'clear any existing file
                        IsDebug = True
                        DebugOutput("clear")
                    End If
                Else
                    ' Any unrecognized argument, including a switch placed after a file name, ends
                    ' switch parsing.
                    Exit For
                End If
            Next

            'when i stopped the loop, it was with a filename
            'i and subsequent args are in the command line are file(s) to view
            SourceFile = ""
            ' Starts at the argument that stopped the switch loop.
            For idx = i To UBound(CommandLineArgs)
                DebugOutput("ParseCommandLine: CommandLineArgs(" & idx & ") = " & CommandLineArgs(idx))
                ' Runs of spaces in a forwarded string produce empty entries, which are skipped
                ' here.
                If CommandLineArgs(idx) = "" Then
                    Continue For
                End If

                ' A view string may carry text after "|". Only the part before it is checked for
                ' existence, but the whole argument is stored, so "a.dwg|x" is tested as "a.dwg"
                ' and kept as "a.dwg|x".
                Dim ThisFile As String = GetFileNameFromViewString(CommandLineArgs(idx))

                ' The first file's folder, or the current directory if it has none, becomes the
                ' base folder with a trailing backslash. For "C:\d\a.dwg b.dwg", b.dwg becomes
                ' "C:\d\b.dwg".
                If SourceFile = "" Then
                    SourceFile = Path.GetDirectoryName(ThisFile)
                    If SourceFile = "" Then SourceFile = Environment.CurrentDirectory
                    If Right(SourceFile, 1) <> "\" Then SourceFile = SourceFile & "\"
                End If

                If Path.GetDirectoryName(ThisFile) = "" Then
                    DebugOutput("ParseCommandLine: adding path to " & CommandLineArgs(idx))
                    ' The prefix is added both to the stored argument and to the name that is
                    ' checked.
                    CommandLineArgs(idx) = SourceFile & CommandLineArgs(idx)
                    ThisFile = SourceFile & ThisFile
                End If

                ' Files that do not exist are dropped without any message.
                If IO.File.Exists(ThisFile) Then
                    ReDim Preserve gListOfFiles(UBound(gListOfFiles) + 1)
                    gListOfFiles(UBound(gListOfFiles)) = CommandLineArgs(idx)
                    DebugOutput("ParseCommandLine: adding to Print list: " & CommandLineArgs(idx))
                End If

            Next

            ' An empty list clears FilesToPrint even when /p was given, so nothing is printed.
            If UBound(gListOfFiles) = 0 Then
                gVars.FilesToPrint = False
            End If

            ' Viewing is counted once per invocation, however many files were added.
            If UBound(gListOfFiles) >= 1 Then gVars.FLUseTracking.CL_View += 1


        Catch ex As Exception
            HandleError(True, ex, "", "ParseCommandLine")
        End Try

    End Sub

    ''' <summary>
    ''' Case-insensitive. Replaces "-p[" plus everything up to an optional closing bracket, so
    ''' "-p[secret] x" becomes "-p[****] x" and an unterminated "-p[abc" becomes "-p[****]". Nothing
    ''' gives "".
    ''' </summary>
    Private Function MaskPasswordArgs(ByVal ThisStr As String) As String
        If ThisStr Is Nothing Then Return ""
        Return Regex.Replace(ThisStr, "-p\[[^\]]*\]?", "-p[****]", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Cuts at the first "|" only when it is not the first character, so "a.dwg|2" gives "a.dwg"
    ''' and "|2" is returned unchanged. A Nothing input throws, is reported, and Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetFileNameFromViewString(ByVal ViewString As String) As String

        Try
            Dim SepLocation As Integer
            SepLocation = ViewString.IndexOf("|")
            If SepLocation > 0 Then Return ViewString.Substring(0, SepLocation)
            Return ViewString
        Catch ex As Exception
            HandleError(True, ex, "", "GetFileNameFromViewString")
            Return ViewString
        End Try
    End Function

    ''' <summary>
    ''' Returns the text between the first "[" and the final character, but only if it begins with
    ''' "l=". For "/pn[l=plan]", pos goes from 3 to 4 and Substring(4, 11 - 4 - 1) gives "l=plan",
    ''' so the result is "plan". "/pn[x=a]" gives "", and so does a "[" at index 0.
    ''' </summary>
    Private Function GetLayoutsFromArgument(ByVal ThisStr As String) As String

        Dim ThisLayout As String
        Dim pos As Integer

        If ThisStr = "" Then Return ""
        Try

            'get what is within the brackets
            pos = ThisStr.IndexOf("[")
            If pos > 0 Then
                pos += 1
                ThisLayout = ThisStr.Substring(pos, ThisStr.Length - pos - 1)
                If ThisLayout.StartsWith("l=") Then
                    Return ThisLayout.Substring(2)
                Else
                    Return ""
                End If
            Else
                Return ""
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "GetUserName_Password")
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns everything after the first "[" with the last character removed, on the assumption
    ''' that it is the closing bracket. For "-u[Admin]", pos goes from 2 to 3 and Substring(3, 9 - 3
    ''' - 1) gives "Admin".
    ''' </summary>
    Private Function GetUserName_Password(ByVal ThisStr As String) As String
        Dim pos As Integer

        If ThisStr = "" Then Return ""
        Try

            'get what is within the brackets
            pos = ThisStr.IndexOf("[")
            If pos > 0 Then
                pos += 1
                Return ThisStr.Substring(pos, ThisStr.Length - pos - 1)
            Else
                Return ""
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "GetUserName_Password")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Splits a forwarded command line on unquoted spaces into an array whose slot 0 is empty, so
    ''' arguments start at index 1 as with Environment.GetCommandLineArgs. For example, /p "C:\My
    ''' Files\a.dwg" b.dwg gives {"", "/p", "C:\My Files\a.dwg", "b.dwg"}.
    ''' </summary>
    Public Function GetCommandArgsFromString(ByVal InputStr As String) As String()
        Dim ThisStr As String
        Dim CommandLineArgs() As String
        Dim ReturnStr() As String
        Dim InQuotes As Boolean
        Dim Idx As Integer

        ReDim CommandLineArgs(0)
        ReDim ReturnStr(0)

        ' Trimming keeps outer spaces from creating empty leading or trailing entries.
        InputStr = Trim(InputStr)

        Try
            ThisStr = ""
            For Idx = 0 To Len(InputStr) - 1
                Select Case InputStr.Substring(Idx, 1)
                    ' A quote opens quoting only at the start of a token and is not kept. Inside
                    ' quotes, a quote followed by a space ends quoting and is dropped; any other
                    ' inner quote is kept. A quote as the last character of the input is dropped.
                    Case """"
                        If ThisStr = "" Then
                            InQuotes = True
                        ElseIf InQuotes = True Then
                            If InputStr.Length > Idx + 1 Then
                                If InputStr.Substring(Idx + 1, 1) = " " Then
                                    InQuotes = False
                                Else
                                    ThisStr = ThisStr & InputStr.Substring(Idx, 1)
                                End If
                            End If
                        Else
                            ThisStr = ThisStr & InputStr.Substring(Idx, 1)
                        End If
                    ' Each unquoted space closes the current token, even an empty one, so two
                    ' spaces in a row add an empty entry.
                    Case " "
                        If InQuotes = True Then
                            ThisStr = ThisStr & InputStr.Substring(Idx, 1)
                        Else
                            ReDim Preserve CommandLineArgs(UBound(CommandLineArgs) + 1)
                            CommandLineArgs(UBound(CommandLineArgs)) = ThisStr
                            ThisStr = ""
                        End If

                    Case Else
                        ThisStr = ThisStr & InputStr.Substring(Idx, 1)
                End Select
            Next


            ' The last token has no space after it and is added here.
            If ThisStr <> "" Then
                ReDim Preserve CommandLineArgs(UBound(CommandLineArgs) + 1)
                CommandLineArgs(UBound(CommandLineArgs)) = ThisStr
            End If

            Return CommandLineArgs
        Catch ex As Exception
            HandleError(True, ex, "", "GetCommandArgsFromString")
            Return CommandLineArgs
        End Try
    End Function

    ''' <summary>
    ''' -1 is a sentinel that OpenGalriNexWindow replaces with the channel's own scroll-bar status.
    ''' </summary>
    Private Sub SetMainVars()

        gVars.UseScrollBars = -1    'default is to retain the current FL Status setting
    End Sub

    Public Sub SendMailProc(Optional ByVal FileList() As String = Nothing)
        Dim MailObj As MailDialog

        Try

            ' With no list passed, the result of GetFilesToActUpon replaces the placeholder array,
            ' and the dialog opens only if that result is not Nothing.
            If FileList Is Nothing Then
                ReDim FileList(0)
                FileList = GetFilesToActUpon()
            End If

            If FileList Is Nothing = False Then
                MailObj = New MailDialog
                MailObj.DrawingList = FileList
                MailObj.ShowDialog()
            End If


        Catch ex As Exception
            HandleError(True, ex, "", "SendMailProc")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the dialog filter from FFObj.ExtensionList, which must have at least one element. For
    ''' {".dwg", ".dxf"}, the filter is "*.dwg,*.dxf|*.dwg;*.dxf|All Files (*.*)|*.*". A list
    ''' starting with ".*" offers only All Files.
    ''' </summary>
    Public Sub OpenFile()

        Dim OpenFileResult As DialogResult

        Try

            Dim OpenDialog As OpenFileDialog = New OpenFileDialog
            Dim Idx As Integer

            Dim ThisStr As String = ""
            Dim SelectedFiles() As String
            Dim ExtensionList() As String = FFObj.ExtensionList

            If ExtensionList(0) = ".*" Then
                ThisStr = "All Files (*.*)|*.*"
            Else
                For Idx = 0 To UBound(ExtensionList)
                    ThisStr = ThisStr + "*" + ExtensionList(Idx) + ","
                Next
                If Right(ThisStr, 1) = "," Then ThisStr = Left(ThisStr, Len(ThisStr) - 1)

                ThisStr = ThisStr + "|"
                For Idx = 0 To UBound(ExtensionList)
                    ThisStr = ThisStr + "*" + ExtensionList(Idx) + ";"
                Next
                If Right(ThisStr, 1) = ";" Then ThisStr = Left(ThisStr, Len(ThisStr) - 1)

                ThisStr = ThisStr + "|All Files (*.*)|*.*"
            End If


            With OpenDialog
                .Filter = ThisStr
                .FilterIndex = 1
                ' The dialog opens in the current file's folder, or in the initial working
                ' directory if no file is open.
                If gVars.CurrentFile <> "" Then
                    .InitialDirectory = Path.GetDirectoryName(gVars.CurrentFile) & "\"
                Else
                    .InitialDirectory = gVars.InitialWorkingDir
                End If

                .Multiselect = True
                .Title = "Select File(s) to view"
                OpenFileResult = .ShowDialog()
            End With

            ' Selections are copied into a 1-based array with slot 0 empty. A cancelled dialog
            ' returns no FileNames, so ViewFile is not called.
            ReDim SelectedFiles(0)

            For Each ThisStr In OpenDialog.FileNames
                ReDim Preserve SelectedFiles(UBound(SelectedFiles) + 1)
                SelectedFiles(UBound(SelectedFiles)) = ThisStr
            Next

            If (UBound(SelectedFiles)) > 0 Then ViewFile(SelectedFiles, 1)

        Catch ex As Exception
            HandleError(True, ex, "", "OpenFile")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the new channel number (1 or more) on success, -10 when the user count is exhausted,
    ''' and 0 on any other failure. Except in stealth mode, each listed error code shows a message
    ''' box; codes not listed return 0 without a message.
    ''' </summary>
    Public Function OpenGalriNexWindow(Optional ByVal IsCompare As Boolean = False) As Integer
        Dim ErrorCode As Integer
        Dim Result As Integer
        Dim ConfigFlag As Integer

        Try

            DebugOutput("in OpenGalriNexWindow, IsCompare = " & IsCompare.ToString)

            Result = FL_Wind_Collection.OpenWindow(IsCompare)

            DebugOutput("OpenGalriNexWindow: after FL_Wind_Collection.OpenWindow, FLChannel = " & Result.ToString)

            If Result < 1 Then
                ErrorCode = FL_Wind_Collection.WindowOpenError

                'treat stealth start - errorcode 4 - a little differently.
                'that way the fatal error messages can be recognized more easily
                If gVars.InStealthMode = True Then
                    ' The test is on the stealth flag, not the error code, so any failure in
                    ' stealth mode returns 0 silently and leaves stealth mode off.
                    gVars.InStealthMode = False
                    Return 0
                End If

                Select Case ErrorCode
                    Case 1, 0, 3  'not enough memory
                        MsgBox("Insufficient memory to open a viewing window!", vbOKOnly + vbExclamation, gVars.AppTitle)
                        DebugOutput("Insufficient memory to open a viewing window!")
                    Case 2  've_cnv_cantopen
                        MsgBox("Could not get a valid channel!", vbOKOnly + vbExclamation, gVars.AppTitle)
                        DebugOutput("Could not get a valid channel!")
                    Case 5, 6   'Net directory does not exists or insufficient rights to it
                        Dim errorMessage As String = "Unable to open FLCOUNT.FLC. The Net directory under the GalriNex directory does" & vbCrLf &
                                                       "not exist, or user does not have READ/WRITE/CREATE/DELETE rights to it."
                        MsgBox(errorMessage, vbOKOnly + vbExclamation, gVars.AppTitle)
                        DebugOutput(errorMessage)
                    Case 7, 8, 9
                        Dim errorMessage As String = "Unable to open FLCOUNT.FLC. " & vbCrLf &
                                                       "This file may be corrupt."
                        MsgBox(errorMessage, vbOKOnly + vbExclamation, gVars.AppTitle)
                        DebugOutput(errorMessage)
                    Case 10
                        Dim errorMessage As String = "The authorized user count has been exhausted." & vbCrLf &
                                                       "Please try again later."
                        MsgBox(errorMessage, vbOKOnly + vbExclamation, gVars.AppTitle)
                        DebugOutput(errorMessage)
                        ' Only this code returns a distinct negative value; every other failure
                        ' falls through to return 0.
                        Return -10
                    Case 11
                        Dim errorMessage As String = "Timed out trying to open FLCOUNT.FLC." & vbCrLf &
                                                       "Please try again later."
                        MsgBox(errorMessage, vbOKOnly + vbExclamation, gVars.AppTitle)
                        DebugOutput(errorMessage)
                    Case 12
                        Dim errorMessage As String = "Invalid channel number used."
                        MsgBox(errorMessage, vbOKOnly + vbExclamation, gVars.AppTitle)
                        DebugOutput(errorMessage)
                    Case 13
                        Dim errorMessage As String = "Window could not be opened due to unsuccessful login."
                        MsgBox(errorMessage, vbOKOnly + vbExclamation, gVars.AppTitle)
                        DebugOutput(errorMessage)
                    Case 14
                        Dim errorMessage As String = "A single-user version can not be run in a Terminal Services or Citrix environment."
                        MsgBox(errorMessage, vbOKOnly + vbExclamation, gVars.AppTitle)
                        DebugOutput(errorMessage)
                End Select
                Return 0
            End If


            ' gChannel becomes the new channel before any setup below, because the calls that
            ' follow read it.
            gChannel = Result
            gVars.CurrentFile = ""
            ' The background color is read from the channel configuration only once, when none is
            ' set yet. Later windows reuse the stored color.
            If gVars.BGColor.IsEmpty = True Then
                Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(40)
                GetFLConfig(gChannel, 64, ConfigFlag, sb)
                gVars.BGColor = ColorFromRGBString(sb.ToString)
            End If

            SetFLBackgroundColor()
            SetCursors(Result)


            ' The first window that finds the -1 sentinel fixes the setting from its own status,
            ' and later windows inherit it.
            If gVars.UseScrollBars = -1 Then gVars.UseScrollBars = GetFLStatus(gChannel, STATUSTYPE.SCROLLBARS_ON)
            SetFLUseScrollBars(gVars.UseScrollBars)


            'set callback functions for events
            SetEventCallBackEx(gChannel, FLEVENT_Delegate)
            ' The event and coordinate callbacks are registered per channel, so every new window
            ' needs both.
            SetCoordsCallBack(gChannel, FLCOORDS_Delegate)


            'add contents to the right click event
            BypassContextMenu(gChannel, 2, 1)
            ' The right-click action object is shared and is attached to each new channel.
            FL_Wind_Collection.SetUpRightClickAction(RightClickContextObj, gChannel)

            SetFLConfig(gChannel, 38, 1, "")            'You have to call this as a separate call

            ' The global link and redline review flags are applied so that each new window starts
            ' in the same state as the others.
            If gVars.LinkViewIsOn = True Then
                SendFLCommand(gChannel, eFL_Cmd.LL_REVIEW, 0)
            Else
                SendFLCommand(gChannel, eFL_Cmd.LL_QUIT, 0)
            End If

            If gVars.RedlineViewIsOn = True Then
                SendFLCommand(gChannel, eFL_Cmd.RL_REVIEW, 0)
            Else
                SendFLCommand(gChannel, eFL_Cmd.RL_QUIT, 0)
            End If


            CheckRedlineLinkPermissions()

            ' The OverLook panel is built only if its dock container is visible. An existing panel
            ' is redirected to the new channel.
            If Tools.DockContainerIsVisible(frmMain.DotNetBarManager1.GetItem("tbOverLook")) Then
                If OverLookObj Is Nothing Then
                    CreateOverlookObject()
                Else
                    OverLookObj.FLChannel = gChannel
                End If
            End If

            'Set OverLook button status first since we are checking
            'the visibility of the OverLook Window there.
            Tools.SetOverLookButtonStatus()


            ' Tiling happens only with AutoTile on, tiling not delayed, a non-compare window, MDI
            ' tabs off and more than one window open.
            If gVars.AutoTile = True _
              And gVars.DelayTiling = False _
              AndAlso (IsCompare = False _
              And gVars.UseMDITabs = False _
              And FL_Wind_Collection.NumWindows > 1) _
              Then
                frmMain.LayoutMdi(gVars.TilePreference)
            End If

            'Throw event to add right click option(s) for Global Options
            SetRight(flRight.RT_GLOBAL_OPTIONS, flPerm.ShowGlobalOptionsCopyButton)


            ' Switching to the channel comes last, after it is fully configured.
            ChangeToThisChannel(gChannel)
            Return Result

        Catch ex As Exception
            HandleError(True, ex, "", "OpenGalriNexWindow")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Keys are ignored while the application is not active; only F11 and F12 are handled.
    ''' </summary>
    Private Sub KeyHook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        'just to make sure                                                          
        If AppIsActive = False Then Exit Sub
        Select Case e.KeyCode
            Case Keys.F11
                Tools.F11_Function()

            Case Keys.F12
                Tools.F12_Function()

        End Select

    End Sub

    ''' <summary>
    ''' For each of the two pan cursors whose path is unset or missing, copies the embedded resource
    ''' named &lt;frmMain namespace&gt;.HandOpen.cur or .HandClosed.cur into a new temp file and
    ''' stores that path in gVars.FLCursors. Both paths are then passed to FLSetCursor as slots 1
    ''' and 2. A valid configured file is kept and not extracted again.
    ''' </summary>
    Private Sub SetCursors(ByVal thisChannel As Integer)

        Dim [nameSpace] As String
        Dim resName As String
        Dim ResourceStream As Stream
        Dim FileStream As FileStream
        Dim FName As String

        [nameSpace] = frmMain.GetType().Namespace

        Dim didCursor1 As Boolean = False
        Dim didCursor2 As Boolean = False

        Try

            'if the custom cursor has not been defined 
            'in setup, try to find it where the assembly is.

            'the resource name is readily derived from the name of the cursor file,
            'which is in the namespace directory

            If gVars.FLCursors.PanMode Is Nothing Then
                didCursor1 = True
            ElseIf IO.File.Exists(gVars.FLCursors.PanMode) = False Then
                didCursor1 = True
            End If

            ' Extraction uses the same steps for both cursors.
            If didCursor1 Then
                resName = "HandOpen.cur"
                ResourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream([nameSpace] + "." + resName)
                If ResourceStream IsNot Nothing Then
                    If ResourceStream.CanRead Then
                        FName = GetTempFile("", "FL_")
                        ' CreateNew throws if the temp name already exists, which sends control to
                        ' the Catch block before FLSetCursor runs.
                        FileStream = New FileStream(FName, FileMode.CreateNew)
                        Dim bw As BinaryWriter = New BinaryWriter(FileStream)
                        Dim ContentByte(ResourceStream.Length - 1) As Byte
                        ResourceStream.Read(ContentByte, 0, ResourceStream.Length)
                        bw.Write(ContentByte)
                        gVars.FLCursors.PanMode = FName
                        bw.Close()
                        FileStream.Close()
                    End If
                End If
            End If


            If gVars.FLCursors.PanGrab Is Nothing Then
                didCursor2 = True
            ElseIf IO.File.Exists(gVars.FLCursors.PanGrab) = False Then
                didCursor2 = True
            End If

            If didCursor2 Then
                resName = "HandClosed.cur"
                ResourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream([nameSpace] + "." + resName)
                If ResourceStream IsNot Nothing Then
                    If ResourceStream.CanRead Then
                        FName = GetTempFile("", "FL_")
                        FileStream = New FileStream(FName, FileMode.CreateNew)
                        Dim bw As BinaryWriter = New BinaryWriter(FileStream)
                        Dim ContentByte(ResourceStream.Length - 1) As Byte
                        ResourceStream.Read(ContentByte, 0, ResourceStream.Length)
                        bw.Write(ContentByte)
                        gVars.FLCursors.PanGrab = FName
                        bw.Close()
                        FileStream.Close()
                    Else
                        DebugOutput("*** SetCursors: could not read stream for " & resName)
                    End If
                Else
                    ' Logging every manifest resource name shows what name the lookup should have
                    ' used.
                    DebugOutput("*** SetCursors: got nothing from the resource stream for " & resName)
                    Dim allResources = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceNames()
                    For l As Integer = 0 To allResources.Length - 1
                        DebugOutput("*** SetCursors: resource " & l.ToString & " = " & allResources(l))
                    Next
                End If
            End If

            ' The same two slots are set for each channel opened.
            FLSetCursor(thisChannel, 1, gVars.FLCursors.PanMode)
            FLSetCursor(thisChannel, 2, gVars.FLCursors.PanGrab)

        Catch ex As Exception
            HandleError(True, ex, "", "SetCursors")
        End Try
    End Sub


    ''' <summary>
    ''' Creates the OverLook object only if none exists. Its dock bar is widened when too narrow,
    ''' and a fill-docked panel is created when the dock item has no control. The object is built on
    ''' that panel for gChannel, and saved settings are applied while refresh is suspended, followed
    ''' by one Refresh call.
    ''' </summary>
    Public Sub CreateOverlookObject()
        Dim OverLook As DockContainerItem

        Dim tempbar As Bar

        Try
            If OverLookObj Is Nothing Then
                OverLook = frmMain.DotNetBarManager1.GetItem("tbOverLook")
                If OverLook Is Nothing = False Then

                    If OverLook.ContainerControl Is Nothing = False Then
                        tempbar = OverLook.ContainerControl
                        ' A bar narrower than the minimum is set to 200, not to the minimum. With
                        ' a minimum of 150, a width of 120 becomes 200.
                        If tempbar.Width < gVars.MinDockContainerWidth Then tempbar.Width = 200
                    End If

                    If OverLook.Control Is Nothing Then
                        frmMain.PanelDockContainer_OverLook = New PanelDockContainer
                        frmMain.PanelDockContainer_OverLook.Dock = DockStyle.Fill
                        OverLook.Control = frmMain.PanelDockContainer_OverLook
                    End If

                    OverLookObj = New OverLookClass(frmMain.PanelDockContainer_OverLook, gChannel)

                    OverLookObj.SuspendRefresh()
                    ' Comparing with Nothing tests against the type's default value, so only
                    ' settings that differ from the default override the OverLookClass defaults.
                    If gVars.OverLookHighlightColor <> Nothing Then OverLookObj.HighlightColor = gVars.OverLookHighlightColor
                    If gVars.OverLookBorderColor <> Nothing Then OverLookObj.BorderColor = gVars.OverLookBorderColor
                    If gVars.OverLookReticleStyle <> Nothing Then OverLookObj.ReticleStyle = CType(gVars.OverLookReticleStyle, OverLookClass.Reticle_Style)
                    OverLookObj.Refresh()
                End If
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "CreateOverlookObject")
        End Try
    End Sub

End Module
