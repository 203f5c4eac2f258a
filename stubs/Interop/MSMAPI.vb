' Stand-in for the MAPI ActiveX controls (MSMAPI.MAPISession, MSMAPI.MAPIMessages): only the
' members the program calls. A profile's mailbox is the folder of that name under the setting
' INHALER_MAPI_ROOT; its messages are MIME files (.eml) read with MimeKit, a "password.txt" there
' holds the profile's password, and a message that has been read carries the header "Status: R".
Imports MimeKit

Namespace MSMAPI

    Public Class MAPISession
        Friend Shared ReadOnly Sessions As New Dictionary(Of Integer, String)
        Private Shared lastId As Integer

        Public Property LogonUI As Boolean
        Public Property NewSession As Boolean
        Public Property UserName As String
        Public Property Password As String
        Public Property DownLoadMail As Boolean
        Public ReadOnly Property SessionID As Integer

        Public Sub SignOn()
            Dim root As String = Environment.GetEnvironmentVariable("INHALER_MAPI_ROOT")
            If String.IsNullOrEmpty(root) Then root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "mapimail")
            Dim box As String = Path.Combine(root, If(UserName, ""))
            If String.IsNullOrEmpty(UserName) OrElse Not Directory.Exists(box) Then Throw New InvalidOperationException("Login has failed: no profile " & UserName)
            Dim pwFile As String = Path.Combine(box, "password.txt")
            If File.Exists(pwFile) AndAlso File.ReadAllText(pwFile).Trim() <> If(Password, "") Then Throw New InvalidOperationException("Login has failed: wrong password")
            SyncLock Sessions
                lastId += 1
                _SessionID = lastId
                Sessions(lastId) = box
            End SyncLock
        End Sub

        ''' <summary>Ends the session: its id no longer fetches.</summary>
        Public Sub SignOff()
            SyncLock Sessions
                If Not Sessions.Remove(SessionID) Then Throw New InvalidOperationException("Not logged on")
            End SyncLock
            _SessionID = 0
        End Sub
    End Class

    Public Class MAPIMessages
        Private messages As New List(Of String)
        Private current As MimeMessage

        Public Property SessionID As Integer
        Public Property FetchSorted As Boolean
        Public Property FetchUnreadOnly As Boolean
        Public Property AttachmentIndex As Integer

        ''' <summary>Lists the mailbox's messages: unread only when FetchUnreadOnly, newest first when FetchSorted.</summary>
        Public Sub Fetch()
            Dim box As String = Nothing
            SyncLock MAPISession.Sessions
                If Not MAPISession.Sessions.TryGetValue(SessionID, box) Then Throw New InvalidOperationException("Not logged on")
            End SyncLock
            Dim found = Directory.GetFiles(box, "*.eml").Select(Function(f) New With {.File = f, .Msg = MimeMessage.Load(f)}).ToList()
            If FetchUnreadOnly Then found = found.Where(Function(x) Not IsRead(x.Msg)).ToList()
            If FetchSorted Then found = found.OrderByDescending(Function(x) x.Msg.Date).ToList()
            messages = found.Select(Function(x) x.File).ToList()
            MsgIndex = -1
        End Sub

        Public ReadOnly Property MsgCount As Integer
            Get
                Return messages.Count
            End Get
        End Property

        Private m_index As Integer = -1
        Public Property MsgIndex As Integer
            Get
                Return m_index
            End Get
            Set(ByVal value As Integer)
                m_index = value
                current = If(value >= 0, MimeMessage.Load(messages(value)), Nothing)
            End Set
        End Property

        Private Shared Function IsRead(ByVal msg As MimeMessage) As Boolean
            Return If(msg.Headers("Status"), "").Contains("R")
        End Function

        Public ReadOnly Property MsgRead As Boolean
            Get
                Return IsRead(current)
            End Get
        End Property

        Public ReadOnly Property MsgSubject As String
            Get
                Return current.Subject
            End Get
        End Property

        Public ReadOnly Property MsgDateReceived As String
            Get
                Return current.Date.LocalDateTime.ToString("yyyy/MM/dd HH:mm")
            End Get
        End Property

        ''' <summary>Reading the note text marks the message read, as MAPI does.</summary>
        Public ReadOnly Property MsgNoteText As String
            Get
                If Not IsRead(current) Then
                    current.Headers("Status") = "R"
                    current.WriteTo(messages(m_index))
                End If
                Return If(current.TextBody, "")
            End Get
        End Property

        Public ReadOnly Property AttachmentCount As Integer
            Get
                Return current.Attachments.OfType(Of MimePart)().Count()
            End Get
        End Property

        ''' <summary>Writes the selected attachment to a temp folder and gives its path.</summary>
        Public ReadOnly Property AttachmentPathName As String
            Get
                Dim part = current.Attachments.OfType(Of MimePart)().ElementAt(AttachmentIndex)
                Dim dir As String = Path.Combine(Path.GetTempPath(), "mapi" & Guid.NewGuid().ToString("N"))
                Directory.CreateDirectory(dir)
                Dim target As String = Path.Combine(dir, If(part.FileName, "attachment" & AttachmentIndex))
                Using fs = File.Create(target)
                    part.Content.DecodeTo(fs)
                End Using
                Return target
            End Get
        End Property
    End Class

End Namespace
