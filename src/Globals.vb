' Holds the program's shared state and its common helpers: import and filter record structures,
' global settings and handles, Win32 window and temp-path imports, and routines for text, e-mail
' addresses, phone numbers, names, paths, encodings, files, processes and HTTP posts.
' Seperate_Email, cleanMail, TrimChar and Alias_Quotes call one another to pull addresses out of
' free text. CapFirst relies on CapExceptions and on CheckForUpper. Many scanning loops call
' Loop_Throttle, whose lowest level shares the module counter q with every caller. CheckForUpper
' fills the UpperCaseLetters table that CheckLetterAtoZ and CheckUpperAtoZ compare against, so
' those two match no letter until CheckForUpper has run once.
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

Module Globals

    ''' <summary>
    ''' TrimChar compares these values by equality, not as bit flags. TrimBoth (0) runs both the
    ''' left and the right pass.
    ''' </summary>
    Enum lrTrimEnum
        TrimBoth = 0
        TrimLeftOnly = 2
        TrimRightOnly = 4
    End Enum


    ''' <summary>
    ''' Loop_Throttle maps each level to a pause. LOWEST yields with Sleep(0) on every tenth call,
    ''' LOW and MEDIUM sleep 1 ms, HIGH sleeps 2 ms and ULTRA sleeps 3 ms.
    ''' </summary>
    Enum THROTTLE_ENUM
        THROTTLE_LOWEST = 0
        THROTTLE_LOW = 1
        THROTTLE_MEDIUM = 2
        THROTTLE_HIGH = 3
        THROTTLE_ULTRA = 4
    End Enum
    ''' <summary>
    ''' FileEncodingByExt returns these values. fileUNKNOWN is the default (0) it returns for any
    ''' extension it does not list.
    ''' </summary>
    Public Enum enumEncodingTyp
        fileUNKNOWN
        fileBINARY
        fileUTF
    End Enum

    Public Structure strucOutlookMailItem
        Public mailitem As Object
        Public mailfolder As Object
    End Structure

    Public Structure strucImportItem
        Public filename As String
        Public filecontents As String
        Public attachmenttype As String
    End Structure

    Public Structure ImportStructure
        Public Name As String
        Public Enable As Integer
        Public FromBody As Integer
        Public FromAttach As Integer
        Public Subject As String
        Public Body As String
        Public beginword As String
        Public UseFields As Integer
        Public firstName As String
        Public MiddleName As String
        Public Combined As Integer
        Public LastName As String
        Public Address As String
        Public City As String
        Public State As String
        Public Zipcode As String
        Public Home As String
        Public Business As String
        Public Cell As String
        Public Email As String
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
        Public username As String
        Public XML As Integer
        Public UseRulesOnly As Integer
        Public Raw As String
    End Structure

    Public Structure Datalocation
        Public name As String
        Public path As String
    End Structure

    Public Structure ImportFilter
        Public name As String
        Public MustContain As String
        Public MayContain As String
        Public Identification As String
    End Structure

    Public apppath As String, noarr() As String, fcount As Integer
    Public timercount As Double, regcounter As Integer, importcount As Integer
    Public savecaption As String
    Public democount As Integer
    Public ResumeViewer As Object
    ''' <summary>
    ''' Counter shared by every THROTTLE_LOWEST call in the program. Loop_Throttle resets it to 0
    ''' each time it reaches a multiple of 10, so the yields are spread across all callers, not
    ''' counted per loop.
    ''' </summary>
    Dim q As Integer

    ''' <summary>
    ''' Standard Win32 process access-right masks for the process handle kept in hProcess.
    ''' </summary>
    Public Const PROCESS_QUERY_INFORMATION = &H400
    Public Const PROCESS_SET_INFORMATION = &H200
    Public Const PROCESS_ALL_ACCESS = &H1F0FFF
    Public emailSubject As String
    Public emailBody As String
    Public coverLetter As String
    Public coverLetterName As String
    Public writtenBy As String
    Public OutlookFolder As String
    Public changeDatabaseURL As String
    Public changeDatabaseId As String
    Public changeDatabaseUser As String
    Public changeDatabasePassword As String
    Public changeAssignedUser As String
    Public blCheckNames As Boolean
    Dim keywordList() As String
    Dim keywordCount As Integer

    Public importFilters() As ImportFilter
    Public emailFilters() As String
    Public CurrentRule As Integer
    Public forceRule As Integer

    Public CGI_Timer_Active As Integer
    Public CGI_Timer As Integer

    Public mThreadHandle As Integer
    Public iHwnd As Integer
    Public iReturn As Integer
    Public pid As Integer
    Public hProcess As Integer '  process handle from process id above
    Public importFailed As Integer
    Public lpThreadID As Integer
    Public wordhwnd As Integer
    Public wordDecoy As Object '==MSWord.Application
    Public wordcount As Integer
    Public wordObj As Object '== MSWord.Application
    Public WrkODBC As Object '  ==DAO.Workspace
    Public DBEngine As Object '==DAO.DBEngine
    Public sDuplicate As String
    Public importspecsxml As String
    Public importfiltersxml As String
    Public emailspecsxml As String
    Public lastmessageid As String
    Public strErrorLog_Loc As String
    Public displaystatus As clsRunEmlVerify.clsEmlProcessInfo

    Public Const regexemailverify As String = "^[A-Za-z0-9\._\%\+\-]+@[A-Za-z0-9\.\-_]+\.[A-Za-z]{2,4}$"

    ''' <summary>
    ''' Declared with 27 slots (0 to 26). CheckForUpper fills 0 to 25, and the lookup loops never
    ''' read index 26.
    ''' </summary>
    Private UpperCaseLetters(26) As String
    Public regex As New RegExp

    ''' <summary>
    ''' Unicode import. The caller supplies a StringBuilder of capacity cch; Win32 writes at most
    ''' cch - 1 characters plus a terminator and returns the number copied.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindowText", CharSet:=CharSet.Unicode, SetLastError:=True)>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Friend Function GetWindowText(ByVal hwnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal cch As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowTextLength", SetLastError:=True)>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Friend Function GetWindowTextLength(ByVal hWnd As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Returns the top-level window handle as an Integer, or 0 when no window matches the class and
    ''' title.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindow", SetLastError:=True)>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Friend Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    End Function

    ''' <summary>
    ''' Returns the id of the thread that created the window and writes the owning process id into
    ''' lpdwProcessId.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId", SetLastError:=True)>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Friend Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByRef lpdwProcessId As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindow", SetLastError:=True)>
    <System.Security.SuppressUnmanagedCodeSecurity>
    Friend Function GetWindow(ByVal hWnd As IntPtr, ByVal wCmd As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Overwrites the file, since append is False. Returns True only when the write completes; any
    ''' exception is swallowed and leaves the default False. contents is not changed.
    ''' </summary>
    Public Function Write_File(ByVal fname As String, ByRef contents As String) As Boolean
        Try
            My.Computer.FileSystem.WriteAllText(fname, contents, False)
            Write_File = True
        Catch
        End Try
    End Function

    ''' <summary>
    ''' On any read failure the function returns False and leaves contents as it was, so callers
    ''' should check the result before using contents.
    ''' </summary>
    Public Function Read_File(ByVal fname As String, ByRef contents As String) As Boolean
        Try
            contents = My.Computer.FileSystem.ReadAllText(fname)
            Read_File = True
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Removes colons, tabs, CR, LF and semicolons anywhere in the text, then trims spaces only.
    ''' For example, "Name: John;" becomes "Name John".
    ''' </summary>
    Public Function cleanup(ByVal words As String) As String
        On Error Resume Next
        cleanup = words
        cleanup = Replace(cleanup, ":", "", , , vbTextCompare)
        cleanup = Replace(cleanup, vbTab, "", , , vbTextCompare)
        cleanup = Replace(cleanup, vbCr, "", , , vbTextCompare)
        cleanup = Replace(cleanup, vbLf, "", , , vbTextCompare)
        cleanup = Replace(cleanup, ";", "", , , vbTextCompare)
        cleanup = Trim$(cleanup)
    End Function
    ''' <summary>
    ''' InStrRev returns 0 when there is no backslash, so the whole string comes back unchanged. For
    ''' "C:\a\b.txt", InStrRev gives 5, and Right$ takes 10 - 5 = 5 characters, giving "b.txt". A
    ''' trailing backslash yields "".
    ''' </summary>
    Public Function StripPath(ByRef sname As String) As String
        StripPath = Right$(sname, Len(sname) - InStrRev(sname, "\"))
    End Function

    ''' <summary>
    ''' ANSI import that fills the caller's fixed-size buffer and returns the length of the path
    ''' written.
    ''' </summary>
    Private Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    Private Declare Function GetTempFileName_A Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As String) As Integer

    ''' <summary>
    ''' Case-insensitive replace that repeats until no match remains, so matches created by a pass
    ''' are replaced too. Replacing two spaces with one in "a" + 4 spaces + "b" gives "a" + 2 spaces
    ''' + "b", then "a b". It returns the input unchanged when the two strings are equal or the
    ''' replacement contains the search text. An empty search string also exits there, because InStr
    ''' finds it at position 1. At most 10001 passes run.
    ''' </summary>
    Public Function ReplaceAll(ByVal strWords As String, ByVal strSearchFor As String, ByVal strReplaceWith As String) As String
        ReplaceAll = strWords
        If strSearchFor = strReplaceWith Then Exit Function
        If InStr(1, strReplaceWith, strSearchFor, vbTextCompare) > 0 Then Exit Function
        Dim lngMemo As Integer, lngMemoLen As Integer, i As Integer
        lngMemo = 1
        lngMemoLen = 0
        While True
            lngMemo = InStr(1, ReplaceAll, strSearchFor, vbTextCompare)
            If lngMemo = 0 Then Exit While
            lngMemoLen = lngMemo
            ReplaceAll = Replace(ReplaceAll, strSearchFor, strReplaceWith, , , vbTextCompare)
            i += 1
            If i > 10000 Then Exit While
        End While
    End Function

    Public Sub pdt(ByRef Msg As String)

    End Sub

    Public Sub Trace_Log(ByVal strFile As String, ByVal strErrorMessage As String, Optional ByVal strFunctionName As String = "", Optional ByVal blClearFile As Boolean = False)

    End Sub

    ''' <summary>
    ''' Returns the inner text of the first element named fieldname, matched case-insensitively, or
    ''' UseIfMissing (or "") when the opening or closing tag is missing. A fieldname ending in a
    ''' space allows attributes on the opening tag. Without the space, the exact "&lt;name&gt;" is
    ''' required. For "city " in "&lt;city id='3'&gt;Boston&lt;/city&gt;": the "&gt;" is at 13, so
    ''' i2 = 13 - 4 - 1 = 8. The closing tag is at 20, so Mid starts at 8 + 4 + 2 = 14 with length
    ''' 20 - 8 - 4 - 2 = 6, giving "Boston".
    ''' </summary>
    Public Function ParseXML(ByVal fieldname As String, ByVal apstring As String, Optional ByVal UseIfMissing As Object = Nothing, Optional ByVal strattribute As String = "") As String
        On Error Resume Next
        If strattribute <> "" Then
            ParseXML = ""
            Exit Function
        End If
        Dim i2 As Integer, i3 As Integer
        If Right$(fieldname, 1) = " " Then
            fieldname = Trim$(fieldname)
            i2 = 1
            Do While True
                i2 = InStr(i2, apstring, "<" & fieldname, vbTextCompare)
                If i2 = 0 Then Exit Do
                ' A match counts only when the name is followed by ">" or a space, so "<cityname>"
                ' is not taken for "city". For a real match, i2 is set back so that the shared Mid
                ' below starts just after the ">".
                Select Case Mid$(apstring, i2 + Len(fieldname) + 1, 1)
                    Case ">", " "
                        i2 = InStr(i2, apstring, ">", vbTextCompare) - Len(fieldname) - 1
                        Exit Do
                End Select
                ' Step one past a rejected partial match so the search continues toward a later
                ' true match.
                i2 = i2 + 1
            Loop
        Else
            i2 = InStr(1, apstring, "<" & fieldname & ">", vbTextCompare)
        End If
        If i2 = 0 Then GoTo use_default
        ' The closing tag is searched from the opening position, so a closing tag that appears
        ' earlier is ignored.
        i3 = InStr(i2, apstring, "</" & fieldname & ">", vbTextCompare)
        If i3 = 0 Then GoTo use_default
        ParseXML = Mid$(apstring, i2 + Len(fieldname) + 2, i3 - i2 - Len(fieldname) - 2)
        Exit Function
use_default:
        ' IIf evaluates both branches. The fallback object is returned converted to String.
        ParseXML = IIf(IsNothing(UseIfMissing), "", UseIfMissing)
    End Function

    ''' <summary>
    ''' Blocks the calling thread for ms milliseconds. On the UI thread, no window messages are
    ''' handled meanwhile.
    ''' </summary>
    Public Sub Sleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)
    End Sub
    ''' <summary>
    ''' THROTTLE_LOWEST only gives up the rest of the time slice on every tenth call, adding no
    ''' fixed delay. The other levels sleep on every call, so a loop using them takes at least 1 ms
    ''' per pass.
    ''' </summary>
    Public Sub Loop_Throttle(Optional ByVal typ As THROTTLE_ENUM = THROTTLE_ENUM.THROTTLE_LOW, Optional ByVal wdtrefresh As Boolean = False)
        Select Case typ
            Case THROTTLE_ENUM.THROTTLE_LOWEST
                q = q + 1
                If (q Mod 10) = 0 Then
                    System.Threading.Thread.Sleep(0)
                    q = 0
                End If
            Case THROTTLE_ENUM.THROTTLE_LOW
                System.Threading.Thread.Sleep(1)
            Case THROTTLE_ENUM.THROTTLE_MEDIUM
                System.Threading.Thread.Sleep(1)
            Case THROTTLE_ENUM.THROTTLE_HIGH
                System.Threading.Thread.Sleep(2)
            Case THROTTLE_ENUM.THROTTLE_ULTRA
                System.Threading.Thread.Sleep(3)
        End Select
    End Sub
    ''' <summary>
    ''' Day, Month and Year are declared without a return type, so the Integer from the runtime
    ''' function comes back as Object.
    ''' </summary>
    Public Function Day(ByVal dt As Date)
        Return VB.Day(dt)
    End Function
    Public Function Month(ByVal dt As Date)
        Return VB.Month(dt)
    End Function
    Public Function Year(ByVal dt As Date)
        Return VB.Year(dt)
    End Function
    ''' <summary>
    ''' Strips spaces, tabs, CR and LF from both ends one character at a time, whereas Trim$ removes
    ''' only spaces. For example, a tab and space before "hi" and CR LF after it give "hi". Any
    ''' exception yields "".
    ''' </summary>
    Public Function TrimWhitespace(ByVal text As String) As String
        Try
            Do While True
                Select Case Left$(text, 1)
                    Case " ", vbTab, vbCr, vbLf
                        text = Mid$(text, 2)
                    Case Else
                        Exit Do
                End Select
                Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
            Loop

            Do While True
                Select Case Right$(text, 1)
                    Case " ", vbTab, vbCr, vbLf
                        text = Left$(text, Len(text) - 1)
                    Case Else
                        Exit Do
                End Select
                Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
            Loop

            TrimWhitespace = text
        Catch
            TrimWhitespace = ""
        End Try
    End Function

    ''' <summary>
    ''' A leading "+" returns the trimmed text as it is. Otherwise a leading "1" is dropped and the
    ''' digits are split 3/3/4, with the rest as an extension; each part is padded with underscores
    ''' and cut to width so missing digits show as blanks. "555-123-4567 x89" gives digits
    ''' "555123456789" and displays as "(555) 123-4567  Ex. 89___". With forDisplay False it is cut
    ''' at the first underscore to "(555) 123-4567  Ex. 89". Ten digits only gives "(555) 123-4567".
    ''' </summary>
    Public Function formatPhone(ByVal pstr As String, Optional ByRef forDisplay As Boolean = True, Optional ByRef forcenanp As Boolean = False) As String
        Dim rstr As String, sc3 As String, tchr As String, sc1 As String, sc2 As String, sc4 As String
        Dim counter As Integer
        On Error Resume Next
        rstr = ""
        pstr = TrimWhitespace(pstr)
        If Left(pstr, 1) = "+" Then
            formatPhone = pstr
            Exit Function
        End If
        If Left(pstr, 1) = "1" Then
            pstr = Right(pstr, Len(pstr) - 1)
        End If
        ' Only the first 32 characters are scanned, and only single characters that IsNumeric
        ' accepts are kept.
        For counter = 1 To 32
            tchr = Mid(pstr, counter, 1)
            If IsNumeric(tchr) Then
                rstr = rstr & tchr
            End If
        Next
        Loop_Throttle()
        ' With 7 digits the area code stays "___". With forDisplay False, "123-4567" still comes
        ' out as "(___) 123-4567", because the underscore cut below starts at position 6.
        If Len(rstr) = 7 Then
            sc1 = "___"
            ' For Seven Digits Only  !! Forces User to Examine and Correct the First 3 Area Code Digits 
            sc2 = Mid(rstr, 1, 3) & "___"
            sc3 = Mid(rstr, 4, 4) & "____"
            sc4 = "_____"
        Else
            sc1 = Mid(rstr, 1, 3) & "___"
            sc2 = Mid(rstr, 4, 3) & "___"
            sc3 = Mid(rstr, 7, 4) & "____"
            sc4 = Mid(rstr, 11, 5) & "_____"
            '+++ Validation Update: Display all 10 or more digits if extensions or International
            If Len(Mid(rstr, 11, 10)) > 5 Then
                sc4 = Mid(rstr, 11, 10)
            Else
                sc4 = Left(sc4, 5)
            End If
        End If
        sc1 = Left(sc1, 3)
        sc2 = Left(sc2, 3)
        sc3 = Left(sc3, 4)
        Dim tempc As String
        tempc = "  Ex. " & sc4
        If Not forDisplay Then
            If sc4 = "_____" Then
                tempc = ""
            End If
        End If
        formatPhone = "(" & sc1 & ") " & sc2 & "-" & sc3 & tempc
        If Not forDisplay Then
            ' The search starts at position 6, past the area-code group, so only blank
            ' placeholders in the number or extension are cut off.
            counter = InStr(6, formatPhone, "_")
            If counter > 0 Then formatPhone = Left(formatPhone, counter - 1)
        End If
    End Function
    Public Function Seperate_Email(ByVal emails As String, Optional ByVal splitchar As String = ",", Optional ByRef keepname As Boolean = False, _
            Optional ByRef firstemailonly As Boolean = False, Optional ByRef clean As Boolean = False) As String

        Dim tcounter As Integer
        Dim tcounter2 As Integer
        Dim tcounter3 As Integer
        Dim slen As Integer
        Dim schr As String
        Try

            ' With keepname, line breaks and both quote characters become spaces, so Alias_Quotes
            ' can add its own quotes around the name.
            If keepname Then
                emails = Replace(emails, vbCr, " ")
                emails = Replace(emails, vbLf, " ")
                emails = Replace(emails, "'", " ")
                emails = Replace(emails, Chr(34), " ")
            End If

            ' Runs of spaces are collapsed to one before the positions below are measured.
            Do Until InStr(1, emails, "  ") = 0
                emails = Replace(emails, "  ", " ")
                Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
            Loop


            slen = Len(emails)
            tcounter2 = 1
            Dim tcounter4 As Integer
            Seperate_Email = ""

            Do While True
                tcounter = InStr(tcounter2, emails, "@")
                If tcounter = 0 Then Exit Do
                tcounter3 = tcounter
                If keepname Then
                    tcounter4 = tcounter2
                    ' In keepname mode the start is not found by scanning back from "@". The scan
                    ' instead skips separators forward from where the previous address ended, so a
                    ' display name before the address stays with it.
                    Do While tcounter4 < slen
                        schr = Mid$(emails, tcounter4, 1)
                        Select Case schr
                            Case " ", ",", vbCr, vbLf, ";", vbTab, Chr(11)
                                tcounter4 = tcounter4 + 1
                            Case Else
                                Exit Do
                        End Select
                        Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                    Loop
                    tcounter = tcounter4
                Else
                    ' The scan moves back to just after the nearest space, comma, "<", line break,
                    ' semicolon, tab or vertical tab. If none is found it stops at position 1, so
                    ' an address at the very start begins there.
                    Do While tcounter > 1
                        tcounter = tcounter - 1
                        schr = Mid$(emails, tcounter, 1)
                        Select Case schr
                            Case " ", ",", "<", vbCr, vbLf, ";", vbTab, Chr(11)
                                tcounter = tcounter + 1
                                Exit Do
                        End Select
                        Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                    Loop
                End If

                ' The end is the last character before a separator. A ">" is kept only in keepname
                ' mode, so the angle brackets stay with the name form.
                Do While tcounter3 < slen
                    tcounter3 = tcounter3 + 1
                    schr = Mid$(emails, tcounter3, 1)
                    Select Case schr
                        Case " ", ",", vbCr, vbLf, ";", vbTab, Chr(11)
                            tcounter3 = tcounter3 - 1
                            Exit Do
                        Case ">"
                            If keepname Then
                            Else
                                tcounter3 = tcounter3 - 1
                            End If
                            Exit Do
                    End Select
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Loop

                If keepname Then
                    Seperate_Email = IIf(Seperate_Email = "", "", Seperate_Email & splitchar) & Alias_Quotes(Mid$(emails, tcounter, tcounter3 - tcounter + 1))
                    If firstemailonly Then Exit Do
                Else
                    If clean Then
                        Dim sEmail As String
                        sEmail = (cleanMail(TrimChar(Mid$(emails, tcounter, tcounter3 - tcounter + 1), "'")))
                        If sEmail <> "" Then
                            Seperate_Email = IIf(Seperate_Email = "", "", Seperate_Email & splitchar) & sEmail
                            If firstemailonly Then Exit Do
                        End If
                    Else
                        Seperate_Email = IIf(Seperate_Email = "", "", Seperate_Email & splitchar) & TrimChar(Mid$(emails, tcounter, tcounter3 - tcounter + 1), "'")
                        If firstemailonly Then Exit Do
                    End If
                End If

                ' The next search starts after this address, so a second "@" inside the same item
                ' is not treated as a new address.
                tcounter2 = tcounter3 + 1
                Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)

            Loop
        Catch
            Seperate_Email = ""
        End Try
    End Function

    Public Function cleanMail(ByVal eml As String) As String
        Try
            If InStr(1, eml, "<") > 0 Then eml = Replace(eml, "<", " < ")
            If InStr(1, eml, "=") > 0 Then eml = Replace(eml, "=", " = ")
            If InStr(1, eml, ">") > 0 Then eml = Replace(eml, ">", "  ")
            If InStr(1, eml, "(") > 0 Then eml = Replace(eml, "(", " ( ")
            If InStr(1, eml, ")") > 0 Then eml = Replace(eml, ")", " ) ")
            If InStr(1, eml, "/") > 0 Then eml = Replace(eml, "/", " / ")
            If InStr(1, eml, "\") > 0 Then eml = Replace(eml, "\", " \ ")
            If InStr(1, eml, ":") > 0 Then eml = Replace(eml, ":", " : ")
            If InStr(1, eml, "&") > 0 Then eml = Replace(eml, "&", " & ")
            If InStr(1, eml, vbCr) > 0 Then eml = Replace(eml, vbCr, " ")
            If InStr(1, eml, vbLf) > 0 Then eml = Replace(eml, vbLf, " ")
            If InStr(1, eml, Chr(34)) > 0 Then eml = Replace(eml, Chr(34), " ")
            If InStr(1, eml, "]") > 0 Then eml = Replace(eml, "]", " ] ")
            If InStr(1, eml, "[") > 0 Then eml = Replace(eml, "[", " [ ")
            ' clean is left False here, so Seperate_Email does not call back into cleanMail, and
            ' only the first address is kept.
            eml = Seperate_Email(eml, ",", False, True)

            Dim loc As Integer, loc2 As Integer
            loc = InStrRev(eml, ".")
            If loc > 0 Then
                For loc2 = loc To Len(eml)
                    Select Case Mid(eml, loc2, 1)
                        Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
                            Mid(eml, loc2, 1) = " "
                    End Select
                Next
            End If

            If Left(eml, 1) = "-" Then eml = Mid(eml, 2)
            If Left(eml, 1) = "_" Then eml = Mid(eml, 2)
            If Left(eml, 1) = "@" Then eml = ""
            cleanMail = Replace(eml, " ", "")
        Catch
            cleanMail = ""
        End Try
    End Function

    ''' <summary>
    ''' Removes every repeat of trim_char from the chosen ends; for example, "''x''" with "'" gives
    ''' "x". Each test compares a single character, so only a one-character trim_char can match. An
    ''' empty trim_char returns expr unchanged.
    ''' </summary>
    Public Function TrimChar(ByVal expr As String, ByRef trim_char As String, Optional ByVal leftright As lrTrimEnum = lrTrimEnum.TrimBoth) As String
        On Error Resume Next

        If Len(trim_char) > 0 Then
            If leftright = lrTrimEnum.TrimBoth Or leftright = lrTrimEnum.TrimLeftOnly Then
                Do While Left$(expr, 1) = trim_char
                    expr = Mid$(expr, 2)
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Loop
            End If

            If leftright = lrTrimEnum.TrimBoth Or leftright = lrTrimEnum.TrimRightOnly Then
                Do While Right$(expr, 1) = trim_char
                    expr = Left$(expr, Len(expr) - 1)
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Loop
            End If
        End If

        TrimChar = expr
    End Function

    Public Function Alias_Quotes(ByVal Addr As String) As String
        Dim p2 As Integer, co As Integer
        Alias_Quotes = ""
        If Left(Addr, 1) <> Chr(34) Then
            p2 = InStr(1, Addr, "<")
            If p2 > 1 Then
                co = p2
                Do While co > 0
                    Select Case Mid(Addr, co - 1, 1)
                        Case " ", vbTab
                            co = co - 1
                        Case Else
                            Exit Do
                    End Select
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Loop
                If co > 0 Then Alias_Quotes = Chr(34) & Left(Addr, co - 1) & Chr(34) & " " & Mid(Addr, p2)
            End If
        End If
        If Alias_Quotes = "" Then Alias_Quotes = Addr
    End Function

    Public Function Xlate(ByVal xlatedata As String) As String
        Xlate = xlatedata
    End Function

    Public Function CurrentTime() As Date
        CurrentTime = Now
    End Function
    ''' <summary>
    ''' CRLF pairs are replaced first so each pair becomes one &lt;br&gt;; any lone CR or LF left
    ''' then becomes its own &lt;br&gt;. For example, "a" CRLF "b" LF "c" becomes
    ''' "a&lt;br&gt;b&lt;br&gt;c".
    ''' </summary>
    Public Function addbreaks(ByVal words As String) As String
        On Error Resume Next
        If InStr(1, words, vbCr) > 0 Then
            words = Replace(words, vbCrLf, "<br>")
            If InStr(1, words, vbCr) > 0 Then
                words = Replace(words, vbCr, "<br>")
            End If
        End If
        If InStr(1, words, vbLf) > 0 Then
            words = Replace(words, vbLf, "<br>")
        End If
        addbreaks = words
    End Function
    ''' <summary>
    ''' With ConvertUpperOnly (the default), only text that has no lowercase A–Z letter is changed;
    ''' anything else is returned as is. The text is lowercased and trimmed, and every piece between
    ''' spaces and - . , &amp; : ; ( ' is capitalized through CapExceptions. "MARY-ANNE MCDONALD
    ''' III" becomes "Mary-Anne McDonald III". Empty input, or any error, returns "".
    ''' </summary>
    Public Function CapFirst(ByVal words As String, Optional ByVal ConvertUpperOnly As Boolean = True, Optional ByVal propername As Boolean = True) As String
        On Error GoTo EndFunction
        CapFirst = ""
        If ConvertUpperOnly Then
            If Not CheckForUpper(words) Then
                CapFirst = words
                Exit Function
            End If
        End If
        words = LCase(Trim(words))
        If words = "" Then
            Exit Function
        End If
        Dim p1() As String, p2() As String, i As Integer, j As Integer
        p1 = Split(words, " ")
        For i = LBound(p1) To Ubound(p1)
            If p1(i) <> "" Then
                p2 = Split(p1(i), "-")
                Mid(p1(i), 1, 1) = UCase(Mid(p1(i), 1, 1))
                For j = LBound(p2) To Ubound(p2)
                    p2(j) = CapExceptions(p2(j), i, propername)
                    p1(i) = Join(p2, "-")
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Next
                p2 = Split(p1(i), ".")
                For j = LBound(p2) To Ubound(p2)
                    p2(j) = CapExceptions(p2(j), i, propername)
                    p1(i) = Join(p2, ".")
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Next
                p2 = Split(p1(i), ",")
                For j = LBound(p2) To Ubound(p2)
                    p2(j) = CapExceptions(p2(j), i, propername)
                    p1(i) = Join(p2, ",")
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Next
                p2 = Split(p1(i), "&")
                For j = LBound(p2) To Ubound(p2)
                    p2(j) = CapExceptions(p2(j), i, propername)
                    p1(i) = Join(p2, "&")
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Next
                p2 = Split(p1(i), ":")
                For j = LBound(p2) To Ubound(p2)
                    p2(j) = CapExceptions(p2(j), i, propername)
                    p1(i) = Join(p2, ":")
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Next
                p2 = Split(p1(i), ";")
                For j = LBound(p2) To Ubound(p2)
                    p2(j) = CapExceptions(p2(j), i, propername)
                    p1(i) = Join(p2, ";")
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Next
                p2 = Split(p1(i), "(")
                For j = LBound(p2) To Ubound(p2)
                    p2(j) = CapExceptions(p2(j), i, propername)
                    p1(i) = Join(p2, "(")
                    Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                Next
                ' Words containing "'s" or "'t" are not split at the apostrophe, so "JOHN'S"
                ' becomes "John's" rather than "John'S".
                If InStr(1, p1(i), "'s", vbTextCompare) = 0 And InStr(1, p1(i), "'t", vbTextCompare) = 0 Then
                    p2 = Split(p1(i), "'")
                    For j = LBound(p2) To Ubound(p2)
                        p2(j) = CapExceptions(p2(j), i, propername)
                        p1(i) = Join(p2, "'")
                        Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
                    Next
                End If
            End If
        Next
        ' Join uses a single space, and empty entries from repeated spaces are kept, so the inner
        ' spacing survives.
        CapFirst = Join(p1)
EndFunction:
        Exit Function
    End Function
    ''' <summary>
    ''' Capitalizes one fragment and applies the special cases. offset is the word's index in the
    ''' whole text, so "de", "di", "dit" and "van" are lowercased only after the first word: "LUDWIG
    ''' VAN BEETHOVEN" gives "Ludwig van Beethoven", but "VAN HALEN" gives "Van Halen". "Mc"
    ''' followed by more than 2 letters raises the third letter. With propername, "Mac" followed by
    ''' more than 2 letters raises the fourth ("MACKAY" gives "MacKay"). Listed titles and numerals
    ''' are forced to their fixed case.
    ''' </summary>
    Private Function CapExceptions(ByVal word As String, ByRef offset As Integer, ByRef propername As Boolean) As String
        On Error GoTo EndFunction
        CapExceptions = ""
        If Trim(word) = "" Then Exit Function
        Mid(word, 1, 1) = UCase(Mid(word, 1, 1))
        If Left(LCase(word), 2) = "mc" And Len(word) > 3 Then
            Mid(word, 3, 1) = UCase(Mid(word, 3, 1))
        End If
        If propername AndAlso Left(LCase(word), 3) = "mac" And Len(word) > 4 Then
            Mid(word, 4, 1) = UCase(Mid(word, 4, 1))
        End If
        If offset > 0 And LCase(word) = "dit" Then word = Replace(word, "Dit", "dit", , , vbTextCompare)
        If offset > 0 And LCase(word) = "van" Then word = Replace(word, "Van", "van", , , vbTextCompare)
        If offset > 0 And LCase(word) = "de" Then word = Replace(word, "De", "de", , , vbTextCompare)
        If offset > 0 And LCase(word) = "di" Then word = Replace(word, "Di", "di", , , vbTextCompare)
        If LCase(word) = "us" Then word = "US"
        If LCase(word) = "usa" Then word = "USA"
        If LCase(word) = "md" Then word = "MD"
        If LCase(word) = "phd" Then word = "PhD"
        If LCase(word) = "ii" Then word = "II"
        If LCase(word) = "iii" Then word = "III"
        If LCase(word) = "iv" Then word = "IV"
        If LCase(word) = "xx" Then word = "XX"
        If LCase(word) = "xxx" Then word = "XXX"
        If LCase(word) = "cio" Then word = "CIO"
        If LCase(word) = "cfo" Then word = "CFO"
        If LCase(word) = "vp" Then word = "VP"
        If LCase(word) = "ceo" Then word = "CEO"
        If LCase(word) = "coo" Then word = "COO"
EndFunction:
        CapExceptions = Trim(word)
    End Function
    ''' <summary>
    ''' Counts the A–Z letters in either case, then counts the uppercase A–Z letters, and returns
    ''' True when the two counts match. So "ACME-123" is True, "Acme" is False, and "" or "123" is
    ''' True (0 = 0). Letters outside A–Z are not counted. The table is refilled on every call.
    ''' </summary>
    Public Function CheckForUpper(ByVal words As String) As Boolean
        Dim i1 As Integer, i2 As Integer, i As Integer
        CheckForUpper = False
        UpperCaseLetters(0) = "A"
        UpperCaseLetters(1) = "B"
        UpperCaseLetters(2) = "C"
        UpperCaseLetters(3) = "D"
        UpperCaseLetters(4) = "E"
        UpperCaseLetters(5) = "F"
        UpperCaseLetters(6) = "G"
        UpperCaseLetters(7) = "H"
        UpperCaseLetters(8) = "I"
        UpperCaseLetters(9) = "J"
        UpperCaseLetters(10) = "K"
        UpperCaseLetters(11) = "L"
        UpperCaseLetters(12) = "M"
        UpperCaseLetters(13) = "N"
        UpperCaseLetters(14) = "O"
        UpperCaseLetters(15) = "P"
        UpperCaseLetters(16) = "Q"
        UpperCaseLetters(17) = "R"
        UpperCaseLetters(18) = "S"
        UpperCaseLetters(19) = "T"
        UpperCaseLetters(20) = "U"
        UpperCaseLetters(21) = "V"
        UpperCaseLetters(22) = "W"
        UpperCaseLetters(23) = "X"
        UpperCaseLetters(24) = "Y"
        UpperCaseLetters(25) = "Z"
        For i = 1 To Len(words)
            If CheckLetterAtoZ(Mid(words, i, 1)) Then i1 = i1 + 1
            Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
        Next
        For i = 1 To Len(words)
            If CheckUpperAtoZ(Mid(words, i, 1)) Then i2 = i2 + 1
            Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
        Next
        If i1 = i2 Then CheckForUpper = True
    End Function
    ''' <summary>
    ''' Compares the uppercased character with each table entry, so "a" and "A" both count. All 26
    ''' entries are checked even after a match.
    ''' </summary>
    Public Function CheckLetterAtoZ(ByVal letter As String) As Boolean
        Dim i As Integer
        For i = 0 To 25
            If UCase(letter) = UpperCaseLetters(i) Then
                CheckLetterAtoZ = True
            End If
            Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
        Next
    End Function
    ''' <summary>
    ''' Exact comparison, so only an uppercase A–Z character returns True.
    ''' </summary>
    Public Function CheckUpperAtoZ(ByRef letter As String) As Boolean
        Dim i As Integer
        For i = 0 To 25
            If letter = UpperCaseLetters(i) Then
                CheckUpperAtoZ = True
            End If
            Loop_Throttle(THROTTLE_ENUM.THROTTLE_LOWEST)
        Next
    End Function
    Public Function Format_Date(ByVal dateinput As Date, ByVal dateformat As String) As String
        Return Format(dateinput, dateformat)
    End Function
    Public Function TrimIt2(ByVal sline As String, Optional ByVal PreserveCase As Integer = 0) As String
        Return TrimItFast(sline, PreserveCase)
    End Function
    ''' <summary>
    ''' Repeatedly strips punctuation from both ends. Each round removes the whole run of the
    ''' current end character through TrimChar, until neither end is punctuation. Whitespace is then
    ''' trimmed and the result uppercased unless Preservecase is 1. "--(Sales Manager)!" gives
    ''' "SALES MANAGER". A space at an end is not in the set and stops the stripping, so " (x) "
    ''' gives "(X)".
    ''' </summary>
    Public Function TrimItFast(ByVal s As String, ByVal Preservecase As Integer)
        Dim schar As String
        Dim Found As Boolean
        Dim SpecialChar As String
        SpecialChar = "!@#$%^&*()_+-={}|[]\:" & Chr(34) & ";'<>?,./~`"
        Do While True
            Found = False
            If InStr(1, SpecialChar, Left(s, 1), vbTextCompare) > 0 Then
                schar = Left(s, 1)
                s = TrimChar(s, schar)
                Found = True
            End If
            If InStr(1, SpecialChar, Right(s, 1), vbTextCompare) > 0 Then
                schar = Right(s, 1)
                s = TrimChar(s, schar)
                Found = True
            End If
            If Not Found Or Len(s) = 0 Then
                Exit Do
            End If
        Loop
        If Preservecase = 1 Then
            Return TrimWhitespace(s)
        Else
            Return UCase(TrimWhitespace(s))
        End If
    End Function
    ''' <summary>
    ''' Replacements are chained. tc records that EscQuotes already holds a working copy, so each
    ''' later step works on that copy rather than on s. Order matters: in the default mode the
    ''' backslash is doubled first, so the backslashes added for quotes and line breaks are not
    ''' doubled again. In both modes "%" is escaped before "%0D", "%3C" and the rest are introduced,
    ''' so those are not re-escaped. For example, "it's &lt;b&gt;" becomes "it\'s %3Cb%3E". Text
    ''' needing no change is returned as s.
    ''' </summary>
    Public Function EscQuotes(ByVal s As String, Optional ByVal VBScript As Boolean = False) As String
        EscQuotes = ""
        Dim tc As Boolean
        If VBScript Then
            If InStr(1, s, Chr(34)) > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), Chr(34), Chr(34) & Chr(34))
                tc = True
            End If
            If InStr(1, s, "%") > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), "%", "%25")
                tc = True
            End If
            If InStr(1, s, vbCr) > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), vbCr, "%0D")
                tc = True
            End If
            If InStr(1, s, vbLf) > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), vbLf, "%0A")
                tc = True
            End If
            If InStr(1, s, "<") > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), "<", "%3C")
                tc = True
            End If
            If InStr(1, s, ">") > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), ">", "%3E")
                tc = True
            End If
        Else
            If InStr(1, s, "\") > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), "\", "\\")
                tc = True
            End If
            If InStr(1, s, "'") > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), "'", "\'")
                tc = True
            End If
            If InStr(1, s, vbCr) > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), vbCr, "\r")
                tc = True
            End If
            If InStr(1, s, vbLf) > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), vbLf, "\n")
                tc = True
            End If
            If InStr(1, s, "%") > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), "%", "%25")
                tc = True
            End If
            If InStr(1, s, "<") > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), "<", "%3C")
                tc = True
            End If
            If InStr(1, s, ">") > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), ">", "%3E")
                tc = True
            End If
            If InStr(1, s, Chr(34)) > 0 Then
                EscQuotes = Replace(IIf(tc, EscQuotes, s), Chr(34), "%22")
                tc = True
            End If
        End If
        If Not tc Then EscQuotes = s
    End Function


    ''' <summary>
    ''' Shadows the runtime UBound for the whole program and returns -1 when it throws, for example
    ''' for an array variable that is Nothing.
    ''' </summary>
    Public Function Ubound(ByVal obj As Array) As Integer
        Try
            Ubound = VB.UBound(obj)
        Catch ex As Exception
            Ubound = -1
        End Try
    End Function

    ''' <summary>
    ''' Removes a single trailing backslash, so "C:\Temp\" becomes "C:\Temp". A doubled one loses
    ''' only the last.
    ''' </summary>
    Public Function CheckPath(ByRef pathname As String) As String
        On Error Resume Next
        If Right$(pathname, 1) = "\" Then
            CheckPath = Left$(pathname, Len(pathname) - 1)
        Else
            CheckPath = pathname
        End If
    End Function

    ''' <summary>
    ''' Maps . " / \ [ ] : ; = , to underscores, a single quote or parentheses. For example,
    ''' "a.b/c:d" gives "a_b_c_d", and an extension dot is replaced too ("file.txt" gives
    ''' "file_txt").
    ''' </summary>
    Public Function SafePath(ByRef path As String) As String
        SafePath = Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(path, ".", "_"), Chr(34), "'"), "/", "_"), "\", "_"), "[", "("), "]", ")"), ":", "_"), ";", "_"), "=", "_"), ",", "_")
    End Function

    ''' <summary>
    ''' URL-encodes the whole string; HttpUtility.UrlEncode turns spaces into "+".
    ''' </summary>
    Public Function KillSpace(ByRef s As String) As String
        KillSpace = System.Web.HttpUtility.UrlEncode(s)
    End Function

    ''' <summary>
    ''' Goes through code page 1252 bytes, so characters outside Windows-1252 are not preserved
    ''' across an encode and decode.
    ''' </summary>
    Public Function EncodeBase64(ByVal str As String) As String
        Return Convert.ToBase64String(StringToBytes(str))
    End Function

    Public Function DecodeBase64(ByVal str As String) As String
        Return BytesToString(Convert.FromBase64String(str))
    End Function

    Public Function DecodeBase64Bytes(ByVal str As String) As Byte()
        Return Convert.FromBase64String(str)
    End Function

    Public Function EncodeBase64(ByVal bytearr() As Byte) As String
        Return Convert.ToBase64String(bytearr)
    End Function

    ''' <summary>
    ''' These two convert through code page 1252, one byte per character. They are the byte form the
    ''' program uses for Base64 and for HTTP posts.
    ''' </summary>
    Public Function BytesToString(ByVal ba() As Byte) As String
        Return System.Text.Encoding.GetEncoding(1252).GetString(ba)
    End Function

    Public Function StringToBytes(ByVal str As String) As Byte()
        Return System.Text.Encoding.GetEncoding(1252).GetBytes(str)
    End Function

    ''' <summary>
    ''' Whole seconds elapsed from midnight on 1 January 1899 to now, returned as Double.
    ''' </summary>
    Public Function Get_Timer_Ticks() As Double
        On Error Resume Next
        Get_Timer_Ticks = DateDiff(DateInterval.Second, #1/1/1899#, Now)
    End Function

    ''' <summary>
    ''' HttpUtility.HtmlEncode escapes &lt;, &gt;, &amp; and quotes. The optional flag does not
    ''' change the result.
    ''' </summary>
    Public Function HTMLencode(ByRef words As String, Optional ByRef addbreakchars As Boolean = False) As String
        Return System.Web.HttpUtility.HtmlEncode(words)
    End Function

    Public Function HTMLdecode(ByRef words As String, Optional ByRef extendedcodes As Boolean = False) As String
        Return System.Web.HttpUtility.HtmlDecode(words)
    End Function

    ''' <summary>
    ''' Asks Win32 for the temp path in a 256-character buffer, cuts it at the first null, and drops
    ''' the trailing backslash through CheckPath. On any error it shows a message box with the error
    ''' number and description and returns "".
    ''' </summary>
    Public Function GetTempDir() As String
        On Error GoTo errjump
        Dim lngRetVal As Integer, strTempPath As String, strReturn As String
        GetTempDir = ""
        Dim p2 As String
        Dim p3 As Integer

        strTempPath = Space(256)
        lngRetVal = GetTempPath(256, strTempPath)

        strReturn = Left$(strTempPath, 255)

        GetTempDir = CheckPath(Left$(strReturn, InStr(strReturn, vbNullChar) - 1))

ExitFunction:
        Exit Function

errjump:
        p2 = Err.Description
        p3 = Err.Number
        On Error Resume Next
        MsgBox("Error: GetTempDir; Error# " & p3 & "; Desc: " & p2)
        Resume ExitFunction
    End Function

    ''' <summary>
    ''' Returns True only when the file existed and was deleted. A missing file, or a failed delete,
    ''' returns False without raising.
    ''' </summary>
    Public Function KillFile(ByVal filename As String, Optional ByVal throwerr As Boolean = False) As Boolean
        Try
            If My.Computer.FileSystem.FileExists(filename) Then
                Kill(filename)
                KillFile = True
            Else
                Exit Function
            End If
        Catch ex As Exception
            KillFile = False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when it creates the directory. An existing directory and a failed creation
    ''' both return False.
    ''' </summary>
    Public Function MkDirectory(ByVal dirname As String, Optional ByVal throwerr As Boolean = False) As Boolean
        Try
            If My.Computer.FileSystem.DirectoryExists(dirname) Then
                Exit Function
            Else
                MkDir(dirname)
                MkDirectory = True
            End If
        Catch ex As Exception
            MkDirectory = False
        End Try
    End Function

    ''' <summary>
    ''' Copies under the same file name into foldername and never overwrites. It returns False when
    ''' the source is missing, when the target already exists, or when the copy throws.
    ''' </summary>
    Public Function CopyFileToFolder(ByVal filename As String, ByVal foldername As String) As Boolean
        Dim targetfile As String = foldername & "\" & System.IO.Path.GetFileName(filename)
        Try
            If My.Computer.FileSystem.FileExists(filename) Then
                If My.Computer.FileSystem.FileExists(targetfile) Then
                    Exit Function
                Else
                    FileCopy(filename, targetfile)
                    CopyFileToFolder = True
                End If
            Else
                CopyFileToFolder = False
            End If
        Catch ex As Exception
            CopyFileToFolder = False
        End Try
    End Function
    Public Function cnullempty(ByVal str As String) As String
        If str Is Nothing Then
            cnullempty = ""
        Else
            cnullempty = str
        End If
    End Function

    ''' <summary>
    ''' Processes pending Windows Forms messages on the calling thread, so other event handlers may
    ''' run before this returns.
    ''' </summary>
    Public Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Takes the text between the first and second "--", removes parentheses and trims it: "Inbox
    ''' -- (Sales) " gives "Sales". Without "--", the index 1 lookup throws and "" is returned.
    ''' </summary>
    Public Function ParsePCRmailFolder(ByVal foldername As String) As String
        Try
            Dim p1() As String
            p1 = Split(foldername, "--")
            ParsePCRmailFolder = Trim$(Replace(Replace(p1(1), ")", ""), "(", ""))
        Catch
            ParsePCRmailFolder = ""
        End Try
    End Function
    ''' <summary>
    ''' Replaces apostrophes with the "&amp;apos;" entity.
    ''' </summary>
    Public Function Fixquote(ByVal words As String) As String
        Fixquote = Replace(words, "'", "&apos;")
    End Function
    ''' <summary>
    ''' Splits on "||" and stores each part as a key in codebloc. The keys are then read back, each
    ''' is wrapped in single quotes after FixWord escaping, and they are joined with commas in the
    ''' order Keys returns them. For example, "a||O'Neil" yields the values 'a' and 'O''Neil'.
    ''' </summary>
    Public Function Combine_SQL_Values(ByVal actlist As String) As String
        Dim actlistarr() As String
        Dim i As Integer
        Dim hashobj As codebloc
        Dim hashstr() As String
        hashobj = New codebloc
        hashobj.DynamicInitializeError = False
        actlistarr = Split(actlist, "||")
        For i = LBound(actlistarr) To Ubound(actlistarr)
            hashobj.Item(actlistarr(i)) = ""
        Next
        hashstr = hashobj.Keys
        For i = LBound(hashstr) To Ubound(hashstr)
            hashstr(i) = "'" & FixWord(hashstr(i)) & "'"
        Next
        Combine_SQL_Values = Join(hashstr, ",")
    End Function
    ''' <summary>
    ''' Doubles apostrophes for a SQL string literal and removes NUL characters. With likeoperator,
    ''' "[" becomes "[[]" before "_" becomes "[_]", so the brackets added around "_" are not escaped
    ''' a second time.
    ''' </summary>
    Public Function FixWord(ByVal Drop As String, Optional ByVal likeoperator As Boolean = False) As String
        On Error Resume Next
        If InStr(1, Drop, vbNullChar) > 0 Then
            FixWord = Replace(Replace(Drop, vbNullChar, ""), "'", "''")
        Else
            FixWord = Replace(Drop, "'", "''")
        End If
        If likeoperator Then FixWord = Replace(Replace(FixWord, "[", "[[]"), "_", "[_]")
    End Function

    ''' <summary>
    ''' Starts the program through the shell with a hidden window, waits up to wait_timeout ms (10 s
    ''' by default), kills it and waits again if it is still running, and returns its exit code. The
    ''' function has no declared return type, so the code comes back as Object.
    ''' </summary>
    Public Function Exec_And_Wait(ByVal filename As String, ByVal parms As String, Optional ByVal wait_timeout As Integer = 10000)

        If InStr(1, filename, "\") = 0 Then
            '  no path in the filename means its in the application's own folder.
            filename = My.Application.Info.DirectoryPath & "\" & filename
        End If
        ' The long-path prefix is removed before the path is handed to the shell.
        If Left(filename, 4) = "\\?\" Then
            filename = Mid(filename, 5)
        End If

        Dim psi As New System.Diagnostics.ProcessStartInfo(filename, parms)
        Dim p As System.Diagnostics.Process
        psi.CreateNoWindow = True
        psi.ErrorDialog = False
        ' With shell execution, filename may also be a document that is opened by its associated
        ' program.
        psi.UseShellExecute = True
        psi.WindowStyle = ProcessWindowStyle.Hidden


        p = System.Diagnostics.Process.Start(psi)
        If Not p.WaitForExit(wait_timeout) Then
            p.Kill()
            p.WaitForExit()
        End If
        Exec_And_Wait = p.ExitCode
        p.Close()
    End Function

    ''' <summary>
    ''' POSTs the XML text, as the program's byte strings, to url and returns the reply, or "" when
    ''' the request fails or takes longer than timeoutseconds. The system proxy is used only when
    ''' configuseproxyserver is set.
    ''' </summary>
    Public Function PostXMLData(ByVal xml As String, ByVal url As String, Optional ByVal timeoutseconds As Integer = 60) As String
        Try
            Dim request As Net.HttpWebRequest = Net.WebRequest.Create(url)
            request.Method = "POST"
            request.ContentType = "text/xml"
            ' Both the connect and the read/write timeouts are set in milliseconds. A
            ' timeoutseconds above 2147483 overflows the Integer product, which the Catch turns
            ' into "".
            request.Timeout = timeoutseconds * 1000
            request.ReadWriteTimeout = timeoutseconds * 1000
            If Not configuseproxyserver Then request.Proxy = Nothing
            ' The reply is decoded as code page 1252 whatever charset the server declares,
            ' mirroring how the body is encoded here.
            Dim body() As Byte = StringToBytes(xml)
            Using stream As IO.Stream = request.GetRequestStream()
                stream.Write(body, 0, body.Length)
            End Using
            Using response As Net.WebResponse = request.GetResponse(), reply As New IO.MemoryStream
                response.GetResponseStream().CopyTo(reply)
                Return BytesToString(reply.ToArray())
            End Using
        Catch
            ' A non-success HTTP status also lands here, because GetResponse throws a WebException
            ' for it.
            Return ""
        End Try
    End Function

    ''' <summary>The recruiting server's import address for that connection.</summary>
    Public Function PostXMLData(ByVal xml As String, ByVal inhalerinfo As modInhalerRun.clsInhalerInfoStructure) As String
        Return PostXMLData(xml, inhalerinfo.DatabaseURL & "/pcrbin/inhale2.exe", 60)
    End Function

    ''' <summary>
    ''' True only when both "&lt;HTML" and "&lt;BODY" appear, case-insensitively, anywhere and in
    ''' any order. Otherwise the default False is returned.
    ''' </summary>
    Public Function ishtml(ByVal str As String) As Boolean
        If InStr(1, str, "<HTML", vbTextCompare) > 0 Then
            If InStr(1, str, "<BODY", vbTextCompare) > 0 Then
                Return True
            End If
        End If
    End Function


    ''' <summary>
    ''' Extension method on String. Only the last four characters are compared, so a full name such
    ''' as "report.pdf" works, and ".html" and ".docx" match "HTML" and "DOCX". Anything unlisted,
    ''' including short extensions such as ".js", returns fileUNKNOWN.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function FileEncodingByExt(ByVal ext As String) As enumEncodingTyp
        If Len(ext) > 4 Then
            ext = Right(ext, 4)
        End If
        Select Case UCase(ext)
            Case ".HTM", ".TXT", "HTML", ".XML"
                FileEncodingByExt = enumEncodingTyp.fileUTF
            Case ".DOC", ".PDF", "DOCX", ".RTF"
                FileEncodingByExt = enumEncodingTyp.fileBINARY
        End Select
    End Function

End Module
