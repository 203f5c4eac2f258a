Imports System.Threading
Imports Inhaler3.Ns_Common



Module modInhalerRun

    ''' <summary>
    ''' Outcomes of importing one item; clsInhaleResult ranks them so the strongest reported outcome
    ''' wins.
    ''' </summary>
    Public Enum INHALE_RESULTS
        Inhaled_ERROR = -1
        Inhaled_UNKNOWN = 0
        Inhaled_GOOD = 1
        Inhaled_DUPL = 2
        Inhaled_BAD = 3

    End Enum

    ''' <summary>
    ''' Settings for one import run: the File fields drive the file importer and the Email fields
    ''' the mail importer chosen in Inhale_Documents; Inhale_All builds one of these per enabled
    ''' filter.
    ''' </summary>
    Friend Class clsInhalerInfoStructure
        Public DatabaseId As String
        Public DatabaseUser As String
        Public AssignedUser As String
        Public DatabasePassword As String
        Public WebToken As String
        Public DatabaseURL As String

        Public RecurseModeFile As Boolean
        Public InhaleFolderFile As String
        Public InhaleTypeFile As String
        Public IntlModeFile As String

        Public RecurseModeEmail As Boolean
        Public InhaleFolderEmail As String
        Public InhaleTypeEmail As String
        Public IntlmodeEmail As String
        Public CheckEmail As Boolean

        Public CurrentInhaleType As String

        'verify section
        Public VerifyEmailAddress As String
        Public VerifyDomainName As String    'domain part of the email address
        Public VerifyBlacklist As Boolean
        Public VerifyGrayList As Boolean
        Public VerifyRetries As Integer
        Public VerifyCutoffDate As DateTime
        Public VerifyUseCutoff As Boolean

        Public Rollup As String
    End Class


    ''' <summary>
    ''' Runs the file importer when InhaleTypeFile is "file", then the mail importer matching
    ''' InhaleTypeEmail, both compared in lower case; unknown or empty types run nothing. An
    ''' exception from the file importer is logged and the mail importer is skipped for this call.
    ''' </summary>
    Public Sub Inhale_Documents(localinhalerinfo As clsInhalerInfoStructure)
        Try

            Select Case LCase(localinhalerinfo.InhaleTypeFile)
                Case "file"
                    Dim FileHarvest As New clsImporterFILE
                    FileHarvest.Execute(localinhalerinfo)

            End Select


            Select Case LCase(localinhalerinfo.InhaleTypeEmail)
                Case "mapi compatible"
                    Dim EmailHarvestMapi As New clsImporterMAPI
                    EmailHarvestMapi.Execute(localinhalerinfo)
                    EmailHarvestMapi = Nothing

                Case "outlook"
                    Dim EmailHarvestOutlook As New clsImporterOUTLOOK
                    EmailHarvestOutlook.Execute(localinhalerinfo)
                    EmailHarvestOutlook = Nothing

                Case "pcr mail"
                    Dim EmailHarvestPCRMail As New clsImporterPCRMAIL
                    EmailHarvestPCRMail.Execute(localinhalerinfo)
                    EmailHarvestPCRMail = Nothing

            End Select

        Catch
            statusUpdater.UpdateActivityLog("ERROR: Sub Inhale_Documents " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Imports with the given settings first, then, when mainMonitorRules is set, once more for
    ''' each filter string in emailFilters.
    ''' </summary>
    Public Sub Inhale_All(localinhalerinfo As clsInhalerInfoStructure)
        Dim INDEX As Integer
        Try

            'always do the current filter
            Inhale_Documents(localinhalerinfo)


            If mainMonitorRules Then

                'This compares the current alpha filter with the rows
                'from the alpha grid and calls pipeline if necessary
                Dim thisfilter As String
                Dim tempinhalerinfo As clsInhalerInfoStructure
                For INDEX = LBound(emailFilters) To Ubound(emailFilters)
                    thisfilter = Trim(emailFilters(INDEX))
                    ' Filters that are empty or have ENABLED set to "N" are skipped; Or evaluates
                    ' both sides, so ParseXML also runs on an empty filter.
                    If ParseXML("ENABLED", thisfilter, Nothing, "") = "N" Or Len(thisfilter) = 0 Then GoTo skipthis


                    tempinhalerinfo = New modInhalerRun.clsInhalerInfoStructure
                    tempinhalerinfo.CheckEmail = localinhalerinfo.CheckEmail

                    ' A filter without a URL reuses the connection and credentials of the
                    ' passed-in settings; one with a URL brings its own.
                    If Len(ParseXML("URL", thisfilter, Nothing, "")) = 0 Then
                        'this type of record has no db
                        tempinhalerinfo.DatabaseURL = localinhalerinfo.DatabaseURL
                        tempinhalerinfo.DatabaseUser = localinhalerinfo.DatabaseUser
                        tempinhalerinfo.DatabasePassword = localinhalerinfo.DatabasePassword
                        tempinhalerinfo.WebToken = localinhalerinfo.WebToken
                        tempinhalerinfo.DatabaseId = localinhalerinfo.DatabaseId
                        tempinhalerinfo.Rollup = localinhalerinfo.Rollup
                    Else

                        tempinhalerinfo.DatabaseId = ParseXML("DATABASE", thisfilter, Nothing, "")
                        tempinhalerinfo.DatabaseUser = ParseXML("USERNAME", thisfilter, Nothing, "")
                        ' Password and web token are held as Base64 of StrEncode output made with
                        ' this same key, so they are unpacked in reverse: Base64 first, then
                        ' StrDecode.
                        tempinhalerinfo.DatabasePassword = StrDecode(DecodeBase64(ParseXML("PASSWORD", thisfilter, Nothing, "")), 272808307, True)
                        tempinhalerinfo.WebToken = StrDecode(DecodeBase64(ParseXML("WEBTOKEN", thisfilter, Nothing, "")), 272808307, True)
                        tempinhalerinfo.DatabaseURL = ParseXML("URL", thisfilter, Nothing, "")
                    End If
                    tempinhalerinfo.InhaleFolderEmail = ParseXML("FOLDER", thisfilter, Nothing, "")
                    tempinhalerinfo.InhaleFolderFile = ParseXML("DIR", thisfilter, Nothing, "")
                    tempinhalerinfo.AssignedUser = ParseXML("ASSIGN", thisfilter, Nothing, "")
                    ' Takes the filter's ROLLUP value, replacing any Rollup copied above.
                    tempinhalerinfo.Rollup = ParseXML("ROLLUP", thisfilter, Nothing, "")
                    ' Recursion stays at its default False unless the tag is exactly "Y".
                    If ParseXML("MRECURSE", thisfilter, Nothing, "") = "Y" Then tempinhalerinfo.RecurseModeEmail = True
                    If ParseXML("RECURSE", thisfilter, Nothing, "") = "Y" Then tempinhalerinfo.RecurseModeFile = True
                    tempinhalerinfo.InhaleTypeEmail = ParseXML("MAILTYPE", thisfilter, Nothing, "")
                    ' Set for every filter, so each enabled filter also runs the file importer
                    ' over its DIR folder.
                    tempinhalerinfo.InhaleTypeFile = "FILE"
                    tempinhalerinfo.IntlModeFile = ParseXML("INTLFILE", thisfilter, Nothing, "")
                    tempinhalerinfo.IntlmodeEmail = ParseXML("INTLMAIL", thisfilter, Nothing, "")
                    Inhale_Documents(tempinhalerinfo)

                    tempinhalerinfo = Nothing
skipthis:
                Next
            End If

            ' Reached only when no exception escapes; on the Catch path TimerStatus keeps its last
            ' value.
            statusUpdater.TimerStatus = clsStatusUpdater.InhstatusEnum.idle

        Catch
            statusUpdater.UpdateActivityLog("ERROR: Sub Inhale_All " & Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Holds the form controls and counters that report progress; this module reaches it through
    ''' statusUpdater.
    ''' </summary>
    Friend Class clsStatusUpdater

        Public StatusBar As ToolStripStatusLabel
        Public ResumePreview As TextBox
        Public ActivityLog As ListBox

        Public CurrentStatus, TimerStatus As InhstatusEnum

        Public InhaleCount, DuplicateCount, BadCount As Integer

        Public Runningthread As Thread
        Public Lastentry As String

        Public Sub UpdateStatus(ByVal message As String)
            StatusBar.Text = message
        End Sub

        Public Sub UpdateActivityLog(ByVal logentry As String)

            ' Only ERROR and NOTICE entries are de-duplicated, and only against the entry just
            ' before: Lastentry changes on every entry, so "ERROR x", "info", "ERROR x" logs all
            ' three.
            If Left(logentry, 5) = "ERROR" Or Left(logentry, 6) = "NOTICE" Then
                If logentry = Lastentry Then
                    Exit Sub
                End If
            End If

            Dim timestamp As String
            timestamp = Now & " " & logentry

            Try
                ' Appends the line to the file at strErrorLog_Loc unless rulesMapidisable is set;
                ' file and list failures are swallowed so logging does not throw from these
                ' blocks.
                If Not rulesMapidisable Then My.Computer.FileSystem.WriteAllText(strErrorLog_Loc, timestamp & vbNewLine, True)
            Catch
            End Try
            Lastentry = logentry

            Try
                ActivityLog.Items.Add(timestamp)
            Catch

            End Try

        End Sub

        Sub UpdateResumePreview(ByVal resumetext As String)
            Try
                ResumePreview.Text = resumetext
            Catch

            End Try

        End Sub

        Public Enum InhstatusEnum
            idle
            importingFILE
            importingOUTLOOK
            importingMAPI
            importingPCRMAIL
            ImportingGENERAL = 99
        End Enum


        ''' <summary>
        ''' Works through statusUpdater rather than Me, so calling it on another instance still
        ''' resets statusUpdater.
        ''' </summary>
        Sub ResetStatus()
            Try
                statusUpdater.UpdateResumePreview("")
                statusUpdater.UpdateStatus("Status: Idle")
                statusUpdater.CurrentStatus = clsStatusUpdater.InhstatusEnum.idle
                statusUpdater.InhaleCount = 0
                statusUpdater.BadCount = 0
                statusUpdater.DuplicateCount = 0
            Catch

            End Try
        End Sub
    End Class

    Friend Class clsInhaleResult

        Public CurrentInhaleResult As INHALE_RESULTS

        ''' <summary>
        ''' Keeps the strongest outcome since the last Reset, ranked ERROR over DUPL over GOOD over
        ''' BAD over UNKNOWN; reporting UNKNOWN changes nothing. For example BAD, GOOD, BAD leaves
        ''' GOOD, and GOOD then DUPL leaves DUPL.
        ''' </summary>
        Public Sub UpdateCurrentStatus(ByVal newstatus As INHALE_RESULTS)
            Try
                'last error is always error
                If newstatus = INHALE_RESULTS.Inhaled_ERROR Then
                    CurrentInhaleResult = INHALE_RESULTS.Inhaled_ERROR
                End If

                'if this is an error, get out
                If CurrentInhaleResult = INHALE_RESULTS.Inhaled_ERROR Then Exit Sub

                'duplicate cannot change
                If CurrentInhaleResult = INHALE_RESULTS.Inhaled_DUPL Then Exit Sub

                'last duplicate is always dup
                If newstatus = INHALE_RESULTS.Inhaled_DUPL Then
                    CurrentInhaleResult = INHALE_RESULTS.Inhaled_DUPL
                    Exit Sub
                End If

                'first record flagged good sets val to good
                If newstatus = INHALE_RESULTS.Inhaled_GOOD Then
                    CurrentInhaleResult = INHALE_RESULTS.Inhaled_GOOD
                    Exit Sub
                End If

                'dont allow good to be overwritten
                If CurrentInhaleResult = INHALE_RESULTS.Inhaled_GOOD Then Exit Sub

                'sets unknown to bad
                If newstatus = INHALE_RESULTS.Inhaled_BAD And CurrentInhaleResult = INHALE_RESULTS.Inhaled_UNKNOWN Then
                    CurrentInhaleResult = INHALE_RESULTS.Inhaled_BAD
                    Exit Sub
                End If

            Catch

            End Try
        End Sub

        ''' <summary>
        ''' The only way back from ERROR or DUPL, so a new item starts from UNKNOWN only after this
        ''' call.
        ''' </summary>
        Public Sub Reset()
            CurrentInhaleResult = INHALE_RESULTS.Inhaled_UNKNOWN
        End Sub

    End Class


End Module
