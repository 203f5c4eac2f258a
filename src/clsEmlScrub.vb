' Runs an email-queue loop for one assigned user and stops only when a fetched row has an empty
' email_id. It first checks client setup through a stored procedure, then pages through input rows
' in batches, passing the last seen email_id into the next query. For each row it deletes the
' person's input rows, queues the address with sp_vrfyEmailRecordqueue, then deletes again.
Option Explicit On

Imports System.Data.SqlClient

Public Class clsEmlScrub
    ''' <summary>
    ''' Supplies the client whose connections, assigned user and stored-procedure calls every step
    ''' uses; it must be set before ScrubEmails runs.
    ''' </summary>
    Public sender As clsInhaler(Of clsEmlScrub)
    Public db As New clsSQL

    Dim dta As SqlDataReader

    Sub ScrubEmails()

        Dim person_id As Double
        Dim email_id As String
        Dim email_address As String


        '*****Verify all clients are setup properly in Database
        sender.client.ExecuteSP("", "sp_vrfyClientInsert", True)

        email_id = vbNullString
GetEmailBatch:
        ' email_id still holds the last row's id from the previous batch, so each query carries on
        ' from where the last batch ended.
        db.PopulateDR(dta, "EXEC [sp_vrfyEmailSelectInput] @strAssigned=" & ModInhalerGlobals.sqlQuoted(sender.client.AssignedUser) & ",@strEmailId=" & ModInhalerGlobals.sqlQuoted(email_id), cnn:=sender.client.ioConnectionData.cnnDatabase)
        ' Cleared so a batch with no rows leaves it empty.
        email_id = vbNullString
        Do While dta.Read

            '*****get data from current row
            person_id = Val(dta("person_id") & "")
            email_address = dta("normalised") & ""
            email_id = dta("email_id") & ""

            ' This is the only exit from the batch loop.
            If (email_id = vbNullString) Then GoTo cleanup


            sender.client.OpenConnections()

            ModInhalerGlobals.sqlExecuteNonQuery(sender.client.ioConnectionData.cnnDatabase, "DELETE FROM vrfyEmailinput WHERE person_id = " & person_id)

            ' The constant "xx" matches no case, so the Case Else branch runs for every row.
            Select Case "xx"

                Case Else

                    '*****These emails are good
                    Ron.Logging.Add(LogMsgType.Incoming_Highlight, "Inserting email: " & email_address)

                    sender.client.ExecuteSPCented("sp_vrfyEmailRecordqueue", " @person_id=" & person_id, True)
                    ModInhalerGlobals.sqlExecuteNonQuery(sender.client.ioConnectionData.cnnDatabase, "DELETE FROM vrfyEmailinput WHERE person_id = " & person_id)

            End Select

            sender.client.CloseConnections()


        Loop

        dta.Close()

        '*****Get Another batch of emails.
        GoTo GetEmailBatch

cleanup:
        dta.Close()

    End Sub

End Class
