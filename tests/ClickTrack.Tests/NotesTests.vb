''' <summary>
''' Checks the FreestyleText notes against the SignatureData byte layout. Strokes written with
''' GetBytes must draw back unchanged and give the same bytes again. A stroke drawn on a 300 by 50
''' control must still show after a repaint. Bytes without the exact header are refused both by
''' IsValidStream and by DrawSignature.
''' </summary>
Public Class NotesTests

    <Fact>
    Public Sub NotesSurviveTheTripThroughTheirBytes()
        Dim aLines As New ArrayList From {New Point() {New Point(1, 2), New Point(30, 4), New Point(60, 9)},
                                          New Point() {New Point(5, 6)}}
        Dim oNotes As New FreestyleText With {.Size = New Size(214, 34)}
        oNotes.Clear()
        oNotes(True) = SignatureData.GetBytes(214, 34, aLines)
        oNotes.DrawSignature()

        Assert.Equal(aLines.Cast(Of Point())(), oNotes.Lines.Cast(Of Point())())
        ' The bytes drawn are rebuilt from the lines unchanged.
        Assert.Equal(SignatureData.GetBytes(214, 34, aLines), oNotes(False))
        ' Network.WriteString puts a four-byte length before the 13 header characters, so the text
        ' starts at byte 4 and its first nine bytes spell Freestyle.
        Dim iIndex As Integer = 4
        Assert.Equal(Text.Encoding.ASCII.GetBytes("Freestyle"), Network.GetBytes(oNotes(False), iIndex, 9))
    End Sub

    <Fact>
    Public Sub StrokesStayOnNotesOfAnotherSize()
        Dim oNotes As New FreestyleText With {.Size = New Size(300, 50)}
        Dim oScreen As New Bitmap(300, 50)
        Dim Paint As Action = Sub() TestUI.Raise(oNotes, "OnPaint", New PaintEventArgs(Graphics.FromImage(oScreen), oNotes.ClientRectangle))
        Paint()
        ' The stroke runs along y = 10 from x 10 to x 250, so (200, 10) lies on it, and the second
        ' paint must still show it black.
        TestUI.Draw(oNotes, New Point(10, 10), New Point(250, 10))
        Paint()
        Assert.Equal(Color.Black.ToArgb(), oScreen.GetPixel(200, 10).ToArgb())
    End Sub

    <Fact>
    Public Sub ForeignBytesAreRefused()
        Dim oNotes As New FreestyleText With {.Size = New Size(214, 34)}
        oNotes.Clear()
        Dim oStream As New MemoryStream
        Network.WriteString(oStream, "FreestyleTexx")
        ' These are three ways to fail the header check: two bytes cannot hold the four-byte
        ' length, 200,0,0,0 is not a length of 13 in either byte order, and the last has the right
        ' length but the wrong text.
        Dim aForeign As Byte()() = {New Byte() {13, 0}, New Byte() {200, 0, 0, 0, 1, 2, 3}, oStream.ToArray()}

        For Each abData As Byte() In aForeign
            Dim iIndex As Integer = 0
            Assert.False(SignatureData.IsValidStream(abData, iIndex))
            ' On failure the ByRef index is left where it started.
            Assert.Equal(0, iIndex)
            Dim ex As Exception = Assert.Throws(Of Exception)(Sub() oNotes.DrawSignature(abData, Graphics.FromImage(New Bitmap(1, 1))))
            Assert.Equal("Invalid data stream.", ex.Message)
        Next
    End Sub

End Class
