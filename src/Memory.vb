' Declares Windows CE local heap functions from coredll.dll with their allocation flags, plus a
' routine that exercises them. TestProc allocates a fixed buffer, fills and rereads every byte,
' then frees it. The buffer address is the only state passed between the three calls.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Public Class Memory

  ' Local Heap Allocation Flags
  ' http://msdn2.microsoft.com/en-us/library/aa904006.aspx

  Public Const LMEM_FIXED As Integer = 0
  ''' <summary>
  ''' These flag values combine by bitwise Or when passed as uFlags or fuFlags.
  ''' </summary>
  Public Const LMEM_ZEROINIT As Integer = 64
  Public Const LMEM_MOVEABLE As Integer = 2
  Public Const LMEM_MODIFY As Integer = 128

  ' Local Heap Allocation/Deallocation Functions
  ' http://msdn2.microsoft.com/en-us/library/aa929600.aspx


  <DllImport("coredll.dll")> _
  Public Shared Function LocalAlloc(ByVal uFlags As Int32, _
                                    ByVal uBytes As Int32) As IntPtr
  End Function

  <DllImport("coredll.dll")> _
  Public Shared Function LocalFree(ByVal hMem As IntPtr) As IntPtr
  End Function

  <DllImport("coredll.dll")> _
  Public Shared Function LocalReAlloc(ByVal hMem As IntPtr, _
                                  ByVal uBytes As Int32, _
                                  ByVal fuFlags As Int32) As IntPtr
  End Function


  Public Shared Sub TestProc()
    Dim AddrOfBuffer As IntPtr = IntPtr.Zero
    ' LMEM_FIXED returns a pointer that Marshal can use directly with no lock step. A zero pointer
    ' means the allocation failed.
    AddrOfBuffer = LocalAlloc(LMEM_FIXED, 1024)
    If AddrOfBuffer.ToInt32 <> IntPtr.Zero.ToInt32 Then
      Dim i As Integer
      For i = 0 To 1024 - 1
        ' Fill the buffer with the value 240 (or whatever)
        Marshal.WriteByte(AddrOfBuffer, i, 240)
      Next
      ' Verify the buffer
      For i = 0 To 1024 - 1
        ' Stops at the first byte that differs, leaving i at that offset.
        If Marshal.ReadByte(AddrOfBuffer, i) <> 240 Then Exit For
      Next
      ' Release the memory buffer you allocated
      AddrOfBuffer = LocalFree(AddrOfBuffer)
      If AddrOfBuffer.ToInt32 = IntPtr.Zero.ToInt32 Then
      End If
    End If
  End Sub

End Class
