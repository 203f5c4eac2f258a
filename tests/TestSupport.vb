Imports System.Net.Sockets

''' <summary>What the tests share: a fresh program state in a temp user folder, and the recruiting
''' server stand-in started on a free port with its own data folder.</summary>
Public Module TestSupport

    Public Function NewTempFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "inhtest_" & Guid.NewGuid().ToString("N").Substring(0, 10))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Starts the program's state as frmInhalerMain's Load does, in a new user folder.</summary>
    Friend Sub StartProgram()
        inhaleruserpath = NewTempFolder()
        inhalerapppath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
        apppath = inhalerapppath
        statusUpdater = New modInhalerRun.clsStatusUpdater With {.StatusBar = New ToolStripStatusLabel, .ResumePreview = New TextBox, .ActivityLog = New ListBox}
        InitializeInhalerData()
        strErrorLog_Loc = Path.Combine(inhaleruserpath, "inhaler.log")
        demomode = "DEMO"
        democount = 0
        rulesMinResumeSize = 100
        Directory.CreateDirectory(GetTempDir() & "\inhaler")
    End Sub

    Friend Function ResumeText(ByVal email As String) As String
        Return "Jane Example" & vbCrLf & "Email: " & email & vbCrLf & String.Join(vbCrLf, Enumerable.Repeat("Experienced engineer with many years of practice.", 10))
    End Function

    ''' <summary>Writes a MIME message with the given attachments (name, text) to file.</summary>
    Friend Sub WriteMessage(ByVal file As String, ByVal subject As String, ByVal body As String, ParamArray attachments() As String)
        Dim builder As New MimeKit.BodyBuilder With {.TextBody = body}
        For i As Integer = 0 To attachments.Length - 1 Step 2
            builder.Attachments.Add(attachments(i), Text.Encoding.UTF8.GetBytes(attachments(i + 1)))
        Next
        Dim msg As New MimeKit.MimeMessage
        msg.From.Add(New MimeKit.MailboxAddress("Jane", "jane@example.com"))
        msg.To.Add(New MimeKit.MailboxAddress("Jobs", "jobs@example.com"))
        msg.Subject = subject
        msg.Date = DateTimeOffset.Now
        msg.Body = builder.ToMessageBody()
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        msg.WriteTo(file)
    End Sub

    Friend Function ActivityText() As String
        Return String.Join(vbLf, statusUpdater.ActivityLog.Items.Cast(Of Object).Select(Function(o) o.ToString()))
    End Function

    Friend Function Connection(ByVal server As ServerProcess) As modInhalerRun.clsInhalerInfoStructure
        configurl = server.Url
        configdatabaseid = "demo"
        configlogin = "recruiter"
        configpassword = "secret"
        configwebtoken = ""
        Return New modInhalerRun.clsInhalerInfoStructure With {.DatabaseURL = server.Url, .DatabaseId = "demo", .DatabaseUser = "recruiter", .DatabasePassword = "secret", .AssignedUser = "recruiter"}
    End Function

    Public Class ServerProcess
        Implements IDisposable
        Public ReadOnly DataFolder As String = NewTempFolder()
        Public ReadOnly Port As Integer
        Private ReadOnly proc As Process

        Public Sub New(Optional ByVal tls As Boolean = False, Optional ByVal smtp As Boolean = False)
            Dim db As String = Path.Combine(DataFolder, "databases", "demo")
            Directory.CreateDirectory(db)
            File.WriteAllText(Path.Combine(db, "users.txt"), "recruiter:secret" & vbLf & "jane:pw2" & vbLf)
            File.WriteAllText(Path.Combine(db, "rollups.txt"), "12|Sales" & vbLf & "14|Engineering" & vbLf)
            Dim probe As New TcpListener(Net.IPAddress.Loopback, 0)
            probe.Start()
            Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
            probe.Stop()
            Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RecruitingServer.exe")
            Dim psi As New ProcessStartInfo(If(Type.GetType("Mono.Runtime") IsNot Nothing, "mono", exe), If(Type.GetType("Mono.Runtime") IsNot Nothing, """" & exe & """", "")) With {.UseShellExecute = False, .RedirectStandardOutput = True}
            psi.EnvironmentVariables("INHALER_SERVER_DATA") = DataFolder
            psi.EnvironmentVariables("INHALER_SERVER_PORT") = Port.ToString()
            psi.EnvironmentVariables("INHALER_SMTP_PORT") = If(smtp, "25", "0")
            If tls Then psi.EnvironmentVariables("INHALER_SERVER_CERT") = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".inhaler-stubs", "localhost.pfx")
            proc = Process.Start(psi)
            For i As Integer = 1 To 100
                Try
                    Using c As New TcpClient("127.0.0.1", Port)
                        Exit Sub
                    End Using
                Catch
                    Threading.Thread.Sleep(100)
                End Try
            Next
            Throw New InvalidOperationException("the server stand-in did not start")
        End Sub

        Public ReadOnly Property Url As String
            Get
                Return "http://localhost:" & Port
            End Get
        End Property

        Public ReadOnly Property Database As String
            Get
                Return Path.Combine(DataFolder, "databases", "demo")
            End Get
        End Property

        Public Function Resumes() As String()
            Dim dir As String = Path.Combine(Database, "resumes")
            Return If(Directory.Exists(dir), Directory.GetDirectories(dir).OrderBy(Function(d) d).ToArray(), New String() {})
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                proc.Kill()
            Catch
            End Try
        End Sub
    End Class
End Module
