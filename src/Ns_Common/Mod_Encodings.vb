Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Convert
Imports System.Web
Imports System.Globalization

Imports System.Runtime.InteropServices
Namespace Ns_Common
Module Mod_Encodings

    '<summary> CONSTANTS </summary>
    Public Const CP_UTF8 As Integer = 65001

    ''' <summary> Base64 encode a string </summary>
    '''
    Public Function EncodeBase64(ByVal str As String) As String
        ' The text becomes bytes through code page 1252 rather than UTF-8, so DecodeBase64, which
        ' also uses 1252, is its inverse for characters that code page can hold.
        EncodeBase64 = Convert.ToBase64String(StringToBytes(str))
    End Function

    Public Function EncodeBase64(ByVal str() As Byte) As String
        EncodeBase64 = Convert.ToBase64String(str)
    End Function

    ''' <summary>
    ''' Malformed Base64 makes Convert.FromBase64String throw, and nothing here catches it, so the
    ''' caller receives the exception.
    ''' </summary>
    Public Function DecodeBase64(ByVal str As String) As String
        DecodeBase64 = BytesToString(Convert.FromBase64String(str))
    End Function

    ''' <summary>
    ''' Only URL-encodes: HttpUtility turns each space into "+", so "a b" comes back as "a+b".
    ''' </summary>
    Public Function KillSpace(s As String) As String
        Return URLEncode(s)
    End Function

    ''' <summary> Convert a string to a URL encoded string: HttpUtility encodes it as UTF8 </summary>
    Public Function URLEncode(str As String) As String
        ' If encoding throws, execution resumes after the assignment and the function returns
        ' Nothing.
        On Error Resume Next
        URLEncode = HttpUtility.UrlEncode(str, Encoding.UTF8)
    End Function

    ''' <summary> Decode a URL encoded string. Note, the '+' sign will be converted to a space. Only use this
    ''' for decoding HTTP input.</summary>
    Public Function URLDecode(encode As String) As String
        ' Decodes with HttpUtility's default UTF-8; any error leaves the result as Nothing.
        On Error Resume Next
        URLDecode = HttpUtility.UrlDecode(encode)

    End Function

    ''' <summary>
    ''' The default mode escapes for a single-quoted script string, e.g. it's becomes it\'s and a
    ''' line break becomes \r\n; VBScript mode doubles each double quote instead. Angle brackets,
    ''' percent signs and, in default mode, double quotes become %-codes.
    ''' </summary>
    Public Function EscQuotes(ByVal s As String, Optional ByVal VBScript As Boolean = False) As String
        If Not VBScript Then
            ' Backslash is doubled first so the backslashes added for quotes and line breaks are
            ' not doubled again; "%" is escaped before "<", ">" and the quote so their new %3C,
            ' %3E and %22 keep a single percent sign.
            EscQuotes = Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(s, "\", "\\"), "'", "\'"), vbCr, "\r"), vbLf, "\n"), "%", "%25"), "<", "%3C"), ">", "%3E"), """", "%22")
        Else
            ' Here "%" is escaped before CR and LF become %0D and %0A, so those inserted codes are
            ' not turned into %250D and %250A.
            EscQuotes = Replace(Replace(Replace(Replace(Replace(Replace(s, """", """"""), "%", "%25"), vbCr, "%0D"), vbLf, "%0A"), "<", "%3C"), ">", "%3E")
        End If
    End Function

    Public Function AddBreaks(ByVal str As String) As String
        On Error Resume Next
        ' CR LF pairs are replaced before lone LF and CR so a Windows line end gives one <br>, not
        ' two.
        str = Replace(str, vbCrLf, "<br>")
        str = Replace(str, vbLf, "<br>")
        str = Replace(str, vbCr, "<br>")
        AddBreaks = str
    End Function

    ''' <summary>
    ''' "&amp;" must be replaced first, otherwise the &amp; in each new &amp;lt;, &amp;gt; or
    ''' &amp;quot; would itself become &amp;amp;. With addbreakchars, line ends become &lt;br&gt;
    ''' only after escaping, so the inserted tags are not escaped.
    ''' </summary>
    Public Function HTMLEncode(ByVal words As String, Optional ByVal addbreakchars As Boolean = False) As String
        On Error Resume Next

        If addbreakchars Then
            HTMLEncode = AddBreaks(Replace(Replace(Replace(Replace(words, "&", "&amp;"), "<", "&lt;"), ">", "&gt;"), """", "&quot;"))
        Else
            HTMLEncode = Replace(Replace(Replace(Replace(words, "&", "&amp;"), "<", "&lt;"), ">", "&gt;"), """", "&quot;")
        End If

    End Function

    Public Function HTMLdecode(ByVal words As String) As String
        On Error Resume Next
        ' Because &amp; is replaced first, the text &amp;lt; ends as < rather than &lt;.
        HTMLdecode = Replace(Replace(Replace(Replace(words, "&amp;", "&"), "&lt;", "<"), "&gt;", ">"), "&quot;", """")
    End Function

    ''' <summary> Convert UTF8-coded AnsiString to UTF16-coded unicode String </summary>

    Public Function UTF8ToUTF16(ByVal src As String, Optional ByVal codepage As Integer = CP_UTF8) As String

        ' The string is first flattened to bytes with code page 1252, so each character is
        ' expected to carry one raw byte; UTF16ToUTF8 produces strings in that form.
        Return UTF8ToUTF16(StringToBytes(src), codepage)

    End Function

    Public Function UTF8ToUTF16(ByVal src() As Byte, Optional ByVal codepage As Integer = CP_UTF8) As String
        Dim localstring As String
        Dim start As Integer
        If src.Length = 0 Then Return ""
        localstring = Encoding.GetEncoding(codepage).GetString(src)
        Select Case AscW(Microsoft.VisualBasic.Left$(localstring, 1))
            Case 65279
                start = 2
            Case 65535
                start = 2
            Case Else
                start = 1
        End Select

        Return Microsoft.VisualBasic.Mid$(localstring, start, localstring.Length - start + 1)
    End Function

    ''' <summary> Convert a UTF16 unicode string (VB string) to a UTF8-coded String </summary>
    Public Function UTF16ToUTF8(ByVal src As String, Optional ByVal codepage As Integer = CP_UTF8) As String
        If Len(src) = 0 Then
            Return ""
        End If
        ' The encoded bytes are packed one per character through code page 1252; for example "é"
        ' encodes to bytes C3 A9 and comes back as the two characters "Ã©". Empty or Nothing input
        ' returns "" before any encoding is done.
        Return BytesToString(Encoding.GetEncoding(codepage).GetBytes(src))

    End Function

    ''' <summary>
    ''' Returns the encoded bytes without the 1252 packing, and unlike UTF16ToUTF8 has no
    ''' empty-input shortcut.
    ''' </summary>
    Public Function UTF16ToUTF8_B(ByVal src As String, Optional ByVal codepage As Integer = CP_UTF8) As Byte()
        Return Encoding.GetEncoding(codepage).GetBytes(src)
    End Function


    ''' <summary>
    ''' Returns "" both for Nothing and for any exception, such as a code page Encoding.GetEncoding
    ''' does not know, so an empty result may mean either.
    ''' </summary>
    Public Function BytesToString(ba() As Byte, Optional codepage As Integer = 1252) As String
        Try
            If ba Is Nothing Then Return ""
            Dim enc As Encoding = Encoding.GetEncoding(codepage)
            BytesToString = enc.GetString(ba)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Code page 1252 is fixed here, matching BytesToString's default, so the two form a
    ''' byte-per-character round trip.
    ''' </summary>
    Public Function StringToBytes(ByVal str As String) As Byte()
        Dim enc As Encoding = Encoding.GetEncoding(1252)
        StringToBytes = enc.GetBytes(str)
    End Function

    ''' <summary> Encodes a string by eXclusive-ORing it together </summary>


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Packs the text to bytes and back through code page 1252, so the result is a string of
    ''' scrambled byte values; StrDecode's string overload reverses it.
    ''' </summary>
    Public Function StrEncode(ByVal s As String, ByVal key As Integer, salt As Boolean) As String
        If Len(s) = 0 Then
            Return ""
        End If
        Return BytesToString(StrEncode(StringToBytes(s), key, salt))
    End Function
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' Scrambles a copy, leaving the caller's array unchanged, in four passes; each XORs a byte
    ''' with a value built from neighbours already handled in that pass: forward from the previous
    ''' byte, backward from the next, forward from the two before, backward from the two after. Key
    ''' 0 gives masks 11, 7, 5 and 3. An empty array yields an empty array.
    ''' </summary>
    Public Function StrEncode(ByVal s() As Byte, ByVal key As Integer, salt As Boolean) As Byte()
        Dim i As Integer, mask1 As Integer, mask2 As Integer, mask3 As Integer, mask4 As Integer, sLength As Integer
        Dim localbytes(s.Length - 1) As Byte

        sLength = s.Length
        Array.Copy(s, localbytes, s.Length)
        mask1 = 11 + (key Mod 233)
        mask2 = 7 + (key Mod 239)
        mask3 = 5 + (key Mod 241)
        mask4 = 3 + (key Mod 251)
        ' Products are reduced Mod 256 before the XOR. Trace with key 0 and bytes {1, 2}: byte 1
        ' becomes 2 Xor (1 Xor 11) = 8; the backward pass makes byte 0 = 1 Xor (8 Xor 56) = 49;
        ' the last two passes do nothing for two bytes, giving {49, 8}.
        For i = 1 To sLength - 1
            localbytes(i) = CByte(localbytes(i) Xor (localbytes(i - 1) Xor (mask1 * localbytes(i - 1) Mod 256)))
        Next
        For i = sLength - 2 To 0 Step -1
            localbytes(i) = CByte(localbytes(i) Xor (localbytes(i + 1) Xor (mask2 * localbytes(i + 1) Mod 256)))
        Next
        For i = 2 To sLength - 1
            localbytes(i) = CByte(localbytes(i) Xor (localbytes(i - 2) Xor (mask3 * localbytes(i - 1) Mod 256)))
        Next
        For i = sLength - 3 To 0 Step -1
            localbytes(i) = CByte(localbytes(i) Xor (localbytes(i + 2) Xor (mask4 * localbytes(i + 1) Mod 256)))
        Next
        Return localbytes

    End Function

    Public Function StrDecode(ByVal s As String, ByVal key As Integer, salt As Boolean) As String

        Return BytesToString(StrDecode(StringToBytes(s), key, salt))

    End Function

    ''' <summary>
    ''' Runs the inverse passes in reverse order with the same masks. Each walks opposite to its
    ''' matching encode pass, so the neighbours it reads still hold the values that pass used.
    ''' Tracing {49, 8} with key 0: byte 0 becomes 49 Xor (8 Xor 56) = 1, then byte 1 becomes 8 Xor
    ''' (1 Xor 11) = 2, restoring {1, 2}.
    ''' </summary>
    Public Function StrDecode(ByVal s() As Byte, ByVal key As Integer, salt As Boolean) As Byte()
        Dim i As Integer, mask1 As Integer, mask2 As Integer, mask3 As Integer, mask4 As Integer, sLength As Integer
        Dim localbytes(s.Length - 1) As Byte
        sLength = s.Length
        mask1 = 11 + (key Mod 233)
        mask2 = 7 + (key Mod 239)
        mask3 = 5 + (key Mod 241)
        mask4 = 3 + (key Mod 251)
        Array.Copy(s, localbytes, sLength)

        For i = 0 To sLength - 3
            localbytes(i) = CByte(localbytes(i) Xor (localbytes(i + 2) Xor (mask4 * localbytes(i + 1) Mod 256)))
        Next
        For i = sLength - 1 To 2 Step -1
            localbytes(i) = CByte(localbytes(i) Xor (localbytes(i - 2) Xor (mask3 * localbytes(i - 1) Mod 256)))
        Next
        For i = 0 To sLength - 2
            localbytes(i) = CByte(localbytes(i) Xor (localbytes(i + 1) Xor (mask2 * localbytes(i + 1) Mod 256)))
        Next
        For i = sLength - 1 To 1 Step -1
            localbytes(i) = CByte(localbytes(i) Xor (localbytes(i - 1) Xor (mask1 * localbytes(i - 1) Mod 256)))
        Next
        Return localbytes

    End Function


    ''' <summary>
    ''' Quoted-printable style encoder. Here encode = True means the character is copied as is:
    ''' codes 33-60 and 62-126 other than "."; "=", space, ".", control characters and codes above
    ''' 126 become =XX. Soft breaks of "=" plus CR LF keep each line within 76 columns.
    ''' </summary>
    Public Function QPEncode(ByVal inbuf As String) As String
        Dim outbuf As New StringBuilder
        Dim ch As Integer
        Dim inchar As Char
        Dim y As UInteger, linelen As UInteger = 0
        Dim encode As Boolean

        If Len(inbuf) = 0 Then
            Return ""
        End If

        For y = 0 To CUInt(Len(inbuf) - 1)
            inchar = inbuf(CInt(y))
            ch = Strings.Asc(inchar)

            If inchar = "." Then
                encode = False
            Else
                If ch < 33 OrElse ch > 60 Then
                    If ch < 62 OrElse ch > 126 Then
                        ' Reached only for codes outside 33-60 and 62-126, where ch cannot be 63,
                        ' so this branch always picks the =XX form.
                        If ch = 63 AndAlso CStr(inchar) <> "?" Then
                            encode = True
                        Else
                            encode = False
                        End If
                    Else
                        encode = True
                    End If
                Else
                    encode = True
                End If
            End If
            If encode Then
                ' A literal needs one column and an escape three, hence limits 75 and 73: line
                ' plus trailing "=" never passes 76 characters.
                If linelen >= 75 Then
                    outbuf.Append("=" & vbCrLf)
                    linelen = 0
                End If
                outbuf.Append(inchar)
                linelen += 1
            Else
                If linelen >= 73 Then
                    outbuf.Append("=" & vbCrLf)
                    linelen = 0
                End If
                ' Hex adds no leading zero, so it is padded and cut to two digits: tab (9) gives
                ' "=09", "." (46) gives "=2E". CR and LF are escaped too, so input line ends
                ' become =0D=0A.
                outbuf.Append("=" & Right("0" & Hex(ch), 2))
                linelen += 3
            End If
        Next
        Return outbuf.ToString

    End Function

    Public Function QPDecode(ByVal inbuf As String, Optional ByVal correct_rfc821_transparent_dot As Boolean = True) As String
        Dim result As New StringBuilder
        Dim pos As Integer = 1
        Dim hexcode() As Byte = New Byte(2) {}

        If Len(inbuf) = 0 Then
            Return ""
        End If

        For pos = 0 To Len(inbuf) - 1

            ' A "." that follows LF and is followed by another "." is dropped, undoing
            ' dot-stuffing: "\n..x" becomes "\n.x".
            If correct_rfc821_transparent_dot Then
                If inbuf(pos) = "." Then
                    If pos > 0 AndAlso Len(inbuf) > pos + 1 Then
                        If inbuf(pos - 1) = vbLf AndAlso inbuf(pos + 1) = "." Then
                            Continue For
                        End If
                    End If
                End If
            End If

            If inbuf(pos) = "=" Then
                ' Fewer than two characters follow the "=": the jump past the end finishes the
                ' loop, dropping "=" and whatever follows, so "ab=c" decodes to "ab".
                If Len(inbuf) < pos + 3 Then 'soft line break at end of file
                    pos += 2
                    Continue For
                End If
                Select Case inbuf(pos + 1)
                    ' "=" followed by CR LF, CR or LF is a soft break and yields nothing; pos
                    ' moves onto the last line-end character so the loop's own step passes it.
                    Case vbLf, vbCr  'soft line break
                        If inbuf(pos + 1) = vbCr Then
                            pos += 1
                        End If
                        If inbuf(pos + 1) = vbLf Then
                            pos += 1
                        End If
                    Case Else
                        Try
                            ' Mid is 1-based, so pos + 2 addresses the two characters right after
                            ' the "=": "=3D" yields Chr(61), "=". Non-hex text appends "?" and
                            ' still skips two characters.
                            result.Append(Strings.Chr(Integer.Parse(Mid(inbuf, pos + 2, 2), NumberStyles.HexNumber)))
                        Catch
                            result.Append("?")
                        End Try

                        pos += 2

                End Select
            Else
                result.Append(inbuf(pos))
            End If

        Next
        Return result.ToString

    End Function

End Module
End Namespace
