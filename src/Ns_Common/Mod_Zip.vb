Option Strict Off
Option Explicit On
Imports System
Imports System.Runtime.InteropServices
Namespace Ns_Common
Public Module Mod_Zip

    Public Function DecompressString(TheString As String, Optional ByVal gzip As Boolean = False) As String
        ' Input and output are each treated as one byte per character through code page 1252,
        ' matching strings built by BytesToString.
        Return BytesToString(DecompressBytes(StringToBytes(TheString), gzip), 1252)
    End Function

    ''' <summary>
    ''' Empty input returns Nothing. With gzip the bytes are read as a GZip stream, otherwise
    ''' through BouncyCastle's zlib ZInputStream. Any failure, such as data that is not compressed,
    ''' returns the input array unchanged.
    ''' </summary>
    Public Function DecompressBytes(TheBytes() As Byte, Optional ByVal gzip As Boolean = False) As Byte()
        If Ubound(TheBytes) = -1 Then
            Return Nothing
        End If
        Using buffer As New IO.MemoryStream
            Using ser As New IO.MemoryStream(TheBytes)
                Try
                    If gzip Then
                        Using s As New IO.Compression.GZipStream(ser, IO.Compression.CompressionMode.Decompress)
                            s.CopyTo(buffer)
                            s.Close()
                            ser.Close()
                            ' ToArray is evaluated before the Finally block closes buffer, so the
                            ' returned array is complete.
                            Return buffer.ToArray
                        End Using
                    Else
                        Using s As New Org.BouncyCastle.Utilities.Zlib.ZInputStream(ser, False)
                            s.CopyTo(buffer)
                            s.Flush()
                            s.Close()
                            ser.Close()
                            Return buffer.ToArray
                        End Using
                    End If

                Catch
                    Return TheBytes
                Finally
                    buffer.Close()
                    buffer.Dispose()
                End Try
            End Using
        End Using
    End Function

    Public Sub SaveCompressedFile(TheString As String, Filename As String)
    End Sub

    Public Function OpenCompressedFile(Filename As String) As String
        Return Nothing
    End Function

End Module

End Namespace
