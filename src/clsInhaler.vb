Imports System.Data.SqlClient

''' <summary>
''' What a job such as clsEmlScrub is handed by its caller: the client it works for.
''' </summary>
Public Class clsInhaler(Of T)
    Public client As clsInhalerClient
End Class

''' <summary>
''' A client's own database: the caller hands in its SqlConnection, which a job reads from. The
''' stored procedures run on a connection of their own, cloned from it, that OpenConnections opens
''' and CloseConnections closes, so a reader on cnnDatabase stays open.
''' </summary>
Public Class clsInhalerClient
    Public AssignedUser As String
    Public ioConnectionData As New clsConnectionData

    Public Class clsConnectionData
        Public cnnDatabase As SqlConnection
        Public cnnProcedures As SqlConnection
    End Class

    Public Sub OpenConnections()
        With ioConnectionData
            If .cnnProcedures Is Nothing Then .cnnProcedures = CType(CType(.cnnDatabase, ICloneable).Clone(), SqlConnection)
            If .cnnProcedures.State <> ConnectionState.Open Then .cnnProcedures.Open()
        End With
    End Sub

    Public Sub CloseConnections()
        If ioConnectionData.cnnProcedures IsNot Nothing Then ioConnectionData.cnnProcedures.Close()
    End Sub

    ''' <summary>Runs the stored procedure with its argument list, as in EXEC [name] arguments.</summary>
    Public Sub ExecuteSP(ByVal arguments As String, ByVal procedure As String, ByVal openConnection As Boolean)
        If openConnection Then OpenConnections()
        sqlExecuteNonQuery(ioConnectionData.cnnProcedures, "EXEC [" & procedure & "] " & arguments)
    End Sub

    Public Sub ExecuteSPCented(ByVal procedure As String, ByVal arguments As String, ByVal openConnection As Boolean)
        ExecuteSP(arguments, procedure, openConnection)
    End Sub
End Class

Public Class clsSQL
    ''' <summary>Runs the query on the connection and hands back its reader.</summary>
    Public Sub PopulateDR(ByRef reader As SqlDataReader, ByVal sql As String, Optional ByVal cnn As SqlConnection = Nothing)
        If cnn.State <> ConnectionState.Open Then cnn.Open()
        reader = New SqlCommand(sql, cnn).ExecuteReader()
    End Sub
End Class

Public Enum LogMsgType
    Incoming_Highlight
End Enum

Namespace Ron
    ''' <summary>Writes to the program's own activity log.</summary>
    Public Class Logging
        Public Shared Sub Add(ByVal type As LogMsgType, ByVal message As String)
            statusUpdater.UpdateActivityLog(message)
        End Sub
    End Class
End Namespace
