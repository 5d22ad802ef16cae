' Drives a metronome click or a song file from one timer. Play resets the beat and tick counters,
' chooses beat-only mode when SongFileName is empty, and starts the timer. In beat-only mode each
' tick plays the embedded click through CoreDll's PlaySound, raises UpdateBeatNumber and cycles
' the beat from 1 to 4. In song mode the first tick checks the file and starts WaveOut. Later
' ticks poll Done; when the song finishes they replay it if LoopSong is set, or otherwise dispose
' it and report completion. StopPlay returns everything to beat-only mode with the timer off.
Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.IO

Public Class clsBeatKeeper

    Public Event UpdateBeatNumber(ByVal BeatNumber As Integer)
    Public Event PlayCompleted()

    Public Declare Function WCE_PlaySound Lib "CoreDll.dll" Alias "PlaySound" ( _
        ByVal szSound As String, _
        ByVal hMod As IntPtr, ByVal flags As Integer) _
        As Integer

    Public Declare Function WCE_PlaySoundBytes Lib "CoreDll.dll" Alias "PlaySound" ( _
        ByVal szSound As Byte(), _
        ByVal hMod As IntPtr, ByVal flags As Integer) _
        As Integer


#Region "Enums from the header - do not alter please!"
    Private Enum Flags As Integer
        SND_SYNC = &H0 ' play synchronously (default) 
        SND_ASYNC = &H1 ' play asynchronously 
        SND_NODEFAULT = &H2 ' silence (!default) if sound not found 
        SND_MEMORY = &H4 ' pszSound points to a memory file
        SND_LOOP = &H8 ' loop the sound until next sndPlaySound 
        SND_NOSTOP = &H10 ' don't stop any currently playing sound 
        SND_NOWAIT = &H2000 ' don't wait if the driver is busy 
        SND_ALIAS = &H10000 ' name is a registry alias 
        SND_ALIAS_ID = &H110000 ' alias is a predefined ID
        SND_FILENAME = &H20000 ' name is file name 
        SND_RESOURCE = &H40004 ' name is resource name or atom 
    End Enum
#End Region

    ''' <summary>
    ''' Counts ticks since Play; the value 1 marks the first tick, the only one that checks that the
    ''' file exists.
    ''' </summary>
    Private miLoopIteration As Integer = 0
    Private WithEvents mtTimer As New Timer
    Private miBeatNbr As Integer = 1
    Private miBPM As Integer = 100
    Private msSongFileName As String = ""
    Private mbLoopSong As Boolean = False
    Private mbPlayBeatOnly As Boolean = True
    Private moPrimaryWave() As Byte
    Private moSecondaryWave() As Byte
    Private Const mcSoundEmptyWave As String = "Empty.wav"
    Private moWav As New WaveOut
    ''' <summary>
    ''' Caches the assembly's directory and stays empty until AppPath is first read.
    ''' </summary>
    Private msPath As String = ""
    ''' <summary>
    ''' While True, a tick polls moWav.Done instead of starting another play.
    ''' </summary>
    Private mbPlayInProgress As Boolean = False

    Public ReadOnly Property BeatNumber() As Integer
        Get
            Return miBeatNbr
        End Get
    End Property

    Private ReadOnly Property AppPath() As String
        Get
            If msPath.Length = 0 Then
                msPath = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
                msPath = Path.GetDirectoryName(msPath)
            End If
            Return msPath
        End Get
    End Property

    Public Property SongFileName() As String
        Get
            Return msSongFileName
        End Get
        Set(ByVal Value As String)
            msSongFileName = Value
        End Set
    End Property

    Public Property LoopSong() As Boolean
        Get
            Return mbLoopSong
        End Get
        Set(ByVal Value As Boolean)
            mbLoopSong = Value
        End Set
    End Property

    Public Property BeatsPerMinute() As Integer
        Get
            Return miBPM
        End Get
        Set(ByVal Value As Integer)
            ' Values outside 1 to 999 are ignored, leaving both the tempo and the interval
            ' unchanged.
            If Value <= 0 OrElse Value > 999 Then
                Return
            End If
            miBPM = Value
            ' Milliseconds per beat are 1000 / (BPM / 60): 100 BPM gives 600 ms and 120 BPM gives
            ' 500 ms. The interval is only set here.
            mtTimer.Interval = CType(1000 / (miBPM / 60), Integer)
        End Set
    End Property

    Sub Play()
        miBeatNbr = 1
        ' An empty song name selects the click track; any other name selects file playback.
        mbPlayBeatOnly = (msSongFileName.Length = 0)
        mtTimer.Enabled = True
        miLoopIteration = 0
    End Sub

    Sub StopPlay()

        ' Each block swallows its own errors, so a failure to stop the wave still lets the timer
        ' and flags be reset.
        Try
            If Not mbPlayBeatOnly Then
                moWav.StopPlay()
            End If
        Catch
        End Try

        Try
            ' Clearing the name means that a later Play falls back to beat-only mode unless a name
            ' is set again.
            SongFileName = ""
            mbPlayBeatOnly = True
            mtTimer.Enabled = False
            Application.DoEvents()
            mbPlayInProgress = False
            miLoopIteration = 0
        Catch
        End Try

    End Sub

    Sub Pause()
        moWav.Pause()
    End Sub

    Sub Unpause()
        moWav.Unpause()
    End Sub

    Private Sub mtTimer_Tick(ByVal sender As Object, _
              ByVal e As System.EventArgs) Handles mtTimer.Tick
        'Stop timer while file is playing.
        Dim bSuccess As Boolean
        Dim sSongName As String

        Try

            ' This must happen before anything else in the tick, so that the first tick after Play
            ' sees 1.
            miLoopIteration += 1  ' do not move from here

            If mbPlayInProgress Then

                ' The timer is off during the check and is turned back on if the song is still
                ' playing, so the poll repeats on the next tick.
                mtTimer.Enabled = False

                If Not moWav.Done Then
                    mtTimer.Enabled = True   ' reset the timer.
                    Exit Sub
                End If

                moWav.StopPlay()

                ' When looping, the wave is kept and the code falls through to the play block,
                ' where Play is called again with False as its second argument.
                If Not LoopSong Then
                    moWav.Dispose()
                    mbPlayInProgress = False
                End If

                If Not LoopSong Then
                    mbPlayInProgress = False
                    ClickTrack.PlayList.PlayCompleted()
                    RaiseEvent PlayCompleted()
                    Return
                Else
                    'Looping - turn timer back on
                    mtTimer.Enabled = True
                End If
            End If

            If Not mbPlayBeatOnly Then

                bSuccess = True
                sSongName = msSongFileName

                ' The file is only checked on the first tick; later ticks replay a song that has
                ' already started.
                If miLoopIteration = 1 Then
                    If Not File.Exists(msSongFileName) Then
                        StopPlay()
                        MsgBox("The file '" + sSongName + "' does not exist.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "An error occurred")
                        bSuccess = False
                    End If
                End If

                If bSuccess Then
                    '** Looking to fire off PlayMe immediatedly on first iteration
                    '   and thereafter at the end of loop.
                    mbPlayInProgress = True
                    ' With looping the song, repetitively calling play will
                    ' NOT cause multiple copies to be played...(despite WM docs)
                    bSuccess = moWav.Play(msSongFileName, miLoopIteration = 1) = _
                        Wave.MMSYSERR.NOERROR
                    ' Any result other than NOERROR stops playback and shows the file name that
                    ' was saved before StopPlay cleared it.
                    If Not bSuccess Then
                        StopPlay()
                        MsgBox("The file '" + sSongName + "' cannot be played.", _
                            MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "An error occurred")
                    End If
                End If

                If Not bSuccess Then
                    moWav.Dispose()
                    mbPlayInProgress = False
                    If Not LoopSong Then
                        mbPlayInProgress = False
                        ClickTrack.PlayList.PlayCompleted()
                        RaiseEvent PlayCompleted()
                    End If
                    Exit Sub
                End If

            Else
                ' SND_MEMORY treats the byte array as the wave data itself. SND_ASYNC returns at
                ' once, so the tick does not block.
                WCE_PlaySoundBytes(moSecondaryWave, _
                        IntPtr.Zero, Flags.SND_ASYNC Or Flags.SND_MEMORY)
                RaiseEvent UpdateBeatNumber(miBeatNbr)

                ' The event reports the beat just played, and then the count advances through 1,
                ' 2, 3, 4 and back to 1.
                If miBeatNbr = 4 Then
                    miBeatNbr = 1
                Else
                    miBeatNbr += 1
                End If
            End If

        Catch
            ' Any exception ends the tick silently and leaves the timer in whatever state it was
            ' in at that point.
            Return
        End Try
    End Sub

    Public Sub New()
        If moSecondaryWave Is Nothing Then
            Dim eAssembly As [Assembly] = _
                System.Reflection.Assembly.GetExecutingAssembly()
            Dim oStream As Stream = _
                eAssembly.GetManifestResourceStream( _
                    "ClickTrack.Secondary.wav")

            ' ReDim with an upper bound of Length gives Length + 1 elements, and the read fills
            ' the first Length bytes.
            ReDim moSecondaryWave(CInt(oStream.Length))

            oStream.Read(moSecondaryWave, 0, CInt(oStream.Length))
            oStream.Close()
        End If

    End Sub

End Class
