''' <summary>Importing résumé files from a folder into the recruiting server stand-in.</summary>
<TestFixture>
Public Class FileImportTests
    Private server As ServerProcess
    Private folder As String

    <SetUp>
    Public Sub Start()
        StartProgram()
        server = New ServerProcess
        folder = NewTempFolder()
    End Sub

    <TearDown>
    Public Sub [Stop]()
        server.Dispose()
    End Sub

    Private Sub RunPass(Optional ByVal recurse As Boolean = False)
        Dim info = Connection(server)
        info.InhaleTypeFile = "FILE"
        info.InhaleFolderFile = folder
        info.RecurseModeFile = recurse
        info.CurrentInhaleType = "FILE"
        Inhale_All(info)
    End Sub

    <Test>
    Public Sub FilesAreConvertedPostedAndFiledByOutcome()
        File.WriteAllText(Path.Combine(folder, "a.txt"), ResumeText("jane@example.com") & " Wrote checks such as a[b[0]]>1.")
        File.WriteAllText(Path.Combine(folder, "small.txt"), "too short")
        File.WriteAllBytes(Path.Combine(folder, "photo.jpg"), {1, 2, 3})
        RunPass()
        File.WriteAllText(Path.Combine(folder, "b.htm"), "<html><body><p>" & ResumeText("JANE@example.com").Replace(vbCrLf, "<br>") & "</p></body></html>")
        RunPass()
        Assert.That(File.Exists(Path.Combine(folder, "imported", "a.txt")), ActivityText())
        Assert.That(File.Exists(Path.Combine(folder, "dupl", "b.htm")), ActivityText())
        Assert.That(File.Exists(Path.Combine(folder, "bad", "small.txt")))
        Assert.That(File.Exists(Path.Combine(folder, "bad", "photo.jpg")))
        Dim held = server.Resumes()
        Assert.That(held.Length, [Is].EqualTo(2))
        Assert.That(File.ReadAllText(Path.Combine(held(0), "original_a.txt")), [Is].EqualTo(ResumeText("jane@example.com") & " Wrote checks such as a[b[0]]>1."))
        Assert.That(File.ReadAllText(Path.Combine(held(0), "resume.txt")), Does.Contain("such as a[b[0]]>1."))
        Assert.That(File.ReadAllText(Path.Combine(held(0), "fields.xml")), Does.Contain("<WrittenBy>recruiter</WrittenBy>"))
        Assert.That(ActivityText(), Does.Contain("Resume Size Too Small"))
    End Sub

    ''' <summary>A one-page PDF holding the line of text.</summary>
    Private Shared Function MakePdf(ByVal line As String) As Byte()
        Dim content As String = "BT /F1 8 Tf 20 700 Td (" & line & ") Tj ET"
        Dim objects() As String = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
            "<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream", "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
        Dim sb As New Text.StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objects.Length - 1
            offsets.Add(sb.Length)
            sb.Append(i + 1 & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref As Integer = sb.Length
        sb.Append("xref" & vbLf & "0 " & objects.Length + 1 & vbLf & "0000000000 65535 f " & vbLf)
        For Each o In offsets
            sb.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        sb.Append("trailer << /Size " & objects.Length + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF")
        Return Text.Encoding.ASCII.GetBytes(sb.ToString())
    End Function

    <Test>
    Public Sub PdfIsConvertedThroughPdftotextAndDocIsBadWithoutItsLicence()
        File.WriteAllBytes(Path.Combine(folder, "cv.pdf"), MakePdf("Pdf Person pdf@example.com " & New String("x"c, 120)))
        File.WriteAllBytes(Path.Combine(folder, "old.doc"), Text.Encoding.ASCII.GetBytes(ResumeText("doc@example.com")))
        RunPass()
        Assert.That(File.Exists(Path.Combine(folder, "imported", "cv.pdf")), ActivityText())
        Assert.That(File.ReadAllText(Path.Combine(server.Resumes()(0), "resume.txt")), Does.Contain("pdf@example.com"))
        Assert.That(File.Exists(Path.Combine(folder, "bad", "old.doc")))
    End Sub

    <Test>
    Public Sub SubfoldersOnlyWithRecursionAndNeverTheResultFolders()
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        Directory.CreateDirectory(Path.Combine(folder, "bad"))
        File.WriteAllText(Path.Combine(folder, "sub", "s.txt"), ResumeText("sub@example.com"))
        File.WriteAllText(Path.Combine(folder, "bad", "old.txt"), ResumeText("old@example.com"))
        RunPass()
        Assert.That(File.Exists(Path.Combine(folder, "sub", "s.txt")))
        RunPass(True)
        Assert.That(File.Exists(Path.Combine(folder, "sub", "imported", "s.txt")))
        Assert.That(File.Exists(Path.Combine(folder, "bad", "old.txt")))
        Assert.That(server.Resumes().Length, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub WrongCredentialsLeaveTheFileAndLogTheServersReason()
        File.WriteAllText(Path.Combine(folder, "a.txt"), ResumeText("jane@example.com"))
        Dim info = Connection(server)
        info.DatabasePassword = "wrong"
        info.InhaleTypeFile = "FILE"
        info.InhaleFolderFile = folder
        Inhale_All(info)
        Assert.That(File.Exists(Path.Combine(folder, "a.txt")))
        Assert.That(ActivityText(), Does.Contain("invalid password"))
        info.DatabaseId = "nosuchdb"
        Inhale_All(info)
        Assert.That(ActivityText(), Does.Contain("Could Not Connect to Database Server"))
    End Sub

    <Test>
    Public Sub FiltersAssignTheUserAndFolderNamesGiveTheJobId()
        importfiltersxml = "<IMPORTFILTER0><Name>Java</Name><Maycontain>java,kotlin</Maycontain><Identification>JDEV</Identification></IMPORTFILTER0>"
        rulesblFName2PosID = 1
        WriteInhalerRules()
        InitializeInhalerData()
        rulesMinResumeSize = 100
        Dim job As String = Path.Combine(folder, "Developer (4512)")
        Directory.CreateDirectory(job)
        File.WriteAllText(Path.Combine(job, "j.txt"), ResumeText("java@example.com") & " Kotlin and Java.")
        folder = job
        RunPass()
        Dim fields As String = File.ReadAllText(Path.Combine(server.Resumes()(0), "fields.xml"))
        Assert.That(fields, Does.Contain("<WrittenBy>JDEV</WrittenBy>"))
        Assert.That(fields, Does.Contain("<PositionId>4512</PositionId>"))
    End Sub
End Class
