Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' Results of the device's wave functions.
''' </summary>
Public Class Wave
    Public Enum MMSYSERR
        NOERROR = 0
        INVALPARAM = 11
    End Enum
End Class

''' <summary>
''' Plays a .wav file through the device's waveOut functions. The file's data sits in one buffer
''' that each loop pass writes to the device again.
''' </summary>
Public Class WaveOut

    Private Const WAVE_MAPPER As Integer = -1
    Private Const CALLBACK_NULL As Integer = 0
    Private Const WHDR_DONE As Integer = 1

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure WAVEHDR
        Public lpData As IntPtr
        Public dwBufferLength As Integer
        Public dwBytesRecorded As Integer
        Public dwUser As IntPtr
        Public dwFlags As Integer
        Public dwLoops As Integer
        Public lpNext As IntPtr
        Public reserved As IntPtr
    End Structure

    Private Declare Function waveOutOpen Lib "coredll.dll" (ByRef phwo As IntPtr, ByVal uDeviceID As Integer, _
        ByVal pwfx As Byte(), ByVal dwCallback As IntPtr, ByVal dwInstance As IntPtr, ByVal fdwOpen As Integer) As Integer
    Private Declare Function waveOutPrepareHeader Lib "coredll.dll" (ByVal hwo As IntPtr, ByVal pwh As IntPtr, ByVal cbwh As Integer) As Integer
    Private Declare Function waveOutWrite Lib "coredll.dll" (ByVal hwo As IntPtr, ByVal pwh As IntPtr, ByVal cbwh As Integer) As Integer
    Private Declare Function waveOutPause Lib "coredll.dll" (ByVal hwo As IntPtr) As Integer
    Private Declare Function waveOutRestart Lib "coredll.dll" (ByVal hwo As IntPtr) As Integer
    Private Declare Function waveOutReset Lib "coredll.dll" (ByVal hwo As IntPtr) As Integer
    Private Declare Function waveOutUnprepareHeader Lib "coredll.dll" (ByVal hwo As IntPtr, ByVal pwh As IntPtr, ByVal cbwh As Integer) As Integer
    Private Declare Function waveOutClose Lib "coredll.dll" (ByVal hwo As IntPtr) As Integer

    Private mhWaveOut As IntPtr = IntPtr.Zero
    Private mpHeader As IntPtr = IntPtr.Zero
    Private mpData As IntPtr = IntPtr.Zero

    Private ReadOnly Property HeaderSize() As Integer
        Get
            Return Marshal.SizeOf(GetType(WAVEHDR))
        End Get
    End Property

    ''' <summary>
    ''' The first pass reads the file and opens the device in its format; every pass writes the
    ''' file's data to the device.
    ''' </summary>
    Public Function Play(ByVal FileName As String, ByVal FirstPass As Boolean) As Wave.MMSYSERR
        Dim iResult As Integer

        If FirstPass Then
            Dispose()
            Dim abFormat As Byte() = Nothing
            Dim abData As Byte() = Nothing
            If Not mbReadWave(FileName, abFormat, abData) Then Return Wave.MMSYSERR.INVALPARAM

            iResult = waveOutOpen(mhWaveOut, WAVE_MAPPER, abFormat, IntPtr.Zero, IntPtr.Zero, CALLBACK_NULL)
            If iResult <> Wave.MMSYSERR.NOERROR Then
                mhWaveOut = IntPtr.Zero
                Return CType(iResult, Wave.MMSYSERR)
            End If

            mpData = Memory.LocalAlloc(Memory.LMEM_FIXED, abData.Length)
            Marshal.Copy(abData, 0, mpData, abData.Length)
            Dim oHeader As New WAVEHDR
            oHeader.lpData = mpData
            oHeader.dwBufferLength = abData.Length
            mpHeader = Memory.LocalAlloc(Memory.LMEM_ZEROINIT, HeaderSize)
            Marshal.StructureToPtr(oHeader, mpHeader, False)
            iResult = waveOutPrepareHeader(mhWaveOut, mpHeader, HeaderSize)
            If iResult <> Wave.MMSYSERR.NOERROR Then Return CType(iResult, Wave.MMSYSERR)
        ElseIf mpHeader = IntPtr.Zero Then
            Return Wave.MMSYSERR.INVALPARAM
        End If

        Return CType(waveOutWrite(mhWaveOut, mpHeader, HeaderSize), Wave.MMSYSERR)
    End Function

    ''' <summary>
    ''' True once the device has marked the written buffer done, and while nothing is queued.
    ''' </summary>
    Public ReadOnly Property Done() As Boolean
        Get
            If mpHeader = IntPtr.Zero Then Return True
            Dim iFlags As Integer = Marshal.ReadInt32(mpHeader, Marshal.OffsetOf(GetType(WAVEHDR), "dwFlags").ToInt32())
            Return (iFlags And WHDR_DONE) <> 0
        End Get
    End Property

    Public Sub StopPlay()
        If mhWaveOut <> IntPtr.Zero Then waveOutReset(mhWaveOut)
    End Sub

    Public Sub Pause()
        If mhWaveOut <> IntPtr.Zero Then waveOutPause(mhWaveOut)
    End Sub

    Public Sub Unpause()
        If mhWaveOut <> IntPtr.Zero Then waveOutRestart(mhWaveOut)
    End Sub

    ''' <summary>
    ''' Releases the device and the buffers; a later Play with its first pass starts again.
    ''' </summary>
    Public Sub Dispose()
        If mhWaveOut <> IntPtr.Zero Then
            waveOutReset(mhWaveOut)
            If mpHeader <> IntPtr.Zero Then waveOutUnprepareHeader(mhWaveOut, mpHeader, HeaderSize)
            waveOutClose(mhWaveOut)
            mhWaveOut = IntPtr.Zero
        End If
        If mpHeader <> IntPtr.Zero Then mpHeader = Memory.LocalFree(mpHeader)
        If mpData <> IntPtr.Zero Then mpData = Memory.LocalFree(mpData)
    End Sub

    ''' <summary>
    ''' Reads the fmt and data chunks of a RIFF WAVE file. False for a file that is not one.
    ''' </summary>
    Private Function mbReadWave(ByVal FileName As String, ByRef Format As Byte(), ByRef Data As Byte()) As Boolean
        Try
            Dim abFile As Byte() = File.ReadAllBytes(FileName)
            If abFile.Length < 12 OrElse Encoding.ASCII.GetString(abFile, 0, 4) <> "RIFF" _
                OrElse Encoding.ASCII.GetString(abFile, 8, 4) <> "WAVE" Then Return False

            Dim iIndex As Integer = 12
            Do While iIndex + 8 <= abFile.Length
                Dim sChunk As String = Encoding.ASCII.GetString(abFile, iIndex, 4)
                iIndex += 4
                Dim iSize As Integer = Network.GetInt32(abFile, iIndex)
                If iSize < 0 OrElse iSize > abFile.Length - iIndex Then Return False
                Dim abChunk As Byte() = Network.GetBytes(abFile, iIndex, iSize)
                If sChunk = "fmt " Then Format = abChunk
                If sChunk = "data" Then Data = abChunk
                ' Chunks start on even offsets.
                iIndex += iSize And 1
            Loop
        Catch ex As IOException
            Return False
        End Try

        Return Format IsNot Nothing AndAlso Format.Length >= 16 AndAlso Data IsNot Nothing
    End Function

End Class
