' Reads and writes registry values through platform-invoked coredll.dll functions, using
' try/finally blocks so that any key handle that was opened gets closed. GetString and GetInt both
' go through GetValue, which asks for the value's size first and then for its bytes; the two
' getters only differ in how they turn those raw bytes into a result. SetString opens the key, or
' creates it if opening fails, then writes the text as UTF-16 bytes. The enums supply the access
' masks, value type codes and root hive handles passed to the API calls, and the private
' constructor leaves only the Shared members usable.
Option Strict On
Option Explicit On 

Imports System
Imports System.Text
Imports System.Runtime.InteropServices

Public Class Registry

    ''' <summary>
    ''' Every API call here returns a status code, and any value other than this one means the open,
    ''' query or set failed.
    ''' </summary>
    Public Const ERROR_SUCCESS As Integer = 0

    ' Win apis
    Public Class WinApi

        ''' <summary>
        ''' Callers pass 0 for both options and access, and phkResult receives the opened handle
        ''' only when the call returns ERROR_SUCCESS.
        ''' </summary>
        <DllImport("coredll.dll", EntryPoint:="RegOpenKeyEx")> _
        Public Shared Function RegOpenKeyEx(ByVal hKey As Integer, _
                                ByVal lpSubKey As String, _
                                ByVal ulOptions As Integer, _
                                ByVal samDesired As Integer, _
                                ByRef phkResult As Integer) As Integer
        End Function

        <DllImport("coredll.dll", EntryPoint:="RegCloseKey", SetLastError:=True)> _
        Public Shared Function RegCloseKey(ByVal hkey As Integer) As Integer
        End Function

        ''' <summary>
        ''' GetValue calls this twice: first with lpData set to Nothing so that lpcbData reports the
        ''' size needed, then with a buffer of that size.
        ''' </summary>
        <DllImport("coredll.dll", EntryPoint:="RegQueryValueEx")> _
        Public Shared Function RegQueryValueEx(ByVal hKey As Integer, _
                                ByVal lpValueName As String, _
                                ByVal lpReserved As Integer, _
                                ByRef lpType As Integer, _
                                ByVal lpData As Byte(), _
                                ByRef lpcbData As Integer) As Integer
        End Function

        ''' <summary>
        ''' cbData is a count of bytes, not characters, so SetString passes the length of its
        ''' encoded byte array.
        ''' </summary>
        <DllImport("coredll.dll", EntryPoint:="RegSetValueEx", SetLastError:=True)> _
        Public Shared Function RegSetValueEx(ByVal hkey As Integer, _
                                ByVal lpValueName As String, _
                                ByVal Reserved As Integer, _
                                ByVal dwType As KeyType, _
                                ByVal lpData() As Byte, _
                                ByVal cbData As Integer) As Integer
        End Function

        ''' <summary>
        ''' Unlike the other declarations, this one returns the handle as an IntPtr, so callers
        ''' convert it with ToInt32 before passing it to the Integer-based functions.
        ''' </summary>
        <DllImport("coredll.dll", EntryPoint:="RegCreateKeyEx", SetLastError:=True)> _
        Public Shared Function RegCreateKeyEx(ByVal hkey As Integer, _
                                ByVal lpSubKey As String, _
                                ByVal Reserved As Integer, _
                                ByVal lpClass As System.Text.StringBuilder, _
                                ByVal dwOptions As Integer, _
                                ByVal samDesired As KeyAccess, _
                                ByVal lpSecurityAttributes As IntPtr, _
                                ByRef phkResult As IntPtr, _
                                ByRef lpdwDisposition As Integer) As Integer
        End Function

    End Class  

    ''' <summary>
    ''' Flag values are powers of two so they can be combined; the only value used in this class is
    ''' None.
    ''' </summary>
    Public Enum KeyAccess
        None = 0
        QueryValue = 1
        SetValue = 2
        CreateSubKey = 4
        EnumerateSubKeys = 8
        Notify = 16
        CreateLink = 32
    End Enum

    ''' <summary>
    ''' Value type codes passed to the API; StringKey is the only one written, and GetValue starts
    ''' its query with NoKey.
    ''' </summary>
    Public Enum KeyType
        NoKey = 0
        StringKey = 1
        DwordKey = 4
    End Enum

    Public Enum RootKey
        ClassesRoot = &H80000000
        CurrentUser = &H80000001
        LocalMachine = &H80000002
        Users = &H80000003
    End Enum

    '--------------------------------------------------------------------------------
    Private Sub New()
    End Sub

    '--------------------------------------------------------------------------------
    ' Gets a string from the specified hive and key.
    '
    Public Shared Function GetString(ByVal rootKey As RootKey, _
                                       ByVal keyName As String, _
                                       ByVal valueName As String _
                                       ) As String

        ' Stays empty when the value is missing or zero-length, or when any step throws, because
        ' the Catch below swallows the error.
        Dim mystring As String = ""

        Try
            Dim mydwordbytes As Byte() = GetValue(rootKey, keyName, valueName)

            If mydwordbytes IsNot Nothing Then
                ' Decodes every byte the registry reported as UTF-16, two bytes per character, so
                ' a 10-byte value yields 5 characters.
                mystring = Encoding.Unicode.GetString(mydwordbytes, 0, mydwordbytes.Length)
            End If
        Catch
        End Try

        Return mystring

    End Function

    '--------------------------------------------------------------------------------
    ' Gets an int from the specified hive and key.
    '
    Public Shared Function GetInt(ByVal rootKey As RootKey, _
                                       ByVal keyName As String, _
                                       ByVal valueName As String _
                                       ) As Integer

        ' Zero is returned both for a missing value and after any failure, so callers can't tell
        ' these cases apart from a stored zero.
        Dim myint As Integer = 0

        Try
            Dim mydwordbytes As Byte() = GetValue(rootKey, keyName, valueName)

            If mydwordbytes IsNot Nothing Then
                ' Reads the first four bytes only; a buffer shorter than that makes ToInt32 throw,
                ' and the swallowed exception leaves the result at 0.
                myint = System.BitConverter.ToInt32(mydwordbytes, 0)
            End If
        Catch
        End Try

        Return myint

    End Function

    '--------------------------------------------------------------------------------
    ' Gets the value from the specified hive and key.
    '
    Private Shared Function GetValue(ByVal rootKey As RootKey, _
                                     ByVal keyName As String, _
                                     ByVal valueName As String) As Byte()
        Dim mydword As Byte() = Nothing
        ' Stays 0 unless the open succeeds, and the Finally block relies on this to decide whether
        ' there is a handle to close.
        Dim hKey As Integer = 0

        Try
            If WinApi.RegOpenKeyEx(rootKey, keyName, 0, 0, hKey) = ERROR_SUCCESS Then

                Dim myType As Integer = KeyType.NoKey
                Dim myLen As Integer = 0

                ' This first call has no data buffer, so it only fills myLen with the size of the
                ' value in bytes; a length of zero means there is nothing to fetch.
                WinApi.RegQueryValueEx(hKey, valueName, 0, myType, Nothing, myLen)

                If myLen <> 0 Then
                    ' An upper bound of myLen - 1 gives exactly myLen bytes; for example, a length
                    ' of 8 produces indices 0 to 7.
                    mydword = New Byte(myLen - 1) {}
                    WinApi.RegQueryValueEx(hKey, valueName, 0, myType, mydword, myLen)
                End If
            End If

        Finally

            ' Runs even if a query throws, so the handle is closed on every path where the open
            ' succeeded.
            If hKey <> 0 Then WinApi.RegCloseKey(hKey)

        End Try

        Return mydword

    End Function

    '--------------------------------------------------------------------------------
    Public Shared Function SetString(ByVal rootKey As RootKey, _
                                      ByVal keyName As String, _
                                      ByVal valueName As String, _
                                      ByVal stringData As String) As Integer

        Dim mykey As IntPtr = IntPtr.Zero
        Dim myKeyHandle As Integer = 0

        Try
            ' On success myKeyHandle holds the open key, and the create branch below is skipped.
            Dim myret As Integer = WinApi.RegOpenKeyEx(Registry.RootKey.LocalMachine, keyName, 0, 0, myKeyHandle)
            If myret <> ERROR_SUCCESS Then

                WinApi.RegCreateKeyEx(Registry.RootKey.LocalMachine, keyName, 0, Nothing, 0, KeyAccess.None, IntPtr.Zero, mykey, 0)
                ' Converting the created handle into myKeyHandle means the set and close steps use
                ' the same variable whichever branch ran.
                myKeyHandle = mykey.ToInt32()
            End If

            ' Encoding.Unicode uses two bytes per character, so "abc" becomes 6 bytes, and no
            ' terminator is appended.
            Dim mybytes As Byte() = Encoding.Unicode.GetBytes(stringData)
            ' The caller gets the raw status code from the set call, with ERROR_SUCCESS meaning
            ' the value was written.
            SetString = WinApi.RegSetValueEx(myKeyHandle, valueName, 0, KeyType.StringKey, mybytes, mybytes.Length)

        Finally

            ' close the key
            If IntPtr.Zero.ToInt32() <> myKeyHandle Then WinApi.RegCloseKey(myKeyHandle)

        End Try

    End Function

    '--------------------------------------------------------------------------------
    Public Function CreateKey(ByVal keyName As String) As Integer

        Dim hKey As System.IntPtr = IntPtr.Zero
        Dim lngResult As Integer = 0

        Try
            ' lngResult receives the disposition output, but only the status code is returned.
            CreateKey = WinApi.RegCreateKeyEx(RootKey.LocalMachine, keyName, 0, Nothing, _
                                              0, Registry.KeyAccess.None, IntPtr.Zero, hKey, lngResult)

        Finally
            ' The created key's handle is closed immediately, so the method leaves no open handle
            ' behind.
            If IntPtr.Zero.ToInt32() <> hKey.ToInt32() Then WinApi.RegCloseKey(hKey.ToInt32())
        End Try

    End Function

End Class
