' Turns the wait cursor on or off through two coredll.dll calls.
Option Strict On
Option Explicit On 

Imports System
Imports System.Runtime.InteropServices

Module Utils

    Private hourGlassCursorID As Integer = 32514

    Private Declare Function LoadCursor Lib "coredll.dll" (ByVal zeroValue As Integer, _
    ByVal cursorID As Integer) As Integer

    Private Declare Function SetCursor Lib "coredll.dll" (ByVal cursorHandle As Integer) As Integer

    Sub ShowWaitCursor(Optional ByVal ShowCursor As Boolean = True)

        Dim CursorHandle As Integer = 0

        ' When ShowCursor is False the handle stays 0, so SetCursor(0) removes the cursor instead
        ' of showing one.
        If ShowCursor Then CursorHandle = LoadCursor(0, hourGlassCursorID)
        SetCursor(CursorHandle)

    End Sub

End Module
