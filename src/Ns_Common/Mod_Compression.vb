Option Strict On
Option Explicit On
Imports System
Imports System.Runtime.InteropServices
Namespace Ns_Common
Module Mod_Compression
    'Note to programmers.  
    'This module uses Bouncy Castle, which in turn uses Zlib for deflation.  

    'BOUNCY CASTLE LIBRARY SOURCE IS AT
    'https://github.com/bcgit/bc-csharp

    Private Declare Function compress Lib "zlib1.dll" (ByVal dest As Byte(), ByRef destLen As Integer, ByVal src As Byte(), ByVal srcLen As Integer) As Integer
    Private Declare Sub SetWindowBits Lib "zlib1.dll" (ByVal windowBits As Integer)

    Public Function CompressString(ByVal Thebytes As Byte(), Optional ByVal gzip As Boolean = False, Optional compression As Integer = 15) As Byte()
        Return CompressBytes(Thebytes, gzip, compression)
    End Function

    Public Function CompressBytes(ByVal TheBytes() As Byte, Optional ByVal gzip As Boolean = False, Optional compression As Integer = 15) As Byte()
        Dim buffer As New IO.MemoryStream
        Try
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
            If gzip Then
                Using s As New IO.Compression.GZipStream(buffer, IO.Compression.CompressionMode.Compress)
                    s.Write(TheBytes, 0, TheBytes.Length)
                    s.Close()
                    Return buffer.ToArray
                End Using
            Else
                Using s As New Org.BouncyCastle.Utilities.Zlib.ZOutputStream(buffer, 9, False)
                    s.Write(TheBytes, 0, TheBytes.Length)
                    s.Finish()
                    s.Flush()
                    s.Close()
                    Return buffer.ToArray
                End Using

            End If
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
        Catch
            Return Nothing
        Finally
            buffer.Close()
            buffer.Dispose()
        End Try

    End Function

End Module
End Namespace
