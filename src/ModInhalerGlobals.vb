' Holds the program-wide settings and shared Outlook objects, with the routines that load, save
' and apply those settings when importing resumes from folders and mail. InitializeInhalerData
' reads two tag-based text files under inhaleruserpath into the public fields, then fills the
' import and email filter arrays from blocks nested in the rules file. WriteInhalerData and
' WriteInhalerRules rebuild the same files from the fields, so each tag read must keep a matching
' tag written. Match_Filter, Pull_Field and JobIdFromFolderName apply regular expressions to
' incoming text. The Outlook members create, reuse, watch and release COM objects that stay alive
' across calls.
Imports System.Runtime.InteropServices
Imports System.Text
Imports Inhaler3.Ns_Common
Imports Outlook = Microsoft.Office.Interop.Outlook

Module ModInhalerGlobals

    ''' <summary>
    ''' Logging sink for the Catch blocks below; InitializeInhalerData is the only routine here that
    ''' checks it for Nothing before logging, so the others assume it is already set.
    ''' </summary>
    Public statusUpdater As modInhalerRun.clsStatusUpdater

    ''' <summary>
    ''' Raw text of inhaler2.ini as last read or written, kept so that WriteInhalerData leaves it
    ''' equal to what is on disk.
    ''' </summary>
    Public settings As String
    Public demomode As String
    Public jobrun As Boolean
    Public allowunload As Boolean
    Public inhalerapppath As String
    Public inhaleruserpath As String
    ''' <summary>
    ''' Raw text of rules2.ini; the rules fields and the IMPORTSPECS, IMPORTFILTERS and EMAILFILTERS
    ''' blocks are all parsed from it.
    ''' </summary>
    Public impdata As String
    ''' <summary>
    ''' When True, WriteInhalerData returns without touching inhaler2.ini; WriteInhalerRules does
    ''' not check it.
    ''' </summary>
    Public writesuppress As Boolean
    Public mainconame As String
    Public maincoserial As String
    Public mainblResumeDir As String
    Public mainMonitorFolder As Boolean
    Public mainMonitorEmail As Boolean
    Public mainMonitorRules As Boolean
    Public mainmapifolder As String
    Public mainmapitype As String
    Public mainblRecurseFolders As Boolean
    Public mainblRecurseFoldersHD As Boolean
    Public mainmonitoringenabled As Boolean
    Public mainIntlFile As String
    Public mainIntlEmail As String
    Public mainPCRCompanyName As String
    Public mainPCRSerialNo As String

    ''' <summary>
    ''' Values from inhaler2.ini; the three password or token fields are held here in decoded form
    ''' and encoded again only when written.
    ''' </summary>
    Public configurl As String
    Public configlogin As String
    Public configdatabaseid As String
    Public configforcedownload As Boolean
    Public configmapipassword As String
    Public configmapiprofile As String
    Public configautolaunch As Boolean
    Public configuseproxyserver As Boolean
    Public configpassword As String
    Public configrollup As String
    Public configwebtoken As String

    ''' <summary>
    ''' Values from rules2.ini; boolean flags are stored on disk as 1 or 0, and any other text reads
    ''' back as False.
    ''' </summary>
    Public rulesblstoremailbody As Boolean
    Public rulesUseRulesOnly As Boolean
    Public rulesMapilog As String
    Public rulesMapidisable As Boolean
    Public rulesmoveInbox As Boolean
    Public rulesMinResumeSize As Integer
    Public rulesMaxResumeSize As Integer
    Public rulesblFName2PosID As Integer
    Public rulesignoreList As String
    Public rulesautoRespond As String
    Public rulesautorespondenable As Boolean
    Public rulesautorespfromaddress As String
    Public rulesautorespondsubj As String
    Public rulesautorespbody As String
    Public rulesautorespserver As String
    Public rulesblUseDocDate As Boolean
    Public rulesblIndexKeyWords As Boolean
    Public rulesblDupCheck As Integer
    Public rulessendreceive As Integer
    Public rulesmonitormins As Integer
    Public rulesoverwriteempty As Boolean

    Public Enum enumRuleSearchType
        subject = 1
        body = 2
    End Enum
    ''' <summary>
    ''' Shows the main form modally, so Main returns only after that form closes.
    ''' </summary>
    Public Sub Main()

        frmInhalerMain.ShowDialog()

    End Sub
    ''' <summary>
    ''' Returns the id of another process with the same name in the same Windows session, or 0 when
    ''' there is none, because the function value is never assigned on that path. Processes run by
    ''' other logged-on sessions are ignored. When several match, the last one in the array is
    ''' returned.
    ''' </summary>
    Public Function CheckForExistingInstance() As Integer

        Dim arrProcesses As Process()
        Dim objMainProcess As Process
        Dim intProcessID As Integer
        Dim n As Integer

        arrProcesses = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
        objMainProcess = Process.GetCurrentProcess

        If arrProcesses.Length > 1 Then
            For n = 0 To UBound(arrProcesses)
                If arrProcesses(n).Id <> objMainProcess.Id And arrProcesses(n).SessionId = objMainProcess.SessionId Then
                    intProcessID = arrProcesses(n).Id
                End If
            Next
            If intProcessID <> 0 Then MessageBox.Show("Another Instance of this process is already running", "Multiple Instances Forbidden", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            CheckForExistingInstance = intProcessID
        End If

    End Function
    ''' <summary>
    ''' Reads numbered blocks IMPORTFILTER0, IMPORTFILTER1 and so on from importfiltersxml until the
    ''' first number that is missing. n counts tag numbers and q counts filled slots. Example:
    ''' blocks 0 and 1 present and 2 absent gives two filters, in slots 0 and 1.
    ''' </summary>
    Private Sub LoadFilterArray()

        Try

            ' Cuts the array down to one slot before loading, so filters from an earlier load do
            ' not remain past the new count.
            ReDim Preserve importFilters(0)

            Dim strFilterString As String
            Dim n As Integer
            Dim q As Integer
            n = 0
            q = 0
            ' Non-empty seed so the loop runs at least once; the loop ends when ParseXML returns
            ' an empty string.
            strFilterString = "(Empty)"
            If importfiltersxml <> "" Then
                Do While strFilterString <> ""
                    strFilterString = ParseXML("IMPORTFILTER" & n, importfiltersxml,,)
                    If strFilterString <> "" Then
                        ReDim Preserve importFilters(q)
                        importFilters(q).name = ParseXML("Name", strFilterString,,)
                        importFilters(q).MustContain = ParseXML("MustContain", strFilterString,,)
                        importFilters(q).MayContain = ParseXML("Maycontain", strFilterString,,)
                        importFilters(q).Identification = ParseXML("Identification", strFilterString,,)
                        q = q + 1
                    End If
                    n = n + 1
                Loop
            End If

        Catch

            statusUpdater.UpdateActivityLog("ERROR: Sub LoadFilterArray " & Err.Description)

        End Try

    End Sub
    ''' <summary>
    ''' Must run before the Write routines, because they write the fields back exactly as they were
    ''' loaded. A missing or unreadable file leaves its text empty, so every field then takes the
    ''' default passed to ParseXML. The two filter loaders run last because they read the block
    ''' strings set here.
    ''' </summary>
    Public Sub InitializeInhalerData()

        Try

            Try

                settings = My.Computer.FileSystem.ReadAllText(inhaleruserpath & "\inhaler2.ini")

            Catch

                settings = ""

            End Try

            Try

                impdata = My.Computer.FileSystem.ReadAllText(inhaleruserpath & "\rules2.ini")

            Catch

                impdata = ""

            End Try
            ' Line breaks are removed from the nested blocks so they can be written back inside a
            ' single tag.
            importspecsxml = Replace(ParseXML("IMPORTSPECS", impdata, "", ""), vbCrLf, "")
            importfiltersxml = Replace(ParseXML("IMPORTFILTERS", impdata, "", ""), vbCrLf, "")
            emailspecsxml = Replace(ParseXML("EMAILFILTERS", impdata, "", ""), vbCrLf, "")

            configurl = ParseXML("URL", settings)
            configlogin = ParseXML("LOGIN", settings, "ADMIN")
            configmapiprofile = ParseXML("MAPIPROFILE", settings)
            ' Stored secrets are Base64 text of StrEncode output. The numeric argument must stay
            ' the same as the one in WriteInhalerData and WriteInhalerRules' sibling calls, or
            ' values already saved will no longer decode.
            configmapipassword = StrDecode(DecodeBase64(ParseXML("MAPIPASSWORD", settings)), 272808307, False)
            configforcedownload = IIf(Val(ParseXML("FORCE", settings)) = 1, True, False)
            configautolaunch = IIf(Val(ParseXML("AUTO", settings)) = 1, True, False)
            configdatabaseid = ParseXML("DBID", settings)
            ' The 1 or 0 result is converted to the Boolean field.
            configuseproxyserver = IIf(Val(ParseXML("PROXY", settings)) = 1, 1, 0)
            configpassword = StrDecode(DecodeBase64(ParseXML("PASSWORD", settings)), 272808307, False)
            configwebtoken = StrDecode(DecodeBase64(ParseXML("WEBTOKEN", settings)), 272808307, False)
            configrollup = ParseXML("ROLLUP", settings)

            ' USERNAME and SERIALNO are read twice, into two pairs of fields; only
            ' mainPCRCompanyName and mainPCRSerialNo are written back.
            mainconame = ParseXML("USERNAME", settings, "")
            maincoserial = ParseXML("SERIALNO", settings, "")

            mainblRecurseFolders = IIf(Val(ParseXML("RECURSE", settings)) = 1, True, False)
            mainblRecurseFoldersHD = IIf(Val(ParseXML("RECURSEHD", settings)) = 1, True, False)
            mainblResumeDir = ParseXML("IMPORTPATH", settings)
            mainMonitorFolder = (Val(ParseXML("MONITORDIR", settings)) <> 0)
            mainMonitorEmail = (Val(ParseXML("MONITORMAPI", settings)) <> 0)
            mainmapitype = ParseXML("MAPITYPE", settings, "")
            mainmapifolder = ParseXML("MAPIFOLDER", settings)
            mainPCRCompanyName = ParseXML("USERNAME", settings)
            mainPCRSerialNo = ParseXML("SERIALNO", settings)
            mainmonitoringenabled = IIf(Val(ParseXML("START", settings)) = 1, True, False)

            mainIntlFile = ParseXML("INTLFILE", settings)
            mainIntlEmail = ParseXML("INTLMAIL", settings)
            mainMonitorRules = IIf(Val(ParseXML("MONITORRULES", settings)) = 1, True, False)

            rulesignoreList = Replace(ParseXML("IGNORELIST", impdata, "", ""), vbCrLf, "")
            rulesblIndexKeyWords = IIf(Val(ParseXML("INDEXKW", impdata)) = 1, True, False)
            rulesblUseDocDate = IIf(Val(ParseXML("USEDOCDATE", impdata)) = 1, True, False)
            ' Duplicate checking defaults to 1 when the tag is absent; the resume size limits fall
            ' back to 600000 and 2000.
            rulesblDupCheck = Val(ParseXML("DUPCHECK", impdata, "1"))
            rulesblFName2PosID = Val(ParseXML("FNAME2POSID", impdata))
            rulesblstoremailbody = IIf(Val(ParseXML("STOREMAILBODY", impdata)) = 1, True, False)

            rulesMaxResumeSize = Val(ParseXML("MAXRESUMESIZE", impdata, "600000"))
            rulesMinResumeSize = Val(ParseXML("MINRESUMESIZE", impdata, "2000"))
            ' The default log path is the lower-cased user folder plus "\inhaler".
            rulesMapilog = ParseXML("LOGPATH", impdata, LCase(CheckPath(inhaleruserpath)) & "\inhaler")
            rulesMapidisable = IIf(Val(ParseXML("DISABLELOG", impdata)) = 1, True, False)
            rulesmoveInbox = IIf(Val(ParseXML("MOVEINBOX", impdata)) = 1, True, False)
            rulesUseRulesOnly = IIf(Val(ParseXML("RULESONLY", impdata)) = 1, True, False)
            rulessendreceive = Val(ParseXML("SENDRECEIVE", impdata))

            rulesmonitormins = Val(ParseXML("MONITORMINS", impdata))
            rulesoverwriteempty = IIf(Val(ParseXML("OVERWRITEEMPTY", impdata)) = 1, True, False)

            ' A missing, zero or negative MONITORMINS becomes 15 minutes, so the timer gets 15 ×
            ' 60000 = 900000 ms. This also keeps the Interval from being set to zero.
            If rulesmonitormins < 1 Then rulesmonitormins = 15
            frmInhalerMain.Timer1.Interval = rulesmonitormins * 60000

            ' The auto-respond settings are a nested block; its inner tags are parsed from that
            ' block rather than from the whole file.
            rulesautoRespond = Replace(ParseXML("AUTORESPOND", impdata, "", ""), vbCrLf, "")
            rulesautorespondenable = IIf(Val(ParseXML("ENABLE", rulesautoRespond)) = 1, True, False)
            rulesautorespfromaddress = ParseXML("AUTOFROM", rulesautoRespond)
            rulesautorespondsubj = ParseXML("AUTOSUBJECT", rulesautoRespond)
            rulesautorespbody = ParseXML("AUTOBODY", rulesautoRespond)
            rulesautorespserver = ParseXML("SERVER", rulesautoRespond)

            LoadFilterArray()
            LoadEmailArray()

        Catch

            ' This may run before statusUpdater exists, so errors fall back to a message box.
            If statusUpdater Is Nothing Then
                MsgBox("ERROR: Sub InitializeInhalerData " & Err.Number & ": " & Err.Description, MsgBoxStyle.OkOnly, Nothing)
            Else
                statusUpdater.UpdateActivityLog("ERROR: Sub InitializeInhalerData " & Err.Description)
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds inhaler2.ini from the fields as one tag per value, overwriting the file. Flags
    ''' become 1 or 0, which matches the Val(...) = 1 and &lt;&gt; 0 tests used when loading.
    ''' </summary>
    Public Sub WriteInhalerData()

        Dim script As New codebloc

        Try

            If writesuppress = True Then Exit Sub

            ' The TAB and SHOWCONFIG tags are written with fixed values and are not loaded by
            ' InitializeInhalerData.
            Call script.Send("<TAB>0</TAB>", vbNewLine)
            Call script.Send("<URL>" & configurl & "</URL>", vbNewLine)
            Call script.Send("<LOGIN>" & configlogin & "</LOGIN>", vbNewLine)
            Call script.Send("<PASSWORD>" & EncodeBase64(StrEncode(configpassword, 272808307, False)) & "</PASSWORD>", vbNewLine)
            Call script.Send("<WEBTOKEN>" & EncodeBase64(StrEncode(configwebtoken, 272808307, False)) & "</WEBTOKEN>", vbNewLine)
            Call script.Send("<MAPIPROFILE>" & configmapiprofile & "</MAPIPROFILE>" & vbNewLine, vbNewLine)
            Call script.Send("<MAPIPASSWORD>" & EncodeBase64(StrEncode(configmapipassword, 272808307, False)) & "</MAPIPASSWORD>", vbNewLine)
            Call script.Send("<FORCE>" & IIf(configforcedownload, 1, 0) & "</FORCE>", vbNewLine)
            Call script.Send("<START>" & IIf(mainmonitoringenabled, 1, 0) & "</START>", vbNewLine)
            Call script.Send("<AUTO>" & IIf(configautolaunch, 1, 0) & "</AUTO>", vbNewLine)
            Call script.Send("<DBID>" & configdatabaseid & "</DBID>", vbNewLine)
            Call script.Send("<SHOWCONFIG>YES</SHOWCONFIG>", vbNewLine)
            Call script.Send("<IMPORTPATH>" & mainblResumeDir & "</IMPORTPATH>", vbNewLine)
            Call script.Send("<PROXY>" & IIf(configuseproxyserver, 1, 0) & "</PROXY>", vbNewLine)
            Call script.Send("<MAPITYPE>" & mainmapitype & "</MAPITYPE>", vbNewLine)
            Call script.Send("<MAPIFOLDER>" & mainmapifolder & "</MAPIFOLDER>", vbNewLine)
            Call script.Send("<MONITORMAPI>" & IIf(mainMonitorEmail, 1, 0) & "</MONITORMAPI>", vbNewLine)
            Call script.Send("<MONITORDIR>" & IIf(mainMonitorFolder, 1, 0) & "</MONITORDIR>", vbNewLine)
            Call script.Send("<RECURSE>" & IIf(mainblRecurseFolders, "1", "0") & "</RECURSE>", vbNewLine)
            Call script.Send("<RECURSEHD>" & IIf(mainblRecurseFoldersHD, "1", "0") & "</RECURSEHD>", vbNewLine)
            Call script.Send("<INTLFILE>" & mainIntlFile & "</INTLFILE>", vbNewLine)
            Call script.Send("<INTLMAIL>" & mainIntlEmail & "</INTLMAIL>", vbNewLine)
            Call script.Send("<MONITORRULES>" & IIf(mainMonitorRules, "1", "0") & "</MONITORRULES>", vbNewLine)
            Call script.Send("<USERNAME>" & mainPCRCompanyName & "</USERNAME>", vbNewLine)
            Call script.Send("<SERIALNO>" & mainPCRSerialNo & "</SERIALNO>", vbNewLine)
            Call script.Send("<ROLLUP>" & configrollup & "</ROLLUP>", vbNewLine)

            ' The new text also replaces settings in memory, keeping it in step with the file.
            settings = script.HTMLsource
            My.Computer.FileSystem.WriteAllText(inhaleruserpath & "\inhaler2.ini", settings, False)

        Catch

            statusUpdater.UpdateActivityLog("ERROR: Sub WriteInhalerData " & Err.Description)

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds rules2.ini from the rules fields and the three filter blocks, overwriting the file.
    ''' Unlike WriteInhalerData, it ignores writesuppress.
    ''' </summary>
    Public Sub WriteInhalerRules()

        Dim script As New codebloc

        Try

            Call script.Send("<MINRESUMESIZE>" & rulesMinResumeSize & "</MINRESUMESIZE>", vbNewLine)
            Call script.Send("<MAXRESUMESIZE>" & rulesMaxResumeSize & "</MAXRESUMESIZE>", vbNewLine)
            Call script.Send("<LOGPATH>" & rulesMapilog & "</LOGPATH>", vbNewLine)
            Call script.Send("<DISABLELOG>" & IIf(rulesMapidisable, 1, 0) & "</DISABLELOG>", vbNewLine)
            Call script.Send("<MOVEINBOX>" & IIf(rulesmoveInbox, 1, 0) & "</MOVEINBOX>", vbNewLine)
            Call script.Send("<INDEXKW>" & IIf(rulesblIndexKeyWords, "1", "0") & "</INDEXKW>", vbNewLine)
            Call script.Send("<USEDOCDATE>" & IIf(rulesblUseDocDate, "1", "0") & "</USEDOCDATE>", vbNewLine)
            Call script.Send("<DUPCHECK>" & rulesblDupCheck & "</DUPCHECK>", vbNewLine)
            Call script.Send("<FNAME2POSID>" & rulesblFName2PosID & "</FNAME2POSID>", vbNewLine)
            Call script.Send("<STOREMAILBODY>" & IIf(rulesblstoremailbody, "1", "0") & "</STOREMAILBODY>", vbNewLine)
            Call script.Send("<RECURSE>" & IIf(mainblRecurseFolders, "1", "0") & "</RECURSE>", vbNewLine)
            Call script.Send("<RECURSEHD>" & IIf(mainblRecurseFoldersHD, "1", "0") & "</RECURSEHD>", vbNewLine)
            Call script.Send("<IGNORELIST>" & rulesignoreList & "</IGNORELIST>", vbNewLine)
            Call script.Send("<MONITORMINS>" & rulesmonitormins & "</MONITORMINS>", vbNewLine)
            ' False is written as an empty tag; Val("") is 0, so it reads back as False.
            Call script.Send("<OVERWRITEEMPTY>" & IIf(rulesoverwriteempty, "1", "") & "</OVERWRITEEMPTY>", vbNewLine)
            ' Written as one nested block, matching how InitializeInhalerData first extracts
            ' AUTORESPOND and then reads ENABLE, AUTOFROM, AUTOSUBJECT, AUTOBODY and SERVER from
            ' it.
            Call script.Send("<AUTORESPOND>" & "<ENABLE>" & IIf(rulesautorespondenable, 1, 0) & "</ENABLE>" & vbNewLine & "<AUTOFROM>" & rulesautorespfromaddress & "</AUTOFROM>" & vbNewLine & "<AUTOSUBJECT>" & rulesautorespondsubj & "</AUTOSUBJECT>" & vbNewLine & "<AUTOBODY>" & rulesautorespbody & "</AUTOBODY>" & vbNewLine & "<SERVER>" & rulesautorespserver & "</SERVER>" & "</AUTORESPOND>", vbNewLine)
            ' The filter blocks are written back as the strings held in memory, so edits to
            ' importFilters or emailFilters persist only if these strings were updated too.
            Call script.Send("<IMPORTSPECS>" & importspecsxml & "</IMPORTSPECS>", vbNewLine)
            Call script.Send("<IMPORTFILTERS>" & importfiltersxml & "</IMPORTFILTERS>", vbNewLine)
            Call script.Send("<EMAILFILTERS>" & emailspecsxml & "</EMAILFILTERS>", vbNewLine)
            Call script.Send("<RULESONLY>" & IIf(rulesUseRulesOnly, "1", "0") & "</RULESONLY>", vbNewLine)
            Call script.Send("<SENDRECEIVE>" & rulessendreceive & "</SENDRECEIVE>", vbNewLine)

            My.Computer.FileSystem.WriteAllText(inhaleruserpath & "\rules2.ini", script.HTMLsource, False)

        Catch

            statusUpdater.UpdateActivityLog("ERROR: Sub WriteInhalerRules " & Err.Description)

        End Try

    End Sub
    ''' <summary>
    ''' Returns the index of the first import filter whose MayContain terms match filtersearch, or
    ''' -1 when none match or an error occurs. Filters with an empty MayContain are skipped. Each
    ''' term is escaped by FixRegEx, so it matches as literal text, ignoring case.
    ''' </summary>
    Public Function Match_Filter(ByVal filtersearch As String) As Integer

        Dim i As Integer
        Dim ss As Integer
        Dim regex As New RegExp
        Dim out As Integer = 0
        Dim xx() As String = Nothing
        Dim e As String
        Dim match As Boolean = False
        Dim filterarraymatch As Integer = -1
        Dim allterms As Boolean = False

        Try

            If (UBound(importFilters) = -1) Then Return -1
            For i = 0 To UBound(importFilters)
                e = importFilters(i).MayContain
                If (Len(e) > 0 And Len(filtersearch) > 0) Then
                    If (InStr(1, e, ";", CompareMethod.Text) > 0) Then
                        allterms = True
                    Else
                        allterms = False
                    End If

                    ' With ';' separators every non-blank term must match (AND); the first term
                    ' that does not rejects this filter.
                    If (allterms) Then
                        xx = Split(e, ";")
                        For ss = LBound(xx) To UBound(xx)
                            If (Len(Trim(xx(ss))) > 0) Then
                                out = regex.RegMatch(0, filtersearch, "/" & FixRegEx(xx(ss)) & "/i")
                                If (out > -1) Then match = True
                                If (out = -1) Then match = False : Exit For
                            End If
                        Next
                        If (match = True) Then filterarraymatch = i
                    Else
                        ' Without a semicolon, the terms are comma-separated alternatives (OR):
                        ' the first term found selects this filter. Example: "sales,manager"
                        ' matches "Sales Rep" through its first term.
                        xx = Split(e, ",")
                        match = False
                        For ss = LBound(xx) To UBound(xx)
                            If (Len(Trim(xx(ss))) > 0) Then
                                out = regex.RegMatch(0, filtersearch, "/" & FixRegEx(xx(ss)) & "/i")
                                If (out > -1) Then
                                    filterarraymatch = i
                                    match = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
                ' Stops at the first matching filter, so earlier entries take priority.
                If (match = True) Then Exit For
            Next

        Catch

            statusUpdater.UpdateActivityLog("ERROR: Function Match_Filter " & Err.Description)

        End Try

        Return filterarraymatch

    End Function
    ''' <summary>
    ''' Escapes regular-expression metacharacters by putting a backslash before each one, then trims
    ''' the result. Example: "C++ (dev)" becomes "C\+\+ \(dev\)", so the text is searched as
    ''' written.
    ''' </summary>
    Public Function FixRegEx(ByVal criteria As String) As String

        Return Trim(regex.RegReplace(criteria, "/([\^\$\]\(\)\<\[\{\|\>\.\*\+\?\\])/ig", "\$1"))

    End Function
    ''' <summary>
    ''' Gets the value after a label in free text, such as "Phone:" in "Phone: 12 34\n" giving "12
    ''' 34". The capture is lazy and ends at the first newline, tab or run of three whitespace
    ''' characters. fieldname goes into the pattern unescaped, so callers pass it as pattern text.
    ''' </summary>
    Public Function Pull_Field(ByVal fieldname As String, ByVal inidata As String, Optional ByRef XML As Boolean = False) As String

        Dim out As Integer = 0
        Dim xx() As String = Nothing

        Try

            If Len(fieldname) = 0 Then Return ""

            ' For "name:", a "company name:" label is first shortened to "company:", so the search
            ' cannot pick up the company line.
            Select Case LCase(fieldname)
                Case "name:"
                    inidata = Replace(inidata, "company name:", "company:", 1, -1, CompareMethod.Text)
            End Select

            ' XML input, whether flagged by the caller or found by its declaration prefix, is
            ' handed to ParseXML with fieldname as the tag.
            If XML = True Or Left(inidata, 5) = "<?xml" Then
                Return ParseXML(fieldname, inidata)
            End If

            out = regex.RegMatch(0, inidata, "/(?:" & fieldname & ")([\S\s]*?)(?:\n|\t|\s\s\s)/i", xx)
            If out > -1 Then Return Trim(xx(1))
            Return ""

        Catch

            statusUpdater.UpdateActivityLog("ERROR: Function Pull_Field " & Err.Description)
            Return ""

        End Try

    End Function
    ''' <summary>
    ''' Takes a job id from a folder name by trying three patterns in turn, each only if the one
    ''' before failed. Examples: "Sales (1234)" gives "1234"; "Engineer #77" gives "77"; "Job 55"
    ''' gives "55".
    ''' </summary>
    Public Function JobIdFromFolderName(ByVal foldername As String) As String

        Dim o As String() = Nothing
        Dim r As Integer = -1

        Try

            JobIdFromFolderName = ""

            If r < 0 Then r = regex.RegMatch(0, foldername, "/\((.*?)\)/i", o)
            If r < 0 Then r = regex.RegMatch(0, foldername, "/(?:\#|id\:|\:)(.*)/i", o)
            ' At a given position the alternatives are tried in order, so longer phrases such as
            ' "job id" are listed before "job" to be consumed whole.
            If r < 0 Then r = regex.RegMatch(0, foldername, "/(?:job id|position id|jobid|positionid|position|job number|position number|requisition number|req number|req id|requisition id|requisition|job|pos)(?:\s*)(.*)/i", o)

            If r > -1 Then JobIdFromFolderName = Trim(o(1))
            ' When no pattern yields text, a folder name longer than two characters is used whole;
            ' "AB" with no match gives "".
            If Len(JobIdFromFolderName) = 0 And Len(foldername) > 2 Then JobIdFromFolderName = Trim(foldername)

            ' Any colon or # left over, for example from the whole-name fallback, is removed.
            JobIdFromFolderName = regex.RegReplace(JobIdFromFolderName, "/:|#/ig", "")

            Exit Function

        Catch

            statusUpdater.UpdateActivityLog("ERROR: Function JobIdFromFolderName " & Err.Description)
            Return ""

        End Try

    End Function
    ''' <summary>
    ''' Loads raw EMAILFILTER0, EMAILFILTER1 and so on from emailspecsxml until the first missing
    ''' number. ReDim without Preserve clears any earlier contents first.
    ''' </summary>
    Public Sub LoadEmailArray()

        Try

            Dim strFilterString As String
            Dim n As Integer
            Dim q As Integer
            n = 0
            q = 0
            strFilterString = "(Empty)"
            ReDim emailFilters(0)
            Do While strFilterString <> ""
                strFilterString = ParseXML("EMAILFILTER" & n, emailspecsxml)
                If strFilterString <> "" Then
                    ReDim Preserve emailFilters(n)
                    emailFilters(n) = strFilterString
                End If
                n = n + 1
            Loop

            Exit Sub

        Catch

            statusUpdater.UpdateActivityLog("ERROR: Sub LoadEmailArray() " & Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' Counts imports only when demomode is "DEMO". democount counts within this run, and the
    ''' DemoCount application setting keeps a total across runs. Once the run count reaches 20 or
    ''' the stored count reaches 10, each call adds one to the stored count and shows the limit
    ''' message.
    ''' </summary>
    Public Sub Check_For_Demo_Mode()

        Try

            Dim s As String
            Dim totaldemo As Integer

            If demomode = "DEMO" Then
                s = GetSetting("PCRecruiter", "Inhaler", "DemoCount", "")
                democount = democount + 1
                If Val(democount) >= 20 Or Val(s) >= 10 Then
                    totaldemo = Val(s) + 1
                    SaveSetting("PCRecruiter", "Inhaler", "DemoCount", CStr(totaldemo))
                    MsgBox("Inhaler Demo only allows ten resumes to be imported.  You can restart the program to import again.  This message will not appear on the registered version.", vbInformation)
                End If
            End If

        Catch

            Dim errdesc As String = Err.Description
            Dim errnum As Integer = Err.Number
            statusUpdater.UpdateActivityLog("ERROR: Check_Demo; Err# " & errnum & "; Desc: " & errdesc)

        End Try

    End Sub

    ''' <summary>
    ''' Backing field for OutlookApplication; it is cleared by CleanupOutlook and recreated on the
    ''' next read.
    ''' </summary>
    Private m_outlookapplication As Outlook.Application = Nothing
    ''' <summary>
    ''' Reading Version checks the instance: it throws when the field is Nothing or the COM server
    ''' has gone, and then a new Application is created. If creation fails too, the error is logged
    ''' and whatever the field holds is returned, possibly Nothing.
    ''' </summary>
    Public Property OutlookApplication() As Outlook.Application
        Get
            Try
                Try
                    Dim x As String = m_outlookapplication.Version
                Catch ex As Exception

                    m_outlookapplication = New Outlook.Application

                End Try

            Catch

                statusUpdater.UpdateActivityLog("ERROR: Function CreateOutlookApplication " & Err.Description)

            End Try
            Return m_outlookapplication
        End Get
        Set(ByVal value As Outlook.Application)
            m_outlookapplication = value
        End Set
    End Property
    ''' <summary>
    ''' A second Outlook reference, separate from OutlookApplication; its Reminders are watched for
    ''' events.
    ''' </summary>
    Public GlobalOutlookObject As Outlook.Application
    ''' <summary>
    ''' When True, Exit_Application disposes the main form instead of ending the process.
    ''' </summary>
    Public createdByClass As Boolean

    Public Sub Create_Persistent_Outlook_Object()

        Try

            Dim x As Double

            Try

                x = Val(GlobalOutlookObject.Version)

            Catch ex As Exception

                GlobalOutlookObject = New Outlook.Application
                If Val(GlobalOutlookObject.Version) >= 12 Then Call Set_Reminder_Objects()

            End Try

        Catch

            statusUpdater.UpdateActivityLog("ERROR: Sub Create_Persistent_Outlook_Object " & Err.Description)

        End Try

    End Sub
    ''' <summary>
    ''' Declared WithEvents, so assigning it in Set_Reminder_Objects connects
    ''' oReminders_BeforeReminderShow.
    ''' </summary>
    Private WithEvents oReminders As Outlook.Reminders
    Private Sub Set_Reminder_Objects()

        Try

            oReminders = GlobalOutlookObject.Reminders

        Catch ex As Exception

            ' If reading Reminders fails, the Outlook object is replaced once and read again; a
            ' second failure reaches the caller's Catch.
            GlobalOutlookObject = New Outlook.Application
            oReminders = GlobalOutlookObject.Reminders

        End Try

    End Sub
    ''' <summary>
    ''' Shuts down in three steps, each in its own Try so a failure in one does not skip the next.
    ''' The worker thread is aborted and polled every 10 ms until it stops, before the form or
    ''' process goes away.
    ''' </summary>
    Public Sub Exit_Application()

        Try

            If Not statusUpdater.Runningthread Is Nothing Then
                statusUpdater.Runningthread.Abort()
                Do Until statusUpdater.Runningthread.IsAlive = False
                    Sleep(10)
                Loop
            End If

        Catch

            'Just forge on

        End Try

        Try

            NotifyiconClose.Visible = False

        Catch

        End Try

        Try

            If createdByClass Then
                frmInhalerMain.Dispose()
            Else
                End
            End If

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Tray icon that is hidden during shutdown so it is not left in the notification area.
    ''' </summary>
    Public NotifyiconClose As NotifyIcon

    ''' <summary>
    ''' Returns the text before the first " - ", trimmed. Example: "ABC - Sales" gives "ABC", since
    ''' Left takes 4 characters, "ABC ", and Trim removes the space. Text without the separator is
    ''' returned unchanged.
    ''' </summary>
    Public Function Stripdesc(ByVal rollupdesc As String) As String

        Dim f As Integer = InStr(1, rollupdesc, " - ")
        If f > 0 Then
            Return Trim(Left(rollupdesc, f))
        Else
            Return rollupdesc
        End If

    End Function
    ''' <summary>
    ''' Cancels a reminder when Outlook has no explorer windows open, so it does not appear while
    ''' Outlook runs only in the background. Errors are ignored.
    ''' </summary>
    Private Sub oReminders_BeforeReminderShow(ByRef Cancel As Boolean) Handles oReminders.BeforeReminderShow

        Try

            If GlobalOutlookObject.Explorers.Count = 0 Then
                Cancel = True
                statusUpdater.UpdateActivityLog("NOTICE: Reminder Detected (Not Displayed - Outlook Not Running)")
            End If

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Releases a COM wrapper, or else calls Dispose late-bound. Any exception is swallowed, and
    ''' the caller's variable is set to Nothing in Finally, since it is passed ByRef.
    ''' </summary>
    Public Sub ReleaseObj(ByRef obj As Object)

        Try

            If Marshal.IsComObject(obj) Then
                Marshal.ReleaseComObject(obj)
            Else
                obj.Dispose()
            End If

        Catch
        Finally
            obj = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Releases both Outlook references; the OutlookApplication getter and
    ''' Create_Persistent_Outlook_Object create new instances the next time they are used.
    ''' </summary>
    Public Sub CleanupOutlook()
        ReleaseObj(GlobalOutlookObject)
        ReleaseObj(m_outlookapplication)
    End Sub
    ''' <summary>
    ''' Percent-encodes only the characters listed, leaving all others unchanged. The "0" prefix and
    ''' Right(..., 2) pad single-digit codes: a tab (code 9) becomes "%09" and a space becomes
    ''' "%20", so "a b" gives "a%20b". Unlisted text between matches is copied in runs using start.
    ''' </summary>
    Public Function URLEncode(ByVal str As String) As String

        If Len(str) = 0 Then Return ""
        Try

            Dim sb As New StringBuilder()
            Dim start As Integer = 0
            Dim i As Integer
            For i = 0 To Len(str) - 1
                Select Case str.Chars(i)
                    Case vbTab, vbLf, vbCr, " "c, """"c, "#"c, "$"c, "%"c, "&"c, "'"c, "("c, "+"c, "/"c, "<"c, "="c, ">"c, "?"c, "@"c, "\"c, "{"c
                        sb.Append(str, start, i - start)
                        sb.Append("%" & Microsoft.VisualBasic.Right("0" & Hex(Asc(str.Chars(i))), 2))
                        start = i + 1
                End Select
            Next
            ' After the loop i equals Len(str), so this copies the tail after the last encoded
            ' character.
            sb.Append(str, start, i - start)
            Return sb.ToString

        Catch

            Return ""

        End Try

    End Function

    ''' <summary>A quoted SQL string literal, apostrophes doubled as FixWord does.</summary>
    Public Function sqlQuoted(ByVal value As String) As String
        Return "'" & FixWord(value) & "'"
    End Function

    ''' <summary>
    ''' Runs sql on an already-open connection and returns ExecuteNonQuery's count of affected rows,
    ''' which is -1 for statements that change no rows.
    ''' </summary>
    Public Function sqlExecuteNonQuery(ByVal connection As Data.SqlClient.SqlConnection, ByVal sql As String) As Integer
        Return New Data.SqlClient.SqlCommand(sql, connection).ExecuteNonQuery()
    End Function

End Module
