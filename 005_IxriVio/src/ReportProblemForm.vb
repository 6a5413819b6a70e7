' Builds a problem report from a required subject and description, then either saves it to a file
' the user picks or writes it to a fixed temp file and mails it through MAPI. Both paths call
' CreateProblemReportFile, which has the native WriteProblemReport write the base report and then
' appends network permissions and settings lines to the same file. A result of 1 means success,
' and -99 marks an exception. The email path can also attach every log file and, when the checkbox
' allows it, a zip of the selected drawings together with their xref and raster references.
Option Strict On
Option Explicit On

Public Class ReportProblemForm

    Private Sub ReportProblemForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.lblHeader.Text = "Use the form below to create, and optionally email, a problem report to Dordevel Software technical support.  GalriNex version and configuration information will be automatically included in the report."
        Me.Icon = frmMain.Icon
        Me.EnableGlass = gVars.UseWindowsGlassForForms
    End Sub

    ''' <summary>
    ''' Activated runs each time the form regains focus, so the caret returns to the subject and the
    ''' include-drawings checkbox is re-enabled or disabled from the current flPerm.EmailOK value
    ''' every time.
    ''' </summary>
    Private Sub ReportProblemForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.txtSubject.Focus()
        Me.chkIncludeDWG.Enabled = CBool(flPerm.EmailOK)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Both fields are only compared with "", so text made of spaces passes the check.
        If (Me.txtSubject.Text = "") Then
            MsgboxA("You must fill in the Problem Subject!", Nothing, MsgBoxStyle.OkOnly)
            Return
        ElseIf (Me.txtDesc.Text = "") Then
            MsgboxA("You must fill in the Problem Description!", Nothing, MsgBoxStyle.OkOnly)
            Return
        End If

        Try
            Dim SaveFileDialog1 As New SaveFileDialog()

            ' The dialog opens in the temp folder with the same default file name that the email
            ' path writes and deletes.
            SaveFileDialog1.InitialDirectory = gVars.FL_TempPath & "\"
            SaveFileDialog1.FileName = "flprob.txt"
            SaveFileDialog1.Filter = "*.txt|*.txt"
            SaveFileDialog1.FilterIndex = 0

            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                ' Only a return of 1 counts as success; any native error code, or -99 from an
                ' exception, goes to the error branch.
                If CreateProblemReportFile(SaveFileDialog1.FileName, Me.txtSubject.Text, Me.txtDesc.Text) <> 1 Then
                    HandleError(True, Nothing, "Could not create the problem report!", "ReportProblemForm.btnSave_Click")
                Else
                    MsgboxA("The Report has been saved.", Nothing, MsgBoxStyle.OkOnly)
                End If
            End If
            ' The dialog ends whether the user saved, cancelled the file dialog or the write
            ' failed.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            HandleError(True, ex, "", "ReportProblemForm.btnSave_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Closing with Cancel writes nothing.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEmail.Click
        If (Me.txtSubject.Text = "") Then
            MsgboxA("You must fill in the Problem Subject!", Nothing, MsgBoxStyle.OkOnly)
            Return
        ElseIf (Me.txtDesc.Text = "") Then
            MsgboxA("You must fill in the Problem Description!", Nothing, MsgBoxStyle.OkOnly)
            Return
        End If
        ' Setting DialogResult lets the modal form close when this handler returns, and Hide takes
        ' it off screen now. The form therefore ends with OK even if a later step returns early or
        ' fails.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
        Dim ZipPath As String = ""
        Try
            Dim FileToAttach As String
            Dim s As String
            Dim arrAllFilesList As String()
            Dim ReportFileName As String
            ' The report always goes to this one temp path, and any earlier copy is deleted first
            ' so the new report starts from a fresh file.
            ReportFileName = gVars.FL_TempPath & "\flprob.txt"
            If System.IO.File.Exists(ReportFileName) Then
                System.IO.File.Delete(ReportFileName)
            End If

            If CreateProblemReportFile(ReportFileName, Me.txtSubject.Text, Me.txtDesc.Text) <> 1 Then
                MsgboxA("Could not write the problem report file!", Nothing, MsgBoxStyle.OkOnly)
                Return
            Else
                Dim arrFilesInDWGDir As String()
                Dim mapi As New MAPI(frmMain.Handle)
                ' If BeginSession fails, nothing is sent and no message is shown, but the report
                ' file stays in the temp folder.
                If mapi.BeginSession() Then
                    mapi.AddRecipient("support@software-vendor.example", "", MAPI.Recipient_Type.MAPI_TO)

                    Try
                        ' Builds one flat list in which each selected drawing is followed by its
                        ' references. For example, with drawings A and B, where A has two xrefs
                        ' and one raster image, the list is A, x1, x2, r1, B. An empty entry is
                        ' still added but gets no reference lookup.
                        If Me.chkIncludeDWG.Checked Then
                            ReDim arrFilesInDWGDir(0)
                            arrFilesInDWGDir = GetFilesToActUpon()
                            If Not arrFilesInDWGDir Is Nothing Then
                                ' ReDim to -1 makes an empty array, and each append grows it by
                                ' one with Preserve.
                                ReDim arrAllFilesList(-1)
                                For Each s In arrFilesInDWGDir
                                    ReDim Preserve arrAllFilesList(UBound(arrAllFilesList) + 1)
                                    arrAllFilesList(UBound(arrAllFilesList)) = s
                                    If s <> "" Then
                                        For Each FileToAttach In GetXrefFiles(s)
                                            ReDim Preserve arrAllFilesList(UBound(arrAllFilesList) + 1)
                                            arrAllFilesList(UBound(arrAllFilesList)) = FileToAttach
                                        Next FileToAttach
                                        For Each FileToAttach In GetRasterReferences(s)
                                            ReDim Preserve arrAllFilesList(UBound(arrAllFilesList) + 1)
                                            arrAllFilesList(UBound(arrAllFilesList)) = FileToAttach
                                        Next FileToAttach
                                    End If
                                Next s
                                ' The Finally block below uses ZipPath to delete the zip after
                                ' sending, including when an error occurs.
                                If arrAllFilesList.Length > 0 AndAlso CreateZipFile(arrAllFilesList, ZipPath) Then
                                    mapi.AddAttachment(ZipPath)
                                End If
                            End If
                        End If
                    Catch ex2 As Exception
                        HandleError(True, ex2, "", "ReportProblemForm.btnEmail_Click")
                    End Try

                    mapi.AddAttachment(ReportFileName)

                    ' Every .log file in the log folder is attached. If that folder is missing,
                    ' the outer Catch runs and no message is sent.
                    For Each FileToAttach In System.IO.Directory.GetFiles(gVars.LogFolder, "*.log")
                        mapi.AddAttachment(FileToAttach)
                    Next FileToAttach
                    ' A serial number of -1 adds a fixed prefix to the subject.
                    If FLData.SerialNumber = -1 Then
                        mapi.Subject = "BETA 14: " & Me.txtSubject.Text
                    Else
                        mapi.Subject = Me.txtSubject.Text
                    End If

                    mapi.MessageBodyText = Me.txtDesc.Text
                    mapi.SendMessage(False)
                End If
            End If
        Catch ex As Exception
            HandleError(True, ex, "", "ReportProblemForm.btnEmail_Click")
        Finally
            ' Runs after SendMessage returns or after any error, so the zip never stays in the
            ' temp folder.
            If ZipPath <> "" AndAlso IO.File.Exists(ZipPath) Then
                IO.File.Delete(ZipPath)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns the native writer's result when no exception occurs, and -99 when one does. The
    ''' appended sections are written only when the native result is 1.
    ''' </summary>
    Private Function CreateProblemReportFile(ByVal FileName As String, ByVal Subject As String, ByVal Desc As String) As Integer
        Dim f As System.IO.FileStream = Nothing
        Dim sw As System.IO.StreamWriter = Nothing
        Dim msg As String = ""
        Try
            ' The native call creates the base report. Every other step here depends on it
            ' returning 1.
            Dim rslt As Integer = Declare_APIs.WriteProblemReport(gChannel, FileName, Subject, Desc)
            If rslt = 1 Then
                If gVars.IsNetwork Then
                    ' Append mode adds text after the native output instead of replacing it.
                    f = New IO.FileStream(FileName, IO.FileMode.Append)
                    sw = New IO.StreamWriter(f, System.Text.Encoding.Unicode)
                    msg = vbCrLf & "------------------ Network Permissions ------------------*" & vbCrLf & vbCrLf
                    msg &= "UserName: " & gVars.UserName & vbCrLf & vbCrLf
                    Dim res As Integer
                    ' Rights 1 to 24 are all queried, but 19, 20 and 21 have no Case, so their
                    ' results are dropped from the report.
                    For i As Integer = 1 To 24
                        res = Declare_APIs.HasRight(i)
                        Select Case i
                            Case 1
                                msg &= "ConfigOK = " & res.ToString & vbCrLf
                            Case 2
                                msg &= "RedPrefOK = " & res.ToString & vbCrLf
                            Case 3
                                msg &= "PrintOK = " & res.ToString & vbCrLf
                            Case 4
                                msg &= "ExportOK = " & res.ToString & vbCrLf
                            Case 5
                                msg &= "LaunchOK = " & res.ToString & vbCrLf
                            Case 6
                                msg &= "DeleteFileOK = " & res.ToString & vbCrLf
                            Case 7
                                msg &= "RenameFileOK = " & res.ToString & vbCrLf
                            Case 8
                                msg &= "CopyFileOK = " & res.ToString & vbCrLf
                            Case 9
                                msg &= "DeleteLinkOK = " & res.ToString & vbCrLf
                            Case 10
                                msg &= "DeleteRedOK = " & res.ToString & vbCrLf
                            Case 11
                                msg &= "MakeLinkOK = " & res.ToString & vbCrLf
                            Case 12
                                msg &= "MakeRedOK = " & res.ToString & vbCrLf
                            Case 13
                                msg &= "ViewLinkOK = " & res.ToString & vbCrLf
                            Case 14
                                msg &= "ViewRedOK = " & res.ToString & vbCrLf
                            Case 15
                                msg &= "LayerConfigOK = " & res.ToString & vbCrLf
                            Case 16
                                msg &= "CopyClipOK = " & res.ToString & vbCrLf
                            Case 17
                                msg &= "RedGlobalPrefOK = " & res.ToString & vbCrLf
                            Case 18
                                msg &= "LayerManipulateOK = " & res.ToString & vbCrLf
                            Case 22
                                msg &= "GroupsOK = " & res.ToString & vbCrLf
                            Case 23
                                msg &= "EmailOK = " & res.ToString & vbCrLf
                            Case 24
                                msg &= "CreateCatalogOK = " & res.ToString & vbCrLf
                        End Select
                    Next i
                    sw.WriteLine(msg)
                End If
                ' The stream is still Nothing when the user is not on a network, so it is opened
                ' here. Either way, the settings lines below always go to the same appended
                ' stream.
                If f Is Nothing Then
                    f = New IO.FileStream(FileName, IO.FileMode.Append)
                    sw = New IO.StreamWriter(f, System.Text.Encoding.Unicode)
                End If
                msg = vbCrLf & vbCrLf & "SettingsFolder = " & gVars.AppSettingsFolder & vbCrLf
                msg &= "FLUSER.INI = " & FLUser.GalriNexIniFile & vbCrLf
                ' Records the running .NET runtime version, not the application version.
                msg &= "Running Framework: " & System.Environment.Version.ToString & vbCrLf
                sw.WriteLine(msg)
            End If
            Return rslt
        Catch ex As Exception
            HandleError(True, ex, "", "CreateProblemReportFile")
            ' -99 lets callers tell an exception apart from a native failure code.
            Return -99
        Finally
            ' The writer is closed before the stream so its buffered text is flushed to the file
            ' first.
            If Not sw Is Nothing Then
                sw.Close()
            End If
            If Not f Is Nothing Then
                f.Close()
            End If
        End Try
    End Function
End Class
