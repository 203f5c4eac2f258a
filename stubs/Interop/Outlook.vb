' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook): only the members the
' program calls. The mail store is a folder tree on disk named by the setting
' INHALER_OUTLOOK_STORE: top folders are the stores, folders are mail folders and messages are
' MIME files (.eml) read with MimeKit; a .msg opened by CreateItemFromTemplate is read with
' MsgReader. Flags are kept in the message's own headers.
Imports System.Text.RegularExpressions
Imports MimeKit

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlDefaultFolders
        olFolderInbox = 6
    End Enum

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Enum OlFlagStatus
        olNoFlag = 0
        olFlagComplete = 1
        olFlagMarked = 2
    End Enum

    Public Class Application
        Public ReadOnly Property Version As String
            Get
                Return "16.0.0.0"
            End Get
        End Property

        Public Function GetNamespace(ByVal type As String) As [NameSpace]
            Return New [NameSpace](Me)
        End Function

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return GetNamespace("MAPI")
            End Get
        End Property

        Public ReadOnly Property Explorers As New Explorers

        Public ReadOnly Property Reminders As New Reminders

        Public Function CreateItemFromTemplate(ByVal templatePath As String) As MailItem
            Return MailItem.FromFile(Me, templatePath)
        End Function

        Friend Shared ReadOnly Property StoreRoot As String
            Get
                Dim root As String = Environment.GetEnvironmentVariable("INHALER_OUTLOOK_STORE")
                If String.IsNullOrEmpty(root) Then root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "outlookstore")
                Directory.CreateDirectory(root)
                Return root
            End Get
        End Property
    End Class

    Public Class [NameSpace]
        Private ReadOnly app As Application

        Friend Sub New(ByVal app As Application)
            Me.app = app
        End Sub

        Public ReadOnly Property Folders As Folders
            Get
                Return New Folders(app, Application.StoreRoot)
            End Get
        End Property

        Public Function GetDefaultFolder(ByVal folderType As OlDefaultFolders) As Folder
            For Each store As Folder In Folders
                For Each child As Folder In store.Folders
                    If String.Equals(child.Name, "Inbox", StringComparison.OrdinalIgnoreCase) Then Return child
                Next
            Next
            Throw New InvalidOperationException("The store has no Inbox.")
        End Function

        ''' <summary>The store is local, so there is nothing to send or receive.</summary>
        Public Sub SendAndReceive(ByVal showProgressDialog As Boolean)
        End Sub
    End Class

    Public Class Explorers
        Public ReadOnly Property Count As Integer
            Get
                Return 0
            End Get
        End Property
    End Class

    Public Class Reminders
        Public Event BeforeReminderShow(ByRef Cancel As Boolean)
    End Class

    Public Class Folder
        Private ReadOnly app As Application
        Friend ReadOnly FolderPath As String

        Friend Sub New(ByVal app As Application, ByVal folderPath As String)
            Me.app = app
            Me.FolderPath = folderPath
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileName(FolderPath)
            End Get
        End Property

        Public ReadOnly Property DefaultItemType As OlItemType
            Get
                Return OlItemType.olMailItem
            End Get
        End Property

        Public ReadOnly Property Folders As Folders
            Get
                Return New Folders(app, FolderPath)
            End Get
        End Property

        Public ReadOnly Property Items As Items
            Get
                Dim files = Directory.GetFiles(FolderPath, "*.eml").OrderBy(Function(f) f, StringComparer.Ordinal)
                Return New Items(files.Select(Function(f) If(TypeOf MimeMessage.Load(f).Body Is MultipartReport, New ReportItem, CObj(MailItem.FromFile(app, f, True)))).ToList())
            End Get
        End Property
    End Class

    Public Class Folders
        Implements IEnumerable

        Private ReadOnly app As Application
        Private ReadOnly parentPath As String

        Friend Sub New(ByVal app As Application, ByVal parentPath As String)
            Me.app = app
            Me.parentPath = parentPath
        End Sub

        Private Function List() As List(Of Folder)
            Return Directory.GetDirectories(parentPath).OrderBy(Function(d) d, StringComparer.Ordinal).Select(Function(d) New Folder(app, d)).ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        ''' <summary>A number is a 1-based position; a name that no folder has throws.</summary>
        Public ReadOnly Property Item(ByVal index As Object) As Folder
            Get
                Dim all = List()
                If TypeOf index Is String Then
                    Dim found = all.FirstOrDefault(Function(f) String.Equals(f.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New System.Runtime.InteropServices.COMException("The folder " & CStr(index) & " does not exist.")
                    Return found
                End If
                Return all(CInt(index) - 1)
            End Get
        End Property

        Public Function Add(ByVal name As String) As Folder
            Dim newPath As String = System.IO.Path.Combine(parentPath, name)
            If Directory.Exists(newPath) Then Throw New System.Runtime.InteropServices.COMException("The folder " & name & " already exists.")
            Directory.CreateDirectory(newPath)
            Return New Folder(app, newPath)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    ''' <summary>A folder's items: mail items, and delivery reports (a MIME multipart/report) as ReportItem.</summary>
    Public Class Items
        Private ReadOnly list As List(Of Object)

        Friend Sub New(ByVal list As List(Of Object))
            Me.list = list
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return list(index - 1)
            End Get
        End Property

        ''' <summary>
        ''' Keeps the items that meet every condition of a filter such as
        ''' "[FlagStatus] &lt;&gt; 1 AND [FlagStatus] &lt;&gt; 2".
        ''' </summary>
        Public Function Restrict(ByVal filter As String) As Items
            Dim conditions = Regex.Split(filter, "\s+AND\s+", RegexOptions.IgnoreCase)
            Return New Items(list.Where(Function(m) conditions.All(Function(c) Meets(m, c))).ToList())
        End Function

        ''' <summary>An item that lacks the property (a report) meets the condition as if it were empty.</summary>
        Private Shared Function Meets(ByVal item As Object, ByVal condition As String) As Boolean
            Dim m = Regex.Match(condition.Trim(), "^\[(\w+)\]\s*(<>|<=|>=|=|<|>)\s*'?(.*?)'?$")
            If Not m.Success Then Throw New ArgumentException("Cannot parse the condition " & condition)
            Dim actual As Object = If(TypeOf item Is MailItem, CallByName(item, m.Groups(1).Value, CallType.Get), Nothing)
            Dim wanted As String = m.Groups(3).Value
            Dim cmp As Integer
            If IsNumeric(wanted) Then
                cmp = CDbl(actual).CompareTo(CDbl(wanted))
            Else
                cmp = String.Compare(CStr(actual), wanted, StringComparison.OrdinalIgnoreCase)
            End If
            Select Case m.Groups(2).Value
                Case "=" : Return cmp = 0
                Case "<>" : Return cmp <> 0
                Case "<" : Return cmp < 0
                Case ">" : Return cmp > 0
                Case "<=" : Return cmp <= 0
                Case Else : Return cmp >= 0
            End Select
        End Function
    End Class

    Public Class MailItem
        Private filePath As String
        Private mime As MimeMessage
        Private ReadOnly inStore As Boolean

        Public ReadOnly Property Application As Application
        Public Property Subject As String
        Public Property Body As String
        Public Property HTMLBody As String
        Public Property ReceivedTime As Date
        Public ReadOnly Property Attachments As New Attachments

        Private Sub New(ByVal app As Application, ByVal filePath As String, ByVal inStore As Boolean)
            Application = app
            Me.filePath = filePath
            Me.inStore = inStore
        End Sub

        ''' <summary>Reads a MIME file with MimeKit, or an Outlook .msg (OLE file) with MsgReader.</summary>
        Friend Shared Function FromFile(ByVal app As Application, ByVal filePath As String, Optional ByVal inStore As Boolean = False) As MailItem
            Dim item As New MailItem(app, filePath, inStore)
            Dim head(7) As Byte
            Using s = File.OpenRead(filePath)
                s.Read(head, 0, 8)
            End Using
            If head(0) = &HD0 AndAlso head(1) = &HCF AndAlso head(2) = &H11 AndAlso head(3) = &HE0 Then
                Using msg As New MsgReader.Outlook.Storage.Message(filePath)
                    item.Subject = msg.Subject
                    item.Body = msg.BodyText
                    item.HTMLBody = msg.BodyHtml
                    item.ReceivedTime = If(msg.ReceivedOn, msg.SentOn).GetValueOrDefault(File.GetLastWriteTime(filePath)).DateTime
                    For Each a In msg.Attachments
                        Dim att = TryCast(a, MsgReader.Outlook.Storage.Attachment)
                        If att IsNot Nothing Then item.Attachments.Add(New Attachment(att.FileName, att.Data))
                    Next
                End Using
            Else
                item.mime = MimeMessage.Load(filePath)
                item.Subject = item.mime.Subject
                item.Body = item.mime.TextBody
                item.HTMLBody = item.mime.HtmlBody
                item.ReceivedTime = If(item.mime.Date = DateTimeOffset.MinValue, File.GetLastWriteTime(filePath), item.mime.Date.LocalDateTime)
                For Each part In item.mime.Attachments
                    Using ms As New MemoryStream
                        If TypeOf part Is MessagePart Then
                            Dim inner = DirectCast(part, MessagePart).Message
                            inner.WriteTo(ms)
                            Dim name As String = If(part.ContentDisposition?.FileName, inner.Subject & ".msg")
                            item.Attachments.Add(New Attachment(name, ms.ToArray()))
                        Else
                            Dim mp = DirectCast(part, MimePart)
                            mp.Content.DecodeTo(ms)
                            item.Attachments.Add(New Attachment(mp.FileName, ms.ToArray()))
                        End If
                    End Using
                Next
            End If
            Return item
        End Function

        ''' <summary>The store path of the message; a message opened from a file outside the store has none.</summary>
        Public ReadOnly Property EntryID As String
            Get
                Return If(inStore, filePath, "")
            End Get
        End Property

        Public Property FlagRequest As String
            Get
                Return If(mime?.Headers("X-Flag-Request"), "")
            End Get
            Set(ByVal value As String)
                mime.Headers("X-Flag-Request") = value
            End Set
        End Property

        Public Property FlagStatus As OlFlagStatus
            Get
                Return CType(Val(If(mime?.Headers("X-Flag-Status"), "0")), OlFlagStatus)
            End Get
            Set(ByVal value As OlFlagStatus)
                mime.Headers("X-Flag-Status") = CInt(value).ToString()
            End Set
        End Property

        Public Sub Save()
            mime.WriteTo(filePath)
        End Sub

        Public Function Move(ByVal destination As Folder) As MailItem
            Dim target As String = System.IO.Path.Combine(destination.FolderPath, System.IO.Path.GetFileName(filePath))
            Dim n As Integer = 0
            Do While File.Exists(target)
                n += 1
                target = System.IO.Path.Combine(destination.FolderPath, System.IO.Path.GetFileNameWithoutExtension(filePath) & "[" & n & "]" & System.IO.Path.GetExtension(filePath))
            Loop
            File.Move(filePath, target)
            filePath = target
            Return Me
        End Function
    End Class

    ''' <summary>A delivery report; the program reads nothing of it.</summary>
    Public Class ReportItem
    End Class

    Public Class Attachments
        Private ReadOnly list As New List(Of Attachment)

        Friend Sub Add(ByVal a As Attachment)
            list.Add(a)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As Attachment
            Get
                Return list(index - 1)
            End Get
        End Property
    End Class

    Public Class Attachment
        Private ReadOnly data As Byte()
        Public ReadOnly Property FileName As String

        Friend Sub New(ByVal fileName As String, ByVal data As Byte())
            Me.FileName = fileName
            Me.data = data
        End Sub

        Public Sub SaveAsFile(ByVal path As String)
            File.WriteAllBytes(path, data)
        End Sub
    End Class

End Namespace
