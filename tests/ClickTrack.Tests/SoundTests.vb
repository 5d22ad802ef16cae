''' <summary>
''' Plays the metronome and .wav click tracks through the shared PlayList and reads the calls TestUI
''' logs for PlaySound and the waveOut functions. It covers beat numbering and restarts, a track
''' that ends or loops, missing and non-WAVE files, and the Play and Loop controls of the song
''' screen. Tracks come from WriteWave, so their playing time follows from their byte count.
''' </summary>
Public Class SoundTests

    ''' <summary>A silent 8 kHz, 8-bit mono WAV file of the given number of data bytes.</summary>
    Private Function WriteWave(ByVal DataBytes As Integer) As String
        Dim sFile As String = Path.Combine(TestUI.DeviceFolder, "track.wav")
        Using oWriter As New BinaryWriter(File.Create(sFile))
            ' The RIFF size 36 + DataBytes counts WAVE (4), the fmt chunk header (8) and its body
            ' (16) and the data chunk header (8), followed by the samples.
            oWriter.Write("RIFF".ToCharArray()) : oWriter.Write(36 + DataBytes) : oWriter.Write("WAVEfmt ".ToCharArray())
            ' The fmt body gives PCM format 1, one channel, 8000 samples and 8000 bytes a second,
            ' 1-byte blocks and 8 bits. Each data byte therefore lasts 1/8000 s, and 2400 bytes
            ' play for 300 ms.
            oWriter.Write(16) : oWriter.Write(CShort(1)) : oWriter.Write(CShort(1)) : oWriter.Write(8000) : oWriter.Write(8000)
            oWriter.Write(CShort(1)) : oWriter.Write(CShort(8)) : oWriter.Write("data".ToCharArray()) : oWriter.Write(DataBytes)
            ' 128 is the midpoint of 8-bit unsigned samples, so the track is silent.
            oWriter.Write(Enumerable.Repeat(CByte(128), DataBytes).ToArray())
        End Using
        Return sFile
    End Function

    <Fact>
    Public Sub MetronomeClicksEachBeatAndRestartsAtANewTempo()
        TestUI.Run(
            Sub()
                Dim aBeats As New List(Of Integer)
                Dim oBeat As clsBeatKeeper.UpdateBeatNumberEventHandler = Sub(iBeat) aBeats.Add(iBeat)
                ' The handler is removed in Finally so it does not stay on the shared BeatKeeper
                ' after this test.
                AddHandler PlayList.BeatKeeper.UpdateBeatNumber, oBeat
                Try
                    PlayList.PlaySong(600)
                    TestUI.WaitFor(Function() aBeats.Count >= 6)
                    ' Beats count from 1 to 4 and start over, and at 600 a minute they are 100 ms
                    ' apart.
                    Assert.Equal({1, 2, 3, 4, 1, 2}, aBeats.Take(6))
                    Assert.True(TestUI.LogLines("PlaySound").All(Function(l) l = "PlaySound 5 244"))
                    ' There is one PlaySound call for each beat reported.
                    Assert.Equal(aBeats.Count, TestUI.LogLines("PlaySound").Length)

                    ' The same tempo carries on; another one starts again from the first beat.
                    aBeats.Clear()
                    PlayList.PlaySong(600)
                    TestUI.WaitFor(Function() aBeats.Count >= 1)
                    Assert.NotEqual(1, aBeats(0))
                    PlayList.PlaySong(300)
                    aBeats.Clear()
                    TestUI.WaitFor(Function() aBeats.Count >= 1)
                    Assert.Equal(1, aBeats(0))
                    Assert.Equal(300, PlayList.BeatKeeper.BeatsPerMinute)

                    PlayList.StopSong()
                    Dim iBeats As Integer = aBeats.Count
                    ' At 300 a minute a beat comes every 200 ms, so 300 ms would hold at least
                    ' one. An unchanged count shows the clicks stopped.
                    TestUI.Pump(300)
                    Assert.Equal(iBeats, aBeats.Count)
                    Assert.False(PlayList.PlayInProgress)
                Finally
                    RemoveHandler PlayList.BeatKeeper.UpdateBeatNumber, oBeat
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ClickTrackPlaysForItsLengthThenEndsOrLoops()
        TestUI.Run(
            Sub()
                Dim sFile As String = WriteWave(2400)
                PlayList.BeatKeeper.BeatsPerMinute = 600
                Dim dStart As Date = Date.Now
                PlayList.PlaySongFile(sFile, False)
                TestUI.WaitFor(Function() Not PlayList.PlayInProgress)
                ' 2400 bytes at 8000 bytes a second last 300 ms, so the play cannot end sooner.
                Assert.True((Date.Now - dStart).TotalMilliseconds >= 300)
                Assert.Equal({"waveOutOpen 8000"}, TestUI.LogLines("waveOutOpen"))
                Assert.Equal({"waveOutWrite 2400"}, TestUI.LogLines("waveOutWrite"))

                PlayList.PlaySongFile(sFile, True)
                ' Looping writes the same buffer again on each pass, so four writes mean at least
                ' three repeats.
                TestUI.WaitFor(Function() TestUI.LogLines("waveOutWrite").Length >= 4)
                Assert.True(PlayList.PlayInProgress)
                ' Only the first pass opens the device, so two PlaySongFile calls give two opens
                ' however many writes the loop made.
                Assert.Equal(2, TestUI.LogLines("waveOutOpen").Length)
                PlayList.StopSong()

                ' A tempo asked for while a track plays ends with it, and is then no repeat of the
                ' same tempo asked for after the next track.
                Dim iWrites As Integer = TestUI.LogLines("waveOutWrite").Length
                PlayList.PlaySongFile(sFile, False)
                TestUI.WaitFor(Function() TestUI.LogLines("waveOutWrite").Length > iWrites)
                PlayList.PlaySong(600)
                TestUI.WaitFor(Function() Not PlayList.PlayInProgress)
                PlayList.PlaySongFile(sFile, False)
                PlayList.PlaySong(600)
                Assert.Equal("", PlayList.BeatKeeper.SongFileName)
                PlayList.StopSong()
            End Sub)
    End Sub

    <Fact>
    Public Sub MissingOrForeignTrackIsReportedAndEndsThePlay()
        TestUI.Run(
            Sub()
                Dim sText As String = Path.Combine(TestUI.DeviceFolder, "notes.wav")
                File.WriteAllText(sText, "not a wave file")
                PlayList.BeatKeeper.BeatsPerMinute = 600
                ' The two error messages each need an OK answer.
                TestUI.Answer("OK", "OK")

                PlayList.PlaySongFile(Path.Combine(TestUI.DeviceFolder, "gone.wav"), False)
                TestUI.WaitFor(Function() Messages.Count = 1 AndAlso Not PlayList.PlayInProgress)
                Assert.Matches("An error occurred: The file '.*gone.wav' does not exist.", Messages(0))

                PlayList.PlaySongFile(sText, False)
                TestUI.WaitFor(Function() Messages.Count = 2 AndAlso Not PlayList.PlayInProgress)
                ' This text does not begin with RIFF, which the wave reader checks before the
                ' device is opened, and no write may be logged for it.
                Assert.Matches("An error occurred: The file '.*notes.wav' cannot be played.", Messages(1))
                Assert.Empty(TestUI.LogLines("waveOutWrite"))
            End Sub)
    End Sub

    <Fact>
    Public Sub SongScreenPlaysItsClickTrackAndResetsPlayAtTheEnd()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Apple")
                ' The song record's empty SongFileName is pointed at a 300 ms track, and picAttach
                ' then reads 1.
                File.WriteAllText(TestUI.SongFile, File.ReadAllText(TestUI.SongFile).Replace("SongFileName=""""", "SongFileName=""" & WriteWave(2400) & """"))
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                oList.mnuSongEdit.PerformClick()
                Dim oSong As frmTempo = TestUI.SongScreen()
                Assert.Equal("1", oSong.picAttach.Text)
                PlayList.BeatKeeper.BeatsPerMinute = 600

                oSong.cmdPlay.PerformClick()
                Assert.Equal("Playing Click Track", oSong.lblTapTempo.Text)
                ' Without Loop, the button goes back to Play by itself once the track ends, after
                ' a single write.
                TestUI.WaitFor(Function() oSong.cmdPlay.Text = "Play")
                Assert.False(PlayList.PlayInProgress)
                Assert.Equal(1, TestUI.LogLines("waveOutWrite").Length)

                ' Looped, it plays until stopped.
                TestUI.Tap(oSong.picLoop)
                oSong.cmdPlay.PerformClick()
                TestUI.WaitFor(Function() TestUI.LogLines("waveOutWrite").Length >= 3)
                ' A second press of Play stops the looping track.
                oSong.cmdPlay.PerformClick()
                Assert.False(PlayList.PlayInProgress)
                ' No metronome click sounds while a track plays.
                Assert.Empty(TestUI.LogLines("PlaySound"))
            End Sub)
    End Sub

End Class
