Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test as the program runs: on a UI thread of its own, on a fresh stand-in device
''' (registry and log) with no song file. Message boxes are answered as a user would, by pressing
''' the button the test named; one the test did not expect fails it.
''' </summary>
Friend Module TestUI

    Public ReadOnly DeviceFolder As String = Path.Combine(Path.GetTempPath(), "clicktrack-tests")
    Public ReadOnly LogFile As String = Path.Combine(DeviceFolder, "log")
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly moAnswers As New Queue(Of String)
    Private msUnexpected As String
    Private mbCleaningUp As Boolean

    Public ReadOnly Property SongFile() As String
        Get
            Return AvailableSongs.AppPath & "SongList.xml"
        End Get
    End Property

    ''' <summary>Buttons to press, in order, on the next message boxes.</summary>
    Public Sub Answer(ByVal ParamArray Buttons() As String)
        For Each sButton As String In Buttons
            moAnswers.Enqueue(sButton)
        Next
    End Sub

    Public Sub Run(ByVal Test As Action)
        Directory.CreateDirectory(DeviceFolder)
        Environment.SetEnvironmentVariable("COREDLL_REGISTRY", Path.Combine(DeviceFolder, "registry"))
        Environment.SetEnvironmentVariable("COREDLL_LOG", LogFile)
        File.Delete(Path.Combine(DeviceFolder, "registry"))
        File.Delete(LogFile)
        File.Delete(SongFile)
        ' A new process starts with these.
        Licence.LicenceType = Licence.eLicenceType.Demo
        PlayList.StopSong()
        PlayList.Clear()
        moAnswers.Clear()
        Messages.Clear()
        msUnexpected = Nothing

        Dim oError As Exception = Nothing
        Dim oThread As New Thread(
            Sub()
                ' A window gives the thread its message queue, without which no timer of it starts.
                Dim oQueue As New Control
                oQueue.CreateControl()
                Dim hQueue As IntPtr = oQueue.Handle
                Dim oTimer As New Windows.Forms.Timer With {.Interval = 50}
                AddHandler oTimer.Tick, AddressOf mAnswerMessageBoxes
                oTimer.Start()
                mbCleaningUp = False
                Try
                    Test()
                Catch ex As Exception
                    oError = ex
                End Try
                mbCleaningUp = True
                PlayList.StopSong()
                For Each oForm As Form In Application.OpenForms.Cast(Of Form)().OrderBy(Function(f) TypeOf f Is frmAvailSongs).ToArray()
                    Try
                        ' Closing the song list would end the program, which the next test goes on with.
                        If Not TypeOf oForm Is frmAvailSongs Then oForm.Close()
                        oForm.Dispose()
                    Catch
                    End Try
                Next
                ' Closed song screens still listen to the one beat keeper; a new process has none.
                For Each sEvent As String In {"PlayCompletedEvent", "UpdateBeatNumberEvent"}
                    GetType(clsBeatKeeper).GetField(sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(PlayList.BeatKeeper, Nothing)
                Next
                oTimer.Stop()
                oQueue.Dispose()
            End Sub)
        oThread.SetApartmentState(ApartmentState.STA)
        oThread.Start()
        oThread.Join()
        If oError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(oError).Throw()
        Assert.True(msUnexpected Is Nothing, "Unexpected message: " & msUnexpected)
        Assert.Empty(moAnswers)
    End Sub

    Private Sub mAnswerMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If oForm.GetType().Name <> "MessageBoxForm" OrElse oForm.DialogResult <> DialogResult.None Then Continue For
            Dim sMessage As String = oForm.Text & ": " & CStr(oForm.GetType().GetField("msgbox_text",
                BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oForm))
            Dim aButtons As List(Of Button) = oForm.Controls.OfType(Of Button)().ToList()
            Dim sAnswer As String
            If moAnswers.Count > 0 Then
                sAnswer = moAnswers.Dequeue()
                Messages.Add(sMessage)
            ElseIf mbCleaningUp Then
                sAnswer = If(aButtons.Any(Function(b) b.Text = "No"), "No", aButtons.Last().Text)
            Else
                If msUnexpected Is Nothing Then msUnexpected = sMessage
                sAnswer = aButtons.Last().Text
            End If
            aButtons.First(Function(b) b.Text = sAnswer).PerformClick()
        Next
    End Sub

    ''' <summary>Lets the program run until the condition holds.</summary>
    Public Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 20)
        Dim dEnd As Date = Date.Now.AddSeconds(Seconds)
        Do Until Condition()
            If Date.Now > dEnd Then Throw New TimeoutException("The program did not get there in time. " & msUnexpected)
            Pump(10)
        Loop
    End Sub

    Public Sub Pump(ByVal Milliseconds As Integer)
        Dim dEnd As Date = Date.Now.AddMilliseconds(Milliseconds)
        Do
            Application.DoEvents()
            Thread.Sleep(5)
        Loop While Date.Now < dEnd
    End Sub

    ''' <summary>Starts the program as frmAvailSongs.Main does, and waits for its song list.</summary>
    Public Function StartProgram() As frmAvailSongs
        Dim oForm As New frmAvailSongs
        oForm.Show()
        WaitFor(Function() Form.ActiveForm Is oForm)
        Return oForm
    End Function

    ''' <summary>Takes the step that returns to the song list, and waits until the list is back.</summary>
    Public Sub BackTo(ByVal List As frmAvailSongs, ByVal [Step] As Action)
        Dim bActivated As Boolean = False
        Dim oActivated As EventHandler = Sub() bActivated = True
        AddHandler List.Activated, oActivated
        [Step]()
        WaitFor(Function() bActivated)
        RemoveHandler List.Activated, oActivated
    End Sub

    ''' <summary>Waits until a song screen has loaded its song.</summary>
    Public Function SongScreen() As frmTempo
        Dim oForm As frmTempo = Nothing
        WaitFor(Function()
                    oForm = Application.OpenForms.OfType(Of frmTempo)().LastOrDefault(Function(f) f.Visible)
                    Return oForm IsNot Nothing AndAlso Not CBool(Field(oForm, "mbFormLoading"))
                End Function)
        Return oForm
    End Function

    Public Function Field(ByVal Target As Object, ByVal Name As String) As Object
        Return Target.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Target)
    End Function

    ''' <summary>Raises a control's event as the device would, through its protected On... method.</summary>
    Public Sub Raise(ByVal Target As Control, ByVal OnEvent As String, ByVal Args As EventArgs)
        Target.GetType().GetMethod(OnEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {Args})
    End Sub

    ''' <summary>Presses a key as the message loop hands it to the form's control with the keyboard.</summary>
    Public Sub Press(ByVal Target As Form, ByVal Key As Keys)
        Dim oFocused As Control = Target.ActiveControl
        Dim oMessage As Message = Message.Create(oFocused.Handle, &H100, New IntPtr(Key), IntPtr.Zero)
        If oFocused.PreProcessControlMessage(oMessage) <> PreProcessControlState.MessageProcessed Then
            oFocused.GetType().GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oFocused, {oMessage})
        End If
        Pump(20)
    End Sub

    Public Sub Tap(ByVal Target As Control)
        Raise(Target, "OnClick", EventArgs.Empty)
        Pump(20)
    End Sub

    ''' <summary>Draws a stroke with the pen through the given points.</summary>
    Public Sub Draw(ByVal Target As FreestyleText, ByVal ParamArray Points() As Point)
        Raise(Target, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, Points(0).X, Points(0).Y, 0))
        For Each oPoint As Point In Points.Skip(1)
            Raise(Target, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, oPoint.X, oPoint.Y, 0))
        Next
        Dim oLast As Point = Points.Last()
        Raise(Target, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, oLast.X, oLast.Y, 0))
    End Sub

    ''' <summary>The song the song file holds under this name, or Nothing.</summary>
    Public Function SavedSong(ByVal Name As String) As XElement
        Return XDocument.Load(SongFile).Root.Elements().FirstOrDefault(Function(e) CStr(e.Attribute("ArtistSongName")) = Name)
    End Function

    ''' <summary>The bytes of a section of a saved song, as the song file holds them.</summary>
    Public Function SavedNotes(ByVal Name As String, ByVal Section As String) As Byte()
        Return CStr(SavedSong(Name).Attribute(Section)).Split("-"c).Select(Function(h) Convert.ToByte(h, 16)).ToArray()
    End Function

    Public Function LogLines(ByVal Prefix As String) As String()
        If Not File.Exists(LogFile) Then Return New String() {}
        Return File.ReadAllLines(LogFile).Where(Function(l) l.StartsWith(Prefix)).ToArray()
    End Function

    ''' <summary>The stroke each song of WriteSongs holds in its first section.</summary>
    Public ReadOnly Stroke As Point() = {New Point(10, 5), New Point(40, 20), New Point(90, 12)}

    ''' <summary>Writes a song file as the program does; song i gets tempo 90 + i and Stroke.</summary>
    Public Sub WriteSongs(ByVal ParamArray Songs() As String)
        Dim sNotes As String = BitConverter.ToString(SignatureData.GetBytes(214, 34, New ArrayList From {Stroke}))
        Dim sXml As String = "<?xml version='1.0' encoding='utf-8'?>" & vbLf & "<Songs xmlns=""http://tempuri.org/SongList.xsd"">" & vbLf
        For i As Integer = 0 To Songs.Length - 1
            sXml &= String.Format("  <Song SongId=""{0}"" ArtistSongName=""{1}"" BPM=""{2}"" SongFileName="""" SectionA=""{3}"" SectionB="""" " &
                "SectionC="""" SectionD="""" SectionE="""" SectionF="""" SectionG="""" SectionH="""" SectionNames=""IVPCCBSO"" Loop=""N"" />",
                i + 1, Songs(i), 90 + i, sNotes) & vbLf
        Next
        File.WriteAllText(SongFile, sXml & "</Songs>" & vbLf)
    End Sub

End Module
