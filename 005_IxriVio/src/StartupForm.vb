' On load, the form requires full trust and closes with a message if that is denied; otherwise it
' records itself in frmStartup and hands off to Main2. A timer tick checks for remaining print
' commands. If none remain, it stops print queuing, closes the print window and may close the
' application.
Imports System.IO.FileAttributes
Imports System.IO.FileInfo
Imports Microsoft.Win32
Imports System.Xml.XPath
Imports System.Security
Imports System.Security.Permissions

Partial Public Class StartupForm

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub StartupForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' An unrestricted demand throws SecurityException under partial trust. Other
            ' exceptions are only shown, and loading continues.
            Dim perm As New System.Security.PermissionSet(PermissionState.Unrestricted)
            perm.Demand()
        Catch Err1 As SecurityException
            MessageBox.Show("Your .NET Framework permissions will need to be adjusted before you can run this application." + vbCrLf + vbCrLf + "Please see your administrator to set these permisions.")
            Me.Close()
            Exit Sub
        Catch ex As Exception
            MsgBox("StartupForm_Load: " + ex.Message)
        End Try
        Try
            frmStartup = Me

            Main2()
        Catch ex As Exception
            HandleError(True, ex, "", "StartupForm_Load")
        End Try
    End Sub
#End Region

    Private Sub PrintTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintTimer.Tick
        Dim ReadyToClose As Boolean = True
        ' Disabled first, so each tick runs once. Nothing here enables it again.
        PrintTimer.Enabled = False
        DebugOutput("PrintTimer_Tick: UBound(CommandsToProcess) = " + CStr(UBound(CommandsToProcess)))
        ' Only an array with more than one element (UBound above 0) is examined.
        If UBound(CommandsToProcess) > 0 Then
            If NeedToProcessCommands(CommandsToProcess) Then
                ReadyToClose = False
                DebugOutput("PrintTimer_Tick: calling Process Commands")
                ProcessCommands(True)
            End If
        End If
        If ReadyToClose Then
            DebugOutput("PrintTimer_Tick: ReadyToClose")
            gVars.QueueIncomingPrintJobs = False
            If FL_Wind_Collection.PrintChannel > 0 Then
                FL_Wind_Collection.ClosePrintWindow()
            End If
            If gVars.ShutDownAfterPrinting Then
                CloseApplication()
            End If
        End If
    End Sub

End Class
