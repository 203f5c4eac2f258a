' Pulls résumé-style content out of Outlook mail and files each message by how it was processed.
' Execute only runs while the status is Idle; it finds the configured folder, optionally asks
' Outlook to send and receive, and hands the folder to Recurse_Dropdown. Recurse_Dropdown walks
' subfolders when recursion mode is on. EnumMailItems visits each mail item, and ProcessMailItem
' saves supported attachments to a temp directory and passes their text and the body to the shared
' processor. A single reusable result object then decides whether the item is flagged in place
' (Inbox) or moved into an Imported, Bad or Dupl subfolder. COM references are released step by
' step as the walk proceeds.
Imports Microsoft.Office.Interop

Friend Class clsImporterOUTLOOK
    Implements intpcrinterfaces.PCRImport, IDisposable

    ''' <summary>
    ''' Receives each message's attachment collection and cover letter; its inhalerinfo is set in
    ''' Execute and again at the start of every ProcessMailItem.
    ''' </summary>
    Dim oprocessor As New clsInhalerProcessor
    Dim m_eof As Boolean
    Dim m_bof As Boolean
    Dim m_maxcount As Integer
    ''' <summary>
    ''' Must be assigned before Recurse_Dropdown or ProcessMailItem run, since they read
    ''' RecurseModeEmail and hand it to the processor; Execute assigns it.
    ''' </summary>
    Public inhalerinfo As modInhalerRun.clsInhalerInfoStructure

    Private disposedValue As Boolean = False 'Used to detect redundant calls


    ''' <summary>
    ''' Does nothing; the Outlook objects are released inside Execute's Finally instead.
    ''' </summary>
    Public Sub Close() Implements intpcrinterfaces.PCRImport.Close

    End Sub

    ''' <summary>
    ''' No value is ever assigned to the function result, so callers get False in every case; the
    ''' outcome shows only in the activity log and the status updater.
    ''' </summary>
    Public Function Execute(ByVal localinhalerinfo As modInhalerRun.clsInhalerInfoStructure) As Boolean Implements intpcrinterfaces.PCRImport.Execute

        Dim s() As String
        Dim OlApp As Outlook.Application = Nothing
        Dim objNamespace As Outlook.NameSpace = Nothing
        Dim outlookfolder As Outlook.Folder = Nothing
        Dim ostr As String
        Dim i As Integer
        Dim outlookparent As Outlook.Folder

        Try
            ' A call that arrives while any other import is in progress returns at once without
            ' touching Outlook or the status.
            If statusUpdater.CurrentStatus <> modInhalerRun.clsStatusUpdater.InhstatusEnum.Idle Then
                Exit Function
            End If

            ' An empty folder setting turns e-mail import off for this run.
            If Len(localinhalerinfo.InhaleFolderEmail) = 0 Then
                Exit Function
            End If

            ' The status stays at importingOUTLOOK until ResetStatus below, or in the Catch.
            statusUpdater.CurrentStatus = modInhalerRun.clsStatusUpdater.InhstatusEnum.importingOUTLOOK
            localinhalerinfo.CurrentInhaleType = "EMAIL"
            OlApp = OutlookApplication
            objNamespace = OlApp.GetNamespace("MAPI")
            ' Sync runs before the folder is found, so mail it downloads is already present when
            ' the items are listed.
            Send_Receive_email(OlApp)
            ostr = localinhalerinfo.InhaleFolderEmail
            ' The leading backslash makes Split put an empty string at index 0 and the store name
            ' at index 1: "Mailbox\Inbox\Jobs" becomes "\Mailbox\Inbox\Jobs" and splits to ("",
            ' "Mailbox", "Inbox", "Jobs").
            If Left$(ostr, 1) <> "\" Then ostr = "\" & ostr


            ' This class and the processor share the same info object, so both read the same
            ' settings.
            Me.inhalerinfo = localinhalerinfo
            Me.oprocessor.inhalerinfo = localinhalerinfo

            ' This exact text picks the profile's default Inbox instead of a path; it is compared
            ' before the backslash was added, on the raw setting.
            If localinhalerinfo.InhaleFolderEmail = "Default Folder (INBOX)" Then
                outlookfolder = objNamespace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
            Else
                s = Split(ostr, "\")
                Try
                    ' If the store cannot be found the error is only logged; the first step of the
                    ' loop below then fails too and ends the walk.
                    outlookfolder = objNamespace.Folders.Item(s(1))
                Catch
                    statusUpdater.UpdateActivityLog("ERROR: Function Execute Could Not Open Folder " & s(1))
                End Try


                ' If a segment cannot be found, the lookup stops with no folder, so nothing is
                ' imported from the folders above it.
                For i = 2 To Ubound(s)
                    Try
                        ' Each step moves one level down and releases the parent's COM reference,
                        ' so only the deepest folder stays held. For ("", "Mailbox", "Inbox",
                        ' "Jobs") i runs 2 to 3, going Mailbox to Inbox to Jobs.
                        outlookparent = outlookfolder
                        outlookfolder = outlookparent.Folders.Item(s(i))
                        ReleaseObj(outlookparent)
                    Catch
                        statusUpdater.UpdateActivityLog("ERROR: Function Execute Could Not Open Folder " & s(i))
                        ReleaseObj(outlookfolder)
                        Exit For
                    End Try
                Next
            End If

            ' issubfolder defaults to False, so the chosen folder's own items are read before any
            ' subfolder is visited.
            Recurse_Dropdown(outlookfolder)

            If statusUpdater.InhaleCount > 0 Then
                statusUpdater.UpdateActivityLog("Resume Group Processed. [" & statusUpdater.InhaleCount & "] Items Total")
            End If
            statusUpdater.ResetStatus()
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Function Execute " & Err.Description)
            statusUpdater.ResetStatus()
        Finally
            ' References are released from the deepest object up to the application, on success
            ' and on error alike.
            ReleaseObj(outlookfolder)
            ReleaseObj(objNamespace)
            ReleaseObj(OlApp)
        End Try

    End Function

    ''' <summary>
    ''' Asks Outlook to sync before importing; skipped entirely when rulessendreceive is above zero.
    ''' The outer empty Catch means any sync failure is ignored and the import goes ahead.
    ''' </summary>
    Private Sub Send_Receive_email(ByVal myOlApp As Outlook.Application)

        Dim objSession As Outlook.NameSpace
        Dim explorers As Outlook.Explorers

        If rulessendreceive > 0 Then Exit Sub
        Try

            ' Val reads the leading number of the version string, e.g. "11.0.5608" gives 11, so
            ' only major versions above 10 get SendAndReceive; passing False asks Outlook not to
            ' show its progress dialog.
            If Val(myOlApp.Version) > 10 Then
                objSession = myOlApp.Session
                Try
                    objSession.SendAndReceive(False)
                Catch ex As Exception
                    statusUpdater.UpdateActivityLog("ERROR: SendReceiveError: " & Err.Description)
                End Try

                ReleaseObj(objSession)
            Else
                ' Older versions cannot be made to sync, so the code only warns when no Outlook
                ' window is open, because new mail would then not arrive.
                explorers = myOlApp.Explorers
                If explorers.Count = 0 Then
                    statusUpdater.UpdateActivityLog("NOTICE: Inhaler can not automatically send and receive email unless Outlook 2003 or later. For this version of Outlook, you must leave Outlook open to receive new items while unattended. Items that are currently in folders will be inhaled.")
                End If
                ReleaseObj(explorers)
            End If

        Catch
        End Try
    End Sub


    ''' <summary>
    ''' With issubfolder True the caller reads the folder's items itself, so the recursive call
    ''' below only descends. Each child is therefore read after all of its own descendants: for Jobs
    ''' with child A and grandchild B, the order is Jobs, then B, then A.
    ''' </summary>
    Private Sub Recurse_Dropdown(ByVal outlookfolder As Outlook.Folder, Optional ByVal issubfolder As Boolean = False)

        Dim subfoldername As String = ""
        Dim u As Integer
        Dim recursefolder As Outlook.Folder = Nothing
        Dim outlookfolders As Outlook.Folders

        Try

            If Not issubfolder Then EnumMailItems(outlookfolder)

            If inhalerinfo.RecurseModeEmail Then

                ' Folders named Imported, Bad or Dupl end the walk here, so items already filed
                ' into them are never descended into or read again.
                If CheckForRestrictedFolder(outlookfolder) Then
                    Exit Sub
                End If

                outlookfolders = outlookfolder.Folders

                ' Outlook's Folders collection is indexed from 1.
                For u = 1 To outlookfolders.Count
                    Try
                        recursefolder = outlookfolders.Item(u)
                        subfoldername = Trim(recursefolder.Name)
                    Catch
                        statusUpdater.UpdateActivityLog("ERROR: Could Not Open Folder " & subfoldername)
                    End Try

                    If outlookfolders.Count > 0 Then
                        Recurse_Dropdown(recursefolder, True)
                    End If

                    ' This check only skips the child's own items; descending into a restricted
                    ' child already returned early at the check above.
                    If CheckForRestrictedFolder(recursefolder) Then
                        GoTo continuedir
                    End If


                    EnumMailItems(recursefolder)

' Restricted children jump here so their reference is still released before the next index.
continuedir:
                    ReleaseObj(recursefolder)
                Next
                ReleaseObj(outlookfolders)

            End If
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Sub Recurse_Dropdown" & Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Decides per folder whether items are flagged or moved, then processes mail items from last
    ''' to first. inhresult is one object reused for every item and cleared after each one.
    ''' </summary>
    Sub EnumMailItems(ByVal outlookfolder As Outlook.Folder)
        Dim u As Integer
        Dim outlookitems As Outlook.Items = Nothing
        Dim foldername As String
        Dim inhresult As modInhalerRun.clsInhaleResult = New modInhalerRun.clsInhaleResult
        Dim isinbox As Boolean
        Dim flagitems As Boolean

        Try
            foldername = cnullempty(outlookfolder.Name)
            ' Only a folder named Inbox is flagged in place, and rulesmoveInbox switches the Inbox
            ' back to moving. Every other folder always has its items moved.
            If LCase(foldername) = "inbox" Then
                isinbox = True
                flagitems = True
                If rulesmoveInbox Then flagitems = False
            End If

            Dim folderitems As Outlook.Items = outlookfolder.Items
            If isinbox Then
                outlookitems = folderitems.Restrict("[FlagStatus] <> 1 AND [FlagStatus] <> 2")
            Else
                outlookitems = folderitems
            End If

            ' The check comes after the item list is built, so the notice is logged and the
            ' Finally still releases outlookitems.
            If CheckForRestrictedFolder(outlookfolder) Then
                statusUpdater.UpdateActivityLog("NOTICE: Inhaler will not import from folders named Imported, Dupl, or Bad")
                Exit Sub
            End If

            ' Counting down matters because a move removes the item, and flagging drops it out of
            ' the restricted Inbox view; either shifts only the indexes above u, which were
            ' already visited.
            For u = outlookitems.Count To 1 Step -1
                Dim currentoutlookitem = outlookitems(u)

                ' Only mail items are imported; a meeting request or delivery report stays where it is.
                If TypeOf currentoutlookitem Is Outlook.MailItem Then
                    ProcessMailItem(currentoutlookitem, foldername, inhresult)
                    If flagitems Then
                        ProcessOutlookItemFlag(currentoutlookitem, inhresult)
                    Else
                        ProcessOutlookItemMove(currentoutlookitem, outlookfolder, inhresult)
                    End If
                End If
                ReleaseObj(currentoutlookitem)
                ' Reset runs for every index, so one item's result never decides where the next
                ' item goes.
                inhresult.Reset()
            Next
            ReleaseObj(folderitems)

        Catch
            statusUpdater.UpdateActivityLog("ERROR: Sub EnumMailItems Could not enumerate Outlook Items")
        Finally
            ReleaseObj(outlookitems)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one attachment collection per message and hands it to the processor, which fills
    ''' inhresult. lastmessageid lives outside this method and survives between calls.
    ''' </summary>
    Public Sub ProcessMailItem(ByVal currentmailitem As Outlook.MailItem, _
                               ByVal foldername As String, _
                               ByRef inhresult As modInhalerRun.clsInhaleResult, _
                               Optional ByVal moveitem As Boolean = True)

        Dim rawinhalername As String
        Dim rawinhalercontents As String
        Dim iscoverletter As Boolean

        Dim emailbody As String
        Dim emailname As String
        Dim attachments As clsInhalerAttachments.AttachmentCollection = New clsInhalerAttachments.AttachmentCollection
        Dim ia As clsInhalerAttachments.Attachment
        Dim oext As String = ""
        Dim x As Integer
        Dim outlookattachments As Outlook.Attachments = Nothing
        Dim outlookattachment As Outlook.Attachment
        Dim filename As String
        Dim tempfilename As String
        Dim subject As String = ""
        Dim emailmsg As Outlook.MailItem
        Dim myapp As Outlook.Application

        Try
            oprocessor.inhalerinfo = inhalerinfo

            'Then process native mail components
            subject = cnullempty(currentmailitem.Subject)

            ' A message whose EntryID equals the last one seen is marked ERROR; the move and flag
            ' routines leave ERROR items untouched.
            If currentmailitem.EntryID = lastmessageid And Len(lastmessageid) > 0 Then
                inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_ERROR)
                Exit Sub
            End If

            If Len(currentmailitem.EntryID) > 0 Then lastmessageid = currentmailitem.EntryID
            attachments.mailsubject = subject
            attachments.foldername = foldername
            attachments.DateSent = currentmailitem.ReceivedTime

            outlookattachments = currentmailitem.Attachments

            For x = 1 To outlookattachments.Count

                outlookattachment = outlookattachments.Item(x)
                rawinhalername = cnullempty(outlookattachment.FileName)

                ' Case-insensitive substring tests; "MyCover_Letter.pdf" counts as a cover letter
                ' only when the message has two or more attachments, so a lone attachment is
                ' always treated as a résumé.
                If (InStr(1, rawinhalername, "cover letter", vbTextCompare) > 0 Or _
                    InStr(1, rawinhalername, "coverl", vbTextCompare) > 0 Or _
                    InStr(1, rawinhalername, "cover_", vbTextCompare) > 0 Or _
                    InStr(1, rawinhalername, "-cover", vbTextCompare) > 0 Or _
                    InStr(1, rawinhalername, "cover-", vbTextCompare) > 0 Or _
                    InStr(1, rawinhalername, "letter", vbTextCompare) > 0) _
                    And outlookattachments.Count > 1 Then
                    iscoverletter = True
                Else
                    iscoverletter = False
                End If
                ' The extension is the last four characters upper-cased: "cv.pdf" gives ".PDF",
                ' "cv.docx" gives "DOCX", "cv.html" gives "HTML"; three-letter extensions keep
                ' their dot.
                oext = UCase(Right$(rawinhalername, 4))
                Select Case oext
                    Case ".DOC", ".HTM", _
                         ".TML", ".RTF", ".TXT", _
                         ".XML", ".PDF", "DOCX", _
                         "HTML"

                        Try
                            filename = cnullempty(outlookattachment.FileName)
                            tempfilename = SafePath(filename)
                            ' Attachments are written under an inhaler folder in the temp
                            ' directory, using the name returned by SafePath.
                            tempfilename = GetTempDir() & "\inhaler\" & tempfilename

                            Try
                                outlookattachment.SaveAsFile(tempfilename)
                                ' FileEncodingByExt picks how the saved file is read: as text when
                                ' it reports UTF, otherwise as raw bytes converted by
                                ' BytesToString.
                                If (FileEncodingByExt(tempfilename) = enumEncodingTyp.fileUTF) Then
                                    rawinhalercontents = My.Computer.FileSystem.ReadAllText(tempfilename)
                                Else
                                    rawinhalercontents = BytesToString(My.Computer.FileSystem.ReadAllBytes(tempfilename))
                                End If
                                ' The temp copy is deleted as soon as its contents are in memory.
                                KillFile(tempfilename, False)
                            Catch
                                ' One unreadable attachment marks the message BAD and abandons it
                                ' whole: the remaining attachments and the body never reach the
                                ' processor.
                                inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_BAD)
                                statusUpdater.UpdateActivityLog("ERROR: Sub ProcessMailItem Could not open file: " & tempfilename)
                                Exit Sub
                            End Try

                            If iscoverletter Then
                                ' Cover letters go to the processor's properties, not the
                                ' collection; a second cover letter in the same message replaces
                                ' the first.
                                oprocessor.CoverLetterName = rawinhalername
                                oprocessor.CoverLetterContents = rawinhalercontents
                            Else
                                ia = attachments.AddItem(rawinhalername, _
                                                         rawinhalercontents, _
                                                         clsInhalerAttachments.enumAttachmentType.ResumeAttachment)
                            End If

                        Catch
                        End Try

                    Case ".MSG"
                        emailmsg = Nothing
                        myapp = Nothing

                        Try
                            filename = cnullempty(outlookattachment.FileName)
                            tempfilename = SafePath(filename)
                            tempfilename = GetTempDir() & "\inhaler\" & tempfilename
                            outlookattachment.SaveAsFile(tempfilename)
                            myapp = currentmailitem.Application
                            With myapp
                                ' The saved .msg file is reopened as a mail item and processed by
                                ' a recursive call. That call uses its own attachment collection
                                ' and processor call but shares inhresult, so its outcome affects
                                ' where the outer message is filed.
                                emailmsg = .CreateItemFromTemplate(tempfilename)
                            End With
                            KillFile(tempfilename, False)
                            ProcessMailItem(emailmsg, foldername, inhresult, False)
                        Catch
                            inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_BAD)
                            statusUpdater.UpdateActivityLog("ERROR: Sub ProcessMailItem Could not open file: " & tempfilename)
                            Exit Sub
                        Finally
                            ReleaseObj(emailmsg)
                            ReleaseObj(myapp)
                        End Try
                    Case Else
                        ' Unsupported types such as images mark the result BAD, but the loop goes
                        ' on with the next attachment.
                        inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_BAD)
                End Select
                ReleaseObj(outlookattachment)
            Next

            ' The HTML body is preferred; the plain body is used only when there is no HTML, and
            ' the name's extension records which one was taken.
            If Len(cnullempty(currentmailitem.HTMLBody)) > 0 Then
                emailbody = cnullempty(currentmailitem.HTMLBody)
                emailname = "mailbody.htm"
            Else
                emailbody = cnullempty(currentmailitem.Body)
                emailname = "mailbody.txt"
            End If
            Try

                If Len(emailbody) > 0 Then
                    ia = attachments.AddItem(emailname, _
                                             emailbody, _
                                             clsInhalerAttachments.enumAttachmentType.EmailBody)
                    attachments.mailbody = emailbody
                End If
            Catch
            End Try

            oprocessor.ProcessAttachments(attachments, inhresult)

        Catch
            ' Any other failure marks the message BAD so it is filed into Bad rather than left in
            ' place.
            inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_BAD)
            statusUpdater.UpdateActivityLog(Trim$("ERROR: Sub ProcessMailItem Could not process mail item: " & subject & " " & Err.Description))
        Finally
            ReleaseObj(outlookattachments)
        End Try

    End Sub


    ''' <summary>
    ''' Files the item under a subfolder of the folder it came from, chosen by the result. UNKNOWN
    ''' and BAD share Bad, and ERROR leaves the item where it is. Returns True whether or not a move
    ''' happened; False only when an exception was logged.
    ''' </summary>
    Function ProcessOutlookItemMove(ByVal currentmailitem As Outlook.MailItem, _
                                    ByVal outlookfolder As Outlook.Folder, _
                                    ByRef inhresult As modInhalerRun.clsInhaleResult) As Boolean

        Dim outlooksubfolders As Outlook.Folders = Nothing
        Dim outlooktargetfolder As Outlook.Folder = Nothing
        Dim subject As String = ""

        Try
            subject = cnullempty(currentmailitem.Subject)

            outlooksubfolders = outlookfolder.Folders

            Select Case inhresult.CurrentInhaleResult
                Case modInhalerRun.INHALE_RESULTS.Inhaled_GOOD
                    outlooktargetfolder = CreateOutlookSubfolder(outlookfolder, modInhalerRun.INHALE_RESULTS.Inhaled_GOOD)
                    currentmailitem.Move(outlooktargetfolder)

                Case modInhalerRun.INHALE_RESULTS.Inhaled_UNKNOWN, _
                     modInhalerRun.INHALE_RESULTS.Inhaled_BAD
                    outlooktargetfolder = CreateOutlookSubfolder(outlookfolder, modInhalerRun.INHALE_RESULTS.Inhaled_BAD)
                    currentmailitem.Move(outlooktargetfolder)

                Case modInhalerRun.INHALE_RESULTS.Inhaled_DUPL
                    outlooktargetfolder = CreateOutlookSubfolder(outlookfolder, modInhalerRun.INHALE_RESULTS.Inhaled_DUPL)
                    currentmailitem.Move(outlooktargetfolder)
                Case modInhalerRun.INHALE_RESULTS.Inhaled_ERROR
            End Select
            Return True
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Function ProcessOutlookItemMove Could not move mail item: " & subject & " " & Err.Description)
            Return False
        Finally
            ReleaseObj(outlooktargetfolder)
            ReleaseObj(outlooksubfolders)
        End Try

    End Function

    ''' <summary>
    ''' Used for the Inbox: the flag text records the outcome and time, and the complete status is
    ''' what the Inbox filter in EnumMailItems excludes. Save is needed for the change to persist.
    ''' ERROR items stay unflagged and are seen again on the next run.
    ''' </summary>
    Function ProcessOutlookItemFlag(ByVal currentmailitem As Outlook.MailItem, _
                                    ByRef inhresult As modInhalerRun.clsInhaleResult) As Boolean

        Dim subject As String = ""

        Try
            subject = cnullempty(currentmailitem.Subject)

            Select Case inhresult.CurrentInhaleResult
                Case modInhalerRun.INHALE_RESULTS.Inhaled_GOOD
                    currentmailitem.FlagRequest = "Inhaled Good " & Now
                    currentmailitem.FlagStatus = Outlook.OlFlagStatus.olFlagComplete
                    currentmailitem.Save()

                Case modInhalerRun.INHALE_RESULTS.Inhaled_UNKNOWN, _
                     modInhalerRun.INHALE_RESULTS.Inhaled_BAD
                    currentmailitem.FlagRequest = "Inhaled Bad " & Now
                    currentmailitem.FlagStatus = Outlook.OlFlagStatus.olFlagComplete
                    currentmailitem.Save()

                Case modInhalerRun.INHALE_RESULTS.Inhaled_DUPL
                    currentmailitem.FlagRequest = "Inhaled Dupl " & Now
                    currentmailitem.FlagStatus = Outlook.OlFlagStatus.olFlagComplete
                    currentmailitem.Save()

                Case modInhalerRun.INHALE_RESULTS.Inhaled_ERROR
            End Select
            Return True
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Function ProcessOutlookItemMove Could not move mail item: " & subject)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Looks the subfolder up by name and creates it only when the lookup throws, so repeated runs
    ''' reuse one Imported, Bad or Dupl folder. Returns Nothing for a restricted source folder, for
    ''' ERROR (no case matches), or when creation fails.
    ''' </summary>
    Function CreateOutlookSubfolder(ByVal outlookfolder As Outlook.Folder, _
                                    ByVal foldertype As modInhalerRun.INHALE_RESULTS) As Outlook.Folder

        Dim foldername As String = ""
        Dim outlooktargetfolder As Outlook.Folder = Nothing
        Dim outlooksubfolders As Outlook.Folders = Nothing

        Try
            If CheckForRestrictedFolder(outlookfolder) Then Return Nothing

            outlooksubfolders = outlookfolder.Folders

            Select Case foldertype
                Case modInhalerRun.INHALE_RESULTS.Inhaled_GOOD
                    foldername = "Imported"
                    Try
                        outlooktargetfolder = outlooksubfolders.Item(foldername)
                    Catch
                        outlooktargetfolder = outlooksubfolders.Add(foldername)
                    End Try


                Case modInhalerRun.INHALE_RESULTS.Inhaled_UNKNOWN, _
                     modInhalerRun.INHALE_RESULTS.Inhaled_BAD
                    foldername = "Bad"
                    Try
                        outlooktargetfolder = outlooksubfolders.Item(foldername)
                    Catch
                        outlooktargetfolder = outlooksubfolders.Add(foldername)
                    End Try

                Case modInhalerRun.INHALE_RESULTS.Inhaled_DUPL
                    foldername = "Dupl"
                    Try
                        outlooktargetfolder = outlooksubfolders.Item(foldername)
                    Catch
                        outlooktargetfolder = outlooksubfolders.Add(foldername)
                    End Try
            End Select


        Catch
            statusUpdater.UpdateActivityLog("ERROR: Sub CreateOutlookSubfolders Could not create subfolder " & foldername & " " & Err.Description)
        Finally
            ReleaseObj(outlooksubfolders)
        End Try

        Return outlooktargetfolder

    End Function

    ''' <summary>
    ''' Names are lower-cased before comparing, so "IMPORTED" or "Bad" also match. If reading the
    ''' name fails, the error is logged and Exit Function returns the Boolean default, False.
    ''' </summary>
    Public Function CheckForRestrictedFolder(ByVal outlookfolder As Outlook.Folder) As Boolean
        Try
            Select Case LCase(outlookfolder.Name)
                Case "bad", "dupl", "imported"
                    Return True
            End Select

            Return False
        Catch
            statusUpdater.UpdateActivityLog("ERROR: CheckForRestrictedFolder() - " & Err.Description)
            Exit Function
        End Try

    End Function
    Sub New()

    End Sub

    ' IDisposable「Dispose」函式
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposedValue = False Then
            ' 若是由指定要釋放資源的 Dispose 所呼叫
            If disposing Then
            End If
        End If
        disposedValue = True
    End Sub

#Region " IDisposable Support " ' 由 Visual Basic 新增。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要變更此程式碼。請將清除程式碼放到上頭的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
