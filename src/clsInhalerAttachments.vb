' Holds the attachments of one email in an array-backed collection, along with mail-level fields,
' and enumerates them. AddItem grows the array by one slot per call and stamps each item with the
' collection's DateSent at that moment, so DateSent must be set before items are added.
' GetEnumerator hands the current array to AttachmentEnum, which walks it by index.
Imports Microsoft.VisualBasic
Imports System.Collections
Imports Microsoft.VisualBasic.FileIO

Class clsInhalerAttachments

    Public Enum enumAttachmentType
        ResumeAttachment = 1
        EmailBody = 3
        Other = 4
    End Enum

    Public Enum enumDocumentType
        txt = 1
        rtf = 2
        doc = 3
        html = 4
        pdf = 5
        docx = 6
    End Enum

    ''' <summary>
    ''' AddItem fills only filename, filecontents, attachtype and datesent; the other fields keep
    ''' their defaults.
    ''' </summary>
    Public Class Attachment
        Public filename As String
        Public filecontents As String
        Public attachtype As enumAttachmentType
        Public foldername As String
        Public filetext As String
        Public mailbody As String
        Public mailsubject As String
        Public datesent As String
        Public donotimport As Boolean
    End Class

    Public Class AttachmentCollection
        Implements IEnumerable



        ''' <summary>
        ''' -1 means empty, so Count returns 0.
        ''' </summary>
        Private lastindex As Integer = -1
        ''' <summary>
        ''' Stays Nothing until the first AddItem.
        ''' </summary>
        Dim m_attach() As Attachment
        Dim m_mailbody As String
        Dim m_mailsubject As String
        Dim m_foldername As String
        Dim m_datesent As String
        Dim m_rulematch As Integer

        Public Property foldername As String
            Get
                Return m_foldername
            End Get
            Set(value As String)
                m_foldername = value
            End Set
        End Property
        Public Property RuleMatch As Integer
            Get
                Return m_rulematch
            End Get
            Set(value As Integer)
                m_rulematch = value
            End Set
        End Property
        Public Property mailbody As String
            Get
                Return m_mailbody
            End Get
            Set(value As String)
                ' When ishtml accepts the value, it is stripped through a clsPCRTXT32 built from
                ' the app and user paths, so the getter returns the stripped text rather than the
                ' assigned value.
                If ishtml(value) Then
                    Dim conv As New clsPCRTXT32(inhalerapppath, inhaleruserpath)
                    value = conv.StripHTML(value, False)
                End If

                m_mailbody = value
            End Set
        End Property

        Public Property mailsubject As String
            Get
                Return m_mailsubject
            End Get
            Set(value As String)
                m_mailsubject = value
            End Set
        End Property
        Public Property DateSent As String
            Get
                Return m_datesent
            End Get
            Set(value As String)
                m_datesent = value
            End Set
        End Property
        ''' <summary>
        ''' The enumerator gets the array as it is now. ReDim Preserve allocates a new array, so
        ''' items added after this call are not seen by that enumerator.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator

            Return New AttachmentEnum(m_attach)
        End Function

        Public Function AddItem(filename As String, filecontents As String, filetype As enumAttachmentType) As Attachment
            Dim newitem As New Attachment

            lastindex = lastindex + 1
            newitem.filename = filename
            newitem.filecontents = filecontents
            newitem.attachtype = filetype
            newitem.datesent = m_datesent
            ' The array grows by exactly one slot per add, keeping index equal to lastindex.
            ReDim Preserve m_attach(lastindex)
            m_attach(lastindex) = newitem
            Return newitem
        End Function

        Function Count() As Integer
            Return lastindex + 1
        End Function
    End Class

    Public Class AttachmentEnum
        '   // Implement IEnumerator to enumerate over the list of property 
        '   // info objects.

        Implements System.Collections.IEnumerator
        ''' <summary>
        ''' Nothing when the collection has no items.
        ''' </summary>
        Public m_attach() As clsInhalerAttachments.Attachment
        Private position As Integer = -1

        '   // When this class is constructed, pass in the object array
        '   // to enumerate.

        Public Sub New(ByVal list() As clsInhalerAttachments.Attachment)
            m_attach = list
        End Sub

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            Try
                ' With no items, Length throws on the Nothing array and the catch returns False,
                ' so For Each over an empty collection runs zero times.
                If position < m_attach.Length - 1 Then
                    position = position + 1
                    Return True
                Else
                    Return False
                End If
            Catch
                position = -1
                Return False
            End Try
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            position = -1
        End Sub


        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Try
                    ' Before the first MoveNext or after the last item, the index fails and the
                    ' error is raised as InvalidOperationException instead.
                    Return m_attach(position)
                Catch ex As IndexOutOfRangeException
                    Throw New InvalidOperationException()
                End Try
            End Get
        End Property



    End Class

End Class
