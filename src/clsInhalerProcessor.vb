Imports System.ComponentModel
Imports Inhaler3.Ns_Common

''' <summary>
''' Carries one record of candidate fields: a rule id, name parts, address, phone, email, user name
''' and title, plus ten CustomName and ten Custom string slots; the class holds a single instance in
''' rulefields.
''' </summary>
Friend Class clsInhalerProcessor
    Private Class clsPCRrecord
        Public RuleId As Integer
        Public Name As String
        Public FirstName As String
        Public MiddleName As String
        Public LastName As String
        Public Address As String
        Public City As String
        Public State As String
        Public ZipCode As String
        Public Home As String
        Public Business As String
        Public Cell As String
        Public Email As String
        Public UserName As String
        Public Title As String
        Public CustomName1 As String
        Public CustomName2 As String
        Public CustomName3 As String
        Public CustomName4 As String
        Public CustomName5 As String
        Public CustomName6 As String
        Public CustomName7 As String
        Public CustomName8 As String
        Public CustomName9 As String
        Public CustomName10 As String
        Public Custom1 As String
        Public Custom2 As String
        Public Custom3 As String
        Public Custom4 As String
        Public Custom5 As String
        Public Custom6 As String
        Public Custom7 As String
        Public Custom8 As String
        Public Custom9 As String
        Public Custom10 As String
    End Class

    ''' <summary>
    ''' Numeric outcome codes: -1 error, 0 unknown, then 1 good, 2 duplicate and 3 bad;
    ''' Document_Handler reports through modInhalerRun.INHALE_RESULTS, a separate enum whose members
    ''' have the same names.
    ''' </summary>
    Public Enum INHALE_RESULTS
        Inhaled_ERROR = -1
        Inhaled_UNKNOWN = 0
        Inhaled_GOOD = 1
        Inhaled_DUPL = 2
        Inhaled_BAD = 3
    End Enum

    ''' <summary>
    ''' Must be set before Document_Handler runs, because Prepare_Export_Xml reads the database id,
    ''' password, user, web token, assigned user, inhale type and rollup from it, and the same
    ''' object is handed to PostXMLData.
    ''' </summary>
    Public inhalerinfo As modInhalerRun.clsInhalerInfoStructure

    ''' <summary>
    ''' Sent as the Covername element of each export payload; Document_Handler clears it after a
    ''' document's server reply has been handled.
    ''' </summary>
    Private m_coverlettername As String
    Public Property CoverLetterName As String
        Get
            Return m_coverlettername
        End Get
        Set(ByVal name As String)
            m_coverlettername = name
        End Set
    End Property

    ''' <summary>
    ''' Sent as the Coverletter element of each payload and cleared alongside CoverLetterName, only
    ''' once a document has reached the post step.
    ''' </summary>
    Private m_coverlettercontents As String
    Public Property CoverLetterContents As String
        Get
            Return m_coverlettercontents
        End Get
        Set(ByVal contents As String)
            m_coverlettercontents = contents
        End Set
    End Property

    Private rulefields As clsPCRrecord = New clsPCRrecord

    ''' <summary>
    ''' Two passes over the same collection: every resume attachment goes through Document_Handler
    ''' with the shared result object, and only when the first pass found none is each email-body
    ''' attachment processed instead.
    ''' </summary>
    Public Sub ProcessAttachments(ByVal attachmentlist As clsInhalerAttachments.AttachmentCollection, ByRef inhresult As modInhalerRun.clsInhaleResult)
        Try
            Dim goodfile As Boolean = True
            Dim noresume As Boolean = True
            For Each attachinfo As clsInhalerAttachments.Attachment In attachmentlist
                If attachinfo.attachtype = clsInhalerAttachments.enumAttachmentType.ResumeAttachment Then
                    Document_Handler(attachmentlist, attachinfo, inhresult)
                    noresume = False
                End If
            Next
            ' An email body is imported only when the message carried no resume attachment, so a
            ' mail with one resume produces one import rather than two.
            If noresume Then
                For Each attachinfo As clsInhalerAttachments.Attachment In attachmentlist
                    If attachinfo.attachtype = clsInhalerAttachments.enumAttachmentType.EmailBody Then
                        Document_Handler(attachmentlist, attachinfo, inhresult)
                    End If
                Next
            End If
        Catch
            ' Exceptions not caught inside Document_Handler end the loop here and are only logged;
            ' inhresult is not updated on this path.
            statusUpdater.UpdateActivityLog("ERROR: Sub ProcessAttachments " & Err.Description)
        End Try
    End Sub


    ''' <summary>
    ''' Handles one attachment end to end: converts it to text, strips ignore-list words, validates
    ''' the size, picks an assigned user, builds the export XML, posts it, and maps the server's
    ''' reply onto inhresult.
    ''' </summary>
    Public Sub Document_Handler(ByVal attachmentlist As clsInhalerAttachments.AttachmentCollection, ByVal att As clsInhalerAttachments.Attachment, ByRef inhresult As modInhalerRun.clsInhaleResult)
        Dim codeblob As New codebloc
        Dim convert As New clsPCRTXT32(inhalerapppath, inhaleruserpath)
        ' arecNum, rettvalstr and returnxml are declared but never read; returnxml is only cleared
        ' in Finally.
        Dim arecNum As String = "-1"
        Dim returnxml As clsPCRrecord
        Dim rettvalstr As String
        Dim attachmentxml As String = ""

        Try
            If att.donotimport Then 'lets not waste our time
                inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_GOOD)
                Exit Sub
            End If

            ' The message-level body, subject and folder are copied onto the attachment because
            ' Scan_For_User_Rule and Prepare_Export_Xml read them from att, not from the
            ' collection.
            att.mailbody = attachmentlist.mailbody
            att.mailsubject = attachmentlist.mailsubject
            att.foldername = attachmentlist.foldername


            ' A failed conversion is logged but does not stop the import; att.filetext keeps
            ' whatever it held before, and Check4ValidResume then decides whether that text is
            ' usable.
            Try
                codeblob = convert.ConvertDocument(att.filename, att.filecontents, 4000000)
                att.filetext = Process_Ignore_List(codeblob.Item("resumetext"))
            Catch
                statusUpdater.UpdateActivityLog("ERROR: Sub Document_Handler Could not convert document: " + att.filename)
            End Try
            statusUpdater.UpdateResumePreview(att.filetext)
            statusUpdater.UpdateStatus("Currently Importing [" & statusUpdater.InhaleCount & "]: " & att.filename)

            ' The same skip test as at the top, repeated after conversion and before validation,
            ' with the same result: the attachment is recorded as good without being posted.
            If att.donotimport Then 'lets not waste our time
                inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_GOOD)
                Exit Sub
            End If


            'Check for downloaded files that are not resumes
            If Not Check4ValidResume(att.filetext, att.filename) Then
                inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_BAD)
                Exit Sub
            End If
            Dim assigneduser As String
            ' An empty return means no filter matched, and Prepare_Export_Xml then falls back to
            ' inhalerinfo.AssignedUser for WrittenBy.
            assigneduser = Scan_For_User_Rule(att) 'put the user name in the xml file

            ' Only resume and email-body attachments get a payload; any other type leaves
            ' attachmentxml empty, so nothing is posted below.
            Select Case att.attachtype
                Case clsInhalerAttachments.enumAttachmentType.ResumeAttachment, clsInhalerAttachments.enumAttachmentType.EmailBody
                    attachmentxml = Prepare_Export_Xml(att, assigneduser)
            End Select


            ' The reply is parsed for CODE and DUPLICATE; Val reads only leading digits, so "200"
            ' gives 200, while a non-numeric or empty code gives 0 and takes the Case 0 branch.
            Dim tvalstr As String = If(Len(attachmentxml) > 0, PostXMLData(attachmentxml, inhalerinfo), "")
            Dim tval As Integer = Val(ParseXML("CODE", tvalstr))
            Dim isdupl As Boolean
            If ParseXML("DUPLICATE", tvalstr) = "YES" Then
                isdupl = True
            Else
                isdupl = False
            End If
            ' Code 200 means imported, and is a duplicate when DUPLICATE is "YES"; 50 means no
            ' database; 0 means an error described in Itemstatus; anything else counts as bad.
            ' InhaleCount rises only for 200 and the Else branch, not for 50 or 0.
            Select Case tval
                Case 200                'good resume
                    If isdupl Then
                        inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_DUPL)
                    Else
                        inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_GOOD)
                    End If
                    statusUpdater.InhaleCount += 1
                Case 50                'database is not available
                    inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_ERROR)
                    statusUpdater.UpdateActivityLog("ERROR: Could Not Connect to Database Server")
                ' The description is nested: the Itemstatus block is extracted first, then
                ' Description is parsed out of that inner text.
                Case 0 'xml parse error but got a return sent an error...
                    Dim itemstatus As String = ParseXML("Itemstatus", tvalstr)
                    statusUpdater.UpdateActivityLog("ERROR: " + ParseXML("Description", itemstatus))
                    inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_ERROR)

                Case Else
                    inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_BAD)
                    statusUpdater.InhaleCount += 1
            End Select


            ' The cover letter is cleared here so it is not sent again with the next document; the
            ' early exits above skip this reset.
            CoverLetterName = ""
            CoverLetterContents = ""
            Check_For_Demo_Mode()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Sub Document_Handler " & Err.Description)
            inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_ERROR)
        Finally
            codeblob = Nothing
            convert = Nothing
            returnxml = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the CREATE request as text: a Sender block with the credentials and writer,
    ''' processing options, then a Payload whose whole JobPositionSeeker document sits inside a
    ''' single CDATA section.
    ''' </summary>
    Private Function Prepare_Export_Xml(ByVal att As clsInhalerAttachments.Attachment, ByVal assigneduser As String) As String
        Dim codeblob As New codebloc
        Dim recnum As String = ""

        ' The job id comes from the folder name when the rule value is 1 and from the mail subject
        ' when it is 2; any other value leaves recnum empty, so Identification, PositionTitle and
        ' PositionId carry no id.
        Select Case rulesblFName2PosID
            Case 1
                recnum = JobIdFromFolderName(att.foldername)
            Case 2
                recnum = JobIdFromFolderName(att.mailsubject)
        End Select

        Try
            codeblob.Send("<Root>", vbCrLf)
            codeblob.Send("<Sender>", vbCrLf)
            codeblob.Send("<Id>" & inhalerinfo.DatabaseId & "</Id>", vbCrLf)
            codeblob.Send("<Credential type=""clear"">" & inhalerinfo.DatabasePassword & "</Credential>", vbCrLf)
            codeblob.Send("<Username>" & inhalerinfo.DatabaseUser & "</Username>", vbCrLf)
            codeblob.Send("<webtoken>" & inhalerinfo.WebToken & "</webtoken>", vbCrLf)
            ' WrittenBy keeps at most ten characters: a rule identification of "ABCDEFGHIJKL" is
            ' sent as "ABCDEFGHIJ".
            If Len(assigneduser) > 0 Then
                codeblob.Send("<WrittenBy>" & Left(assigneduser, 10) & "</WrittenBy>", vbCrLf)
            Else
                codeblob.Send("<WrittenBy>" & Left(inhalerinfo.AssignedUser, 10) & "</WrittenBy>", vbCrLf)
            End If
            codeblob.Send("</Sender>", vbCrLf)
            codeblob.Send("<Action>CREATE</Action>", vbCrLf)
            codeblob.Send("<parselocation>SERVER</parselocation>", vbCrLf)

            ' intlmode is written only for the FILE and EMAIL inhale types; any other type omits
            ' the element entirely.
            Select Case inhalerinfo.CurrentInhaleType
                Case "FILE"
                    codeblob.Send("<intlmode>" & inhalerinfo.IntlModeFile & "</intlmode>", vbCrLf)
                Case "EMAIL"
                    codeblob.Send("<intlmode>" & inhalerinfo.IntlmodeEmail & "</intlmode>", vbCrLf)
            End Select

            codeblob.Send("<Payload>", vbCrLf)
            codeblob.Send("<![CDATA[", vbCrLf)
            codeblob.Send("<JobPositionSeeker>", vbCrLf)
            codeblob.Send("<Supplier>", vbCrLf)
            codeblob.Send("<SupplierId>PCRecruiter</SupplierId>", vbCrLf)
            codeblob.Send("<SupplierName>PCRecruiter</SupplierName>", vbCrLf)
            codeblob.Send("</Supplier>", vbCrLf)
            ' If att.datesent cannot be converted to a date, the exception is caught below and the
            ' function returns "", so Document_Handler posts nothing for this attachment.
            codeblob.Send("<DOCDATE>" & FormatDateTime(Convert.ToDateTime(att.datesent)) & "</DOCDATE>", vbCrLf)
            codeblob.Send("<INDEXKW>1</INDEXKW>", vbCrLf)
            ' Boolean rules are written as "1" or "0", while the duplicate-check rule is written
            ' exactly as it is stored.
            codeblob.Send("<OVERWRITE>" & IIf(rulesoverwriteempty, "1", "0") & "</OVERWRITE>", vbCrLf)
            codeblob.Send("<USEDOCDATE>" & IIf(rulesblUseDocDate, "1", "0") & "</USEDOCDATE>", vbCrLf)
            codeblob.Send("<DUPCHECK>" & rulesblDupCheck & "</DUPCHECK>", vbCrLf)
            ' Contact elements are sent empty; with parselocation SERVER, the resume text below is
            ' the only source of personal data.
            codeblob.Send("<PersonalData>", vbCrLf)
            codeblob.Send("<PersonName>", vbCrLf)
            codeblob.Send("<GivenName></GivenName>", vbCrLf)
            codeblob.Send("<MiddleName></MiddleName>", vbCrLf)
            codeblob.Send("<FamilyName></FamilyName>", vbCrLf)
            codeblob.Send("<Identification>" & recnum & " </Identification>", vbCrLf)
            codeblob.Send("<JobTitle></JobTitle>", vbCrLf)
            codeblob.Send("<Source></Source>", vbCrLf)
            codeblob.Send("<Company></Company>", vbCrLf)
            codeblob.Send("</PersonName>", vbCrLf)
            codeblob.Send("<PositionTitle>" & recnum & "</PositionTitle>", vbCrLf)
            codeblob.Send("<PositionId>" & recnum & "</PositionId>", vbCrLf)
            codeblob.Send("<PostalAddress>", vbCrLf)
            codeblob.Send("<DeliveryAddress>", vbCrLf)
            codeblob.Send("<AddressLine></AddressLine>", vbCrLf)
            codeblob.Send("</DeliveryAddress>", vbCrLf)
            codeblob.Send("<Municipality></Municipality>", vbCrLf)
            codeblob.Send("<Region></Region>", vbCrLf)
            codeblob.Send("<CountryCode></CountryCode>", vbCrLf)
            codeblob.Send("<PostalCode></PostalCode>", vbCrLf)
            codeblob.Send("</PostalAddress>", vbCrLf)
            codeblob.Send("<VoiceNumber>", vbCrLf)
            codeblob.Send("<TelNumber></TelNumber>", vbCrLf)
            codeblob.Send("<HomeNumber></HomeNumber>", vbCrLf)
            codeblob.Send("<CellNumber></CellNumber>", vbCrLf)
            codeblob.Send("<FaxNumber></FaxNumber>", vbCrLf)
            codeblob.Send("</VoiceNumber>", vbCrLf)
            codeblob.Send("<E-mail></E-mail>", vbCrLf)
            codeblob.Send("</PersonalData>", vbCrLf)
            codeblob.Send("<CustomFields>", vbCrLf)
            codeblob.Send("</CustomFields>", vbCrLf)
            codeblob.Send("<Resume>", vbCrLf)
            codeblob.Send("<TextOrNonXMLResume>", vbCrLf)
            ' The payload is one CDATA section, so a "]]>" in the text is split across two sections.
            codeblob.Send("<TextResume>" & Replace(UTF16ToUTF8(att.filetext, CP_UTF8), "]]>", "]]]]><![CDATA[>") & "</TextResume>", vbCrLf)
            ' Worked example: a cover letter containing "a]]>b" is written as "a]]]]><![CDATA[>b",
            ' which ends the section after "]]" and reopens it before ">", so the reader still
            ' sees "a]]>b".
            codeblob.Send("<Covername>" & Replace(CoverLetterName, "]]>", "]]]]><![CDATA[>") & "</Covername>", vbCrLf)
            codeblob.Send("<Coverletter>" & Replace(CoverLetterContents, "]]>", "]]]]><![CDATA[>") & "</Coverletter>", vbCrLf)
            codeblob.Send("<RealFileName>" & Replace(att.filename, "]]>", "]]]]><![CDATA[>") & "</RealFileName>", vbCrLf)

            ' The original file is sent as well, compressed and Base64-encoded; text is turned
            ' into UTF-8 bytes for extensions that map to fileUTF, and passed straight through
            ' StringToBytes for every other extension.
            If (FileEncodingByExt(att.filename) = enumEncodingTyp.fileUTF) Then
                codeblob.Send("<ResumeRaw>" & EncodeBase64(CompressString(UTF16ToUTF8_B(att.filecontents, CP_UTF8), False, 15)) & "</ResumeRaw>", vbCrLf)
            Else
                codeblob.Send("<ResumeRaw>" & EncodeBase64(CompressString(StringToBytes(att.filecontents), False, 15)) & "</ResumeRaw>", vbCrLf)
            End If
            codeblob.Send("</TextOrNonXMLResume>", vbCrLf)
            codeblob.Send("</Resume>", vbCrLf)

            ' The mail body is included only when the store-body rule is on; otherwise an empty
            ' Body element keeps the structure unchanged.
            If rulesblstoremailbody Then
                codeblob.Send("<Body>" & Replace(UTF16ToUTF8(att.mailbody, CP_UTF8), "]]>", "]]]]><![CDATA[>") & "</Body>", vbCrLf)
            Else
                codeblob.Send("<Body></Body>", vbCrLf)
            End If
            If Len(inhalerinfo.Rollup) > 0 Then
                codeblob.Send("<rolluplist>" & Stripdesc(inhalerinfo.Rollup) & "</rolluplist>", vbCrLf)
            End If
            codeblob.Send("</JobPositionSeeker>", vbCrLf)
            ' This closing marker ends the single CDATA section opened after Payload; escaping
            ' every embedded "]]>" above keeps this the only place where the section ends.
            codeblob.Send("]]>", vbCrLf) '  end out of band cda
            codeblob.Send("</Payload>", vbCrLf)
            codeblob.Send("</Root>", vbCrLf)
            ' codeblob.HTMLsource returns everything sent so far; any exception while building
            ' yields "" instead of a partial document.
            Prepare_Export_Xml = codeblob.HTMLsource
        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Function Prepare_Export_Xml " & ex.Message)
            Prepare_Export_Xml = ""
        Finally
            codeblob = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Accepts the text only when its length lies between the minimum and maximum rules inclusive;
    ''' Len counts characters, so a 3,000-character text passes the default bounds.
    ''' </summary>
    Private Function Check4ValidResume(ByRef resume_buf As String, ByVal filename As String) As Boolean
        Dim vdesc As String
        Dim verr As Integer
        Dim validdoc As String = ""

        ' An unset limit of 0 is replaced with the default and written back to the shared rule, so
        ' every later call sees 4000000 and 1000.
        If rulesMaxResumeSize = 0 Then
            rulesMaxResumeSize = 4000000
        End If

        If rulesMinResumeSize = 0 Then
            rulesMinResumeSize = 1000
        End If

        Try
            If Len(resume_buf) > Val(rulesMaxResumeSize) Then
                validdoc &= vbCrLf & "Notice: Resume Size Too Large. (" & filename & ") " & Len(resume_buf) & " bytes."
                statusUpdater.UpdateActivityLog("Notice: Resume Size Too Large. (" & filename & ") " & Len(resume_buf) & " bytes.")
                Check4ValidResume = False
                Exit Function
            End If

            ' Example: with the default minimum of 1000, an 800-character conversion, or an empty
            ' one after a failed conversion, is logged as too small and rejected.
            If Len(resume_buf) < Val(rulesMinResumeSize) Then
                validdoc &= vbCrLf & "Notice: Resume Size Too Small. (" & filename & ") " & Len(resume_buf) & " bytes."
                statusUpdater.UpdateActivityLog("Notice: Resume Size Too Small. (" & filename & ") " & Len(resume_buf) & " bytes.")
                Check4ValidResume = False
                Exit Function
            End If

            Check4ValidResume = True
        Catch
            vdesc = Err.Description
            verr = Err.Number
            statusUpdater.UpdateActivityLog("ERROR: Check4ValidResume; Error#: " & verr & "; Desc: " & vdesc)
            Check4ValidResume = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the Identification of the first matching import filter, or "" when no filter matches
    ''' or an error occurs.
    ''' </summary>
    Public Function Scan_For_User_Rule(ByVal att As clsInhalerAttachments.Attachment) As String
        Try
            Dim id As Integer = -1
            Dim assignedinitials As String = ""

            ' The resume text is tried alone first; only when it is empty or yields no match (-1)
            ' is the search widened to body, subject and text together, so a match in the resume
            ' wins over one in the mail.
            If Len(att.filetext) > 0 Then
                id = Match_Filter(att.filetext)
            End If
            If id = -1 Then
                id = Match_Filter(att.mailbody & vbCrLf & att.mailsubject & vbCrLf & att.filetext)
            End If
            ' Any index of 0 or above is taken as a position in importFilters.
            If id > -1 Then
                assignedinitials = importFilters(id).Identification
            Else
                assignedinitials = ""
            End If
            If Len(assignedinitials) > 0 Then
                Scan_For_User_Rule = assignedinitials
            Else
                Scan_For_User_Rule = ""
            End If
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Function Scan_For_User_Rule " & Err.Description)
            Scan_For_User_Rule = ""
        End Try
    End Function
    'check state
    'convert full state name to abbrev
    Public Function Check_State(ByRef StateName As String) As String
        Try
            Dim state As String
            state = StateName
            Select Case UCase(StateName)
                Case "ALABAMA"
                    state = "AL"
                Case "ALASKA"
                    state = "AK"
                Case "ARIZONA"
                    state = "AZ"
                Case "ARKANSAS"
                    state = "AR"
                Case "CALIFORNIA"
                    state = "CA"
                Case "COLORADO"
                    state = "CO"
                Case "CONNECTICUT"
                    state = "CT"
                Case "DELAWARE"
                    state = "DE"
                Case "FLORIDA"
                    state = "FL"
                Case "GEORGIA"
                    state = "GA"
                Case "HAWAII"
                    state = "HI"
                Case "IDAHO"
                    state = "ID"
                Case "ILLINOIS"
                    state = "IL"
                Case "INDIANA"
                    state = "IN"
                Case "IOWA"
                    state = "IA"
                Case "KANSAS"
                    state = "KS"
                Case "KENTUCKY"
                    state = "KY"
                Case "LOUISIANA"
                    state = "LA"
                Case "MAINE"
                    state = "ME"
                Case "MARYLAND"
                    state = "MD"
                Case "MASSACHUSETTS"
                    state = "MA"
                Case "MICHIGAN"
                    state = "MI"
                Case "MINNESOTA"
                    state = "MN"
                Case "MISSISSIPPI"
                    state = "MS"
                Case "MISSOURI"
                    state = "MO"
                Case "MONTANA"
                    state = "MT"
                Case "NEBRASKA"
                    state = "NE"
                Case "NEVADA"
                    state = "NV"
                Case "NEW HAMPSHIRE"
                    state = "NH"
                Case "NEW JERSEY"
                    state = "NJ"
                Case "NEW MEXICO"
                    state = "NM"
                Case "NEW YORK"
                    state = "NY"
                Case "NORTH CAROLINA"
                    state = "NC"
                Case "NORTH DAKOTA"
                    state = "ND"
                Case "OHIO"
                    state = "OH"
                Case "OKLAHOMA"
                    state = "OK"
                Case "OREGON"
                    state = "OR"
                Case "PENNSYLVANIA"
                    state = "PA"
                Case "RHODE ISLAND"
                    state = "RI"
                Case "SOUTH CAROLINA"
                    state = "SC"
                Case "SOUTH DAKOTA"
                    state = "SD"
                Case "TENNESEE", "TENNESSEE"
                    state = "TN"
                Case "TEXAS"
                    state = "TX"
                Case "UTAH"
                    state = "UT"
                Case "VERMONT"
                    state = "VT"
                Case "VIRGINIA"
                    state = "VA"
                Case "WASHINGTON"
                    state = "WA"
                Case "WEST VIRGINIA"
                    state = "WV"
                Case "WISCONSIN"
                    state = "WI"
                Case "WYOMING"
                    state = "WY"
                Case "ALBERTA"
                    state = "AB"
                Case "BRITISH COLUMBIA"
                    state = "BC"
                Case "MANITOBA"
                    state = "MB"
                Case "NEW BRUNSWICK"
                    state = "NB"
                Case "NEWFOUNDLAND"
                    state = "NF"
                Case "NOVA SCOTIA"
                    state = "NS"
                Case "NORTHWEST TERRITORY"
                    state = "NT"
                Case "ONTARIO"
                    state = "ON"
                Case "PRINCE EDWARD"
                    state = "PE"
                Case "QUEBEC"
                    state = "QC"
                Case "SASKATIAWAN", "SASKATCHEWAN"
                    state = "SK"
                Case "YUKON"
                    state = "YT"
                Case "DISTRICT OF COLUMBIA"
                    state = "DC"
                ' Both "DISTRICT OF COLUMBIA" and "WASHINGTON DC" give DC, while plain
                ' "WASHINGTON" above gives WA.
                Case "WASHINGTON DC"
                    state = "DC"
                Case "AMERICAN SAMOA"
                    state = "AS"
                Case "FEDERATED STATES OF MICRONESIA"
                    state = "FM"
                Case "GUAM"
                    state = "GU"
                Case "MARSHALL ISLANDS"
                    state = "MH"
                Case "NORTHERN MARIANA ISLANDS"
                    state = "MP"
                Case "PALAU"
                    state = "PW"
                Case "PUERTO RICO"
                    state = "PR"
                Case "VIRGIN ISLANDS"
                    state = "VI"
                Case Else
                    ' state already holds the input, so any unmatched value comes back unchanged:
                    ' "tx" stays "tx", and "Texas " with a trailing space is not found and is
                    ' returned as is.
                    If Len(StateName) = 2 Then state = StateName
            End Select
            Return state
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Function Check_State " & Err.Description)
            ' Errors are logged and yield an empty string instead of the input.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Removes every semicolon-separated ignore-list entry from the text, ignoring case, and puts a
    ''' single space in place of each occurrence.
    ''' </summary>
    Private Function Process_Ignore_List(ByVal resumetext As String) As String
        Dim igitem() As String
        Dim igptr As Integer
        If Len(rulesignoreList) > 0 Then
            ' Example: with the list "Confidential;Page", the text "Page 1 CONFIDENTIAL" becomes "
            ' 1  "; a trailing ";" adds an empty entry, which Replace leaves as a no-op.
            igitem = Split(rulesignoreList, ";")
            For igptr = LBound(igitem) To Ubound(igitem)
                resumetext = Replace(resumetext, igitem(igptr), " ", 1, -1, CompareMethod.Text)
                ' Loop_Throttle is called once per ignore-list entry, so a long list makes that
                ' many calls for each document.
                Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOW, False)
            Next igptr
        End If
        Process_Ignore_List = resumetext
    End Function

End Class
