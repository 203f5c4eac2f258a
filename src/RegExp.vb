Friend Class RegExp
    Public Function RegSplit(text As String, pattern As String, Optional Limit As Integer = -1) As String()
        Dim options As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.Multiline
        Dim global_search = Me.check_pattern(pattern, options)
        Dim RE As New System.Text.RegularExpressions.Regex(pattern, options)

        If Limit = -1 Then
            Return RE.Split(text)
        Else
            Return RE.Split(text, Limit)
        End If

    End Function

    Public Function RegMatch(start_offset As Integer, text As String, pattern As String, Optional ByRef vars As String() = Nothing) As Integer
        Dim options As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.Multiline
        Dim global_search = Me.check_pattern(pattern, options)
        Dim RE As New System.Text.RegularExpressions.Regex(pattern, options)

        Globals.regcounter += 1
        ' The counter is raised even when empty text returns -1, and vars then stays unchanged.
        If Len(text) = 0 Then Return -1
        Dim M As System.Text.RegularExpressions.Match = RE.Match(text, start_offset)
        If Not M.Success Then Return -1
        ' vars(0) holds the whole match, followed by one entry per group.
        ReDim vars(M.Groups.Count - 1)
        For f = 0 To M.Groups.Count - 1
            vars(f) = M.Groups(f).Value
        Next
        ' Index counts from the start of text, not from start_offset.
        Return M.Index
    End Function

    Public Function RegReplace(text As String, regsearch As String, replace As String) As String
        Globals.regcounter += 1
        If Len(text) = 0 Then Return ""
        If Len(regsearch) = 0 Then Return text

        Dim options As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.Multiline
        Dim global_search = Me.check_pattern(regsearch, options)

        Dim RE As New System.Text.RegularExpressions.Regex(regsearch, options)
        If global_search Then
            Return RE.Replace(text, replace)
        Else
            ' Without "g" only the first match is replaced.
            Return RE.Replace(text, replace, 1)
        End If

    End Function
    ''' <summary>
    ''' Strips /pattern/flags: "/ab+/gi" gives pattern "ab+" and flags "gi". Only "i" (adds
    ''' IgnoreCase) and "g" are read; other flags are ignored. Returns True only when "g" is
    ''' present. Patterns not starting with "/", or with no closing "/", pass through unchanged.
    ''' </summary>
    Private Function check_pattern(ByRef pattern As String, ByRef options As System.Text.RegularExpressions.RegexOptions) As Boolean
        If Left(pattern, 1) = "/" Then
            ' The last slash ends the pattern, so slashes inside it are kept.
            Dim from As Integer = InStrRev(pattern, "/")
            If from > 1 Then
                Dim modifiers As String = Mid(pattern, from + 1) 'instrREV loopt van einde naar begin
                pattern = Mid(pattern, 2, from - 2)
                If modifiers.Contains("i") Then options = options Or System.Text.RegularExpressions.RegexOptions.IgnoreCase
                If modifiers.Contains("g") Then Return True
            End If
        End If
        Return False
    End Function

End Class
