Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' A temporary install folder that SlideForm takes for its own (Application.ExecutablePath under Mono is
''' argv[0], pointed here at galrinex.exe and put back afterwards), with the demo.inf, slides, sounds and
''' programs a test writes. Slides are blank PNGs told apart by their width; programs are shell scripts
''' that log their start.
''' </summary>
Friend NotInheritable Class Show
    Implements IDisposable

    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    Private Const Any As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
    Private ReadOnly OldArgs As String() = Environment.GetCommandLineArgs()
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "DemoSlideTest" & Guid.NewGuid().ToString("N"))
    Public Form As DemoSlide.SlideForm

    Public Sub New(inf As String)
        Directory.CreateDirectory(Dir)
        If inf IsNot Nothing Then File.WriteAllText(Path.Combine(Dir, "demo.inf"), inf.Replace(vbLf, vbCrLf))
        mono_runtime_set_main_args(1, {Path.Combine(Dir, "galrinex.exe")})
    End Sub

    Public Sub Slide(name As String, width As Integer)
        Using b As New Bitmap(width, 1) : b.Save(Path.Combine(Dir, name), Imaging.ImageFormat.Png) : End Using
    End Sub

    ''' <summary>A short silent PCM WAV.</summary>
    Public Sub Sound(name As String)
        Using w As New BinaryWriter(File.Create(Path.Combine(Dir, name)))
            w.Write("RIFF".ToCharArray()) : w.Write(36 + 800) : w.Write("WAVEfmt ".ToCharArray())
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(8000) : w.Write(CShort(1)) : w.Write(CShort(8))
            w.Write("data".ToCharArray()) : w.Write(800) : w.Write(Enumerable.Repeat(CByte(128), 800).ToArray())
        End Using
    End Sub

    Public Sub Program(name As String)
        Dim p = Path.Combine(Dir, name)
        File.WriteAllText(p, "#!/bin/sh" & vbLf & "echo ""$0"" >> '" & Path.Combine(Dir, "ran.log") & "'" & vbLf)
        Process.Start("chmod", "+x '" & p & "'").WaitForExit()
    End Sub

    Public Function Ran() As String
        Dim p = Path.Combine(Dir, "ran.log")
        For i = 1 To 100
            If File.Exists(p) Then Return File.ReadAllText(p)
            Threading.Thread.Sleep(20)
        Next
        Return ""
    End Function

    ''' <summary>Creates and shows SlideForm as the program does (its Load reads demo.inf).</summary>
    Public Function Open() As DemoSlide.SlideForm
        Form = New DemoSlide.SlideForm()
        Form.Show()
        Return Form
    End Function

    Public Sub Click(label As String)
        Form.GetType().GetMethod(label & "_Click", Any).Invoke(Form, {Form.Controls(label), EventArgs.Empty})
    End Sub

    Public Function Index() As Integer
        Return CInt(Form.GetType().GetField("curSlideIndex", Any).GetValue(Form))
    End Function

    ''' <summary>The slide list as loaded: "image;ms;sound" per slide, paths relative to the folder.</summary>
    Public Function Slides() As String()
        Dim list = CType(Form.GetType().GetField("Slides", Any).GetValue(Form), Array)
        Return list.Cast(Of Object)().Select(Function(s) String.Join(";",
            Rel(Field(s, "Image")), Field(s, "ViewTime"), Rel(Field(s, "Sound")))).ToArray()
    End Function

    Private Shared Function Field(s As Object, name As String) As String
        Return CStr(s.GetType().GetField(name, Any).GetValue(s))
    End Function

    Private Function Rel(p As String) As String
        Return If(p Is Nothing, "", p.Substring(Dir.Length))
    End Function

    Public Function Shown() As Integer
        Return CType(Form.Controls("PictureBox1"), PictureBox).Image.Width
    End Function

    ''' <summary>The sound the program's My.Computer.Audio was last told to play, relative to the folder.</summary>
    Public Function Playing() As String
        Dim my = Form.GetType().Assembly.GetType("DemoSlide.My.MyProject")
        Dim audio = my.GetProperty("Computer", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing).Audio
        For Each f In audio.GetType().GetFields(Any)
            Dim player = TryCast(f.GetValue(audio), Media.SoundPlayer)
            If player IsNot Nothing Then Return Rel(player.SoundLocation)
        Next
        Return ""
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then Form.Dispose()
        mono_runtime_set_main_args(OldArgs.Length, OldArgs)
        Directory.Delete(Dir, True)
    End Sub
End Class

''' <summary>Closes each message box as it opens (from a WinForms timer on the test's thread), keeping its text.</summary>
Friend NotInheritable Class Boxes
    Implements IDisposable

    Private WithEvents Tick As New Timer With {.Interval = 50}
    Public ReadOnly Shown As New List(Of String)

    Public Sub New()
        Tick.Start()
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs) Handles Tick.Tick
        For Each f As Form In Application.OpenForms
            If f.Visible AndAlso f.Modal AndAlso f.GetType().Name = "MessageBoxForm" Then
                Shown.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = DialogResult.OK
                Return
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Dispose()
    End Sub
End Class
