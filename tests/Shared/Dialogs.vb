Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Application.ExecutablePath under Mono is the process's argv[0] (the test host in the SDK); a test points
''' it at a program in its own folder and puts it back afterwards. (Shared by the suite's test projects.)
''' </summary>
Friend Module ExePath
    <DllImport("__Internal")>
    Private Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    Public Sub PointAt(exe As String)
        mono_runtime_set_main_args(1, {exe})
    End Sub

    Public Sub Restore(args As String())
        mono_runtime_set_main_args(args.Length, args)
    End Sub
End Module

''' <summary>
''' Answers the modal dialogs as they open, in order, from a WinForms timer on the test's thread: a String
''' answers a FolderBrowserDialog (its path chosen, OK pressed), a DialogResult a message box, an
''' Action(Of Form) any other form. Texts of the message boxes shown are kept in Shown; a dialog with no
''' answer left is cancelled.
''' </summary>
Friend NotInheritable Class Dialogs
    Implements IDisposable

    Private Const PrivateInstance As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Private ReadOnly Answers As New Queue(Of Object)
    Private WithEvents Tick As New Timer With {.Interval = 50}
    Public ReadOnly Shown As New List(Of String)

    Public Sub New(ParamArray answers As Object())
        Answer(answers)
        Tick.Start()
    End Sub

    Public Sub Answer(ParamArray answers As Object())
        For Each a In answers : Me.Answers.Enqueue(a) : Next
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs) Handles Tick.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse Not f.Modal Then Continue For
            Dim answer = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
            If TypeOf answer Is Action(Of Form) Then
                CType(answer, Action(Of Form))(f)
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                Shown.Add(CStr(f.GetType().GetField("msgbox_text", PrivateInstance).GetValue(f)))
                f.DialogResult = If(TypeOf answer Is DialogResult, CType(answer, DialogResult), DialogResult.Cancel)
            ElseIf TypeOf answer Is String AndAlso f.GetType().Name = "DialogForm" Then
                Dim dlg = CType(f.GetType().GetField("owner", PrivateInstance).GetValue(f), FolderBrowserDialog)
                dlg.SelectedPath = CStr(answer)
                CType(GetType(FolderBrowserDialog).GetField("okButton", PrivateInstance).GetValue(dlg), Button).PerformClick()
            Else
                f.DialogResult = DialogResult.Cancel
            End If
            Return
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Dispose()
    End Sub
End Class
