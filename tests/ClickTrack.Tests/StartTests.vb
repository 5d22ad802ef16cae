''' <summary>
''' Checks how the program starts on a fresh device: a demo counted per run that warns from the
''' fifth start and refuses the eleventh, and a song list read from the song file.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartIsACountedDemoRunAndTheEleventhIsRefused()
        TestUI.Run(
            Sub()
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                ' With no registry left by an earlier run, the first start is a demo.
                Assert.Equal(Licence.eLicenceType.Demo, Licence.LicenceType)
                Assert.True(oList.mnuSongNew.Enabled)
                Assert.False(oList.mnuSongEdit.Enabled)
                Assert.True(oList.picAddSongOverlay.Visible)
                oList.Dispose()

                ' Starts 2 to 10; from the 5th each one says how many are left.
                TestUI.Answer("OK", "OK", "OK", "OK", "OK", "OK")
                For i As Integer = 2 To 10
                    TestUI.StartProgram().Dispose()
                Next
                ' Only boxes answered from the queue enter Messages, so index 0 is the fifth start
                ' and index 5 the tenth.
                Assert.Contains("Purchase Information: You can run this demo 5 more times.", Messages(0))
                Assert.Contains("Demo Expired: This is the last time", Messages(5))

                ' The 11th: refused, About is shown and the program closes.
                TestUI.Answer("OK", "OK")
                ' Shown directly, since StartProgram waits for the form to become active and would
                ' time out on one that closes.
                Dim oLast As New frmAvailSongs
                oLast.Show()
                TestUI.WaitFor(Function() oLast.IsDisposed)
                Assert.Equal(Licence.eLicenceType.Expired, Licence.LicenceType)
                Assert.StartsWith("Demo Expired: You have exceeded", Messages(6))
            End Sub)
    End Sub

    <Fact>
    Public Sub SongListShowsTheSongFileSortedByName()
        TestUI.Run(
            Sub()
                TestUI.WriteSongs("Zebra", "Apple", "Mango")
                Dim oList As frmAvailSongs = TestUI.StartProgram()
                ' WriteSongs keeps the given order, so the sorting comes from the list.
                Assert.Equal({"Apple", "Mango", "Zebra"}, oList.lstSongs.Items.Cast(Of String)())
                Assert.Equal(0, oList.lstSongs.SelectedIndex)
                Assert.True(oList.mnuSongEdit.Enabled)
                Assert.False(oList.picAddSongOverlay.Visible)
            End Sub)
    End Sub

End Class
