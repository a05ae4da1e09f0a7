Imports it.zenvozo.base

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNuovoPonte
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmNuovoPonte))
        Me.imlP = New System.Windows.Forms.ImageList(Me.components)
        Me.lblP = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblSF = New System.Windows.Forms.Label
        Me.LblA = New System.Windows.Forms.Label
        Me.LblT = New System.Windows.Forms.Label
        Me.lblBw = New System.Windows.Forms.Label
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.lblS1 = New System.Windows.Forms.Label
        Me.lblGF = New System.Windows.Forms.Label
        Me.lblSN = New System.Windows.Forms.Label
        Me.lblIWb = New System.Windows.Forms.Label
        Me.lblIWa = New System.Windows.Forms.Label
        Me.lblW1 = New System.Windows.Forms.Label
        Me.lblW = New System.Windows.Forms.Label
        Me.lblNF = New System.Windows.Forms.Label
        Me.lblCb = New System.Windows.Forms.Label
        Me.lblCa = New System.Windows.Forms.Label
        Me.cboCat = New System.Windows.Forms.ComboBox
        Me.lblB = New System.Windows.Forms.Label
        Me.lblR = New System.Windows.Forms.Label
        Me.lblIF = New System.Windows.Forms.Label
        Me.lblPP = New System.Windows.Forms.Label
        Me.lblS = New System.Windows.Forms.Label
        Me.lvwPonti = New System.Windows.Forms.ListView
        Me.imlPP = New System.Windows.Forms.ImageList(Me.components)
        Me.imlS = New System.Windows.Forms.ImageList(Me.components)
        Me.imlIF = New System.Windows.Forms.ImageList(Me.components)
        Me.imlR = New System.Windows.Forms.ImageList(Me.components)
        Me.imlB = New System.Windows.Forms.ImageList(Me.components)
        Me.imlSF = New System.Windows.Forms.ImageList(Me.components)
        Me.imlCa = New System.Windows.Forms.ImageList(Me.components)
        Me.imlCb = New System.Windows.Forms.ImageList(Me.components)
        Me.imlNF = New System.Windows.Forms.ImageList(Me.components)
        Me.imlW = New System.Windows.Forms.ImageList(Me.components)
        Me.imlIWa = New System.Windows.Forms.ImageList(Me.components)
        Me.imlIWb = New System.Windows.Forms.ImageList(Me.components)
        Me.imlGF = New System.Windows.Forms.ImageList(Me.components)
        Me.imlBw = New System.Windows.Forms.ImageList(Me.components)
        Me.imlA = New System.Windows.Forms.ImageList(Me.components)
        Me.imlT = New System.Windows.Forms.ImageList(Me.components)
        Me.imlSN = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlP
        '
        Me.imlP.ImageStream = CType(resources.GetObject("imlP.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlP.TransparentColor = System.Drawing.Color.Transparent
        Me.imlP.Images.SetKeyName(0, "P1.jpg")
        Me.imlP.Images.SetKeyName(1, "P2.jpg")
        '
        'lblP
        '
        Me.lblP.BackColor = System.Drawing.Color.Transparent
        Me.lblP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblP.Location = New System.Drawing.Point(567, 325)
        Me.lblP.Name = "lblP"
        Me.lblP.Size = New System.Drawing.Size(41, 42)
        Me.lblP.TabIndex = 1
        Me.lblP.Tag = "P"
        '
        'Panel2
        '
        Me.Panel2.BackgroundImage = CType(resources.GetObject("Panel2.BackgroundImage"), System.Drawing.Image)
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Panel2.Controls.Add(Me.lblSF)
        Me.Panel2.Controls.Add(Me.LblA)
        Me.Panel2.Controls.Add(Me.LblT)
        Me.Panel2.Controls.Add(Me.lblBw)
        Me.Panel2.Controls.Add(Me.btnAnnulla)
        Me.Panel2.Controls.Add(Me.lblS1)
        Me.Panel2.Controls.Add(Me.lblGF)
        Me.Panel2.Controls.Add(Me.lblSN)
        Me.Panel2.Controls.Add(Me.lblIWb)
        Me.Panel2.Controls.Add(Me.lblIWa)
        Me.Panel2.Controls.Add(Me.lblW1)
        Me.Panel2.Controls.Add(Me.lblW)
        Me.Panel2.Controls.Add(Me.lblNF)
        Me.Panel2.Controls.Add(Me.lblCb)
        Me.Panel2.Controls.Add(Me.lblCa)
        Me.Panel2.Controls.Add(Me.cboCat)
        Me.Panel2.Controls.Add(Me.lblB)
        Me.Panel2.Controls.Add(Me.lblR)
        Me.Panel2.Controls.Add(Me.lblIF)
        Me.Panel2.Controls.Add(Me.lblPP)
        Me.Panel2.Controls.Add(Me.lblS)
        Me.Panel2.Controls.Add(Me.lblP)
        Me.Panel2.Location = New System.Drawing.Point(12, 10)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(765, 489)
        Me.Panel2.TabIndex = 4
        '
        'lblSF
        '
        Me.lblSF.BackColor = System.Drawing.Color.Transparent
        Me.lblSF.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSF.Location = New System.Drawing.Point(647, 272)
        Me.lblSF.Name = "lblSF"
        Me.lblSF.Size = New System.Drawing.Size(39, 57)
        Me.lblSF.TabIndex = 7
        Me.lblSF.Tag = "SF"
        '
        'LblA
        '
        Me.LblA.BackColor = System.Drawing.Color.Transparent
        Me.LblA.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblA.Location = New System.Drawing.Point(350, 102)
        Me.LblA.Name = "LblA"
        Me.LblA.Size = New System.Drawing.Size(79, 49)
        Me.LblA.TabIndex = 23
        Me.LblA.Tag = "A"
        '
        'LblT
        '
        Me.LblT.BackColor = System.Drawing.Color.Transparent
        Me.LblT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblT.Location = New System.Drawing.Point(325, 249)
        Me.LblT.Name = "LblT"
        Me.LblT.Size = New System.Drawing.Size(45, 43)
        Me.LblT.TabIndex = 22
        Me.LblT.Tag = "T"
        '
        'lblBw
        '
        Me.lblBw.BackColor = System.Drawing.Color.Transparent
        Me.lblBw.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBw.Location = New System.Drawing.Point(289, 337)
        Me.lblBw.Name = "lblBw"
        Me.lblBw.Size = New System.Drawing.Size(82, 47)
        Me.lblBw.TabIndex = 21
        Me.lblBw.Tag = "Bw"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.Location = New System.Drawing.Point(677, 436)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(80, 40)
        Me.btnAnnulla.TabIndex = 9
        Me.btnAnnulla.Text = "Annulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'lblS1
        '
        Me.lblS1.BackColor = System.Drawing.Color.Transparent
        Me.lblS1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblS1.Location = New System.Drawing.Point(395, 239)
        Me.lblS1.Name = "lblS1"
        Me.lblS1.Size = New System.Drawing.Size(43, 36)
        Me.lblS1.TabIndex = 20
        Me.lblS1.Tag = "S"
        '
        'lblGF
        '
        Me.lblGF.BackColor = System.Drawing.Color.Transparent
        Me.lblGF.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGF.Location = New System.Drawing.Point(457, 356)
        Me.lblGF.Name = "lblGF"
        Me.lblGF.Size = New System.Drawing.Size(66, 75)
        Me.lblGF.TabIndex = 19
        Me.lblGF.Tag = "GF"
        '
        'lblSN
        '
        Me.lblSN.BackColor = System.Drawing.Color.Transparent
        Me.lblSN.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSN.Location = New System.Drawing.Point(177, 218)
        Me.lblSN.Name = "lblSN"
        Me.lblSN.Size = New System.Drawing.Size(106, 57)
        Me.lblSN.TabIndex = 18
        Me.lblSN.Tag = "SN"
        '
        'lblIWb
        '
        Me.lblIWb.BackColor = System.Drawing.Color.Transparent
        Me.lblIWb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblIWb.Location = New System.Drawing.Point(203, 373)
        Me.lblIWb.Name = "lblIWb"
        Me.lblIWb.Size = New System.Drawing.Size(92, 54)
        Me.lblIWb.TabIndex = 17
        Me.lblIWb.Tag = "IWb"
        '
        'lblIWa
        '
        Me.lblIWa.BackColor = System.Drawing.Color.Transparent
        Me.lblIWa.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblIWa.Location = New System.Drawing.Point(164, 282)
        Me.lblIWa.Name = "lblIWa"
        Me.lblIWa.Size = New System.Drawing.Size(92, 54)
        Me.lblIWa.TabIndex = 16
        Me.lblIWa.Tag = "IWa"
        '
        'lblW1
        '
        Me.lblW1.BackColor = System.Drawing.Color.Transparent
        Me.lblW1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblW1.Location = New System.Drawing.Point(538, 223)
        Me.lblW1.Name = "lblW1"
        Me.lblW1.Size = New System.Drawing.Size(67, 44)
        Me.lblW1.TabIndex = 15
        Me.lblW1.Tag = "W"
        '
        'lblW
        '
        Me.lblW.BackColor = System.Drawing.Color.Transparent
        Me.lblW.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblW.Location = New System.Drawing.Point(608, 203)
        Me.lblW.Name = "lblW"
        Me.lblW.Size = New System.Drawing.Size(58, 87)
        Me.lblW.TabIndex = 14
        Me.lblW.Tag = "W"
        '
        'lblNF
        '
        Me.lblNF.BackColor = System.Drawing.Color.Transparent
        Me.lblNF.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblNF.Location = New System.Drawing.Point(15, 337)
        Me.lblNF.Name = "lblNF"
        Me.lblNF.Size = New System.Drawing.Size(72, 69)
        Me.lblNF.TabIndex = 13
        Me.lblNF.Tag = "NF"
        '
        'lblCb
        '
        Me.lblCb.BackColor = System.Drawing.Color.Transparent
        Me.lblCb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCb.Location = New System.Drawing.Point(395, 277)
        Me.lblCb.Name = "lblCb"
        Me.lblCb.Size = New System.Drawing.Size(68, 41)
        Me.lblCb.TabIndex = 12
        Me.lblCb.Tag = "Cb"
        '
        'lblCa
        '
        Me.lblCa.BackColor = System.Drawing.Color.Transparent
        Me.lblCa.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCa.Location = New System.Drawing.Point(469, 246)
        Me.lblCa.Name = "lblCa"
        Me.lblCa.Size = New System.Drawing.Size(63, 58)
        Me.lblCa.TabIndex = 11
        Me.lblCa.Tag = "Ca"
        '
        'cboCat
        '
        Me.cboCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCat.FormattingEnabled = True
        Me.cboCat.Items.AddRange(New Object() {"A - Nodi a croce", "B - Balconi", "Bw - Balconi con serramento", "Ca - Angoli convessi", "Cb - Angoli concavi", "GF - Controterra", "IF - Solai interpiano", "IWa - Parete interna/solaio", "IWb - Parete interna/parete esterna", "NF - Solai sotto ambiente non riscaldato", "P - Pilastri", "PP - Piano pilotis", "R - Coperture", "S - Cambiamento di spessore o materiale", "SF - Solai su ambiente non riscaldato", "SN - Elementi non omogenei", "T - Terrazze", "W - Serramenti"})
        Me.cboCat.Location = New System.Drawing.Point(3, 12)
        Me.cboCat.Name = "cboCat"
        Me.cboCat.Size = New System.Drawing.Size(215, 21)
        Me.cboCat.TabIndex = 10
        '
        'lblB
        '
        Me.lblB.BackColor = System.Drawing.Color.Transparent
        Me.lblB.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblB.Location = New System.Drawing.Point(377, 318)
        Me.lblB.Name = "lblB"
        Me.lblB.Size = New System.Drawing.Size(56, 47)
        Me.lblB.TabIndex = 6
        Me.lblB.Tag = "B"
        '
        'lblR
        '
        Me.lblR.BackColor = System.Drawing.Color.Transparent
        Me.lblR.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblR.Location = New System.Drawing.Point(509, 133)
        Me.lblR.Name = "lblR"
        Me.lblR.Size = New System.Drawing.Size(168, 68)
        Me.lblR.TabIndex = 5
        Me.lblR.Tag = "R"
        '
        'lblIF
        '
        Me.lblIF.BackColor = System.Drawing.Color.Transparent
        Me.lblIF.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblIF.Location = New System.Drawing.Point(522, 304)
        Me.lblIF.Name = "lblIF"
        Me.lblIF.Size = New System.Drawing.Size(41, 46)
        Me.lblIF.TabIndex = 4
        Me.lblIF.Tag = "IF"
        '
        'lblPP
        '
        Me.lblPP.BackColor = System.Drawing.Color.Transparent
        Me.lblPP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblPP.Location = New System.Drawing.Point(119, 368)
        Me.lblPP.Name = "lblPP"
        Me.lblPP.Size = New System.Drawing.Size(72, 59)
        Me.lblPP.TabIndex = 3
        Me.lblPP.Tag = "PP"
        '
        'lblS
        '
        Me.lblS.BackColor = System.Drawing.Color.Transparent
        Me.lblS.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblS.Location = New System.Drawing.Point(285, 216)
        Me.lblS.Name = "lblS"
        Me.lblS.Size = New System.Drawing.Size(45, 36)
        Me.lblS.TabIndex = 2
        Me.lblS.Tag = "S"
        '
        'lvwPonti
        '
        Me.lvwPonti.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvwPonti.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwPonti.BackColor = System.Drawing.Color.White
        Me.lvwPonti.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lvwPonti.GridLines = True
        Me.lvwPonti.HideSelection = False
        Me.lvwPonti.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lvwPonti.LargeImageList = Me.imlPP
        Me.lvwPonti.Location = New System.Drawing.Point(9, 489)
        Me.lvwPonti.Margin = New System.Windows.Forms.Padding(0)
        Me.lvwPonti.MultiSelect = False
        Me.lvwPonti.Name = "lvwPonti"
        Me.lvwPonti.Size = New System.Drawing.Size(768, 276)
        Me.lvwPonti.TabIndex = 8
        Me.lvwPonti.UseCompatibleStateImageBehavior = False
        '
        'imlPP
        '
        Me.imlPP.ImageStream = CType(resources.GetObject("imlPP.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlPP.TransparentColor = System.Drawing.Color.Transparent
        Me.imlPP.Images.SetKeyName(0, "PP1.jpg")
        Me.imlPP.Images.SetKeyName(1, "PP2.jpg")
        '
        'imlS
        '
        Me.imlS.ImageStream = CType(resources.GetObject("imlS.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlS.TransparentColor = System.Drawing.Color.Transparent
        Me.imlS.Images.SetKeyName(0, "S1.jpg")
        '
        'imlIF
        '
        Me.imlIF.ImageStream = CType(resources.GetObject("imlIF.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIF.TransparentColor = System.Drawing.Color.Transparent
        Me.imlIF.Images.SetKeyName(0, "IF1.jpg")
        Me.imlIF.Images.SetKeyName(1, "IF2.jpg")
        '
        'imlR
        '
        Me.imlR.ImageStream = CType(resources.GetObject("imlR.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlR.TransparentColor = System.Drawing.Color.Transparent
        Me.imlR.Images.SetKeyName(0, "R1.jpg")
        Me.imlR.Images.SetKeyName(1, "R2.jpg")
        Me.imlR.Images.SetKeyName(2, "R3.jpg")
        Me.imlR.Images.SetKeyName(3, "R4.jpg")
        Me.imlR.Images.SetKeyName(4, "R5.jpg")
        Me.imlR.Images.SetKeyName(5, "R6.jpg")
        '
        'imlB
        '
        Me.imlB.ImageStream = CType(resources.GetObject("imlB.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlB.TransparentColor = System.Drawing.Color.Transparent
        Me.imlB.Images.SetKeyName(0, "B1.jpg")
        Me.imlB.Images.SetKeyName(1, "B2.jpg")
        '
        'imlSF
        '
        Me.imlSF.ImageStream = CType(resources.GetObject("imlSF.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlSF.TransparentColor = System.Drawing.Color.Transparent
        Me.imlSF.Images.SetKeyName(0, "SF1.jpg")
        Me.imlSF.Images.SetKeyName(1, "SF2.jpg")
        '
        'imlCa
        '
        Me.imlCa.ImageStream = CType(resources.GetObject("imlCa.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlCa.TransparentColor = System.Drawing.Color.Transparent
        Me.imlCa.Images.SetKeyName(0, "Ca1.jpg")
        Me.imlCa.Images.SetKeyName(1, "Ca2.jpg")
        Me.imlCa.Images.SetKeyName(2, "Ca3.jpg")
        '
        'imlCb
        '
        Me.imlCb.ImageStream = CType(resources.GetObject("imlCb.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlCb.TransparentColor = System.Drawing.Color.Transparent
        Me.imlCb.Images.SetKeyName(0, "Cb1.jpg")
        Me.imlCb.Images.SetKeyName(1, "Cb2.jpg")
        Me.imlCb.Images.SetKeyName(2, "Cb3.jpg")
        '
        'imlNF
        '
        Me.imlNF.ImageStream = CType(resources.GetObject("imlNF.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlNF.TransparentColor = System.Drawing.Color.Transparent
        Me.imlNF.Images.SetKeyName(0, "NF1.jpg")
        Me.imlNF.Images.SetKeyName(1, "NF2.jpg")
        '
        'imlW
        '
        Me.imlW.ImageStream = CType(resources.GetObject("imlW.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlW.TransparentColor = System.Drawing.Color.Transparent
        Me.imlW.Images.SetKeyName(0, "W1.jpg")
        '
        'imlIWa
        '
        Me.imlIWa.ImageStream = CType(resources.GetObject("imlIWa.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIWa.TransparentColor = System.Drawing.Color.Transparent
        Me.imlIWa.Images.SetKeyName(0, "IWa1.jpg")
        Me.imlIWa.Images.SetKeyName(1, "IWa2.jpg")
        '
        'imlIWb
        '
        Me.imlIWb.ImageStream = CType(resources.GetObject("imlIWb.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIWb.TransparentColor = System.Drawing.Color.Transparent
        Me.imlIWb.Images.SetKeyName(0, "IWb1.jpg")
        Me.imlIWb.Images.SetKeyName(1, "IWb2.jpg")
        '
        'imlGF
        '
        Me.imlGF.ImageStream = CType(resources.GetObject("imlGF.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlGF.TransparentColor = System.Drawing.Color.Transparent
        Me.imlGF.Images.SetKeyName(0, "GF1.jpg")
        Me.imlGF.Images.SetKeyName(1, "GF2.jpg")
        Me.imlGF.Images.SetKeyName(2, "GF3.jpg")
        '
        'imlBw
        '
        Me.imlBw.ImageStream = CType(resources.GetObject("imlBw.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlBw.TransparentColor = System.Drawing.Color.Transparent
        Me.imlBw.Images.SetKeyName(0, "Bw1.jpg")
        Me.imlBw.Images.SetKeyName(1, "Bw2.jpg")
        '
        'imlA
        '
        Me.imlA.ImageStream = CType(resources.GetObject("imlA.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlA.TransparentColor = System.Drawing.Color.Transparent
        Me.imlA.Images.SetKeyName(0, "A1.jpg")
        Me.imlA.Images.SetKeyName(1, "A2.jpg")
        '
        'imlT
        '
        Me.imlT.ImageStream = CType(resources.GetObject("imlT.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlT.TransparentColor = System.Drawing.Color.Transparent
        Me.imlT.Images.SetKeyName(0, "T1.jpg")
        Me.imlT.Images.SetKeyName(1, "T2.jpg")
        '
        'imlSN
        '
        Me.imlSN.ImageStream = CType(resources.GetObject("imlSN.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlSN.TransparentColor = System.Drawing.Color.Transparent
        Me.imlSN.Images.SetKeyName(0, "SN.jpg")
        '
        'FrmNuovoPonte
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(786, 762)
        Me.ControlBox = False
        Me.Controls.Add(Me.lvwPonti)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "FrmNuovoPonte"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selezionare il tipo di ponte termico"
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblP As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lvwPonti As System.Windows.Forms.ListView
    Private WithEvents imlP As System.Windows.Forms.ImageList
    Friend WithEvents imlPP As System.Windows.Forms.ImageList
    Friend WithEvents imlS As System.Windows.Forms.ImageList
    Friend WithEvents lblPP As System.Windows.Forms.Label
    Friend WithEvents lblS As System.Windows.Forms.Label
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents lblIF As System.Windows.Forms.Label
    Private WithEvents imlIF As System.Windows.Forms.ImageList
    Friend WithEvents lblR As System.Windows.Forms.Label
    Private WithEvents imlR As System.Windows.Forms.ImageList
    Friend WithEvents lblB As System.Windows.Forms.Label
    Private WithEvents imlB As System.Windows.Forms.ImageList
    Friend WithEvents lblSF As System.Windows.Forms.Label
    Private WithEvents imlSF As System.Windows.Forms.ImageList
    Friend WithEvents cboCat As System.Windows.Forms.ComboBox
    Friend WithEvents lblCa As System.Windows.Forms.Label
    Private WithEvents imlCa As System.Windows.Forms.ImageList
    Private WithEvents imlCb As System.Windows.Forms.ImageList
    Private WithEvents imlNF As System.Windows.Forms.ImageList
    Friend WithEvents lblCb As System.Windows.Forms.Label
    Friend WithEvents lblNF As System.Windows.Forms.Label
    Friend WithEvents lblW As System.Windows.Forms.Label
    Friend WithEvents imlW As System.Windows.Forms.ImageList
    Friend WithEvents lblW1 As System.Windows.Forms.Label
    Friend WithEvents lblIWa As System.Windows.Forms.Label
    Private WithEvents imlIWa As System.Windows.Forms.ImageList
    Private WithEvents imlIWb As System.Windows.Forms.ImageList
    Friend WithEvents lblIWb As System.Windows.Forms.Label
    Friend WithEvents lblSN As System.Windows.Forms.Label
    Friend WithEvents lblGF As System.Windows.Forms.Label
    Friend WithEvents imlGF As System.Windows.Forms.ImageList
    Friend WithEvents lblS1 As System.Windows.Forms.Label
    Friend WithEvents lblBw As System.Windows.Forms.Label
    Private WithEvents imlBw As System.Windows.Forms.ImageList
    Friend WithEvents LblT As System.Windows.Forms.Label
    Friend WithEvents LblA As System.Windows.Forms.Label
    Private WithEvents imlA As System.Windows.Forms.ImageList
    Private WithEvents imlT As System.Windows.Forms.ImageList
    Private WithEvents imlSN As System.Windows.Forms.ImageList
End Class
