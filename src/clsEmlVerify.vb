' Checks whether an email address is likely deliverable by asking the recipient domain's mail
' servers, without sending a message. Check_Email checks the address syntax and resolves MX hosts
' through DNSLookUp, which calls the Windows DnsQuery API and resolves each exchange name to IPv4
' text through MakeIP. It then walks the hosts in preference order over a Winsock control, sending
' the greeting exchange, HELO or EHLO, MAIL FROM and RCPT TO. Each reply is collected until
' IsValidSMTPResponse sees a complete line, and refusal text is sorted by Check_Blacklist.
' FromAddr and DomainAddr, when set, override the sender and HELO name given to Check_Email.
Imports System.Runtime.InteropServices

Class clsEmlVerify

    ''' <summary>
    ''' Mirrors the Windows DNS_RECORD layout: pNext links the records, wType names the record type,
    ''' and the fields from pAddress on overlay the type-specific data that DNSLookUp reads
    ''' differently for each type.
    ''' </summary>
    Private Structure DNS
        Dim pNext As IntPtr
        Dim pName As IntPtr
        Dim wType As Short
        Dim wDataLength As Short
        Dim flags As Integer
        Dim dwTtl As Integer
        Dim dwReserved As Integer
        Dim pAddress As IntPtr
        Dim pOther0 As IntPtr
        Dim pOther1 As IntPtr
        Dim pOther2 As IntPtr
        Dim pOther3 As IntPtr
        Dim pOther4 As IntPtr
        Dim pOther5 As IntPtr
    End Structure

    ''' <summary>
    ''' These are the DNS record type numbers, passed straight to DnsQuery as wType and compared
    ''' against each returned record's wType.
    ''' </summary>
    Public Enum eDNSTYPE As Integer
        DNS_A = &H1
        DNS_CNAME = &H5
        DNS_SOA = &H6
        DNS_PTR = 12
        DNS_MX = &HF
        DNS_TXT = &H10
        DNS_NS = &H2
        DNS_SRV = &H21
    End Enum

    ''' <summary>
    ''' UNKNOWN_OR_ERROR is the zero value, so it is also what an unassigned variable of this type
    ''' holds and what Check_Blacklist returns when no phrase matches.
    ''' </summary>
    Public Enum eEMAIL_ADDRESS_VERIFY
        UNKNOWN_OR_ERROR
        BAD_EMAIL
        GOOD_EMAIL
        GREYLISTED_EMAIL
        BAD_MX
        BLACKLIST
        TOOMANYCONCURRENT
        MALFORMED
        BADCONNECTION
        GOODCONNECTION
    End Enum

    ''' <summary>
    ''' VBByRefStr passes the name as a modifiable wide string. On success ppQueryResults receives
    ''' the head of a record list that must be released with DnsRecordListFree.
    ''' </summary>
    <DllImport("dnsapi.dll", EntryPoint:="DnsQuery_W", SetLastError:=True, CharSet:=CharSet.Unicode)> Private Shared Function DnsQuery(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef pszName As String, wType As Short, options As Integer, aipServers As Integer, ByRef ppQueryResults As IntPtr, pReserved As Integer) As Integer
    End Function

    <DllImport("dnsapi.dll", CharSet:=CharSet.Auto, SetLastError:=True)> Private Shared Sub DnsRecordListFree(pRecordList As IntPtr, FreeType As Integer)
    End Sub

    Private m_statuslist As New ArrayList
    ''' <summary>
    ''' Joins the collected status lines with CRLF; an empty list gives an empty string.
    ''' </summary>
    Public ReadOnly Property statuslist As String
        Get
            Return Join(m_statuslist.ToArray, vbCrLf)
        End Get
    End Property

    Private m_fromaddr As String
    Public Property FromAddr As String
        Set(value As String)
            m_fromaddr = value
        End Set
        Get
            Return m_fromaddr
        End Get
    End Property

    Private m_domainaddr As String
    Public Property DomainAddr As String
        Set(value As String)
            m_domainaddr = value
        End Set
        Get
            Return m_domainaddr
        End Get
    End Property

    ''' <summary>
    ''' The shape of each entry depends on the type: IPv4 text for A, names for SOA, CNAME and NS,
    ''' and "preference||IP" for MX. TXT and SRV records are matched but add nothing. A status from
    ''' the listed failure set yields the single entry "BAD_MX", and any other failure gives an
    ''' empty list.
    ''' </summary>
    Private Function DNSLookUp(Domain As String, dnstype As eDNSTYPE) As ArrayList
        Dim queryStatus As Integer
        Dim resultsPtr As IntPtr = IntPtr.Zero
        Dim recordPtr As IntPtr = IntPtr.Zero
        Dim thisDNS As DNS
        Dim pmxrecs As ArrayList
        Dim records As New ArrayList

        Try
            ' Options 0 asks for a standard query, and aipServers 0 uses the system's configured
            ' DNS servers.
            queryStatus = DnsQuery(Domain, CShort(dnstype), 0, 0, resultsPtr, 0) 'Does the initial query for the given record type.
            If queryStatus = 0 Then  'no error
                recordPtr = resultsPtr
                Do
                    thisDNS = CType(Marshal.PtrToStructure(recordPtr, GetType(DNS)), DNS)
                    If recordPtr.Equals(IntPtr.Zero) Then Exit Do

                    ' Records of other types in the answer, such as a CNAME ahead of the
                    ' addresses, are skipped.
                    If thisDNS.wType = dnstype Then
                        Select Case dnstype
                            Case eDNSTYPE.DNS_SOA
                                records.Add(Marshal.PtrToStringAuto(thisDNS.pAddress))
                            Case eDNSTYPE.DNS_MX
                                ' An MX record's data begins with the exchange host name. That
                                ' name is resolved with a nested A lookup, and an exchange with no
                                ' address is dropped.
                                pmxrecs = DNSLookUp(Marshal.PtrToStringAuto(thisDNS.pAddress), eDNSTYPE.DNS_A)
                                If pmxrecs.Count > 0 Then
                                    ' pOther0 holds the MX preference that follows the name
                                    ' pointer in the record data. Padding to three digits makes
                                    ' string order match numeric order: preference 5 gives "005||"
                                    ' and sorts before "010||" for preference 10. pmxrecs(0) is
                                    ' the lowest address after the nested lookup's own sort.
                                    records.Add(Right("00" & thisDNS.pOther0.ToInt32, 3) & "||" & pmxrecs(0).ToString)
                                End If
                            Case eDNSTYPE.DNS_A
                                ' For an A record, the first data slot holds the IPv4 address as a
                                ' 32-bit value in network byte order.
                                records.Add(MakeIP(CInt(thisDNS.pAddress.ToInt64)))
                            Case eDNSTYPE.DNS_CNAME
                                records.Add(Marshal.PtrToStringAuto(thisDNS.pAddress))
                            Case eDNSTYPE.DNS_NS
                                records.Add(Marshal.PtrToStringAuto(thisDNS.pAddress))
                            Case eDNSTYPE.DNS_TXT
                            Case eDNSTYPE.DNS_SRV
                        End Select
                    End If
                    recordPtr = thisDNS.pNext
                    Sleep(50)
                Loop
                ' For MX entries, sorting by the padded preference makes Check_Email try the most
                ' preferred host first. Other types come out in alphabetical order.
                records.Sort()
            Else
                Select Case queryStatus
                    ' These DnsQuery status codes are treated as the domain having no usable mail
                    ' servers.
                    Case 9001, 9003, 9501, 9556, 9559, 9560, 9561, 9566, 9567, 9601, 9701, 9706, 9707, 9714, 9722
                        records.Add("BAD_MX")
                End Select
            End If
        Finally
            ' This runs even when the walk throws. Each recursive lookup frees its own list; free type
            ' 1 frees every record of the list.
            DnsRecordListFree(resultsPtr, 1)
        End Try

        Return records
    End Function

    Private Function MakeIP(dwIP As Integer) As String
        Dim a As Integer()

        ReDim a(3)
        a(0) = Int(dwIP / &H1000000)
        dwIP = dwIP - a(0) * &H1000000
        a(1) = Int(dwIP / &H10000)
        dwIP = dwIP - a(1) * &H10000
        a(2) = Int(dwIP / &H100)
        dwIP = dwIP - a(2) * &H100
        a(3) = dwIP

        If (a(0) < 0) Then a(0) = 256 + a(0)

        Return a(3) & "." & a(2) & "." & a(1) & "." & a(0)

    End Function

    ''' <summary>
    ''' Returns MALFORMED if the pattern check rejects the address, and UNKNOWN_OR_ERROR if the
    ''' address does not split into exactly one local part and one domain. Otherwise it returns the
    ''' state reached with the MX hosts. With testconnection it skips the dialogue and reports
    ''' GOODCONNECTION or BADCONNECTION from the first host that connects.
    ''' </summary>
    Public Function Check_Email(email_address As String, Optional from_email_address As String = "unknown@unknown.com", Optional domain As String = "127.0.0.1", Optional testconnection As Boolean = False) As eEMAIL_ADDRESS_VERIFY
        Dim Winsock As Object = CreateObject("MSWinsock.Winsock")
        Dim item_split() As String, indx As Integer, mx_records As ArrayList
        Dim sState As eEMAIL_ADDRESS_VERIFY, strResponse As String, deadline As Date
        Dim triedhosts As String, arrvales() As String, regexpret As Integer, rexp As RegExp

        Check_Email = eEMAIL_ADDRESS_VERIFY.UNKNOWN_OR_ERROR
        strResponse = ""

        rexp = New RegExp
        triedhosts = "|"

        Try
            ' A return of -1 means no match. Any exception from the pattern check is swallowed, so
            ' the remaining steps still run.
            regexpret = rexp.RegMatch(0, email_address, regexemailverify, arrvales)
            If regexpret = -1 Then
                Check_Email = eEMAIL_ADDRESS_VERIFY.MALFORMED
                Exit Function
            End If
        Catch
        End Try

        ' Values set through the DomainAddr and FromAddr properties take precedence over the
        ' arguments, defaults included.
        If Len(m_domainaddr) > 0 Then domain = m_domainaddr
        If Len(m_fromaddr) > 0 Then from_email_address = m_fromaddr

        ' Only the split copy is trimmed and lowercased; RCPT TO later sends email_address exactly
        ' as given.
        item_split = Split(LCase$(Trim$(email_address)), "@")
        If Ubound(item_split) <> 1 Then
            Check_Email = sState
            Exit Function
        End If
        Check_Email = eEMAIL_ADDRESS_VERIFY.UNKNOWN_OR_ERROR
        If item_split(1) = "yahoo.com" Then
            ' Disregard yahoo accounts, as they accept everything, then send
            ' a NO UCE style message if it it wrong. Since SMTP does not
            ' have a return channel you won't get a bounce message back
            ' like you do with other MX servers.
            Check_Email = eEMAIL_ADDRESS_VERIFY.GOOD_EMAIL
            Exit Function
        End If

        mx_records = DNSLookUp(item_split(1), eDNSTYPE.DNS_MX)
        ' With no MX entries the result stays UNKNOWN_OR_ERROR, or becomes BADCONNECTION in
        ' connection-test mode.
        If mx_records.Count = 0 Then
            If testconnection Then
                Check_Email = eEMAIL_ADDRESS_VERIFY.BADCONNECTION 'Return bad_mx faster
            End If
            Exit Function
        End If
        If mx_records.Count = 1 Then
            ' The "BAD_MX" marker is checked regardless of testconnection, so test mode also
            ' returns BAD_MX.
            If mx_records(0).ToString = "BAD_MX" Then
                Check_Email = eEMAIL_ADDRESS_VERIFY.BAD_MX
                Exit Function
            End If
        End If

        ' An error raised anywhere in one host's dialogue is caught below. The Finally then sends
        ' QUIT and closes, and the loop moves to the next host, keeping whatever sState was last
        ' set.
        For indx = 0 To mx_records.Count - 1
            item_split = Split(mx_records(indx).ToString, "||")
            Try
                ' triedhosts is a "|"-delimited list of addresses already tried, so two MX names
                ' that resolve to the same IP are connected to only once.
                If InStr(1, triedhosts, "|" & item_split(1) & "|", vbTextCompare) = 0 Then
                    Winsock.closeConnection()
                    ' One 60-second deadline covers the connect and every reply from this host,
                    ' not each step separately.
                    deadline = Now.AddSeconds(60)
                    Winsock.Timeout = 1
                    Winsock.Connect(item_split(1), 25)
                    triedhosts = triedhosts & item_split(1) & "|"
                    ' In the MSWinsock control, state 7 is connected and 9 is error.
                    Do While Winsock.state <> 7
                        If Winsock.state = 9 Then
                            Err.Raise(1, , "Timeout Connecting to Server")
                        End If
                        If Now > deadline Then
                            Err.Raise(1, , "Timeout Connecting to Server")
                        End If
                        Sleep(50)
                    Loop

                    If testconnection Then
                        ' Any bytes received count as a working connection, even if no complete
                        ' reply line arrived before a disconnect or the deadline. Leaving through
                        ' Exit Function still runs the Finally, which sends QUIT.
                        Do While Not IsValidSMTPResponse(strResponse)
                            If Winsock.BytesReceived > 0 Then
                                strResponse &= Winsock.getData()
                            End If
                            If Winsock.state <> 7 Then Exit Do
                            If Now > deadline Then Exit Do
                        Loop
                        If Len(strResponse) = 0 Then
                            Check_Email = eEMAIL_ADDRESS_VERIFY.BADCONNECTION
                            Exit Function
                        End If
                        Check_Email = eEMAIL_ADDRESS_VERIFY.GOODCONNECTION
                        Exit Function
                    End If

                    strResponse = ""
                    Do While Not IsValidSMTPResponse(strResponse)
                        If Winsock.BytesReceived > 0 Then
                            strResponse &= Winsock.getData()
                        End If

                        'give socket timeout in case is server hangs
                        If (Winsock.state <> 7) Then Err.Raise(1, , "Server Disconnected.")
                        If Now > deadline Then Err.Raise(1, , "Server Timed Out1.")
                        Sleep(50)
                    Loop
                    ' The reply code is looked for in the first five characters. A refused
                    ' greeting sets sState from the reply text before raising, so a blacklist or
                    ' throttling message survives if no later host succeeds. A message with no
                    ' known phrase resets sState to UNKNOWN_OR_ERROR.
                    If InStr(1, Left(strResponse, 5), "220") = 0 Then
                        sState = Check_Blacklist(strResponse)
                        Err.Raise(220, , strResponse)
                    End If
                    ' EHLO is used only when the greeting mentions ESMTP, and an empty domain
                    ' falls back to 127.0.0.1.
                    If InStr(1, strResponse, "ESMTP", vbTextCompare) > 0 Then
                        Winsock.sendData("EHLO " & IIf(domain = "", "127.0.0.1", domain) & vbCrLf)
                    Else
                        Winsock.sendData("HELO " & IIf(domain = "", "127.0.0.1", domain) & vbCrLf)
                    End If
                    strResponse = ""
                    Do While Not IsValidSMTPResponse(strResponse)
                        If Winsock.BytesReceived > 0 Then
                            strResponse &= Winsock.getData()
                        End If
                        If (Winsock.state <> 7) Then Err.Raise(1, , "Server Disconnected.")
                        If Now > deadline Then Err.Raise(1, , "Server Timed Out2.")
                        Sleep(50)
                    Loop
                    If InStr(1, Left(strResponse, 5), "250") = 0 Then
                        sState = Check_Blacklist(strResponse)
                        Err.Raise(250, , strResponse)
                    End If

                    Winsock.sendData("MAIL FROM: <" & from_email_address & ">" & vbCrLf)
                    strResponse = ""
                    Do While Not IsValidSMTPResponse(strResponse)
                        If Winsock.BytesReceived > 0 Then
                            strResponse &= Winsock.getData()
                        End If
                        If (Winsock.state <> 7) Then Err.Raise(1, , "Server Disconnected.")
                        If Now > deadline Then Err.Raise(1, , "Server Timed Out3.")
                        Sleep(50)
                    Loop
                    If InStr(1, Left(strResponse, 5), "250") = 0 Then
                        sState = Check_Blacklist(strResponse)
                        Err.Raise(250, , strResponse)
                    End If

                    strResponse = ""
                    Winsock.sendData("RCPT TO: <" & email_address & ">" & vbCrLf)
                    Do While Not IsValidSMTPResponse(strResponse)
                        If Winsock.BytesReceived > 0 Then
                            strResponse &= Winsock.getData()
                        End If
                        If (Winsock.state <> 7) Then Err.Raise(1, , "Server Disconnected.")
                        If Now > deadline Then Err.Raise(1, , "Server Timed Out4.")
                        Sleep(50)
                    Loop

                    ' 250 accepts the recipient, and 450 or 451 is a temporary refusal reported as
                    ' greylisting. Any other reply, including 5xx rejections, counts as a bad
                    ' address. Exit For stops after the first host that answers RCPT TO.
                    If InStr(1, Left(strResponse, 5), "250") > 0 Then
                        sState = eEMAIL_ADDRESS_VERIFY.GOOD_EMAIL
                    Else
                        If InStr(1, Left(strResponse, 5), "451") > 0 Or InStr(1, Left(strResponse, 5), "450") > 0 Then
                            sState = eEMAIL_ADDRESS_VERIFY.GREYLISTED_EMAIL
                        Else
                            sState = eEMAIL_ADDRESS_VERIFY.BAD_EMAIL
                        End If
                    End If
                    Exit For
                End If
            Catch
            Finally
                Try
                    Winsock.sendData("QUIT" & vbCrLf)
                    Winsock.closeConnection()
                Catch
                End Try
            End Try

        Next
        ' If every host failed, this is the last state Check_Blacklist set, or UNKNOWN_OR_ERROR if
        ' it never ran.
        Check_Email = sState
    End Function

    ''' <summary>
    ''' Returns True once any line starts with three digits and a space, which marks the last line
    ''' of a multiline reply, since continuation lines put a hyphen after the code. Example:
    ''' "250-SIZE" followed by "250 OK" is complete only once the second line arrives. Input of
    ''' three characters or fewer returns False.
    ''' </summary>
    Private Function IsValidSMTPResponse(response As String) As Boolean
        Dim arrstr() As String, indx As Integer

        If Len(response) <= 3 Then Exit Function
        arrstr = Split(response, vbCrLf)

        For indx = LBound(arrstr) To Ubound(arrstr)
            If IsNumeric(Left$(arrstr(indx), 3)) Then
                ' Per RFC821 we should always have a 3 digit error code followed
                ' by a space and the error description
                If Len(arrstr(indx)) > 3 Then
                    If Mid(arrstr(indx), 4, 1) = " " Then
                        Return True
                    End If
                End If
            End If
        Next
    End Function

    'Example returns string
    '220 IMail 6.22 ESMTP Server Ready
    '501 <address>... Addressee unknown
    'QUIT<cr><lf>
    '221 IMail 6.22 closing connection
    Public Function Check_Blacklist(strdata As String) As eEMAIL_ADDRESS_VERIFY
        ' Phrases are matched as substrings, ignoring case, and the first match wins, so
        ' throttling text is tested before the blacklist terms.
        If InStr(1, strdata, "too many", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.TOOMANYCONCURRENT 'used to try again later.
        ElseIf InStr(1, strdata, "too frequent connects", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.TOOMANYCONCURRENT 'used to try again later.
        ElseIf InStr(1, strdata, "spamhaus", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        ElseIf InStr(1, strdata, "dnsbl", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        ElseIf InStr(1, strdata, "dns-bl", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        ElseIf InStr(1, strdata, "black", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        ElseIf InStr(1, strdata, "block", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        ElseIf InStr(1, strdata, "rejected", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        ElseIf InStr(1, strdata, "rbl", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        ElseIf InStr(1, strdata, "refused due to abuse", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        ElseIf InStr(1, strdata, "spamcop", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        ElseIf InStr(1, strdata, "sorbs", vbTextCompare) > 0 Then
            Check_Blacklist = eEMAIL_ADDRESS_VERIFY.BLACKLIST
        End If

    End Function

    ''' <summary>
    ''' The empty sender and domain arguments defer to FromAddr and DomainAddr if those are set. The
    ''' result reflects only whether the first MX host that accepts a connection sends anything.
    ''' </summary>
    Public Function CheckSMTPconnection(emailaddress As String) As eEMAIL_ADDRESS_VERIFY
        Return Check_Email(emailaddress, "", "", True)
    End Function
End Class
