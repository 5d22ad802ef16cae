''' <summary>
''' Main form that lists the available songs and opens the other screens from its menus. Main shows
''' it and runs a message loop with no main form, which lasts until the Closed handler calls
''' Application.Exit. Load checks the licence and fills the list. The New, Edit, Play List and About
''' menus reuse or create a child form, set its ParentForm to Me and hide this form. When this form
''' is activated again, ListRefresh reloads the list only if AvailableSongs.SongListUpdated is set.
''' It uses meAction, the last action taken, to decide whether to show the wait cursor.
''' </summary>
Public Class frmAvailSongs

    Private mePrevLicType As Licence.eLicenceType
    ''' <summary>
    ''' The New and Edit handlers set this before hiding the form, and Delete sets it before
    ''' refreshing. ListRefresh reads it and resets it to NA.
    ''' </summary>
    Private meAction As eAction
    ''' <summary>
    ''' The Tempo, About and Play List child forms are kept and reused on later opens. A new one is
    ''' built in the Catch block if reusing the old one throws.
    ''' </summary>
    Public moTempo As frmTempo
    Public moAbout As frmAbout
    Public moPlayList As frmPlayList

    Private Enum eAction
        NA = 0
        NewSong = 1
        EditSong = 2
        DeleteSong = 3
    End Enum

    ' The ProcessInfo structure holds the handles to the newly started
    ' process and its primary thread that are returned in the
    ' PROCESS_INFORMATION structure.
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Class ProcessInfo
        ''' <summary>
        ''' Keep the field order and types as they are, because the sequential layout maps these
        ''' fields one by one onto the native process information the call fills in.
        ''' </summary>
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public ProcessId As Integer
        Public ThreadId As Integer
    End Class

    ' The CreateProcess function is used to start the new process.
    Public Declare Function CreateProcess Lib "CoreDll.dll" (ByVal imageName As String, ByVal cmdLine As String, ByVal lpProcessAttributes As IntPtr, ByVal lpThreadAttributes As IntPtr, ByVal boolInheritHandles As Integer, ByVal dwCreationFlags As Integer, ByVal lpEnvironment As IntPtr, ByVal lpszCurrentDir As IntPtr, ByVal si() As Byte, ByVal pi As ProcessInfo) As Integer

    ' The WaitForSingleObject function waits for the newly started
    ' process to end.
    Public Declare Function WaitForSingleObject Lib "CoreDll.dll" (ByVal Handle As IntPtr, ByVal Wait As Integer) As Integer

    ' The GetLastError is called to check for an error with the call of
    ' the CreateProcess and WaitForSingleObject function.
    Public Declare Function GetLastError Lib "CoreDll.dll" Alias "GetLastError" () As Integer

    ' The CloseHandle function closes the handle to the newly started
    ' process.
    Public Declare Function CloseHandle Lib "CoreDll.dll" Alias "CloseHandle" (ByVal Handle As IntPtr) As Integer

    Public Shared Sub Main()
        ' Run without a main form. With one, Mono sends each quit request to the main form's window:
        ' the message box the About form shows while closing takes the first, and the window is gone
        ' before Application.Exit sends the second.
        Dim oForm As New frmAvailSongs
        oForm.Show()
        ' Hiding this form while a child form is shown does not end this loop; only
        ' Application.Exit does.
        Application.Run()
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmAvailSongs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Utils.ShowWaitCursor(True)
        Licence.CheckLicence()
        mePrevLicType = Licence.LicenceType

        mLoadAvailSongs()
        Utils.ShowWaitCursor(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the list from AvailableSongs and selects the last saved song. For example, with
    ''' three songs where the second was last saved, iStartSong is 1. If no song matches, index 0 is
    ''' selected. If names repeat, the last match wins. If the list is empty, nothing is selected.
    ''' ListRefresh passes False because it sets the button states itself afterwards.
    ''' </summary>
    Private Sub mLoadAvailSongs(Optional ByVal UpdateButtonStates As Boolean = True)
        Dim oSong As Songs.Song
        Dim lPrevSongListFound As Boolean = False
        Dim iStartSong As Integer = 0

        lstSongs.Items.Clear()

        AvailableSongs.LoadAvailableSongs()
        For Each oSong In AvailableSongs.AvailableSongs.Items
            ' show just the name in the song list
            lstSongs.Items.Add(oSong.ArtistSongName)
            ' If the song is the last song saved, then select it in the list
            If oSong.ArtistSongName = AvailableSongs.LastSongSaved Then
                iStartSong = lstSongs.Items.Count - 1
            End If
            ' This is set once at least one song has been added, so it only guards against
            ' selecting in an empty list.
            lPrevSongListFound = True
        Next

        ' If a previous song list was loaded, select the first song
        If lPrevSongListFound Then
            lstSongs.SelectedIndex = iStartSong
        End If

        If UpdateButtonStates Then
            mSetButtonStates()
        End If
    End Sub

    ''' <summary>
    ''' New needs a licence that has not expired. Edit, Delete and the play list items also need at
    ''' least one song. For example, a valid licence with an empty list enables New only and shows
    ''' the overlay.
    ''' </summary>
    Private Sub mSetButtonStates()
        Dim lFullFuncAvail As Boolean

        lFullFuncAvail = Not Licence.LicenceType = Licence.eLicenceType.Expired
        Me.mnuSongNew.Enabled = lFullFuncAvail
        lFullFuncAvail = lstSongs.Items.Count > 0 And lFullFuncAvail
        Me.mnuSongEdit.Enabled = lFullFuncAvail
        Me.mnuSongDelete.Enabled = lFullFuncAvail

        Me.mnuPlayListAdd.Enabled = lFullFuncAvail
        Me.mnuPlayListShow.Enabled = lFullFuncAvail
        Me.mnuPlayList.Enabled = lFullFuncAvail
        Me.picAddSongOverlay.Visible = Not lFullFuncAvail
    End Sub

    ''' <summary>
    ''' This also runs when a child form makes this form visible again. If the licence has expired,
    ''' closing the form reaches the Closed handler, which exits the application.
    ''' </summary>
    Private Sub frmAvailSongs_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Licence.LicenceType = Licence.eLicenceType.Expired Then
            Me.Close()
        Else
            PlayList.StopSong()
            ListRefresh()
            lstSongs.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Friend, so other forms in the project can call it. It reloads only when the song list has
    ''' been flagged as updated, and then keeps the current selection if it is still in range. After
    ''' a delete has removed the selected item, SelectedIndex is -1, so the first song is selected.
    ''' </summary>
    Friend Sub ListRefresh()
        Dim bShowWaitCursor As Boolean = False

        ' show the wait cursor, if necessary
        Select Case meAction
            Case eAction.NewSong, eAction.EditSong
                bShowWaitCursor = True
        End Select

        If AvailableSongs.SongListUpdated Then
            If bShowWaitCursor Then Utils.ShowWaitCursor(True)
            mLoadAvailSongs(False)
            If bShowWaitCursor Then Utils.ShowWaitCursor(False)
        End If

        Dim lPrevIndex As Integer = lstSongs.SelectedIndex

        If lstSongs.Items.Count > 0 Then
            If lPrevIndex >= 0 AndAlso lPrevIndex <= lstSongs.Items.Count - 1 Then
                lstSongs.SelectedIndex = lPrevIndex
            Else
                lstSongs.SelectedIndex = 0
            End If

        End If
        ' If we are loading the demo song list for an expired copy we need to enable
        ' some menu options we have disabled such as add song
        mSetButtonStates()

        ' Reset so that later activations with no new or edited song do not show the wait cursor.
        meAction = eAction.NA
    End Sub

    ''' <summary>
    ''' Whether the form is reused or rebuilt, ParentForm is set and this form is hidden only after
    ''' the Tempo form is visible.
    ''' </summary>
    Private Sub mnuSongNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSongNew.Click
        Try
            If moTempo Is Nothing Then
                moTempo = New frmTempo
            End If
            moTempo.StartStyle = frmTempo.eStartStyle.NewSong
            moTempo.Visible = True
            meAction = eAction.NewSong
        Catch
            moTempo = Nothing
            moTempo = New frmTempo
            moTempo.StartStyle = frmTempo.eStartStyle.NewSong
            moTempo.Visible = True
            meAction = eAction.NewSong
        End Try
        moTempo.ParentForm = Me
        Me.Visible = False
    End Sub

    Private Sub mnuSongEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSongEdit.Click
        Try
            If moTempo Is Nothing Then
                moTempo = New frmTempo
            End If
            moTempo.StartStyle = frmTempo.eStartStyle.EditSong
            ' This needs a selected song. The menu is enabled only when the list has items, and
            ' loading or refreshing always selects one.
            moTempo.SongName = lstSongs.SelectedItem.ToString
            moTempo.Visible = True
            meAction = eAction.EditSong
        Catch
            moTempo = Nothing
            moTempo = New frmTempo
            moTempo.StartStyle = frmTempo.eStartStyle.EditSong
            moTempo.SongName = lstSongs.SelectedItem.ToString
            moTempo.Visible = True
            meAction = eAction.EditSong
        End Try
        moTempo.ParentForm = Me
        Me.Visible = False
    End Sub

    Private Sub mnuSongDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSongDelete.Click
        ' Only a Yes answer goes on to delete.
        If MsgBox("Are you sure you wish to delete this song?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete Song") = MsgBoxResult.No Then Exit Sub

        ' The item is removed from the list only if AvailableSongs reports that the delete
        ' succeeded. ListRefresh then picks a new selection and updates the buttons.
        If AvailableSongs.DeleteSong(lstSongs.SelectedItem.ToString) Then
            lstSongs.Items.RemoveAt(lstSongs.SelectedIndex)
            meAction = eAction.DeleteSong
            ListRefresh()
        End If

    End Sub

    Private Sub mnuPlayListAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPlayListAdd.Click
        PlayList.AddSong(lstSongs.SelectedItem.ToString)
    End Sub

    Private Sub mnuPlayListShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPlayListShow.Click
        Try
            If moPlayList Is Nothing Then
                moPlayList = New frmPlayList
            End If
            ' On the reuse path both flags are cleared before the play list is shown.
            AvailableSongs.PlayListUpdated = False
            AvailableSongs.SongListUpdated = False
            moPlayList.Visible = True
        Catch
            moPlayList = Nothing
            moPlayList = New frmPlayList
            moPlayList.Visible = True
        End Try
        moPlayList.ParentForm = Me
        Me.Visible = False
    End Sub

    Private Sub mnuClickCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If moTempo Is Nothing Then
            moTempo = New frmTempo
        End If
        moTempo.StartStyle = frmTempo.eStartStyle.Custom
        moTempo.ParentForm = Me
        moTempo.Visible = True
        Me.Visible = False

    End Sub

    ''' <summary>
    ''' Context-menu alias that runs the same code as the Play List Add menu.
    ''' </summary>
    Private Sub mnuAddToPlayList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddToPlayList.Click
        mnuPlayListAdd_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Context-menu alias that opens the selected song for editing.
    ''' </summary>
    Private Sub mnuShowDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowDetails.Click
        mnuSongEdit_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Stops playback and ends the message loop started by Application.Run in Main.
    ''' </summary>
    Private Sub frmAvailSongs_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        PlayList.StopSong()
        Application.Exit()
    End Sub

    Private Sub mnuStopSong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PlayList.StopSong()
    End Sub

    Private Sub mnuNextSong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PlayList.PlayPlayList(True)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Try
            If moAbout Is Nothing Then
                moAbout = New frmAbout
            End If
            moAbout.Visible = True
        Catch
            moAbout = Nothing
            moAbout = New frmAbout
            moAbout.Visible = True
        End Try
        moAbout.ParentForm = Me
        moAbout.Visible = True
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Starts iexplore.exe through the CoreDll CreateProcess, passing the path of the help page
    ''' under the application folder as the command line. It returns without waiting for the browser
    ''' to finish.
    ''' </summary>
    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        Dim pi As New ProcessInfo
        Dim si(128) As Byte
        Dim sHelpFile As String
        Dim sProgram As String = "iexplore.exe"

        sHelpFile = AvailableSongs.AppPath & "/Help.htm"

        CreateProcess(sProgram, sHelpFile, IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, si, pi)

    End Sub

    ''' <summary>
    ''' Arrow keys move focus to the song list so that they move through the songs. The base handler
    ''' then still runs for every key.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Down, Keys.Up, Keys.Left, Keys.Right
                lstSongs.Focus()
        End Select
        MyBase.OnKeyDown(e)
    End Sub

End Class
