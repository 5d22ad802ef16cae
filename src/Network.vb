' Writes integers and length-prefixed ASCII strings to a MemoryStream, and reads integers and byte
' runs back from a byte array. Readers take the index ByRef and move it past what they read, so
' successive calls walk a buffer in the order it was written.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

Public Class Network

    Public Shared Sub WriteInt32(ByVal stream As MemoryStream, _
                                    ByVal data As Integer)
        stream.Write(BitConverter.GetBytes(data), 0, _
            Marshal.SizeOf(data))
    End Sub

    Public Shared Sub WriteString(ByVal stream As MemoryStream, _
                                    ByVal data As String)

        ' The character count is written first so that a reader knows how many bytes follow.
        WriteInt32(stream, data.Length)

        stream.Write(Encoding.ASCII.GetBytes(data), 0, _
            data.Length)
    End Sub

    Public Shared Function GetInt32(ByVal bits() As Byte, ByRef bitsIndex As Integer) As Integer
        Dim i As Integer
        ' Reads four bytes in the machine's byte order; Marshal.SizeOf of an Integer is 4, so an
        ' index of 8 becomes 12.
        i = BitConverter.ToInt32(bits, bitsIndex)
        bitsIndex += Marshal.SizeOf(i)

        Return i
    End Function

    Public Shared Function GetBytes(ByVal bits() As Byte, _
                ByRef bitsIndex As Integer, ByVal length As Integer) As Byte()
        ' The array declared here holds length bytes, and the index advances by as many.
        Dim abBuffer(length - 1) As Byte

        Buffer.BlockCopy(bits, bitsIndex, abBuffer, 0, length)

        '-- Skip past the bits we've read.
        bitsIndex += length

        Return abBuffer
    End Function

End Class
