Option Strict On
Option Explicit On 

Imports System.Collections.Generic
Imports System


''' <summary>
''' Holds the playlist and the play state. Positions and item indexes start at 1, as in Collection.
''' </summary>
Module PlayList

    ''' <summary>
    ''' One playlist entry. Index is its place in the playlist. RemoveSong renumbers it, so it can
    ''' differ from the entry's collection key.
    ''' </summary>
    Class PlayListItem
        Private msArtistSongName As String = ""
        Private miIndex As Integer = 0

        Public Property ArtistSongName() As String
            Get
                Return msArtistSongName
            End Get
            Set(ByVal Value As String)
                msArtistSongName = Value
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return miIndex
            End Get
            Set(ByVal Value As Integer)
                miIndex = Value
            End Set
        End Property
    End Class

    Private WithEvents moBeatKeeper As clsBeatKeeper
    Dim moSongs As Collection
    ''' <summary>
    ''' -1 means no song has been selected yet. Otherwise this is a 1-based playlist position.
    ''' </summary>
    Dim miCurrentIndex As Integer = -1
    ''' <summary>
    ''' -1 means nothing is playing. While a file plays it is 0, so a later PlaySong with a real
    ''' tempo is not taken as a repeat.
    ''' </summary>
    Dim miCurrentBPM As Integer = -1
    Dim mbPlayInProgress As Boolean = False     ' Has a play request been made?


    Public Function PlayNextSong() As Boolean

        ' GetNextSong moves the current position as a side effect, even when it returns an empty
        ' name.
        Dim sNextSong As String = GetNextSong()
        If sNextSong.Length = 0 Then
            PlayNextSong = False
        Else
            PlayNextSong = PlaySong(sNextSong)
        End If

    End Function

    ' PlayList.BeatKeeper property
    '
    ' Allows direct access to the underlying BeatKeeper
    Public ReadOnly Property BeatKeeper() As clsBeatKeeper
        Get
            ' Created on first access, so callers never see Nothing.
            If moBeatKeeper Is Nothing Then
                moBeatKeeper = New clsBeatKeeper
            End If
            Return moBeatKeeper
        End Get
    End Property

    Public Sub PlayCompleted()
        mbPlayInProgress = False
    End Sub

    ' True if a play was requested but has not yet completed
    Public ReadOnly Property PlayInProgress() As Boolean
        Get
            PlayInProgress = mbPlayInProgress
        End Get
    End Property

    Public Function PlaySong(ByVal BeatsPerMinute As Integer) As Boolean

        ' While playing, only a request for the same tempo is skipped. Any other tempo restarts
        ' playback.
        If mbPlayInProgress Then

            ' If the bpm requested matches that which is currently playing, the new request 
            ' gets combined with the original
            If miCurrentBPM = BeatsPerMinute Then
                PlaySong = True
                Exit Function
            End If
        End If

        ' A real bpm was requested
        miCurrentBPM = BeatsPerMinute

        ' Play the song
        BeatKeeper.SongFileName = ""
        BeatKeeper.BeatsPerMinute = BeatsPerMinute
        BeatKeeper.Play()
        mbPlayInProgress = True

        PlaySong = True

    End Function


    Public Function PlaySongFile(ByVal SongFileName As String, ByVal LoopSong As Boolean) As Boolean

        Try
            ' Clears the remembered tempo so the next PlaySong with a tempo starts playback
            ' rather than merging with this file.
            miCurrentBPM = 0

            ' Start playing the song
            BeatKeeper.SongFileName = SongFileName
            BeatKeeper.LoopSong = LoopSong
            BeatKeeper.Play()
            mbPlayInProgress = True

            PlaySongFile = True

        Catch
            ' Any failure clears the flag, so PlayInProgress does not report a play that never
            ' started.
            mbPlayInProgress = False
            Return False
        End Try

    End Function

    ' Plays the requested song, given just the artist and song name
    Public Function PlaySong(ByVal ArtistSongName As String) As Boolean

        Dim oSong As Songs.Song = Nothing

        ' LoadSong fills oSong by reference. On False, oSong is not read.
        If Not AvailableSongs.LoadSong(ArtistSongName, oSong) Then
            PlaySong = False
        Else
            PlaySong = PlaySong(oSong.BeatsPerMinute)
        End If
    End Function

    ''' <summary>
    ''' oSong must not be Nothing.
    ''' </summary>
    Public Function PlaySong(ByVal oSong As Songs.Song) As Boolean

        ' Play the song
        PlaySong = PlaySong(oSong.BeatsPerMinute)

    End Function

    ' Start playing the current song in the playlist
    Public Function PlayPlayList(ByVal PlayNextSong As Boolean) As Boolean


        ' Handle trivial case
        If coPlayList.Count = 0 Then
            PlayPlayList = False
            Exit Function
        End If

        ' Start with the next one, or with the first one if nothing was played yet
        If miCurrentIndex = -1 Or PlayNextSong Then
            ' Advances before playing. At the last item it wraps to the first, for example from 3
            ' of 3 back to 1.
            PlayPlayList = PlaySong(GetNextSong())
        Else
            PlayPlayList = PlaySong(GetCurrentSong())
        End If

    End Function

    ' Stops playback immediately
    Public Function StopSong() As Boolean

        ' Handle the trivial case
        If PlayInProgress Then
            BeatKeeper.StopPlay()
        End If
        ' Reset even when nothing was playing, so the next PlaySong always starts.
        miCurrentBPM = -1

        ' Reset the flags
        mbPlayInProgress = False

        StopSong = True

    End Function

    ' clears the playlist
    Public Sub Clear()

        ' Collection positions start at 1, so removing position 1 until the count is 0 empties it.
        Do While coPlayList.Count > 0
            coPlayList.Remove(1)
        Loop
        ' Back to the not-started state, so the next PlayPlayList begins at the first item.
        miCurrentIndex = -1

    End Sub

    ' Adds a song to the playlist
    '
    ' return values:
    '   - True if song was added
    '   - False if the song could not be added
    Public Function AddSong(ByVal ArtistSongName As String) As Boolean

        ' Any error jumps to AbortToUser and returns False.
        On Error GoTo AbortToUser

        Dim oItem As New PlayListItem

        oItem.ArtistSongName = ArtistSongName
        ' One past the current count. The third item added to an empty list gets 3.
        oItem.Index = coPlayList.Count + 1
        ' The key joins name and index, for example "Name;;3". A key already present raises and
        ' ends in AbortToUser.
        coPlayList.Add(oItem, ArtistSongName & ";;" & oItem.Index)
        AddSong = True

        Exit Function

AbortToUser:

        If AvailableSongs.DebugMode Then
            MsgBox("Song failed to be added to the playlist")
        End If
        AddSong = False

    End Function

    ' Removes a song from the playlist
    Public Function RemoveSong(ByVal ArtistSongName As String, Optional ByVal Index As Integer = 0) As Boolean

        Dim bFound As Boolean
        Dim iIdx As Integer
        Dim iOldIdx As Integer
        Dim oItem As PlayListItem

        On Error GoTo AbortToUser

        ' If the index is availabe, use it
        If Index > 0 Then

            bFound = False
            For iIdx = 1 To coPlayList.Count

                oItem = CType(coPlayList(iIdx), PlayListItem)
                If oItem.Index = Index Then

                    ' Found it
                    iOldIdx = iIdx
                    bFound = True
                    Exit For

                End If
            Next

            ' This shouldn't happen
            If Not bFound Then Return True

            ' need to adjust the indicies
            For iIdx = 1 To coPlayList.Count
                oItem = CType(coPlayList(iIdx), PlayListItem)
                If oItem.Index > iOldIdx Then
                    ' PlayListItem is a class, so this changes the item held in the collection.
                    oItem.Index -= 1
                End If
            Next

            ' Removes by the collection position found above, not by Index.
            coPlayList.Remove(iOldIdx)
            Return True
        End If

        ' no index to go on, remove each entry with the name, from the last back
        For iIdx = coPlayList.Count To 1 Step -1
            oItem = CType(coPlayList(iIdx), PlayListItem)
            If oItem.ArtistSongName = ArtistSongName Then RemoveSong(ArtistSongName, oItem.Index)
        Next
        ' An emptied list returns to the not-started state.
        If coPlayList.Count = 0 Then
            miCurrentIndex = -1
        End If
        Return True


AbortToUser:
        Return False
    End Function

    Public Property CurrentPlayListIndex() As Integer
        Get
            CurrentPlayListIndex = miCurrentIndex
        End Get
        Set(ByVal Value As Integer)
            miCurrentIndex = Value
        End Set
    End Property


    ' make ArtistSongName the next song to play
    ' 
    ' Returns false if song name couldn't be located in the playlist
    Public Function SkipToSong(ByVal ArtistSongName As String) As Boolean

        Dim iIdx As Integer
        Dim oItem As PlayListItem

        On Error GoTo AbortToUser

        SkipToSong = False
        For iIdx = 1 To coPlayList.Count
            oItem = CType(coPlayList(iIdx), PlayListItem)
            If oItem.ArtistSongName = ArtistSongName Then
                ' Makes this the current item. PlayPlayList(False) then plays it, while
                ' GetNextSong moves past it.
                miCurrentIndex = oItem.Index
                SkipToSong = True
                Exit For
            End If
        Next

        Exit Function

AbortToUser:
        SkipToSong = False

    End Function

    ''' <summary>
    ''' Advances the current position without playing. It wraps from the last item to the first, or
    ''' starts at 1 if nothing was played.
    ''' </summary>
    Public Function NextSong() As Boolean

        ' Handle trivial case
        If coPlayList.Count = 0 Then
            NextSong = False
            Exit Function
        End If

        ' At the end of the playlist or not started yet?
        If (miCurrentIndex = coPlayList.Count) OrElse (miCurrentIndex <= 0) Then

            ' Start with the first one
            miCurrentIndex = 1

        Else
            ' Get the next one
            miCurrentIndex += 1
        End If
        NextSong = True

    End Function

    ' Collection for the songs
    Public ReadOnly Property coPlayList() As Collection
        Get
            ' Created on first access, so Count and Add never meet Nothing.
            If moSongs Is Nothing Then
                moSongs = New Collection
            End If
            Return moSongs
        End Get
    End Property


    Public Function GetCurrentSong() As String

        Dim oItem As PlayListItem

        ' Trivial case
        If miCurrentIndex = -1 Then
            Return ""
        End If

        ' Return the current song in the playlist
        oItem = CType(coPlayList(miCurrentIndex), PlayListItem)
        Return oItem.ArtistSongName

    End Function



    ' Returns the name of the next song to play
    '
    ' Return Values:
    '   - Empty string if the playlist is empty
    '   - A valid artistsong name by default
    Public Function GetNextSong() As String

        Dim iIdx As Integer
        Dim oItem As PlayListItem
        Dim sGetNextSong As String = ""

        ' Handle the trivial case
        If coPlayList.Count = 0 Then
            Return ""
        End If

        ' Is the end of the play list reached
        Dim bEndOfPlayList As Boolean = miCurrentIndex = coPlayList.Count OrElse miCurrentIndex < 0

        If bEndOfPlayList Then
            miCurrentIndex = 1
        Else
            miCurrentIndex += 1
        End If

        ' Now, find the object with the appropriate index
        For iIdx = miCurrentIndex To coPlayList.Count

            ' Get the item
            oItem = CType(coPlayList(iIdx), PlayListItem)

            ' At the end of the playlist?
            If bEndOfPlayList Then

                ' Just get the first one in the list
                If oItem.Index = 1 Then
                    sGetNextSong = oItem.ArtistSongName
                    Exit For
                End If

            Else
                ' Not at the end of the playlist, but need to look in case the
                ' song is not sequential due to deleted items
                If oItem.Index = miCurrentIndex Then

                    ' Found the item
                    sGetNextSong = oItem.ArtistSongName
                    Exit For
                End If
            End If
        Next

        ' Return what we got
        Return sGetNextSong

    End Function

End Module
