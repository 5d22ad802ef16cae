' Shows the current play list in an ordered list box and lets the user play, reorder, remove or
' clear songs, keeping the shared PlayList in step. Loading reads PlayList.coPlayList into
' lstSongs by each item's Index. Moving rebuilds PlayList from the list box order, while removing
' and clearing call PlayList directly. The menu items' Enabled flags decide what is allowed, and
' the arrow pictures mirror them with images from imgUpDown. Playing hands off to a frmTempo and
' hides this form; each later activation reloads when AvailableSongs.PlayListUpdated is set and
' re-syncs the selection with PlayList.CurrentPlayListIndex.
Partial Public Class frmPlayList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Held True only while cmdPlay_Click hands over to the tempo form, so OnActivated returns
    ''' early if it runs during that hand-off.
    ''' </summary>
    Private mbShowingDetail As Boolean = False
    ''' <summary>
    ''' Positions in imgUpDown: 0 and 1 are the greyed up and down arrows, 2 and 3 the active ones;
    ''' every arrow image swap in this form goes through these four fields.
    ''' </summary>
    Private miUpDisabled As Integer = 0
    Private miUpEnabled As Integer = 2
    Private miDownDisabled As Integer = 1
    Private miDownEnabled As Integer = 3
    ''' <summary>
    ''' Both the Add menu and OnClosing make this form visible, so it must be set through ParentForm
    ''' before either runs.
    ''' </summary>
    Private moParentForm As System.Windows.Forms.Form

    ''' <summary>
    ''' Native Windows CE process launch from CoreDll.dll, used here only by the help menu.
    ''' </summary>
    Public Declare Function CreateProcess Lib "CoreDll.dll" (ByVal imageName As String, _
        ByVal cmdLine As String, ByVal lpProcessAttributes As IntPtr, _
        ByVal lpThreadAttributes As IntPtr, ByVal boolInheritHandles As Integer, _
        ByVal dwCreationFlags As Integer, ByVal lpEnvironment As IntPtr, _
        ByVal lpszCurrentDir As IntPtr, ByVal si() As Byte, _
        ByVal pi As ProcessInfo) As Integer

    ''' <summary>
    ''' Sequential layout keeps the two handles and two ids in the order the native call fills them.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Class ProcessInfo
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public ProcessId As Integer
        Public ThreadId As Integer
    End Class

    ''' <summary>
    ''' Typed as frmAvailSongs because OnActivated calls ListRefresh on it, while the backing field
    ''' holds a plain Form.
    ''' </summary>
    Public Property ParentForm() As frmAvailSongs
        Get
            Return moParentForm
        End Get
        Set(ByVal Value As frmAvailSongs)
            moParentForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies the list box order back into PlayList by clearing it and re-adding every song from
    ''' top to bottom. CurrentPlayListIndex is saved and restored as a number, so after a move it
    ''' names whatever song now sits at that position rather than following the moved song.
    ''' </summary>
    Private Function mbUpdatePlayList() As Boolean
        Dim iSelPos As Integer
        iSelPos = PlayList.CurrentPlayListIndex
        PlayList.Clear()
        Dim i As Integer
        For i = 0 To lstSongs.Items.Count - 1
            PlayList.AddSong(lstSongs.Items(i).ToString)
        Next
        PlayList.CurrentPlayListIndex = iSelPos
    End Function

    Private Function mbLoadPlayList() As Boolean

        Dim i As Integer = 1
        Dim oPlayItem As PlayList.PlayListItem

        Try
            lstSongs.Items.Clear()

            ' i is the 1-based Index wanted next and advances only when an item carrying it is
            ' found, so songs land in Index order whatever order the collection stores them in.
            ' Example: items stored with Index 2, 1, 3 are added as the second, first, then third
            ' stored item.
            While i <= PlayList.coPlayList.Count
                Dim j As Integer = 1
                For j = 1 To PlayList.coPlayList.Count
                    oPlayItem = PlayList.coPlayList(j)
                    If oPlayItem.Index = i Then
                        lstSongs.Items.Add(oPlayItem.ArtistSongName)
                        i = i + 1
                        Exit For
                    End If
                Next
            End While

            ' Every song-dependent control follows this one flag, so an empty play list leaves
            ' nothing to play, move or remove.
            Dim bHasSongs As Boolean = lstSongs.Items.Count > 0

            mnuRemove.Enabled = bHasSongs
            mnuClearAll.Enabled = bHasSongs

            cmdPlay.Enabled = bHasSongs
            mnuMoveDown.Enabled = bHasSongs
            mnuMoveUp.Enabled = bHasSongs
            mnuOrder.Enabled = bHasSongs

            If bHasSongs Then
                picMoveUp.Image = imgUpDown.Images(miUpEnabled)
                picMoveDown.Image = imgUpDown.Images(miDownEnabled)
            Else
                picMoveUp.Image = imgUpDown.Images(miUpDisabled)
                picMoveDown.Image = imgUpDown.Images(miDownDisabled)
            End If


            mnuSongsShowDetail.Enabled = bHasSongs
            mnuSongsRemove.Enabled = bHasSongs

            If bHasSongs Then
                ' Selecting the first song after the clear raises SelectedIndexChanged, which
                ' narrows the move items to the directions actually possible.
                lstSongs.SelectedIndex = 0
            End If
            lstSongs.Focus()

            mbLoadPlayList = True

        Catch
            MsgBox(Err.Description)
        End Try

    End Function

    Private Sub cmdPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlay.Click
        ' Raised before Show and cleared once this form is hidden.
        mbShowingDetail = True
        Dim fTempo As New frmTempo
        fTempo.SongName = lstSongs.SelectedItem.ToString
        fTempo.StartStyle = frmTempo.eStartStyle.ShowPlayList
        fTempo.ParentForm = Me
        fTempo.Show()

        Visible = False
        mbShowingDetail = False
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        ' Close also runs OnClosing, which sets the parent visible as well.
        moParentForm.Visible = True
        Me.Close()
    End Sub

    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        Dim iSelPosition As Integer = lstSongs.SelectedIndex

        If iSelPosition < 0 Or iSelPosition > lstSongs.Items.Count - 1 Then
            Exit Sub
        End If

        ' PlayList takes a 1-based position along with the name, hence the +1. This must run
        ' before RemoveAt, because SelectedItem is read from the list box.
        PlayList.RemoveSong(lstSongs.SelectedItem.ToString, iSelPosition + 1)
        lstSongs.Items.RemoveAt(iSelPosition)
        ' The first true case wins. The selection stays at the removed position while a song still
        ' sits there, otherwise it steps back one. Example: removing index 1 of 3 leaves 2 items
        ' and keeps index 1.
        Select Case True
            Case lstSongs.Items.Count = 0
                mnuMoveDown.Enabled = False
                mnuMoveUp.Enabled = False
                picMoveUp.Image = imgUpDown.Images(miUpDisabled)
                picMoveDown.Image = imgUpDown.Images(miDownDisabled)
                cmdPlay.Enabled = False
                mnuRemove.Enabled = False
                mnuClearAll.Enabled = False
                mnuSongsShowDetail.Enabled = False
                Exit Sub
            Case lstSongs.Items.Count = 1
                mnuMoveDown.Enabled = False
                mnuMoveUp.Enabled = False
                picMoveUp.Image = imgUpDown.Images(miUpDisabled)
                picMoveDown.Image = imgUpDown.Images(miDownDisabled)
                cmdPlay.Enabled = True
                lstSongs.SelectedIndex = 0
            Case iSelPosition <= (lstSongs.Items.Count - 1)
                lstSongs.SelectedIndex = iSelPosition
                cmdPlay.Enabled = True
            Case Else
                lstSongs.SelectedIndex = iSelPosition - 1
                cmdPlay.Enabled = True
        End Select

        ' The Order menu stays usable only while some move direction is enabled; with one song
        ' left both are off, so it is disabled.
        mnuOrder.Enabled = (mnuMoveUp.Enabled Or mnuMoveDown.Enabled)
        lstSongs.Refresh()

    End Sub

    Private Sub mnuMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveUp.Click
        Dim iSelPosition As Integer = lstSongs.SelectedIndex

        If iSelPosition = 0 Then Exit Sub
        ' An empty list reports SelectedIndex -1, which the first check lets through.
        If lstSongs.Items.Count = 0 Then GoTo Proc_Exit

        ' Example: with A, B, C and C selected at 2, inserting C at 1 gives A, C, B, C, and
        ' removing index 3 leaves A, C, B with the selection on 1.
        lstSongs.Items.Insert(iSelPosition - 1, lstSongs.SelectedItem)
        lstSongs.Items.RemoveAt(iSelPosition + 1)
        lstSongs.SelectedIndex = iSelPosition - 1
        ' Called directly to refresh the arrows and move items for the new position;
        ' mbUpdatePlayList then copies the new order into PlayList.
        lstSongs_SelectedIndexChanged(sender, e)

        lstSongs.Refresh()
        mbUpdatePlayList()
Proc_Exit:
    End Sub

    Private Sub mnuMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveDown.Click
        Dim iSelPosition As Integer = lstSongs.SelectedIndex

        ' The last song cannot move down; an empty list also exits here, because -1 equals Count -
        ' 1.
        If iSelPosition = lstSongs.Items.Count - 1 Then Exit Sub
        If lstSongs.Items.Count = 0 Then GoTo Proc_Exit

        ' Example: with A, B, C and A selected at 0, inserting A at 2 gives A, B, A, C, and
        ' removing index 0 leaves B, A, C with the selection on 1.
        lstSongs.Items.Insert(iSelPosition + 2, lstSongs.SelectedItem)
        lstSongs.Items.RemoveAt(iSelPosition)
        lstSongs.SelectedIndex = iSelPosition + 1
        lstSongs_SelectedIndexChanged(sender, e)

        lstSongs.Refresh()
        mbUpdatePlayList()
Proc_Exit:
    End Sub

    Private Sub mnuSongsRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSongsRemove.Click
        mnuRemove_Click(sender, e)
    End Sub

    Private Sub lstSongs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSongs.SelectedIndexChanged
        ' Up needs a song above the selection and down needs one below, so a single song disables
        ' both.
        mnuMoveUp.Enabled = (lstSongs.SelectedIndex > 0 AndAlso (lstSongs.Items.Count > 1))
        mnuMoveDown.Enabled = (lstSongs.SelectedIndex < (lstSongs.Items.Count - 1) AndAlso (lstSongs.Items.Count > 1))
        If mnuMoveUp.Enabled Then
            picMoveUp.Image = imgUpDown.Images(miUpEnabled)
        Else
            picMoveUp.Image = imgUpDown.Images(miUpDisabled)
        End If
        If mnuMoveDown.Enabled Then
            picMoveDown.Image = imgUpDown.Images(miDownEnabled)
        Else
            picMoveDown.Image = imgUpDown.Images(miDownDisabled)
        End If
    End Sub

    Private Sub mnuClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearAll.Click
        ' Only a No answer keeps the list.
        If MsgBox("Are you sure you wish to clear the playlist?", MsgBoxStyle.YesNo + _
               MsgBoxStyle.Question, "Clear Play List?") = MsgBoxResult.No Then _
            Exit Sub
        ' Both the list box and the shared PlayList are emptied, then every control that needs a
        ' song is disabled, matching what mbLoadPlayList sets for an empty list.
        lstSongs.Items.Clear()
        PlayList.Clear()
        mnuMoveDown.Enabled = False
        mnuMoveUp.Enabled = False
        mnuOrder.Enabled = False
        picMoveUp.Image = imgUpDown.Images(miUpDisabled)
        picMoveDown.Image = imgUpDown.Images(miDownDisabled)
        cmdPlay.Enabled = False
        mnuRemove.Enabled = False
        mnuClearAll.Enabled = False
        cmdPlay.Enabled = False
        mnuSongsShowDetail.Enabled = False

    End Sub

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        If mbShowingDetail Then Exit Sub
        ' When the flag is set, playback stops, the parent's list and this list are reloaded, and
        ' the flag is cleared so each change reloads once.
        If AvailableSongs.PlayListUpdated Then
            PlayList.StopSong()
            ParentForm.ListRefresh()
            mbLoadPlayList()
            AvailableSongs.PlayListUpdated = False
        End If

        Try
            If lstSongs.Items.Count > 0 Then
                Dim iSelPosition As Integer = lstSongs.SelectedIndex
                ' CurrentPlayListIndex is 1-based while SelectedIndex is 0-based, so the current
                ' song sits at CurrentPlayListIndex - 1. Example: index 3 with five songs selects
                ' row 2, while index 0 or 7 with five songs falls back to row 0.
                If iSelPosition = 0 And (PlayList.CurrentPlayListIndex - 1 = 0) Then
                    lstSongs.SelectedIndex = 0
                ElseIf iSelPosition <> PlayList.CurrentPlayListIndex - 1 Then
                    If lstSongs.Items.Count >= PlayList.CurrentPlayListIndex AndAlso PlayList.CurrentPlayListIndex > 0 Then
                        lstSongs.SelectedIndex = PlayList.CurrentPlayListIndex - 1
                    Else
                        lstSongs.SelectedIndex = 0
                    End If
                End If
                lstSongs.Focus()
            Else
                picMoveUp.Image = imgUpDown.Images(miUpDisabled)
                picMoveDown.Image = imgUpDown.Images(miDownDisabled)
            End If

        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Every close shows the parent again, including the one from the Add menu.
        ParentForm.Visible = True
    End Sub

    Private Sub frmPlayList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fills the list and sets the control states from PlayList when the form loads.
        mbLoadPlayList()
    End Sub

    Private Sub picMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMoveDown.Click
        ' Picture boxes have no disabled state of their own, so the matching menu item's Enabled
        ' flag decides whether the click counts.
        If mnuMoveDown.Enabled = False Then Exit Sub
        mnuMoveDown_Click(sender, e)
    End Sub

    Private Sub picMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMoveUp.Click
        ' Same guard as the down arrow, checked against the Move Up menu item.
        If mnuMoveUp.Enabled = False Then Exit Sub
        mnuMoveUp_Click(sender, e)
    End Sub

    Private Sub mnuSongsShowDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSongsShowDetail.Click
        ' Showing detail is the same action as Play.
        cmdPlay_Click(sender, e)
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        Dim process As ProcessInfo = New ProcessInfo()
        ' New Byte(128) creates 129 zeroed bytes, passed as the startup-information buffer.
        Dim si() As Byte = New [Byte](128) {}
        ' Starts the browser on the play list help page under AvailableSongs.AppPath.
        CreateProcess _
           ("iexplore.exe", AvailableSongs.AppPath + "/Play List Screen.htm", IntPtr.Zero, IntPtr.Zero, _
             0, 0, IntPtr.Zero, IntPtr.Zero, si, process)
    End Sub

End Class
