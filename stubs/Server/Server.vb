' Stand-in for the recruiting server: answers the program's XML posts to /pcrbin/inhale2.exe and
' the web sign-in page /pcrbin/list.exe from a data folder. Settings (environment):
'   INHALER_SERVER_DATA  the data folder (default ./serverdata)
'   INHALER_SERVER_PORT  the plain HTTP port (default 8080)
'   INHALER_SERVER_CERT  a .pfx for HTTPS on INHALER_SERVER_TLSPORT (default 443); none, no HTTPS
'   INHALER_SMTP_PORT    the mail server stand-in's port (default 25; 0, none)
' Data: databases/<id>/users.txt ("user:password" a line), rollups.txt ("code|description"),
' resumes/<n>/ (what was posted), mail/<folder>/.../*.eml, verify.txt (the addresses to verify:
' "address|result|attempts|date" a line); tokens.txt holds issued web tokens; mailboxes.txt
' ("address" or "address|greylist" a line) is what the mail server stand-in knows.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports MimeKit

Module Server
    ReadOnly Latin As Encoding = Encoding.GetEncoding(1252)
    ReadOnly Gate As New Object
    Dim DataRoot As String

    Sub Main()
        DataRoot = Path.GetFullPath(Setting("INHALER_SERVER_DATA", "serverdata"))
        Directory.CreateDirectory(Path.Combine(DataRoot, "databases"))
        Dim port As Integer = CInt(Setting("INHALER_SERVER_PORT", "8080"))
        Dim certFile As String = Setting("INHALER_SERVER_CERT", "")
        ' The plain port opens last, so a caller that waits for it finds the others ready.
        Dim threads As New List(Of Thread)
        If certFile <> "" Then threads.Add(Listen(CInt(Setting("INHALER_SERVER_TLSPORT", "443")), New System.Security.Cryptography.X509Certificates.X509Certificate2(certFile, "")))
        Dim smtpPort As Integer = CInt(Setting("INHALER_SMTP_PORT", "25"))
        If smtpPort > 0 Then threads.Add(ListenSmtp(smtpPort))
        threads.Add(Listen(port, Nothing))
        Console.WriteLine("Recruiting server stand-in on port " & port & ", data in " & DataRoot)
        For Each t In threads
            t.Join()
        Next
    End Sub

    Function Setting(ByVal name As String, ByVal fallback As String) As String
        Dim v As String = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(v), fallback, v)
    End Function

    Function Listen(ByVal port As Integer, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate2) As Thread
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim t As New Thread(Sub()
                                Do
                                    Dim client As TcpClient = listener.AcceptTcpClient()
                                    ThreadPool.QueueUserWorkItem(Sub() Serve(client, cert))
                                Loop
                            End Sub)
        t.Start()
        Return t
    End Function

    Sub Serve(ByVal client As TcpClient, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate2)
        Try
            Using client
                Dim stream As Stream = client.GetStream()
                If cert IsNot Nothing Then
                    Dim ssl As New System.Net.Security.SslStream(stream)
                    ssl.AuthenticateAsServer(cert)
                    stream = ssl
                End If
                Dim head As New StringBuilder
                Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
                    Dim b As Integer = stream.ReadByte()
                    If b < 0 Then Exit Sub
                    head.Append(ChrW(b))
                Loop
                Dim lines = head.ToString().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim parts = lines(0).Split(" "c)
                Dim length As Integer = lines.Where(Function(l) l.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase)).Select(Function(l) CInt(l.Substring(15).Trim())).FirstOrDefault()
                Dim body(length - 1) As Byte
                Dim got As Integer = 0
                Do While got < length
                    Dim n As Integer = stream.Read(body, got, length - got)
                    If n <= 0 Then Exit Do
                    got += n
                Loop
                Dim reply As String
                Dim contentType As String = "text/xml"
                SyncLock Gate
                    If parts(1).StartsWith("/pcrbin/list.exe", StringComparison.OrdinalIgnoreCase) Then
                        reply = SignIn(parts(1))
                        contentType = If(reply.StartsWith("{"), "application/json", "text/html")
                    Else
                        reply = Handle(Latin.GetString(body))
                    End If
                End SyncLock
                Dim bytes() As Byte = If(contentType = "text/xml", Latin, Encoding.UTF8).GetBytes(reply)
                Dim header As Byte() = Latin.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: " & contentType & vbCrLf & "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(header, 0, header.Length)
                stream.Write(bytes, 0, bytes.Length)
                stream.Flush()
            End Using
        Catch ex As Exception
            Console.WriteLine("request failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>The text between the first &lt;name&gt; (attributes allowed) and its end tag, or "".</summary>
    Function Field(ByVal name As String, ByVal xml As String) As String
        Dim m = Regex.Match(xml, "<" & Regex.Escape(name) & "(\s[^>]*)?>(.*?)</" & Regex.Escape(name) & ">", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(2).Value, "")
    End Function

    Function DatabaseFolder(ByVal id As String) As String
        If id = "" OrElse id.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse id.Contains("..") Then Return Nothing
        Dim dir As String = Path.Combine(DataRoot, "databases", id.ToLowerInvariant())
        Return If(Directory.Exists(dir), dir, Nothing)
    End Function

    Function Users(ByVal db As String) As Dictionary(Of String, String)
        Dim file As String = Path.Combine(db, "users.txt")
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If System.IO.File.Exists(file) Then
            For Each line In System.IO.File.ReadAllLines(file).Where(Function(l) l.Contains(":"))
                d(line.Split(":"c)(0).Trim()) = line.Substring(line.IndexOf(":"c) + 1).Trim()
            Next
        End If
        Return d
    End Function

    Function TokenFile() As String
        Return Path.Combine(DataRoot, "tokens.txt")
    End Function

    ''' <summary>"" when the sender may use the database, else why not.</summary>
    Function CheckSender(ByVal xml As String, ByRef db As String) As String
        Dim sender As String = Field("Sender", xml)
        If sender = "" Then sender = xml
        db = DatabaseFolder(Field("Id", sender))
        If db Is Nothing Then Return "unknown database"
        Dim user As String = Field("Username", sender)
        Dim password As String = Nothing
        If Not Users(db).TryGetValue(user, password) Then Return "unknown user " & user
        Dim credential As String = Field("Credential", sender)
        If credential <> "" AndAlso credential = password Then Return ""
        Dim token As String = Field("webtoken", sender)
        If token <> "" AndAlso System.IO.File.Exists(TokenFile()) AndAlso System.IO.File.ReadAllLines(TokenFile()).Contains(token & "|" & Path.GetFileName(db) & "|" & user.ToLowerInvariant()) Then Return ""
        Return "invalid password or web token for " & user
    End Function

    Function Handle(ByVal xml As String) As String
        Dim action As String = Field("ACTION", xml).Trim().ToUpperInvariant()
        Dim db As String = Nothing
        Dim problem As String = CheckSender(xml, db)
        Select Case action
            Case "TEST"
                Return If(problem = "", "DATABASE " & Path.GetFileName(db) & " is available", "ERROR: " & problem)
            Case "CREATE"
                If db Is Nothing Then Return "<CODE>50</CODE>"
                If problem <> "" Then Return "<CODE>0</CODE><Itemstatus><Description>" & problem & "</Description></Itemstatus>"
                Return "<CODE>200</CODE><DUPLICATE>" & If(StoreResume(db, CData(Field("Payload", xml)), Field("WrittenBy", xml)), "YES", "NO") & "</DUPLICATE>"
        End Select
        If problem <> "" Then Return "<CODE>0</CODE><Itemstatus><Description>" & problem & "</Description></Itemstatus>"
        Select Case action
            Case "GETDROPDOWN"
                Dim file As String = Path.Combine(db, Field("DropdownType", xml).ToLowerInvariant() & "s.txt")
                Dim sb As New StringBuilder("<CODE>200</CODE>")
                If System.IO.File.Exists(file) Then
                    Dim n As Integer = 0
                    For Each line In System.IO.File.ReadAllLines(file).Where(Function(l) l.Contains("|"))
                        Dim p = line.Split("|"c)
                        sb.Append("<item" & n & "><code>" & p(0).Trim() & "</code><description>" & p(1).Trim() & "</description></item" & n & ">")
                        n += 1
                    Next
                End If
                Return sb.ToString()
            Case "GETPCRMAILFOLDERSV3"
                Return "<CODE>200</CODE><folders>" & FolderTree(MailRoot(db), MailRoot(db)) & "</folders>"
            Case "GETPCRMAILV3"
                Return NextMail(db, Field("FolderName", xml))
            Case "MOVEPCRMAIL"
                Return MoveMail(db, Field("MailID", xml), Field("Status", xml))
            Case "VERIFYLIST"
                Return VerifyList(db, xml)
            Case "VERIFYUPDATE"
                Return VerifyUpdate(db, Field("Payload", xml))
        End Select
        Return "<CODE>0</CODE><Itemstatus><Description>unknown action " & action & "</Description></Itemstatus>"
    End Function

    ''' <summary>The text of the CDATA sections in an element, as an XML parser reads it: each ends at its first "]]&gt;".</summary>
    Function CData(ByVal content As String) As String
        Return String.Concat(Regex.Matches(content, "<!\[CDATA\[(.*?)\]\]>", RegexOptions.Singleline).Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ''' <summary>Keeps the posted résumé and tells whether its candidate (by e-mail address) was held already.</summary>
    Function StoreResume(ByVal db As String, ByVal payload As String, ByVal writtenBy As String) As Boolean
        Dim text As String = Encoding.UTF8.GetString(Latin.GetBytes(Field("TextResume", payload)))
        Dim email As String = Regex.Match(text, "[A-Za-z0-9._%+\-]+@[A-Za-z0-9.\-]+\.[A-Za-z]{2,}").Value.ToLowerInvariant()
        Dim resumes As String = Path.Combine(db, "resumes")
        Directory.CreateDirectory(resumes)
        Dim duplicate As Boolean = email <> "" AndAlso Directory.GetDirectories(resumes).Any(Function(d) System.IO.File.Exists(Path.Combine(d, "email.txt")) AndAlso System.IO.File.ReadAllText(Path.Combine(d, "email.txt")) = email)
        Dim folder As String = Path.Combine(resumes, (Directory.GetDirectories(resumes).Length + 1).ToString("00000"))
        Directory.CreateDirectory(folder)
        Dim raw() As Byte = Inflate(Convert.FromBase64String(Field("ResumeRaw", payload).Trim()))
        Dim name As String = Field("RealFileName", payload).Replace("\", "/")
        System.IO.File.WriteAllBytes(Path.Combine(folder, "original_" & Path.GetFileName(name)), raw)
        System.IO.File.WriteAllText(Path.Combine(folder, "resume.txt"), text)
        System.IO.File.WriteAllText(Path.Combine(folder, "email.txt"), email)
        Dim fields As New StringBuilder
        fields.AppendLine("<WrittenBy>" & writtenBy & "</WrittenBy>")
        For Each f In {"RealFileName", "PositionId", "rolluplist", "DOCDATE", "DUPCHECK", "Covername", "Coverletter", "Body"}
            fields.AppendLine("<" & f & ">" & Field(f, payload) & "</" & f & ">")
        Next
        fields.AppendLine("<Duplicate>" & If(duplicate, "YES", "NO") & "</Duplicate>")
        System.IO.File.WriteAllText(Path.Combine(folder, "fields.xml"), fields.ToString(), Latin)
        Return duplicate
    End Function

    Function Inflate(ByVal data() As Byte) As Byte()
        Using input As New Org.BouncyCastle.Utilities.Zlib.ZInputStream(New MemoryStream(data)), output As New MemoryStream
            input.CopyTo(output)
            Return output.ToArray()
        End Using
    End Function

    ''' <summary>The sign-in page, where a person signs in: JSON with a new web token, else a page
    ''' that is not JSON. The database is the one "database" names, else the one "uid" names, else
    ''' the one that holds the user "username" names (or the only one there is); the user is that
    ''' one where the database holds it, else the database's first user.</summary>
    Function SignIn(ByVal target As String) As String
        Dim query = Web.HttpUtility.ParseQueryString(New Uri("http://x" & target).Query)
        Dim user As String = If(query("username"), "")
        Dim named As String = If(query("database"), "")
        Dim db As String = DatabaseFolder(If(named = "", If(query("uid"), ""), named))
        If db Is Nothing AndAlso named = "" Then
            Dim all = Directory.GetDirectories(Path.Combine(DataRoot, "databases"))
            Dim holding = all.Where(Function(d) Users(d).ContainsKey(user)).ToArray()
            If holding.Length = 0 AndAlso all.Length = 1 Then holding = all
            If holding.Length = 1 Then db = holding(0)
        End If
        Dim known = If(db Is Nothing, New Dictionary(Of String, String), Users(db))
        Dim login As String = If(known.ContainsKey(user), user, known.Keys.FirstOrDefault())
        If login Is Nothing Then Return "<html><body>Sign-in failed for " & Web.HttpUtility.HtmlEncode(user) & ".</body></html>"
        Dim id As String = Path.GetFileName(db)
        Dim token As String = Guid.NewGuid().ToString("N")
        System.IO.File.AppendAllText(TokenFile(), token & "|" & id & "|" & login.ToLowerInvariant() & vbLf)
        Return "{""login"":""" & login & """,""UID"":""" & id & """,""WebToken"":""" & token & """,""SessionId"":""" & Guid.NewGuid().ToString("N") & """,""ControlsVersion"":""1"",""CssVersion"":""1"",""Host"":""""}"
    End Function

    Function MailRoot(ByVal db As String) As String
        Dim root As String = Path.Combine(db, "mail")
        Directory.CreateDirectory(root)
        Return root
    End Function

    ''' <summary>A mail folder's code and name are its path under mail/, lower case; its description is its own name.</summary>
    Function FolderCode(ByVal root As String, ByVal dir As String) As String
        Return dir.Substring(root.Length + 1).Replace("\", "/").ToLowerInvariant()
    End Function

    Function FolderTree(ByVal root As String, ByVal dir As String) As String
        Dim sb As New StringBuilder
        For Each child In Directory.GetDirectories(dir).OrderBy(Function(d) d)
            Dim code As String = System.Security.SecurityElement.Escape(FolderCode(root, child))
            sb.Append("<code intcode=""" & code & """ name=""" & code & """ description=""" & System.Security.SecurityElement.Escape(Path.GetFileName(child)) & """>" & FolderTree(root, child) & "</code>")
        Next
        Return sb.ToString()
    End Function

    Function FindFolder(ByVal root As String, ByVal code As String) As String
        Return Directory.GetDirectories(root, "*", SearchOption.AllDirectories).FirstOrDefault(Function(d) FolderCode(root, d) = code.Trim().ToLowerInvariant())
    End Function

    Function NextMail(ByVal db As String, ByVal folderNames As String) As String
        Dim root As String = MailRoot(db)
        For Each code In folderNames.Split({"||"}, StringSplitOptions.RemoveEmptyEntries)
            Dim dir As String = FindFolder(root, code)
            If dir Is Nothing Then Continue For
            Dim file As String = Directory.GetFiles(dir, "*.eml").OrderBy(Function(f) f).FirstOrDefault()
            If file Is Nothing Then Continue For
            Dim msg = MimeMessage.Load(file)
            Dim sb As New StringBuilder("<CODE>200</CODE><EMAILCOUNT>1</EMAILCOUNT>")
            sb.Append("<MESSAGEID>" & file.Substring(root.Length + 1).Replace("\", "/") & "</MESSAGEID><foldername>" & Path.GetFileName(dir) & "</foldername>")
            sb.Append("<email0><from>" & System.Security.SecurityElement.Escape(msg.From.ToString()) & "</from><subject>" & System.Security.SecurityElement.Escape(msg.Subject) & "</subject>")
            Dim isHtml As Boolean = msg.HtmlBody IsNot Nothing
            sb.Append("<mailbody><name>" & If(isHtml, "mailbody.htm", "mailbody.txt") & "</name><content>" & Convert.ToBase64String(Encoding.UTF8.GetBytes(If(If(isHtml, msg.HtmlBody, msg.TextBody), ""))) & "</content></mailbody>")
            Dim parts = msg.Attachments.OfType(Of MimePart)().ToList()
            sb.Append("<attachcount>" & parts.Count & "</attachcount>")
            For i As Integer = 0 To parts.Count - 1
                Using ms As New MemoryStream
                    parts(i).Content.DecodeTo(ms)
                    sb.Append("<attachment" & i & "><name>" & parts(i).FileName & "</name><content>" & Convert.ToBase64String(ms.ToArray()) & "</content></attachment" & i & ">")
                End Using
            Next
            Return sb.Append("</email0>").ToString()
        Next
        Return "<CODE>200</CODE><EMAILCOUNT>0</EMAILCOUNT>"
    End Function

    ''' <summary>Files the message into the Imported, Bad or Dupl subfolder of its folder.</summary>
    Function MoveMail(ByVal db As String, ByVal mailId As String, ByVal status As String) As String
        Dim root As String = MailRoot(db)
        Dim file As String = Path.GetFullPath(Path.Combine(root, mailId.Trim()))
        Dim target As String = Nothing
        Select Case status.Trim().ToUpperInvariant()
            Case "IMPORTED" : target = "Imported"
            Case "BAD" : target = "Bad"
            Case "DUPL" : target = "Dupl"
        End Select
        If target Is Nothing OrElse Not file.StartsWith(root) OrElse Not System.IO.File.Exists(file) Then Return "<CODE>0</CODE><Itemstatus><Description>cannot move " & mailId & "</Description></Itemstatus>"
        Dim dir As String = Path.Combine(Path.GetDirectoryName(file), target)
        Directory.CreateDirectory(dir)
        System.IO.File.Move(file, Path.Combine(dir, Guid.NewGuid().ToString("N").Substring(0, 8) & "_" & Path.GetFileName(file)))
        Return "<CODE>200</CODE>"
    End Function

    Function VerifyRows(ByVal db As String) As List(Of String())
        Dim file As String = Path.Combine(db, "verify.txt")
        If Not System.IO.File.Exists(file) Then Return New List(Of String())
        Return System.IO.File.ReadAllLines(file).Where(Function(l) l.Trim() <> "").Select(Function(l) (l & "|||").Split("|"c).Take(4).ToArray()).ToList()
    End Function

    ''' <summary>
    ''' The addresses still to verify: never verified, or (as asked) verified before the cutoff date,
    ''' greylisted, blacklisted; each fewer times than the retries.
    ''' </summary>
    Function VerifyList(ByVal db As String, ByVal xml As String) As String
        Dim retries As Integer = CInt(Val(If(Field("retries", xml) = "", "10", Field("retries", xml))))
        Dim cutoffText As String = Field("cutoffdate", xml)
        Dim rows = VerifyRows(db).Where(Function(r)
                                            If Val(r(2)) >= retries Then Return False
                                            If r(1) = "" Then Return True
                                            If cutoffText <> "" AndAlso r(3) <> "" AndAlso Date.Parse(r(3), Globalization.CultureInfo.InvariantCulture) < Date.Parse(cutoffText) Then Return True
                                            If Field("graylist", xml) = "Y" AndAlso r(1) = "GRAY" Then Return True
                                            Return Field("blacklist", xml) = "Y" AndAlso r(1) = "SBLK"
                                        End Function).ToList()
        Dim sb As New StringBuilder("<CODE>200</CODE>" & vbCrLf)
        If Field("CALCULATETOTAL", xml) = "Y" Then sb.Append("<totalcount>" & rows.Count & "</totalcount>" & vbCrLf)
        For Each r In rows
            sb.Append("<item>" & r(0) & "</item>" & vbCrLf)
        Next
        Return sb.ToString()
    End Function

    Function VerifyUpdate(ByVal db As String, ByVal payload As String) As String
        Dim rows = VerifyRows(db)
        For Each m As Match In Regex.Matches(payload, "<id>(.*?)</id><rslt>(.*?)</rslt>")
            Dim row = rows.FirstOrDefault(Function(r) String.Equals(r(0), m.Groups(1).Value, StringComparison.OrdinalIgnoreCase))
            If row Is Nothing Then Continue For
            row(1) = m.Groups(2).Value
            row(2) = (Val(row(2)) + 1).ToString()
            row(3) = Date.Now.ToString("s")
        Next
        System.IO.File.WriteAllLines(Path.Combine(db, "verify.txt"), rows.Select(Function(r) String.Join("|", r)))
        Return "<CODE>200</CODE>"
    End Function

    ''' <summary>The mail server stand-in: greets, answers HELO/EHLO and MAIL FROM, and RCPT TO from mailboxes.txt.</summary>
    Function ListenSmtp(ByVal port As Integer) As Thread
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim t As New Thread(Sub()
                                Do
                                    Dim client As TcpClient = listener.AcceptTcpClient()
                                    ThreadPool.QueueUserWorkItem(Sub() ServeSmtp(client))
                                Loop
                            End Sub)
        t.Start()
        Return t
    End Function

    Sub ServeSmtp(ByVal client As TcpClient)
        Try
            Dim stream As NetworkStream = client.GetStream()
            Using reader As New StreamReader(stream, Encoding.ASCII), writer As New StreamWriter(stream, Encoding.ASCII)
                writer.NewLine = vbCrLf
                writer.AutoFlush = True
                writer.WriteLine("220 mx.mailcheck.test ESMTP stand-in ready")
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim verb As String = line.Split(" "c)(0).ToUpperInvariant()
                    Select Case verb
                        Case "HELO", "EHLO", "MAIL", "RSET", "NOOP"
                            writer.WriteLine("250 OK")
                        Case "RCPT"
                            writer.WriteLine(Recipient(Regex.Match(line, "<(.*?)>").Groups(1).Value))
                        Case "QUIT"
                            writer.WriteLine("221 closing connection")
                            Exit Do
                        Case Else
                            writer.WriteLine("502 command not implemented")
                    End Select
                Loop
            End Using
            client.Close()
        Catch ex As Exception
            Console.WriteLine("smtp session failed: " & ex.Message)
        End Try
    End Sub

    Function Recipient(ByVal address As String) As String
        Dim file As String = Path.Combine(DataRoot, "mailboxes.txt")
        Dim known = If(System.IO.File.Exists(file), System.IO.File.ReadAllLines(file), New String() {}).Select(Function(l) l.Trim().Split("|"c)).FirstOrDefault(Function(p) String.Equals(p(0), address, StringComparison.OrdinalIgnoreCase))
        If known Is Nothing Then Return "550 " & address & "... Addressee unknown"
        If known.Length > 1 AndAlso known(1) = "greylist" Then Return "451 " & address & " greylisted, try again later"
        Return "250 " & address & " OK"
    End Function
End Module
