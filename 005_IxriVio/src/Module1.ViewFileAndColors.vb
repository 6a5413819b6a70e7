' Opens files in the viewer's child windows, picks each window's background color and keeps the
' color combo in step with a color dialog. The list form of ViewFile finds or opens one window per
' file, then sets the shared gChannel to each window in turn and calls the single-file form with
' NW_None, so each file is drawn into the window just chosen. The single-file form settles which
' window to use, sets its background through SetBGByFileType, sets the caption and draws. Colors
' travel as "R,G,B" text in config slot 64 of a window and are parsed back by ColorFromRGBString.
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports System.Runtime.InteropServices
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Net.Mail
Imports System.text
Imports PictureDBLibrary

Partial Module Module1

    Public Sub ViewFile(ByVal ThisFileList() As String, ByVal ViewTrigger As VT) 'Overload for ViewFile (string, VT, NEW_WINDOW)
        Try

            ' The file list is read from index 1, so an upper bound of 1 means exactly one file,
            ' and it goes straight to the single-file form, which decides the window itself.
            If UBound(ThisFileList) = 1 Then
                ViewFile(ThisFileList(1), ViewTrigger, NEW_WINDOW.NW_Decide, "")
                Return
            End If

            Dim i As Integer
            Dim k As Integer
            Dim ThisChildOpen(0) As Integer

            ' ThisChildOpen is also read from index 1, so it must end up with at least fCount
            ' entries before the drawing loop below.
            ThisChildOpen = FL_Wind_Collection.GetFreeWindowList

            Dim fCount As Integer = UBound(ThisFileList)
            ' Extra files past the window limit are not opened. Only the first MaxNumberOfWindows
            ' entries are viewed.
            If UBound(ThisFileList) > gVars.MaxNumberOfWindows Then
                MsgBox("To open this many windows, you must increase your " & vbCrLf & _
                    "Maximum Number of Windows setting in the Options Dialog." & vbCrLf & vbCrLf & _
                    "Your current maximum of " & gVars.MaxNumberOfWindows & " windows will be displayed.", MsgBoxStyle.Exclamation)
                fCount = gVars.MaxNumberOfWindows
            End If
            gVars.DelayTiling = True
            ' This only tops up the free windows. With 3 files and a free list whose upper bound
            ' is 1, windows are opened for i = 2 and 3, and each new index is appended, giving
            ' entries 1 to 3.
            For i = UBound(ThisChildOpen) + 1 To fCount
                k = OpenGalriNexWindow(False)
                ReDim Preserve ThisChildOpen(UBound(ThisChildOpen) + 1)
                ThisChildOpen(UBound(ThisChildOpen)) = k
            Next

            ' Tiling is held off while the windows open and done once here, only if AutoTile is
            ' on.
            If gVars.AutoTile Then frmMain.LayoutMdi(gVars.TilePreference)
            gVars.DelayTiling = False

            For i = 1 To fCount
                gChannel = ThisChildOpen(i)
                DebugOutput("ViewFile - gChannel: " & gChannel)
                ' NW_None stops the single-file form from picking another window, so it draws into
                ' the gChannel set just above.
                ViewFile(ThisFileList(i), ViewTrigger, NEW_WINDOW.NW_None, "")
            Next
        Catch ex As Exception
            ' The flag is cleared here as well, so a failure partway through does not leave tiling
            ' held off.
            gVars.DelayTiling = False
            HandleError(True, ex, "", "ViewFile-List")
        End Try
    End Sub

    Public Sub ViewFile(ByVal ThisFile As String, ByVal ViewTrigger As VT, Optional ByVal NewWindow As NEW_WINDOW = NEW_WINDOW.NW_Decide, Optional ByVal LayoutName As String = "")
        'Default value: Make sure the user's currently active GalriNex window (if applicable) is used

        Try
            Dim thisresult As Integer
            Dim NewChildIndex As Integer
            Dim OpenInNewWindow As Boolean = gVars.OpenFilesInNewWindow
            Dim FileToView As String

            ' The raw link string is kept for logging, and only the extracted name is drawn, sized
            ' and shown in the caption.
            FileToView = GetFileNamefromLinkString(ThisFile)

            DebugOutput("Viewing: " & ThisFile)

            'If To Keep Files in current Window is checked, force a new window
            If GetFLStatus(gChannel, 46) = 1 Then
                NewWindow = NEW_WINDOW.NW_Force
            End If

            ' A command line naming several files forces the new-window choice for NW_Decide, even
            ' when the option is off.
            If ViewTrigger = VT.CommandLine And gListOfFiles.Length > 2 Then
                OpenInNewWindow = True
            End If

            ' NW_Decide reuses a free window when new windows are wanted and opens one only if
            ' none is free. Otherwise it opens one only when gChannel is 0. NW_Force always opens
            ' a window here, unlike ViewThisTempFile, which tries a free window first.
            Select Case NewWindow
                Case NEW_WINDOW.NW_Decide
                    If OpenInNewWindow Then
                        NewChildIndex = FL_Wind_Collection.GetFreeWindow
                        If NewChildIndex > 0 Then
                            gChannel = NewChildIndex
                            DebugOutput("ViewFileSW - gChannel: " & gChannel)
                        Else
                            OpenGalriNexWindow(False)
                        End If
                    ElseIf gChannel = 0 Then
                        OpenGalriNexWindow(False)
                    End If
                Case NEW_WINDOW.NW_Force
                    OpenGalriNexWindow(False)
                Case Else
                    If gChannel = 0 Then OpenGalriNexWindow(False)
            End Select
            gVars.ViewTrigger = ViewTrigger
            StatusBar.Status = "Generating Drawing..."

            FL_Wind_Collection.WindowIsUsed(gChannel) = True
            FL_Wind_Collection.WindowIsCompare(gChannel) = False

            ' DoRepaint is False because the window is redrawn by DrawDwgFile below.
            SetBGByFileType(gChannel, FileToView, False)

            ' Drawing errors are caught here and only shown as a message. The outer handler covers
            ' the window setup.
            Try
                StopDrawing(gChannel)

                Dim ThisCaption As String

                ' A page name is applied only to the listed file types. Raster types take it as a
                ' page number through Val, so "3" gives page 3 and text with no leading digits
                ' gives 0.
                If LayoutName <> "" Then 'set the active tab/page to draw

                    Select Case IdentifyFileType(FileToView)
                        Case 1, 5, 7, 29, 28 'dwg, dgn, iges, emf, wmf
                            SetActiveLayout(gChannel, LayoutName, 0)
                        Case 8, 11, 12, 17, 18, 24  'tif, jpg, bmp, png, gif, pcx
                            SetPageNumber(gChannel, CInt(Val(LayoutName)))
                    End Select
                End If

                ' The window is first drawn with an empty name, before the caption is set and
                ' before the real file is drawn further down.
                thisresult = DrawDwgFile(gChannel, "")

                If gVars.DisplayFileSize AndAlso File.Exists(FileToView) Then
                    Dim ds As New System.IO.FileInfo(FileToView)
                    ThisCaption = Path.GetFileName(FileToView) & ", Bytes: " & ds.Length.ToString
                Else
                    ThisCaption = Path.GetFileName(FileToView)
                End If
                FL_Wind_Collection(gChannel) = ThisCaption

                If gVars.DisplayPathInCaptionBar Then
                    FL_Wind_Collection.ToolTipForThisChannel(gChannel) = FileToView
                End If

                ' DoEvents lets the new caption and status text show before the real draw runs.
                System.Windows.Forms.Application.DoEvents()
                thisresult = DrawDwgFile(gChannel, FileToView)

                ' -5 and -2 get messages. On -2 the window is drawn again with an empty name, the
                ' same call made before the real draw. 0 needs no action.
                Select Case thisresult
                    Case -5
                        MsgboxA("The file type you are attempting to view is a 3D format, which" & vbCrLf & _
                            " is supported in the Professional version of GalriNex." & vbCrLf & vbCrLf & _
                            "Contact Dordevel Software for an upgrade quotation" & vbCrLf & _
                            "at sales@vendor.example", Nothing, MsgBoxStyle.OkOnly)
                    Case -2
                        StatusBar.Status = "File does not exist: " & FileToView
                        MsgboxA("File does not exist: " & FileToView, Nothing, MsgBoxStyle.OkOnly)
                        thisresult = DrawDwgFile(gChannel, "")
                    Case 0
                End Select

            Catch ex As Exception
                MsgboxA("Error viewing file!", Nothing, MsgBoxStyle.OkOnly)
            End Try
        Catch ex As Exception
            HandleError(True, ex, "", "ViewFile")
        End Try
    End Sub

    ''' <summary>
    ''' Window choice matches ViewFile, except that NW_Force reuses a free window before opening
    ''' one. The window's compare flag, caption and layout are left as they are.
    ''' </summary>
    Public Sub ViewThisTempFile(ByVal ThisFile As String, Optional ByVal NewWindow As NEW_WINDOW = NEW_WINDOW.NW_Decide)
        'Default value: Make sure the user's currently active GalriNex window (if applicable) is used
        'This routine is similar to ViewFile(), except that the object viewed is only a temp file, used 
        'for purposes such as highlighting the icon for the file which is selected, plotting, bookmarking, etc.

        Try
            Dim thisnewchildindex As Integer
            Select Case NewWindow
                Case NEW_WINDOW.NW_Decide
                    If gVars.OpenFilesInNewWindow Then
                        thisnewchildindex = FL_Wind_Collection.GetFreeWindow
                        If thisnewchildindex > 0 Then
                            gChannel = thisnewchildindex
                            DebugOutput("ViewThisTempFile - gChannel: " & gChannel)
                        Else
                            OpenGalriNexWindow(False)
                        End If
                    ElseIf gChannel = 0 Then
                        OpenGalriNexWindow(False)
                    End If
                Case NEW_WINDOW.NW_Force
                    thisnewchildindex = FL_Wind_Collection.GetFreeWindow
                    If thisnewchildindex > 0 Then
                        gChannel = thisnewchildindex
                        DebugOutput("ViewThisTempFile - gChannel: " & gChannel)
                    Else
                        OpenGalriNexWindow(False)
                    End If
                Case Else
                    If gChannel = 0 Then OpenGalriNexWindow(False)
            End Select

            StatusBar.Status = "Generating Drawing..."

            FL_Wind_Collection.WindowIsUsed(gChannel) = True

            SetBGByFileType(gChannel, ThisFile, False)

            Try
                StopDrawing(gChannel)
                ' Only the -5 result is reported. Any other result from DrawThisTempFile passes
                ' silently.
                Select Case DrawThisTempFile(gChannel, ThisFile)
                    Case -5
                        MsgboxA("The file type you are attempting to view is a 3D format, which" & vbCrLf & _
                            " is supported in the Professional version of GalriNex." & vbCrLf & vbCrLf & _
                            "Contact Dordevel Software for an upgrade quotation" & vbCrLf & _
                            "at sales@vendor.example", Nothing, MsgBoxStyle.OkOnly)
                End Select

            Catch ex As System.Exception
                MsgboxA("Error viewing file!", Nothing, MsgBoxStyle.OkOnly)
            End Try
        Catch ex As System.Exception
            HandleError(True, ex, "", "ViewThisTempFile")
        End Try
    End Sub

    Public Sub SetColorFromDialog(ByVal ThisCombo As ComboBoxEx)
        'This is the routine that opens the system color dialog and stores the chosen color
        Dim CD As New ColorDialog
        Dim strbuff As New StringBuilder(30)

        Try
            ' The flag stays True for the whole routine and is cleared in Finally, even when an
            ' error occurs.
            mFillingBackgroundColorCombo = True
            ' The dialog opens on the current window's background, read from config slot 64 as
            ' "R,G,B" text.
            GetFLConfig(gChannel, 64, 0, strbuff)
            CD.Color = ColorFromRGBString(strbuff.ToString)

            ' On Cancel nothing changes. On OK the chosen color becomes the default background
            ' even when the combo has an empty name and is not rebuilt.
            If CD.ShowDialog = Windows.Forms.DialogResult.OK Then 'user selects a custom color to add to the combobox
                gVars.BGColor = CD.Color
                If ThisCombo.Name <> "" Then
                    Dim NewBGItem As BG_COLOR_ITEM = Nothing
                    Dim BGItem As BG_COLOR_ITEM
                    Dim FoundColor As Boolean = False

                    ' A color already in the list is reused, so picking the same color twice adds
                    ' no duplicate entry.
                    For Each BGItem In gVars.BackgroundColorList
                        If BGItem.Color.Equals(gVars.BGColor) Then
                            FoundColor = True
                            NewBGItem = BGItem
                            Exit For
                        End If
                    Next

                    If Not FoundColor Then
                        BGItem = New BG_COLOR_ITEM
                        ' A new color gets ColorIndex 99, is appended to the shared list, and
                        ' stays there for later rebuilds.
                        BGItem.ColorIndex = 99
                        BGItem.Color = gVars.BGColor
                        ReDim Preserve gVars.BackgroundColorList(UBound(gVars.BackgroundColorList) + 1)
                        gVars.BackgroundColorList(UBound(gVars.BackgroundColorList)) = BGItem
                        NewBGItem = BGItem
                    End If
                    ThisCombo.Items.Clear()

                    For Each BGItem In gVars.BackgroundColorList
                        ThisCombo.Items.Add(BGItem)
                    Next
                    BGItem = New BG_COLOR_ITEM
                    BGItem.ColorIndex = 100
                    ThisCombo.Items.Add(BGItem)  'This add a blank space in the list for the custom color option
                    ' The item for the chosen color is selected, whether it was found or just
                    ' added.
                    ThisCombo.SelectedItem = NewBGItem
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "SetColorFromDialog")
        Finally
            mFillingBackgroundColorCombo = False
        End Try
    End Sub

    Private Sub SetBGByFileType(ByVal ThisChannel As Integer, Optional ByVal ThisFile As String = "", Optional ByVal DoRepaint As Boolean = True)
        'sub to set the back ground color based on the file type in a window

        Dim strBuffer As New StringBuilder(256)
        Dim NewBGColor As Color
        Dim CurrentBGColor As Color
        Dim strExt As String
        Dim ConfigFlag As Integer


        Try
            ' With no file given, the name of the drawing now loaded in the window is used.
            If ThisFile = "" Then
                Dim strfilebuff As New StringBuilder(256)
                GetDwgName(ThisChannel, strfilebuff)
                ThisFile = strfilebuff.ToString
            End If

            'get the current bgcolor
            GetFLConfig(ThisChannel, 64, ConfigFlag, strBuffer)
            ' The window's current background is read so that the setting is rewritten only when
            ' it changes.
            CurrentBGColor = ColorFromRGBString(strBuffer.ToString)

            'set the default bgcolor from options
            NewBGColor = gVars.BGColor

            'check to see if this is a file exception
            strExt = UCase(Path.GetExtension(ThisFile))

            ' Exceptions are read from index 1, and the first matching extension wins. The
            ' extension is upper-cased with its dot, so "a.tif" gives ".TIF" and takes that
            ' entry's color instead of gVars.BGColor.
            If FL_BG_Exceptions.Length > 1 Then
                For i As Integer = 1 To UBound(FL_BG_Exceptions)
                    If FL_BG_Exceptions(i).Extension = strExt Then
                        NewBGColor = FL_BG_Exceptions(i).Color
                        Exit For
                    End If
                Next
            End If


            'Change the color if it is different
            If Not NewBGColor.Equals(CurrentBGColor) Then
                ' The color is stored in the same "R,G,B" form that ColorFromRGBString parses. For
                ' example, white is stored as "255,255,255".
                SetFLConfig(ThisChannel, 64, 0, NewBGColor.R.ToString & "," & NewBGColor.G.ToString & "," & NewBGColor.B.ToString)
                If DoRepaint Then SendFLCommand(ThisChannel, eFL_Cmd.VIRTREGEN, 0)
            End If

        Catch ex As Exception
            HandleError(True, ex, "", "SetBGByFileType")
        End Try
    End Sub

    ''' <summary>
    ''' "255,128,0" gives R 255, G 128, B 0. A string with other than three parts, a non-number, or
    ''' a part outside 0 to 255 returns an empty Color instead of throwing.
    ''' </summary>
    Public Function ColorFromRGBString(ByVal RGBString As String) As Drawing.Color
        Try
            Dim ThisArray() As String
            ThisArray = RGBString.Split(CChar(","))

            If ThisArray.Length = 3 Then
                Return Drawing.Color.FromArgb(CInt(ThisArray(0)), _
                                CInt(ThisArray(1)), _
                                CInt(ThisArray(2)))
            End If
            Return New Drawing.Color
        Catch
            Return New Drawing.Color
        End Try
    End Function

    Public Sub GalriNexCoordsCallBack(ByVal ThisChannel As Integer, ByVal x As Double, ByVal y As Double)
        Try
            ' Coordinates from any window other than the active one are ignored.
            If gChannel <> ThisChannel Then Exit Sub
            ' The format gives at least one whole digit and one to three decimals, so 12.34567
            ' shows as "12.346" and 5 as "5.0".
            StatusBar.Coords = Format(x, "##0.0##") & ", " & Format(y, "##0.0##")
        Catch ex As System.Exception
            HandleError(True, ex, "", "GalriNexCoordsCallBack")
        End Try
    End Sub

End Module
