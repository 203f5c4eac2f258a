''' <summary>
''' Verifies email addresses in groups: Execute calls Call_Verify_Group over and over, and each call
''' fetches a batch of addresses from the server, splits it across worker threads running
''' Run_Verify, waits for them, then posts short result codes back. The coordinator and the workers
''' share all state through displaystatus. Call_Verify_Group resets its per-group arrays each time,
''' but VerifyHash carries over from group to group. VerifyHash counts how often each address was
''' sent, so addresses already tried up to the retry limit are filtered out. Cancellation is polled
''' through CheckForCancel between steps and inside each worker.
''' </summary>
Friend Class clsRunEmlVerify
    Implements intpcrinterfaces.PCRImport
    ''' <summary>
    ''' Evaluates to 1000, and VB array bounds are upper indices, so each group array has 1001
    ''' slots, indexed 0 to 1000.
    ''' </summary>
    Private Const group_size As Integer = 10 * 100
    ''' <summary>
    ''' Holds the state shared by the coordinator and the worker threads. Each one-element array
    ''' works as a mutable box. Slot k of the 100-entry thread arrays belongs to one worker, which
    ''' owns verifydata indices 10k to 10k+9.
    ''' </summary>
    Friend Class clsEmlProcessInfo
        Public verifydata(group_size) As Object
        Public verifyid(group_size) As String
        Public verifyresult(group_size) As String
        Enum enumthreadstate
            ts_stopped
            ts_running
        End Enum
        Public threadstatus(99) As enumthreadstate
        Public threadprogress(99) As String
        Public inprocess(99) As String
        Public threads(99) As System.Threading.Thread
        Public VerifyEmailAddress(0) As String
        Public VerifyDomainName(0) As String
        Public Cancelled(0) As Boolean
        Public StatusUpdate(0) As String
        Public VerifyStatus(0) As String
        Public TotalCount(0) As Integer
        Public ProcessedCount(0) As Integer
        ''' <summary>
        ''' Maps each address to the number of times it was included in an upload. Call_Verify_Group
        ''' never reallocates it, so the counts persist across groups.
        ''' </summary>
        Public VerifyHash As New Collections.Hashtable
    End Class

    Public Sub Close() Implements intpcrinterfaces.PCRImport.Close

    End Sub

    ''' <summary>
    ''' Runs groups until Call_Verify_Group returns False or the cancel flag is set.
    ''' Call_Verify_Group returns False when the list is empty, and also when a cancel jumps to
    ''' done, because that skips Return True. Execute itself has no Return, so it yields the default
    ''' False.
    ''' </summary>
    Public Function Execute(localinhalerinfo As modInhalerRun.clsInhalerInfoStructure) As Boolean Implements intpcrinterfaces.PCRImport.Execute
        displaystatus.VerifyStatus(0) = "RUNNING"
        Do While Call_Verify_Group(localinhalerinfo)
            If CheckForCancel() Then Exit Do
        Loop
        For i = 0 To 99
            displaystatus.inprocess(i) = "DONE"
            displaystatus.threadprogress(i) = "FINISHED"
        Next
        displaystatus.VerifyStatus(0) = ""
        displaystatus.StatusUpdate(0) = "Finished"
    End Function


    Public Function Call_Verify_Group(ByVal localinhalerinfo As modInhalerRun.clsInhalerInfoStructure) As Boolean
        Dim xmllist() As String
        Dim xmlinput As String
        Dim xmloutput As String
        Dim i As Integer
        Dim x As New System.Collections.ArrayList

        Dim currentemail As String
        Dim pcrhtm As New codebloc
        Dim additionalparameters As String
        Dim processcount As Integer
        Dim sentcount As Integer
        Dim verify As New clsEmlVerify
        Dim conv As clsEmlVerify.eEMAIL_ADDRESS_VERIFY
        Dim filterparams As String = ""

        'Initialize work array
        displaystatus.threadstatus = New clsRunEmlVerify.clsEmlProcessInfo.enumthreadstate(99) {}
        ' Reallocating the arrays discards the previous group's data. This is done only after the
        ' previous group's wait loop has seen every worker slot marked DONE.
        displaystatus.verifydata = New Object(group_size) {}
        displaystatus.threadprogress = New String(99) {}
        displaystatus.verifyid = New String(group_size) {}
        displaystatus.verifyresult = New String(group_size) {}
        displaystatus.inprocess = New String(99) {}
        displaystatus.threads = New System.Threading.Thread(99) {}

        Try
            displaystatus.VerifyStatus(0) = "RUNNING"
            'Retrieve list of emails from hq
            If displaystatus.TotalCount(0) = 0 Then
                ' The server is asked to compute the total only while TotalCount is still zero,
                ' which in practice means the first group.
                additionalparameters = "<CALCULATETOTAL>Y</CALCULATETOTAL>"
            Else
                additionalparameters = ""
            End If

            ' An address whose sent count is already at this limit is skipped. Blacklist and
            ' graylist modes lower the limit to 1.
            Dim retries As Integer = localinhalerinfo.VerifyRetries

            'Check connection to single email at yahoo or hotmail to see if port 25 is blocked

            Do
                ' Blocks until the SMTP probe reports GOODCONNECTION. Each failure counts down 30
                ' steps of Sleep(10 * 100) and checks for cancel at every step. A cancel jumps to
                ' done, so the function returns False.
                conv = verify.CheckSMTPconnection("probe@mailcheck.test")
                If conv = clsEmlVerify.eEMAIL_ADDRESS_VERIFY.GOODCONNECTION Then Exit Do
                displaystatus.StatusUpdate(0) = "Could not connect to port 25. Retrying in 30 seconds..."
                For i2 As Integer = 30 To 1 Step -1
                    displaystatus.StatusUpdate(0) = "Could not connect to port 25. Retrying in " & i2 & " seconds..."
                    Sleep(10 * 100)
                    If CheckForCancel() Then GoTo done

                Next
                Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOW, False)
            Loop

            ' With a cutoff date, the blacklist and graylist flags are ignored. Without one, those
            ' two flags can combine.
            If localinhalerinfo.VerifyUseCutoff Then
                filterparams = "<cutoffdate>" & localinhalerinfo.VerifyCutoffDate & "</cutoffdate>"
            Else
                If localinhalerinfo.VerifyBlacklist Then
                    filterparams = "<blacklist>Y</blacklist>"
                    retries = 1
                End If
                If localinhalerinfo.VerifyGrayList Then
                    filterparams &= "<graylist>Y</graylist>"
                    retries = 1
                End If
            End If

            ' A retries element is added only when the setting differs from 10.
            If localinhalerinfo.VerifyRetries <> 10 Then
                filterparams &= "<retries>" & Val(localinhalerinfo.VerifyRetries) & "</retries>"
            End If


            xmlinput = "<ACTION>VERIFYLIST</ACTION>" & vbCrLf &
            "<Sender>" & vbCrLf &
            "<Id>" & localinhalerinfo.DatabaseId & "</Id>" & vbCrLf &
            "<Credential type=""clear"">" & localinhalerinfo.DatabasePassword & "</Credential>" & vbCrLf &
            "<Username>" & localinhalerinfo.DatabaseUser & "</Username><webtoken>" & localinhalerinfo.WebToken & "</webtoken>" & vbCrLf &
            "</Sender>" & additionalparameters & filterparams & vbCrLf

            displaystatus.StatusUpdate(0) = "Retriving list of emails from server"

            xmloutput = PostXMLData(xmlinput, localinhalerinfo.DatabaseURL & "/pcrbin/inhale2.exe", 60)

            displaystatus.StatusUpdate(0) = "Processing List"


            ' A missing totalcount gives Val("") = 0, so the previously stored total is kept.
            processcount = Val(ParseXML("totalcount", xmloutput, Nothing, ""))

            'Write final count to verify percentage progress
            If processcount > 0 Then
                displaystatus.TotalCount(0) = processcount
            End If

            'Copy email list to verify
            xmllist = Split(xmloutput, vbCrLf)

            displaystatus.VerifyEmailAddress(0) = localinhalerinfo.VerifyEmailAddress
            displaystatus.VerifyDomainName(0) = localinhalerinfo.VerifyDomainName

            'Filter out recently verified
            For i = LBound(xmllist) To Ubound(xmllist)
                ' Lines without an item element give an empty string and are skipped. Example:
                ' with retries = 3, an address with hash count 2 is queued, while one with count 3
                ' is not.
                currentemail = ParseXML("item", xmllist(i), Nothing, "")
                If Len(currentemail) > 0 Then
                    If Val(Lookup_Hash(currentemail)) < retries Then 'Modified for retries
                        x.Add(currentemail)
                    End If
                End If
            Next

            'Return if no more emails to verify
            If x.Count = 0 Then
                ' An empty list makes this call return False, which ends the loop in Execute.
                displaystatus.StatusUpdate(0) = "Finished"
                Return False
            End If

            displaystatus.StatusUpdate(0) = "Processing List of " & x.Count

            displaystatus.verifydata = x.ToArray
            ' Pads the list, or truncates it, to 1001 slots. Padding slots hold Nothing, so Len is
            ' 0 and workers skip them. Addresses past index 1000 are neither verified nor hashed
            ' in this group.
            ReDim Preserve displaystatus.verifydata(group_size)

            ' i runs 0, 10, …, 1000, but the guard starts threads only up to 990, giving 100
            ' workers named VRFY0 to VRFY990. Slot 1000 is never given to a worker. Each thread
            ' name carries its start index, which Run_Verify parses.
            For i = 0 To group_size Step 10
                If i <= 10 * 99 Then
                    Dim t As New System.Threading.Thread(AddressOf Run_Verify)
                    t.IsBackground = True
                    t.Name = "VRFY" & i
                    t.Start(displaystatus)
                Else
                    'max threads
                End If
                Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOW, False)
            Next


            'Wait for all threads to stop
            Do Until UpdateThreadStatus(displaystatus)
                ' Polls every 100 ms until all 100 inprocess slots read DONE.
                Sleep(100)
            Loop
            If CheckForCancel() Then GoTo done

            'Compile verify email list: one item for each address of this group
            For i = 0 To Math.Min(x.Count, group_size) - 1
                ' Counting each sent address here is what lets the next fetch filter out addresses
                ' that reached the retry limit. Items are numbered from item1.
                PopulateHash(displaystatus.verifyid(i))
                pcrhtm.Send("<item" & i + 1 & ">" &
                            "<id>" & displaystatus.verifyid(i) & "</id>" &
                            "<rslt>" & AbbrStatus(displaystatus.verifyresult(i)) & "</rslt>" &
                            "</item" & i + 1 & ">", vbCrLf)
                sentcount += 1
            Next

            'Send verify result group to hq
            xmlinput = "<ACTION>VERIFYUPDATE</ACTION>" & vbCrLf &
            "<Sender>" & vbCrLf &
            "<Id>" & localinhalerinfo.DatabaseId & "</Id>" & vbCrLf &
            "<Credential type=""clear"">" & localinhalerinfo.DatabasePassword & "</Credential>" & vbCrLf &
            "<Username>" & localinhalerinfo.DatabaseUser & "</Username><webtoken>" & localinhalerinfo.WebToken & "</webtoken><Payload>" & vbCrLf &
            pcrhtm.HTMLsource & "</Payload>" & vbCrLf &
            "</Sender>" & filterparams & vbCrLf
            displaystatus.StatusUpdate(0) = "Sending verified email group to server"

            ' The server's reply is not examined. ProcessedCount then grows by the number of items
            ' sent.
            xmloutput = PostXMLData(xmlinput, localinhalerinfo.DatabaseURL & "/pcrbin/inhale2.exe", 60)

            'count messages verified
            displaystatus.ProcessedCount(0) = displaystatus.ProcessedCount(0) + sentcount
            displaystatus.StatusUpdate(0) = "Group Complete"

        Catch ex As Exception
            ' After an error is shown, the function still returns True, so Execute goes on to
            ' fetch another group.
            MsgBox(Err.Description)
        End Try
        Return True
done:
    End Function


    ''' <summary>
    ''' The loop exits early at the first slot not marked DONE. With no early exit, i ends at Ubound
    ''' + 1, which is the only case that returns True.
    ''' </summary>
    Public Function UpdateThreadStatus(ByVal runstatus As clsEmlProcessInfo) As Boolean
        Dim i As Integer
        Dim alldone As Boolean = False
        For i = LBound(runstatus.threadstatus) To Ubound(runstatus.threadstatus)
            If runstatus.inprocess(i) <> "DONE" Then Exit For
        Next

        If i > Ubound(runstatus.threadstatus) Then

            alldone = True
        End If
        Return alldone
    End Function

    ''' <summary>
    ''' The worker takes its start index j from the thread name after the "VRFY" prefix. Example:
    ''' VRFY230 gives j = 230, slot i = 23, and addresses 230 to 239. j is always a multiple of 10,
    ''' so j / 10 converts to an exact Integer.
    ''' </summary>
    Public Function Run_Verify(ByVal startupparams As clsEmlProcessInfo) As Integer
        Dim verify As New clsEmlVerify
        Dim i As Integer
        Dim j As Integer

        j = CInt(Mid(System.Threading.Thread.CurrentThread.Name, 5))
        i = j / 10
        startupparams.threads(i) = System.Threading.Thread.CurrentThread
        Dim threadcount As Integer

        Try
            For threadno As Integer = j To j + 9
                threadcount += 1
                If Len(startupparams.verifydata(threadno)) > 0 Then
                    Dim targetem As String
                    targetem = startupparams.verifydata(threadno)
                    startupparams.verifyid(threadno) = targetem

                    Dim verifyout As String = ""

                    verifyout = verify.Check_Email(targetem, startupparams.VerifyEmailAddress(0), startupparams.VerifyDomainName(0), False)
                    ' Appends the address's position within the worker and its code, so the third
                    ' address found good adds ".3GOOD".
                    startupparams.threadprogress(i) = startupparams.threadprogress(i) & "." & threadcount & AbbrStatus(verifyout)

                    startupparams.verifyresult(threadno) = verifyout


                End If
                ' Cancel is checked after every address, so a worker stops within one
                ' verification.
                If CheckForCancel() Then Exit For
            Next

        Catch ex As Exception
        Finally
            ' Marking DONE in Finally ensures the coordinator's wait loop ends even if a check
            ' throws.
            startupparams.inprocess(i) = "DONE"
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the cancel flag is set. Otherwise it falls through to the default
    ''' False.
    ''' </summary>
    Public Function CheckForCancel() As Boolean
        Try
            If displaystatus.Cancelled(0) = True Then
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' These four-letter codes go into each item's rslt element and into threadprogress. Any value
    ''' not listed maps to UNKN.
    ''' </summary>
    Function AbbrStatus(statusenum As Integer) As String
        Select Case statusenum
            Case clsEmlVerify.eEMAIL_ADDRESS_VERIFY.BAD_EMAIL
                Return "BADM"
            Case clsEmlVerify.eEMAIL_ADDRESS_VERIFY.GOOD_EMAIL
                Return "GOOD"
            Case clsEmlVerify.eEMAIL_ADDRESS_VERIFY.GREYLISTED_EMAIL
                Return "GRAY"
            Case clsEmlVerify.eEMAIL_ADDRESS_VERIFY.BAD_MX
                Return "MXNG"
            Case clsEmlVerify.eEMAIL_ADDRESS_VERIFY.BLACKLIST
                Return "SBLK"
            Case clsEmlVerify.eEMAIL_ADDRESS_VERIFY.BADCONNECTION
                Return "CCON"
            Case clsEmlVerify.eEMAIL_ADDRESS_VERIFY.MALFORMED
                Return "MALF"
            Case Else
                Return "UNKN"
        End Select
    End Function
    ''' <summary>
    ''' Adds the address with count 1 the first time, then increments it. Any exception is
    ''' swallowed, including the one a Nothing key raises in a Hashtable.
    ''' </summary>
    Public Sub PopulateHash(email As String)
        Try

            If displaystatus.VerifyHash.Contains(email) Then
                displaystatus.VerifyHash(email) += 1
            Else
                displaystatus.VerifyHash.Add(email, 1)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored count, or 0 for an unseen address. The count is compared with the retry
    ''' limit when filtering a fetched list.
    ''' </summary>
    Function Lookup_Hash(email As String) As Integer
        Try
            If displaystatus.VerifyHash.Contains(email) Then
                Return displaystatus.VerifyHash(email)
            Else
                Return 0
            End If
        Catch

        End Try
    End Function

End Class
