Partial Class frmTempo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtArtistSong As System.Windows.Forms.TextBox
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents imgListBeats As System.Windows.Forms.ImageList
    Friend WithEvents lblArtistSong As System.Windows.Forms.Label
    Friend WithEvents lblTapTempo As System.Windows.Forms.Label
    Friend WithEvents pnlTapTempo As System.Windows.Forms.Panel
    Friend WithEvents pnlLights As System.Windows.Forms.Panel
    Friend WithEvents picBeat2 As System.Windows.Forms.PictureBox
    Friend WithEvents picBeat3 As System.Windows.Forms.PictureBox
    Friend WithEvents picBeat4 As System.Windows.Forms.PictureBox
    Friend WithEvents picBeat1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents lblBPM As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents imgAttach As System.Windows.Forms.ImageList
    Friend WithEvents picAttach As System.Windows.Forms.PictureBox
    Friend WithEvents cmdPlay As System.Windows.Forms.Button
    Friend WithEvents picLoop As System.Windows.Forms.PictureBox
    Friend WithEvents imgLoop As System.Windows.Forms.ImageList
    Friend WithEvents nbrBPM As TempoUpDown
    Friend WithEvents txtBPM As System.Windows.Forms.TextBox
    Friend WithEvents pnlPage2Ctls As System.Windows.Forms.Panel
    Friend WithEvents pnlPageSelector2 As System.Windows.Forms.Panel
    Friend WithEvents lblPageNbr2 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents picNewH As System.Windows.Forms.PictureBox
    Friend WithEvents picNewG As System.Windows.Forms.PictureBox
    Friend WithEvents picNewF As System.Windows.Forms.PictureBox
    Friend WithEvents picNewE As System.Windows.Forms.PictureBox
    Friend WithEvents pnlE As System.Windows.Forms.Panel
    Friend WithEvents pnlH As System.Windows.Forms.Panel
    Friend WithEvents pnlG As System.Windows.Forms.Panel
    Friend WithEvents pnlF As System.Windows.Forms.Panel
    Friend WithEvents pnlPage1Ctls As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents picNewD As System.Windows.Forms.PictureBox
    Friend WithEvents picNewC As System.Windows.Forms.PictureBox
    Friend WithEvents picNewB As System.Windows.Forms.PictureBox
    Friend WithEvents picNewA As System.Windows.Forms.PictureBox
    Friend WithEvents pnlA As System.Windows.Forms.Panel
    Friend WithEvents pnlD As System.Windows.Forms.Panel
    Friend WithEvents pnlC As System.Windows.Forms.Panel
    Friend WithEvents pnlB As System.Windows.Forms.Panel
    Friend WithEvents pnlPageSelector As System.Windows.Forms.Panel
    Friend WithEvents lblPageNbr As System.Windows.Forms.Label
    Friend WithEvents picHelp As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTempo))

        Me.pnlTapTempo = New System.Windows.Forms.Panel
        Me.lblTapTempo = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.nbrBPM = New TempoUpDown
        Me.txtArtistSong = New System.Windows.Forms.TextBox
        Me.lblArtistSong = New System.Windows.Forms.Label
        Me.cmdNext = New System.Windows.Forms.Button
        Me.imgListBeats = New System.Windows.Forms.ImageList
        Me.pnlLights = New System.Windows.Forms.Panel
        Me.picBeat2 = New System.Windows.Forms.PictureBox
        Me.picBeat3 = New System.Windows.Forms.PictureBox
        Me.picBeat4 = New System.Windows.Forms.PictureBox
        Me.picBeat1 = New System.Windows.Forms.PictureBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.lblBPM = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.picAttach = New System.Windows.Forms.PictureBox
        Me.imgAttach = New System.Windows.Forms.ImageList
        Me.cmdPlay = New System.Windows.Forms.Button
        Me.picLoop = New System.Windows.Forms.PictureBox
        Me.imgLoop = New System.Windows.Forms.ImageList
        Me.txtBPM = New System.Windows.Forms.TextBox
        Me.pnlPage2Ctls = New System.Windows.Forms.Panel
        Me.pnlPageSelector2 = New System.Windows.Forms.Panel
        Me.lblPageNbr2 = New System.Windows.Forms.Label
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.picNewH = New System.Windows.Forms.PictureBox
        Me.picNewG = New System.Windows.Forms.PictureBox
        Me.picNewF = New System.Windows.Forms.PictureBox
        Me.picNewE = New System.Windows.Forms.PictureBox
        Me.pnlE = New System.Windows.Forms.Panel
        Me.pnlH = New System.Windows.Forms.Panel
        Me.pnlG = New System.Windows.Forms.Panel
        Me.pnlF = New System.Windows.Forms.Panel
        Me.pnlPage1Ctls = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.picNewD = New System.Windows.Forms.PictureBox
        Me.picNewC = New System.Windows.Forms.PictureBox
        Me.picNewB = New System.Windows.Forms.PictureBox
        Me.picNewA = New System.Windows.Forms.PictureBox
        Me.pnlA = New System.Windows.Forms.Panel
        Me.pnlD = New System.Windows.Forms.Panel
        Me.pnlC = New System.Windows.Forms.Panel
        Me.pnlB = New System.Windows.Forms.Panel
        Me.pnlPageSelector = New System.Windows.Forms.Panel
        Me.lblPageNbr = New System.Windows.Forms.Label
        Me.picHelp = New System.Windows.Forms.PictureBox
        '
        'pnlTapTempo
        '
        Me.pnlTapTempo.BackColor = System.Drawing.Color.LightGreen
        Me.pnlTapTempo.Controls.Add(Me.lblTapTempo)
        Me.pnlTapTempo.Location = New System.Drawing.Point(4, 2)
        Me.pnlTapTempo.Size = New System.Drawing.Size(145, 27)
        '
        'lblTapTempo
        '
        Me.lblTapTempo.Location = New System.Drawing.Point(-6, 6)
        Me.lblTapTempo.Size = New System.Drawing.Size(153, 14)
        Me.lblTapTempo.Text = "Tap here to set tempo"
        Me.lblTapTempo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'nbrBPM
        '
        Me.nbrBPM.Location = New System.Drawing.Point(154, 31)
        Me.nbrBPM.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nbrBPM.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nbrBPM.Size = New System.Drawing.Size(55, 20)
        Me.nbrBPM.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'txtArtistSong
        '
        Me.txtArtistSong.BackColor = System.Drawing.Color.White
        Me.txtArtistSong.Location = New System.Drawing.Point(71, 56)
        Me.txtArtistSong.Size = New System.Drawing.Size(165, 20)
        Me.txtArtistSong.Text = ""
        '
        'lblArtistSong
        '
        Me.lblArtistSong.Location = New System.Drawing.Point(3, 59)
        Me.lblArtistSong.Text = "Artist/Song"
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(54, 31)
        Me.cmdNext.Size = New System.Drawing.Size(46, 22)
        Me.cmdNext.Text = "Next"
        '
        'imgListBeats
        '
        Me.imgListBeats.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.imgListBeats.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.imgListBeats.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.imgListBeats.ImageSize = New System.Drawing.Size(20, 20)
        '
        'pnlLights
        '
        Me.pnlLights.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlLights.Controls.Add(Me.picBeat2)
        Me.pnlLights.Controls.Add(Me.picBeat3)
        Me.pnlLights.Controls.Add(Me.picBeat4)
        Me.pnlLights.Controls.Add(Me.picBeat1)
        Me.pnlLights.Location = New System.Drawing.Point(4, 2)
        Me.pnlLights.Size = New System.Drawing.Size(146, 27)
        '
        'picBeat2
        '
        Me.picBeat2.Image = CType(resources.GetObject("picBeat2.Image"), System.Drawing.Image)
        Me.picBeat2.Location = New System.Drawing.Point(27, 3)
        Me.picBeat2.Size = New System.Drawing.Size(20, 20)
        '
        'picBeat3
        '
        Me.picBeat3.Image = CType(resources.GetObject("picBeat3.Image"), System.Drawing.Image)
        Me.picBeat3.Location = New System.Drawing.Point(51, 3)
        Me.picBeat3.Size = New System.Drawing.Size(20, 20)
        '
        'picBeat4
        '
        Me.picBeat4.Image = CType(resources.GetObject("picBeat4.Image"), System.Drawing.Image)
        Me.picBeat4.Location = New System.Drawing.Point(75, 3)
        Me.picBeat4.Size = New System.Drawing.Size(20, 20)
        '
        'picBeat1
        '
        Me.picBeat1.Image = CType(resources.GetObject("picBeat1.Image"), System.Drawing.Image)
        Me.picBeat1.Location = New System.Drawing.Point(3, 3)
        Me.picBeat1.Size = New System.Drawing.Size(20, 20)
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(104, 31)
        Me.cmdSave.Size = New System.Drawing.Size(45, 22)
        Me.cmdSave.Text = "Save"
        '
        'lblBPM
        '
        Me.lblBPM.Location = New System.Drawing.Point(207, 34)
        Me.lblBPM.Size = New System.Drawing.Size(29, 13)
        Me.lblBPM.Text = "BPM"
        Me.lblBPM.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'picAttach
        '
        Me.picAttach.Image = CType(resources.GetObject("picAttach.Image"), System.Drawing.Image)
        Me.picAttach.Location = New System.Drawing.Point(161, 7)
        Me.picAttach.Size = New System.Drawing.Size(16, 17)
        '
        'imgAttach
        '
        Me.imgAttach.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.imgAttach.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.imgAttach.ImageSize = New System.Drawing.Size(13, 17)
        '
        'cmdPlay
        '
        Me.cmdPlay.Location = New System.Drawing.Point(4, 31)
        Me.cmdPlay.Size = New System.Drawing.Size(46, 22)
        Me.cmdPlay.Text = "Play"
        '
        'picLoop
        '
        Me.picLoop.Image = CType(resources.GetObject("picLoop.Image"), System.Drawing.Image)
        Me.picLoop.Location = New System.Drawing.Point(186, 7)
        Me.picLoop.Size = New System.Drawing.Size(16, 17)
        '
        'imgLoop
        '
        Me.imgLoop.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.imgLoop.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.imgLoop.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.imgLoop.ImageSize = New System.Drawing.Size(16, 16)
        '
        'txtBPM
        '
        Me.txtBPM.BackColor = System.Drawing.Color.White
        Me.txtBPM.Location = New System.Drawing.Point(154, 31)
        Me.txtBPM.Size = New System.Drawing.Size(29, 20)
        Me.txtBPM.Text = ""
        '
        'pnlPage2Ctls
        '
        Me.pnlPage2Ctls.Controls.Add(Me.pnlPageSelector2)
        Me.pnlPage2Ctls.Controls.Add(Me.Panel8)
        Me.pnlPage2Ctls.Controls.Add(Me.Panel7)
        Me.pnlPage2Ctls.Controls.Add(Me.Panel6)
        Me.pnlPage2Ctls.Controls.Add(Me.Panel5)
        Me.pnlPage2Ctls.Controls.Add(Me.picNewH)
        Me.pnlPage2Ctls.Controls.Add(Me.picNewG)
        Me.pnlPage2Ctls.Controls.Add(Me.picNewF)
        Me.pnlPage2Ctls.Controls.Add(Me.picNewE)
        Me.pnlPage2Ctls.Controls.Add(Me.pnlE)
        Me.pnlPage2Ctls.Controls.Add(Me.pnlH)
        Me.pnlPage2Ctls.Controls.Add(Me.pnlG)
        Me.pnlPage2Ctls.Controls.Add(Me.pnlF)
        Me.pnlPage2Ctls.Location = New System.Drawing.Point(0, 76)
        Me.pnlPage2Ctls.Size = New System.Drawing.Size(244, 209)
        '
        'pnlPageSelector2
        '
        Me.pnlPageSelector2.Controls.Add(Me.lblPageNbr2)
        Me.pnlPageSelector2.Location = New System.Drawing.Point(176, 0)
        Me.pnlPageSelector2.Size = New System.Drawing.Size(60, 15)
        '
        'lblPageNbr2
        '
        Me.lblPageNbr2.Size = New System.Drawing.Size(60, 15)
        Me.lblPageNbr2.Text = "Page 2"
        Me.lblPageNbr2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Label8)
        Me.Panel8.Location = New System.Drawing.Point(3, 150)
        Me.Panel8.Size = New System.Drawing.Size(70, 15)
        '
        'Label8
        '
        Me.Label8.Size = New System.Drawing.Size(71, 14)
        Me.Label8.Text = "Outro"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label7)
        Me.Panel7.Location = New System.Drawing.Point(3, 100)
        Me.Panel7.Size = New System.Drawing.Size(70, 15)
        '
        'Label7
        '
        Me.Label7.Size = New System.Drawing.Size(71, 14)
        Me.Label7.Text = "Instrumental"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label6)
        Me.Panel6.Location = New System.Drawing.Point(3, 50)
        Me.Panel6.Size = New System.Drawing.Size(70, 15)
        '
        'Label6
        '
        Me.Label6.Size = New System.Drawing.Size(71, 14)
        Me.Label6.Text = "Bridge"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Location = New System.Drawing.Point(3, 0)
        Me.Panel5.Size = New System.Drawing.Size(70, 15)
        '
        'Label5
        '
        Me.Label5.Size = New System.Drawing.Size(71, 14)
        Me.Label5.Text = "Chorus"
        '
        'picNewH
        '
        Me.picNewH.Image = CType(resources.GetObject("picNewH.Image"), System.Drawing.Image)
        Me.picNewH.Location = New System.Drawing.Point(5, 175)
        Me.picNewH.Size = New System.Drawing.Size(16, 16)
        '
        'picNewG
        '
        Me.picNewG.Image = CType(resources.GetObject("picNewG.Image"), System.Drawing.Image)
        Me.picNewG.Location = New System.Drawing.Point(5, 125)
        Me.picNewG.Size = New System.Drawing.Size(16, 16)
        '
        'picNewF
        '
        Me.picNewF.Image = CType(resources.GetObject("picNewF.Image"), System.Drawing.Image)
        Me.picNewF.Location = New System.Drawing.Point(5, 75)
        Me.picNewF.Size = New System.Drawing.Size(16, 16)
        '
        'picNewE
        '
        Me.picNewE.Image = CType(resources.GetObject("picNewE.Image"), System.Drawing.Image)
        Me.picNewE.Location = New System.Drawing.Point(5, 25)
        Me.picNewE.Size = New System.Drawing.Size(16, 16)
        '
        'pnlE
        '
        Me.pnlE.BackColor = System.Drawing.Color.White
        Me.pnlE.Location = New System.Drawing.Point(22, 16)
        Me.pnlE.Size = New System.Drawing.Size(214, 34)
        Me.pnlE.Visible = False
        '
        'pnlH
        '
        Me.pnlH.BackColor = System.Drawing.Color.White
        Me.pnlH.Location = New System.Drawing.Point(22, 166)
        Me.pnlH.Size = New System.Drawing.Size(214, 34)
        Me.pnlH.Visible = False
        '
        'pnlG
        '
        Me.pnlG.BackColor = System.Drawing.Color.White
        Me.pnlG.Location = New System.Drawing.Point(22, 116)
        Me.pnlG.Size = New System.Drawing.Size(214, 34)
        Me.pnlG.Visible = False
        '
        'pnlF
        '
        Me.pnlF.BackColor = System.Drawing.Color.White
        Me.pnlF.Location = New System.Drawing.Point(22, 66)
        Me.pnlF.Size = New System.Drawing.Size(214, 34)
        Me.pnlF.Visible = False
        '
        'pnlPage1Ctls
        '
        Me.pnlPage1Ctls.Controls.Add(Me.Panel4)
        Me.pnlPage1Ctls.Controls.Add(Me.Panel3)
        Me.pnlPage1Ctls.Controls.Add(Me.Panel2)
        Me.pnlPage1Ctls.Controls.Add(Me.Panel1)
        Me.pnlPage1Ctls.Controls.Add(Me.picNewD)
        Me.pnlPage1Ctls.Controls.Add(Me.picNewC)
        Me.pnlPage1Ctls.Controls.Add(Me.picNewB)
        Me.pnlPage1Ctls.Controls.Add(Me.picNewA)
        Me.pnlPage1Ctls.Controls.Add(Me.pnlA)
        Me.pnlPage1Ctls.Controls.Add(Me.pnlD)
        Me.pnlPage1Ctls.Controls.Add(Me.pnlC)
        Me.pnlPage1Ctls.Controls.Add(Me.pnlB)
        Me.pnlPage1Ctls.Controls.Add(Me.pnlPageSelector)
        Me.pnlPage1Ctls.Location = New System.Drawing.Point(0, 76)
        Me.pnlPage1Ctls.Size = New System.Drawing.Size(244, 209)
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Location = New System.Drawing.Point(3, 150)
        Me.Panel4.Size = New System.Drawing.Size(70, 15)
        '
        'Label4
        '
        Me.Label4.Size = New System.Drawing.Size(71, 14)
        Me.Label4.Text = "Chorus"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Location = New System.Drawing.Point(3, 100)
        Me.Panel3.Size = New System.Drawing.Size(70, 15)
        '
        'Label3
        '
        Me.Label3.Size = New System.Drawing.Size(71, 14)
        Me.Label3.Text = "Pre Chorus"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Location = New System.Drawing.Point(3, 50)
        Me.Panel2.Size = New System.Drawing.Size(70, 15)
        '
        'Label2
        '
        Me.Label2.Size = New System.Drawing.Size(71, 14)
        Me.Label2.Text = "Verse"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(3, 0)
        Me.Panel1.Size = New System.Drawing.Size(70, 15)
        '
        'Label1
        '
        Me.Label1.Size = New System.Drawing.Size(71, 14)
        Me.Label1.Text = "Intro"
        '
        'picNewD
        '
        Me.picNewD.Image = CType(resources.GetObject("picNewD.Image"), System.Drawing.Image)
        Me.picNewD.Location = New System.Drawing.Point(5, 175)
        Me.picNewD.Size = New System.Drawing.Size(16, 16)
        '
        'picNewC
        '
        Me.picNewC.Image = CType(resources.GetObject("picNewC.Image"), System.Drawing.Image)
        Me.picNewC.Location = New System.Drawing.Point(5, 125)
        Me.picNewC.Size = New System.Drawing.Size(16, 16)
        '
        'picNewB
        '
        Me.picNewB.Image = CType(resources.GetObject("picNewB.Image"), System.Drawing.Image)
        Me.picNewB.Location = New System.Drawing.Point(5, 75)
        Me.picNewB.Size = New System.Drawing.Size(16, 16)
        '
        'picNewA
        '
        Me.picNewA.Image = CType(resources.GetObject("picNewA.Image"), System.Drawing.Image)
        Me.picNewA.Location = New System.Drawing.Point(5, 25)
        Me.picNewA.Size = New System.Drawing.Size(16, 16)
        '
        'pnlA
        '
        Me.pnlA.BackColor = System.Drawing.Color.White
        Me.pnlA.Location = New System.Drawing.Point(22, 16)
        Me.pnlA.Size = New System.Drawing.Size(214, 34)
        Me.pnlA.Visible = False
        '
        'pnlD
        '
        Me.pnlD.BackColor = System.Drawing.Color.White
        Me.pnlD.Location = New System.Drawing.Point(22, 166)
        Me.pnlD.Size = New System.Drawing.Size(214, 34)
        Me.pnlD.Visible = False
        '
        'pnlC
        '
        Me.pnlC.BackColor = System.Drawing.Color.White
        Me.pnlC.Location = New System.Drawing.Point(22, 116)
        Me.pnlC.Size = New System.Drawing.Size(214, 34)
        Me.pnlC.Visible = False
        '
        'pnlB
        '
        Me.pnlB.BackColor = System.Drawing.Color.White
        Me.pnlB.Location = New System.Drawing.Point(22, 66)
        Me.pnlB.Size = New System.Drawing.Size(214, 34)
        Me.pnlB.Visible = False
        '
        'pnlPageSelector
        '
        Me.pnlPageSelector.Controls.Add(Me.lblPageNbr)
        Me.pnlPageSelector.Location = New System.Drawing.Point(176, 0)
        Me.pnlPageSelector.Size = New System.Drawing.Size(60, 15)
        '
        'lblPageNbr
        '
        Me.lblPageNbr.Size = New System.Drawing.Size(60, 15)
        Me.lblPageNbr.Text = "Page 1"
        Me.lblPageNbr.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'picHelp
        '
        Me.picHelp.Image = CType(resources.GetObject("picHelp.Image"), System.Drawing.Image)
        Me.picHelp.Location = New System.Drawing.Point(214, 5)
        Me.picHelp.Size = New System.Drawing.Size(23, 22)
        '
        'frmTempo
        '
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(242, 300)
        Me.Controls.Add(Me.picHelp)
        Me.Controls.Add(Me.txtBPM)
        Me.Controls.Add(Me.picLoop)
        Me.Controls.Add(Me.cmdPlay)
        Me.Controls.Add(Me.picAttach)
        Me.Controls.Add(Me.nbrBPM)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.txtArtistSong)
        Me.Controls.Add(Me.lblArtistSong)
        Me.Controls.Add(Me.lblBPM)
        Me.Controls.Add(Me.pnlTapTempo)
        Me.Controls.Add(Me.pnlLights)
        Me.Controls.Add(Me.pnlPage1Ctls)
        Me.Controls.Add(Me.pnlPage2Ctls)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Text = "Song Detail               Click Track"

    End Sub

End Class
