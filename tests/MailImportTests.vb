''' <summary>Importing from the recruiting server's mail folders and from Outlook.</summary>
<TestFixture>
Public Class MailImportTests
    Private server As ServerProcess

    <SetUp>
    Public Sub Start()
        StartProgram()
        server = New ServerProcess
    End Sub

    <TearDown>
    Public Sub [Stop]()
        server.Dispose()
    End Sub

    <Test>
    Public Sub ServerMailIsPostedAndFiledOnTheServer()
        Dim mail As String = Path.Combine(server.Database, "mail", "Resumes")
        WriteMessage(Path.Combine(mail, "1.eml"), "Application", "Please find my resume.", "resume.txt", ResumeText("pcr@example.com"), "cover letter.txt", "Dear hiring manager")
        WriteMessage(Path.Combine(mail, "2.eml"), "Hello", "hi")
        WriteMessage(Path.Combine(mail, "4.eml"), "Again", "resume again", "cv.txt", ResumeText("PCR@example.com"))
        WriteMessage(Path.Combine(mail, "Sub", "3.eml"), "Sub", "resume", "cv.txt", ResumeText("sub@example.com"))
        WriteMessage(Path.Combine(mail, "Bad", "old.eml"), "Old", "old", "cv.txt", ResumeText("old@example.com"))
        Dim info = Connection(server)
        info.InhaleTypeEmail = "PCR Mail"
        info.InhaleFolderEmail = "Resumes -- (resumes)"
        info.RecurseModeEmail = True
        Inhale_All(info)
        Assert.That(Directory.Exists(Path.Combine(mail, "Imported")), ActivityText())
        Assert.That(Directory.GetFiles(Path.Combine(mail, "Imported")).Length, [Is].EqualTo(1))
        Assert.That(Directory.GetFiles(Path.Combine(mail, "Bad")).Length, [Is].EqualTo(2))
        Assert.That(Directory.GetFiles(Path.Combine(mail, "Dupl")).Length, [Is].EqualTo(1))
        Assert.That(Directory.GetFiles(Path.Combine(mail, "Sub", "Imported")).Length, [Is].EqualTo(1))
        Assert.That(server.Resumes().Select(Function(r) File.ReadAllText(Path.Combine(r, "fields.xml"))), Has.Some.Contains("<Covername>cover letter.txt</Covername>"))
    End Sub

    <Test>
    Public Sub WithoutRecursionOnlyTheChosenFolderIsRead()
        Dim mail As String = Path.Combine(server.Database, "mail", "Resumes")
        WriteMessage(Path.Combine(mail, "Sub", "3.eml"), "Again", "resume again", "cv.txt", ResumeText("sub@example.com"))
        Dim info = Connection(server)
        info.InhaleTypeEmail = "PCR Mail"
        info.InhaleFolderEmail = "Resumes -- (resumes)"
        Inhale_All(info)
        Assert.That(File.Exists(Path.Combine(mail, "Sub", "3.eml")))
        Assert.That(server.Resumes(), [Is].Empty)
    End Sub

    <Test>
    Public Sub ServerMailThatTheServerRefusesStaysForTheNextRun()
        Dim mail As String = Path.Combine(server.Database, "mail", "Resumes")
        WriteMessage(Path.Combine(mail, "1.eml"), "Application", "see attached", "cv.txt", ResumeText("pcr@example.com"))
        Dim info = Connection(server)
        info.InhaleTypeEmail = "PCR Mail"
        info.InhaleFolderEmail = "Resumes -- (resumes)"
        info.DatabasePassword = "expired"
        Dim run As New Threading.Thread(Sub() Inhale_All(info)) With {.IsBackground = True}
        run.Start()
        Assert.That(run.Join(60000), "the run did not end")
        Assert.That(File.Exists(Path.Combine(mail, "1.eml")))
        Assert.That(ActivityText(), Does.Contain("invalid password"))
    End Sub

    <Test>
    Public Sub OutlookFolderSettingNamesTheOneFolderThatIsRead()
        Environment.SetEnvironmentVariable("INHALER_OUTLOOK_STORE", NewTempFolder())
        Dim info = Connection(server)
        info.InhaleTypeEmail = "Outlook"
        info.InhaleFolderEmail = "Default Folder (INBOX)"
        Inhale_All(info)
        Assert.That(ActivityText(), Does.Contain("ERROR: Function Execute"))
        Dim store As String = NewTempFolder()
        Environment.SetEnvironmentVariable("INHALER_OUTLOOK_STORE", store)
        Dim box As String = Path.Combine(store, "Mailbox")
        WriteMessage(Path.Combine(box, "Inbox", "i1.eml"), "Inbox cv", "see attached", "cv.txt", ResumeText("inbox@example.com"))
        WriteMessage(Path.Combine(box, "Jobs", "j1.eml"), "Jobs cv", "see attached", "cv.txt", ResumeText("jobs@example.com"))
        WriteMessage(Path.Combine(box, "Resumes", "r1.eml"), "Resumes cv", "see attached", "cv.txt", ResumeText("r1@example.com"))
        Dim report As New MimeKit.MultipartReport("delivery-status")
        report.Add(New MimeKit.TextPart("plain") With {.Text = "Your message could not be delivered."})
        Dim bounce As New MimeKit.MimeMessage With {.Subject = "Undelivered Mail Returned to Sender", .Body = report}
        bounce.WriteTo(Path.Combine(box, "Resumes", "r9.eml"))
        info.InhaleFolderEmail = "Default Folder (INBOX)"
        Inhale_All(info)
        Assert.That(MimeKit.MimeMessage.Load(Path.Combine(box, "Inbox", "i1.eml")).Headers("X-Flag-Request"), Does.StartWith("Inhaled Good"), ActivityText())
        info.InhaleFolderEmail = "\Mailbox\Jobs\Nosuch"
        Inhale_All(info)
        Assert.That(File.Exists(Path.Combine(box, "Jobs", "j1.eml")))
        info.InhaleFolderEmail = "\Mailbox\Resumes"
        Inhale_All(info)
        Assert.That(File.Exists(Path.Combine(box, "Resumes", "Imported", "r1.eml")), ActivityText())
        Assert.That(File.Exists(Path.Combine(box, "Resumes", "r9.eml")))
        Assert.That(server.Resumes().Length, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub OutlookMessagesAreMovedOrFlaggedByOutcome()
        Dim store As String = NewTempFolder()
        Environment.SetEnvironmentVariable("INHALER_OUTLOOK_STORE", store)
        Dim box As String = Path.Combine(store, "Mailbox")
        WriteMessage(Path.Combine(box, "Inbox", "i1.eml"), "Inbox cv", "see attached", "cv.txt", ResumeText("inbox@example.com"))
        WriteMessage(Path.Combine(box, "Resumes", "r1.eml"), "With letter", "see attached", "cv.htm", "<html><body>" & ResumeText("r1@example.com") & "</body></html>", "cover letter.txt", "Dear reader")
        WriteMessage(Path.Combine(box, "Resumes", "r2.eml"), "Photo", "my photo", "photo.jpg", "not a resume")
        WriteMessage(Path.Combine(box, "Resumes", "r3.eml"), "Body only", ResumeText("r3@example.com"))
        Dim inner As New MimeKit.MimeMessage
        inner.Subject = "Forwarded"
        inner.Body = New MimeKit.BodyBuilder With {.TextBody = "inner"}.ToMessageBody()
        Dim innerBuilder As New MimeKit.BodyBuilder With {.TextBody = "inner"}
        innerBuilder.Attachments.Add("inner.txt", Text.Encoding.UTF8.GetBytes(ResumeText("inner@example.com")))
        inner.Body = innerBuilder.ToMessageBody()
        Dim outer As New MimeKit.BodyBuilder With {.TextBody = "fwd"}
        outer.Attachments.Add(New MimeKit.MessagePart With {.Message = inner, .ContentDisposition = New MimeKit.ContentDisposition(MimeKit.ContentDisposition.Attachment) With {.FileName = "forwarded.msg"}})
        Dim msg As New MimeKit.MimeMessage With {.Subject = "Fwd"}
        msg.Body = outer.ToMessageBody()
        Directory.CreateDirectory(Path.Combine(box, "Resumes", "Sub"))
        msg.WriteTo(Path.Combine(box, "Resumes", "Sub", "s1.eml"))

        Dim info = Connection(server)
        info.InhaleTypeEmail = "Outlook"
        info.InhaleFolderEmail = "\Mailbox\Resumes"
        info.RecurseModeEmail = True
        Inhale_All(info)
        info.InhaleFolderEmail = "\Mailbox\Inbox"
        Inhale_All(info)
        Assert.That(Directory.GetFiles(Path.Combine(box, "Resumes", "Imported")).Length, [Is].EqualTo(2), ActivityText())
        Assert.That(File.Exists(Path.Combine(box, "Resumes", "Bad", "r2.eml")))
        Assert.That(File.Exists(Path.Combine(box, "Resumes", "Sub", "Imported", "s1.eml")))
        Dim flagged = MimeKit.MimeMessage.Load(Path.Combine(box, "Inbox", "i1.eml"))
        Assert.That(flagged.Headers("X-Flag-Status"), [Is].EqualTo("1"))
        Assert.That(flagged.Headers("X-Flag-Request"), Does.StartWith("Inhaled Good"))
        Dim held As Integer = server.Resumes().Length
        Assert.That(held, [Is].EqualTo(4))
        Inhale_All(info)
        Assert.That(server.Resumes().Length, [Is].EqualTo(held))
    End Sub

    <Test>
    Public Sub SavedMessageInTheImportFolderIsFiledLikeAFile()
        Environment.SetEnvironmentVariable("INHALER_OUTLOOK_STORE", NewTempFolder())
        Dim folder As String = NewTempFolder()
        WriteMessage(Path.Combine(folder, "saved.msg"), "Saved", "see attached", "cv.txt", ResumeText("saved@example.com"))
        Dim info = Connection(server)
        info.InhaleTypeFile = "FILE"
        info.InhaleFolderFile = folder
        Inhale_All(info)
        Assert.That(File.Exists(Path.Combine(folder, "imported", "saved.msg")), ActivityText())
        Assert.That(File.ReadAllText(Path.Combine(server.Resumes()(0), "resume.txt")), Does.Contain("saved@example.com"))
    End Sub

    <Test>
    Public Sub UnreadMapiMessagesArePostedOnce()
        Dim root As String = NewTempFolder()
        Environment.SetEnvironmentVariable("INHALER_MAPI_ROOT", root)
        Dim box As String = Path.Combine(root, "jobs")
        Directory.CreateDirectory(box)
        File.WriteAllText(Path.Combine(box, "password.txt"), "mp")
        WriteMessage(Path.Combine(box, "m1.eml"), "Application", "see attached", "cv.txt", ResumeText("m1@example.com"), "cover letter.txt", "Dear reader")
        WriteMessage(Path.Combine(box, "m2.eml"), "Body", ResumeText("m2@example.com"))
        WriteMessage(Path.Combine(box, "m3.eml"), "Read already", "old", "cv.txt", ResumeText("m3@example.com"))
        Dim read = MimeKit.MimeMessage.Load(Path.Combine(box, "m3.eml"))
        read.Headers("Status") = "R"
        read.WriteTo(Path.Combine(box, "m3.eml"))
        Dim info = Connection(server)
        info.InhaleTypeEmail = "MAPI Compatible"
        configmapiprofile = "jobs"
        configmapipassword = "wrong"
        Inhale_All(info)
        Assert.That(server.Resumes(), [Is].Empty)
        Assert.That(ActivityText(), Does.Contain("ERROR: Sub Initialize_MAPI"))
        configmapipassword = "mp"
        Inhale_All(info)
        Dim texts = server.Resumes().Select(Function(r) File.ReadAllText(Path.Combine(r, "resume.txt"))).ToList()
        Assert.That(texts.Count, [Is].EqualTo(2), ActivityText())
        Assert.That(texts, Has.Some.Contains("m1@example.com").And.Some.Contains("m2@example.com").And.None.Contains("m3@example.com"))
        Inhale_All(info)
        Assert.That(server.Resumes().Length, [Is].EqualTo(2))
        For id As Integer = 1 To 10
            Dim session As New MSMAPI.MAPIMessages With {.SessionID = id}
            Assert.Throws(Of InvalidOperationException)(Sub() session.Fetch(), "MAPI session " & id & " is still signed on")
        Next
    End Sub
End Class
