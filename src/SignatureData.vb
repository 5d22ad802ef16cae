Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text

''' <summary>
''' Turns the strokes of a FreestyleText control into bytes and checks the header of such bytes.
''' After the header come Width and Height, the line count, then for each line its point count
''' and X,Y pairs, all as Int32.
''' </summary>
Public Class SignatureData

    Private Const mcHeader As String = "FreestyleText"

    Public Shared Function GetBytes(ByVal Width As Integer, ByVal Height As Integer, _
                                    ByVal Lines As ArrayList) As Byte()
        Dim oStream As New MemoryStream

        Network.WriteString(oStream, mcHeader)
        Network.WriteInt32(oStream, Width)
        Network.WriteInt32(oStream, Height)
        Network.WriteInt32(oStream, Lines.Count)
        For Each aPoints As Point() In Lines
            Network.WriteInt32(oStream, aPoints.Length)
            For Each oPoint As Point In aPoints
                Network.WriteInt32(oStream, oPoint.X)
                Network.WriteInt32(oStream, oPoint.Y)
            Next
        Next

        Return oStream.ToArray()
    End Function

    ''' <summary>
    ''' True when Data begins at iBitsIndex with the header, which the index then passes.
    ''' </summary>
    Public Shared Function IsValidStream(ByVal Data As Byte(), ByRef iBitsIndex As Integer) As Boolean
        Dim iIndex As Integer = iBitsIndex

        If Data.Length - iIndex < 4 Then Return False
        Dim iLength As Integer = Network.GetInt32(Data, iIndex)
        If iLength <> mcHeader.Length OrElse Data.Length - iIndex < iLength Then Return False
        If Encoding.ASCII.GetString(Network.GetBytes(Data, iIndex, iLength)) <> mcHeader Then
            Return False
        End If

        iBitsIndex = iIndex
        Return True
    End Function

End Class
