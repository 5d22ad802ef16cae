''' <summary>
''' Drives the shared PlayList directly. Songs come back in the order they were added and wrap after
''' the last one. Skipping and removing change which song comes next. A rename made through
''' AvailableSongs reaches every play list entry under the old name.
''' </summary>
Public Class PlayListRulesTests

    Private Function NextSongs(ByVal Count As Integer) As String()
        ' ToArray forces the calls in order, so the array holds the next Count songs as
        ' GetNextSong hands them out.
        Return Enumerable.Range(1, Count).Select(Function(i) PlayList.GetNextSong()).ToArray()
    End Function

    <Fact>
    Public Sub SongsPlayInTheOrderAddedAndWrapAround()
        TestUI.Run(
            Sub()
                ' An empty play list gives an empty string rather than failing.
                Assert.Equal("", PlayList.GetNextSong())
                For Each sSong As String In {"Apple", "Banana", "Cherry"}
                    Assert.True(PlayList.AddSong(sSong))
                Next
                Assert.Equal({"Apple", "Banana", "Cherry", "Apple"}, NextSongs(4))
                ' Skipping to a song makes the one after it next.
                Assert.True(PlayList.SkipToSong("Banana"))
                Assert.Equal("Cherry", PlayList.GetNextSong())
                Assert.False(PlayList.SkipToSong("Durian"))
                ' Cherry was the last song handed out, so NextSong wraps the current song round to
                ' the first entry.
                Assert.True(PlayList.NextSong())
                Assert.Equal("Apple", PlayList.GetCurrentSong())
            End Sub)
    End Sub

    <Fact>
    Public Sub RemovingByPositionRenumbersTheRest()
        TestUI.Run(
            Sub()
                For Each sSong As String In {"Apple", "Banana", "Cherry", "Banana"}
                    PlayList.AddSong(sSong)
                Next
                ' Position 2 is the first Banana; the later Banana stays and becomes third.
                Assert.True(PlayList.RemoveSong("Banana", 2))
                Assert.Equal({"Apple", "Cherry", "Banana", "Apple"}, NextSongs(4))
                Assert.Equal({1, 2, 3}, PlayList.coPlayList.Cast(Of PlayList.PlayListItem)().Select(Function(i) i.Index))
            End Sub)
    End Sub

    <Fact>
    Public Sub RenamedSongKeepsItsPlayListEntries()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Apple", "Banana")
                AvailableSongs.LoadAvailableSongs()
                PlayList.AddSong("Apple")
                PlayList.AddSong("Banana")
                PlayList.AddSong("Apple")
                Assert.True(AvailableSongs.RenameSong("Apple", "Apricot"))
                ' Both Apple entries follow the rename, not just the first one.
                Assert.Equal({"Apricot", "Banana", "Apricot"}, NextSongs(3))
            End Sub)
    End Sub

End Class
