' Copies everything from a stream, either into a new byte array or into another stream, by reading
' up to 2048 bytes at a time until Read returns zero.
Imports System.IO

Public Class StreamUtil
    Public Shared Function streamToByteArray(ByRef stream As Stream) As Byte()
        Dim bufferSize As Integer = 2048
        Dim buffer(bufferSize) As Byte
        Dim theBytesRead As Integer = 0

        Dim memoryStream As New MemoryStream
        ' The first read happens before the loop, so an empty stream skips the loop and yields an
        ' empty array.
        theBytesRead = stream.Read(buffer, 0, bufferSize)
        While theBytesRead > 0
            memoryStream.Write(buffer, 0, theBytesRead)
            theBytesRead = stream.Read(buffer, 0, bufferSize)
        End While
        stream.Close()
        memoryStream.Close()

        ' MemoryStream.ToArray still works after Close, so the copied data survives closing.
        Return memoryStream.ToArray
    End Function

    Public Shared Function writeInToOut(ByRef instream As Stream, ByRef outstream As Stream) As Byte()
        Dim bufferSize As Integer = 2048
        Dim buffer(bufferSize) As Byte
        Dim theBytesRead As Integer = 0

        theBytesRead = instream.Read(buffer, 0, bufferSize)
        While theBytesRead > 0
            outstream.Write(buffer, 0, theBytesRead)
            theBytesRead = instream.Read(buffer, 0, bufferSize)
        End While
        outstream.Flush()
    End Function
End Class
