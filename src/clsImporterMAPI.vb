''' <summary>
''' Reads unread messages through a MAPI session. Each message's attachments and body text are
''' passed to the recruiting processor.
''' </summary>
Friend Class clsImporterMAPI
    Implements intpcrinterfaces.PCRImport

    Public MAPImessages1 As MSMAPI.MAPIMessages
    Public MAPISession1 As MSMAPI.MAPISession

    ''' <summary>
    ''' Fields declared without a type are Object. CoverLetter starts as a string and later holds a
    ''' Boolean.
    ''' </summary>
    Private importFailed = 0
    Private CGI_Timer_Active = 1
    Private CGI_Timer = 1
    Private foundone = False
    Private sDuplicate = ""
    Private CurrentRule = 0

    Private ForceRule = 0
    Private CoverLetter = ""

    Private EmailBody = ""
    Private WrittenBy = ""
    Private dtdocdate As Date
    Private oprocessor As New clsInhalerProcessor
    Public inhalerinfo As modInhalerRun.clsInhalerInfoStructure
    Private Sub Initialize_MAPI()

        Try
            ' No logon dialog is shown, a new session is forced, and new mail is downloaded before
            ' the fetch.
            MAPISession1.LogonUI = False
            MAPISession1.NewSession = True
            MAPISession1.UserName = configmapiprofile
            MAPISession1.Password = configmapipassword
            MAPISession1.DownLoadMail = True
            MAPISession1.SignOn()
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Sub Initialize_MAPI " & Err.Description)
        End Try
    End Sub

    Public Sub InitializeMAPIVariables()
        importFailed = 0
        CGI_Timer_Active = 1
        CGI_Timer = 1
        foundone = False
        sDuplicate = ""
        CurrentRule = 0
        ForceRule = 0
        CoverLetter = ""
        EmailBody = ""
        WrittenBy = ""

    End Sub

    Private Sub Fetch_Messages()
        Dim strAttachment As String
        Dim inhaleresult As New modInhalerRun.clsInhaleResult
        Try
            MAPImessages1.SessionID = MAPISession1.SessionID
            MAPImessages1.FetchSorted = True
            MAPImessages1.FetchUnreadOnly = True
            MAPImessages1.Fetch()
            ' Indices run from MsgCount-1 down to 0. An empty fetch skips the loop.
            For x = MAPImessages1.MsgCount - 1 To 0 Step -1

                MAPImessages1.MsgIndex = x
                If Not MAPImessages1.MsgRead Then
                    Globals.emailSubject = MAPImessages1.MsgSubject
                    EmailBody = MAPImessages1.MsgNoteText
                    ' A received date that CDate cannot parse ends the whole fetch through the
                    ' Catch below.
                    dtdocdate = CDate(MAPImessages1.MsgDateReceived)
                    strAttachment = MAPImessages1.MsgSubject & ".txt"
                    ProcessAttachments(inhaleresult)
                    ' One result object is shared by all messages, so it must be reset between
                    ' them.
                    inhaleresult.Reset()

                End If
            Next
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Sub Fetch_Messages " & Err.Description)
        End Try

    End Sub

    Public Sub ProcessAttachments(ByRef inhresult As modInhalerRun.clsInhaleResult)
        Dim oAttachments As New clsInhalerAttachments.AttachmentCollection
        Dim c As Integer = 0
        Dim strFullText As String = ""
        Dim strFilePath As String = ""
        Dim lngAttachmentCount As Integer = 0
        Dim strEmailBodyFilename As String = ""
        Dim strEmailBody As String = ""

        Dim strSubject As String = ""
        oAttachments.DateSent = CStr(dtdocdate)


        Try
            ' AttachmentIndex is zero-based while i starts at 1.
            For i = 1 To MAPImessages1.AttachmentCount
                MAPImessages1.AttachmentIndex = i - 1

                strFilePath = MAPImessages1.AttachmentPathName
                ' A file is taken as a cover letter only when the message has at least two
                ' attachments.
                lngAttachmentCount = MAPImessages1.AttachmentCount
                strSubject = MAPImessages1.MsgSubject

                Select Case UCase(Right$(strFilePath, 4))
                    Case ".DOC", ".HTM", ".TML", ".RTF", ".TXT", ".XML", ".PDF", "DOCX", "HTML"


                        ' Matching ignores case. For example, "Reference Letter.pdf" counts as a
                        ' cover letter when the message has two or more attachments.
                        If (InStr(1, strFilePath, "cover letter", CompareMethod.Text) > 0 Or
                            InStr(1, strFilePath, "coverl", CompareMethod.Text) > 0 Or
                            InStr(1, strFilePath, "cover_", CompareMethod.Text) > 0 Or
                            InStr(1, strFilePath, "-cover", CompareMethod.Text) > 0 Or
                            InStr(1, strFilePath, "cover-", CompareMethod.Text) > 0 Or
                            InStr(1, strFilePath, "letter", CompareMethod.Text) > 0) And
                            lngAttachmentCount > 1 Then
                            CoverLetter = True
                        Else
                            CoverLetter = False
                        End If
                        Try
                            If FileEncodingByExt(strFilePath) = enumEncodingTyp.fileUTF Then
                                strFullText = My.Computer.FileSystem.ReadAllText(strFilePath)
                            Else
                                strFullText = BytesToString(My.Computer.FileSystem.ReadAllBytes(strFilePath))
                            End If
                            ' The attachment file is deleted only after a successful read. A
                            ' failed read leaves it on disk.
                            KillFile(strFilePath, False)
                        Catch
                            statusUpdater.UpdateActivityLog("ERROR: Sub ProcessAttachments Could not open file: " & strFilePath)
                            strFullText = ""
                        End Try
                        ' A later cover letter in the same message replaces an earlier one on the
                        ' processor.
                        If CoverLetter Then
                            oprocessor.CoverLetterName = strFilePath
                            oprocessor.CoverLetterContents = strFullText
                        Else 'Not Cover Letter

                            oAttachments.AddItem(strFilePath, strFullText, clsInhalerAttachments.enumAttachmentType.ResumeAttachment)
                        End If ' Coverletter test
                    Case Else 'File type test

                        ' One unsupported attachment marks the whole message BAD, but the other
                        ' attachments are still processed.
                        inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_BAD)

                End Select ' File type test
            Next i 'goes through each file

            c += 1


            ' The message body is added as an extra item named after the subject plus ".txt". An
            ' empty body is not added.
            strEmailBodyFilename = MAPImessages1.MsgSubject & ".txt"
            strEmailBody = MAPImessages1.MsgNoteText
            Try
                If Len(strEmailBody) > 0 Then
                    oAttachments.AddItem(strEmailBodyFilename, strEmailBody, clsInhalerAttachments.enumAttachmentType.EmailBody)
                    oAttachments.mailbody = strEmailBody
                End If

            Catch

            End Try

            oprocessor.ProcessAttachments(oAttachments, inhresult)
        Catch
            inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_BAD)
            statusUpdater.UpdateActivityLog("ERROR: Sub ProcessAttachments Could not process mail item: " & strSubject)

        End Try
    End Sub

    Private Sub MAPIMessages1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' If the MAPI controls cannot be created, the fields stay Nothing and later MAPI calls fail
    ''' inside their own Try blocks.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try

            MAPImessages1 = New MSMAPI.MAPIMessages
            MAPISession1 = New MSMAPI.MAPISession
        Catch
            statusUpdater.UpdateActivityLog("ERROR: MAPI Class Constructor " & Err.Description)

        End Try

    End Sub


    ''' <summary>
    ''' Signs off the session Initialize_MAPI opened. A failed sign-off is only logged.
    ''' </summary>
    Public Sub Close() Implements intpcrinterfaces.PCRImport.Close
        Try
            MAPISession1.SignOff()
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Sub Close " & Err.Description)
        End Try
    End Sub

    Public Function Execute(ByVal localinhalerinfo As modInhalerRun.clsInhalerInfoStructure) As Boolean _
    Implements intpcrinterfaces.PCRImport.Execute
        Try
            If statusUpdater.CurrentStatus = modInhalerRun.clsStatusUpdater.InhstatusEnum.idle Then
                statusUpdater.CurrentStatus = modInhalerRun.clsStatusUpdater.InhstatusEnum.importingMAPI
                localinhalerinfo.CurrentInhaleType = "EMAIL"
                inhalerinfo = localinhalerinfo
                oprocessor.inhalerinfo = localinhalerinfo
                ' A failed sign-on is only logged, so the fetch still runs and logs its own error.
                Initialize_MAPI()
                Fetch_Messages()
                Close()
                If statusUpdater.InhaleCount > 0 Then statusUpdater.UpdateActivityLog("Resume Group Processed. [" & statusUpdater.InhaleCount & "] Items Total")
                statusUpdater.ResetStatus()
                Execute = True
            End If
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Function Execute " & Err.Description)
        End Try
    End Function
End Class
