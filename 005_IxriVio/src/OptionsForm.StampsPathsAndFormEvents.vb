' Handles part of the options dialog: print stamp settings, path and file pickers with optional
' existence checks, a pick box preview, and the form's load, activate, close and mouse wheel
' events. Each of six stamp slots is read from the channel as a caret-coded string and decoded by
' ParseStampString into the matching item of cboStampPosition. CreateStampString turns an item's
' bracket-token text and font back into that caret encoding. The load handler restores the saved
' window bounds and fills the controls, and the close handler writes the bounds back under the
' same keys. mInFormLoad is True only while GetOptions runs during load.
Option Strict Off
Option Explicit On

Imports System
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Partial Public Class OptionsForm
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "PrintStamp"

    ''' <summary>
    ''' Reads stamp slots 1 to 6 in order and decodes each into combo item (slot - 1). Each slot
    ''' takes two calls: the first, with a null buffer, returns the text length, and the second
    ''' fills a buffer of that size. A length of zero or less leaves that slot's combo item
    ''' untouched.
    ''' </summary>
    Private Sub GetPrintStampInfo()

        Dim FLCfgLen As Integer
        Dim StampStr As System.Text.StringBuilder
        Dim ThisStamp As Integer

        Try
            For ThisStamp = 1 To 6
                FLCfgLen = Declare_APIs.GetFLConfigNull(gChannel, CFGTYPE.PRINT_STAMPS, ThisStamp, 0)
                If FLCfgLen > 0 Then
                    ' The extra character of capacity leaves room for a terminating null beyond
                    ' the reported length.
                    StampStr = New System.Text.StringBuilder(FLCfgLen + 1)
                    Declare_APIs.GetFLConfig(gChannel, CFGTYPE.PRINT_STAMPS, ThisStamp, StampStr)
                    ParseStampString(ThisStamp, StampStr.ToString)
                End If
            Next

        Catch ex As System.Exception
            ' One failing slot ends the loop, so later slots are not read.
            Call HandleError(True, ex, "", "GetPrintStampInfo")
        End Try

    End Sub

    ''' <summary>
    ''' Reverses ParseStampString. Location is 1-based, like the slots read in GetPrintStampInfo.
    ''' Known bracket tokens become caret codes, CR/LF pairs become ^R, and other characters pass
    ''' through. The font (^F name, ^P size, ^S style as an integer) and a background flag are
    ''' appended at the end. For example, item text "[Date] [Path]" in Arial 10 Bold, not
    ''' transparent, gives "^D ^NP^FArial^P10^S1^B1". An item with empty text yields "" and gets no
    ''' font or background codes.
    ''' </summary>
    Private Function CreateStampString(ByVal Location As Integer) As String


        Dim StampItem As PRINT_STAMP
        Dim StampStr As String
        Dim SourceStr As String
        Dim ThisStr As String
        Dim Position As Integer
        Dim Start As Integer
        Dim Ch As String
        Dim RetStr As String
        Dim ItemPosition As Integer

        ItemPosition = Location - 1
        StampStr = ""

        StampItem = cboStampPosition.Items(ItemPosition)
        'Format of items are ([Date]; [Filename]; [FontName]; [Path]^s10^f1;)
        If StampItem.Text = "" Then
            CreateStampString = ""
            Exit Function
        End If

        Try
            SourceStr = StampItem.Text
            Position = 0
            ' Position is advanced inside each branch rather than at the end of the loop, because
            ' a recognised token skips several characters at once.
            Do While Position <= SourceStr.Length - 1
                ThisStr = SourceStr.Substring(Position, 1)
                If ThisStr = "[" Then
                    RetStr = ""
                    Start = Position + 1
                    ' Collects the characters between "[" and the next "]". Start is left just
                    ' past the "]", or at the end of the text if there is none.
                    Do While Start <= SourceStr.Length - 1
                        Ch = SourceStr.Substring(Start, 1)
                        If Ch = "]" Then
                            Start = Start + 1  'Skip over the "]"
                            Exit Do
                        Else
                            RetStr = RetStr & Ch
                        End If
                        Start = Start + 1
                    Loop
                    RetStr = GetOutputCodeForThis(RetStr)
                    ' An unknown token such as "[Foo]" gives "". Then only the "[" is copied and
                    ' scanning resumes one character later, so "Foo]" is also copied as plain
                    ' text.
                    If RetStr <> "" Then
                        StampStr = StampStr & RetStr
                        Position = Start
                    Else
                        StampStr = StampStr & ThisStr
                        Position = Position + 1
                    End If
                ElseIf ThisStr = vbCr Then
                    ' A CR is written as ^R, and a following LF is swallowed, so a Windows line
                    ' break becomes a single ^R code.
                    StampStr = StampStr & "^R"  'carriage return
                    Position = Position + 1
                    Ch = SourceStr.Substring(Position, 1)
                    If Ch = vbLf Then 'Skip over the Line Feed char
                        Position = Position + 1
                    End If
                Else
                    StampStr = StampStr & ThisStr
                    Position = Position + 1
                End If
            Loop
            ' Font codes are written only when there is both a stored font name and a Font object.
            ' FontStyle flags combine into one integer, so Bold and Italic give ^S3.
            If StampItem.FontName <> "" AndAlso Not StampItem.MyFont Is Nothing Then
                StampStr = StampStr & "^F" & StampItem.MyFont.Name
                StampStr = StampStr & "^P" & StampItem.MyFont.SizeInPoints.ToString
                StampStr = StampStr & "^S" & CStr(CInt(StampItem.MyFont.Style))
            End If
            ' ^B0 marks a transparent background and ^B1 an opaque one, matching ParseStampString,
            ' which treats only "1" as opaque.
            If StampItem.Transparent Then
                StampStr = StampStr & "^B0"
            Else
                StampStr = StampStr & "^B1"
            End If
            CreateStampString = StampStr

        Catch ex As System.Exception
            Call HandleError(True, ex, "", "CreateStampString")
            CreateStampString = ""
        End Try

    End Function

    ''' <summary>
    ''' Maps a bracket token name, compared without regard to case, to its caret code. Any other
    ''' name returns "", which tells CreateStampString to keep the text literally. ParseStampString
    ''' produces these same seven token names when decoding.
    ''' </summary>
    Private Function GetOutputCodeForThis(ByVal ThisStr As String) As String

        Select Case LCase(ThisStr)
            Case "date"
                GetOutputCodeForThis = "^D"
            Case "time"
                GetOutputCodeForThis = "^T"
            Case "path"
                GetOutputCodeForThis = "^NP"
            Case "filename"
                GetOutputCodeForThis = "^NF"
            Case "flusername"
                GetOutputCodeForThis = "^UF"
            Case "winusername"
                GetOutputCodeForThis = "^UW"
            Case "return"
                GetOutputCodeForThis = "^R"
            Case Else
                GetOutputCodeForThis = ""
        End Select

    End Function

    ''' <summary>
    ''' Decodes a caret-coded stamp string into the combo item for slot Location. Plain characters
    ''' and the codes D, T, R, N and U are appended to the item's Text as bracket tokens. F, W, S
    ''' and P each read a value up to the next "^". B reads exactly one character, and O skips its
    ''' value entirely. For example, "^D ^NF^FArial^P10^S1^B1" gives Text "[Date] [Filename]", font
    ''' Arial 10 Bold, and Transparent False. Letters are matched without regard to case. An empty
    ''' string changes nothing.
    ''' </summary>
    Private Sub ParseStampString(ByVal Location As Integer, ByVal StampStr As String)

        Dim Position As Integer
        Dim StampItem As PRINT_STAMP
        Dim ThisStr As String
        Dim ItemPosition As Integer
        Dim StampStyle As System.Drawing.FontStyle

        ItemPosition = Location - 1
        'Format of items are ([Date]; [Filename]; [FontName]; [Path]^s10^f1;)
        If StampStr <> "" Then
            Try
                StampItem = cboStampPosition.Items(ItemPosition)

                Position = 0
                Do While Position <= StampStr.Length - 1
                    ThisStr = StampStr.Substring(Position, 1)
                    ' Position is moved onto the code letter. If the letter matches no case below,
                    ' Position is not advanced, so the next pass copies the letter as ordinary
                    ' text ("^X" becomes "X").
                    If ThisStr = "^" Then
                        Position = Position + 1
                        ThisStr = StampStr.Substring(Position, 1)
                        Select Case ThisStr
                            Case "F", "f"
                                ' Font Name starts here
                                Position = Position + 1
                                ' Each value loop stops on the "^" of the next code without
                                ' consuming it, so the outer loop then decodes that code. A value
                                ' that runs to the end of the string ends the whole parse.
                                Do While Position <= StampStr.Length - 1
                                    ThisStr = StampStr.Substring(Position, 1)
                                    If ThisStr = "^" Then
                                        Exit Do
                                    Else
                                        StampItem.FontName = StampItem.FontName & ThisStr
                                    End If
                                    Position = Position + 1
                                Loop
                            Case "W", "w"
                                ' Font Style starts here
                                Position = Position + 1
                                Do While Position <= StampStr.Length - 1
                                    ThisStr = StampStr.Substring(Position, 1)
                                    If ThisStr = "^" Then
                                        Exit Do
                                    Else
                                        ' ^W holds a style as words rather than a number. Any ^W
                                        ' text later overrides the numeric ^S style when the Font
                                        ' is built.
                                        StampItem.OldFontStyle = StampItem.OldFontStyle & ThisStr
                                    End If
                                    Position = Position + 1
                                Loop
                            Case "S", "s"
                                ' Font Style starts here
                                Dim StyleDigits As String = ""
                                Position = Position + 1
                                Do While Position <= StampStr.Length - 1
                                    ThisStr = StampStr.Substring(Position, 1)
                                    If ThisStr = "^" Then
                                        Exit Do
                                    Else
                                        StyleDigits = StyleDigits & ThisStr
                                    End If
                                    Position = Position + 1
                                Loop
                                ' Val reads leading digits and gives 0 for empty or non-numeric
                                ' text, so "^S" with no digits means the regular style.
                                StampItem.FontStyle = CInt(Val(StyleDigits))
                            Case "P", "p"
                                ' Font Size starts here
                                Dim SizeDigits As String = ""
                                Position = Position + 1
                                Do While Position <= StampStr.Length - 1
                                    ThisStr = StampStr.Substring(Position, 1)
                                    If ThisStr = "^" Then
                                        Exit Do
                                    Else
                                        SizeDigits = SizeDigits & ThisStr
                                    End If
                                    Position = Position + 1
                                Loop
                                ' CInt rounds a fractional size to a whole number, so a size
                                ' written as 10.5 by CreateStampString comes back as 10.
                                StampItem.FontSize = CInt(Val(SizeDigits))
                            Case "B", "b"
                                'transparent background
                                Position = Position + 1
                                ' Only "1" means an opaque background; any other character after
                                ' ^B makes the stamp transparent. Both characters are consumed.
                                If StampStr.Substring(Position, 1) = "1" Then
                                    StampItem.Transparent = False
                                Else
                                    StampItem.Transparent = True
                                End If
                                Position = Position + 1
                            Case "D", "d"
                                'Date code
                                StampItem.Text = StampItem.Text & "[Date]"
                                Position = Position + 1
                            Case "T", "t"
                                'Time code
                                StampItem.Text = StampItem.Text & "[Time]"
                                Position = Position + 1
                            Case "R", "r"
                                'Carriage return
                                StampItem.Text = StampItem.Text & "[Return]"
                                Position = Position + 1
                            Case "N", "n"
                                'Path, Filename
                                Position = Position + 1
                                ' After ^N, the next character picks [Path] or [Filename]. Any
                                ' other character adds nothing but is still consumed.
                                If Position <= StampStr.Length Then 'Then call it done
                                    ThisStr = StampStr.Substring(Position, 1)
                                    Select Case ThisStr
                                        Case "P", "p"
                                            StampItem.Text = StampItem.Text & "[Path]"
                                        Case "F", "f"
                                            StampItem.Text = StampItem.Text & "[Filename]"
                                    End Select
                                Else
                                    Exit Do 'Assume we are done!
                                End If
                                Position = Position + 1
                            Case "U", "u"
                                'FL user name, Win user name
                                Position = Position + 1
                                ' After ^U, "F" gives [FLUserName] and "W" gives [WinUserName].
                                ' The selector is consumed whether or not it matches, and a ^U at
                                ' the very end stops parsing.
                                If Position <= StampStr.Length - 1 Then 'Then call it done
                                    ThisStr = StampStr.Substring(Position, 1)
                                    Select Case ThisStr
                                        Case "F", "f"
                                            StampItem.Text = StampItem.Text & "[FLUserName]"
                                        Case "W", "w"
                                            StampItem.Text = StampItem.Text & "[WinUserName]"
                                    End Select
                                Else
                                    Exit Do 'Assume we are done!
                                End If
                                Position = Position + 1
                            Case "O", "o"
                                'Flash code
                                Position = Position + 1
                                ' The ^O value is skipped up to the next "^" and never stored, so
                                ' CreateStampString cannot write it back.
                                Do While Position <= StampStr.Length - 1
                                    ThisStr = StampStr.Substring(Position, 1)
                                    If ThisStr = "^" Then
                                        Exit Do
                                    End If
                                    Position = Position + 1
                                Loop
                        End Select
                    Else
                        StampItem.Text = StampItem.Text & ThisStr
                        Position = Position + 1
                    End If
                Loop
                ' A Font is built only when a font name was decoded. Its style comes from the ^W
                ' words when present, otherwise from ^S.
                If StampItem.FontName <> "" Then
                    ' See if we have a valid Font
                    StampStyle = 0
                    If StampItem.OldFontStyle <> "" Then
                        ' We have an old style font - the Drawing Font was more forgiving!
                        If InStr(StampItem.OldFontStyle, "bold", CompareMethod.Text) > 0 Then StampStyle = FontStyle.Bold
                        If InStr(StampItem.OldFontStyle, "italic", CompareMethod.Text) > 0 Then StampStyle = StampStyle Or FontStyle.Italic
                    Else
                        StampStyle = StampItem.FontStyle
                    End If
                    StampItem.MyFont = New System.Drawing.Font(StampItem.FontName, StampItem.FontSize, StampStyle)
                End If

            Catch ex As System.Exception
                Call HandleError(True, ex, "", "ParseStampString")
            End Try
        End If

    End Sub

#End Region

    ''' <summary>
    ''' With the verify checkbox cleared, every path is accepted. In directory mode, a path starting
    ''' with "." is accepted without checking, and any other path must be an existing directory.
    ''' Every other PathType must name an existing file. Any exception, for example from a Nothing
    ''' thisPath, returns False.
    ''' </summary>
    Private Function VerifyPath(ByVal thisPath As String, ByVal PathType As Path_Type) As Boolean

        ' Call with Path_Type=1 for a Path
        ' Call with Path_Type=0 for a File

        Try
            If Not chkVerifyPaths.Checked Then
                ' do not do anything!
                VerifyPath = True
                Exit Function
            End If

            If PathType = Path_Type.PathOnly Then
                If thisPath.StartsWith(".") Then
                    ' Do not verify...may be relative
                    VerifyPath = True
                Else
                    VerifyPath = System.IO.Directory.Exists(thisPath)
                End If
            Else
                VerifyPath = System.IO.File.Exists(thisPath)
            End If
        Catch ex As Exception
            VerifyPath = False
        End Try

    End Function

    ''' <summary>
    ''' Shows a folder browser whose prompt depends on the WhatFor key. An unrecognised key keeps
    ''' the dialog's default description. When the user picks a folder, the result always ends in
    ''' "\". Cancel or any error returns CurPath unchanged.
    ''' </summary>
    Private Function GetPathFor(ByVal WhatFor As String, ByVal CurPath As String) As String

        Dim Dialog As New FolderBrowserDialog
        Dim RetPath As String

        Try
            Select Case WhatFor
                Case "XrefPath"
                    Dialog.Description = "Select the path to your external reference files:"
                Case "CadFontPath"
                    Dialog.Description = "Select the path to your CAD fonts:"
                Case "RedFilePath"
                    Dialog.Description = "Select the path for storing your Redline files:"
                Case "RedOptionsPath"
                    Dialog.Description = "Select the path for storing your Redline Options file:"
                Case "LinkFilePath"
                    Dialog.Description = "Select the path for storing your Link files:"
                Case "LayerConfigFolder"
                    Dialog.Description = "Select the path for your Layer Configration file:"
            End Select
            ' The dialog starts in CurPath only when it is non-empty and exists as a directory;
            ' otherwise the dialog keeps its own default.
            If CurPath <> "" Then
                If System.IO.Directory.Exists(CurPath) Then
                    Dialog.SelectedPath = CurPath
                End If
            End If
            If Dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                RetPath = Dialog.SelectedPath
                If Not RetPath.EndsWith("\") Then
                    RetPath = RetPath & "\"
                End If
                GetPathFor = RetPath
            Else
                GetPathFor = CurPath
            End If

        Catch ex As Exception
            GetPathFor = CurPath
        End Try

    End Function

    ''' <summary>
    ''' Shows an open-file dialog for a .red symbol file, titled according to the WhatFor key. An
    ''' unrecognised key leaves the title default and the filter empty. Unlike GetPathFor, Cancel or
    ''' an error returns "" rather than CurPath, so callers must treat "" as no selection.
    ''' </summary>
    Private Function GetFileFor(ByVal WhatFor As String, ByVal CurPath As String) As String

        Dim Dialog As New OpenFileDialog

        Dim MyFilter As String = ""

        Try
            Select Case WhatFor
                Case "RedSymbolPath"
                    Dialog.Title = "Select the Symbol file you wish to use for Redlining:"
                    MyFilter = "Redline File (*.red)|*.red"
                Case "LinkSymbolPath"
                    Dialog.Title = "Select the Symbol file you wish to use for Linking:"
                    MyFilter = "Redline File (*.red)|*.red"
            End Select

            ' CurPath is used only if it names an existing directory. A CurPath that is a file
            ' leaves the initial directory unset.
            If CurPath <> "" Then
                If System.IO.Directory.Exists(CurPath) Then
                    Dialog.InitialDirectory = CurPath
                End If
            End If
            Dialog.Filter = MyFilter
            Dialog.FilterIndex = 0
            If Dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                GetFileFor = Dialog.FileName
            Else
                GetFileFor = ""
            End If

        Catch ex As Exception
            GetFileFor = ""
        End Try

    End Function

    ''' <summary>
    ''' Renders a preview of the pick box into a new bitmap sized to pnlPickBox. It draws a white
    ''' square of half-width PickBoxSize, centred on black, with crosshair arms reaching 15 -
    ''' PickBoxSize pixels beyond each side. For a 100 x 60 panel and size 5, the centre is (50,
    ''' 30), the square spans 45..55 by 25..35, and the left arm runs from x 35 to 45. At size 15 or
    ''' more the arms have zero length.
    ''' </summary>
    Private Sub DrawPickBox(ByVal PickBoxSize As Integer)

        Dim HalfWidth As Integer
        Dim HalfHeight As Integer
        Dim LeftSide As Integer
        Dim RightSide As Integer
        Dim TopSide As Integer
        Dim BottomSide As Integer
        Dim myBitMap As System.Drawing.Bitmap
        Dim myGr As System.Drawing.Graphics
        Dim myPen As System.Drawing.Pen
        Dim myLeft As Integer
        Dim myRight As Integer
        Dim myTop As Integer
        Dim myBottom As Integer
        Dim ExtendedLineLen As Integer

        Try
            ' CInt rounds halves to even, so a width of 101 gives a centre of 50.
            HalfWidth = CInt(pnlPickBox.Width / 2)
            HalfHeight = CInt(pnlPickBox.Height / 2)
            LeftSide = HalfWidth - PickBoxSize
            RightSide = HalfWidth + PickBoxSize
            TopSide = HalfHeight - PickBoxSize
            BottomSide = HalfHeight + PickBoxSize

            myBitMap = New Drawing.Bitmap(pnlPickBox.Width, pnlPickBox.Height)
            myGr = Drawing.Graphics.FromImage(myBitMap)
            myPen = New Pen(Color.White)

            myGr.Clear(Color.Black)
            myGr.DrawRectangle(myPen, New Rectangle(LeftSide, TopSide, PickBoxSize * 2, PickBoxSize * 2))
            ExtendedLineLen = 15 - PickBoxSize
            If ExtendedLineLen < 0 Then ExtendedLineLen = 0

            myLeft = LeftSide - ExtendedLineLen
            myRight = RightSide + ExtendedLineLen
            myTop = TopSide - ExtendedLineLen
            myBottom = BottomSide + ExtendedLineLen

            myGr.DrawLine(myPen, myLeft, HalfHeight, LeftSide, HalfHeight) 'left line
            myGr.DrawLine(myPen, myRight, HalfHeight, RightSide, HalfHeight) ' right line
            myGr.DrawLine(myPen, HalfWidth, myTop, HalfWidth, TopSide) 'top line
            myGr.DrawLine(myPen, HalfWidth, myBottom, HalfWidth, BottomSide) 'bottom line

            ' The new bitmap is assigned before the previous one is disposed, so the panel never
            ' points at a disposed image. The new bitmap stays owned by the panel until the next
            ' redraw replaces it.
            Dim oldImage As System.Drawing.Image = pnlPickBox.BackgroundImage
            pnlPickBox.BackgroundImage = myBitMap
            If oldImage IsNot Nothing Then oldImage.Dispose()
            myPen.Dispose()
            myGr.Dispose()

        Catch ex As System.Exception
            Call HandleError(True, ex, "", "DrawPickBox")
        End Try

    End Sub

    ''' <summary>
    ''' Each slider change redraws the preview at the new size.
    ''' </summary>
    Private Sub slPickBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles slPickBox.ValueChanged
        DrawPickBox(slPickBox.Value)
    End Sub

    ''' <summary>
    ''' Restores the window bounds saved by OptionsForm_FormClosed, fills the controls, and shows
    ''' the 3D display mode controls only when IsFLProfessional is 1. mInFormLoad is cleared on both
    ''' the normal path and the error path, so it cannot stay True after load.
    ''' </summary>
    Private Sub OptionsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim FormX As Integer
        Dim FormY As Integer
        Dim FormH As Integer
        Dim FormW As Integer
        Dim NewRect As Rectangle

        Me.Icon = frmMain.Icon
        Me.EnableGlass = gVars.UseWindowsGlassForForms

        'Not ready to add DBMS support yet!!!  Hide the Connection tab
        tbDBMS.Visible = False

        Try
            ' -10000 is the default returned when no position was saved. It is mapped to 0, so a
            ' first run opens at the top-left, subject to FitOnScreen.
            FormX = FLUser.ReadInt("OptX", -10000)
            FormY = FLUser.ReadInt("OptY", -10000)
            FormW = FLUser.ReadInt("OptW", 646)
            FormH = FLUser.ReadInt("OptH", 420)
            If FormX = -10000 Then FormX = 0
            If FormY = -10000 Then FormY = 0
            ' Saved sizes are raised to at least 300 x 200 before being fitted to the screen, so a
            ' tiny stored size cannot make the form unusable.
            If FormW < 300 Then FormW = 300
            If FormH < 200 Then FormH = 200

            NewRect = FitOnScreen(FormX, FormY, FormW, FormH)

            Me.Location = NewRect.Location
            Me.Size = NewRect.Size

            mInFormLoad = True
            ' The background colour combo is filled before GetOptions runs.
            FillBackgroundColorCombo(cboBackgroundColor)
            Call GetOptions()

            If FLData.IsFLProfessional = 1 Then
                gpnl3DDispMode.Visible = True
                lbl3DDispMode.Visible = True
            Else
                gpnl3DDispMode.Visible = False
                lbl3DDispMode.Visible = False
            End If

            mInFormLoad = False

        Catch ex As System.Exception
            Call HandleError(True, ex, "", "OptionsDialog.OptionsDialog_Load")
            mInFormLoad = False
        End Try

    End Sub

    ''' <summary>
    ''' On the first activation only, selects the tab named by the form's Tag. A missing or
    ''' unrecognised Tag, including "tbDBMS", opens the General tab. FirstActivate is cleared before
    ''' the Try, so a failure here is not retried on later activations.
    ''' </summary>
    Private Sub OptionsForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If FirstActivate Then
            FirstActivate = False
            Try
                Dim ThisTag As String
                If Me.Tag Is Nothing Then
                    ThisTag = ""
                Else
                    ThisTag = Me.Tag.ToString
                End If
                Select Case ThisTag
                    Case "tbAppearance"
                        SuperTabControl1.SelectedTab = tbAppearance
                    Case "tbViewConfig"
                        SuperTabControl1.SelectedTab = tbViewConfig
                    Case "tbMail"
                        SuperTabControl1.SelectedTab = tbMail
                    Case "tbGeneral"
                        SuperTabControl1.SelectedTab = tbGeneral
                    Case "tbAccuracy"
                        SuperTabControl1.SelectedTab = tbAccuracy
                    Case "tbRedLink"
                        SuperTabControl1.SelectedTab = tbRedLink
                    Case "tbPrinting"
                        SuperTabControl1.SelectedTab = tbPrinting
                    Case "tbData"
                        SuperTabControl1.SelectedTab = tbData
                    Case Else
                        SuperTabControl1.SelectedTab = tbGeneral
                End Select
            Catch ex As Exception
                HandleError(True, ex, "", "OptionsDialog_Activated")
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Saves the current bounds under the same keys that OptionsForm_Load reads, so the next
    ''' opening restores them.
    ''' </summary>
    Private Sub OptionsForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        FLUser.WriteInt("OptX", Me.Left)
        FLUser.WriteInt("OptY", Me.Top)
        FLUser.WriteInt("OptW", Me.Width)
        FLUser.WriteInt("OptH", Me.Height)

    End Sub

    ''' <summary>
    ''' Each wheel turn over the form gives focus to the panel of the selected tab, when there is
    ''' one.
    ''' </summary>
    Private Sub OptionsForm_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        If SuperTabControl1.SelectedPanel IsNot Nothing Then
            SuperTabControl1.SelectedPanel.Focus()
        End If

    End Sub

End Class
