''' <summary>
''' Decides at startup whether the program runs as an open licence, a counted demo or an expired
''' demo, and records the result in the shared LicenceType property. CheckLicence first looks in the
''' registry for an accepted key. Otherwise it reads the stored run count, which is encoded through
''' a fixed code table, increments it and writes it back. ValidateLicenceKey stores an entered key
''' so that later CheckLicence calls succeed at once. The two private functions translate between
''' counts and stored codes.
''' </summary>
Module Licence

  Private Const RegPath As String = "Software\SOLLAVO\CT"
  ''' <summary>
  ''' On the demo path below five runs this is never assigned, so it keeps the enum default of zero,
  ''' which is Demo.
  ''' </summary>
  Private meLicenceType As eLicenceType
  Private mbLockApplication As Boolean = False


  Public Property LicenceType() As eLicenceType
    Get
      Return meLicenceType
    End Get
    Set(ByVal value As eLicenceType)
      meLicenceType = value
    End Set
  End Property


  Public Enum eLicenceType
    Demo
    Open
    Expired
  End Enum


  ''' <summary>
  ''' The entered key is upper-cased and compared with one fixed key. On a match it is written to
  ''' the registry value that CheckLicence reads first. Here and throughout the module a True result
  ''' from the Registry helper is treated as a write failure, so the caller gets False and the type
  ''' stays unchanged.
  ''' </summary>
  Public Function ValidateLicenceKey(ByVal LicenceKey As String) As Boolean

    LicenceKey = LicenceKey.ToUpper()

    If LicenceKey = "7A3C7J3C" Then
      ' Correct code
      If Registry.SetString(Registry.RootKey.LocalMachine, RegPath, "ULC", LicenceKey) Then
        MsgBox("An error has occurred." & vbCrLf & vbCrLf & "Please visit obnonia.com if this error keeps reoccurring", MsgBoxStyle.Exclamation, "An error occurred")
        Return False
      Else
        MsgBox("Licence Key accepted.", MsgBoxStyle.Exclamation, "Licence Accepted")
        LicenceType = eLicenceType.Open
        Return True
      End If
    Else
      ' Incorrect code
      If LicenceKey.Length = 0 Then
        MsgBox("You have not entered a licence key." & vbCrLf & vbCrLf & _
               "Please enter it and try again.", _
               MsgBoxStyle.OkOnly, _
               "Missing Licence Key")
      Else
        MsgBox("You have not entered a valid licence key.", _
               MsgBoxStyle.Exclamation, _
               "Incorrect Licence Key")
      End If
      Return False
    End If

  End Function


  Public Function CheckLicence() As Boolean

    Dim iNbrTimesRun As Integer = 0
    Dim strTimes As String
    ' An accepted key skips all run counting.
    Dim strKey As String = Registry.GetString(Registry.RootKey.LocalMachine, RegPath, "ULC")

    If strKey = "7A3C7J3C" Then
      LicenceType = eLicenceType.Open
      Return True
    End If

    strTimes = Registry.GetString(Registry.RootKey.LocalMachine, RegPath, "TXR")

    If strTimes.Length > 0 Then
      ' An unrecognised stored code decodes to 0, so counting restarts the same way as when the
      ' value is missing.
      iNbrTimesRun = miNbrTimesRun(strTimes)
    Else
      ' No time value in the registry or it's been messed with so reset it
      iNbrTimesRun = 0
      ' Set the key as "tampered with"
      If Registry.SetString(Registry.RootKey.LocalMachine, RegPath, "ULC", "11419852") Then
        MsgBox("An error has occurred." & vbCrLf & vbCrLf & _
               "Please visit obnonia.com if this error keeps reoccurring", _
               MsgBoxStyle.Exclamation, _
               "An error occurred")
        LicenceType = eLicenceType.Demo
      End If
    End If

    ' Increment the number of times we have run the application
    iNbrTimesRun += 1

    ' Do we allow them to run it any more?
    If iNbrTimesRun > 10 Then
      MsgBox("You have exceeded the number of times you are allowed to run this application." & vbCrLf & vbCrLf & _
             "Please visit obnonia.com to purchase a valid licence key for continued use.", _
             MsgBoxStyle.Exclamation, _
             "Demo Expired")
      Dim frmAbout As New frmAbout
      frmAbout.Show()
      LicenceType = eLicenceType.Expired
      Return False
    End If

    ' Save back to the registry
    If Registry.SetString(Registry.RootKey.LocalMachine, RegPath, "TXR", msScrambleNbrTimesRun(iNbrTimesRun)) Then
      MsgBox("An error has occurred." & vbCrLf & vbCrLf & "Please visit obnonia.com if this error keeps reoccurring", MsgBoxStyle.Exclamation, "An error occurred")
      LicenceType = eLicenceType.Demo
      Return False
    End If

    ' Reminders start at the fifth run. For example, run 8 leaves 10 - 8 = 2 and shows "2 more
    ' times", run 9 shows "1 more time", and run 10 leaves 0 and shows the last-run message.
    If iNbrTimesRun >= 5 Then
      Dim sMessage As String = "time"
      If (10 - iNbrTimesRun) > 1 Then sMessage &= "s"
      If (10 - iNbrTimesRun) > 0 Then
        MsgBox("You can run this demo " & (10 - iNbrTimesRun) & " more " & sMessage & "." & vbCrLf & vbCrLf & "Please visit obnonia.com to purchase this program.", MsgBoxStyle.Information, "Purchase Information")
        LicenceType = eLicenceType.Demo
      Else
        MsgBox("This is the last time that you can run this application." & vbCrLf & vbCrLf & "Go to obnonia.com to purchase this program.", MsgBoxStyle.Information, "Demo Expired")
        LicenceType = eLicenceType.Demo
      End If
    End If

    Return True

  End Function


  ''' <summary>
  ''' Maps a count to its stored code. A count with no case returns Nothing.
  ''' </summary>
  Private Function msScrambleNbrTimesRun(ByVal NbrTimesRun As Integer) As String
    Select Case NbrTimesRun
      Case 1 : msScrambleNbrTimesRun = "AD0"
      Case 2 : msScrambleNbrTimesRun = "B1F"
      Case 3 : msScrambleNbrTimesRun = "JF2"
      Case 4 : msScrambleNbrTimesRun = "5FD"
      Case 5 : msScrambleNbrTimesRun = "3DE"
      Case 6 : msScrambleNbrTimesRun = "F3F"
      Case 7 : msScrambleNbrTimesRun = "L0D"
      Case 8 : msScrambleNbrTimesRun = "JC1"
      Case 9 : msScrambleNbrTimesRun = "O3D"
      Case 10 : msScrambleNbrTimesRun = "AE3"
      Case 11 : msScrambleNbrTimesRun = "DS5"
      Case 12 : msScrambleNbrTimesRun = "A41"
      Case 13 : msScrambleNbrTimesRun = "1DG"
      Case 14 : msScrambleNbrTimesRun = "S9D"
      Case 115 : msScrambleNbrTimesRun = "URF"
    End Select
  End Function


  ''' <summary>
  ''' Reverse lookup of the stored code. A string with no case leaves the implicit result at 0.
  ''' </summary>
  Private Function miNbrTimesRun(ByVal RegValue As String) As Integer
    Select Case RegValue
      Case "AD0" : miNbrTimesRun = 1
      Case "B1F" : miNbrTimesRun = 2
      Case "JF2" : miNbrTimesRun = 3
      Case "5FD" : miNbrTimesRun = 4
      Case "3DE" : miNbrTimesRun = 5
      Case "F3F" : miNbrTimesRun = 6
      Case "L0D" : miNbrTimesRun = 7
      Case "JC1" : miNbrTimesRun = 8
      Case "O3D" : miNbrTimesRun = 9
      Case "AE3" : miNbrTimesRun = 10
      Case "DS5" : miNbrTimesRun = 11
      Case "A41" : miNbrTimesRun = 12
      Case "1DG" : miNbrTimesRun = 13
      Case "S9D" : miNbrTimesRun = 14
      Case "URF" : miNbrTimesRun = 15
    End Select
  End Function

End Module
