' Keeps an ordered list of HTML text chunks plus a table of named dynamic values. Send and SendB
' append chunks at the slot index held in scid, and HTMLsource or HTMLsourceReset join them back
' into one string. HTMLsource's setter and resetcb restart the list. SortCodeBloc reorders the
' chunks in place by a key taken from each chunk. CB_ModifyArray reads or overwrites single chunks
' by 1-based position.
Imports System.Collections
Imports Microsoft.VisualBasic

Friend Class codebloc
    Private dyndic As New Hashtable
    ''' <summary>
    ''' An empty field name returns the object itself rather than a table entry.
    ''' </summary>
    Public Default Property Item(ByVal fieldname As String) As Object
        Get
            Dim r
            If fieldname = "" Then
                r = Me
            Else
                ' A missing key raises error -9999 only while DynamicInitializeError is True;
                ' otherwise the caller gets Nothing.
                If dyndic.Contains(fieldname) = False Then
                    If m_DynamicInitializeError = True Then Err.Raise("-9999", , "Dynamic property '" & fieldname & "' could not be found in collection.")
                    Return Nothing
                End If
                r = dyndic.Item(fieldname)
            End If
            Return r
        End Get
        Set(ByVal value As Object)
            ' Writes with an empty name are silently dropped, matching the getter that reserves ""
            ' for the object itself.
            If fieldname = "" Then Exit Property
            ' Remove then Add replaces an existing entry, so each name holds one value.
            If dyndic.Contains(fieldname) = True Then
                dyndic.Remove(fieldname)
                dyndic.Add(fieldname, value)
            Else
                dyndic.Add(fieldname, value)
            End If
        End Set
    End Property
    Private m_htmlsource As String
    Private ssource() As String
    ''' <summary>
    ''' Next free slot in ssource, which is also the number of chunks written so far.
    ''' </summary>
    Private scid As Integer
    Private m_nocache As Boolean
    Private m_DynamicInitializeError As Boolean
    Public Property HTMLsource As String
        Get
            ' Chunks are joined with no separator, because Send already appends its delimiter to
            ' each chunk.
            HTMLsource = Join(ssource, "")
        End Get
        Set(ByVal value As String)
            ' Replaces all chunks with a single one and sets scid to 1, so the next Send lands
            ' after it.
            ReDim ssource(0)
            ssource(0) = value
            scid = 1
        End Set
    End Property
    Public Property nocache As Boolean
        Get
            nocache = m_nocache
        End Get
        Set(ByVal value As Boolean)
            m_nocache = value
        End Set
    End Property
    Public Property DynamicInitializeError As Boolean
        Get
            DynamicInitializeError = m_DynamicInitializeError
        End Get
        Set(ByVal value As Boolean)
            m_DynamicInitializeError = value
        End Set
    End Property
    Public ReadOnly Property Keys As String()
        Get
            Dim c As Integer = 0
            Dim t() As String = Nothing
            ' An empty table gives ReDim t(-1), a zero-length array; key order follows Hashtable
            ' enumeration, not insertion order.
            ReDim t(dyndic.Keys.Count - 1)
            Dim de As DictionaryEntry
            Dim ide As IDictionaryEnumerator = dyndic.GetEnumerator()
            Do While ide.MoveNext
                de = DirectCast(ide.Current, DictionaryEntry)
                t(c) = de.Key
                c += 1
            Loop
            Return t
        End Get
    End Property
    Public Sub Send(ByVal html As String, Optional ByVal delim As String = vbCrLf)
        ' Grows the array by one slot per call. For example, Send("a") then Send("b", "") makes
        ' HTMLsource return "a" & vbCrLf & "b".
        ReDim Preserve ssource(scid)
        ssource(scid) = html & delim
        scid += 1
    End Sub
    ''' <summary>
    ''' Appends the text exactly as given, with no delimiter.
    ''' </summary>
    Public Sub SendB(ByVal html As String, Optional ByVal disableUTF8 As Boolean = False)
        ReDim Preserve ssource(scid)
        ssource(scid) = html
        scid += 1
    End Sub
    Public Sub resetcb()
        ' Leaves one empty slot at index 0 that the next Send fills.
        scid = 0
        ReDim ssource(scid)
    End Sub
    Private Sub Class_Initialize_Renamed()
        resetcb()
        m_DynamicInitializeError = True
    End Sub
    ''' <summary>
    ''' Only swaps backslashes for pipes, so "a\b" becomes "a|b".
    ''' </summary>
    Public Function modid(ByVal text As String) As String
        modid = Replace(text, "\", "|")
    End Function
    Private Function Find_Content_Type(ByVal Fext As String) As String
        On Error Resume Next
        ' Matching ignores case, and any extension not listed falls through to
        ' application/download.
        Select Case UCase(Fext)
            Case "DOC", "DOCX", "RTF"
                Return "application/msword"
            Case "TXT"
                Return "text/plain;charset=UTF-8"
            Case "BMP"
                Return "image/bmp"
            Case "JPG", "PEG", "JPEG"
                Return "image/jpeg"
            Case "GIF"
                Return "image/gif"
            Case "PNG"
                Return "image/png"
            Case "HTM", "HTML"
                Return "text/html;charset=UTF-8"
            Case "XLS"
                Return "application/vnd.ms-excel"
            Case "CSV"
                Return "text/plain;charset=UTF-8" 'better than application/vnd.ms-excel, which attach instead of inlining
            Case "PDF"
                Return "application/pdf"
            Case "IFF", "TIFF"
                Return "image/tiff"
            Case Else
                Return "application/download"
        End Select
    End Function
    Public Function HTMLsourceReset() As String
        ' Returns the joined text first, then clears the chunks, so the caller gets what was built
        ' before the reset.
        HTMLsourceReset = Join(ssource, "")
        resetcb()
    End Function
    Public Function SortCodeBloc(ByVal SortField As String, Optional ByVal Numbersort As Boolean = False, Optional ByVal reverse As Boolean = False) As Boolean
        If Ubound(ssource) = -1 Then Return False
        Dim b As Boolean
        ' Both sorts work on ssource's own elements, so the reorder sticks even though the array
        ' is passed ByVal. The result is True even when the sort helper bails out early.
        If Numbersort = False Then b = QuickSort(ssource, LBound(ssource), Ubound(ssource), SortField)
        If Numbersort = True Then b = NumericQuickSort(ssource, LBound(ssource), Ubound(ssource), SortField)
        ' Reverse runs after the ascending sort, giving a descending order.
        If reverse = True Then Array.Reverse(ssource)
        Return True
    End Function
    Private Function QuickSort(ByVal MyData() As String, ByVal LowerBound As Integer, ByVal UpperBound As Integer, ByVal SortField As String) As Boolean
        Dim Middle As Integer, Tail As Integer, Temp As String, Swap As String
        Dim Start As Integer
        QuickSort = False
        If Not IsArray(MyData) Then Exit Function
        Start = LowerBound
        Tail = UpperBound
        If UpperBound <= LowerBound Then Exit Function
        ' Hoare-style partition around the middle element's key. Elements equal to the pivot stop
        ' both scans, so they get swapped and the loop still moves forward.
        Middle = (LowerBound + UpperBound) \ 2
        Temp = ParseXML(SortField, MyData(Middle), Nothing, "")
        Do Until Start > Tail
            ' StrComp returning -1 means less than. vbTextCompare makes "apple" and "Apple"
            ' compare equal.
            Do While (StrComp(ParseXML(SortField, MyData(Start), Nothing, ""), Temp, vbTextCompare) = -1 And Start < UpperBound)
                Start = Start + 1
            Loop
            Do While (StrComp(Temp, ParseXML(SortField, MyData(Tail), Nothing, ""), vbTextCompare) = -1 And Tail > LowerBound)
                Tail = Tail - 1
            Loop
            If Start <= Tail Then
                Swap = MyData(Start)
                MyData(Start) = MyData(Tail)
                MyData(Tail) = Swap
                Start = Start + 1
                Tail = Tail - 1
            End If
        Loop
        ' After partitioning, Tail < Start. Each side recurses only if it holds at least two
        ' elements.
        If LowerBound < Tail Then QuickSort(MyData, LowerBound, Tail, SortField)
        If Start < UpperBound Then QuickSort(MyData, Start, UpperBound, SortField)
        QuickSort = True
    End Function
    Private Function NumericQuickSort(ByVal MyData() As String, ByVal LowerBound As Integer, ByVal UpperBound As Integer, ByVal SortField As String) As Boolean
        Dim Middle As Integer, Tail As Integer, Temp As String, Swap As String
        Dim Start As Integer
        NumericQuickSort = False
        If Not IsArray(MyData) Then Exit Function
        Start = LowerBound
        Tail = UpperBound
        If UpperBound <= LowerBound Then Exit Function
        Middle = (LowerBound + UpperBound) \ 2
        Temp = ParseXML(SortField, MyData(Middle), Nothing, "")
        Do Until Start > Tail
            ' Val reads only a leading number, so "12abc" sorts as 12 and non-numeric keys sort as
            ' 0.
            Do While (Val(ParseXML(SortField, MyData(Start), Nothing, "")) < Val(Temp) And Start < UpperBound)
                Start = Start + 1
            Loop
            Do While (Val(Temp) < Val(ParseXML(SortField, MyData(Tail), Nothing, "")) And Tail > LowerBound)
                Tail = Tail - 1
            Loop
            If Start <= Tail Then
                Swap = MyData(Start)
                MyData(Start) = MyData(Tail)
                MyData(Tail) = Swap
                Start = Start + 1
                Tail = Tail - 1
            End If
        Loop
        If LowerBound < Tail Then NumericQuickSort(MyData, LowerBound, Tail, SortField)
        If Start < UpperBound Then NumericQuickSort(MyData, Start, UpperBound, SortField)
        NumericQuickSort = True
    End Function
    Public Function CB_UpperBound() As Integer
        ' Number of chunks written, not the highest index; the last chunk sits at scid - 1.
        Return scid
    End Function
    Public Function CB_ModifyArray(ByVal offset As Integer, Optional ByVal svalue As Object = Nothing) As String
        CB_ModifyArray = ""
        If offset < 1 Then Exit Function
        ' With no value given, it returns the chunk at 1-based offset, so offset 3 reads
        ' ssource(2). Otherwise it overwrites that chunk and returns "".
        If IsNothing(svalue) Then Return ssource(offset - 1)
        ssource(offset - 1) = svalue
        Return CB_ModifyArray
    End Function
End Class
