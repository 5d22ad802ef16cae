Option Strict On
Option Explicit On

''' <summary>
''' The tempo's NumericUpDown, as the device's control behaves and frmTempo relies on: each Text
''' assignment is taken as an edit and parsed at once, and ValueChanged runs with the new value's
''' text already in place.
''' </summary>
Public Class TempoUpDown
    Inherits System.Windows.Forms.NumericUpDown

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            ' The desktop control leaves ChangingText set when the new text equals the old, and so
            ' ignores the next assignment.
            Me.ChangingText = False
        End Set
    End Property

    Protected Overrides Sub OnValueChanged(ByVal e As System.EventArgs)
        Me.UpdateEditText()
        MyBase.OnValueChanged(e)
    End Sub

End Class
