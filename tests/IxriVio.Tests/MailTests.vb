''' <summary>Mail through MAPI as ReportProblemForm sends it; the mail client's outbox receives it.</summary>
Public Class MailTests

    ''' <summary>
    ''' Points MAPI_OUTBOX at the same folder Ground.Home sets up and creates that folder, so the
    ''' mail client writes its .eml files exactly where the test counts them, whichever test runs
    ''' first.
    ''' </summary>
    Private Function Outbox() As String
        Dim dir As String = Path.Combine(Ground.Home(), "Outbox")
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable("MAPI_OUTBOX", dir)
        Return dir
    End Function

    <Fact>
    Public Sub MailWithAttachmentReachesTheOutbox()
        ' The outbox is shared by every test in the process, so the files already there are noted
        ' first and only those added after this line count as this test's mail.
        Dim before = Directory.GetFiles(Outbox(), "*.eml")
        Dim attachment As String = Path.Combine(Ground.Home(), "plan.dxf")
        File.WriteAllText(attachment, "0" & vbLf & "SECTION" & vbLf & "0" & vbLf & "EOF" & vbLf)

        Dim mail As New MAPI(IntPtr.Zero)
        Assert.True(mail.IsAvailable)
        Assert.True(mail.BeginSession())
        mail.AddRecipient("support@example.test", "", MAPI.Recipient_Type.MAPI_TO)
        mail.AddRecipient("copy@example.test", "copy@example.test", MAPI.Recipient_Type.MAPI_CC)
        mail.AddAttachment(attachment)
        mail.Subject = "Problem report"
        mail.MessageBodyText = "First line" & vbCrLf & "Second line"
        Assert.True(mail.SendMessage(False))

        ' Except(before) leaves only the new files, and Assert.Single then requires that one
        ' SendMessage wrote exactly one message.
        Dim sent = Directory.GetFiles(Outbox(), "*.eml").Except(before).ToArray()
        Assert.Single(sent)
        Dim text As String = File.ReadAllText(sent(0))
        Assert.Contains("To: <support@example.test>", text)
        Assert.Contains("Cc: <copy@example.test>", text)
        Assert.Contains("Subject: Problem report", text)
        Assert.Contains("First line" & vbCrLf & "Second line", text)
        Assert.Contains("filename=""plan.dxf""", text)
        ' The attachment's bytes must appear base64-encoded in the message, so the check encodes
        ' the same file and looks for that text.
        Assert.Contains(Convert.ToBase64String(File.ReadAllBytes(attachment)), text)
    End Sub

    <Fact>
    Public Sub MailWithAMissingAttachmentOrNoRecipientIsNotSent()
        Dim before = Directory.GetFiles(Outbox(), "*.eml")
        Dim mail As New MAPI(IntPtr.Zero)
        Assert.True(mail.BeginSession())
        mail.AddRecipient("support@example.test", "", MAPI.Recipient_Type.MAPI_TO)
        mail.AddAttachment(Path.Combine(Ground.Home(), "missing.dxf"))
        ' A missing attachment must stop the send even though a recipient was given.
        Assert.False(mail.SendMessage(False))

        ' The test relies on the second BeginSession starting a message with no recipient, so this
        ' send must fail as well.
        Assert.True(mail.BeginSession())
        mail.Subject = "Nobody"
        Assert.False(mail.SendMessage(False))
        ' Neither failed send may leave a file behind.
        Assert.Empty(Directory.GetFiles(Outbox(), "*.eml").Except(before))
    End Sub

End Class
