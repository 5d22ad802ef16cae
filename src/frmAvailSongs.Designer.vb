Partial Class frmAvailSongs
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAvailSongs))
        Me.lstSongs = New System.Windows.Forms.ListBox()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.mnuAddToPlayList = New System.Windows.Forms.MenuItem()
        Me.mnuShowDetails = New System.Windows.Forms.MenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuSongNew = New System.Windows.Forms.MenuItem()
        Me.mnuSongEdit = New System.Windows.Forms.MenuItem()
        Me.mnuSongDelete = New System.Windows.Forms.MenuItem()
        Me.mnuLicenceSeparator = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.mnuPlayList = New System.Windows.Forms.MenuItem()
        Me.mnuPlayListAdd = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.mnuPlayListShow = New System.Windows.Forms.MenuItem()
        Me.picAddSongOverlay = New System.Windows.Forms.PictureBox()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        '
        'lstSongs
        '
        Me.lstSongs.ContextMenu = Me.ContextMenu1
        Me.lstSongs.Location = New System.Drawing.Point(2, 4)
        Me.lstSongs.Size = New System.Drawing.Size(236, 262)
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.Add(Me.mnuAddToPlayList)
        Me.ContextMenu1.MenuItems.Add(Me.mnuShowDetails)
        '
        'mnuAddToPlayList
        '
        Me.mnuAddToPlayList.Text = "Add to Play List"
        '
        'mnuShowDetails
        '
        Me.mnuShowDetails.Text = "Edit Song"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem10)
        Me.MainMenu1.MenuItems.Add(Me.mnuPlayList)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem2)
        Me.MainMenu1.MenuItems.Add(Me.mnuHelp)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.mnuSongNew)
        Me.MenuItem1.MenuItems.Add(Me.mnuSongEdit)
        Me.MenuItem1.MenuItems.Add(Me.mnuSongDelete)
        Me.MenuItem1.MenuItems.Add(Me.mnuLicenceSeparator)
        Me.MenuItem1.MenuItems.Add(Me.mnuAbout)
        Me.MenuItem1.Text = "Songs"
        '
        'mnuSongNew
        '
        Me.mnuSongNew.Text = "New"
        '
        'mnuSongEdit
        '
        Me.mnuSongEdit.Text = "Edit"
        '
        'mnuSongDelete
        '
        Me.mnuSongDelete.Text = "Delete"
        '
        'mnuLicenceSeparator
        '
        Me.mnuLicenceSeparator.Text = "-"
        '
        'mnuHelp
        '
        Me.mnuHelp.Text = "Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About"
        '
        'MenuItem10
        '
        Me.MenuItem10.Enabled = False
        Me.MenuItem10.Text = "|"
        '
        'mnuPlayList
        '
        Me.mnuPlayList.MenuItems.Add(Me.mnuPlayListAdd)
        Me.mnuPlayList.MenuItems.Add(Me.MenuItem7)
        Me.mnuPlayList.MenuItems.Add(Me.mnuPlayListShow)
        Me.mnuPlayList.Text = "Play List"
        '
        'mnuPlayListAdd
        '
        Me.mnuPlayListAdd.Text = "Add to Play List"
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "-"
        '
        'mnuPlayListShow
        '
        Me.mnuPlayListShow.Text = "Show Play List"
        '
        'picAddSongOverlay
        '
        Me.picAddSongOverlay.Image = CType(resources.GetObject("picAddSongOverlay.Image"), System.Drawing.Image)
        Me.picAddSongOverlay.Location = New System.Drawing.Point(3, 5)
        Me.picAddSongOverlay.Size = New System.Drawing.Size(234, 252)
        Me.picAddSongOverlay.Visible = False
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = False
        Me.MenuItem2.Text = "|"
        '
        'frmAvailSongs
        '
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(240, 272)
        Me.Controls.Add(Me.picAddSongOverlay)
        Me.Controls.Add(Me.lstSongs)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Text = "Click Track"

    End Sub
    Friend WithEvents lstSongs As System.Windows.Forms.ListBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSongNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSongEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSongDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPlayListShow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPlayListAdd As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddToPlayList As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowDetails As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLicenceSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPlayList As System.Windows.Forms.MenuItem
    Friend WithEvents picAddSongOverlay As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem

End Class
