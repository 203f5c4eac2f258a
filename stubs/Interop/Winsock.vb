' Stand-in for the VB6 Winsock control (ProgId MSWinsock.Winsock): only the members
' clsEmlVerify.Check_Email calls, over a real TCP connection. state follows the control's
' numbers: 0 closed, 6 connecting, 7 connected, 8 closing (the peer hung up), 9 error.
Imports System.Net.Sockets
Imports System.Runtime.InteropServices

Namespace MSWinsock

    <ComVisible(True), ProgId("MSWinsock.Winsock")>
    Public Class Winsock
        Private client As TcpClient
        Private m_state As Integer

        ''' <summary>Kept for the caller; the connect and reads are bounded by the caller's own deadline.</summary>
        Public Property Timeout As Integer

        Public Sub Connect(ByVal host As String, ByVal port As Integer)
            closeConnection()
            client = New TcpClient
            m_state = 6
            Dim c As TcpClient = client
            c.BeginConnect(host, port, Sub(ar)
                                           Try
                                               c.EndConnect(ar)
                                               m_state = 7
                                           Catch
                                               m_state = 9
                                           End Try
                                       End Sub, Nothing)
        End Sub

        Public ReadOnly Property state As Integer
            Get
                If m_state = 7 AndAlso client.Client.Poll(0, SelectMode.SelectRead) AndAlso client.Available = 0 Then m_state = 8
                Return m_state
            End Get
        End Property

        Public ReadOnly Property BytesReceived As Integer
            Get
                Return If(m_state = 7, client.Available, 0)
            End Get
        End Property

        Public Function getData() As String
            Dim buffer(client.Available - 1) As Byte
            Dim n As Integer = client.GetStream().Read(buffer, 0, buffer.Length)
            Return Text.Encoding.ASCII.GetString(buffer, 0, n)
        End Function

        Public Sub sendData(ByVal data As String)
            Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(data)
            client.GetStream().Write(bytes, 0, bytes.Length)
        End Sub

        Public Sub closeConnection()
            If client IsNot Nothing Then client.Close()
            client = Nothing
            m_state = 0
        End Sub
    End Class

End Namespace
