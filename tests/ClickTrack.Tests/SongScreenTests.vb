''' <summary>
''' Drives frmTempo, the song detail screen, from the song list. It covers creating, loading,
''' renaming, deleting and overwriting songs, and the unsaved-changes question. It also covers tempo
''' set by taps, by typing and by the up button, clearing notes, and turning between the two pages.
''' Each test checks what the screen shows and what TestUI.SavedSong reads back from the song file.
''' Some tests also check the song list and the play list.
''' </summary>
Public Class SongScreenTests

    Private Function ListedSongs(ByVal List As frmAvailSongs) As String()
        Return List.lstSongs.Items.Cast(Of String)().ToArray()
    End Function

    <Fact>
    Public Sub NewSongIsSavedWithItsNotesAndListed()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Zebra")
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuSongNew.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                ' Opening a song screen hides the song list.
                Assert.False(oList.Visible)
                oSong.txtArtistSong.Text = "Alpha"
                oSong.txtBPM.Text = "120"
                TestUI.Tap(oSong.Label1)
                ' A tap on a section label changes its name; here the first label becomes Verse.
                Assert.Equal("Verse", oSong.Label1.Text)
                TestUI.Draw(oSong._SectA, New Point(10, 10), New Point(50, 20))
                oSong.cmdSave.PerformClick()

                Dim oSaved As XElement = TestUI.SavedSong("Alpha")
                Assert.Equal("120", CStr(oSaved.Attribute("BPM")))
                Assert.Equal("VVPCCBSO", CStr(oSaved.Attribute("SectionNames")))
                ' Notes are stored as the hex text BitConverter.ToString makes of the section's
                ' bytes, two digits per byte with dashes between.
                Assert.Equal(BitConverter.ToString(oSong._SectA(False)), CStr(oSaved.Attribute("SectionA")))
                Assert.Equal(1, oSong._SectA.Lines.Count)

                TestUI.BackTo(oList, AddressOf oSong.Close)
                ' Back on the list, the new song is listed ahead of Zebra and is selected.
                Assert.Equal({"Alpha", "Zebra"}, ListedSongs(oList))
                Assert.Equal("Alpha", oList.lstSongs.SelectedItem)
            End Sub)
    End Sub

    <Fact>
    Public Sub EditedSongLoadsAndARenameKeepsItsPlayListEntry()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Apple", "Banana")
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.lstSongs.SelectedIndex = 0
                ' Apple joins the play list before its screen opens, so the rename below can be
                ' checked on its play list entry.
                oList.mnuAddToPlayList.PerformClick()
                oList.mnuShowDetails.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                Assert.Equal("Apple", oSong.txtArtistSong.Text)
                Assert.Equal("90", oSong.txtBPM.Text)
                Assert.Equal({"Intro", "Verse", "Pre Chorus", "Chorus", "Chorus", "Bridge", "Instrumental", "Outro"},
                             {oSong.Label1, oSong.Label2, oSong.Label3, oSong.Label4, oSong.Label5, oSong.Label6, oSong.Label7, oSong.Label8}.Select(Function(l) l.Text))
                ' The loaded notes hold the stroke TestUI wrote for the song.
                Assert.Equal(TestUI.Stroke, oSong._SectA.Lines(0))

                oSong.txtArtistSong.Text = "Apricot"
                TestUI.Tap(oSong.Label8)
                oSong.cmdSave.PerformClick()
                ' Saving under a new name leaves no record under the old one.
                Assert.Null(TestUI.SavedSong("Apple"))
                Assert.Equal("IVPCCBSI", CStr(TestUI.SavedSong("Apricot").Attribute("SectionNames")))
                ' The play list entry follows the rename.
                Assert.Equal("Apricot", CType(PlayList.coPlayList(1), PlayList.PlayListItem).ArtistSongName)

                ' Unsaved changes: Cancel keeps the screen open, No leaves them unsaved.
                TestUI.Tap(oSong.Label2)
                TestUI.Answer("Cancel")
                oSong.Close()
                Assert.Equal("Save changes?: Do you wish to save your changes?", Messages(0))
                Assert.True(oSong.Visible)
                TestUI.Answer("No")
                TestUI.BackTo(oList, AddressOf oSong.Close)
                ' No closes the screen without saving, so the Label2 tap is lost and the saved
                ' names stay as they were.
                Assert.Equal("IVPCCBSI", CStr(TestUI.SavedSong("Apricot").Attribute("SectionNames")))
                Assert.Equal({"Apricot", "Banana"}, ListedSongs(oList))
            End Sub)
    End Sub

    <Fact>
    Public Sub SongWithoutANameIsRefused()
        TestUI.Run(
            Sub()
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuSongNew.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                ' The song has notes but no name, so the missing name alone must refuse the save.
                TestUI.Draw(oSong._SectA, New Point(10, 10), New Point(50, 20))
                TestUI.Answer("OK")
                oSong.cmdSave.PerformClick()
                Assert.Equal({"Missing field: Artist/Song must be entered."}, Messages)
                ' A refused save creates no song file, and Save stays enabled for another try.
                Assert.False(File.Exists(TestUI.SongFile))
                Assert.True(oSong.cmdSave.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub DeletedSongLeavesTheFileTheListAndThePlayList()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Apple", "Banana")
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.lstSongs.SelectedIndex = 0
                oList.mnuPlayListAdd.PerformClick()
                ' Yes confirms the question that mnuSongDelete raises.
                TestUI.Answer("Yes")
                oList.mnuSongDelete.PerformClick()
                Assert.Equal({"Banana"}, ListedSongs(oList))
                Assert.Null(TestUI.SavedSong("Apple"))
                Assert.NotNull(TestUI.SavedSong("Banana"))
                ' The deleted song's play list entry goes with it.
                Assert.Equal(0, PlayList.coPlayList.Count)
                Assert.False(AvailableSongs.AvailableSongs.IsItem("Apple"))
                ' The song left is selected, so Edit opens it.
                Assert.Equal("Banana", oList.lstSongs.SelectedItem)
                oList.mnuSongEdit.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                Assert.Equal("Banana", oSong.txtArtistSong.Text)

                ' With the last song deleted, a new song saved twice is the only song in the file.
                TestUI.BackTo(oList, AddressOf oSong.Close)
                TestUI.Answer("Yes")
                oList.mnuSongDelete.PerformClick()
                oList.mnuSongNew.PerformClick()
                oSong = TestUI.SongScreen()
                oSong.txtArtistSong.Text = "Cherry"
                oSong.cmdSave.PerformClick()
                ' The up button changes the tempo, so the second save writes again. The file must
                ' still hold Cherry once, and Banana's record must be gone.
                oSong.nbrBPM.UpButton()
                oSong.cmdSave.PerformClick()
                Assert.Equal({"Cherry"}, XDocument.Load(TestUI.SongFile).Root.Elements().Select(Function(e) CStr(e.Attribute("ArtistSongName"))))
            End Sub)
    End Sub

    <Fact>
    Public Sub NewSongUnderATakenNameOverwritesItOnce()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Apple", "Banana")
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuSongNew.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                oSong.txtArtistSong.Text = "Banana"
                ' Only one Yes is queued, so a second question on the next save would find no
                ' answer.
                TestUI.Answer("Yes")
                oSong.cmdSave.PerformClick()
                Assert.StartsWith("Existing Artist Song Name: A song with the same name already exists.", Messages(0))
                ' Saved again, it is the song it overwrote, and nothing is asked.
                oSong.nbrBPM.UpButton()
                oSong.cmdSave.PerformClick()
                ' The second save wrote this screen's stepped tempo over Banana, and the file
                ' still holds two songs.
                Assert.Equal("101", CStr(TestUI.SavedSong("Banana").Attribute("BPM")))
                Assert.Equal(2, XDocument.Load(TestUI.SongFile).Root.Elements().Count())
            End Sub)
    End Sub

    <Fact>
    Public Sub TapsSetTheTempoFromTheirIntervals()
        TestUI.Run(
            Sub()
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuSongNew.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                ' TapRun taps four times at a fixed interval and returns the tempo shown. txtBPM
                ' must agree with the text of nbrBPM.
                Dim TapRun As Func(Of Integer, Integer) =
                    Function(iInterval)
                        ' Each run waits for Timer1 to be off before its first tap, so no run
                        ' starts while the timer from the one before is still going.
                        TestUI.WaitFor(Function() Not oSong.Timer1.Enabled)
                        For i As Integer = 1 To 4
                            TestUI.Tap(oSong.lblTapTempo)
                            TestUI.Pump(iInterval)
                        Next
                        Assert.Equal(oSong.nbrBPM.Text, oSong.txtBPM.Text)
                        Return CInt(oSong.txtBPM.Text)
                    End Function

                ' Intervals of 700 and 250 ms are about 86 and 240 beats a minute. The test checks
                ' only that the slow run moved off 100 and lies below the fast one.
                Dim iSlow As Integer = TapRun(700)
                Dim iFast As Integer = TapRun(250)
                Assert.NotEqual(100, iSlow)
                Assert.True(iSlow < iFast, iSlow & " should be below " & iFast)
            End Sub)
    End Sub

    <Fact>
    Public Sub TypedTempoIsKeptPlayedAndStepped()
        TestUI.Run(
            Sub()
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuSongNew.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                oSong.txtArtistSong.Text = "Beta Tune"
                oSong.cmdPlay.PerformClick()
                ' Each digit is appended as a separate Text assignment, as typing would, and focus
                ' then leaves the box. Pump(20) gives the screen time to act before the checks.
                For Each sTempo As String In {"120", "75"}
                    oSong.txtBPM.Focus()
                    oSong.txtBPM.Text = ""
                    For Each sDigit As Char In sTempo
                        oSong.txtBPM.Text &= sDigit
                    Next
                    oSong.txtArtistSong.Focus()
                    TestUI.Pump(20)
                    Assert.Equal(sTempo, oSong.txtBPM.Text)
                    ' While the song plays, the typed tempo reaches the shared BeatKeeper.
                    Assert.Equal(CInt(sTempo), PlayList.BeatKeeper.BeatsPerMinute)
                Next
                oSong.cmdSave.PerformClick()
                Assert.Equal("75", CStr(TestUI.SavedSong("Beta Tune").Attribute("BPM")))
                oSong.nbrBPM.UpButton()
                ' The up button steps the tempo by one, and txtBPM follows at once.
                Assert.Equal("76", oSong.txtBPM.Text)
                oSong.cmdSave.PerformClick()
                Assert.Equal("76", CStr(TestUI.SavedSong("Beta Tune").Attribute("BPM")))
            End Sub)
    End Sub

    <Fact>
    Public Sub ClearedSectionIsSavedEmpty()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Apple")
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuSongEdit.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                TestUI.Answer("Yes")
                ' After the Yes answer to its question, picNewA clears section A.
                TestUI.Tap(oSong.picNewA)
                Assert.Equal("Clear Intro: Are you sure that you wish to clear the Intro notes?", Messages(0))
                oSong.cmdSave.PerformClick()

                Dim oSaved As New FreestyleText With {.Size = New Size(214, 34)}
                oSaved.Clear()
                ' DrawSignature does not throw, so the saved notes still carry a valid header, yet
                ' drawn back they hold no lines.
                oSaved.DrawSignature(TestUI.SavedNotes("Apple", "SectionA"), Graphics.FromImage(New Bitmap(1, 1)))
                Assert.Empty(oSaved.Lines)
            End Sub)
    End Sub

    <Fact>
    Public Sub PageSelectorsAndArrowsTurnThePages()
        TestUI.Run(
            Sub()
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuSongNew.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                Dim PageTwoInFront As Func(Of Boolean) =
                    Function() oSong.Controls.GetChildIndex(oSong.pnlPage2Ctls) < oSong.Controls.GetChildIndex(oSong.pnlPage1Ctls)

                Assert.False(PageTwoInFront())
                TestUI.Tap(oSong.lblPageNbr)
                Assert.True(PageTwoInFront())
                ' Left turns back to page one and Down turns forward to page two. Each page's
                ' number label turns to the other page.
                TestUI.Press(oSong, Keys.Left)
                Assert.False(PageTwoInFront())
                TestUI.Press(oSong, Keys.Down)
                Assert.True(PageTwoInFront())
                TestUI.Tap(oSong.lblPageNbr2)
                Assert.False(PageTwoInFront())

                ' In the tempo box the arrows stay in the box.
                oSong.txtBPM.Focus()
                TestUI.Press(oSong, Keys.Down)
                Assert.False(PageTwoInFront())
            End Sub)
    End Sub

End Class
