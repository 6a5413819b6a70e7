''' <summary>The slide show's jobs, through SlideForm as the program shows it, on a demo.inf each test writes.</summary>
Public Class SlideFormTests
    Private Shared Function Ctl(s As Show, name As String) As Control
        Return s.Form.Controls(name)
    End Function

    <Fact>
    Public Sub LoadsCaptionSlidesAndSoundsFromDemoInf()
        ' Section and keys in other case; Slide2's file is missing (skipped with its sound); no Slide4, so
        ' Slide5 is never read.
        Using s As New Show("[general]
caption = Spring Show
DefaultViewTime=1234
SLIDE1=/a.png;700
Slide2=/gone.png
Sound2=/b.wav
Slide3=/c.png
sound3=/c.wav
Slide5=/e.png
")
            s.Slide("a.png", 1) : s.Slide("c.png", 3) : s.Slide("e.png", 5) : s.Sound("b.wav") : s.Sound("c.wav")
            s.Open()
            Assert.Equal("Spring Show", s.Form.Text)
            Assert.Equal({"/a.png;700;", "/c.png;1234;/c.wav"}, s.Slides())
            Assert.Equal(1, s.Shown())
        End Using
    End Sub

    <Fact>
    Public Sub MissingDemoInfSaysSoAndEnds()
        ' End closes the process, so the program runs in one of its own, from a folder with no demo.inf.
        Using s As New Show(Nothing), x As New X11()
            Dim exe = GetType(DemoSlide.SlideForm).Assembly.Location
            IO.File.Copy(exe, IO.Path.Combine(s.Dir, "galrinex.exe"))
            Dim info As New ProcessStartInfo("mono", "'" & IO.Path.Combine(s.Dir, "galrinex.exe") & "'") With {.UseShellExecute = False}
            info.EnvironmentVariables("MONO_PATH") = IO.Path.GetDirectoryName(exe)
            Using p = Process.Start(info)
                Dim box = x.Find("galrinex", 20000)
                Try
                    Assert.NotEqual(IntPtr.Zero, box)
                    Assert.Equal({"OK"}, x.Names(box))
                    Assert.False(p.HasExited)
                    x.Close(box)
                    ' (Mono may then fail finalizing the closed box as the process ends: an exit code other than 0.)
                    Assert.True(p.WaitForExit(20000))
                Finally
                    If Not p.HasExited Then p.Kill()
                End Try
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TimerShowsEachSlideForItsOwnTimeThenStopsAtTheLast()
        Using s As New Show("[General]
DefaultViewTime=200
Slide1=/a.png;400
Slide2=/b.png;100
Slide3=/c.png
")
            s.Slide("a.png", 1) : s.Slide("b.png", 2) : s.Slide("c.png", 3)
            s.Open()
            Dim timer = CType(s.Form.GetType().GetProperty("Timer1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s.Form), Timer)
            ' (width shown, timer interval, ms since the slide before) at each change of slide
            Dim seen As New List(Of Integer()), watch = Stopwatch.StartNew(), last = -1, lastTime = 0L
            ' until the last slide has stood well past its own time
            While watch.ElapsedMilliseconds < 5000 AndAlso Not (last = 2 AndAlso watch.ElapsedMilliseconds - lastTime > 500)
                If last <> s.Index() Then
                    last = s.Index()
                    seen.Add({s.Shown(), timer.Interval, CInt(watch.ElapsedMilliseconds - lastTime)})
                    lastTime = watch.ElapsedMilliseconds
                End If
                Application.DoEvents() : Threading.Thread.Sleep(5)
            End While
            Assert.Equal({"1:400", "2:100", "3:200"}, seen.Select(Function(x) x(0) & ":" & x(1)).ToArray())
            Assert.InRange(seen(1)(2), 300, 2000)
            Assert.InRange(seen(2)(2), 75, seen(1)(2) - 100)
            Assert.Equal(2, s.Index())
            Assert.False(timer.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ForwardBackAndStartOverShowEachSlideAndPlayItsSound()
        ' b has no sound, so a's goes on playing there.
        Using s As New Show("[General]
DefaultViewTime=60000
Slide1=/a.png
Sound1=/a.wav
Slide2=/b.png
Slide3=/c.png
Sound3=/c.wav
")
            s.Slide("a.png", 1) : s.Slide("b.png", 2) : s.Slide("c.png", 3) : s.Sound("a.wav") : s.Sound("c.wav")
            s.Open()
            Assert.Equal({1, "/a.wav", False, True}, {s.Shown(), s.Playing(), Ctl(s, "lblBack").Enabled, Ctl(s, "lblForward").Enabled})
            s.Click("lblForward")
            Assert.Equal({2, "/a.wav", True, False}, {s.Shown(), s.Playing(), Ctl(s, "lblBack").Enabled, Ctl(s, "btnRunGalriNex").Visible})
            s.Click("lblForward")
            Assert.Equal({3, "/c.wav", False, True}, {s.Shown(), s.Playing(), Ctl(s, "lblForward").Enabled, Ctl(s, "btnRunGalriNex").Visible})
            s.Click("lblForward")
            Assert.Equal(3, s.Shown())
            s.Click("lblBack")
            Assert.Equal(2, s.Shown())
            s.Click("lblStartOver")
            Assert.Equal({1, "/a.wav", False, False}, {s.Shown(), s.Playing(), Ctl(s, "lblBack").Enabled, Ctl(s, "btnRunGalriNex").Visible})
        End Using
    End Sub

    <Fact>
    Public Sub RunStartsTheViewerBesideItPreferringFl1532OrSaysItIsMissing()
        Using s As New Show("[General]
Slide1=/a.png
"), b As New Boxes()
            s.Slide("a.png", 1)
            s.Open()
            Assert.True(Ctl(s, "btnRunGalriNex").Visible)
            s.Click("btnRunGalriNex")
            Assert.Equal({"GalriNex cannot be found!"}, b.Shown)
            s.Program("fl15.exe")
            s.Click("btnRunGalriNex")
            Assert.EndsWith("/fl15.exe", s.Ran().Trim())
            IO.File.Delete(IO.Path.Combine(s.Dir, "ran.log"))
            s.Program("fl1532.exe")
            s.Click("btnRunGalriNex")
            Assert.EndsWith("/fl1532.exe", s.Ran().Trim())
        End Using
    End Sub

    <Fact>
    Public Sub WithNoSlideToShowTheFormStillOpensWithTheRunButton()
        ' Slide1's file is missing, so there is no slide at all.
        Using s As New Show("[General]
Slide1=/gone.png
")
            s.Open()
            Assert.False(s.Form.IsDisposed)
            Assert.Empty(s.Slides())
            Assert.Equal({False, False, True}, {Ctl(s, "lblBack").Enabled, Ctl(s, "lblForward").Enabled, Ctl(s, "btnRunGalriNex").Visible})
        End Using
    End Sub
End Class
