' Keeps the program's song library in an XML file beside the executable and moves songs between
' that file, an in-memory DataSet and a Songs collection. LoadAvailableSongs must run first: it
' reads the schema and the file into dsSongs, builds the name-sorted collection and seeds the
' counter that NextSongId hands out. LoadSong then fills a song's section byte arrays from its row
' on demand. SaveSong writes a song back, through CreateXML when no file exists yet, while
' DeleteSong and RenameSong keep the collection and the PlayList in step. Section bytes are stored
' as dash-separated hex text and parsed back the same way.
Imports System.Xml
Imports System.Math
Imports System.IO

Friend Module AvailableSongs
    ''' <summary>
    ''' Song collection rebuilt by LoadAvailableSongs; the AvailableSongs property creates an empty
    ''' one if it is read before any load.
    ''' </summary>
    Private moSongs As Songs
    ''' <summary>
    ''' In-memory copy of the song file. LoadSong reads its Song table, and SaveSong and DeleteSong
    ''' edit it and write it back, so LoadAvailableSongs has to run before any of them.
    ''' </summary>
    Private dsSongs As DataSet

    ''' <summary>
    ''' Both file names are joined to AppPath, so the list and its schema are expected next to the
    ''' executable.
    ''' </summary>
    Private Const mcSongsXML As String = "SongList.xml"
    Private Const mcSongsXSD As String = "SongList.xsd"
    Public Const WebAddress As String = "vendor.example"
    Public Const EmailSupport As String = "support@vendor.example"

    Public DebugMode As Boolean = True

    ''' <summary>
    ''' Counter behind NextSongId. Zero means no id has been issued or seeded yet; otherwise it
    ''' holds the id the next read will return.
    ''' </summary>
    Private miNextSongId As Long = 0
    ''' <summary>
    ''' SaveSong sets this when it creates a file, adds a row or changes a name, and it stays set
    ''' until a caller clears it; PlayListUpdated follows the same rule.
    ''' </summary>
    Private mbSongListUpdated As Boolean = False
    Private mbPlayListUpdated As Boolean = False

    Private msLastSong As String = ""
    Private msAppPath As String = ""

    Public ReadOnly Property AppPath() As String
        Get
            ' Computed once and cached; the empty string marks that it has not been worked out
            ' yet.
            If msAppPath.Length = 0 Then
                ' Directory of the first module of the executing assembly, with a trailing
                ' backslash so that file names can be appended directly.
                msAppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName) & "\"
            End If
            Return msAppPath
        End Get
    End Property
    Private ReadOnly Property SongsXML() As String
        Get
            Return AppPath & mcSongsXML
        End Get
    End Property
    Private ReadOnly Property SongsXSD() As String
        Get
            Return AppPath & mcSongsXSD
        End Get
    End Property

    ''' <summary>
    ''' Held only for callers; DeleteSong resets it to an empty string.
    ''' </summary>
    Public Property LastSongSaved() As String
        Get
            Return msLastSong
        End Get
        Set(ByVal Value As String)
            msLastSong = Value
        End Set
    End Property

    Public Property SongListUpdated() As Boolean
        Get
            Return mbSongListUpdated
        End Get
        Set(ByVal Value As Boolean)
            mbSongListUpdated = Value
        End Set
    End Property

    Public Property PlayListUpdated() As Boolean
        Get
            Return mbPlayListUpdated
        End Get
        Set(ByVal Value As Boolean)
            mbPlayListUpdated = Value
        End Set
    End Property

    Public ReadOnly Property AvailableSongs() As Songs
        Get
            ' Lazily creates an empty collection, so callers never get Nothing, even before
            ' LoadAvailableSongs has run.
            If moSongs Is Nothing Then
                moSongs = New Songs
            End If
            Return moSongs
        End Get
    End Property

    ''' <summary>
    ''' Reading this property issues an id and advances the counter, so each read returns a
    ''' different value.
    ''' </summary>
    Friend Property NextSongId() As Integer
        Get
            ' Example: an unset counter (0) becomes 2 and the read returns 1; after
            ' LoadAvailableSongs seeds 8, a read moves it to 9 and returns 8.
            If miNextSongId = 0 Then miNextSongId = 2 Else miNextSongId += 1
            Return CInt(miNextSongId - 1)
        End Get
        Set(ByVal Value As Integer)
            ' Stores the value as it is; the next read returns it, unless it is 0, which restarts
            ' numbering at 1.
            miNextSongId = Value
        End Set
    End Property

    ''' <summary>
    ''' Wraps a song so that ArrayList.Sort can order songs with SortComparer.
    ''' </summary>
    Public Class SortWrapper
        Friend sortItem As Songs.Song
        Friend sortColumn As Integer
        Public Sub New(ByVal Item As Songs.Song)
            sortItem = Item
        End Sub

        Public Class SortComparer
            Implements IComparer

            Dim ascending As Boolean
            Public Sub New(ByVal asc As Boolean)
                ascending = asc
            End Sub

            ''' <summary>
            ''' Orders wrappers by ArtistSongName using String.CompareTo, and a descending comparer
            ''' negates the result. So "Abba" against "Beatles" gives a negative value when
            ''' ascending and a positive one when descending.
            ''' </summary>
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                Dim wX As SortWrapper = CType(x, SortWrapper)
                Dim wY As SortWrapper = CType(y, SortWrapper)
                Dim sX As String = wX.sortItem.ArtistSongName
                Dim sY As String = wY.sortItem.ArtistSongName
                Return CInt(sX.CompareTo(sY) * IIf(ascending, 1, -1))
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Rebuilds the collection and dataset from disk. Returns False only for a missing file or bad
    ''' XML during the read; other exceptions, such as a non-numeric SongId, reach the caller.
    ''' </summary>
    Public Function LoadAvailableSongs() As Boolean
        ' Both are replaced up front, so a failed or partial load keeps no songs from an earlier
        ' load.
        moSongs = New Songs
        dsSongs = New DataSet("SongList")
        ' The schema is read outside the Try and before the file check, so the Song table exists
        ' even when there is no song file. A missing schema file raises to the caller.
        dsSongs.ReadXmlSchema(SongsXSD)

        ' No song file yet counts as a valid empty library: the collection stays empty and the id
        ' counter is left as it was.
        If Not File.Exists(SongsXML) Then
            Return True
        End If

        SongListUpdated = False

        Try
            Dim dr As DataRow
            Dim i As Integer
            Dim oSong As Songs.Song

            Dim lMaxSongId As Long = 0

            Dim sortedSongs As New ArrayList
            Dim oSortWrapper As SortWrapper

            ' Cleared before reading; if the read then fails, the counter stays 0 and numbering
            ' restarts at 1.
            miNextSongId = 0
            dsSongs.ReadXml(SongsXML)
            ' Only the listing fields are read here; section bytes and section names wait for
            ' LoadSong.
            For Each dr In dsSongs.Tables("Song").Rows
                oSong = New Songs.Song
                oSong.ArtistSongName = dr("ArtistSongName").ToString()
                oSong.SongId = CInt(dr("SongId").ToString())
                ' Val takes the leading number of the text, so "120" gives 120 and text without a
                ' leading number gives 0.
                oSong.BeatsPerMinute = CInt(Val(dr("BPM")))
                oSong.Attachment = CStr(dr("SongFileName"))
                ' The second = is a comparison: only the exact text Y turns looping on, and N or
                ' anything else leaves it off.
                oSong.LoopSong = dr("Loop") = "Y"
                sortedSongs.Add(New SortWrapper(oSong))
                ' Tracks one past the highest id seen. With ids 3 and 7 it ends at 8, so new songs
                ' never reuse a stored id.
                If dr("SongId") >= lMaxSongId Then
                    lMaxSongId = dr("SongId") + 1
                End If
            Next
            ' Sorted ascending by name before adding, so the collection follows name order rather
            ' than file order.
            sortedSongs.Sort(0, sortedSongs.Count, New SortWrapper.SortComparer(True))
            For i = 0 To sortedSongs.Count - 1
                oSortWrapper = CType(sortedSongs.Item(i), SortWrapper)
                oSong = oSortWrapper.sortItem
                moSongs.Add(oSong, oSong.SongId)
            Next
            ' Reached only after every row was read; this seeds the counter that NextSongId reads.
            miNextSongId = lMaxSongId
        Catch ex As IO.FileNotFoundException
            MessageBox.Show("File " & SongsXML & " not found.")
            Return False
        Catch ex As XmlException
            MessageBox.Show("XmlException occured")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Returns a song with its sections filled, reusing the object from the collection when it is
    ''' already loaded. Needs dsSongs from LoadAvailableSongs; an empty name returns False.
    ''' </summary>
    Public Function LoadSong(ByVal ArtistSongName As String, ByRef LoadedSong As Songs.Song) As Boolean
        Try
            Dim dr As DataRow
            Dim sArrayData As String
            Dim SectionA() As String
            Dim i As Integer
            Dim SectionB() As String
            Dim SectionC() As String
            Dim SectionD() As String
            Dim SectionE() As String
            Dim SectionF() As String
            Dim SectionG() As String
            Dim SectionH() As String
            Dim oSong As Songs.Song

            If ArtistSongName.Length = 0 Then
                Return False
            End If

            ' The song must already be in the collection; its Loaded flag decides whether the row
            ' is parsed again.
            oSong = AvailableSongs.Item(ArtistSongName)
            If oSong.Loaded Then
                LoadedSong = oSong
                ' Both the cached path and the parsing path move the playlist to this song.
                PlayList.SkipToSong(ArtistSongName)
                Return True
            End If

            sArrayData = ""

            ' Rows are matched by name. If none matches, the method still returns True and
            ' LoadedSong is left as passed in.
            For Each dr In dsSongs.Tables("Song").Rows
                If dr("ArtistSongName") = ArtistSongName Then
                    '####### Verify PlayList ####
                    PlayList.SkipToSong(ArtistSongName)

                    ' The listing fields are read again from the row, overwriting the values set
                    ' during LoadAvailableSongs.
                    oSong.BeatsPerMinute = CInt(Val(dr("BPM")))
                    oSong.Attachment = CStr(dr("SongFileName"))
                    oSong.LoopSong = dr("Loop") = "Y"

                    ' Each section is stored as hex byte pairs joined by dashes, as
                    ' BitConverter.ToString writes them: "0A-FF-10" becomes bytes 10, 255 and 16.
                    ' Empty text leaves that section's array untouched.
                    sArrayData = CStr(dr("SectionA"))
                    oSong.SectionNames = CStr(dr("SectionNames"))
                    If sArrayData.Length > 0 Then
                        SectionA = sArrayData.Split("-"c)
                        ReDim oSong.SectionA(SectionA.Length - 1)
                        For i = 0 To SectionA.Length - 1
                            ' A token that is not hex raises FormatException, which the catches
                            ' below do not handle.
                            oSong.SectionA(i) = CByte(Integer.Parse(SectionA(i), Globalization.NumberStyles.HexNumber))
                        Next
                    End If
                    sArrayData = CStr(dr("SectionB"))
                    If sArrayData.Length > 0 Then
                        SectionB = sArrayData.Split("-"c)
                        ReDim oSong.SectionB(SectionB.Length - 1)
                        For i = 0 To SectionB.Length - 1
                            oSong.SectionB(i) = CByte(Integer.Parse(SectionB(i), Globalization.NumberStyles.HexNumber))
                        Next
                    End If
                    sArrayData = CStr(dr("SectionC"))
                    If sArrayData.Length > 0 Then
                        SectionC = sArrayData.Split("-"c)
                        ReDim oSong.SectionC(SectionC.Length - 1)
                        For i = 0 To SectionC.Length - 1
                            oSong.SectionC(i) = CByte(Integer.Parse(SectionC(i), Globalization.NumberStyles.HexNumber))
                        Next
                    End If
                    sArrayData = CStr(dr("SectionD"))
                    If sArrayData.Length > 0 Then
                        SectionD = sArrayData.Split("-"c)
                        ReDim oSong.SectionD(SectionD.Length - 1)
                        For i = 0 To SectionD.Length - 1
                            oSong.SectionD(i) = CByte(Integer.Parse(SectionD(i), Globalization.NumberStyles.HexNumber))
                        Next
                    End If
                    sArrayData = CStr(dr("SectionE"))
                    If sArrayData.Length > 0 Then
                        SectionE = sArrayData.Split("-"c)
                        ReDim oSong.SectionE(SectionE.Length - 1)
                        For i = 0 To SectionE.Length - 1
                            oSong.SectionE(i) = CByte(Integer.Parse(SectionE(i), Globalization.NumberStyles.HexNumber))
                        Next
                    End If
                    sArrayData = CStr(dr("SectionF"))
                    If sArrayData.Length > 0 Then
                        SectionF = sArrayData.Split("-"c)
                        ReDim oSong.SectionF(SectionF.Length - 1)
                        For i = 0 To SectionF.Length - 1
                            oSong.SectionF(i) = CByte(Integer.Parse(SectionF(i), Globalization.NumberStyles.HexNumber))
                        Next
                    End If
                    sArrayData = CStr(dr("SectionG"))
                    If sArrayData.Length > 0 Then
                        SectionG = sArrayData.Split("-"c)
                        ReDim oSong.SectionG(SectionG.Length - 1)
                        For i = 0 To SectionG.Length - 1
                            oSong.SectionG(i) = CByte(Integer.Parse(SectionG(i), Globalization.NumberStyles.HexNumber))
                        Next
                    End If
                    sArrayData = CStr(dr("SectionH"))
                    If sArrayData.Length > 0 Then
                        SectionH = sArrayData.Split("-"c)
                        ReDim oSong.SectionH(SectionH.Length - 1)
                        For i = 0 To SectionH.Length - 1
                            oSong.SectionH(i) = CByte(Integer.Parse(SectionH(i), Globalization.NumberStyles.HexNumber))
                        Next
                    End If

                    ' Marking the song loaded sends later calls down the cached path above.
                    oSong.Loaded = True
                    LoadedSong = oSong
                    Exit For
                End If
            Next

        Catch ex As IO.FileNotFoundException
            MessageBox.Show("File " & SongsXML & " not found.")
            Return False
        Catch ex As XmlException
            MessageBox.Show(ex.Message, "XmlException occured")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Removes a song from the playlist, the collection and the file. Returns True whenever
    ''' LoadSong succeeds, even if no row with the song's id is found.
    ''' </summary>
    Public Function DeleteSong(ByVal ArtistSongName As String) As Boolean
        Dim oSong As New Songs.Song
        Dim bDeleted As Boolean = False

        ' Loading first confirms that the song exists and supplies its SongId for the row lookup.
        If LoadSong(ArtistSongName, oSong) Then
            If oSong.Loaded Then
                PlayList.RemoveSong(ArtistSongName, 0)
                moSongs.Items.Remove(ArtistSongName)

                ' Deleting the last song removes the file and the row rather than writing an empty
                ' list. The next SaveSong then rebuilds it through CreateXML.
                If dsSongs.Tables("Song").Rows.Count = 1 Then
                    File.Delete(SongsXML)
                    dsSongs.Tables("Song").Rows.Clear()
                Else
                    Dim drRow As DataRow
                    Dim iSongId As Integer = oSong.SongId
                    Dim i As Integer

                    ' Rows are matched by SongId through Val, so text and numeric column values
                    ' compare as numbers.
                    For i = 0 To dsSongs.Tables("Song").Rows.Count - 1
                        drRow = dsSongs.Tables("Song").Rows(i)
                        If Val(drRow("SongId")) = iSongId Then
                            dsSongs.Tables("Song").Rows.Remove(drRow)
                            bDeleted = True
                            Exit For
                        End If
                    Next
                    If bDeleted Then
                        ' AcceptChanges commits the removal before the whole dataset is written
                        ' over the file.
                        dsSongs.AcceptChanges()
                        dsSongs.WriteXml(SongsXML)
                    End If
                End If
            End If
            ' Cleared on every successful call, even when no row was removed.
            LastSongSaved = ""
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Inserts or updates the song's row and writes the file. The song's Loaded flag picks update
    ''' or insert. Returns False if the user declines to overwrite, if file creation fails, or if a
    ''' missing-file or XML error is caught.
    ''' </summary>
    Public Function SaveSong(ByRef oSong As Songs.Song) As Boolean
        ' Here we will take the altered file data and save it to the XML File
        Try
            Dim dr As DataRow
            Dim nullSong As Boolean
            Dim newSong As Boolean = False
            Dim findSongNotLast As Boolean
            Dim iSongId As Integer
            Dim iRow, i As Integer

            Dim oSaveSong As Songs.Song
            oSaveSong = oSong

            ' Look for the SongID in the XML Dataset if not found then do an insert otherwise do an update.
            '-----------------------------------------------
            ' First if the Song file doesn't exist then just create it with this one
            If Not File.Exists(SongsXML) Then
                ' A first song takes a fresh id and is written straight into a new file by
                ' CreateXML. Its row is still added to dsSongs below so that memory matches the
                ' file, but the file is not written a second time.
                oSaveSong.SongId = NextSongId
                If CreateXML(oSaveSong) Then
                    newSong = True
                    SongListUpdated = True
                    PlayListUpdated = True
                Else
                    Return False
                End If
            End If

            Dim SectionA As String = ""
            Dim SectionB As String = ""
            Dim SectionC As String = ""
            Dim SectionD As String = ""
            Dim SectionE As String = ""
            Dim SectionF As String = ""
            Dim SectionG As String = ""
            Dim SectionH As String = ""

            iSongId = oSaveSong.SongId
            iRow = 0
            findSongNotLast = False

            If Not newSong Then
                ' A row whose SongId equals the song's id, compared as text, becomes the update
                ' target.
                For i = 0 To dsSongs.Tables("Song").Rows.Count - 1
                    dr = dsSongs.Tables("Song").Rows(i)

                    If dr("SongId") = oSaveSong.SongId.ToString Then
                        iRow = i
                    ElseIf iRow = 0 Then
                        ' Names are compared without regard to case. If the user agrees to
                        ' overwrite, the existing row and its id are reused and the song is treated
                        ' as already loaded, so no new row or id is made.
                        If StrComp(oSaveSong.ArtistSongName, dsSongs.Tables("Song").Rows(i)("ArtistSongName"), CompareMethod.Text) = 0 Then
                            If MsgBox("A song with the same name already exists." & vbCrLf & vbCrLf & "Do you wish to override it?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Existing Artist Song Name") = MsgBoxResult.No Then
                                Return False
                            End If
                            iSongId = CInt(dr("SongId"))
                            oSaveSong.SongId = iSongId
                            iRow = i
                            oSaveSong.Loaded = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' A loaded song updates row iRow. Anything else gets a new row, plus a new id unless
            ' the new-file path above already assigned one.
            If oSaveSong.Loaded Then
                dr = dsSongs.Tables("Song").Rows(iRow)
            Else
                dr = dsSongs.Tables("Song").NewRow
                If Not newSong Then oSaveSong.SongId = NextSongId
                dr("SongId") = oSaveSong.SongId
                dsSongs.Tables("Song").Rows.Add(dr)
            End If

            ' A freshly added row has no name yet, so DBNull here marks an insert and makes every
            ' section be written.
            nullSong = TypeOf dr("ArtistSongName") Is DBNull

            ' Only sections flagged as changed, or set on a new row, are encoded. An unchanged
            ' section keeps its stored text in an existing row.
            If oSaveSong.SectionADataChanged OrElse (nullSong AndAlso oSaveSong.SectionA IsNot Nothing) Then SectionA = BitConverter.ToString(oSaveSong.SectionA)
            If oSaveSong.SectionBDataChanged OrElse (nullSong AndAlso oSaveSong.SectionB IsNot Nothing) Then SectionB = BitConverter.ToString(oSaveSong.SectionB)
            If oSaveSong.SectionCDataChanged OrElse (nullSong AndAlso oSaveSong.SectionC IsNot Nothing) Then SectionC = BitConverter.ToString(oSaveSong.SectionC)
            If oSaveSong.SectionDDataChanged OrElse (nullSong AndAlso oSaveSong.SectionD IsNot Nothing) Then SectionD = BitConverter.ToString(oSaveSong.SectionD)
            If oSaveSong.SectionEDataChanged OrElse (nullSong AndAlso oSaveSong.SectionE IsNot Nothing) Then SectionE = BitConverter.ToString(oSaveSong.SectionE)
            If oSaveSong.SectionFDataChanged OrElse (nullSong AndAlso oSaveSong.SectionF IsNot Nothing) Then SectionF = BitConverter.ToString(oSaveSong.SectionF)
            If oSaveSong.SectionGDataChanged OrElse (nullSong AndAlso oSaveSong.SectionG IsNot Nothing) Then SectionG = BitConverter.ToString(oSaveSong.SectionG)
            If oSaveSong.SectionHDataChanged OrElse (nullSong AndAlso oSaveSong.SectionH IsNot Nothing) Then SectionH = BitConverter.ToString(oSaveSong.SectionH)

            ' The flags are only raised here, never cleared: an insert or a name change sets both,
            ' and the new-file path has set them already.
            If Not newSong AndAlso Not mbSongListUpdated Then
                mbSongListUpdated = nullSong OrElse Not dr("ArtistSongName") = oSaveSong.ArtistSongName
                mbPlayListUpdated = mbSongListUpdated
            End If
            dr("ArtistSongName") = oSaveSong.ArtistSongName
            dr("BPM") = oSaveSong.BeatsPerMinute
            dr("SongFileName") = oSaveSong.Attachment
            dr("SectionNames") = oSaveSong.SectionNames
            ' On an existing row an unchanged section is not assigned, so its stored text survives
            ' even though the local string is empty.
            If oSaveSong.SectionADataChanged OrElse nullSong Then dr("SectionA") = SectionA
            If oSaveSong.SectionBDataChanged OrElse nullSong Then dr("SectionB") = SectionB
            If oSaveSong.SectionCDataChanged OrElse nullSong Then dr("SectionC") = SectionC
            If oSaveSong.SectionDDataChanged OrElse nullSong Then dr("SectionD") = SectionD
            If oSaveSong.SectionEDataChanged OrElse nullSong Then dr("SectionE") = SectionE
            If oSaveSong.SectionFDataChanged OrElse nullSong Then dr("SectionF") = SectionF
            If oSaveSong.SectionGDataChanged OrElse nullSong Then dr("SectionG") = SectionG
            If oSaveSong.SectionHDataChanged OrElse nullSong Then dr("SectionH") = SectionH
            ' Loop is stored as Y or N, the same text that LoadAvailableSongs and LoadSong test
            ' for.
            If oSaveSong.LoopSong Then
                dr("Loop") = "Y"
            Else
                dr("Loop") = "N"
            End If
            ' A song just written by CreateXML skips this, since the file already holds it.
            If Not newSong Then
                dsSongs.AcceptChanges()
                dsSongs.WriteXml(SongsXML)
            End If
            ' Setting Loaded means a later save updates this row instead of inserting another.
            oSaveSong.Loaded = True
        Catch ex As IO.FileNotFoundException
            MessageBox.Show("File " & SongsXML & " not found.")
            Return False
        Catch ex As XmlException
            MessageBox.Show("XmlException occured")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Renames a song in the collection and the playlist only. The dataset row keeps the old name
    ''' until SaveSong writes the song; SaveSong finds the row by SongId and raises the update flags
    ''' because the name changed. Any runtime error jumps to CleanUp and returns False.
    ''' </summary>
    Public Function RenameSong(ByVal OldArtistSongName As String, ByVal NewArtistSongName As String) As Boolean

        On Error GoTo CleanUp
        ' The same name, or an empty old name, counts as nothing to do and reports success.
        If OldArtistSongName = NewArtistSongName Then Return True
        If OldArtistSongName.Length = 0 Then Return True

        Dim i As Integer
        Dim oPlayListItem As PlayList.PlayListItem
        Dim oSong As Songs.Song

        ' The song collection is 1-based here. The song is keyed by its new name, unless that key
        ' is taken already, as by the same name in other letter case.
        For i = 1 To moSongs.Count
            oSong = moSongs.Item(i)
            If oSong.ArtistSongName = OldArtistSongName Then
                If Not moSongs.IsItem(NewArtistSongName) Then
                    moSongs.Items.Remove(i)
                    moSongs.Items.Add(oSong, NewArtistSongName)
                End If
                ' The name on the object changes even when the re-keying above is skipped.
                oSong.ArtistSongName = NewArtistSongName
            End If
        Next

        ' The code below searches all songs at the moment because the playlist uses
        ' the artist song name for its key, ideally we would use a subkey to look up the
        ' PlayList Item
        For i = 1 To PlayList.coPlayList.Count
            ' Playlist items are matched by exact old name, and every match is renamed.
            oPlayListItem = CType(PlayList.coPlayList(i), PlayList.PlayListItem)
            If oPlayListItem.ArtistSongName = OldArtistSongName Then
                oPlayListItem.ArtistSongName = NewArtistSongName
            End If
        Next

        Return True

CleanUp:
        Return False
    End Function


    ''' <summary>
    ''' Writes a new song file holding only this song, overwriting any file at that path. Each field
    ''' becomes an attribute of one Song element under a Songs root. Always returns True; a failed
    ''' save throws to the caller.
    ''' </summary>
    Private Function CreateXML(ByVal oSong As Songs.Song) As Boolean
        Dim xmldoc As New XmlDocument()
        Dim xmlSongsElem As XmlElement = xmldoc.CreateElement("Songs")
        xmldoc.AppendChild(xmlSongsElem)
        Dim xmlNSAtt As XmlAttribute = xmldoc.CreateAttribute("xmlns")
        xmlNSAtt.InnerText = "http://tempuri.org/SongList.xsd"
        xmlSongsElem.SetAttributeNode(xmlNSAtt)

        Dim xmlSongElem As XmlElement = xmldoc.CreateElement("Song")
        xmlSongsElem.AppendChild(xmlSongElem)

        Dim xmlSongId As XmlAttribute = xmldoc.CreateAttribute("SongId")
        xmlSongId.InnerText = CStr(oSong.SongId)
        xmlSongElem.SetAttributeNode(xmlSongId)

        Dim xmlArtistSongName As XmlAttribute = xmldoc.CreateAttribute("ArtistSongName")
        xmlArtistSongName.InnerText = oSong.ArtistSongName
        xmlSongElem.SetAttributeNode(xmlArtistSongName)

        Dim xmlBPM As XmlAttribute = xmldoc.CreateAttribute("BPM")
        xmlBPM.InnerText = CStr(oSong.BeatsPerMinute)
        xmlSongElem.SetAttributeNode(xmlBPM)

        Dim xmlSongFileName As XmlAttribute = xmldoc.CreateAttribute("SongFileName")
        xmlSongFileName.InnerText = oSong.Attachment
        xmlSongElem.SetAttributeNode(xmlSongFileName)

        Dim xmlSectionA As XmlAttribute = xmldoc.CreateAttribute("SectionA")
        ' A missing section is written as an empty attribute, which LoadSong skips when parsing.
        ' Otherwise the bytes become dash-separated hex, so {10, 255} gives "0A-FF".
        If oSong.SectionA Is Nothing Then
            xmlSectionA.InnerText = ""
        Else
            xmlSectionA.InnerText = BitConverter.ToString(oSong.SectionA)
        End If
        xmlSongElem.SetAttributeNode(xmlSectionA)

        Dim xmlSectionB As XmlAttribute = xmldoc.CreateAttribute("SectionB")
        If oSong.SectionB Is Nothing Then
            xmlSectionB.InnerText = ""
        Else
            xmlSectionB.InnerText = BitConverter.ToString(oSong.SectionB)
        End If
        xmlSongElem.SetAttributeNode(xmlSectionB)

        Dim xmlSectionC As XmlAttribute = xmldoc.CreateAttribute("SectionC")
        If oSong.SectionC Is Nothing Then
            xmlSectionC.InnerText = ""
        Else
            xmlSectionC.InnerText = BitConverter.ToString(oSong.SectionC)
        End If
        xmlSongElem.SetAttributeNode(xmlSectionC)

        Dim xmlSectionD As XmlAttribute = xmldoc.CreateAttribute("SectionD")
        If oSong.SectionD Is Nothing Then
            xmlSectionD.InnerText = ""
        Else
            xmlSectionD.InnerText = BitConverter.ToString(oSong.SectionD)
        End If
        xmlSongElem.SetAttributeNode(xmlSectionD)

        Dim xmlSectionE As XmlAttribute = xmldoc.CreateAttribute("SectionE")
        If oSong.SectionE Is Nothing Then
            xmlSectionE.InnerText = ""
        Else
            xmlSectionE.InnerText = BitConverter.ToString(oSong.SectionE)
        End If
        xmlSongElem.SetAttributeNode(xmlSectionE)

        Dim xmlSectionF As XmlAttribute = xmldoc.CreateAttribute("SectionF")
        If oSong.SectionF Is Nothing Then
            xmlSectionF.InnerText = ""
        Else
            xmlSectionF.InnerText = BitConverter.ToString(oSong.SectionF)
        End If
        xmlSongElem.SetAttributeNode(xmlSectionF)

        Dim xmlSectionG As XmlAttribute = xmldoc.CreateAttribute("SectionG")
        If oSong.SectionG Is Nothing Then
            xmlSectionG.InnerText = ""
        Else
            xmlSectionG.InnerText = BitConverter.ToString(oSong.SectionG)
        End If
        xmlSongElem.SetAttributeNode(xmlSectionG)

        Dim xmlSectionH As XmlAttribute = xmldoc.CreateAttribute("SectionH")
        If oSong.SectionH Is Nothing Then
            xmlSectionH.InnerText = ""
        Else
            xmlSectionH.InnerText = BitConverter.ToString(oSong.SectionH)
        End If
        xmlSongElem.SetAttributeNode(xmlSectionH)

        Dim xmlSectionNames As XmlAttribute = xmldoc.CreateAttribute("SectionNames")
        xmlSectionNames.InnerText = oSong.SectionNames
        xmlSongElem.SetAttributeNode(xmlSectionNames)

        Dim xmlLoop As XmlAttribute = xmldoc.CreateAttribute("Loop")
        ' The same Y or N text that SaveSong writes.
        If oSong.LoopSong Then
            xmlLoop.InnerText = "Y"
        Else
            xmlLoop.InnerText = "N"
        End If
        xmlSongElem.SetAttributeNode(xmlLoop)

        ' The XML declaration is built as a processing instruction and inserted before the root,
        ' so it is the first node in the saved file.
        Dim xmlProcessingInstruction As XmlProcessingInstruction = xmldoc.CreateProcessingInstruction("xml", "version='1.0' encoding='utf-8'")
        xmldoc.InsertBefore(xmlProcessingInstruction, xmldoc.ChildNodes(0))

        xmldoc.Save(SongsXML)

        Return True
    End Function

End Module
