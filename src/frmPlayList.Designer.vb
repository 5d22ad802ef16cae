Partial Public Class frmPlayList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ParentForm.Visible = True
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lstSongs As System.Windows.Forms.ListBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuSongs As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMoveUp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMoveDown As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSongsRemove As System.Windows.Forms.MenuItem
    Friend WithEvents picMoveUp As System.Windows.Forms.PictureBox
    Friend WithEvents mnuSongsShowDetail As System.Windows.Forms.MenuItem
    Friend WithEvents imgUpDown As System.Windows.Forms.ImageList
    Friend WithEvents picMoveDown As System.Windows.Forms.PictureBox
    Friend WithEvents cmdPlay As System.Windows.Forms.Button
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPlayList As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOrder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPlayList))
        Me.lstSongs = New System.Windows.Forms.ListBox
        Me.mnuSongs = New System.Windows.Forms.ContextMenu
        Me.mnuSongsRemove = New System.Windows.Forms.MenuItem
        Me.mnuSongsShowDetail = New System.Windows.Forms.MenuItem
        Me.cmdPlay = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuPlayList = New System.Windows.Forms.MenuItem
        Me.mnuAdd = New System.Windows.Forms.MenuItem
        Me.mnuRemove = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuClearAll = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuOrder = New System.Windows.Forms.MenuItem
        Me.mnuMoveUp = New System.Windows.Forms.MenuItem
        Me.mnuMoveDown = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.picMoveUp = New System.Windows.Forms.PictureBox
        Me.picMoveDown = New System.Windows.Forms.PictureBox
        Me.imgUpDown = New System.Windows.Forms.ImageList
        '
        'lstSongs
        '
        Me.lstSongs.ContextMenu = Me.mnuSongs
        Me.lstSongs.Location = New System.Drawing.Point(2, 3)
        Me.lstSongs.Size = New System.Drawing.Size(236, 236)
        '
        'mnuSongs
        '
        Me.mnuSongs.MenuItems.Add(Me.mnuSongsRemove)
        Me.mnuSongs.MenuItems.Add(Me.mnuSongsShowDetail)
        '
        'mnuSongsRemove
        '
        Me.mnuSongsRemove.Text = "Remove Song"
        '
        'mnuSongsShowDetail
        '
        Me.mnuSongsShowDetail.Text = "Song Detail"
        '
        'cmdPlay
        '
        Me.cmdPlay.Location = New System.Drawing.Point(2, 237)
        Me.cmdPlay.Size = New System.Drawing.Size(60, 22)
        Me.cmdPlay.Text = "Detail"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuPlayList)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.mnuOrder)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem2)
        Me.MainMenu1.MenuItems.Add(Me.mnuHelp)
        '
        'mnuPlayList
        '
        Me.mnuPlayList.MenuItems.Add(Me.mnuAdd)
        Me.mnuPlayList.MenuItems.Add(Me.mnuRemove)
        Me.mnuPlayList.MenuItems.Add(Me.MenuItem5)
        Me.mnuPlayList.MenuItems.Add(Me.mnuClearAll)
        Me.mnuPlayList.Text = "Play List"
        '
        'mnuAdd
        '
        Me.mnuAdd.Text = "Add"
        '
        'mnuRemove
        '
        Me.mnuRemove.Text = "Remove"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "-"
        '
        'mnuClearAll
        '
        Me.mnuClearAll.Text = "Clear All"
        '
        'MenuItem1
        '
        Me.MenuItem1.Enabled = False
        Me.MenuItem1.Text = "|"
        '
        'mnuOrder
        '
        Me.mnuOrder.MenuItems.Add(Me.mnuMoveUp)
        Me.mnuOrder.MenuItems.Add(Me.mnuMoveDown)
        Me.mnuOrder.Text = "Order"
        '
        'mnuMoveUp
        '
        Me.mnuMoveUp.Text = "Move Song Up"
        '
        'mnuMoveDown
        '
        Me.mnuMoveDown.Text = "Move Song Down"
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = False
        Me.MenuItem2.Text = "|"
        '
        'mnuHelp
        '
        Me.mnuHelp.Text = "Help"
        '
        'picMoveUp
        '
        Me.picMoveUp.Image = CType(resources.GetObject("picMoveUp.Image"), System.Drawing.Image)
        Me.picMoveUp.Location = New System.Drawing.Point(206, 233)
        Me.picMoveUp.Size = New System.Drawing.Size(17, 19)
        '
        'picMoveDown
        '
        Me.picMoveDown.Image = CType(resources.GetObject("picMoveDown.Image"), System.Drawing.Image)
        Me.picMoveDown.Location = New System.Drawing.Point(222, 244)
        Me.picMoveDown.Size = New System.Drawing.Size(15, 21)
        '
        'imgUpDown
        '
        Me.imgUpDown.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.imgUpDown.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.imgUpDown.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.imgUpDown.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.imgUpDown.ImageSize = New System.Drawing.Size(16, 16)
        '
        'frmPlayList
        '
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(241, 264)
        Me.Controls.Add(Me.picMoveDown)
        Me.Controls.Add(Me.cmdPlay)
        Me.Controls.Add(Me.lstSongs)
        Me.Controls.Add(Me.picMoveUp)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "Play List                     Click Track"

    End Sub

End Class
