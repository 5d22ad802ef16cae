' Shows the about screen and lets the user enter a licence key, using the Licence class for both
' the current licence state and key validation. Load sets the key box and OK button from that
' state, and the text handlers enable OK only while the box holds text. OK records each submitted
' key in msLastKeyChecked, so closing under an expired licence can first try a key that has not
' been submitted yet. Closing shows ParentForm again, and the help menu opens a page through a
' native process call.
Partial Public Class frmAbout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts empty, which never equals a non-empty entry, so any typed key counts as unchecked
    ''' until OK has run on it.
    ''' </summary>
    Private msLastKeyChecked As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private moParentForm As System.Windows.Forms.Form

    ''' <summary>
    ''' OnClosed shows this form again, so the caller should set it before showing the about screen.
    ''' </summary>
    Public Property ParentForm() As System.Windows.Forms.Form
        Get
            Return moParentForm
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            moParentForm = value
        End Set
    End Property

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' An open licence leaves nothing to enter, so the box shows "Licenced" and is locked.
        ' Otherwise OK stays off until text is typed.
        If Licence.LicenceType = Licence.eLicenceType.Open Then

            txtLicKey.Enabled = False
            txtLicKey.Text = "Licenced"
            lblLicKey.ForeColor = Drawing.Color.Black
            cmdOk.Enabled = False

        Else

            lblLicKey.ForeColor = Drawing.Color.Blue
            txtLicKey.Enabled = True
            cmdOk.Enabled = False

        End If

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' A valid key gives the same locked state that Load shows for an open licence. A rejected
        ' key leaves the fields editable.
        If Licence.ValidateLicenceKey(txtLicKey.Text) = True Then

            txtLicKey.Enabled = False
            txtLicKey.Text = "Licenced"
            lblLicKey.ForeColor = Drawing.Color.Black
            cmdOk.Enabled = False
        End If

        ' The key is recorded even when it fails, so closing does not retry a key already
        ' rejected.
        msLastKeyChecked = txtLicKey.Text

    End Sub

    Private Sub txtLicKey_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLicKey.Validating
        cmdOk.Enabled = txtLicKey.Text.Length > 0
    End Sub

    Private Sub txtLicKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicKey.TextChanged
        cmdOk.Enabled = txtLicKey.Text.Length > 0
    End Sub

    Private Sub frmAbout_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Licence.LicenceType = Licence.eLicenceType.Expired Then

            ' For example, a typed key that was never submitted is validated on close, while an
            ' empty box or a key already tried shows the warning.
            If txtLicKey.Text.Length > 0 AndAlso msLastKeyChecked <> txtLicKey.Text Then
                cmdOk_Click(sender, e)
            Else
                MsgBox("You have exceeded the number of times you are allowed to run this application." & vbCrLf & vbCrLf & "Please visit www.vendor.example to purchase a valid licence key for continued use.", MsgBoxStyle.Exclamation, "Demo Expired")
            End If


        End If
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)

        ' If no parent form was assigned, the null access jumps to Proc_Exit, so closing still
        ' completes.
        On Error GoTo Proc_Exit

        Me.ParentForm.Visible = True
Proc_Exit:
    End Sub

    ''' <summary>
    ''' pi receives the new process and thread handles and ids.
    ''' </summary>
    Public Declare Function CreateProcess Lib "CoreDll.dll" (ByVal imageName As String _
    , ByVal cmdLine As String, ByVal lpProcessAttributes As IntPtr _
    , ByVal lpThreadAttributes As IntPtr, ByVal boolInheritHandles As Integer _
    , ByVal dwCreationFlags As Integer, ByVal lpEnvironment As IntPtr _
    , ByVal lpszCurrentDir As IntPtr, ByVal si() As Byte _
    , ByVal pi As ProcessInfo) As Integer

    Private Sub mnuHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp.Click

        Dim oPI As New ProcessInfo
        Dim creationFlags As Integer = 0
        Dim sProgram As String
        Dim ahReturn As Integer
        Dim bStartInfo(128) As Byte

        sProgram = "iexplore.exe"

        ' Starts the browser with the help page path under the application folder as its command
        ' line.
        ahReturn = CreateProcess(sProgram, AvailableSongs.AppPath & "/About Screen.htm", _
                IntPtr.Zero, IntPtr.Zero, 0, creationFlags, IntPtr.Zero, _
                IntPtr.Zero, bStartInfo, oPI)

    End Sub

    ''' <summary>
    ''' Sequential layout keeps the fields in declaration order to match the native structure that
    ''' CreateProcess fills in.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> _
    Public Class ProcessInfo
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public ProcessId As Integer
        Public ThreadId As Integer
    End Class


End Class
