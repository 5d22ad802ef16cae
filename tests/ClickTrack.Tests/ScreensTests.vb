''' <summary>
''' Works the list screens through their menus: ordering, removing and clearing the play list,
''' walking it from the song screen with Next, the About screen's key checks, and the help page each
''' screen opens. Every change on the play list screen is checked twice, once against the list box
''' and once against PlayList.coPlayList read in Index order. The two must stay in step.
''' </summary>
Public Class ScreensTests

    Private Function PlayListNames() As String()
        ' The names are sorted by Index so they compare with the list box order, whatever order
        ' the collection holds them in.
        Return PlayList.coPlayList.Cast(Of PlayList.PlayListItem)().OrderBy(Function(i) i.Index).Select(Function(i) i.ArtistSongName).ToArray()
    End Function

    Private Function ShowPlayList(ByVal List As frmAvailSongs) As frmPlayList
        List.mnuPlayListShow.PerformClick()
        ' The helper returns moPlayList only once it is visible, so callers always get a shown
        ' screen.
        TestUI.WaitFor(Function() List.moPlayList.Visible)
        Return List.moPlayList
    End Function

    <Fact>
    Public Sub PlayListIsOrderedTrimmedAndWalked()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Apple", "Banana", "Cherry")
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                For i As Integer = 0 To 2
                    oList.lstSongs.SelectedIndex = i
                    oList.mnuPlayListAdd.PerformClick()
                Next
                Dim oPlayList As frmPlayList = ShowPlayList(oList)
                Dim aShown As Func(Of String()) = Function() oPlayList.lstSongs.Items.Cast(Of String)().ToArray()
                Assert.Equal({"Apple", "Banana", "Cherry"}, aShown())

                oPlayList.lstSongs.SelectedIndex = 0
                ' Moving the first song down swaps it with the second; picMoveUp then swaps it
                ' back.
                oPlayList.mnuMoveDown.PerformClick()
                Assert.Equal({"Banana", "Apple", "Cherry"}, aShown())
                Assert.Equal(aShown(), PlayListNames())
                TestUI.Tap(oPlayList.picMoveUp)
                Assert.Equal({"Apple", "Banana", "Cherry"}, aShown())
                Assert.Equal(aShown(), PlayListNames())

                ' Detail opens the selected song, and Next moves on through the play list.
                oPlayList.lstSongs.SelectedIndex = 1
                oPlayList.cmdPlay.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                Assert.Equal("Banana", oSong.txtArtistSong.Text)
                ' A song renamed here is still found when Next comes round to it.
                oSong.txtArtistSong.Text = "Blueberry"
                oSong.cmdSave.PerformClick()
                oSong.cmdNext.PerformClick()
                Assert.Equal("Cherry", oSong.txtArtistSong.Text)
                oSong.cmdNext.PerformClick()
                Assert.Equal("Apple", oSong.txtArtistSong.Text)
                oSong.cmdNext.PerformClick()
                Assert.Equal("Blueberry", oSong.txtArtistSong.Text)
                oSong.Close()
                ' Closing the song screen brings the play list screen back.
                TestUI.WaitFor(Function() oPlayList.Visible)

                oPlayList.lstSongs.SelectedIndex = 1
                oPlayList.mnuRemove.PerformClick()
                Assert.Equal({"Apple", "Cherry"}, aShown())
                Assert.Equal(aShown(), PlayListNames())
                ' The Yes answer is given before ClearAll asks its question.
                TestUI.Answer("Yes")
                oPlayList.mnuClearAll.PerformClick()
                Assert.Empty(aShown())
                Assert.Equal(0, PlayList.coPlayList.Count)
                ' With nothing left in the list, the detail menu is disabled.
                Assert.False(oPlayList.mnuSongsShowDetail.Enabled)

                TestUI.BackTo(oList, AddressOf oPlayList.mnuAdd.PerformClick)
                ' Going back to the song list through mnuAdd disposes the play list screen, so the
                ' next ShowPlayList gets a fresh one.
                Assert.True(oPlayList.IsDisposed)
                ' Removing the last song leaves no detail to show either.
                oList.mnuPlayListAdd.PerformClick()
                oPlayList = ShowPlayList(oList)
                oPlayList.mnuRemove.PerformClick()
                Assert.False(oPlayList.mnuSongsShowDetail.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutRefusesEmptyAndWrongKeys()
        TestUI.Run(
            Sub()
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuAbout.PerformClick()
                Dim oAbout As frmAbout = oList.moAbout
                TestUI.WaitFor(Function() oAbout.Visible)
                Assert.Equal("Version 1.1.0", oAbout.lblVersion.Text)
                Assert.False(oAbout.cmdOk.Enabled)

                TestUI.Answer("OK", "OK")
                ' Two messages are expected, so two OK answers are queued. The empty key gives the
                ' first message and the wrong key clicked in gives the second.
                Assert.False(Licence.ValidateLicenceKey(""))
                oAbout.txtLicKey.Text = "ABCD1234"
                oAbout.cmdOk.PerformClick()
                Assert.Equal({"Missing Licence Key: You have not entered a licence key." & vbCrLf & vbCrLf & "Please enter it and try again.",
                              "Incorrect Licence Key: You have not entered a valid licence key."}, Messages)
                ' A refused key leaves the program in Demo and the key box open for another try.
                Assert.Equal(Licence.eLicenceType.Demo, Licence.LicenceType)
                Assert.True(oAbout.txtLicKey.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub EachScreensHelpOpensItsPageInTheBrowser()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Apple")
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuHelp.PerformClick()
                oList.mnuSongEdit.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                TestUI.Tap(oSong.picHelp)
                TestUI.BackTo(oList, AddressOf oSong.Close)
                ShowPlayList(oList).mnuHelp.PerformClick()
                Dim oAbout As New frmAbout
                oAbout.mnuHelp.PerformClick()

                ' Each help page is opened by a logged CreateProcess call whose tail is that
                ' page's path, and the log keeps the calls in order.
                Dim aCalls As String() = TestUI.LogLines("CreateProcess iexplore.exe ")
                Assert.Equal({"Help.htm", "Song Detail Screen.htm", "Play List Screen.htm", "About Screen.htm"},
                             aCalls.Select(Function(l) Path.GetFileName(l.Replace("\", "/"))))
                ' The rest of each logged line after the prefix must name a help file that exists.
                Assert.All(aCalls, Sub(l) Assert.True(File.Exists(l.Substring("CreateProcess iexplore.exe ".Length)), l))
            End Sub)
    End Sub

End Class
