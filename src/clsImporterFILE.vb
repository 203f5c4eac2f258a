Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Imports résumé files from one folder, optionally with its subfolders, and passes each readable
''' file to the recruiting processor. Each handled file is then moved into an "imported", "bad" or
''' "dupl" subfolder beside it.
''' </summary>
Friend Class clsImporterFILE
    Implements intpcrinterfaces.PCRImport

    Private oprocessor As New clsInhalerProcessor
    Private m_eof As Boolean
    Private m_bof As Boolean
    ''' <summary>
    ''' A value of -1 turns off the count limit checks in the loops below.
    ''' </summary>
    Private m_maxcount As Integer = -1
    Private m_currentcount As Integer

    Public inhalerinfo As modInhalerRun.clsInhalerInfoStructure

    Public Sub Close() Implements intpcrinterfaces.PCRImport.Close
    End Sub

    Public Function Execute(ByVal localinhalerinfo As modInhalerRun.clsInhalerInfoStructure) As Boolean _
    Implements intpcrinterfaces.PCRImport.Execute

        Try

            ' Execute only runs from the idle status. The status then changes to
            ' importingFILE, so another Execute that checks it does nothing until ResetStatus
            ' runs.
            If statusUpdater.CurrentStatus = modInhalerRun.clsStatusUpdater.InhstatusEnum.idle Then
                ' Len of an empty or Nothing path is 0, which converts to False, so no folder
                ' means no import.
                If Len(localinhalerinfo.InhaleFolderFile) Then
                    localinhalerinfo.CurrentInhaleType = "FILE"
                    statusUpdater.CurrentStatus = modInhalerRun.clsStatusUpdater.InhstatusEnum.importingFILE
                    inhalerinfo = localinhalerinfo
                    oprocessor.inhalerinfo = localinhalerinfo
                    Recursive(localinhalerinfo.InhaleFolderFile)
                    If statusUpdater.InhaleCount > 0 Then statusUpdater.UpdateActivityLog("Resume Group Processed. [" & statusUpdater.InhaleCount & "] Items Total")
                    statusUpdater.ResetStatus()
                    Execute = True
                End If
            End If
        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Function Execute " & Err.Description)
        Finally
            ' After this, the instance holds no processor, so each Execute call needs a fresh
            ' instance.
            oprocessor = Nothing
        End Try


    End Function

    ''' <summary>
    ''' Top-level pass. Files in the folder come first. Subfolders follow only when RecurseModeFile
    ''' is set.
    ''' </summary>
    Private Sub Recursive(ByVal strPath As String)
        Dim oFolder As New DirectoryInfo(strPath)
        Dim foldersArray() As DirectoryInfo = Nothing
        Dim filesArray() As FileInfo = Nothing

        Try
            '
            '  Read File Collection
            '
            Try

                filesArray = oFolder.GetFiles
            Catch ex As Exception
                statusUpdater.UpdateActivityLog("ERROR: Function Recursive " & Err.Description)

            End Try


            ' A folder that could not be listed has already been logged and is skipped.
            If filesArray Is Nothing Then Exit Sub
            '
            '  If restricted folder, exit sub
            '
            If CheckForRestrictedFolder(oFolder) Then
                statusUpdater.UpdateActivityLog("NOTICE: Inhaler will not import from folders named Imported, Dupl, " &
                                                "or Bad. [" & oFolder.FullName & "]")
                Exit Sub
            End If
            '
            '  Process Files in Collection
            '
            For i = 0 To filesArray.Length - 1
                If m_maxcount > -1 Then
                    If m_currentcount > m_maxcount Then Exit For
                End If
                ProcessFileItem(filesArray(i))

            Next

            ' If Recurse mode is set, go through all subdirectories and process files.

            If inhalerinfo.RecurseModeFile = True Then

                Try
                    foldersArray = oFolder.GetDirectories
                Catch ex As Exception
                    statusUpdater.UpdateActivityLog("ERROR: Function Recursive " & Err.Description)

                End Try


                For i = 0 To foldersArray.Length - 1
                    If m_maxcount > -1 Then
                        If m_currentcount > m_maxcount Then Exit For
                    End If
                    ' Level 1 is passed, so restricted subfolders found here are skipped without a
                    ' notice.
                    Recursive(foldersArray(i), 1)
                Next
            End If
        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Function Recursive " & Err.Description)
        Finally
            oFolder = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Deeper levels always descend into every subfolder, whatever RecurseModeFile says. Callers
    ''' here pass 1 or more, so the notice below is not logged from these paths.
    ''' </summary>
    Private Sub Recursive(ByVal oDir As DirectoryInfo, ByVal intLevel As Integer)
        Dim foldersArray() As DirectoryInfo
        Dim filesArray() As FileInfo

        If Me.CheckForRestrictedFolder(oDir) Then
            If intLevel < 1 Then statusUpdater.UpdateActivityLog("NOTICE: Inhaler will not import from folders named Imported, Dupl, " &
                                                "or Bad. [" & oDir.FullName & "]")
            Exit Sub
        End If
        '------------------------------------------------------------------------------------------------
        ' Enumerating Files
        '------------------------------------------------------------------------------------------------

        Try

            filesArray = oDir.GetFiles

            For i = 0 To filesArray.Length - 1
                If m_maxcount > -1 Then
                    If m_currentcount > m_maxcount Then Exit For
                End If
                ProcessFileItem(filesArray(i))
            Next

        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Could not import from folder")
        End Try

        '------------------------------------------------------------------------------------------------
        ' Enumerating Directories
        '------------------------------------------------------------------------------------------------

        Try
            ' This is a separate Try, so a failure while listing or importing files does not stop
            ' the descent into subfolders.
            foldersArray = oDir.GetDirectories


            For i = 0 To foldersArray.Length - 1
                If m_maxcount > -1 Then

                    If m_currentcount > m_maxcount Then Exit For
                End If
                Recursive(foldersArray(i), intLevel + 1)
            Next
        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Could not import from folder")
        End Try

    End Sub

    ''' <summary>
    ''' Reads one file, hands it to the processor, then moves it according to the result.
    ''' </summary>
    Public Sub ProcessFileItem(ByVal filename As FileInfo)
        Dim oAttachments As New clsInhalerAttachments.AttachmentCollection
        Dim strFullText As String
        Dim strfilepath As String
        Dim dtLastWriteTime As Date
        Dim inhresult As New modInhalerRun.clsInhaleResult

        Try
            ' This method is Public, so it repeats the folder check for direct callers.
            If CheckForRestrictedFolder(filename) Then
                statusUpdater.UpdateActivityLog("NOTICE: Inhaler will not import from folders named Imported, Dupl, " &
                                                "or Bad. [" & filename.DirectoryName & "]")
                Exit Sub
            End If
            ' The count goes up before the type check, so unsupported and unreadable files also
            ' count toward the limit.
            m_currentcount += 1
            strfilepath = filename.FullName
            dtLastWriteTime = filename.LastWriteTime
            ' The last four characters are matched. For example, "cv.Docx" gives "DOCX" and
            ' "page.html" gives "HTML".
            Select Case UCase(Right$(strfilepath, 4))
                Case ".DOC", "DOCX", ".RTF", ".PDF", ".HTM", "HTML", ".TXT", ".XML"
                    Try
                        If FileEncodingByExt(UCase(Right$(strfilepath, 4))) = enumEncodingTyp.fileUTF Then
                            strFullText = My.Computer.FileSystem.ReadAllText(strfilepath)
                        Else
                            strFullText = BytesToString(My.Computer.FileSystem.ReadAllBytes(strfilepath))
                        End If
                    Catch
                        ' Exit Sub skips the move below, so an unreadable file stays where it is
                        ' and is listed again on the next run.
                        inhresult.CurrentInhaleResult = modInhalerRun.INHALE_RESULTS.Inhaled_BAD
                        statusUpdater.UpdateActivityLog("ERROR: Sub ProcessFileItem Could not open file: " & filename.FullName)
                        Exit Sub
                    End Try
                    ' Plain files have no sent date, so the file's last write time stands in for
                    ' it.
                    oAttachments.DateSent = dtLastWriteTime
                    oAttachments.foldername = filename.Directory.Name
                    oAttachments.AddItem(strfilepath, strFullText, clsInhalerAttachments.enumAttachmentType.ResumeAttachment)
                    oprocessor.ProcessAttachments(oAttachments, inhresult)
                Case ".MSG"
                    ' Saved Outlook messages are opened through Outlook and handled by the Outlook
                    ' importer, the same way as mailbox items.
                    Dim oOutlookApp As Outlook.Application = OutlookApplication
                    Dim objMailItem As Outlook.MailItem = oOutlookApp.CreateItemFromTemplate(strfilepath)
                    Dim oImporterOUTLOOK As New clsImporterOUTLOOK
                    oImporterOUTLOOK.inhalerinfo = Me.inhalerinfo
                    oImporterOUTLOOK.ProcessMailItem(objMailItem, filename.Directory.Name, inhresult, False)
                    ReleaseObj(objMailItem)
                    ReleaseObj(oOutlookApp)

                Case Else
                    ' Any other extension is filed into "bad".
                    inhresult.UpdateCurrentStatus(modInhalerRun.INHALE_RESULTS.Inhaled_BAD)

            End Select

            ' The move uses the final result. UNKNOWN and ERROR results leave the file in place.
            ProcessFileItemMove(filename, inhresult)
        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Sub ProcessFileItem " & Err.Description)

        Finally
            oAttachments = Nothing
            inhresult = Nothing


        End Try

    End Sub

    Public Sub ProcessFileItemMove(filename As FileInfo, inhresult As modInhalerRun.clsInhaleResult)
        MoveInhaledFile(filename, inhresult.CurrentInhaleResult)
    End Sub
    ''' <summary>
    ''' Returns True only when the file was moved. It returns False when the move throws, and also
    ''' when the file is gone or the result is UNKNOWN or ERROR.
    ''' </summary>
    Public Function MoveInhaledFile(ByVal oldpath As FileInfo, ByVal fileoperation As modInhalerRun.INHALE_RESULTS) As Boolean
        Dim strpath As String = "", i As Integer = 0, strSourceFolder As String = "", strFolderName As String = ""
        Dim strCurrentName As String = ""
        Try
            If File.Exists(oldpath.FullName) And Not (fileoperation = modInhalerRun.INHALE_RESULTS.Inhaled_UNKNOWN Or fileoperation = modInhalerRun.INHALE_RESULTS.Inhaled_ERROR) Then
                strCurrentName = oldpath.FullName
                ' The target subfolders are created beside the file.
                strSourceFolder = Path.GetDirectoryName(oldpath.FullName)

                Select Case fileoperation
                    Case modInhalerRun.INHALE_RESULTS.Inhaled_GOOD
                        strFolderName = strSourceFolder & "\imported"
                        If Not Directory.Exists(strFolderName) Then
                            Directory.CreateDirectory(strFolderName)

                        End If
                    Case modInhalerRun.INHALE_RESULTS.Inhaled_UNKNOWN, modInhalerRun.INHALE_RESULTS.Inhaled_BAD
                        strFolderName = strSourceFolder & "\bad"
                        If Not Directory.Exists(strFolderName) Then
                            Directory.CreateDirectory(strFolderName)

                        End If

                    Case modInhalerRun.INHALE_RESULTS.Inhaled_DUPL
                        strFolderName = strSourceFolder & "\dupl"
                        If Not Directory.Exists(strFolderName) Then
                            Directory.CreateDirectory(strFolderName)
                        End If
                End Select
                Dim newpath As New FileInfo(strFolderName & "\" & Path.GetFileName(oldpath.FullName))
                strpath = newpath.FullName
                If File.Exists(strpath) Then
                    ' Name clashes get a counter, for example "cv.pdf" becomes "cv[1].pdf", then
                    ' "cv[2].pdf". Past 1,000,000 the loop stops, and a Move onto an existing name
                    ' throws into the Catch.
                    Do While File.Exists(strpath)
                        i += 1
                        strpath = Path.GetDirectoryName(newpath.FullName) & "\" & Path.GetFileNameWithoutExtension(newpath.FullName) & "[" & i & "]" & Path.GetExtension(newpath.FullName)
                        If i > 1000000 Then Exit Do
                    Loop
                    Dim newestpath As New FileInfo(strpath)
                    File.Move(oldpath.FullName, newestpath.FullName)
                    newestpath = Nothing
                Else
                    File.Move(oldpath.FullName, strpath)
                End If

                Return True
            End If
        Catch
            statusUpdater.UpdateActivityLog("ERROR: Function MoveInhaledFile Could not move file after inhaling: " & strCurrentName)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' The match is case-insensitive, so "Bad" and "BAD" both count. If the name cannot be read,
    ''' the file is treated as restricted and skipped.
    ''' </summary>
    Public Function CheckForRestrictedFolder(ByVal filename As FileInfo) As Boolean
        Try
            If LCase(filename.Directory.Name) = "dupl" Then
                Return True
            ElseIf LCase(filename.Directory.Name) = "imported" Then
                Return True
            ElseIf LCase(filename.Directory.Name) = "bad" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Function CheckForRestrictedFolder Could not open folder")
            Return True
        End Try
    End Function


    ''' <summary>
    ''' The same rule applies to the folder's own name, including treating an unreadable folder as
    ''' restricted.
    ''' </summary>
    Public Function CheckForRestrictedFolder(ByVal foldername As DirectoryInfo) As Boolean
        Try
            If LCase(foldername.Name) = "dupl" Then
                Return True
            ElseIf LCase(foldername.Name) = "imported" Then
                Return True
            ElseIf LCase(foldername.Name) = "bad" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            statusUpdater.UpdateActivityLog("ERROR: Function CheckForRestrictedFolder Could not open folder")
            Return True
        End Try
    End Function


End Class
