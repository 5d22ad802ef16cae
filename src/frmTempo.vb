''' <summary>
''' Drives a song-detail screen with eight freehand note sections (A to H) split over two swappable
''' pages, a tempo box, a tap-to-set-tempo pad, a metronome with four beat lights, and an optional
''' WAV click track. Loading is deferred: the first activation only starts Timer1, and the timer
''' re-enters OnActivated once the section controls report they are ready, which then fills the
''' screen according to StartStyle. Timer1 is later reused to time the gaps between tempo taps.
''' Every edit path sets mbDataChanged and calls mSetNextButton, and mbSave and mbSaveChanges write
''' the controls back into moSong through AvailableSongs. Playback state is read from cmdPlay's
''' caption, which says "Stop" while anything is playing.
''' </summary>
Public Class frmTempo
    ''' <summary>
    ''' Click-track state: 1 means attached but not looping, 2 means attached and looping, and 3
    ''' means no attachment. The loop picture shown is imgLoop.Images(miLoopId - 1).
    ''' </summary>
    Private miLoopId As Integer = 3
    ''' <summary>
    ''' When False, nbrBPM_ValueChanged leaves txtBPM alone. This stops the two BPM boxes from
    ''' writing to each other in a loop.
    ''' </summary>
    Private mbUpdateTxtBPM As Boolean = True
    Private mdLastClick As Date = "01/01/1900"
    Private Const mcMaxTapsUsedInTempo As Integer = 15
    ''' <summary>
    ''' VB arrays are declared by upper bound, so this holds 16 tap gaps (indexes 0 to 15), with the
    ''' newest gap at index 0.
    ''' </summary>
    Private maTapLength(mcMaxTapsUsedInTempo) As Integer
    ''' <summary>
    ''' Number of gaps that are averaged into the tapped tempo. It is capped at 16 to match the
    ''' slots in maTapLength.
    ''' </summary>
    Private miCount As Integer = 0
    Private miNbrTaps As Integer = 0
    Private meStartStyle As eStartStyle = eStartStyle.NewSong
    Private msSongName As String = ""
    Private mbDataChanged As Boolean = False
    Private moSong As Songs.Song = Nothing
    Private mcNullDate As Date = "01/01/1900"
    ''' <summary>
    ''' True until OnActivated has finished loading the screen, and set True again whenever
    ''' StartStyle is assigned. While it is True, taps are ignored and OnActivated runs its load
    ''' logic.
    ''' </summary>
    Private mbFormLoading As Boolean = True
    ''' <summary>
    ''' Stays False until Timer1 has seen the section controls initialise, so the first OnActivated
    ''' only starts the timer and loads nothing.
    ''' </summary>
    Private mbLoadSong As Boolean = False
    Private msOrigArtistSongName As String = ""
    Private msOrigBPM As String = ""
    ''' <summary>
    ''' Tells Timer1_Tick which job it is doing: False while it waits for the form to finish
    ''' loading, and True once it is counting tap gaps.
    ''' </summary>
    Private mbFormInit As Boolean = False
    Private nbrTickLoad As Integer = 0
    ''' <summary>
    ''' Counts Timer1 ticks since the last tap. The count is read as the length of the gap when the
    ''' next tap arrives.
    ''' </summary>
    Private mlTapTime As Long = 0
    ''' <summary>
    ''' Last accepted whole-number tempo. Non-numeric entries in either BPM box are reset to this
    ''' value.
    ''' </summary>
    Private miBPM As Integer = 100

    ''' <summary>
    ''' Sequential layout keeps the fields in the order of the Win32 PROCESS_INFORMATION structure
    ''' that CreateProcess fills in.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Class ProcessInfo
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public ProcessId As Integer
        Public ThreadId As Integer
    End Class

    ''' <summary>
    ''' Windows CE process launch from CoreDll.dll. picHelp_Click uses it to open the help page.
    ''' </summary>
    Public Declare Function CreateProcess Lib "CoreDll.dll" (ByVal imageName As String, ByVal cmdLine As String, ByVal lpProcessAttributes As IntPtr, ByVal lpThreadAttributes As IntPtr, ByVal boolInheritHandles As Integer, ByVal dwCreationFlags As Integer, ByVal lpEnvironment As IntPtr, ByVal lpszCurrentDir As IntPtr, ByVal si() As Byte, ByVal pi As ProcessInfo) As Integer

    ''' <summary>
    ''' Used as indexes into imgListBeats. Second, Third and Fourth all resolve to image 1, so beat
    ''' 1 has its own picture, beats 2 to 4 share one, and None (2) is the unlit picture.
    ''' </summary>
    Private Enum eBeatPicture
        First = 0
        Second = 1
        Third = 1
        Fourth = 1
        None = 2
    End Enum

    Private Enum eDrawStyle
        EraserOn = 0
        EraserOff = 1
    End Enum

    Public Enum eStartStyle
        'Selected by user at a high level
        NewSong = 0
        EditSong = 1
        PlaySong = 2
        PlayPlayList = 3
        ShowPlayList = 4
        Custom = 5
    End Enum

    ''' <summary>
    ''' Freehand note areas. The constructor lays them over the placeholder panels pnlA to pnlH.
    ''' </summary>
    Friend WithEvents _SectA As FreestyleText = New FreestyleText
    Friend WithEvents _SectB As FreestyleText = New FreestyleText
    Friend WithEvents _SectC As FreestyleText = New FreestyleText
    Friend WithEvents _SectD As FreestyleText = New FreestyleText
    Friend WithEvents _SectE As FreestyleText = New FreestyleText
    Friend WithEvents _SectF As FreestyleText = New FreestyleText
    Friend WithEvents _SectG As FreestyleText = New FreestyleText
    Friend WithEvents _SectH As FreestyleText = New FreestyleText

    ''' <summary>
    ''' Each section control takes the location and size of its placeholder panel. A to D go on page
    ''' 1 and E to H on page 2. This has to run after InitializeComponent, because the placeholders
    ''' and page panels do not exist before that call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _SectA.Location = Me.pnlA.Location
        _SectA.Size = Me.pnlA.Size
        _SectA.EmbeddedResourceName = "Freestyle.png"
        Me.pnlPage1Ctls.Controls.Add(_SectA)
        _SectB.Location = Me.pnlB.Location
        _SectB.Size = Me.pnlB.Size
        _SectB.EmbeddedResourceName = "Freestyle.png"
        Me.pnlPage1Ctls.Controls.Add(_SectB)
        _SectC.Location = Me.pnlC.Location
        _SectC.Size = Me.pnlC.Size
        _SectC.EmbeddedResourceName = "Freestyle.png"
        Me.pnlPage1Ctls.Controls.Add(_SectC)
        _SectD.Location = Me.pnlD.Location
        _SectD.Size = Me.pnlD.Size
        _SectD.EmbeddedResourceName = "Freestyle.png"
        Me.pnlPage1Ctls.Controls.Add(_SectD)
        _SectE.Location = Me.pnlE.Location
        _SectE.Size = Me.pnlE.Size
        _SectE.EmbeddedResourceName = "Freestyle.png"
        Me.pnlPage2Ctls.Controls.Add(_SectE)
        _SectF.Location = Me.pnlF.Location
        _SectF.Size = Me.pnlF.Size
        _SectF.EmbeddedResourceName = "Freestyle.png"
        Me.pnlPage2Ctls.Controls.Add(_SectF)
        _SectG.Location = Me.pnlG.Location
        _SectG.Size = Me.pnlG.Size
        _SectG.EmbeddedResourceName = "Freestyle.png"
        Me.pnlPage2Ctls.Controls.Add(_SectG)
        _SectH.Location = Me.pnlH.Location
        _SectH.Size = Me.pnlH.Size
        _SectH.EmbeddedResourceName = "Freestyle.png"
        Me.pnlPage2Ctls.Controls.Add(_SectH)
    End Sub

    ''' <summary>
    ''' Shared metronome taken from PlayList in frmTempo_Load. Its events drive the beat lights and
    ''' end-of-play handling.
    ''' </summary>
    Private WithEvents moBeatKeeper As clsBeatKeeper
    Private moParentForm As Form
    ''' <summary>
    ''' The form that opened this screen. OnClosed makes it visible again, so it must be set before
    ''' this form closes.
    ''' </summary>
    Public Property ParentForm() As Form
        Get
            Return moParentForm
        End Get
        Set(ByVal Value As Form)
            moParentForm = Value
        End Set
    End Property
    ''' <summary>
    ''' Copies moSong into the controls: the section contents, name, tempo, section labels and
    ''' attachment/loop pictures. It also records the loaded name as the original, so later edits
    ''' can be detected. SectionNames must hold at least eight characters, or Substring throws.
    ''' </summary>
    Private Sub mLoadSong()

        ' The sections are assigned through their indexed property with True here, while mbSave
        ' reads them back with False. Each one is then redrawn.
        _SectA(True) = moSong.SectionA
        _SectA.DrawSignature()
        _SectA.Invalidate()
        _SectB(True) = moSong.SectionB
        _SectB.DrawSignature()
        _SectB.Invalidate()
        _SectC(True) = moSong.SectionC
        _SectC.DrawSignature()
        _SectC.Invalidate()
        _SectD(True) = moSong.SectionD
        _SectD.DrawSignature()
        _SectD.Invalidate()
        _SectE(True) = moSong.SectionE
        _SectE.DrawSignature()
        _SectE.Invalidate()
        _SectF(True) = moSong.SectionF
        _SectF.DrawSignature()
        _SectF.Invalidate()
        _SectG(True) = moSong.SectionG
        _SectG.DrawSignature()
        _SectG.Invalidate()
        _SectH(True) = moSong.SectionH
        _SectH.DrawSignature()
        _SectH.Invalidate()

        txtArtistSong.Text = moSong.ArtistSongName
        msOrigArtistSongName = moSong.ArtistSongName
        nbrBPM.Text = moSong.BeatsPerMinute
        txtBPM.Text = nbrBPM.Text
        miBPM = nbrBPM.Text
        ' Each character of SectionNames is a one-letter section code that mSetLabel turns into a
        ' label caption. For example, "IVCVCBCO" gives Intro, Verse, Chorus, Verse, Chorus,
        ' Bridge, Chorus, Outro.
        mSetLabel(Me.Label1, moSong.SectionNames.Substring(0, 1))
        mSetLabel(Me.Label2, moSong.SectionNames.Substring(1, 1))
        mSetLabel(Me.Label3, moSong.SectionNames.Substring(2, 1))
        mSetLabel(Me.Label4, moSong.SectionNames.Substring(3, 1))
        mSetLabel(Me.Label5, moSong.SectionNames.Substring(4, 1))
        mSetLabel(Me.Label6, moSong.SectionNames.Substring(5, 1))
        mSetLabel(Me.Label7, moSong.SectionNames.Substring(6, 1))
        mSetLabel(Me.Label8, moSong.SectionNames.Substring(7, 1))
        ' A non-empty Attachment means a click track exists. picAttach.Text holds "1" or "0" as a
        ' flag that picAttach_Click checks later. LoopSong then picks loop state 2 or 1, and no
        ' attachment gives 3.
        If moSong.Attachment.Length > 0 Then
            Me.picAttach.Image = imgAttach.Images(1)
            Me.picAttach.Text = "1"

            If moSong.LoopSong Then
                miLoopId = 2
            Else
                miLoopId = 1
            End If
        Else
            Me.picAttach.Image = imgAttach.Images(0)
            Me.picAttach.Text = "0"
            miLoopId = 3
        End If
        Me.picLoop.Image = imgLoop.Images(miLoopId - 1)
    End Sub


    ''' <summary>
    ''' The timer serves two phases. During loading it waits for the sections to be ready; after
    ''' that it times tap gaps in ticks.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'Timer is used to speed up loading of the form.
        If mbFormInit Then
            mlTapTime += 1
            ' With the 9 ms interval, 200 ticks is a pause of about 1.8 s. Disabling the timer
            ' ends the tap sequence, so the next tap starts a fresh one.
            If mlTapTime > 200 Then
                miNbrTaps = 1
                mlTapTime = 0
                Me.Timer1.Enabled = False
            End If
        Else
            nbrTickLoad += 1
            ' Waits for at least 5 ticks and for _SectA to report Initialised. It then switches
            ' the timer to the tap interval, sets the flags and re-enters OnActivated, which now
            ' takes the loading branch.
            If nbrTickLoad >= 5 AndAlso Me._SectA.Initialised Then
                Me.Timer1.Enabled = False
                Me.Timer1.Interval = 9
                mbFormInit = True
                mbLoadSong = True
                OnActivated(e)
                Me.pnlTapTempo.BackColor = Color.LightBlue
                ' The beat lights show only while playing, and the tap pad shows only while
                ' stopped.
                Me.pnlLights.Visible = Me.cmdPlay.Text = "Stop"
                Me.pnlTapTempo.Visible = Me.cmdPlay.Text <> "Stop"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first tap after a pause starts Timer1 and clears the gap history. Each later tap, while
    ''' the timer is still running, adds a gap and recomputes the tempo.
    ''' </summary>
    Private Sub pnlTapTempo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlTapTempo.Click, lblTapTempo.Click
        If Me.cmdPlay.Text = "Stop" Then
            'cannot tap when the song is playing
            Exit Sub
        End If

        If mbFormLoading Then
            Exit Sub
        End If
        ' A disabled timer means there is no sequence in progress, either because none was started
        ' or because the 200-tick timeout ended the last one.
        If Not Me.Timer1.Enabled Then
            'New tap sequence.
            For i As Integer = 0 To mcMaxTapsUsedInTempo
                maTapLength(i) = 0
            Next
            miNbrTaps = 1
            miCount = 0
            mlTapTime = 0
            Me.Timer1.Interval = 9
            Me.Timer1.Enabled = True
        Else
            'Record time between taps.
            Dim liTimeElapsedTotal As Long = 0
            ' Shifts the gap history one slot older and adds up the 15 gaps that are kept. The
            ' oldest gap, in slot 15, is overwritten and dropped. The new gap then goes into slot
            ' 0.
            For i As Integer = 0 To mcMaxTapsUsedInTempo - 1
                liTimeElapsedTotal += maTapLength(mcMaxTapsUsedInTempo - 1 - i)
                maTapLength(mcMaxTapsUsedInTempo - i) = maTapLength(mcMaxTapsUsedInTempo - 1 - i)
            Next
            maTapLength(0) = mlTapTime
            liTimeElapsedTotal += mlTapTime
            ' miCount grows by one per gap up to 16, so the average covers only the gaps actually
            ' tapped. For example, the second tap of a sequence averages one gap over zero-filled
            ' history.
            If miCount < 16 Then
                miCount += 1
            End If
            mlTapTime = 0
            ' Average gap = total / miCount ticks. For example, 6 gaps totalling 300 ticks give an
            ' average of 50, and 90 / 50 * 60 = 108 BPM. Int drops any fraction before CInt.
            Dim liBPM As Integer = CInt(Int(90 / (liTimeElapsedTotal / miCount) * 60))
            'BPM measured when tapping tends to be about 10% too high.
            If liBPM > 245 Then
                'If the guy tenmpos at 250 then it is very close to the float
                '  which does not help.  So drop it by 20 just incase.
                liBPM -= 20
            ElseIf liBPM > 220 Then
                liBPM -= 15
            ElseIf liBPM > 200 Then
                liBPM -= 10
            End If
            ' A tapped tempo only counts as an edit when a song name exists and it differs from
            ' the value in the tempo box.
            If Me.mbDataChanged = False AndAlso txtArtistSong.Text.Length > 0 Then
                Me.mbDataChanged = Not (CDbl(nbrBPM.Text) = liBPM)
                Me.mSetNextButton()
            End If
            ' Setting nbrBPM.Text fires nbrBPM_ValueChanged, which clamps the value and restarts
            ' playback if needed. The following lines then keep miBPM and txtBPM in step.
            Me.nbrBPM.Text = liBPM
            miBPM = nbrBPM.Text
            Me.txtBPM.Text = nbrBPM.Text
        End If
    End Sub

    ''' <summary>
    ''' Toggles playback, and the button caption records the state. Without an attachment it runs
    ''' the metronome at the box tempo with the beat lights. With one it plays the WAV on the green
    ''' tap pad, looping only in loop state 2.
    ''' </summary>
    Private Sub cmdPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlay.Click
        If Me.cmdPlay.Text = "Stop" Then
            PlayList.StopSong()
            Me.lblTapTempo.Text = "Tap here to set tempo"
            ' Stopping resets all four beat lights to the unlit picture, so the next play starts
            ' with none lit.
            Me.picBeat1.Image = imgListBeats.Images(eBeatPicture.None)
            Me.picBeat2.Image = imgListBeats.Images(eBeatPicture.None)
            Me.picBeat3.Image = imgListBeats.Images(eBeatPicture.None)
            Me.picBeat4.Image = imgListBeats.Images(eBeatPicture.None)
            cmdPlay.Text = "Play"
            Me.pnlTapTempo.BackColor = Color.LightBlue
            Me.pnlLights.Visible = False
            Me.pnlTapTempo.Visible = True
        Else
            Me.cmdPlay.Text = "Stop"
            If moSong.Attachment.Length = 0 Then
                Me.pnlLights.Visible = True
                Me.pnlTapTempo.Visible = False
                PlayList.PlaySong(CInt(nbrBPM.Text))
            Else
                Me.pnlLights.Visible = False
                Me.pnlTapTempo.BackColor = Color.LightGreen
                Me.pnlTapTempo.Visible = True
                Me.lblTapTempo.Text = "Playing Click Track"
                PlayList.PlaySongFile(moSong.Attachment, miLoopId = 2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Allows only digit key presses into the tempo box. No Handles clause wires this method here.
    ''' </summary>
    Private Sub nbrBPM_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not IsNumeric(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Public Property StartStyle() As eStartStyle
        Get
            Return meStartStyle
        End Get
        Set(ByVal Value As eStartStyle)
            ' Assigning a start style re-arms the load, so the next OnActivated reloads the screen
            ' for that style.
            mbFormLoading = True
            meStartStyle = Value
        End Set
    End Property


    Public Property SongName() As String
        Get
            Return msSongName
        End Get
        Set(ByVal Value As String)
            msSongName = Value
        End Set
    End Property
    ''' <summary>
    ''' Connects the shared BeatKeeper before any play can start, sets the page colours, and shows
    ''' the tap pad with the beat lights hidden.
    ''' </summary>
    Private Sub frmTempo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        moBeatKeeper = PlayList.BeatKeeper
        Me.pnlLights.Visible = False
        Me.pnlTapTempo.BackColor = Color.LightBlue
        Me.pnlPage1Ctls.BackColor = Color.WhiteSmoke
        Me.pnlPage2Ctls.BackColor = Color.WhiteSmoke
        Me.pnlPageSelector.BackColor = Color.WhiteSmoke
        Me.pnlPageSelector2.BackColor = Color.WhiteSmoke
        Me.Panel1.BackColor = Color.WhiteSmoke
        Me.Panel2.BackColor = Color.WhiteSmoke
        Me.Panel3.BackColor = Color.WhiteSmoke
        Me.Panel4.BackColor = Color.WhiteSmoke
        Me.Panel5.BackColor = Color.WhiteSmoke
        Me.Panel6.BackColor = Color.WhiteSmoke
        Me.Panel7.BackColor = Color.WhiteSmoke
        Me.Panel8.BackColor = Color.WhiteSmoke
        Me.pnlTapTempo.Visible = True
    End Sub

    ''' <summary>
    ''' A change of parent on the tap label is treated as a tap, with the same rule that tapping is
    ''' ignored while playing.
    ''' </summary>
    Private Sub lblTapTempo_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTapTempo.ParentChanged
        If Me.cmdPlay.Text = "Stop" Then
            'cannot tap when the song is playing
            Exit Sub
        End If

        Me.pnlTapTempo_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Any drawing change in any of the eight sections marks the song as edited. The check means
    ''' mSetNextButton runs only on the first change.
    ''' </summary>
    Private Sub SectSignatureUpdate(ByVal sender As Object, ByVal args As System.EventArgs) Handles _SectA.SignatureUpdate, _SectB.SignatureUpdate, _SectC.SignatureUpdate, _SectD.SignatureUpdate, _SectE.SignatureUpdate, _SectF.SignatureUpdate, _SectG.SignatureUpdate, _SectH.SignatureUpdate
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the numeric box valid. Non-numeric text reverts to miBPM, and values are clamped to 0
    ''' to 350. For example, typing 400 leaves 350.
    ''' </summary>
    Private Sub nbrBPM_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbrBPM.ValueChanged
        If Not IsNumeric(nbrBPM.Text) Then
            nbrBPM.Text = miBPM
            Exit Sub
        End If
        If CDbl(nbrBPM.Text) > 350 Then
            nbrBPM.Text = 350
        End If
        If CDbl(nbrBPM.Text) < 0 Then
            nbrBPM.Text = 0
        End If
        miBPM = nbrBPM.Text
        ' While playing, the metronome is restarted at the new tempo so the change is heard at
        ' once.
        If cmdPlay.Text = "Stop" Then
            PlayList.PlaySong(CInt(nbrBPM.Text))
        End If
        ' It counts as an edit only if a song is loaded and named, and the value differs both from
        ' the text captured when txtBPM got focus and from the song's stored tempo.
        If Me.mbDataChanged = False AndAlso moSong IsNot Nothing AndAlso msOrigBPM <> nbrBPM.Text AndAlso CDbl(nbrBPM.Text) <> moSong.BeatsPerMinute AndAlso txtArtistSong.Text.Length > 0 Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        If Me.mbUpdateTxtBPM Then
            Me.txtBPM.Text = nbrBPM.Text
        End If
    End Sub

    Private Sub picNewA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNewA.Click
        ' Asks before clearing. Only a Yes answer goes on to mark the song edited, empty the
        ' section and set that section's DataChanged, so mbSave copies the now-empty section into
        ' the song. The seven handlers for B to H follow the same steps for their own label and
        ' section.
        Dim lResult As MsgBoxResult = MsgBox("Are you sure that you wish to clear the " & Label1.Text & " notes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Clear " & Label1.Text)
        If lResult = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        _SectA.Clear()
        _SectA.DataChanged = True

    End Sub

    Private Sub picNewB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNewB.Click
        Dim lResult As MsgBoxResult = MsgBox("Are you sure that you wish to clear the " & Label2.Text & " notes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Clear " & Label2.Text)
        If lResult = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        _SectB.Clear()
        _SectB.DataChanged = True
    End Sub

    Private Sub picNewC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNewC.Click
        Dim lResult As MsgBoxResult = MsgBox("Are you sure that you wish to clear the " & Label3.Text & " notes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Clear " & Label3.Text)
        If lResult = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        _SectC.Clear()
        _SectC.DataChanged = True
    End Sub

    Private Sub picNewD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNewD.Click
        Dim lResult As MsgBoxResult = MsgBox("Are you sure that you wish to clear the " & Label4.Text & " notes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Clear " & Label4.Text)
        If lResult = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        _SectD.Clear()
        _SectD.DataChanged = True
    End Sub

    Private Sub picNewE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNewE.Click
        Dim lResult As MsgBoxResult = MsgBox("Are you sure that you wish to clear the " & Label5.Text & " notes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Clear " & Label5.Text)
        If lResult = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        _SectE.Clear()
        _SectE.DataChanged = True
    End Sub

    Private Sub picNewF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNewF.Click
        Dim lResult As MsgBoxResult = MsgBox("Are you sure that you wish to clear the " & Label6.Text & " notes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Clear " & Label6.Text)
        If lResult = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        _SectF.Clear()
        _SectF.DataChanged = True
    End Sub

    Private Sub picNewG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNewG.Click
        Dim lResult As MsgBoxResult = MsgBox("Are you sure that you wish to clear the " & Label7.Text & " notes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Clear " & Label7.Text)
        If lResult = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        _SectG.Clear()
        _SectG.DataChanged = True
    End Sub


    Private Sub picNewH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picNewH.Click
        Dim lResult As MsgBoxResult = MsgBox("Are you sure that you wish to clear the " & Label8.Text & " notes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Clear " & Label8.Text)
        If lResult = MsgBoxResult.No Then
            Exit Sub
        End If
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        _SectH.Clear()
        _SectH.DataChanged = True
    End Sub

    ''' <summary>
    ''' Once anything has changed, only Save is enabled. With no changes, only the NewSong style
    ''' acts, disabling Next and enabling Save. The other styles leave the buttons as they are.
    ''' </summary>
    Private Sub mSetNextButton()
        If mbDataChanged Then
            Me.cmdSave.Enabled = True
            Exit Sub
        End If
        Select Case StartStyle
            Case eStartStyle.NewSong
                Me.cmdNext.Enabled = False
                Me.cmdSave.Enabled = True

            Case eStartStyle.EditSong
            Case eStartStyle.PlaySong
            Case eStartStyle.PlayPlayList
            Case eStartStyle.ShowPlayList
            Case eStartStyle.Custom
        End Select
    End Sub

    ''' <summary>
    ''' Moves to the next playlist song. A cancelled or failed save prompt stops it. Otherwise it
    ''' returns to page 1, blanks the sections, loads the song PlayList.GetNextSong names into the
    ''' controls via mLoadSong, and restarts playback at the new tempo if something was playing.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        If mbSaveChanges() = False Then
            Exit Sub
        End If

        Utils.ShowWaitCursor(True)
        pnlPageSelector2_Click(sender, e)
        'Shows the default base screen when nothing is loaded, as soon as the init process begins.
        _SectA.Clear()
        _SectB.Clear()
        _SectC.Clear()
        _SectD.Clear()
        _SectE.Clear()
        _SectF.Clear()
        _SectG.Clear()
        _SectH.Clear()

        AvailableSongs.LoadSong(PlayList.GetNextSong, moSong)
        mLoadSong()
        If PlayList.PlayInProgress Then
            PlayList.StopSong()
            PlayList.PlaySong(CInt(Me.nbrBPM.Value))
        End If
        ' A freshly loaded song starts with no edits, so Save is disabled and the change flag is
        ' cleared after loading.
        cmdSave.Enabled = False
        mbDataChanged = False
        Utils.ShowWaitCursor(False)
    End Sub


    ''' <summary>
    ''' Lights the picture for the current beat and blanks the one before it. Beat 1 blanks beat 4
    ''' so the cycle wraps. Other beat numbers change nothing.
    ''' </summary>
    Private Sub moBeatKeeper_UpdateBeatNumber(ByVal BeatNumber As Integer) Handles moBeatKeeper.UpdateBeatNumber
        If BeatNumber = 1 Then
            Me.picBeat4.Image = Me.imgListBeats.Images(eBeatPicture.None)
            Me.picBeat1.Image = Me.imgListBeats.Images(eBeatPicture.First)
        ElseIf BeatNumber = 2 Then
            Me.picBeat1.Image = Me.imgListBeats.Images(eBeatPicture.None)
            Me.picBeat2.Image = Me.imgListBeats.Images(eBeatPicture.Second)
        ElseIf BeatNumber = 3 Then
            Me.picBeat2.Image = Me.imgListBeats.Images(eBeatPicture.None)
            Me.picBeat3.Image = Me.imgListBeats.Images(eBeatPicture.Third)
        ElseIf BeatNumber = 4 Then
            Me.picBeat3.Image = Me.imgListBeats.Images(eBeatPicture.None)
            Me.picBeat4.Image = Me.imgListBeats.Images(eBeatPicture.Fourth)
        End If
    End Sub

    ''' <summary>
    ''' Runs the ValueChanged checks again when the box loses validation focus, so typed text is
    ''' clamped or reset even if no value change fired.
    ''' </summary>
    Private Sub nbrBPM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbrBPM.Validated
        Me.nbrBPM_ValueChanged(sender, e)
    End Sub


    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Me.mbSave()
    End Sub
    ''' <summary>
    ''' Returns False when the name is missing or SaveSong fails, and True when there was nothing to
    ''' save or the save succeeded. Callers use False to cancel closing or moving on.
    ''' </summary>
    Private Function mbSave() As Boolean
        If Me.txtArtistSong.Text.Length = 0 Then
            MsgBox(Me.lblArtistSong.Text & " must be entered.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Missing field")
            Return False
        End If
        If Me.mbDataChanged = False Then
            'If this was called from thd querycancel event then data would have been changed.
            Return True
        End If
        ' LastSongSaved and RenameSong both receive the song's name from before this edit.
        ' RenameSong moves it to the name in the text box before the new data is written.
        AvailableSongs.LastSongSaved = moSong.ArtistSongName
        AvailableSongs.RenameSong(moSong.ArtistSongName, Me.txtArtistSong.Text)
        Dim lbReturnToList As Boolean = False
        With moSong
            Utils.ShowWaitCursor(True)
            .ArtistSongName = Me.txtArtistSong.Text
            .BeatsPerMinute = nbrBPM.Text
            ' LoopSong is True only in loop state 2. States 1 and 3 both store False.
            .LoopSong = miLoopId = 2
            ' Rebuilds the eight-letter code that mLoadSong reads, one letter per section label.
            .SectionNames = msGetLabelId(Me.Label1) & msGetLabelId(Me.Label2) & msGetLabelId(Me.Label3) _
               & msGetLabelId(Me.Label4) & msGetLabelId(Me.Label5) & msGetLabelId(Me.Label6) _
               & msGetLabelId(Me.Label7) & msGetLabelId(Me.Label8)
            ' Only sections the user drew in or cleared are copied back. The others keep the
            ' contents moSong already holds.
            If _SectA.DataChanged Then
                .SectionA = _SectA(False)
            End If
            If _SectB.DataChanged Then
                .SectionB = _SectB(False)
            End If
            If _SectC.DataChanged Then
                .SectionC = _SectC(False)
            End If
            If _SectD.DataChanged Then
                .SectionD = _SectD(False)
            End If
            If _SectE.DataChanged Then
                .SectionE = _SectE(False)
            End If
            If _SectF.DataChanged Then
                .SectionF = _SectF(False)
            End If
            If _SectG.DataChanged Then
                .SectionG = _SectG(False)
            End If
            If _SectH.DataChanged Then
                .SectionH = _SectH(False)
            End If

        End With
        ' On success, the saved name becomes the new baseline for detecting name edits, and the
        ' change flag and Save button are reset.
        If AvailableSongs.SaveSong(moSong) Then
            Me.cmdSave.Enabled = False
            Me.Refresh()
            Select Case StartStyle
                Case eStartStyle.NewSong
                Case eStartStyle.EditSong
            End Select
            Me.mbDataChanged = False
            msOrigArtistSongName = moSong.ArtistSongName
            lbReturnToList = True
        End If
        Utils.ShowWaitCursor(False)
        Return lbReturnToList
    End Function
    ''' <summary>
    ''' Marks an edit as soon as the name differs from the one captured at load, at focus or after
    ''' the last save.
    ''' </summary>
    Private Sub txtArtistSong_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArtistSong.TextChanged
        If Me.mbDataChanged = False AndAlso msOrigArtistSongName <> Me.txtArtistSong.Text Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
    End Sub

    Private Sub txtArtistSong_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtArtistSong.Validating
        If Me.mbDataChanged = False AndAlso msOrigArtistSongName <> Me.txtArtistSong.Text Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
    End Sub
    ''' <summary>
    ''' Runs only while mbFormLoading is set. On the first pass it just starts the 20 ms load timer.
    ''' On the pass that Timer1_Tick triggers, it sets Next and the song source from StartStyle,
    ''' blanks the screen, loads the named song for every style except NewSong, and clears the
    ''' change state.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        If Not mbFormLoading Then
            Exit Sub
        End If
        Utils.ShowWaitCursor(True)
        If mbLoadSong = False Then
            If Not Me.Timer1.Enabled Then
                Me.Timer1.Interval = 20
                Me.Timer1.Enabled = True
            End If
        Else
            Dim lbLoadSong As Boolean = True
            Dim lbPlayList As Boolean = False
            Select Case StartStyle
                Case eStartStyle.NewSong
                    Me.cmdNext.Enabled = False
                    lbLoadSong = False
                    moSong = New Songs.Song
                Case eStartStyle.EditSong
                    Me.cmdNext.Enabled = False
                    lbLoadSong = True
                Case eStartStyle.PlaySong
                    Me.cmdNext.Enabled = False
                    lbPlayList = True
                Case eStartStyle.PlayPlayList, eStartStyle.ShowPlayList
                    ' Next is enabled only when the playlist holds more than one song.
                    Me.cmdNext.Enabled = PlayList.coPlayList.Count > 1
                    lbPlayList = StartStyle = eStartStyle.PlayPlayList
            End Select
            ' Edit and play styles may arrive with no song object, so an empty one is created
            ' before anything reads moSong.
            If moSong Is Nothing Then
                moSong = New Songs.Song
            End If
            'Shows the default base screen when nothing is loaded, as soon as the init process begins.
            txtArtistSong.Text = ""
            nbrBPM.Text = 100
            miBPM = nbrBPM.Text
            txtBPM.Text = nbrBPM.Text
            _SectA.Clear()
            _SectB.Clear()
            _SectC.Clear()
            _SectD.Clear()
            _SectE.Clear()
            _SectF.Clear()
            _SectG.Clear()
            _SectH.Clear()
            ' The controls are refreshed from moSong whether or not LoadSong finds the song.
            If lbLoadSong Then
                If AvailableSongs.LoadSong(SongName, moSong) Then
                    'Song found
                End If
                mLoadSong()
            End If

            Me.mbDataChanged = False
            Me.cmdSave.Enabled = False
            ' Clearing this flag ends loading, so later activations return at once and taps are
            ' accepted.
            mbFormLoading = False
            Utils.ShowWaitCursor(False)
        End If
    End Sub


    Private Sub txtArtistSong_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtistSong.GotFocus
        'Entered this event to save original artist song name
        msOrigArtistSongName = txtArtistSong.Text
        'Leave the artist name fully visible with keyboard and menu.
        Me.Menu = MainMenu1
    End Sub

    ''' <summary>
    ''' Focus is passed to the text tempo box, which is the one whose focus events capture the
    ''' original tempo and show the menu.
    ''' </summary>
    Private Sub nbrBPM_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbrBPM.GotFocus
        txtBPM.Focus()
    End Sub

    ''' <summary>
    ''' Drops the menu and pulls focus onto the form, so the arrow keys reach the page switching in
    ''' OnKeyDown and ProcessDialogKey.
    ''' </summary>
    Private Sub mRemoveMenu()
        Me.Menu = Nothing
        Me.Focus()
        ' The desktop form passes its focus on to its active control. When that control keeps it,
        ' as a tap takes none, a page takes it instead and the arrows reach ProcessDialogKey.
        If Me.ActiveControl.Focused Then Me.pnlPage1Ctls.Focus()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Clicking a note section gives up the keyboard menu and text-box focus.
    ''' </summary>
    Private Sub mSectionClick()
        Me.mRemoveMenu()
        Me.Focus()
        Me.Refresh()
    End Sub

    Private Sub _SectA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SectA.Click
        Me.mSectionClick()
    End Sub

    Private Sub _SectB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SectB.Click
        Me.mSectionClick()
    End Sub

    Private Sub _SectC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SectC.Click
        Me.mSectionClick()
    End Sub

    Private Sub _SectD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SectD.Click
        Me.mSectionClick()
    End Sub

    Private Sub _SectE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SectE.Click
        Me.mSectionClick()
    End Sub

    Private Sub _SectF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SectF.Click
        Me.mSectionClick()
    End Sub

    Private Sub _SectG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SectG.Click
        Me.mSectionClick()
    End Sub

    Private Sub _SectH_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SectH.Click
        Me.mSectionClick()
    End Sub

    Private Sub frmTempo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Me.mRemoveMenu()
        Me.Focus()
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' A click on the form surface drops the menu and refocuses the form.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        Me.mRemoveMenu()
        Me.Focus()
        Me.Refresh()
    End Sub

    Private Sub txtArtistSong_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtistSong.LostFocus
        mHideMenu()
    End Sub

    ''' <summary>
    ''' The menu is removed only when neither the tempo box nor the name box still has focus, so
    ''' moving between the two keeps it visible.
    ''' </summary>
    Private Sub mHideMenu()
        If Me.Menu IsNot Nothing Then
            If Me.nbrBPM.Focused = False AndAlso txtArtistSong.Focused = False Then
                mRemoveMenu()
                Me.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' OK attaches the chosen WAV and sets loop state 1 (not looping). Cancelling while a track is
    ''' attached offers to remove it, which sets state 3. Either change marks the song edited.
    ''' </summary>
    Private Sub picAttach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picAttach.Click
        Dim lOpenDlg As New OpenFileDialog
        lOpenDlg.Filter = "WAV Files|*.wav"
        lOpenDlg.InitialDirectory = "\My Documents"
        If lOpenDlg.ShowDialog = DialogResult.OK Then
            picAttach.Image = imgAttach.Images(1)
            picAttach.Text = "1"
            moSong.Attachment = lOpenDlg.FileName
            miLoopId = 1
            picLoop.Image = imgLoop.Images(miLoopId - 1)
            mbDataChanged = True
            mSetNextButton()
        ElseIf picAttach.Text = "1" Then
            Dim lResult As DialogResult
            lResult = MessageBox.Show("Do you want to remove the current click track?", "Remove current track?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If lResult = DialogResult.Yes Then
                moSong.Attachment = ""
                picAttach.Image = imgAttach.Images(0)
                picAttach.Text = "0"
                miLoopId = 3
                picLoop.Image = imgLoop.Images(miLoopId - 1)
                mbDataChanged = True
                mSetNextButton()
            End If
        End If
        lOpenDlg.Dispose()

    End Sub
    ''' <summary>
    ''' Toggles between looping (state 2, image 1) and not looping (state 1, image 0). In state 3
    ''' there is no track and the click does nothing.
    ''' </summary>
    Private Sub picLoop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLoop.Click
        If miLoopId >= 3 Then
            'Not a click track attachment.
            Exit Sub
        End If
        If miLoopId = 2 Then
            picLoop.Image = imgLoop.Images(0)
            miLoopId = 1
        Else
            picLoop.Image = imgLoop.Images(miLoopId)
            miLoopId = 2
        End If
        If mbDataChanged = False Then
            mbDataChanged = True
            mSetNextButton()
        End If

    End Sub

    ''' <summary>
    ''' When the beat keeper reports that play has finished, this reuses the Play button handler.
    ''' While the caption reads "Stop", that runs its stop branch and resets the lights and pad.
    ''' </summary>
    Private Sub moBeatKeeper_PlayCompleted() Handles moBeatKeeper.PlayCompleted
        cmdPlay_Click(Me, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Closing is cancelled when the user cancels the save prompt or the save fails.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not mbFormClosing() Then
            e.Cancel = True
        End If
    End Sub
    Private Function mbFormClosing() As Boolean
        Return mbSaveChanges()
    End Function
    ''' <summary>
    ''' Prompts only when there are unsaved edits and Save is enabled. Cancel returns False; No
    ''' carries on without saving; Yes saves and returns False if the save fails. Every path that
    ''' continues records the current name text as LastSongSaved.
    ''' </summary>
    Private Function mbSaveChanges() As Boolean
        If mbDataChanged AndAlso cmdSave.Enabled Then
            Dim lResult As MsgBoxResult = MsgBox("Do you wish to save your changes?", _
                     MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "Save changes?")
            If lResult = MsgBoxResult.Cancel Then
                Return False
            ElseIf lResult = MsgBoxResult.No Then
                'Don't save changes requested
            ElseIf lResult = MsgBoxResult.Yes Then
                'Save changes requested
                If mbSave() = False Then
                    Return False
                End If
            End If
        End If
        AvailableSongs.LastSongSaved = txtArtistSong.Text
        Return True
    End Function

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        Me.ParentForm.Visible = True
    End Sub

    ''' <summary>
    ''' Copies typed tempo text into nbrBPM with mbUpdateTxtBPM off, so the ValueChanged handler
    ''' does not write back into txtBPM while the user is typing.
    ''' </summary>
    Private Sub txtBPM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBPM.TextChanged
        Me.mbUpdateTxtBPM = False
        nbrBPM.Text = txtBPM.Text
        Me.mbUpdateTxtBPM = True
    End Sub

    ''' <summary>
    ''' Captures the tempo on entry, and nbrBPM_ValueChanged compares against it to decide whether
    ''' the tempo was edited.
    ''' </summary>
    Private Sub txtBPM_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBPM.GotFocus
        msOrigBPM = txtBPM.Text
        Me.Menu = MainMenu1
    End Sub

    ''' <summary>
    ''' Leaving the tempo box with non-numeric text puts back the last valid tempo.
    ''' </summary>
    Private Sub txtBPM_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBPM.LostFocus
        mHideMenu()
        If Not IsNumeric(txtBPM.Text) Then
            txtBPM.Text = miBPM
        End If
    End Sub
    ''' <summary>
    ''' Turns a one-letter section code into its caption. An unknown letter leaves the label
    ''' unchanged.
    ''' </summary>
    Private Sub mSetLabel(ByVal rLabel As Label, ByVal LabelId As String)
        Select Case LabelId
            Case "I"
                rLabel.Text = "Intro"
            Case "V"
                rLabel.Text = "Verse"
            Case "P"
                rLabel.Text = "Pre Chorus"
            Case "C"
                rLabel.Text = "Chorus"
            Case "B"
                rLabel.Text = "Bridge"
            Case "S"
                rLabel.Text = "Instrumental"
            Case "O"
                rLabel.Text = "Outro"
        End Select
    End Sub
    ''' <summary>
    ''' Reverses mSetLabel by taking the first letter of the caption. Instrumental is the exception
    ''' and maps to "S", because "I" already stands for Intro.
    ''' </summary>
    Private Function msGetLabelId(ByVal rLabel As Label) As String
        If rLabel.Text = "Instrumental" Then
            Return "S"
        Else
            Return rLabel.Text.Substring(0, 1)
        End If
    End Function
    ''' <summary>
    ''' Steps the label through the seven captions in a cycle, Intro to Outro and back to Intro, and
    ''' marks the song edited. It returns no value, and callers ignore the result.
    ''' </summary>
    Private Function mbGetNextLabel(ByVal rLabel As Label) As String
        Select Case rLabel.Text
            Case "Intro"
                rLabel.Text = "Verse"
            Case "Verse"
                rLabel.Text = "Pre Chorus"
            Case "Pre Chorus"
                rLabel.Text = "Chorus"
            Case "Chorus"
                rLabel.Text = "Bridge"
            Case "Bridge"
                rLabel.Text = "Instrumental"
            Case "Instrumental"
                rLabel.Text = "Outro"
            Case "Outro"
                rLabel.Text = "Intro"
        End Select
        If Me.mbDataChanged = False Then
            Me.mbDataChanged = True
            Me.mSetNextButton()
        End If
        Me.Focus()
    End Function
    Private Sub Panel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Click, Label1.Click
        Me.mbGetNextLabel(Label1)
    End Sub

    Private Sub Panel2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel2.Click, Label2.Click
        Me.mbGetNextLabel(Label2)
    End Sub

    Private Sub Panel3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.Click, Label3.Click
        Me.mbGetNextLabel(Label3)
    End Sub

    Private Sub Panel4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel4.Click, Label4.Click
        Me.mbGetNextLabel(Label4)
    End Sub

    Private Sub Panel5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel5.Click, Label5.Click
        Me.mbGetNextLabel(Label5)
    End Sub

    Private Sub Panel6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel6.Click, Label6.Click
        Me.mbGetNextLabel(Label6)
    End Sub

    Private Sub Panel7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel7.Click, Label7.Click
        Me.mbGetNextLabel(Label7)
    End Sub

    Private Sub Panel8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel8.Click, Label8.Click
        Me.mbGetNextLabel(Label8)
    End Sub

    ''' <summary>
    ''' Page 2 holds sections E to H and page 1 holds A to D. Showing a page brings its panel in
    ''' front of the other.
    ''' </summary>
    Private Sub pnlPageSelector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlPageSelector.Click, lblPageNbr.Click
        Me.mRemoveMenu()
        Me.pnlPage2Ctls.BringToFront()
    End Sub

    Private Sub pnlPageSelector2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlPageSelector2.Click, lblPageNbr2.Click
        Me.mRemoveMenu()
        Me.pnlPage1Ctls.BringToFront()
    End Sub

    Private Sub pnlPage1Ctls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlPage1Ctls.Click
        Me.mRemoveMenu()
    End Sub

    Private Sub pnlPage2Ctls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlPage2Ctls.Click
        Me.mRemoveMenu()
    End Sub

    ''' <summary>
    ''' Left and Up show page 1, Right and Down show page 2. The key is then passed on to the base
    ''' handler.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Left, Windows.Forms.Keys.Up
                pnlPageSelector2_Click(Me, e)
            Case Windows.Forms.Keys.Right, Windows.Forms.Keys.Down
                pnlPageSelector_Click(Me, e)
        End Select
        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' On the desktop the arrows come here, and not to OnKeyDown, when the control that has the
    ''' keyboard does not take them itself as the name and tempo boxes do.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Returning True marks the arrow key as handled, so the base class does not also use it to
        ' move focus between controls.
        Select Case keyData
            Case Windows.Forms.Keys.Left, Windows.Forms.Keys.Up, Windows.Forms.Keys.Right, Windows.Forms.Keys.Down
                Me.OnKeyDown(New System.Windows.Forms.KeyEventArgs(keyData))
                Return True
        End Select
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Opens the help page in the browser by passing its path as the command line. The byte array
    ''' is passed as the startup-info argument.
    ''' </summary>
    Private Sub picHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picHelp.Click

        Dim pi As New ProcessInfo()
        Dim si(128) As Byte
        Dim sProgram As String = "iexplore.exe"
        Dim sHelpFile As String = AvailableSongs.AppPath & "/Song Detail Screen.htm"

        CreateProcess(sProgram, sHelpFile, IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, si, pi)

    End Sub

End Class
