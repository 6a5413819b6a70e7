Imports System.Net
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test body on its own thread and message loop, as the program's UI thread, answering every modal
''' dialog from a WinForms timer: message boxes (MsgboxA's MessageBoxForm and MsgBox) with OK, or the next
''' answer given; InformationForm closed. Their texts are kept in Shown ("msgbox: ", "info: ", "MsgBox: ").
''' </summary>
Friend NotInheritable Class Ui
    Private Const PrivateInstance As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private WithEvents Tick As Windows.Forms.Timer
    ''' <summary>Called on each tick while no modal dialog is open (to work a non-modal window).</summary>
    Public OnTick As Action

    Public Shared Function Run(body As Action(Of Ui), ParamArray answers As DialogResult()) As Ui
        Dim u As New Ui
        For Each a In answers : u.Answers.Enqueue(a) : Next
        Dim err As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    u.Tick = New Windows.Forms.Timer With {.Interval = 50}
                                    u.Tick.Start()
                                    body(u)
                                Catch ex As Exception
                                    err = ex
                                Finally
                                    u.Tick.Dispose()
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(60000) Then Throw New TimeoutException("the program did not come back; dialogs: " & String.Join(" / ", u.Shown))
        If err IsNot Nothing Then Throw New Exception("in the program's thread", err)
        Return u
    End Function

    Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
        For Each f As Form In Application.OpenForms
            If Not f.Visible OrElse Not f.Modal Then Continue For
            If TypeOf f Is FL_Maint.MessageBoxForm Then
                Shown.Add("msgbox: " & CType(f, FL_Maint.MessageBoxForm).lblMessage.Text)
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            ElseIf TypeOf f Is InformationForm Then
                Shown.Add("info: " & CType(f, InformationForm).lblInfo.Text)
                f.Close()
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                Shown.Add("MsgBox: " & CStr(f.GetType().GetField("msgbox_text", PrivateInstance).GetValue(f)))
                f.DialogResult = DialogResult.OK
            End If
            Return
        Next
        If OnTick IsNot Nothing Then OnTick()
    End Sub
End Class

''' <summary>
''' A temporary install folder (FLPath) and the state the program holds once Main and RunStandalone have
''' run for it and the licence record has been read (the record itself, fldata.dll, is never made).
''' </summary>
Friend NotInheritable Class Install
    Implements IDisposable
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "FLMaintTest" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Dir As String = Path.Combine(Root, "inst")
    Public ReadOnly SiteDir As String = Path.Combine(Root, "site")

    Public Sub New(ParamArray files As String())
        Directory.CreateDirectory(Dir)
        Directory.CreateDirectory(SiteDir)
        Directory.CreateDirectory(Path.Combine(Root, "logs"))
        For Each f In files : Add(f, "installed " & f) : Next
        Site.Reset()
    End Sub

    Public Sub Add(name As String, text As String)
        File.WriteAllText(Path.Combine(Dir, name), text)
    End Sub

    ''' <summary>Puts an update zip on the site: webdir/name.zip holding name.dll with the given text.</summary>
    Public Sub AddUpdate(webdir As String, name As String, text As String)
        Dim folder = Path.Combine(SiteDir, webdir)
        Directory.CreateDirectory(folder)
        Using z As New Ionic.Zip.ZipFile()
            z.AddEntry(name & ".dll", text)
            z.Save(Path.Combine(folder, name & ".zip"))
        End Using
    End Sub

    ''' <summary>Writes the file list the program reads in debug mode (MPAGE), and returns its path.</summary>
    Public Function ListFile(text As String) As String
        Dim p = Path.Combine(Root, "list.txt")
        File.WriteAllText(p, text)
        Return p
    End Function

    Public Function Read(relative As String) As String
        Dim p = Path.Combine(Dir, relative)
        Return If(File.Exists(p), File.ReadAllText(p), Nothing)
    End Function

    ''' <summary>Sets up, on the calling (UI) thread, what Main and RunStandalone leave for FLPath.</summary>
    Public Sub Prepare()
        Module1.FLPath = Dir & "\"
        Module1.AppPath = Root
        Module1.AppTitle = "BellaNex Update Program"
        Module1.InitialHTTPSite = "www.bellanex.example"
        Module1.InitialPage = "Productupdate.htm"
        Module1.LocalDownloadDir = Module1.FLPath & "updates\"
        Module1.LocalBackupDir = Module1.FLPath & "backup\"
        Module1.ProgramDir = Module1.FLPath
        Module1.FLVersion = 15
        Module1.FLClassName = "FL15_MSGWINDOW"
        Module1.IsDebug = True
        Module1.ReplaceFiles = False
        Module1.TestMaintPage = ""
        Module1.InfoText = ""
        Module1.GoToLocation = ""
        Module1.StatusMsg = ""
        Module1.FLData = New FLDataClass   ' read: a single-user product without DGN
        Module1.frmMember = New MemberForm
        Module1.StatusListObj = Module1.frmMember.txtStatus
        Module1.StatusObj = Module1.frmMember.lblStatus
        Module1.flUser = New FLUserClass(15)
        SetPrivate("LogFolder", Path.Combine(Root, "logs") & "\")
        SetPrivate("AlreadyClosed", False)
    End Sub

    Public Shared Sub SetPrivate(name As String, value As Object)
        GetType(Module1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
