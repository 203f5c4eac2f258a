' Converts documents among DOC, DOCX, RTF, plain text, HTML and PDF, highlights search phrases
' inside RTF or HTML markup, and swaps HTML tags for markers so text can pass through a spell
' checker and come back. ConvertDoc moves a document through intermediate formats by calling
' WordToRTF (Aspose.Words, with optional Word automation), PDFToText (an external pdftotext.exe),
' StripHTML, and RTFToText and TextToRTF (both through a RichTextBox); ConvertDocument chooses the
' route from the file extension and packs the results into a codebloc. The highlighters first scan
' the markup into a list of words with document positions, then match phrases against consecutive
' words, then insert tags working from the end of the document backwards. Spell_Encode must run
' before Spell_Decode on the same instance, because the removed tags wait in the tags field until
' they are restored in order. Temporary files go under ConvertPath\convert, where files older than
' 0.0625 day are deleted.
Imports System.IO

Friend Class clsPCRTXT32
    ''' <summary>
    ''' ConvertDoc's loop and Get_Extension switch on these values. HTML2000_FORMAT is chosen by
    ''' ConvertDoc itself when HTML input carries the Office namespace in its first 500 characters.
    ''' </summary>
    Public Enum DOC_FORMAT_ENUM
        UNKNOWN_FORMAT = 0
        RTF_FORMAT = 1
        HTML_FORMAT = 2
        TXT_FORMAT = 3
        DOC_FORMAT = 4
        HTML2000_FORMAT = 5
        DOCX_FORMAT = 6
        PDF_FORMAT = 10
    End Enum
    ''' <summary>
    ''' One candidate word. beg is the document position of its first character, and endpos the
    ''' position before which the end tag goes. begtag and endtag are filled only when a phrase
    ''' matches.
    ''' </summary>
    Private Structure wordlist
        Dim word As String
        Dim beg As Integer
        Dim endpos As Integer
        Dim begtag As String
        Dim endtag As String
    End Structure

    ''' <summary>
    ''' Copied into the helper instance that ConvertDocument creates, so the Word automation setting
    ''' carries over to its conversions.
    ''' </summary>
    Private m_fallbacktoword As Boolean
    ''' <summary>
    ''' When True, WordToRTF sends DOCX files straight to Word automation and uses it as a second
    ''' try for other input that Aspose.Words could not turn into RTF; when False only Aspose.Words
    ''' is used.
    ''' </summary>
    Public Property FallbackToWord() As Boolean
        Get
            Return m_fallbacktoword
        End Get
        Set(ByVal Value As Boolean)
            m_fallbacktoword = Value
        End Set
    End Property
    ''' <summary>
    ''' WordToRTF_Automation uses these two to find the Word window by the unique caption it sets,
    ''' and from it the process id that the watchdog thread kills.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hWnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    Private wordVersion As Integer
    Private wordExists As Boolean
    Private Const CP_UTF8 = 65001

    ''' <summary>
    ''' Returns the converted text; on failure it returns an error message string instead, so
    ''' callers cannot tell an error from content by type. notImplemented is ByVal, so setting it
    ''' inside only ends this loop and is not seen by the caller.
    ''' </summary>
    Public Function ConvertDoc(ByVal fileContents As String, ByVal toFormat As DOC_FORMAT_ENUM, ByVal FromFormat As DOC_FORMAT_ENUM, ByVal notImplemented As Boolean) As String
        Dim DocText As String
        Dim i As Integer
        Dim frmt As DOC_FORMAT_ENUM

        On Error GoTo L1
        DocText = fileContents
        ' Only HTML input is checked for the Office namespace, and only in its first 500
        ' characters; a match relabels the source so it still takes the StripHTML route.
        If FromFormat = DOC_FORMAT_ENUM.HTML_FORMAT Then
            If InStr(1, Left(fileContents, 500), "XMLNS:O=""URN:SCHEMAS-MICROSOFT-COM:OFFICE:OFFICE""", vbTextCompare) > 0 Then FromFormat = DOC_FORMAT_ENUM.HTML2000_FORMAT
        Else
            ' For non-HTML sources HTML2000 output is treated as plain HTML, since the TXT branch
            ' has no HTML2000 case.
            If toFormat = DOC_FORMAT_ENUM.HTML2000_FORMAT Then toFormat = DOC_FORMAT_ENUM.HTML_FORMAT
        End If
        frmt = FromFormat
        ' Each pass converts one step and relabels frmt. Example: PDF to RTF runs PDFToText (PDF
        ' to TXT), then TextToRTF (TXT to RTF), and stops with i = 2. A source with no Case, such
        ' as UNKNOWN_FORMAT, leaves the text unchanged until the cap of 4 passes ends the loop.
        ' HTML without the Office namespace that is asked for HTML2000 also ends as plain text at
        ' that cap.
        Do Until toFormat = frmt Or notImplemented Or i >= 4
            Select Case frmt
                Case (DOC_FORMAT_ENUM.DOC_FORMAT)
                    DocText = WordToRTF(DocText)
                    frmt = DOC_FORMAT_ENUM.RTF_FORMAT
                Case (DOC_FORMAT_ENUM.DOCX_FORMAT)
                    DocText = WordToRTF(DocText)
                    frmt = DOC_FORMAT_ENUM.RTF_FORMAT
                Case (DOC_FORMAT_ENUM.HTML_FORMAT)
                    DocText = StripHTML(DocText)
                    frmt = DOC_FORMAT_ENUM.TXT_FORMAT
                Case (DOC_FORMAT_ENUM.HTML2000_FORMAT)
                    DocText = StripHTML(DocText)
                    frmt = DOC_FORMAT_ENUM.TXT_FORMAT
                Case (DOC_FORMAT_ENUM.PDF_FORMAT)
                    DocText = PDFToText(DocText)
                    frmt = DOC_FORMAT_ENUM.TXT_FORMAT
                ' RTF to DOC only relabels frmt, so the text returned for DOC output is the RTF
                ' itself. RTF to HTML goes through text first and is wrapped in the TXT branch on
                ' the next pass.
                Case (DOC_FORMAT_ENUM.RTF_FORMAT)
                    Select Case toFormat
                        Case DOC_FORMAT_ENUM.DOC_FORMAT
                            frmt = DOC_FORMAT_ENUM.DOC_FORMAT
                        Case (DOC_FORMAT_ENUM.HTML_FORMAT)
                            DocText = RTFToText(DocText)
                            frmt = DOC_FORMAT_ENUM.TXT_FORMAT
                        Case (DOC_FORMAT_ENUM.TXT_FORMAT)
                            DocText = RTFToText(DocText)
                            frmt = DOC_FORMAT_ENUM.TXT_FORMAT
                        ' PDF output is not produced: the text is emptied and the flag ends the
                        ' loop, so the result is an empty string.
                        Case (DOC_FORMAT_ENUM.PDF_FORMAT)
                            DocText = ""
                            notImplemented = True
                    End Select
                Case (DOC_FORMAT_ENUM.TXT_FORMAT)
                    Select Case toFormat
                        Case (DOC_FORMAT_ENUM.DOC_FORMAT)
                            DocText = TextToRTF(DocText)
                            frmt = DOC_FORMAT_ENUM.RTF_FORMAT
                        Case (DOC_FORMAT_ENUM.HTML_FORMAT)
                            ' Text becomes HTML by encoding it with Ns_Common.HTMLEncode and
                            ' wrapping it in a bare html/body pair.
                            DocText = "<html><body>" & Ns_Common.HTMLEncode(DocText) & "</body></html>"
                            frmt = DOC_FORMAT_ENUM.HTML_FORMAT
                        Case (DOC_FORMAT_ENUM.RTF_FORMAT)
                            DocText = TextToRTF(DocText)
                            frmt = DOC_FORMAT_ENUM.RTF_FORMAT
                        Case (DOC_FORMAT_ENUM.PDF_FORMAT)
                            DocText = ""
                            notImplemented = True
                        Case (DOC_FORMAT_ENUM.TXT_FORMAT)
                    End Select
            End Select
            i = i + 1
        Loop
L0:
        Return DocText
' Any runtime error in the loop lands here; a message box shows the number and description
' (blocking until dismissed), and that same message is returned as the result.
L1:
        DocText = "Error in PCRTXT32.ConvertDoc; Error#: " & Err.Number & "; Description: " & Err.Description
        MsgBox(DocText)
        On Error Resume Next
        Resume L0
    End Function
    ''' <summary>
    ''' Byte overload; the bytes become a string through BytesToString and then take the string path
    ''' below.
    ''' </summary>
    Public Function RTFToText(ByVal src() As Byte) As String
        Return RTFToText(BytesToString(src))
    End Function
    ''' <summary>
    ''' Returns an empty string on any failure, including RTF the RichTextBox rejects. The control
    ''' is created per call and disposed in Finally.
    ''' </summary>
    Public Function RTFToText(ByVal src As String) As String
        Dim rtf As RichTextBox = New RichTextBox
        Dim s As String
        Dim s2 As String

        Try
            ' Only the first 20 characters are inspected: input without "{\rtf1" there but with
            ' "<html" is treated as HTML and stripped instead of parsed.
            s = Left(src, 20)
            If InStr(1, s, "{\rtf1", vbBinaryCompare) = 0 Then
                If InStr(1, s, "<html", vbTextCompare) > 0 Then
                    Return (StripHTML(src))
                End If
            End If
            ' Renaming each "{\header" group to "{\par" turns header destinations into ordinary
            ' groups, so their text appears in the RichTextBox's plain text.
            If InStr(1, src, "{\header", vbTextCompare) > 0 Then src = Replace(src, "{\header", "{\par", 1, -1, vbTextCompare)
            rtf.WordWrap = False
            rtf.Multiline = True
            rtf.Rtf = src
            ' The plain text is reshaped into CRLF-separated pieces: LF becomes CRLF, each tab
            ' becomes CRLF, and each run of four spaces becomes CRLF. Example: "Name\tDate"
            ' becomes "Name" CRLF "Date", and eight spaces become two line breaks.
            s2 = Replace(Replace(Replace(rtf.Text, vbLf, vbCrLf), vbTab, vbCrLf), "    ", vbCrLf)
            Return (s2)
        Catch
            Return ""
        Finally
            rtf.Clear()
            rtf.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Writes the PDF data to a uniquely named file, runs pdftotext.exe from ApplicationPath on it,
    ''' reads the text file it produced and deletes both files.
    ''' </summary>
    Public Function PDFToText(ByVal doctext As String) As String
        'Write doctext to convert folder
        'Call pdftotext with file and path as arguments
        'Read back textconversion
        'Delete all files
        'Return text conversion
        Dim file As String
        Dim converting_path As String
        Dim newFilename As String
        Dim tmpResume_pdfname As String
        Dim tmpResume_txtname As String


        ' With errors resumed, a failed save, a timed-out tool or a missing output file leaves the
        ' result empty rather than raising.
        On Error Resume Next
        PDFToText = ""
        converting_path = ConvertPath & "\convert"
        Setup_Temp_Folder(converting_path)
        ' The GUID has "-", "[" and "]" removed, so both temporary names share one plain
        ' hexadecimal stem, e.g. stem.pdf and stem.txt.
        newFilename = GUIDGen(True)
        newFilename = Replace(newFilename, "-", "")
        newFilename = Replace(newFilename, "[", "")
        newFilename = Replace(newFilename, "]", "")
        tmpResume_pdfname = converting_path & "\" & newFilename & ".pdf"
        tmpResume_txtname = converting_path & "\" & newFilename & ".txt"
        Save_File_b(tmpResume_pdfname, StringToBytes(doctext))
        ' Flags passed to the tool: -q quiet, -nopgbrk no page-break characters, -layout keep
        ' physical layout; both paths are quoted so spaces in ConvertPath survive. The last
        ' argument 10000 is the wait limit given to Exec_And_Wait.
        Exec_And_Wait(ApplicationPath & "\pdftotext.exe", "-q -nopgbrk -layout """ & tmpResume_pdfname & """ """ & tmpResume_txtname & """", 10000)
        PDFToText = My.Computer.FileSystem.ReadAllText(tmpResume_txtname)
        KillFile(tmpResume_pdfname, False)
        KillFile(tmpResume_txtname, False)
    End Function
    ''' <summary>
    ''' Returns RTF text, or an empty string on any exception. A "PK" start marks DOCX; everything
    ''' else is tried with Aspose.Words first. Word automation is used only when FallbackToWord is
    ''' set.
    ''' </summary>
    Public Function WordToRTF(ByVal DocText As String, Optional ByVal cleartempfolder As Boolean = True) As String
        Dim tData As String
        Dim outputText As String
        Dim outputBin() As Byte
        Dim filename As String
        Dim retval As Integer
        Dim outputlen As Integer
        Dim dt As Date
        Dim appPath As String
        Dim i As Integer
        Dim method As Integer
        Dim newFilename As String
        Dim file_ext As String
        Dim connectorName As String
        Dim FilePath As String

        Try
            MkDirectory(ConvertPath & "\convert")

            ' Ages out old files before adding new ones; the same rule is in Setup_Temp_Folder.
            If cleartempfolder Then
                filename = Dir(ConvertPath & "\convert\*.*")
                Do Until filename = ""
                    dt = FileDateTime(ConvertPath & "\convert\" & filename)
                    ' ToOADate values are in days, so 0.0625 is 1.5 hours. Example: a file stamped
                    ' 10:00 is deleted by a call at 11:31 but kept at 11:29.
                    If Now.ToOADate - dt.ToOADate > 0.0625 Then Kill(ConvertPath & "\convert\" & filename)
                    filename = Dir()
                Loop
            End If


            outputText = ""
            outputBin = Nothing
            filename = ""
            FilePath = ""
            outputlen = 0


            newFilename = Replace(GUIDGen, "-", "")
            newFilename = Replace(newFilename, "[", "")
            newFilename = Replace(newFilename, "]", "")
            ' The file is saved to disk in this branch for the automation path only; with
            ' FallbackToWord off it is converted from memory by docxtortf and the saved copy is
            ' deleted below.
            If Left(DocText, 2) = "PK" Then
                'This is a DOCX file
                outputlen = (Len(DocText) * 10) + 1000
                ReDim outputBin(outputlen)
                filename = ConvertPath & "\convert\" & newFilename & ".docx"
                Save_File(filename, DocText)
                ' FallbackToWord sends DOCX straight to Word automation without trying
                ' Aspose.Words.
                If FallbackToWord Then
                    outputText = WordToRTF_Automation(filename)
                Else
                    If Len(outputText) = 0 Then
                        outputText = docxtortf(DocText)
                    End If
                End If
            Else
                'This is a text or doc file
                outputlen = (Len(DocText) * 2) + 1000
                ReDim outputBin(outputlen)
                method = 0
                ' method is set to 0 just above, so docxtortf always runs for non-DOCX input.
                If method <> 1 Then
                    outputText = docxtortf(DocText)
                End If
                If FallbackToWord Then
                    ' The result counts as RTF only if it starts with "{\rtf1" after trimming;
                    ' otherwise Word gets up to two attempts on the saved .doc file, the second
                    ' only if the first also fails that test.
                    If Left(Trim(outputText), 6) <> "{\rtf1" Then
                        ' Word reads the document from a file, so the DOC data is saved first.
                        filename = ConvertPath & "\convert\" & newFilename & ".doc"
                        Save_File(filename, DocText)
                        outputText = WordToRTF_Automation(filename)
                        If Left(Trim(outputText), 6) <> "{\rtf1" Then
                            outputText = WordToRTF_Automation(filename)
                        End If
                    End If
                End If
            End If
            ' filename is still empty when nothing was saved, so this deletes the saved .docx or
            ' .doc when one was written.
            KillFile(filename, False)
            Return (outputText)
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Opens DocFileName in a Word instance created through COM, saves it as convert.rtf in the
    ''' convert folder, and returns that file's contents. Each step sits in its own Try, so a
    ''' failure anywhere still reaches quitting Word and reading back whatever file exists; if none
    ''' exists the result stays Nothing.
    ''' </summary>
    Public Function WordToRTF_Automation(ByVal DocFileName As String) As Object
        Dim sTitle As String
        Dim sText As String
        Dim Result As Integer
        Dim outputBin() As Byte
        Dim filename As String
        Dim retval As Integer
        Dim outputlen As Integer
        Dim method As Integer
        Dim FilePath As String
        Dim Libtxt As String
        Dim INI_WORD As String
        Dim obj As Object

        Dim file As String
        Dim convertFolder As String
        Dim appPath As String

        convertFolder = ConvertPath & "\convert"
        Setup_Temp_Folder(convertFolder)
        ' The GUID becomes the Word window caption, giving FindWindow a title no other window is
        ' likely to have.
        sText = GUIDGen(True)

        Try
            INI_WORD = "WORD.APPLICATION"
            Libtxt = ""
            wordObj = CreateObjectX(INI_WORD, Libtxt)
            wordObj.DisplayAlerts = 0
            wordObj.caption = sText
        Catch ex As Exception
        End Try
        Libtxt = vbNullString
        ' Passing vbNullString as the class name makes FindWindow match by title alone; pid then
        ' receives the owning process id for the watchdog.
        wordhwnd = FindWindow(Libtxt, sText)
        GetWindowThreadProcessId(wordhwnd, pid)
        ' The watchdog thread runs in the background and kills the Word process after about 30
        ' seconds unless it is aborted first, so a hung Open or SaveAs cannot block forever.
        Dim thr As New System.Threading.Thread(AddressOf WDT_WordApplication)
        thr.SetApartmentState(Threading.ApartmentState.STA)
        thr.IsBackground = True
        thr.Start(pid)
        Try
            ' Auto macros are turned off before the document is opened so its macros do not run
            ' during the conversion; screen updating is turned off as well.
            wordObj.application.WordBasic.DisableAutoMacros()
            wordObj.application.ScreenUpdating = False
        Catch ex As Exception
        End Try
        Try
            ' OPEN THE DOCUMENT
            obj = wordObj.Documents.Open(DocFileName)
            KillFile(convertFolder & "\convert.rtf", False)
            obj.AttachedTemplate.Saved = True
            ' convert.rtf is deleted first so a stale copy from an earlier call cannot be read
            ' back if this save fails. Format code 6 is passed to SaveAs and the result is read as
            ' RTF.
            obj.SaveAs(convertFolder & "\convert.rtf", 6)
            obj.Close()
        Catch ex As Exception
        End Try
        Try
            ' Word is quit and the reference dropped before the watchdog is stopped, so the
            ' process ends normally when it can.
            wordObj.Quit()
            wordObj = Nothing
        Catch ex As Exception
        End Try
        Try
            ' Aborting the watchdog after a normal quit prevents it from later killing a process
            ' id that may by then belong to another program.
            thr.Abort()
        Catch ex As Exception
        End Try

        'Retrieve resulting file
        retval = -(Open_File(convertFolder & "\convert.rtf", WordToRTF_Automation))
        KillFile(convertFolder & "\convert.rtf", False)
    End Function
    ''' <summary>
    ''' Watchdog body: waits 30 one-second sleeps (30 seconds) and then kills the process with the
    ''' given id. Returns False if that process no longer exists or cannot be killed.
    ''' </summary>
    Private Function WDT_WordApplication(ByVal pid As Integer) As Boolean
        Dim i As Integer
        Dim proc As Process

        ' Sleeping in one-second steps rather than one long sleep still lets thr.Abort interrupt
        ' the wait.
        For i = 1 To 30
            System.Threading.Thread.Sleep(1000)
        Next
        Try
            proc = Process.GetProcessById(pid)
            proc.Kill()
            Return (True)
        Catch
            Return (False)
        End Try
    End Function
    Public Function TextToRTF(ByVal src() As Byte) As String
        Return TextToRTF(BytesToString(src))
    End Function
    ''' <summary>
    ''' An empty input returns an empty string without creating a control; otherwise the RichTextBox
    ''' builds RTF from the plain text, and any failure returns an empty string.
    ''' </summary>
    Public Function TextToRTF(ByVal src As String) As String
        If src = "" Then Return ("")
        Dim rtf As RichTextBox = New RichTextBox

        Try
            rtf.Text = src
            Return (rtf.Rtf)
        Catch
            Return ("")
        Finally
            rtf.Clear()
            rtf.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Wraps HighlightHTML; on any error the document comes back unchanged. findphrases uses "|"
    ''' between phrases and spaces between words, e.g. "project manager|sql".
    ''' </summary>
    Public Function HTMLHighlight(ByVal Document As String, ByVal findphrases As String, Optional ByVal begtag As String = "<span style=""background-color:yellow"">", Optional ByVal endtag As String = "</span>") As String
        On Error GoTo L0
        Return (HighlightHTML(Document, findphrases, begtag, endtag))
L0:
        Return (Document)
    End Function
    ''' <summary>
    ''' Wraps HighlightRTF with the same phrase format; the default tags open and close an RTF group
    ''' that sets character shading, so each matched word gets its own group.
    ''' </summary>
    Public Function RTFHighlight(ByVal Document As String, ByVal findphrases As String, Optional ByVal begtag As String = "{\chshdng0\chcfpat0\chcbpat7\animtext5 ", Optional ByVal endtag As String = "}") As String
        On Error GoTo L0
        Return (HighlightRTF(Document, findphrases, begtag, endtag))
L0:
        Return (Document)
    End Function
    ''' <summary>
    ''' Three passes over the document. Pass 1 walks it character by character, keeps a stack of
    ''' open groups and records each text word with its position in wordlist. Pass 2 normalises the
    ''' phrases. Pass 3 marks matching word runs and inserts tags from the last word back to the
    ''' first, so earlier positions stay valid.
    ''' </summary>
    Private Function HighlightRTF(ByVal doc As String, ByVal phrase As String, Optional ByVal begtag As String = "{\chshdng0\chcfpat0\chcbpat7\animtext5 ", Optional ByVal endtag As String = "}") As String
        Dim str As String
        Dim stack As String
        Dim instack, inword, space, inpict, nextword As Boolean
        Dim pos, nextpos, i, x As Integer
        Dim result As String
        Dim wordlist(0) As wordlist
        Dim phrases() As String
        Dim word As String
        Dim newpos As Integer
        Dim ignore As String
        Dim ignore2 As String

        stack = ""
        instack = False
        pos = 0
        ' Anything not starting with "{\rtf1" is returned untouched.
        If Left(doc, 6) <> "{\rtf1" Then Return (doc)
        For i = 1 To Len(doc)
            str = Mid(doc, i, 1)
            ' Every brace updates the group stack and sets instack, so pos is recomputed only when
            ' the nesting changes.
            If str = "{" Then
                AddToStack(Mid(doc, i, 200), stack)
                instack = True
            End If
            If str = "}" Then
                RemoveFromStack(stack)
                instack = True
            End If
            ' pos sums the positions of the non-text destinations: font table, color table, info,
            ' stylesheet, "{\*" groups, pictures and objects. Any nonzero value means the current
            ' character is inside one of them and is skipped. Each pattern starts with "|", so it
            ' matches only a group below the outermost one. Example: stack "{\rtf1|{\fonttbl"
            ' gives pos > 0.
            If instack Then
                pos = InStr(1, stack, "|{\fonttbl", vbTextCompare) + _
                            InStr(1, stack, "|{\colortbl", vbTextCompare) + _
                            InStr(1, stack, "|{\info", vbTextCompare) + _
                            InStr(1, stack, "|{\stylesheet", vbTextCompare) + _
                            InStr(1, stack, "|{\*", vbTextCompare) + _
                            InStr(1, stack, "|{\pict", vbTextCompare) + _
                            InStr(1, stack, "|{\object", vbTextCompare)
                instack = False
            End If
            ' Only characters outside skipped destinations can start words.
            If pos = 0 Then
                ' A backslash begins a control word, which is not text. Control words that
                ' separate text (paragraph, line, page, tab, dashes and spaces, cell, row,
                ' section, bullet) set nextword, so the next delimiter starts a new word even when
                ' it is not a break character.
                If str = "\" Then 'new word off of control word?
                    inword = True
                    If Mid(doc, i, 4) = "\par" And Mid(doc, i, 5) <> "\pard" Then nextword = True

                    If Mid(doc, i, 5) = "\line" Or _
                        Mid(doc, i, 5) = "\page" Then nextword = True

                    If Mid(doc, i, 4) = "\tab" Then nextword = True

                    If Mid(doc, i, 7) = "\emdash" Or _
                        Mid(doc, i, 7) = "\endash" Then nextword = True

                    If Mid(doc, i, 8) = "\emspace" Or _
                       Mid(doc, i, 8) = "\enspace" Then nextword = True

                    If Mid(doc, i, 5) = "\cell" Then nextword = True
                    If Mid(doc, i, 4) = "\row" Then nextword = True
                    If Mid(doc, i, 5) = "\sect" Then nextword = True

                    If Mid(doc, i, 7) = "\bullet" Then nextword = True

                End If
                ' A space, line break or brace ends the control word, so the characters that
                ' follow are text again.
                If str = " " Or _
                    str = vbCr Or _
                    str = vbLf Or _
                    str = "}" Or _
                    str = "{" Then inword = False

                If inword = False Then 'start accumulating word
                    If str <> "}" And str <> "{" Then '' ignore these characters
                        ignore = ""
                        ignore2 = ""
                        ' A break character starts a word at the next character; Prep_Word_Rtf
                        ' records it and i moves to newpos when that lies ahead, skipping the
                        ' word's characters.
                        If breakchar(str, ignore, ignore2) Then
                            result = Prep_Word_Rtf(Mid(doc, i + 1, 50), i + 1, wordlist, newpos)
                            If newpos > i Then i = newpos
                        Else
                            If nextword Then result = Prep_Word_Rtf(Mid(doc, i + 1, 50), i + 1, wordlist, newpos)
                            'Increment file pointer here
                            If newpos > i Then i = newpos
                        End If
                        nextword = False
                    End If
                End If
            End If
        Next
        'Strip non-word chars from search phrases
        For i = 1 To Len(phrase)
            str = Mid(phrase, i, 1)
            ' "|" is passed as the exception to breakchar, so phrase separators survive while
            ' every other break character in the phrases becomes a space.
            word = "|"
            ignore = ""
            If breakchar(str, word, ignore) Then
                Mid(phrase, i) = " "
            End If
        Next
        'Trim to words
        Do While InStr(1, phrase, "  ") > 0
            ' Collapsing runs of spaces leaves single spaces between words, which CheckForPhrase
            ' splits on. Example: "C#, sql|project  manager" becomes "C# sql|project manager".
            phrase = Replace(phrase, "  ", " ")
        Loop
        ' Each phrase is tried at each word position, starting at 1 because entry 0 of wordlist is
        ' an empty placeholder that is never filled.
        phrases = Split(phrase, "|")
        For x = 1 To Ubound(wordlist)
            For i = 0 To Ubound(phrases)
                word = Trim(phrases(i))
                CheckForPhrase(word, wordlist, x, begtag, endtag)
            Next
        Next
        ' Working backwards keeps positions valid: inserting at a later position never shifts an
        ' earlier one. For each word the end tag goes in before the begin tag, because endpos is
        ' after beg.
        For i = Ubound(wordlist) To 0 Step -1
            If wordlist(i).endtag <> "" Then _
                InsertTag(doc, wordlist(i).endtag, wordlist(i).endpos, "END")
            If wordlist(i).begtag <> "" Then _
                InsertTag(doc, wordlist(i).begtag, wordlist(i).beg, "BEG")
        Next
        Return (doc)
    End Function
    ''' <summary>
    ''' Pushes a label for a group that opens at Data's first character. The label is cut at the
    ''' next backslash from position 3, the next "{" and the first space. Example: "{\fonttbl{\f0
    ''' Arial;}}" gives "{\fonttbl". After the first entry, labels are joined with "|", which the
    ''' pattern checks in HighlightRTF rely on.
    ''' </summary>
    Private Sub AddToStack(ByVal Data As String, ByRef stack As String)
        Dim i As Integer
        i = InStr(3, Data, "\")
        If i > 0 Then Data = Left(Data, i - 1)
        i = InStr(2, Data, "{")
        If i > 0 Then Data = Left(Data, i - 1)
        i = InStr(1, Data, " ")
        If i > 0 Then Data = Left(Data, i - 1)
        If Data <> "" Then
            stack = stack & IIf(stack = "", "", "|") & Data
        End If
    End Sub
    ''' <summary>
    ''' Pops the last "|"-separated label. A stack with a single label has no "|", so that label is
    ''' never removed.
    ''' </summary>
    Private Sub RemoveFromStack(ByRef stack As String)
        Dim i As Integer
        i = InStrRev(stack, "|")
        If i > 0 Then stack = Left(stack, i - 1)
    End Sub
    Public Function OpenBinaryFile(ByVal sfilename As String) As Byte()
        Return My.Computer.FileSystem.ReadAllBytes(sfilename)
    End Function
    ''' <summary>
    ''' Records the word that starts at Data's first character; offset is that character's position
    ''' in the document. Reading stops at the first break character, backslash included, so a word
    ''' never runs into a control word. Example: Data "Hello world" at offset 100 gives word
    ''' "Hello", beg 100 and endpos 105 (the space, before which the end tag goes). If newpos
    ''' is still 0, it becomes 104.
    ''' </summary>
    Private Function Prep_Word_Rtf(ByVal Data As String, ByVal offset As Integer, ByRef highlightlist() As wordlist, ByRef newpos As Integer) As String
        Dim str As String
        Dim s As String
        Dim word As String
        Dim i As Integer
        Dim z As Integer
        Dim c As String
        Dim x As Boolean
        Dim lastpos As Integer

        word = ""
        ' A word cannot start with a space, so two delimiters in a row record nothing.
        If Left(Data, 1) = " " Then Return (word)
        For i = 1 To Len(Data)
            str = Mid(Data, i, 1)
            lastpos = i
            If str = "\" And Mid(Data, i, 4) <> "\tab" And Mid(Data, i, 4) <> "\par" And Mid(Data, i, 5) <> "\line" And Mid(Data, i, 5) <> "\page" Then
                x = True
                Exit For
            End If
            If x = False Then
                s = "" : c = ""
                If breakchar(str, s, c) = True Then Exit For
            End If
            If x = False Then word = word & str
            If x = True And (str = " " Or str = "}") Then x = False
        Next
        ' Words made only of whitespace are not recorded. The list grows by one each time, so
        ' indices follow document order.
        If Len(Trim(word)) > 0 Then
            z = Ubound(highlightlist) + 1
            ReDim Preserve highlightlist(z)
            highlightlist(z).word = word
            highlightlist(z).beg = offset
            highlightlist(z).endpos = offset + lastpos - 1
            If newpos = 0 Then newpos = offset + lastpos - 2
        End If
        Return (word)
    End Function
    ''' <summary>
    ''' Returns True for characters that end a word: codes below 48 and the ranges 58-64, 91-96 and
    ''' 123-191. Letters, digits and codes from 192 up are word characters. Example: in "C#, SQL"
    ''' the comma and space break, but "#" and "+" are kept so "C#" and "C++" stay whole. An empty
    ''' string returns False.
    ''' </summary>
    Private Function breakchar(ByRef character As String, Optional ByRef ignore As String = "", Optional ByRef ignore2 As String = "") As Boolean
        If character = "" Then Exit Function
        If Asc(character) < 48 Then breakchar = True
        If Asc(character) > 90 And Asc(character) < 97 Then breakchar = True
        If Asc(character) > 57 And Asc(character) < 65 Then breakchar = True
        If Asc(character) > 122 And Asc(character) < 192 Then breakchar = True
        ' These exceptions come after the range tests, so they override them; the ignore and
        ' ignore2 checks come later still and override everything, including the space rule.
        If character = "+" Then breakchar = False
        If character = "#" Then breakchar = False
        If character = " " Then breakchar = True
        If character = ignore Then breakchar = False
        If character = ignore2 Then breakchar = False
    End Function
    ''' <summary>
    ''' Marks word entries from offset onward when they match phrase word for word, ignoring case.
    ''' Each matched entry gets its own begin and end tags, so a two-word phrase yields two
    ''' highlighted words rather than one span.
    ''' </summary>
    Private Sub CheckForPhrase(ByRef phrase As String, ByRef highlightlist() As wordlist, ByRef offset As Integer, ByRef begtag As String, ByRef endtag As String)
        Dim words() As String
        Dim rightcnt As Integer
        Dim i As Integer
        Dim bln As Boolean

        If phrase = "" Then Exit Sub
        words = Split(phrase)
        ' The first phrase word must equal the word at offset; each later phrase word must equal
        ' the entry that follows. Running past the end of the list counts as a mismatch.
        If LCase(words(0)) = LCase(highlightlist(offset).word) Then
            bln = True
            If Ubound(words) > 0 Then
                For i = 1 To Ubound(words)
                    If offset + i <= Ubound(highlightlist) Then
                        If LCase(words(i)) = LCase(highlightlist(offset + i).word) Then
                            rightcnt = i
                        Else
                            bln = False
                        End If
                    Else
                        bln = False
                    End If
                Next
                ' bln is still True only if every word matched, in which case rightcnt equals the
                ' last phrase index, so the whole run is tagged.
                If bln Then
                    For i = 0 To rightcnt
                        highlightlist(offset + i).begtag = begtag
                        highlightlist(offset + i).endtag = endtag
                    Next
                End If
            Else
                highlightlist(offset).begtag = begtag
                highlightlist(offset).endtag = endtag
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inserts tag in front of position pos by editing doc in place (ByRef); "BEG" and "END" are
    ''' handled the same way. The function's own return value stays empty, and callers use only the
    ''' changed doc.
    ''' </summary>
    Private Function InsertTag(ByRef doc As String, ByRef tag As String, ByRef pos As Integer, ByRef typ As String) As String
        Dim pre As String
        Dim post As String

        On Error GoTo L0
        pre = "" : post = "" : InsertTag = ""
        If typ = "BEG" Then
            pre = Left(doc, pos - 1)
            post = Mid(doc, pos)
        End If
        If typ = "END" Then
            pre = Left(doc, pos - 1)
            post = Mid(doc, pos)
        End If
        doc = pre & tag + post
        Exit Function
L0:
        Return (doc)
    End Function
    ''' <summary>
    ''' Same three passes as HighlightRTF, adapted to HTML. doc and phrase are ByRef, so the
    ''' caller's variables receive the tagged document and the normalised phrase string.
    ''' </summary>
    Private Function HighlightHTML(ByRef doc As String, ByRef phrase As String, Optional ByRef begtag As String = "<span style=""background-color:yellow"">", Optional ByRef endtag As String = "</span>") As String
        Dim str As String
        Dim i As Integer
        Dim stack As String
        Dim instack, inword, space, inpict, nextword As Boolean
        Dim pos, nextpos As Integer
        Dim result As String
        Dim wordlist(0) As wordlist
        Dim x As Integer
        Dim phrases() As String
        Dim word As String
        Dim newpos As Integer
        Dim nextchar As String
        Dim ignore As String
        Dim ignore2 As String

        stack = ""
        instack = False
        pos = 0
        ' Text without any "<" is treated as plain text: CRLF becomes <br> and the whole is
        ' wrapped in a span, so tags can be inserted into valid markup.
        If InStr(1, doc, "<", vbTextCompare) = 0 Then
            doc = Replace(doc, vbCrLf, "<br>")
            doc = "<span>" & doc & "</span>"
        End If
        For i = 1 To Len(doc)
            str = Mid(doc, i, 1)

            If str = "<" Then
                Select Case LCase(Mid(doc, i, 4))
                    ' Opening tags of elements whose content is not text (xml, head, script,
                    ' applet, style, object, iframe, html) are pushed as lowercased names cut at
                    ' the first space or ">".
                    Case "<xml", "<hea", "<scr", "<app", "<sty", "<obj", "<ifr", "<htm"
                        nextpos = InStr(i, doc, ">")
                        pos = InStr(i, doc, " ") 'don't include tag attributes 
                        If pos < nextpos Then nextpos = pos
                        If nextpos > 0 Then _
                            stack = stack & IIf(stack = "", "", "|") & LCase(Mid(doc, i, nextpos - i))
                        instack = True
                    Case Else
                        'ignore
                End Select
            End If

            If Mid(doc, i, 2) = "</" Then
                Select Case LCase(Mid(doc, i, 5))
                    Case "</xml", "</hea", "</scr", "</app", "</sty", "</obj", "</ifr", "</htm"
                        RemoveFromStack(stack)
                        instack = True
                    Case Else
                        'throw away extra end tags
                End Select
            End If

            If instack Then
                ' As in HighlightRTF, each pattern starts with "|", so the first pushed name never
                ' counts. Example: "<html><head>...</head><body>word" gives stack "<html|<head"
                ' inside head (skipped) and "<html" after </head> (scanned).
                pos = InStr(1, stack, "|<scr", vbTextCompare) + _
                    InStr(1, stack, "|<app", vbTextCompare) + _
                    InStr(1, stack, "|<sty", vbTextCompare) + _
                    InStr(1, stack, "|<obj", vbTextCompare) + _
                    InStr(1, stack, "|<ifr", vbTextCompare) + _
                    InStr(1, stack, "|<htm", vbTextCompare) + _
                    InStr(1, stack, "|<xml", vbBinaryCompare) + _
                    InStr(1, stack, "|<hea", vbTextCompare)
                instack = False
            End If

            If pos = 0 Then 'not in ignore tag
                ' Inside a tag inword is True; a tag that separates words (see NewWordCheck) also
                ' sets nextword, so the first text after it starts a word.
                If str = "<" Then inword = True : If NewWordCheck(doc, i) Then nextword = True
                If str = ">" Then inword = False
                If inword = False Then 'start accumulating word
                    ' & is not a break here, so an entity such as &amp; does not itself start a
                    ' word. A word starts only when the next character is a word character.
                    ignore = "&"
                    ignore2 = ""
                    If breakchar(str, ignore, ignore2) Or nextword Then
                        nextchar = Mid(doc, i + 1, 1) 'get next char / don't bother with the "&" char 
                        ignore = ""
                        ignore2 = ""
                        ' A word is started only when the next character is a word character. This
                        ' keeps "&" and runs of punctuation from starting empty words.
                        If Not breakchar(nextchar, ignore, ignore2) Then
                            result = Prep_Word_Html(Mid(doc, i + 1, 200), i + 1, wordlist, newpos)
                            If newpos > i Then i = newpos
                        End If
                    End If
                    nextword = False
                End If
            End If
        Next
        'Strip non-word chars from search phrases
        For i = 1 To Len(phrase)
            str = Mid(phrase, i, 1)
            word = "|"
            ignore = ""
            If breakchar(str, word, ignore) Then
                Mid(phrase, i) = " "
            End If
        Next
        'Trim to words
        Do While InStr(1, phrase, "  ") > 0
            phrase = Replace(phrase, "  ", " ")
        Loop
        phrases = Split(phrase, "|")
        For x = 1 To Ubound(wordlist)
            For i = 0 To Ubound(phrases)
                ' A leading "+" or "-" is dropped from each phrase. The change is made in the
                ' phrases array itself, so later positions see it already removed.
                If Left(phrases(i), 1) = "+" Then phrases(i) = Mid(phrases(i), 2)
                If Left(phrases(i), 1) = "-" Then phrases(i) = Mid(phrases(i), 2)
                word = Trim(phrases(i))
                CheckForPhrase(word, wordlist, x, begtag, endtag)
            Next
        Next
        ' Backwards insertion, end tag before begin tag, keeps every recorded position valid; see
        ' the matching loop in HighlightRTF.
        For i = Ubound(wordlist) To 0 Step -1
            If wordlist(i).endtag <> "" Then _
                InsertTag(doc, wordlist(i).endtag, wordlist(i).endpos, "END")
            If wordlist(i).begtag <> "" Then _
                InsertTag(doc, wordlist(i).begtag, wordlist(i).beg, "BEG")
        Next
        Return (doc)
    End Function
    ''' <summary>
    ''' Reads one word starting at Data's first character. Inline tags are stepped over and their
    ''' text joined: example, Data "Hi&lt;b&gt;x&lt;/b&gt; more" at offset 50 gives word "Hix", beg
    ''' 50, endpos 60 (the space) and newpos 59, so the end tag lands after &lt;/b&gt;. Reading
    ''' stops at a break character or at a tag that NewWordCheck treats as a separator.
    ''' </summary>
    Private Function Prep_Word_Html(ByVal Data As String, ByRef offset As Integer, ByRef highlightlist() As wordlist, ByRef newpos As Integer) As String
        Dim str As String
        Dim s As String
        Dim word As String
        Dim i As Integer
        Dim z As Integer
        Dim c As String
        Dim x As Boolean
        Dim lastpos As Integer

        word = ""
        For i = 1 To Len(Data)
            str = Mid(Data, i, 1)
            lastpos = i
            If NewWordCheck(Data, i) Then
                Exit For
            End If
            ' Between "<" and ">", x is True and characters are neither added to the word nor
            ' tested as breaks.
            If str = "<" Then x = True
            If x = False Then
                s = "" : c = ""
                If breakchar(str, s, c) = True Then Exit For
            End If
            If x = False Then word = word & str
            If x = True And str = ">" Then x = False
        Next
        If Len(Trim(word)) > 0 Then
            z = Ubound(highlightlist) + 1
            ReDim Preserve highlightlist(z)
            highlightlist(z).word = word
            highlightlist(z).beg = offset
            highlightlist(z).endpos = offset + lastpos - 1
            ' Unlike Prep_Word_Rtf, newpos is overwritten on every recorded word, so the scan in
            ' HighlightHTML resumes just before the delimiter after each word.
            newpos = offset + lastpos - 2
        End If
        Return (word)
    End Function
    ''' <summary>
    ''' True when position i starts a tag that separates words: br, hr, div, tr, td, span, any tag
    ''' name beginning with "p", and the closing forms, including &lt;/body and &lt;/html.
    ''' Comparisons ignore case and look only at the prefix.
    ''' </summary>
    Private Function NewWordCheck(ByRef doc As String, ByRef i As Integer) As Boolean
        If StrComp(Mid(doc, i, 3), "<br", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 3), "<hr", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 4), "<div", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 3), "<tr", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 3), "<td", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 4), "<spa", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 2), "<p", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 6), "</body", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 6), "</html", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 4), "</br", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 5), "</div", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 4), "</tr", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 4), "</td", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 5), "</spa", vbTextCompare) = 0 Then Return (True)
        If StrComp(Mid(doc, i, 3), "</p", vbTextCompare) = 0 Then Return (True)
    End Function
    ''' <summary>
    ''' Builds an RTF version of HTML for a spell checker. Each tag, skipped element and the
    ''' entities &amp;nbsp;, &amp;gt;, &amp;lt; and &amp;quot; are saved in tags in document order
    ''' and replaced by the marker "[A]". intag is 0 in text, 1 in an ordinary tag, and 2 inside
    ''' script, xml, applet, style, object, iframe or head, whose whole content is saved as one tag.
    ''' </summary>
    Public Function Spell_Encode(ByVal doc As String) As String
        Dim i As Integer
        Dim txt As String
        Dim pos As Integer
        Dim nextpos As Integer
        Dim x As Integer
        Dim arr() As String
        Dim t As String
        Dim intag As Integer
        Dim inignore As Boolean
        Dim tagcount As Integer

        ' The marker and tags list are fields because Spell_Decode on the same instance needs
        ' them; encoding starts a new list each time.
        HTML_MARKER = "[A]"
        ReDim arr(Len(doc))
        tags = Nothing
        nextpos = 1
        For i = nextpos To Len(doc)
            txt = Mid(doc, i, 1)
            If txt = HTML_MARKER And intag = 0 Then
                nextpos = i
            Else
                ' An entity is saved as a tag at once: i jumps to its ";" and control goes to
                ' save_tag. Example: "&nbsp;" at 10 saves doc 10-15 as one tag.
                If txt = "&" And intag = 0 Then
                    If Mid(doc, i, 6) = "&nbsp;" Then
                        nextpos = i : i = i + 5
                        GoTo save_tag
                    End If
                    If Mid(doc, i, 4) = "&gt;" Then
                        nextpos = i : i = i + 3
                        GoTo save_tag
                    End If
                    If Mid(doc, i, 4) = "&lt;" Then
                        nextpos = i : i = i + 3
                        GoTo save_tag
                    End If
                    If Mid(doc, i, 6) = "&quot;" Then
                        nextpos = i : i = i + 5
                        GoTo save_tag
                    End If
                End If

                ' An ordinary "<" opens a level 1 tag. A skipped element raises intag to 2 so its
                ' content is not copied as text; inside script (inignore) any "<" is ignored.
                If txt = "<" And inignore = False Then
                    'Check for tags that get skiped
                    Select Case LCase(Mid(doc, i, 4))
                        Case "<scr", "<xml", "<app", "<sty", "<obj", "<ifr", "<hea"
                            If intag < 2 Then
                                If LCase(Mid(doc, i, 4)) = "<scr" Then inignore = True
                                nextpos = i
                                intag = 2
                            End If
                        Case Else
                            If intag < 2 Then nextpos = i : intag = 1
                    End Select
                End If

                ' A closing tag of a skipped element drops intag to 1, so the ">" that ends it
                ' saves everything from the opening "<" onward as one tag. Inside script only
                ' "</scr" does this. Example: "<style>a{}</style>x" saves "<style>a{}</style>" and
                ' keeps "x".
                If Mid(doc, i, 2) = "</" Then
                    Select Case LCase(Mid(doc, i, 5))
                        Case "</scr", "</xml", "</app", "</sty", "</obj", "</ifr", "</hea"
                            If LCase(Mid(doc, i, 5)) = "</scr" Then inignore = False
                            If inignore = False Then intag = 1
                        Case Else
                            'throw away extra end tags
                    End Select
                End If

                ' Only text characters are copied into arr; slots inside tags stay empty, so Join
                ' closes them up.
                If intag = 0 Then 'make a work array
                    arr(i) = txt 'a work array
                    t = ""
                End If

                ' A tag is saved only at the ">" that ends an intag = 1 tag; entity jumps arrive
                ' at save_tag directly.
                If txt <> ">" Or intag <> 1 Then GoTo skip_save_tag
save_tag:       x = i
                intag = 0
                ReDim Preserve tags(tagcount)
                ' The saved slice runs from the recorded start through the current position, and
                ' arr(i) becomes the marker, so each tag becomes exactly one marker.
                tags(tagcount) = Mid(doc, nextpos, x - nextpos + 1)
                arr(i) = HTML_MARKER 'replace tags with text html_marker

                Select Case LCase(tags(tagcount))
                    Case "<br>", "<p>", "&nbsp;"
                        ' After <br>, <p> or &nbsp; a space goes in front of the marker unless the
                        ' preceding slot is already a space, so words on either side do not join
                        ' in the spell checker's text.
                        If arr(i - 1) <> " " Then arr(i) = " " & HTML_MARKER
                    Case Else
                        'no op
                End Select
                tagcount = tagcount + 1
            End If
skip_save_tag:
        Next
        ' The joined text becomes RTF; a color table is inserted before \viewkind and each marker
        ' is drawn in color 1 (red, green and blue all 255), then reset to the default color 0.
        doc = Join(arr, "")
        doc = TextToRTF(doc)
        nextpos = InStr(1, doc, "\viewkind")
        If nextpos > 0 Then
            doc = Left(doc, nextpos - 1) & "{\colortbl ;\red255\green255\blue255;\red0\green0\blue0;}" & Mid(doc, nextpos)
            doc = Replace(doc, HTML_MARKER, "\cf1 " & HTML_MARKER & "\cf0 ")
        End If
        Return (doc)
    End Function
    ''' <summary>
    ''' Turns the spell-checked RTF back into text and replaces each marker, in order, with the next
    ''' saved tag. Markers beyond the saved count are dropped, and a removed marker shifts later
    ''' tags forward, so marker count and order must be preserved. The text also carries RTFToText's
    ''' line-break substitutions.
    ''' </summary>
    Public Function Spell_Decode(ByVal doc As String) As String
        Dim i As Integer
        Dim j As Integer
        Dim arr() As String

        doc = RTFToText(doc)
        ReDim arr(Len(doc))
        For i = 1 To Len(doc)
            ' Each match consumes the whole three-character marker. A literal "[A]" in the user's
            ' text would also consume a tag.
            If Mid(doc, i, Len(HTML_MARKER)) = HTML_MARKER Then
                If Not (Ubound(tags) < j) Then 'bounds check
                    arr(i) = tags(j)
                    j = j + 1
                End If
                i = i + Len(HTML_MARKER) - 1
            Else
                arr(i) = Mid(doc, i, 1)
            End If
        Next
        doc = Join(arr, "")
        Return (doc)
    End Function
    ''' <summary>
    ''' Returns True with the file's text in contents; on failure it returns False and contents is
    ''' left as it was.
    ''' </summary>
    Public Function Read_File(ByVal fname As String, ByRef contents As String) As Boolean
        Try
            contents = My.Computer.FileSystem.ReadAllText(fname)
            Return (True)
        Catch

        End Try

    End Function
    ''' <summary>
    ''' Removes one trailing backslash; a path without one is returned as is.
    ''' </summary>
    Private Function CheckPath(ByRef pathname As String) As String
        On Error Resume Next
        If Right(pathname, 1) = "\" Then
            CheckPath = Left(pathname, Len(pathname) - 1)
        Else
            CheckPath = pathname
        End If
    End Function
    ''' <summary>
    ''' Guid.ToString() gives the hyphenated form without braces, so EncodeGUID returns it
    ''' unchanged; callers remove "-", "[" and "]" themselves to get a plain file-name stem.
    ''' </summary>
    Private Function GUIDGen(Optional ByVal encode As Boolean = True) As String
        Dim G As System.Guid

        G = Guid.NewGuid
        If encode Then Return (EncodeGUID(G.ToString()))
        Return G.ToString()
    End Function
    Private Function EncodeGUID(ByRef G As String) As String
        On Error Resume Next
        If InStr(1, G, "{") = 0 Then
            EncodeGUID = G
        Else
            EncodeGUID = Replace(Replace(G, "{", "["), "}", "]")
        End If
    End Function
    ''' <summary>
    ''' Creates the folder if needed and deletes files older than 0.0625 day (1.5 hours); errors are
    ''' ignored and nothing is returned.
    ''' </summary>
    Public Function Setup_Temp_Folder(ByRef foldername As String) As String
        Dim file As String
        On Error Resume Next
        MkDirectory(foldername)
        file = Dir(foldername & "\*.*")
        Do Until file = ""
            If Now.ToOADate - FileDateTime(foldername & "\" & file).ToOADate > 0.0625 Then
                Kill(foldername & "\" & file)
            End If
            file = Dir()
        Loop
    End Function
    Public Function TextToHTML(ByRef src As String) As String
        Return "<html><body>" & HTMLencode(src, True) & "</body></html>"
    End Function
    ''' <summary>
    ''' Takes the value ParseXML returns for a pcrbody element when one is present, then renames
    ''' html and body tags to div, so the fragment can be placed inside another page without nesting
    ''' those elements.
    ''' </summary>
    Public Function PCRbodyToHTML(ByVal text As String) As String
        If InStr(1, text, "<pcrbody", vbTextCompare) > 0 Then text = ParseXML("pcrbody", text, Nothing, "")
        text = Replace(text, "<html", "<div", 1, -1, vbTextCompare)
        text = Replace(text, "</html", "</div", 1, -1, vbTextCompare)
        text = Replace(text, "<body", "<div", 1, -1, vbTextCompare)
        text = Replace(text, "</body", "</div", 1, -1, vbTextCompare)
        Return text
    End Function
    ''' <summary>
    ''' Extractor object created on the first Extract_Text_From_File call and reused by later calls.
    ''' </summary>
    Private f As Object
    Public Function Extract_Text_From_File(ByRef filepath As String) As String
        If f Is Nothing Then f = CreateObject("TextExtractor")
        On Error Resume Next
        f.LoadFile(filepath)
        If Err.Number = 0 Then
            Extract_Text_From_File = f.ReadToEnd()
        End If
    End Function
    ''' <summary>
    ''' Only listed extensions are extracted; TXT data is returned as is and any other extension
    ''' returns an empty string. The data is saved under a GUID name with the original extension so
    ''' the extractor can pick the format from the name.
    ''' </summary>
    Public Function Extract_Text_From_Attachment(ByRef filename As String, ByRef Data As String) As String
        Dim temp As String
        Dim x As Integer
        Dim file_ext As String
        Dim f As Object

        Extract_Text_From_Attachment = ""
        If filename = "" Then Exit Function
        temp = Environ("temp")
        If temp = "" Then
            temp = "c:\temp"
            MkDirectory(temp)
        End If
        x = InStrRev(filename, ".")
        file_ext = Mid(filename, x + 1)
        Select Case UCase(file_ext)
            Case ("DOC"), ("DOCX"), ("XLS"), ("RTF"), ("PDF"), ("EML"), ("VSD"), ("HTM"), ("HTML"), ("XML"), ("CSV"), ("PPS"), ("PPT"), ("PPTX")
                'Ok - Do nothing
            Case ("TXT")
                Extract_Text_From_Attachment = Data
                Exit Function
            Case Else
                Exit Function
        End Select
        ' A small file "1" holding "x" is written to the temp folder; the extractor is pointed at
        ' it after reading the saved attachment, before that file is deleted.
        Save_File(temp & "\1", "x")
        filename = temp & "\" & GUIDGen() & "." & file_ext
        If Save_File(filename, Data) Then
            f = CreateObject("TextExtractor")
            On Error Resume Next
            f.LoadFile(filename)
            If Err.Number = 0 Then
                Extract_Text_From_Attachment = f.ReadToEnd()
            End If
            f.LoadFile(temp & "\1")
            KillFile(filename, True)
        End If
    End Function
    ''' <summary>
    ''' Checks a fixed order of signatures in the first 8 characters: a "||" prefix whose 4th
    ''' character is R or H, then "{\rtf", then an eight-character signature taken as DOC, then
    ''' "PK", then "%PDF". Only then is the whole text scanned for HTML.
    ''' </summary>
    Public Function Detect_File_Type(ByRef contents As String) As DOC_FORMAT_ENUM
        'Determine file type
        Dim str As String
        Dim whichHT As String

        Detect_File_Type = DOC_FORMAT_ENUM.UNKNOWN_FORMAT
        str = Left(contents, 8)
        ' Example: "||xR..." gives RTF_FORMAT and "||xH..." gives HTML_FORMAT; any other 4th
        ' character gives UNKNOWN_FORMAT.
        If Left(str, 2) = "||" Then
            whichHT = UCase(Mid(str, 4, 1))
            Select Case whichHT
                Case "R"
                    Detect_File_Type = DOC_FORMAT_ENUM.RTF_FORMAT
                Case "H"
                    Detect_File_Type = DOC_FORMAT_ENUM.HTML_FORMAT
                Case Else
                    Detect_File_Type = DOC_FORMAT_ENUM.UNKNOWN_FORMAT
            End Select
        Else
            If InStr(1, str, "{\rtf", vbTextCompare) > 0 Then
                Detect_File_Type = DOC_FORMAT_ENUM.RTF_FORMAT
            Else
                ' Input matching this fixed eight-character signature is classified as DOC_FORMAT.
                If Left(str, 8) = Chr(208) & Chr(207) & Chr(17) & Chr(224) & Chr(161) & Chr(177) & Chr(26) & Chr(225) Then
                    Detect_File_Type = DOC_FORMAT_ENUM.DOC_FORMAT
                Else
                    If Left(str, 2) = "PK" Then
                        'probably a docx file
                        Detect_File_Type = DOC_FORMAT_ENUM.DOCX_FORMAT
                        Return (Detect_File_Type)
                    End If
                    If Left(str, 4) = "%PDF" Then
                        Detect_File_Type = DOC_FORMAT_ENUM.PDF_FORMAT
                        Return (Detect_File_Type)
                    End If
                    ' HTML is recognised only when both "<html" and "<body" appear somewhere in
                    ' the text, ignoring case.
                    If ishtml(contents) Then
                        Detect_File_Type = DOC_FORMAT_ENUM.HTML_FORMAT
                    Else
                        Detect_File_Type = DOC_FORMAT_ENUM.UNKNOWN_FORMAT
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Both HTML kinds map to ".HTM", and unknown values fall back to ".TXT".
    ''' </summary>
    Public Function Get_Extension(ByRef doc_type As DOC_FORMAT_ENUM) As String
        Select Case doc_type
            Case DOC_FORMAT_ENUM.RTF_FORMAT
                Return (".RTF")
            Case DOC_FORMAT_ENUM.DOC_FORMAT
                Return (".DOC")
            Case DOC_FORMAT_ENUM.DOCX_FORMAT
                Return (".DOCX")
            Case (DOC_FORMAT_ENUM.HTML_FORMAT), DOC_FORMAT_ENUM.HTML2000_FORMAT
                Return (".HTM")
            Case DOC_FORMAT_ENUM.PDF_FORMAT
                Return (".PDF")
            Case DOC_FORMAT_ENUM.TXT_FORMAT
                Return (".TXT")
            Case Else
                Return (".TXT")
        End Select
    End Function
    ''' <summary>
    ''' Strips HTML, removes CR, turns LF and tabs into spaces, giving one line of text.
    ''' Whitespace-only input returns an empty string.
    ''' </summary>
    Public Function textCleanUp(ByRef thisText As String) As String
        Dim tmp As String

        textCleanUp = ""
        If Trim(thisText) <> "" Then
            tmp = StripHTML(thisText)
            tmp = Replace(tmp, vbCr, "")
            tmp = Replace(tmp, vbLf, " ")
            tmp = Replace(tmp, vbTab, " ")
            textCleanUp = tmp
        End If
    End Function
    Public Function Open_File_b(ByVal FName As String, ByRef Buf() As Byte) As Boolean
        Try
            Buf = My.Computer.FileSystem.ReadAllBytes(FName)
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try
    End Function
    Public Function Save_File_b(ByVal FName As String, ByRef Buf() As Byte) As Boolean
        Try
            My.Computer.FileSystem.WriteAllBytes(FName, Buf, False)
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Reads the whole file as bytes and converts it with BytesToString; limitBytes is not used.
    ''' Returns False and leaves contents unchanged if reading fails.
    ''' </summary>
    Public Function Open_File(ByVal FName As String, ByRef contents As String, Optional ByVal limitBytes As Integer = -1) As Boolean
        Try
            contents = BytesToString(My.Computer.FileSystem.ReadAllBytes(FName))
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try

    End Function
    Public Function Save_File(ByVal FName As String, ByVal contents As String, Optional ByVal unicode As Boolean = False) As Boolean
        Try
            My.Computer.FileSystem.WriteAllBytes(FName, StringToBytes(contents), False)
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Both tags must be present; a fragment with &lt;html but no &lt;body is not counted as HTML.
    ''' </summary>
    Private Function ishtml(ByVal str As String) As Boolean
        Dim t1, t2 As Integer

        If InStr(1, str, "<HTML", vbTextCompare) > 0 Then
            If InStr(1, str, "<BODY", vbTextCompare) > 0 Then ishtml = True
        End If
    End Function

    ''' <summary>
    ''' String overload; converts with StringToBytes and uses the package reader below.
    ''' </summary>
    Public Function DocxToText(ByVal docxdata As String) As String
        Return DocxToText(StringToBytes(docxdata))
    End Function
    ''' <summary>
    ''' Loads the document from memory with Aspose.Words, which detects the input format itself, and
    ''' saves it as RTF into a second memory stream that is read back as text. Any failure returns
    ''' an empty string, which WordToRTF takes as "not RTF".
    ''' </summary>
    Public Function docxtortf(ByVal docxstring As String) As String
        Dim sd As Aspose.Words.SaveFormat
        Dim textWriter As IO.TextReader
        Dim rtf As String
        Dim textStream As IO.Stream
        Dim sourceStream As IO.MemoryStream
        Dim doc As Aspose.Words.Document = Nothing
        Dim newDoc As Aspose.Words.Document
        Dim docStream As IO.MemoryStream
        Dim saveStream As IO.MemoryStream
        Dim reader As IO.StreamReader
        Dim slic As MemoryStream
        Dim lic As Aspose.Words.License
        Dim badws As Integer
        Dim rtndoc As String = ""

        ' The license is built and applied on every call, before the document is loaded.
        SetAsposeWordsLic()
        sourceStream = New MemoryStream(StringToBytes(docxstring))
        Try
            doc = New Aspose.Words.Document(sourceStream)
            sd = Aspose.Words.SaveFormat.Rtf
            saveStream = New MemoryStream
            doc.Save(saveStream, sd)
            saveStream.Position = 0
            reader = New IO.StreamReader(saveStream)
            ' The stream is rewound to 0 first, or the reader would start at the end of what was
            ' just written and return nothing.
            rtndoc = reader.ReadToEnd()
            sourceStream.Close()
        Catch ex As Exception
            Return ("")
        Finally
            sourceStream.Close()
        End Try
        Return (rtndoc)
    End Function
    ''' <summary>
    ''' Opens the bytes as an Open Packaging package and returns the trimmed text of the first part
    ''' whose content type is the main WordprocessingML document. No such part, or any error, gives
    ''' an empty string.
    ''' </summary>
    Public Function DocxToText(ByVal docxdata() As Byte) As String
        Dim zpack As System.IO.Packaging.Package
        Dim Parts As System.IO.Packaging.PackagePartCollection
        Dim i As Integer
        Dim des_stream As IO.MemoryStream

        des_stream = New IO.MemoryStream(docxdata)
        DocxToText = ""
        Try
            zpack = System.IO.Packaging.Package.Open(des_stream, IO.FileMode.Open, IO.FileAccess.ReadWrite)
            Parts = zpack.GetParts
            For i = 0 To Parts.Count - 1
                ' The main document part is recognised by content type rather than by part name.
                If Parts.ElementAtOrDefault(i).ContentType = "application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml" Then
                    Return (TrimWhitespace(ReadDocumentXml(Parts.ElementAtOrDefault(i).GetStream)))
                End If
            Next
            zpack.Close()
        Catch
            Return ("")
        End Try
    End Function
    ''' <summary>
    ''' Returns the text of /w:document/w:body via readNode, or an empty string if the body is
    ''' missing or the XML fails to load.
    ''' </summary>
    Private Function ReadDocumentXml(ByVal documentxml As IO.Stream) As String
        Dim xmlpath As String
        Dim xmlns As String
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim nsmanager As System.Xml.XmlNamespaceManager
        Dim thisnode As System.Xml.XmlNode
        Dim mb As codebloc

        xmlpath = "/w:document/w:body"
        xmlns = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
        ' Whitespace is preserved so spaces inside text runs survive loading; a null XmlResolver
        ' stops the load from fetching external resources.
        xmlDoc.PreserveWhitespace = True
        xmlDoc.XmlResolver = Nothing
        Try
            xmlDoc.Load(documentxml)
            nsmanager = New System.Xml.XmlNamespaceManager(xmlDoc.NameTable)
            nsmanager.AddNamespace("w", xmlns)
            thisnode = xmlDoc.DocumentElement.SelectSingleNode(xmlpath, nsmanager)
            If TypeName(thisnode) = "Nothing" Then Return ("")
            Return readNode(thisnode, nsmanager)
        Catch
            Return ("")
        Finally
            xmlDoc = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Walks element children recursively and builds plain text: t adds its text (plus a space when
    ''' xml:space is "preserve"), cr and br add CRLF, tab adds a tab, p adds its content and two
    ''' CRLF, and any other element is walked for its children. Non-element nodes are skipped.
    ''' </summary>
    Private Function readNode(ByVal node As System.Xml.XmlNode, ByVal nsmanager As System.Xml.XmlNamespaceManager) As String
        Dim child As System.Xml.XmlNode
        Dim mb As codebloc

        mb = New codebloc
        Try
            If Not node.HasChildNodes Then Return ("")  'Not expected to happen but just in case
            If TypeName(node) = "Nothing" Then Return ("")
            For Each child In node.ChildNodes
                If child.NodeType = System.Xml.XmlNodeType.Element Then
                    Select Case child.LocalName.ToLower
                        Case "t"
                            mb.SendB(child.InnerText, False)

                            ' The xml prefix is predefined in every XmlNamespaceManager, so
                            ' "@xml:space" resolves without registering it.
                            If TypeName(child.SelectSingleNode("@xml:space", nsmanager)) <> "Nothing" AndAlso child.SelectSingleNode("@xml:space", nsmanager).InnerText = "preserve" Then
                                mb.SendB(" ", False)
                            End If
                        Case "cr"
                            mb.SendB(vbCrLf, False)
                        Case "br"
                            mb.SendB(vbCrLf, False)
                        Case "tab"
                            mb.SendB(vbTab, False)
                        ' Each paragraph ends with a blank line, so consecutive empty paragraphs
                        ' pile up breaks; the loop below trims them.
                        Case "p"
                            mb.SendB(readNode(child, nsmanager), False)
                            mb.SendB(vbCrLf, False)
                            mb.SendB(vbCrLf, False)
                        Case Else
                            mb.SendB(readNode(child, nsmanager), False)
                    End Select
                End If
            Next
            Dim s As String
            readNode = mb.HTMLsource
            ' Repeats until no three CRLF remain in a row. Example: six CRLF shrink to four, then
            ' three, then two, so at most one blank line is left between paragraphs.
            Do While InStr(1, readNode, vbCrLf & vbCrLf & vbCrLf, vbBinaryCompare) <> 0
                readNode = Replace(readNode, vbCrLf & vbCrLf & vbCrLf, vbCrLf & vbCrLf)
            Loop
        Catch
            Return ("")
        Finally
            mb = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Produces plain text from HTML in one pass: tags are dropped, block tags become line breaks,
    ''' the content of non-displayed elements is skipped, listed entities are replaced, and CR
    ''' becomes a space while LF is dropped. Any exception returns an empty string.
    ''' </summary>
    Public Function StripHTML(ByVal src As String, Optional ByVal blRemoveNBSP As Boolean = False) As String
        Dim i As Integer
        Dim spaces As UInteger = 0
        Dim OpenHTML As Integer = False
        Dim InsideHiddenElement As Integer = 0

        ' The table is built on first use and kept as a Static local, which in an instance method
        ' lasts for that instance; HTML_REPLACEMENTS must equal its 14 entries.
        Static replacements As REPLACEIT() = Nothing
        Dim htmlsb As Text.StringBuilder = New System.Text.StringBuilder

        Try
            If replacements Is Nothing Then
                ReDim replacements(HTML_REPLACEMENTS - 1)
                replacements(0).name = "amp;"
                replacements(0).replace = "&"
                replacements(1).name = "quot;"
                replacements(1).replace = """"
                replacements(2).name = "nbsp;"
                replacements(2).replace = " "
                replacements(3).name = "szlig;"
                replacements(3).replace = "beta"
                replacements(4).name = "#173;"
                replacements(4).replace = "-"
                replacements(5).name = "#189;"
                replacements(5).replace = "1/2"
                replacements(6).name = "#163;"
                replacements(6).replace = ChrW(163)
                replacements(7).name = "acute;"
                replacements(7).replace = ""
                replacements(8).name = "grave;"
                replacements(8).replace = ""
                replacements(9).name = "uml;"
                replacements(9).replace = ""
                replacements(10).name = "tilde;"
                replacements(10).replace = "~"
                replacements(11).name = "slash;"
                replacements(11).replace = "/"
                replacements(12).name = "ring;"
                replacements(12).replace = ""
                replacements(13).name = "#9;"                                     'tab
                replacements(13).replace = vbTab
            End If

            ' i is zero-based for Chars and String.Compare, while Mid calls add 1 to it.
            For i = 0 To Len(src) - 1
                If src.Chars(i) = "<" Then
                    ' A "<" followed by a space is treated as text, not a tag, so "a < b" keeps
                    ' its characters; outside hidden elements every other "<" raises OpenHTML.
                    If InsideHiddenElement < 1 AndAlso Not (Mid(src, i + 2, 1) = " ") Then OpenHTML += 1

                    ' InsideHiddenElement counts nested elements that are not displayed: title,
                    ' xml, script, noscript, noframes, comment, iframe, style, applet and object.
                    ' While it is above 0, all text is skipped.
                    If String.Compare(src, i + 1, "TITLE", 0, 5, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/TITLE", 0, 6, True) = 0 Then
                        InsideHiddenElement -= 1
                    ElseIf String.Compare(src, i + 1, "XML", 0, 3, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/XML", 0, 4, True) = 0 Then
                        InsideHiddenElement -= 1
                    ElseIf String.Compare(src, i + 1, "SCRIPT", 0, 6, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/SCRIPT", 0, 7, True) = 0 Then
                        InsideHiddenElement -= 1
                    ElseIf String.Compare(src, i + 1, "NOSCRIPT", 0, 8, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/NOSCRIPT", 0, 9, True) = 0 Then
                        InsideHiddenElement -= 1
                    ElseIf String.Compare(src, i + 1, "NOFRAMES", 0, 8, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/NOFRAMES", 0, 9, True) = 0 Then
                        InsideHiddenElement -= 1
                    ElseIf String.Compare(src, i + 1, "COMMENT", 0, 7, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/COMMENT", 0, 8, True) = 0 Then
                        InsideHiddenElement -= 1
                    ElseIf String.Compare(src, i + 1, "IFRAME", 0, 6, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/IFRAME", 0, 7, True) = 0 Then
                        InsideHiddenElement -= 1
                    ElseIf String.Compare(src, i + 1, "STYLE", 0, 5, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/STYLE", 0, 6, True) = 0 Then
                        InsideHiddenElement -= 1
                    ElseIf String.Compare(src, i + 1, "APPLET", 0, 6, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/APPLET", 0, 7, True) = 0 Then
                        InsideHiddenElement -= 1
                    ElseIf String.Compare(src, i + 1, "OBJECT", 0, 6, True) = 0 Then
                        InsideHiddenElement += 1
                    ElseIf String.Compare(src, i + 1, "/OBJECT", 0, 7, True) = 0 Then
                        InsideHiddenElement -= 1

                        '' tables
                    ElseIf String.Compare(src, i + 1, "/TD", 0, 3, True) = 0 Then
                        ' Table cells end with a space and rows with a line break, so cell
                        ' contents stay apart on one line per row.
                        htmlsb.Append(" ")
                    ElseIf String.Compare(src, i + 1, "/TR", 0, 3, True) = 0 Then
                        htmlsb.Append(vbCrLf)

                        '' linebreaks
                    ElseIf String.Compare(src, i + 1, "BR", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "ADDRESS", 0, 7, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "CENTER", 0, 6, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "BLOCKQUOTE", 0, 10, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "DD", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "DIR", 0, 3, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "DIV", 0, 3, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "DL", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "DT", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "FORM", 0, 4, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "HR", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "LI", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "LISTING", 0, 7, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "MENU", 0, 4, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "OL", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "P ", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "P>", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "/P>", 0, 3, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "PLAINTEXT", 0, 9, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "PRE", 0, 3, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "UL", 0, 2, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "XMP", 0, 3, True) = 0 Then
                        htmlsb.Append(vbCrLf)
                    ElseIf String.Compare(src, i + 1, "/H", 0, 2, True) = 0 AndAlso src.Chars(i + 3) >= "0" AndAlso Not (src.Chars(i + 3) > "9") Then
                        htmlsb.Append(vbCrLf)
                    End If
                Else
                    If InsideHiddenElement > 0 Then
                        Continue For
                    End If

                    ''' not in html tag
                    If src.Chars(i) = ">" Then
                        ' A ">" ends the tag only when it does not follow a space; the check on i
                        ' keeps Chars(i - 1) in range at the start of the text.
                        If i > 0 Then
                            If src.Chars(i - 1) <> " " Then OpenHTML = 0
                        End If
                    Else
                        ' Entities are only decoded in text, and the matching ignores case.
                        ' Example: "&amp;" appends "&" and i skips over "amp;", so the loop
                        ' resumes after the ";".
                        If (src.Chars(i) = "&" AndAlso OpenHTML = 0 AndAlso InsideHiddenElement = 0) Then
                            Dim j As Integer

                            For j = 0 To HTML_REPLACEMENTS - 1
                                If String.Compare(src, (i + 1), replacements(j).name, 0, Len(replacements(j).name), True) = 0 Then
                                    htmlsb.Append(replacements(j).replace)
                                    spaces += Len(replacements(j).replace)
                                    i += Len(replacements(j).name)
                                    ''' ein zu ersetzender HTML-Code
                                    Exit For
                                End If

                            Next j
                            ' j below HTML_REPLACEMENTS means a table entry matched; otherwise the
                            ' "&" is kept as a literal character by the code below.
                            If j < HTML_REPLACEMENTS Then
                                Continue For
                            End If
                        End If
                        If OpenHTML < 1 AndAlso InsideHiddenElement < 1 Then
                            ' LF is dropped and CR becomes a single space. Once any entity has
                            ' been replaced (spaces > 0), the space is added only if the output
                            ' does not already end with one.
                            If (CStr(src.Chars(i)) <> vbCr AndAlso CStr(src.Chars(i)) <> vbLf) Then
                                htmlsb.Append(src.Chars(i))
                            Else

                                ''' besondere Behandlung von Zeilenumbruechen
                                If CStr(src.Chars(i)) = vbCr Then
                                    If spaces > 0 Then
                                        If CStr(htmlsb.Chars(htmlsb.Length - 1)) <> " " Then
                                            htmlsb.Append(" "c)
                                        End If
                                    Else
                                        htmlsb.Append(" "c)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next i

            ' Removes any &nbsp; left in the result, e.g. from source "&amp;nbsp;", which the
            ' table turns into "&nbsp;".
            If blRemoveNBSP Then
                Return (Replace(htmlsb.ToString(), "&nbsp;", " "))
            Else
                Return (htmlsb.ToString())
            End If

        Catch
            Return ("")
        Finally
            htmlsb = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Byte overload; BytesToString turns the bytes into the string form used below.
    ''' </summary>
    Public Function ConvertDocument(ByVal filename As String, ByVal contents() As Byte, Optional ByVal sizelimit As Integer = 4000000) As codebloc
        Return (ConvertDocument(filename, BytesToString(contents), sizelimit))
    End Function
    Public Function ConvertDocument(ByVal filename As String, ByVal contents As String, Optional ByVal sizelimit As Integer = 4000000) As codebloc
        'This function used to test large huge documents for conversion is invalid
        '   - If the resumetext is blank (after conversion) 
        '   - If the resumedoc is too big (based on sizelimit)
        '   - If the resumedoc is empty
        'Output codebloc will be structured as follows:
        '   uploaderror - 6 if the text was not decodable
        '                 2 if the resulting document was too big
        '                 3 if the resulting document was empty
        '                 4 filename was missing
        '   filename    - valid filename on return
        '   sdata       - actual encoded data that was sent in
        '   rtype       - original format type
        '   resumedoc   - converted document data
        '   resumetext  - text extraction from resumedoc

        Dim notImplemented As Boolean
        Dim b As clsPCRTXT32
        Dim work As codebloc
        Dim dot As Integer
        Dim filetyp As String

        ' A separate instance with the same paths and FallbackToWord setting does the conversion
        ' work.
        b = New clsPCRTXT32(ApplicationPath, ConvertPath)
        b.FallbackToWord = FallbackToWord
        ConvertDocument = New codebloc
        work = ConvertDocument
        work("filename") = filename
        work("sdata") = contents
        work("resumetext") = ""
        work("resumedoc") = ""
        work("rtype") = ""
        work("uploaderror") = 0
        ' Empty contents or filename returns the codebloc with its defaults: empty texts and
        ' uploaderror 0.
        If Len(contents) = 0 Or Len(filename) = 0 Then Exit Function

        Try
            dot = InStrRev(work("filename"), ".")
            ' Without a dot the extension is empty. Example: "resume" gives dot = 6 and Mid from 7
            ' gives "", which routes to the text case; "a.Docx" gives "DOCX".
            If dot = 0 Then dot = Len(work("filename"))
            filetyp = UCase(Mid(work("filename"), dot + 1))
            If filetyp = "DOC" Or _
                filetyp = "DOCX" Or _
                filetyp = "RTF" Or _
                filetyp = "TXT" Or _
                filetyp = "PDF" Or _
                filetyp = "HTM" Or _
                filetyp = "HTML" Or _
                filetyp = "" Then
                Select Case filetyp
                    Case "DOC"
                        Try
                            work("resumedoc") = b.ConvertDoc(work("sdata"), DOC_FORMAT_ENUM.RTF_FORMAT, DOC_FORMAT_ENUM.DOC_FORMAT, notImplemented)
                            work("resumetext") = b.RTFToText(work("resumedoc"))
                            work("rtype") = "W"
                        Catch
                        End Try
                    Case "DOCX"
                        Try
                            work("resumedoc") = b.ConvertDoc(work("sdata"), DOC_FORMAT_ENUM.RTF_FORMAT, DOC_FORMAT_ENUM.DOCX_FORMAT, notImplemented)
                            work("resumetext") = b.RTFToText(work("resumedoc"))
                            work("rtype") = "W"
                        Catch
                        End Try
                    Case "RTF"
                        Try
                            work("resumedoc") = work("sdata")
                            work("resumetext") = b.RTFToText(work("resumedoc"))
                            work("rtype") = "R"
                        Catch
                        End Try
                    Case "TXT"
                        Try
                            work("resumedoc") = b.ConvertDoc(work("sdata"), DOC_FORMAT_ENUM.RTF_FORMAT, DOC_FORMAT_ENUM.TXT_FORMAT, notImplemented)
                            ' For TXT the extracted text is the input itself; only the RTF copy is
                            ' converted.
                            work("resumetext") = work("sdata")
                            work("rtype") = "R"
                        Catch
                        End Try
                    Case "PDF"
                        Try
                            work("resumedoc") = b.ConvertDoc(work("sdata"), DOC_FORMAT_ENUM.RTF_FORMAT, DOC_FORMAT_ENUM.PDF_FORMAT, notImplemented)
                            work("resumetext") = b.RTFToText(work("resumedoc"))
                            work("rtype") = "P"
                        Catch
                        End Try
                    Case "HTM", "HTML"
                        Try
                            work("resumedoc") = work("sdata")
                            ' For HTML the document is kept as sent and the text comes from
                            ' StripHTML through ConvertDoc.
                            work("resumetext") = b.ConvertDoc(work("sdata"), DOC_FORMAT_ENUM.TXT_FORMAT, DOC_FORMAT_ENUM.HTML_FORMAT, notImplemented)
                            work("rtype") = "H"
                        Catch
                        End Try
                    Case Else
                        Try
                            work("resumedoc") = b.ConvertDoc(work("sdata"), DOC_FORMAT_ENUM.RTF_FORMAT, DOC_FORMAT_ENUM.TXT_FORMAT, notImplemented)
                            work("resumetext") = work("sdata")
                            work("rtype") = "R"
                            If Len(work("resumetext")) = 0 Then work("uploaderror") = 6
                        Catch
                        End Try
                End Select
                ' Each case swallows its own exception, so a failed conversion leaves resumedoc
                ' empty and is reported below as uploaderror 3.
                work("resumetext") = Trim(work("resumetext"))
                If work("filename") = "" Then
                    work("uploaderror") = 4
                    Return (work)
                End If
                ' A sizelimit of 0 or less turns the size check off; the limit applies to the
                ' converted document's length, not the input's.
                If sizelimit > 0 Then
                    If Len(work("resumedoc")) > sizelimit Then
                        work("uploaderror") = 2
                        Return (work)
                    End If
                End If
                If work("resumedoc") = "" Then
                    work("uploaderror") = 3
                    Return (work)
                End If
            Else
                ' Any extension outside the list above is refused with uploaderror 6 and left
                ' unconverted.
                work("uploaderror") = 6
            End If
            Return (work)
        Catch
            Return (Nothing)
        Finally
            b = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the COM object for the ProgID, or Nothing if it cannot be created, since errors are
    ''' resumed; strCallingRoutine is not used.
    ''' </summary>
    Public Function CreateObjectX(ByRef strObjectName As String, Optional ByRef strCallingRoutine As String = "") As Object
        On Error Resume Next

        CreateObjectX = Nothing
        If CreateObjectX Is Nothing Then CreateObjectX = CreateObject(strObjectName)

    End Function
    ''' <summary>
    ''' Returns True only when it created the folder; an existing folder and a failure both return
    ''' False.
    ''' </summary>
    Private Function MkDirectory(ByVal dirname As String, Optional ByVal throwerr As Boolean = False) As Boolean
        Try
            If My.Computer.FileSystem.DirectoryExists(dirname) = False Then MkDir(dirname) : Return (True)
        Catch ex As Exception
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' ConvertPath is the parent of the "convert" temp folder; ApplicationPath is where
    ''' pdftotext.exe is looked for.
    ''' </summary>
    Public Sub New(ByVal ApplicationPath, ByVal ConversionPath)
        Me.ApplicationPath = ApplicationPath
        Me.ConvertPath = ConversionPath
    End Sub
    ''' <summary>
    ''' Builds the Aspose.Words license XML in memory and applies it through License.SetLicense;
    ''' docxtortf calls this before each load.
    ''' </summary>
    Public Sub SetAsposeWordsLic()
        Dim sb As Text.StringBuilder
        Dim str As MemoryStream
        Dim lic As Aspose.Words.License
        Dim docstream As IO.Stream

        sb = New Text.StringBuilder
        sb.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
        sb.Append("<License>")
        sb.Append("<Data>")
        sb.Append("<LicensedTo>Example Licensee, Inc. </LicensedTo>")
        sb.Append("<EmailTo>licensing@company.example</EmailTo>")
        sb.Append("<LicenseType>Developer OEM</LicenseType>")
        sb.Append("<LicenseNote>Limited to 1 developer, unlimited physical locations</LicenseNote>")
        sb.Append("<OrderID>ORDER_ID_PLACEHOLDER</OrderID>")
        sb.Append("<UserID>USER_ID_PLACEHOLDER</UserID>")
        sb.Append("<OEM>This is a redistributable license</OEM>")
        sb.Append("<Products>")
        sb.Append("<Product>Aspose.Total for .NET</Product>")
        sb.Append("</Products>")
        sb.Append("<EditionType>Enterprise</EditionType>")
        sb.Append("<SerialNumber>SERIAL_NUMBER_PLACEHOLDER</SerialNumber>")
        sb.Append("<SubscriptionExpiry>20160114</SubscriptionExpiry>")
        sb.Append("<LicenseVersion>3.0</LicenseVersion>")
        sb.Append("<LicenseInstructions>http://www.aspose.com/corporate/purchase/license-instructions.aspx</LicenseInstructions>")
        sb.Append("</Data>")
        sb.Append("<Signature>LICENSE_SIGNATURE_PLACEHOLDER</Signature>")
        sb.Append("</License>")
        str = New MemoryStream(StringToBytes(sb.ToString()))
        lic = New Aspose.Words.License
        lic.SetLicense(str)
    End Sub

    ''' <summary>
    ''' Must match the number of entries StripHTML puts in its replacements table; the lookup loop
    ''' and its "matched" test both use this count.
    ''' </summary>
    Private Const HTML_REPLACEMENTS As Integer = 14
    Private Structure REPLACEIT
        Public name As String
        Public replace As String
    End Structure
    Public ApplicationPath As String
    Public ConvertPath As String
    ''' <summary>
    ''' Tags removed by Spell_Encode, in document order; Spell_Decode restores them marker by
    ''' marker.
    ''' </summary>
    Private tags() As String
    Private HTML_MARKER As String
End Class
