' Imports email messages from a remote service, one message per round trip. Execute claims the
' shared status and builds the folder list once. It then keeps asking the service for the next
' message. Each email in a message is parsed into an attachment collection and passed to the
' shared processor. One result object, shared by all emails of the message, decides which server
' subfolder the message is moved to. Folders described as Imported, Dupl or Bad are left out of
' the list.
Imports System.Xml

''' <summary>
''' Drains the configured mail folders one message per request. It stops when the service reports no
''' messages, the request fails or the service hands back the message just left in place.
''' </summary>
Class clsImporterPCRMAIL
    Implements intpcrinterfaces.PCRImport

    ''' <summary>
    ''' Holds the folder tree from the last folder request; each LoadXml replaces its content.
    ''' </summary>
    Dim folderDOM As New XmlDocument
    ''' <summary>
    ''' One processor serves every email of the run, so cover letter fields set on it stay until a
    ''' later email overwrites them.
    ''' </summary>
    Dim oprocessor As New clsInhalerProcessor
    Public inhalerinfo As modInhalerRun.clsInhalerInfoStructure

    Public Function Execute(ByVal localinhalerinfo As modInhalerRun.clsInhalerInfoStructure) As Boolean Implements intpcrinterfaces.PCRImport.Execute


        ' While another importer holds the status, Execute returns False and leaves the status as
        ' it is.
        If statusUpdater.CurrentStatus <> modInhalerRun.clsStatusUpdater.InhstatusEnum.idle Then
            Exit Function
        End If

        ' With no email folder configured, Execute returns False without claiming the status.
        If Len(localinhalerinfo.InhaleFolderEmail) = 0 Then Exit Function

        statusUpdater.CurrentStatus = modInhalerRun.clsStatusUpdater.InhstatusEnum.importingPCRMAIL

        localinhalerinfo.CurrentInhaleType = "EMAIL"
        ' This must be set before GetFolderCollection, which reads RecurseModeEmail from it;
        ' MovePCRMail2SubFolder also takes its credentials from it.
        inhalerinfo = localinhalerinfo
        oprocessor.inhalerinfo = localinhalerinfo

        Dim folderlist() As String = GetFolderCollection(localinhalerinfo.InhaleFolderEmail)
        Dim lastmessageid As String = ""

        Do
            'GET PCRMAIL ITEM
            Dim resultstring As String = RetrievePCRmailItem(folderlist)
            ' Val gives 0 for an empty or non-numeric count, so such a reply also ends the loop.
            If Val(ParseXML("EMAILCOUNT", resultstring, Nothing, "")) = 0 Then
                Exit Do
            Else
                Dim messageid As String = ParseXML("MESSAGEID", resultstring, Nothing, "")
                ' A message left in place (Inhaled_ERROR) comes back next; it waits for the next run.
                If messageid = lastmessageid Then Exit Do
                lastmessageid = messageid
                Process_PCRmail_Item(resultstring, messageid)
            End If
            Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOW, False)
        Loop

        ' The summary is written to the activity log only when the status updater has counted at
        ' least one item.
        If statusUpdater.InhaleCount > 0 Then
            statusUpdater.UpdateActivityLog("Resume Group Processed. [" & statusUpdater.InhaleCount & "] Items Total")
        End If

        ' Returns the status to idle, so the next Execute passes the check at the top.
        statusUpdater.ResetStatus()
        Return True

    End Function


    Public Sub Close() Implements intpcrinterfaces.PCRImport.Close

    End Sub

    ''' <summary>
    ''' Returns the folder names to search, built from the server's folder tree when recursion is
    ''' on.
    ''' </summary>
    Function GetFolderCollection(src As String) As String()

        'return collection contents in xml
        Dim treefolder As codebloc = New codebloc        'treefolder is used to return a collection of the dropdown contents for xml/sql source

        Try
            Dim folder As String = ParsePCRmailFolder(src)
            ' In non-recursive mode the parsed folder is returned alone, with no server request
            ' and no restricted-name check.
            If inhalerinfo.RecurseModeEmail = False Then
                Dim singlefolder(0) As String
                singlefolder(0) = folder
                Return singlefolder
            End If
            Dim surl As String = configurl & "/pcrbin/inhale2.exe"
            Dim XML2Send As String = "<ACTION>GETPCRMAILFOLDERSV3</ACTION>" & vbCrLf & "<Sender>" & vbCrLf & "<Id>" & configdatabaseid & "</Id>" & vbCrLf & "<Credential type=""clear"">" & configpassword & "</Credential>" & vbCrLf & "<Username>" & configlogin & "</Username><webtoken>" & configwebtoken & "</webtoken>" & vbCrLf & "</Sender>" & vbCrLf
            Dim xmlreply As String = PostXMLData(XML2Send, surl, 60)
            Dim folderstring As String = ParseXML("folders", xmlreply, Nothing, "")
            ' The fragment is wrapped in a root element so that several top-level elements load as
            ' one document.
            folderDOM.LoadXml("<root>" & folderstring & "</root>")

            ' The folder is matched against the intcode attribute in lower case, e.g. a folder
            ' "Inbox" is looked up as intcode='inbox'.
            Dim node As XmlNode = folderDOM.SelectSingleNode("//code[@intcode='" & Fixquote(LCase(folder)) & "']")


            ' When no node matches, nothing is added, so the returned keys hold no folder.
            If node IsNot Nothing Then
                Dim nodename As String = Trim(node.SelectSingleNode("@description").InnerText)
                If CheckForRestrictedPCRFolder(nodename) Then
                    statusUpdater.UpdateActivityLog("NOTICE: Inhaler will not import from folders named Imported, Dupl, or Bad. [" & nodename & "]")
                Else
                    ' This inner catch keeps the folders already added if the walk fails partway.
                    Try
                        ' The chosen folder is stored under its own key, so it is searched along
                        ' with its descendants.
                        treefolder(folder) = "subfolder"

                        If node.HasChildNodes Then
                            Recurse_Dropdown(node.ChildNodes, treefolder)
                        End If
                    Catch
                    End Try
                End If
            End If

            Return treefolder.Keys


        Catch
            statusUpdater.UpdateActivityLog("ERROR: Could not retrieve pcrmail folder list")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Walks the tree depth first, adding each usable descendant folder keyed by its name with its
    ''' description as the value.
    ''' </summary>
    Private Sub Recurse_Dropdown(ByVal XMLnodes As XmlNodeList, ByVal treefolder As codebloc)

        Try

            Dim _name, _desc As String

            For i As Integer = 0 To XMLnodes.Count - 1
                ' A node without this attribute makes SelectSingleNode return Nothing and
                ' InnerText throw; the catch then ends the rest of this node list, while the
                ' caller's level carries on.
                _name = Trim(XMLnodes(i).SelectSingleNode("@name").InnerText)
                _desc = Trim(XMLnodes(i).SelectSingleNode("@description").InnerText)

                If Len(_name) > 0 And Len(_desc) > 0 Then
                    Select Case LCase(_desc)
                        ' Only the add is skipped: the children of a Bad, Imported or Dupl folder
                        ' are still walked, so a subfolder under "Bad" is still added.
                        Case "bad", "imported", "dupl"
                            GoTo skip
                    End Select

                    treefolder(_name) = _desc


skip:
                End If

                If XMLnodes(i).HasChildNodes Then
                    Recurse_Dropdown(XMLnodes(i).ChildNodes, treefolder)
                End If

            Next
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Could not retrieve pcrmail folder list")
        End Try
    End Sub

    ''' <summary>
    ''' Folder names are joined with "||", e.g. {"a","b"} is sent as "a||b".
    ''' </summary>
    Function RetrievePCRmailItem(folderlist As String()) As String
        Try

            Dim surl As String = configurl & "/pcrbin/inhale2.exe"
            Dim XML2Send As String = "<ACTION>GETPCRMAILV3</ACTION><Sender><Id>" & configdatabaseid & "</Id><Credential type=""clear"">" & configpassword & "</Credential><Username>" & configlogin & "</Username><webtoken>" & configwebtoken & "</webtoken><FolderName>" & Join(folderlist, "||") & "</FolderName></Sender>"
            Return PostXMLData(XML2Send, surl, 60)


        Catch
            statusUpdater.UpdateActivityLog("ERROR: Could not retrieve pcrmail item")
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Emails are read from tags email0 to emailN-1, e.g. an emailcount of 2 reads email0 and
    ''' email1. One result object collects the outcome of all of them.
    ''' </summary>
    Sub Process_PCRmail_Item(pcrmailitem As String, messageid As String)

        Dim inhresult As New modInhalerRun.clsInhaleResult

        Try

            Dim emailcount As Integer = CInt(Val(ParseXML("emailcount", pcrmailitem, Nothing, "")))
            Dim foldername As String = ParseXML("foldername", pcrmailitem, Nothing, "")

            For emailcon As Integer = 0 To emailcount - 1
                Dim emailstring As String = ParseXML("email" & emailcon, pcrmailitem, Nothing, "")
                Process_PCRMail_Attachment(emailstring, foldername, inhresult, messageid)
                Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOW, False)
            Next
            ' The move happens only after every email has been processed, using their combined
            ' result.
            MovePCRMail2SubFolder(messageid, inhresult)
            inhresult = Nothing
        Catch
            ' An exception here skips the move, so the message stays in place and Execute's
            ' repeated-message check ends the run.
            statusUpdater.UpdateActivityLog("ERROR: Sub Process_PCRmail_Item " & Err.Description)
        End Try
    End Sub

    Sub Process_PCRMail_Attachment(emailitem As String, foldername As String, ByVal inhresult As modInhalerRun.clsInhaleResult, messageid As String)

        Dim attachcol As New clsInhalerAttachments.AttachmentCollection
        'handle pcrmail attachments
        Try

            Dim from, subject As String

            from = ParseXML("from", emailitem, Nothing, "")
            subject = ParseXML("subject", emailitem, Nothing, "")

            Dim mailbody As String = ParseXML("mailbody", emailitem, Nothing, "")

            Dim attachcount As Integer = CInt(Val(ParseXML("attachcount", emailitem, Nothing, "")))
            attachcol.foldername = foldername
            attachcol.mailsubject = subject

            ' Assigning through the mailbody property strips HTML. This stripped text decides
            ' below whether the body is added as an item.
            attachcol.mailbody = DecodeBase64(ParseXML("content", mailbody, Nothing, ""))
            Dim FileName As String
            Dim FileContents As String
            For attachmentcon As Integer = 0 To attachcount - 1
                Dim attachmentstring As String = ParseXML("attachment" & attachmentcon, emailitem, Nothing, "")
                FileName = ParseXML("name", attachmentstring, Nothing, "")
                FileContents = DecodeBase64(ParseXML("content", attachmentstring, Nothing, ""))
                ' The match ignores case and needs more than one attachment, e.g.
                ' "cover_letter.docx" with "resume.pdf" goes to the processor, but a lone
                ' "letter.pdf" is kept as a resume. Each later match overwrites the earlier one.
                If (InStr(1, FileName, "cover letter", vbTextCompare) > 0 Or
                    InStr(1, FileName, "coverl", vbTextCompare) > 0 Or
                    InStr(1, FileName, "cover_", vbTextCompare) > 0 Or
                    InStr(1, FileName, "-cover", vbTextCompare) > 0 Or
                    InStr(1, FileName, "cover-", vbTextCompare) > 0 Or
                    InStr(1, FileName, "letter", vbTextCompare) > 0) And attachcount > 1 Then
                    oprocessor.CoverLetterName = FileName
                    oprocessor.CoverLetterContents = FileContents
                Else
                    attachcol.AddItem(FileName, FileContents, clsInhalerAttachments.enumAttachmentType.ResumeAttachment)
                End If

            Next

            ' Errors in body handling are swallowed so that the attachments still reach
            ' ProcessAttachments.
            Try
                FileName = ParseXML("name", mailbody, Nothing, "")
                ' When the name's extension maps to fileUTF, the body is decoded as bytes and
                ' converted from UTF-8. Otherwise it is decoded as a string.
                If FileName.FileEncodingByExt() = enumEncodingTyp.fileUTF Then
                    FileContents = Ns_Common.Mod_Encodings.UTF8ToUTF16(DecodeBase64Bytes(ParseXML("content", mailbody, Nothing, "")), Ns_Common.CP_UTF8)
                Else
                    FileContents = DecodeBase64(ParseXML("content", mailbody, Nothing, ""))
                End If
                ' The added item carries the freshly decoded contents, not the stripped text kept
                ' in attachcol.mailbody.
                If Len(attachcol.mailbody) > 0 Then
                    attachcol.AddItem(FileName, FileContents, clsInhalerAttachments.enumAttachmentType.EmailBody)
                End If
            Catch

            End Try


            ' The processor records its outcome in inhresult, which later chooses the move target.
            oprocessor.ProcessAttachments(attachcol, inhresult)

        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Could not process pcrmail item: " & messageid)
            ' The message is then left where it is, so this email is not filed by the others' outcome.
            inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_ERROR)
        End Try


    End Sub
    ''' <summary>
    ''' Maps the combined result to a target status: BAD and UNKNOWN both become BAD, DUPL becomes
    ''' DUPL and GOOD becomes IMPORTED. Credentials come from inhalerinfo, not from the config
    ''' values used by the other requests.
    ''' </summary>
    Private Function MovePCRMail2SubFolder(strMailID As String, inhresult As modInhalerRun.clsInhaleResult) As Boolean
        Dim movePCRMailXML As String = ""
        Dim result As String = ""
        Dim resultcode As String = ""
        Dim status As String = ""
        Try
            Select Case inhresult.CurrentInhaleResult
                Case modInhalerRun.INHALE_RESULTS.Inhaled_BAD, modInhalerRun.INHALE_RESULTS.Inhaled_UNKNOWN
                    status = "BAD"
                Case modInhalerRun.INHALE_RESULTS.Inhaled_DUPL
                    'should only happen via run inhale from attachment
                    status = "DUPL"
                Case modInhalerRun.INHALE_RESULTS.Inhaled_GOOD
                    status = "IMPORTED"
                Case modInhalerRun.INHALE_RESULTS.Inhaled_ERROR
                    ' An ERROR result sends no request, so the message stays in its source folder.
                    Exit Function
            End Select
            'pass rest of xml

            movePCRMailXML = "<ACTION>MOVEPCRMAIL</ACTION>" & vbCrLf & "<Sender>" & vbCrLf & "<Id>" & inhalerinfo.DatabaseId & "</Id>" & vbCrLf & "<Credential type=""clear"">" & inhalerinfo.DatabasePassword & "</Credential>" & vbCrLf & "<Username>" & inhalerinfo.DatabaseUser & "</Username><webtoken>" & inhalerinfo.WebToken & "</webtoken>" & vbCrLf & "<MailID>" & strMailID & "</MailID>" & vbCrLf & "<Status>" & status & "</Status>" & vbCrLf & "</Sender>" & vbCrLf
            result = PostXMLData(movePCRMailXML, inhalerinfo)
            resultcode = ParseXML("code", result, Nothing, "")
            Exit Function
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Function MovePCRMail2SubFolder Could not move pcrmail item after inhaling: " & strMailID)
        End Try
    End Function
    ''' <summary>
    ''' Only whole names match, ignoring case, e.g. "Imported" is restricted but "Imported Old" is
    ''' not. Any exception counts as restricted.
    ''' </summary>
    Function CheckForRestrictedPCRFolder(foldername As String) As Boolean

        Try
            If LCase(foldername) = "dupl" Then Return True
            If LCase(foldername) = "imported" Then Return True
            If LCase(foldername) = "bad" Then Return True

            Return False
        Catch
            Return True
        End Try
    End Function

End Class
