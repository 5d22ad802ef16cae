Partial Public Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLicKey As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblLicKey As System.Windows.Forms.Label
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.lblVersion = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtLicKey = New System.Windows.Forms.TextBox
        Me.lblLicKey = New System.Windows.Forms.Label
        Me.cmdOk = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(81, 80)
        Me.lblVersion.Size = New System.Drawing.Size(75, 15)
        Me.lblVersion.Text = "Version 1.1.0"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(57, 98)
        Me.Label2.Size = New System.Drawing.Size(122, 15)
        Me.Label2.Text = "Copyright © 2005"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(14, 145)
        Me.Label3.Size = New System.Drawing.Size(222, 124)
        Me.Label3.Text = "Warning:  This computer program is protected by copyright law and international t" & _
            "reaties.  Unathorised reproduction or distribution of this program, or portion o" & _
            "f it, may result in severe civil and criminal penalties, and will be prosecuted " & _
            "to the maximum extent possible under law."
        '
        'txtLicKey
        '
        Me.txtLicKey.Location = New System.Drawing.Point(84, 123)
        Me.txtLicKey.MaxLength = 8
        Me.txtLicKey.Size = New System.Drawing.Size(93, 20)
        Me.txtLicKey.Text = ""
        '
        'lblLicKey
        '
        Me.lblLicKey.ForeColor = System.Drawing.Color.Blue
        Me.lblLicKey.Location = New System.Drawing.Point(15, 126)
        Me.lblLicKey.Size = New System.Drawing.Size(68, 20)
        Me.lblLicKey.Text = "Licence Key"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(184, 123)
        Me.cmdOk.Size = New System.Drawing.Size(38, 22)
        Me.cmdOk.Text = "Ok"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 2)
        Me.PictureBox1.Size = New System.Drawing.Size(234, 77)
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuHelp)
        '
        'mnuHelp
        '
        Me.mnuHelp.Text = "Help"
        '
        'frmAbout
        '
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(240, 271)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.txtLicKey)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblLicKey)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "About                         Click Track"

    End Sub

End Class
