' Builds and sends a mail message through MapiObj for a list of drawing files, with checkboxes
' deciding what travels with each drawing. The checkbox states come from stored user settings,
' both when the form loads and again after the options dialog closes. Clicking OK opens the
' session, then adds the stored To and Cc recipients, the subject and the body text. It then
' attaches files for each drawing path and sends. DrawingList must be assigned before OK is
' clicked, because the attachment loop reads that array.
Option Explicit On
Option Strict On

Imports System.IO

Public Class MailDialog
    ''' <summary>
    ''' Drawing paths to mail, set only through DrawingList; entries that are empty strings are
    ''' skipped when attaching.
    ''' </summary>
    Private mDrawinglist() As String

    Public WriteOnly Property DrawingList() As String()
        Set(ByVal value As String())
            mDrawinglist = value
        End Set
    End Property

    Private Sub btnSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetDefaults.Click
        Dim frmOptions As New OptionsForm
        frmOptions.Tag = "tbMail"
        ' ShowDialog blocks, so the settings are reread only after the options form closes, which
        ' picks up any changed defaults.
        frmOptions.ShowDialog()

        'Get the different mail options
        GetSettings()
    End Sub

    Private Sub GetSettings()
        ' Each flag defaults to 1, giving -1 * 1 = -1 and CBool(-1) = True; a stored 0 unchecks
        ' the box, and any other nonzero value checks it.
        chkDrawing.Checked = CBool(-1 * FLUser.ReadInt("MailDwg", 1))
        chkXrefs.Checked = CBool(-1 * FLUser.ReadInt("MailXrefs", 1))
        chkRedline.Checked = CBool(-1 * FLUser.ReadInt("MailRed", 1))
        chkLink.Checked = CBool(-1 * FLUser.ReadInt("MailLink", 1))
    End Sub

    Private Sub MailDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set icon
        Me.Icon = frmMain.Icon

        Me.EnableGlass = gVars.UseWindowsGlassForForms

        'Get the different mail options
        GetSettings()
    End Sub

    Private Sub GetAttachments(ByVal DwgName As String)
        ' Each helper below has its own handler, so a failure gathering one kind of file is
        ' reported while the remaining kinds for this drawing are still tried.
        Try
            'Add the drawing itself
            If chkDrawing.Checked Then If DwgName <> "" Then MapiObj.AddAttachment(DwgName)

            'If wanted, add the Xref and Raster files
            If chkXrefs.Checked Then
                ' Xref and raster references share the one Xrefs checkbox.
                AddXrefFiles(DwgName)
                AddRasterReferences(DwgName)
            End If

            'If wanted, add the Redline files
            If chkRedline.Checked Then GetRedlineFiles(DwgName)

            'If wanted, add the link files
            If chkLink.Checked Then GetLinkFiles(DwgName)

        Catch ex As Exception
            HandleError(True, ex, , "MailDialog.GetAttachments")
        End Try
    End Sub

    Private Sub AddXrefFiles(ByVal PathName As String)
        Try
            Dim sFileName As String
            For Each sFileName In GetXrefFiles(PathName)
                MapiObj.AddAttachment(sFileName)
            Next sFileName

        Catch ex As Exception
            HandleError(True, ex, , "MailDialog.AddXrefFiles")
        End Try
    End Sub

    Private Sub AddRasterReferences(ByVal PathName As String)
        Try
            Dim sFileName As String
            For Each sFileName In GetRasterReferences(PathName)
                MapiObj.AddAttachment(sFileName)
            Next sFileName

        Catch ex As Exception
            HandleError(True, ex, , "MailDialog.AddRasterReferences")
        End Try
    End Sub
    Private Sub GetRedlineFiles(ByVal CurFileName As String)
        Dim strTempRedFile As String
        Dim strFileName As String
        Dim BufFiles As New System.Text.StringBuilder(256)

        Try
            ' Get the redline path
            If FLUser.ReadInt("RedPathSet", DefaultValue:=0) = 1 Then
                strTempRedFile = FLUser.ReadString("RedPath", "")
            Else
                ' With no redline path set, the drawing's own folder is used: for C:\Proj\A.dwg
                ' the name becomes C:\Proj\ plus A.red, giving C:\Proj\A.red.
                strTempRedFile = IO.Path.GetDirectoryName(CurFileName)
            End If

            ' Add folder separator to path
            If Not strTempRedFile.EndsWith("\") Then strTempRedFile = strTempRedFile & "\"

            ' Now get the full path of the redline file
            Dim FileOnly As String
            FileOnly = IO.Path.GetFileNameWithoutExtension(CurFileName) & ".red"
            strTempRedFile = strTempRedFile & FileOnly

            'If we find a redline file then
            If Dir(strTempRedFile) <> "" Then
                'Add the redline file itself
                MapiObj.AddAttachment(strTempRedFile)

                'Now get all the different xrefs from the redline file
                Dim intNumFiles As Integer = GetFirstRedlineReference(gChannel, strTempRedFile, BufFiles)
                Dim i As Integer
                ' GetFirstRedlineReference fills BufFiles with the first reference and returns the
                ' count, and each pass ends by asking GetNextRedlineReference to refill the
                ' buffer, so the buffer is read before it is advanced.
                For i = 1 To intNumFiles
                    strFileName = BufFiles.ToString
                    ' The case-insensitive compare keeps the redline file from being attached
                    ' twice, and the Dir check below skips references that do not exist on disk.
                    If strFileName <> "" And UCase(strFileName) <> UCase(strTempRedFile) Then
                        If Dir(strFileName) <> "" Then
                            MapiObj.AddAttachment(strFileName)
                        End If
                    End If

                    GetNextRedlineReference(gChannel, BufFiles)
                Next
            End If

        Catch ex As Exception
            HandleError(True, ex, , "MailDialog.GetRedlineFiles")
        End Try

    End Sub
    Private Sub GetLinkFiles(ByVal CurFileName As String)
        Dim strTempLinkFile As String

        Try

            'Get the link path
            If FLUser.ReadInt("LinkPathSet", 0) = 1 Then
                strTempLinkFile = FLUser.ReadString("LinkPath", "")
            Else
                ' Uses the same folder rule as the redline file, but with the .fll extension, and
                ' attaches the file only if it exists.
                strTempLinkFile = IO.Path.GetDirectoryName(CurFileName)
            End If

            ' Add folder separator to path
            If Not strTempLinkFile.EndsWith("\") Then strTempLinkFile = strTempLinkFile & "\"

            ' Now get the full path of the link file
            Dim FileOnly As String = IO.Path.GetFileNameWithoutExtension(CurFileName) & ".fll"

            strTempLinkFile = strTempLinkFile & FileOnly
            If Dir(strTempLinkFile) <> "" Then MapiObj.AddAttachment(strTempLinkFile)

        Catch ex As Exception
            HandleError(True, ex, , "MailDialog.GetLinkFiles")
        End Try
    End Sub

    Private Sub GetRecipients()
        Try
            Dim i As Integer

            'Add the To recipients
            Dim strTo As String = FLUser.ReadString("MailTo", "")
            Dim allRecipients() As String
            If strTo <> "" Then
                ' For "a@x;;b@x;" Split gives "a@x", "", "b@x", "", and the empty entries are
                ' skipped, so two recipients are added. Entries are not trimmed, and each address
                ' is passed as both name and address.
                allRecipients = strTo.Split(";"c)
                For i = 0 To UBound(allRecipients)
                    If allRecipients(i) <> "" Then MapiObj.AddRecipient(allRecipients(i), allRecipients(i), MAPI.Recipient_Type.MAPI_TO)
                Next i
            End If

            strTo = FLUser.ReadString("MailCc", "")
            If strTo <> "" Then
                allRecipients = strTo.Split(";"c)
                For i = 0 To UBound(allRecipients)
                    If allRecipients(i) <> "" Then MapiObj.AddRecipient(allRecipients(i), allRecipients(i), MAPI.Recipient_Type.MAPI_CC)
                Next i
            End If
        Catch ex As Exception
            HandleError(True, ex, , "MailDialog.GetRecipients")
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only sets the result; no MAPI session is started on cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The result is OK before any mail work starts, and failures below are handled inside this
        ' method, so the caller sees OK even when sending fails.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()

        Try
            ' First start the session
            MapiObj.BeginSession()

            ' First add the recievers
            GetRecipients()

            ' Set the Subject
            MapiObj.Subject = FLUser.ReadString("MailSubj", "")
            ' Set the body text
            MapiObj.MessageBodyText = DecodeReturns(FLUser.ReadString("MailNote", ""))

            ' Now get all attachments
            Dim i As Integer
            ' If DrawingList was never assigned, UBound raises, the handler reports it and no
            ' message is sent.
            For i = 0 To UBound(mDrawinglist)
                If mDrawinglist(i) <> "" Then GetAttachments(mDrawinglist(i))
            Next i

            'Send the mail
            MapiObj.SendMessage(False)
        Catch ex As Exception
            HandleError(True, ex, , "MailDialog.btnOK_Click")
        End Try
    End Sub
End Class
