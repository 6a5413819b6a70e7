''' <summary>
''' One form class serves several roles, chosen by its Tag. As a splash screen it makes white
''' transparent and closes itself on the first Timer1 tick. As a preview it sends F11 and F12 to
''' shared handlers and clears ThumbNailObj when it closes. On load it takes the glass setting and,
''' when frmMain exists, frmMain's icon. On disposal it posts a bring-to-top message to MsgWindow if
''' that window exists.
''' </summary>
Public Class DummyForm

    Private FormActivated As Boolean
    Private HasPrinted As Boolean

    Private Sub DummyForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        EnableGlass = gVars.UseWindowsGlassForForms
        If Not frmMain Is Nothing Then Me.Icon = frmMain.Icon
        ' The back colour is also the transparency key, so white areas show through and only the
        ' splash's non-white content appears.
        If Me.Tag Is "SplashScreen" Then
            Me.BackColor = Color.White
            Me.TransparencyKey = Color.White
        End If
    End Sub
    Private Sub DummyForm_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' Activated fires each time the form regains focus, so InFormLoad is cleared every time.
        InFormLoad = False
        ' The flag limits the rest of this handler to the first activation.
        If FormActivated Then Exit Sub
        FormActivated = True
        Try
            FormActivated = True
        Catch ex As Exception
            HandleError(True, ex, "", "DummyForm_Activated")
        End Try
    End Sub
    Private Sub DummyForm_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        If Me.Tag Is "Preview" Then ThumbNailObj = Nothing
    End Sub
    Private Sub DummyForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        DebugOutput("DummyForm_KeyDown: " & e.KeyCode & "," & e.KeyValue)
        If Me.Tag Is "Preview" Then
            Select Case e.KeyCode
                Case Keys.F11
                    F11_Function()
                Case Keys.F12
                    F12_Function()
            End Select
        End If
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        If Me.Tag Is "SplashScreen" Then
            Timer1.Enabled = False
            Me.Close()
        End If
    End Sub
    Private Sub DummyForm_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        If MsgWindow IsNot Nothing Then PostMessage(MsgWindow.Handle, MessageWindowClass.MSG_TYPE.FL_BringToTop, IntPtr.Zero, IntPtr.Zero)
    End Sub

End Class
