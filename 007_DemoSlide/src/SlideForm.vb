Public Class SlideForm
    ''' <summary>
    ''' One slide as read from the inf file: an absolute image path, an optional absolute sound
    ''' path, and the display time in milliseconds used as the timer interval.
    ''' </summary>
    Private Structure SLIDE_INFO
        Dim Image As String
        Dim Sound As String
        Dim ViewTime As Integer
    End Structure
    ''' <summary>
    ''' Holds only slides whose image file existed at load time, so every entry has a loadable path;
    ''' an empty array has UBound -1, which ShowSlide and the navigation handlers test for.
    ''' </summary>
    Private Slides() As SLIDE_INFO
    Private AppPath As String
    Private curSlideIndex As Integer = 0

    Private Declare Function GetPrivateProfileInt Lib "kernel32.dll" _
        Alias "GetPrivateProfileInt" (ByVal fieldsection As String, _
                                      ByVal inifield As String, _
                                      ByVal DefaultNo As Integer, _
                                      ByVal FLUserIni As String) As Integer

    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" _
        Alias "GetPrivateProfileString" (ByVal fieldsection As String, _
                                         ByVal inifield As String, _
                                         ByVal DefaultStr As String, _
                                         ByVal Answer As System.Text.StringBuilder, _
                                         ByVal Size As Integer, _
                                         ByVal UserIni As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32.dll" _
        Alias "WritePrivateProfileString" (ByVal fieldsection As String, _
                                           ByVal inifield As String, _
                                           ByVal lpString As String, _
                                           ByVal FLUserIni As String) As Integer


    Private Sub SlideForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Starting with a zero-length array makes UBound return -1, so the first append below
        ' resizes to index 0.
        ReDim Slides(-1)
        Dim IniFile As String
        Dim ValueLen As Integer
        Dim i As Integer
        Dim ViewTime As Integer
        Dim Section As String
        Dim sb As New System.Text.StringBuilder(256)
        AppPath = IO.Path.GetDirectoryName(Application.ExecutablePath)
        ' The settings file must sit beside the executable; without it the app reports the problem
        ' and terminates before any slide logic runs.
        IniFile = AppPath & "\demo.inf"
        If Not IO.File.Exists(IniFile) Then
            MsgBox("The inf file is missing!")
            End
        End If
        Section = "General"
        ValueLen = GetPrivateProfileString(Section, "Caption", "", sb, 256, IniFile)
        If sb.ToString <> "" Then Me.Text = sb.ToString
        sb.Length = 0
        ' Used when a slide gives no time or a time of 0; if the key is absent it falls back to
        ' 5000 ms.
        Dim DefaultViewTime As Integer = GetPrivateProfileInt(Section, "DefaultViewTime", 5000, IniFile)
        i = 1
        ' Keys are read as Slide1, Slide2, and so on until the first one that returns no
        ' characters, so a gap in the numbering or an empty value ends the list.
        ValueLen = GetPrivateProfileString(Section, "Slide" & i.ToString, "", sb, 256, IniFile)
        While ValueLen > 0
            If sb.ToString <> "" Then
                ' The value is "path;milliseconds". For example, "\img\a.jpg;3000" gives the image
                ' AppPath\img\a.jpg shown for 3000 ms, while "\img\b.jpg" or "\img\b.jpg;0" uses
                ' DefaultViewTime. Paths are joined by plain concatenation, so they need a leading
                ' backslash.
                Dim st() As String = sb.ToString.Split(";")
                ' A slide whose image is missing is skipped, and its matching Sound key is never
                ' read.
                If IO.File.Exists(AppPath & st(0)) Then
                    ReDim Preserve Slides(UBound(Slides) + 1)
                    Slides(UBound(Slides)).Image = AppPath & st(0)
                    If st.Length > 1 Then
                        ViewTime = CInt(st(1))
                    Else
                        ViewTime = 0
                    End If
                    If ViewTime = 0 Then ViewTime = DefaultViewTime
                    Slides(UBound(Slides)).ViewTime = ViewTime
                    sb.Length = 0
                    ' The sound key uses the same number as its slide, so Sound3 belongs to Slide3
                    ' even when an earlier slide was skipped.
                    ValueLen = GetPrivateProfileString(Section, "Sound" & i.ToString, "", sb, 256, IniFile)
                    If sb.ToString <> "" Then
                        Slides(UBound(Slides)).Sound = AppPath & sb.ToString
                    End If
                End If
            End If
            i += 1
            sb.Length = 0
            ValueLen = GetPrivateProfileString(Section, "Slide" & i.ToString, "", sb, 256, IniFile)
        End While
        chkDoNotShow.Visible = False
        curSlideIndex = 0
        ShowSlide()
    End Sub

    Private Sub SlideForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub

    Private Sub lblForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblForward.Click
        If curSlideIndex < UBound(Slides) Then
            curSlideIndex += 1
            ShowSlide()
        End If
    End Sub

    Private Sub lblBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBack.Click
        If curSlideIndex > 0 Then
            curSlideIndex -= 1
            ShowSlide()
        End If
    End Sub

    Private Sub lblStartOver_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblStartOver.Click
        curSlideIndex = 0
        ShowSlide()
    End Sub

    ''' <summary>
    ''' Clamps curSlideIndex into range, updates the navigation controls, starts the auto-advance
    ''' timer and then loads the image and sound. Every navigation path goes through this method.
    ''' </summary>
    Private Sub ShowSlide()
        If curSlideIndex <= 0 Then
            curSlideIndex = 0
            lblBack.Enabled = False
        Else
            lblBack.Enabled = True
        End If
        ' With no slides the method stops here, before any array access, so no image is shown and
        ' the timer stays off.
        If UBound(Slides) < 0 Then
            lblForward.Enabled = False
            Exit Sub
        End If
        If curSlideIndex >= UBound(Slides) Then
            curSlideIndex = UBound(Slides)
            lblForward.Enabled = False
            ' The launch button appears only on the last slide.
            btnRunGalriNex.Visible = True
        Else
            lblForward.Enabled = True
            btnRunGalriNex.Visible = False
        End If
        Timer1.Interval = Slides(curSlideIndex).ViewTime
        Timer1.Enabled = True
        ' The old bitmap is disposed only after the PictureBox has the new one, so the control
        ' never holds a disposed image.
        Dim oldImage As System.Drawing.Image = PictureBox1.Image
        PictureBox1.Image = Bitmap.FromFile(Slides(curSlideIndex).Image)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        ' Lets the new image paint before any sound starts.
        Application.DoEvents()
        If Slides(curSlideIndex).Sound <> "" Then
            My.Computer.Audio.Play(Slides(curSlideIndex).Sound, AudioPlayMode.Background)
        End If
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer fires once per slide. ShowSlide enables it again with the next slide's time,
        ' so automatic advance stops on the last slide.
        Timer1.Enabled = False
        If curSlideIndex < UBound(Slides) Then
            curSlideIndex += 1
            ShowSlide()
        End If
    End Sub

    Private Sub btnRunGalriNex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunGalriNex.Click
        ' Tries two executable names in the application directory in a fixed order and starts the
        ' first one found; if neither exists, a message is shown.
        If IO.File.Exists(AppPath & "\fl1532.exe") Then
            System.Diagnostics.Process.Start(IO.Path.Combine(AppPath, "fl1532.exe"))
        Else
            If IO.File.Exists(AppPath & "\fl15.exe") Then
                System.Diagnostics.Process.Start(IO.Path.Combine(AppPath, "fl15.exe"))
            Else
                MsgBox("GalriNex cannot be found!")
            End If
        End If

    End Sub
End Class
