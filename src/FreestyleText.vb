Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports Microsoft.WindowsCE.Forms
Imports System.Collections

''' <summary>
''' Freehand drawing control. Each stroke is kept in Lines as a Point array and drawn onto a memory
''' bitmap of the control's size.
''' </summary>
Public Class FreestyleText
    Inherits System.Windows.Forms.Control

    Public Event SignatureUpdate As EventHandler

    Public Sub New()
        _lines = New ArrayList
        _points = New ArrayList
        _pen = New Pen(Color.Black)
    End Sub

    Private _bmp As Bitmap
    Private _graphics As Graphics
    Private _pen As Pen

    Private mbInitialised As Boolean
    Private mbDrawLine As Boolean 'See long ago comment in OnMouseUp
    Private mbDataChanged As Boolean
    Public Property DataChanged() As Boolean
        Get
            Return mbDataChanged
        End Get
        Set(ByVal Value As Boolean)
            mbDataChanged = Value
        End Set
    End Property

    Private _lines As ArrayList
    Private _points As ArrayList
    Private _lastPoint As Point
    Private _collectPoints As Boolean
    Public ReadOnly Property Lines() As ArrayList
        Get
            Return _lines
        End Get
    End Property

    Private msEmbeddedResourceName As String
    Public Property EmbeddedResourceName() As String
        Get
            Return msEmbeddedResourceName
        End Get
        Set(ByVal Value As String)
            msEmbeddedResourceName = Value
        End Set
    End Property

    Private mbEraserOn As Boolean
    Private moSigBits() As Byte
    Default Public Property SignatureBits(ByVal UseSavedValue As Boolean) As Byte()
        Get

            ' Lines is an array of arraylists each containing a series of points
            ' that plot the coordinates of the line that was drawn.
            If moSigBits Is Nothing OrElse Not UseSavedValue OrElse moSigBits.Length = 0 Then
                ' The bytes are rebuilt from Lines when none are saved, when the saved array is
                ' empty, or when UseSavedValue is False.
                Return SignatureData.GetBytes(Width, Height, _lines)
            Else
                Return moSigBits
            End If

        End Get
        Set(ByVal Value As Byte())
            moSigBits = Value
            ' Assigned bits count as unchanged data.
            mbDataChanged = False
        End Set
    End Property

    Public Sub DrawSignature()
        DrawSignature(Me.SignatureBits(True), _graphics)
    End Sub

    ''' <summary>
    ''' Data layout after the validated header is two ignored Int32 values, the line count, then for
    ''' each line a point count followed by X,Y Int32 pairs. For example, one line of 2 points takes
    ''' 8 Int32 values, or 32 bytes.
    ''' </summary>
    Public Sub DrawSignature(ByVal Data As Byte(), ByVal g As Graphics)

        Dim iBitsIndex As Integer = 0

        mbDataChanged = False 'Must be here or else assigning the bits will flag it rongly.

        If Data Is Nothing Then
            Exit Sub
        End If

        If Not SignatureData.IsValidStream(Data, iBitsIndex) Then
            Throw New Exception("Invalid data stream.")
        End If

        '----
        ' Read the count of freehand lines in the bitstream
        Dim iTotalLines As Integer
        Dim i As Integer

        Dim iUnused As Integer = Network.GetInt32(Data, iBitsIndex)
        iUnused = Network.GetInt32(Data, iBitsIndex)

        iTotalLines = Network.GetInt32(Data, iBitsIndex)
        ' The lines read here replace any strokes drawn before.
        _lines = New ArrayList(iTotalLines)

        For i = 0 To iTotalLines - 1

            ' For each line, read the count of points in that line segment
            Dim j As Integer, countPoints As Integer = _
                        Network.GetInt32(Data, iBitsIndex)

            ' A count of zero gives an empty array, and that line draws nothing.
            Dim linePoints As Point() = New Point(countPoints - 1) {}

            _pen.Color = Color.Black

            For j = 0 To countPoints - 1
                Dim iCurrentX As Integer = Network.GetInt32(Data, iBitsIndex)
                Dim iCurrentY As Integer = Network.GetInt32(Data, iBitsIndex)
                linePoints(j).X = iCurrentX
                linePoints(j).Y = iCurrentY
                ' Segments join consecutive points, so a single-point line leaves no mark.
                If j > 0 Then
                    g.DrawLine(_pen, linePoints(j - 1).X, linePoints(j - 1).Y, _
                                    linePoints(j).X, linePoints(j).Y)
                End If
            Next

            _lines.Add(linePoints)
        Next

    End Sub

    Public ReadOnly Property Initialised() As Boolean
        Get
            Return mbInitialised
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        CreateGdiObjects()
        e.Graphics.DrawImage(_bmp, 0, 0)
        ' Mouse moves are ignored until the first paint has created the bitmap.
        mbInitialised = True
    End Sub

    Public Property EraserOn() As Boolean
        Get
            Return mbEraserOn
        End Get
        Set(ByVal Value As Boolean)
            mbEraserOn = Value
        End Set
    End Property

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' Starts a new stroke at the pen-down point.
        If Not _collectPoints Then
            _collectPoints = True
            mbDataChanged = True
            _lastPoint.X = e.X
            _lastPoint.Y = e.Y
            _points.Clear()
            _points.Add(_lastPoint)

            'Assume mouse was pressed and at least moved 1 pixel.
            mbDrawLine = True
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        If Not Initialised Then
            Exit Sub
        End If

        MyBase.OnMouseMove(e)

        If _collectPoints Then 'mouse is down by definition
            _points.Add(New Point(e.X, e.Y))
            mDrawLine(_lastPoint.X, _lastPoint.Y, e.X, e.Y)
            _lastPoint.X = e.X
            _lastPoint.Y = e.Y
            mbDrawLine = (mbDrawLine OrElse _lastPoint.X <> e.X OrElse _
                _lastPoint.Y <> e.Y)
        End If
    End Sub

    Private Sub mDrawLine(ByRef xStart As Integer, ByRef yStart As Integer, _
            ByRef xEnd As Integer, ByRef yEnd As Integer)

        ' The eraser draws in the white background colour.
        If mbEraserOn Then
            _pen.Color = Color.White
        Else
            _pen.Color = Color.Black
        End If

        _graphics.DrawLine(_pen, xStart, yStart, xEnd, yEnd)
        ' Errors from Refresh are ignored, since the bitmap already holds the line.
        On Error GoTo Proc_Exit
        Refresh()

Proc_Exit:
        Return

    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim i As Integer
        MyBase.OnMouseUp(e)

        'Only occurs with a click and no mouse move event (otherwise, line is drawn and point is added to array).
        Dim y As Integer
        ' Adds a point one pixel away so that a tap still leaves a dot. For example, y = 10 gives
        ' 9, and y = 1 gives 2 to stay inside the bitmap.
        If mbDrawLine Then
            y = _lastPoint.Y
            If y > 1 Then
                y -= 1
            Else
                y += 1
            End If
            _points.Add(New Point(_lastPoint.X, y))

            mDrawLine(_lastPoint.X, _lastPoint.Y, _lastPoint.X, y)
        End If

        If Not _collectPoints Then 'mouse is up and has not moved after down event.
            Exit Sub
        End If

        _collectPoints = False

        ' Convert array of arrayLists (_points) into a simple array of points that can be
        ' passed around more readily.
        Dim arrPointsSimple(_points.Count - 1) As Point
        For i = 0 To _points.Count - 1
            Dim pt As Point = CType(_points(i), Point)
            arrPointsSimple(i).X = pt.X
            arrPointsSimple(i).Y = pt.Y
        Next

        _lines.Add(arrPointsSimple)
        _points.Clear()
        RaiseSignatureUpdateEvent()
    End Sub

    Public Sub Clear()
        _lines.Clear()
        InitMemoryBitmap()
        Invalidate()
        mbDataChanged = False
    End Sub

    Private Sub CreateGdiObjects()
        If _bmp Is Nothing Then
            InitMemoryBitmap()
        ElseIf Not _bmp.Width = Width Or Not _bmp.Height = Height Then
            InitMemoryBitmap()
        End If
    End Sub

    ''' <summary>
    ''' Any existing drawing is discarded and the bitmap is filled white.
    ''' </summary>
    Private Sub InitMemoryBitmap()
        If _graphics IsNot Nothing Then _graphics.Dispose()
        If _bmp IsNot Nothing Then _bmp.Dispose()
        _bmp = New Bitmap(Width, Height)
        _graphics = Graphics.FromImage(_bmp)
        Dim brush As New SolidBrush(Color.White)
        _graphics.FillRectangle(brush, 0, 0, Width, Height)
        brush.Dispose()
    End Sub

    Private Sub RaiseSignatureUpdateEvent()
        RaiseEvent SignatureUpdate(Me, EventArgs.Empty)
    End Sub

End Class
