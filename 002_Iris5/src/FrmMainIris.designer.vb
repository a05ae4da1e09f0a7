<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMainIris
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Dati climatici esterni")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Dati climatici interni")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Elenco ponti termici")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Calcola tutto")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Relazione progetto")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Dati del progetto", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode5})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMainIris))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuOpa = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemNuovo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemApri = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemSalva = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalvaConNomeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalvaTuttiGliElementiInArchivioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.EsciToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StrumentiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportaDaDatabaseEsterniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpostaPercorsoDatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArchivioMaterialiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.GuidaMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TutorialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EsempiDiCalcoloToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ValidazioneSecondoUNIENISO10211ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlZenvozo = New System.Windows.Forms.Panel()
        Me.lnkAggiorn = New System.Windows.Forms.LinkLabel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pnlSfondo = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTep = New System.Windows.Forms.Label()
        Me.lblZenvozo = New System.Windows.Forms.Label()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.lblIter = New System.Windows.Forms.Label()
        Me.lblIDpon = New System.Windows.Forms.Label()
        Me.prbCalc = New System.Windows.Forms.ProgressBar()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.trvPonti = New System.Windows.Forms.TreeView()
        Me.imlTree = New System.Windows.Forms.ImageList(Me.components)
        Me.MenuStrip.SuspendLayout()
        Me.pnlZenvozo.SuspendLayout()
        Me.pnlSfondo.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.BackColor = System.Drawing.Color.White
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpa, Me.StrumentiToolStripMenuItem, Me.HelpMenu})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(1280, 24)
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'mnuOpa
        '
        Me.mnuOpa.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItemNuovo, Me.mnuItemApri, Me.mnuItemSalva, Me.SalvaConNomeToolStripMenuItem, Me.ToolStripMenuItem1, Me.SalvaTuttiGliElementiInArchivioToolStripMenuItem, Me.ToolStripMenuItem2, Me.EsciToolStripMenuItem})
        Me.mnuOpa.Name = "mnuOpa"
        Me.mnuOpa.Size = New System.Drawing.Size(65, 20)
        Me.mnuOpa.Text = "Progetto"
        '
        'mnuItemNuovo
        '
        Me.mnuItemNuovo.Name = "mnuItemNuovo"
        Me.mnuItemNuovo.Size = New System.Drawing.Size(249, 22)
        Me.mnuItemNuovo.Text = "Nuovo"
        '
        'mnuItemApri
        '
        Me.mnuItemApri.Name = "mnuItemApri"
        Me.mnuItemApri.Size = New System.Drawing.Size(249, 22)
        Me.mnuItemApri.Text = "Apri"
        '
        'mnuItemSalva
        '
        Me.mnuItemSalva.Name = "mnuItemSalva"
        Me.mnuItemSalva.Size = New System.Drawing.Size(249, 22)
        Me.mnuItemSalva.Text = "Salva"
        '
        'SalvaConNomeToolStripMenuItem
        '
        Me.SalvaConNomeToolStripMenuItem.Name = "SalvaConNomeToolStripMenuItem"
        Me.SalvaConNomeToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.SalvaConNomeToolStripMenuItem.Text = "Salva con nome"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(246, 6)
        '
        'SalvaTuttiGliElementiInArchivioToolStripMenuItem
        '
        Me.SalvaTuttiGliElementiInArchivioToolStripMenuItem.Name = "SalvaTuttiGliElementiInArchivioToolStripMenuItem"
        Me.SalvaTuttiGliElementiInArchivioToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.SalvaTuttiGliElementiInArchivioToolStripMenuItem.Text = "Salva tutti gli elementi in archivio"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(246, 6)
        '
        'EsciToolStripMenuItem
        '
        Me.EsciToolStripMenuItem.Name = "EsciToolStripMenuItem"
        Me.EsciToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.EsciToolStripMenuItem.Text = "Esci"
        '
        'StrumentiToolStripMenuItem
        '
        Me.StrumentiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportaDaDatabaseEsterniToolStripMenuItem, Me.ImpostaPercorsoDatabaseToolStripMenuItem, Me.ArchivioMaterialiToolStripMenuItem})
        Me.StrumentiToolStripMenuItem.Name = "StrumentiToolStripMenuItem"
        Me.StrumentiToolStripMenuItem.Size = New System.Drawing.Size(63, 20)
        Me.StrumentiToolStripMenuItem.Text = "Archivio"
        '
        'ImportaDaDatabaseEsterniToolStripMenuItem
        '
        Me.ImportaDaDatabaseEsterniToolStripMenuItem.Name = "ImportaDaDatabaseEsterniToolStripMenuItem"
        Me.ImportaDaDatabaseEsterniToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.ImportaDaDatabaseEsterniToolStripMenuItem.Text = "Importa da database esterni"
        '
        'ImpostaPercorsoDatabaseToolStripMenuItem
        '
        Me.ImpostaPercorsoDatabaseToolStripMenuItem.Name = "ImpostaPercorsoDatabaseToolStripMenuItem"
        Me.ImpostaPercorsoDatabaseToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.ImpostaPercorsoDatabaseToolStripMenuItem.Text = "Modifica percorso database"
        '
        'ArchivioMaterialiToolStripMenuItem
        '
        Me.ArchivioMaterialiToolStripMenuItem.Name = "ArchivioMaterialiToolStripMenuItem"
        Me.ArchivioMaterialiToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.ArchivioMaterialiToolStripMenuItem.Text = "Archivio materiali"
        '
        'HelpMenu
        '
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GuidaMenuItem, Me.TutorialToolStripMenuItem, Me.EsempiDiCalcoloToolStripMenuItem, Me.ValidazioneSecondoUNIENISO10211ToolStripMenuItem, Me.LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem, Me.AboutMenuItem})
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(65, 20)
        Me.HelpMenu.Text = "Manuale"
        '
        'GuidaMenuItem
        '
        Me.GuidaMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.GuidaMenuItem.Name = "GuidaMenuItem"
        Me.GuidaMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.GuidaMenuItem.Text = "Manuale del software"
        '
        'TutorialToolStripMenuItem
        '
        Me.TutorialToolStripMenuItem.Name = "TutorialToolStripMenuItem"
        Me.TutorialToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.TutorialToolStripMenuItem.Text = "Video tutorial"
        '
        'EsempiDiCalcoloToolStripMenuItem
        '
        Me.EsempiDiCalcoloToolStripMenuItem.Name = "EsempiDiCalcoloToolStripMenuItem"
        Me.EsempiDiCalcoloToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.EsempiDiCalcoloToolStripMenuItem.Text = "Esempio di calcolo"
        '
        'ValidazioneSecondoUNIENISO10211ToolStripMenuItem
        '
        Me.ValidazioneSecondoUNIENISO10211ToolStripMenuItem.Name = "ValidazioneSecondoUNIENISO10211ToolStripMenuItem"
        Me.ValidazioneSecondoUNIENISO10211ToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.ValidazioneSecondoUNIENISO10211ToolStripMenuItem.Text = "Validazione secondo UNI EN ISO 10211"
        '
        'LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem
        '
        Me.LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem.Name = "LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem"
        Me.LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem.Text = "Licenza d'uso dei ""Software ZENVOZO"""
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Name = "AboutMenuItem"
        Me.AboutMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.AboutMenuItem.Text = "Informazioni su..."
        '
        'pnlZenvozo
        '
        Me.pnlZenvozo.BackColor = System.Drawing.Color.White
        Me.pnlZenvozo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlZenvozo.Controls.Add(Me.lnkAggiorn)
        Me.pnlZenvozo.Controls.Add(Me.Label12)
        Me.pnlZenvozo.Controls.Add(Me.pnlSfondo)
        Me.pnlZenvozo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlZenvozo.Location = New System.Drawing.Point(186, 678)
        Me.pnlZenvozo.Name = "pnlZenvozo"
        Me.pnlZenvozo.Size = New System.Drawing.Size(1094, 68)
        Me.pnlZenvozo.TabIndex = 25
        '
        'lnkAggiorn
        '
        Me.lnkAggiorn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkAggiorn.LinkColor = System.Drawing.Color.Red
        Me.lnkAggiorn.Location = New System.Drawing.Point(764, 10)
        Me.lnkAggiorn.Name = "lnkAggiorn"
        Me.lnkAggiorn.Size = New System.Drawing.Size(310, 15)
        Me.lnkAggiorn.TabIndex = 34
        Me.lnkAggiorn.TabStop = True
        Me.lnkAggiorn.Text = "E' disponibile la versione 3.2.0.0. Scaricala adesso."
        Me.lnkAggiorn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lnkAggiorn.VisitedLinkColor = System.Drawing.Color.Red
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.White
        Me.Label12.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(4, 7)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(552, 18)
        Me.Label12.TabIndex = 26
        Me.Label12.Text = "ZENVOZO - Gruppo Progettisti Esempio" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'pnlSfondo
        '
        Me.pnlSfondo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSfondo.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.pnlSfondo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlSfondo.Controls.Add(Me.Label1)
        Me.pnlSfondo.Controls.Add(Me.lblTep)
        Me.pnlSfondo.Controls.Add(Me.lblZenvozo)
        Me.pnlSfondo.Location = New System.Drawing.Point(-1, 32)
        Me.pnlSfondo.Name = "pnlSfondo"
        Me.pnlSfondo.Size = New System.Drawing.Size(1093, 32)
        Me.pnlSfondo.TabIndex = 28
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(138, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(629, 18)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Simulazione dei ponti termici agli elementi finiti secondo UNI EN ISO 10211."
        '
        'lblTep
        '
        Me.lblTep.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTep.AutoSize = True
        Me.lblTep.BackColor = System.Drawing.Color.Transparent
        Me.lblTep.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTep.Location = New System.Drawing.Point(921, 3)
        Me.lblTep.Name = "lblTep"
        Me.lblTep.Size = New System.Drawing.Size(153, 26)
        Me.lblTep.TabIndex = 28
        Me.lblTep.Text = "Sviluppato da Studio Esempio srl" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Tutti i diritti sono riservati"
        Me.lblTep.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblZenvozo
        '
        Me.lblZenvozo.AutoSize = True
        Me.lblZenvozo.BackColor = System.Drawing.Color.Transparent
        Me.lblZenvozo.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZenvozo.Location = New System.Drawing.Point(7, 7)
        Me.lblZenvozo.Name = "lblZenvozo"
        Me.lblZenvozo.Size = New System.Drawing.Size(133, 18)
        Me.lblZenvozo.TabIndex = 27
        Me.lblZenvozo.Text = "IRIS 4.0.10.10"
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(29, Byte), Integer))
        Me.pnlLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLeft.Controls.Add(Me.lblIter)
        Me.pnlLeft.Controls.Add(Me.lblIDpon)
        Me.pnlLeft.Controls.Add(Me.prbCalc)
        Me.pnlLeft.Controls.Add(Me.PictureBox3)
        Me.pnlLeft.Controls.Add(Me.trvPonti)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 24)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(186, 722)
        Me.pnlLeft.TabIndex = 31
        '
        'lblIter
        '
        Me.lblIter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblIter.AutoSize = True
        Me.lblIter.Location = New System.Drawing.Point(8, 645)
        Me.lblIter.Name = "lblIter"
        Me.lblIter.Size = New System.Drawing.Size(53, 13)
        Me.lblIter.TabIndex = 33
        Me.lblIter.Text = "Iterazione"
        Me.lblIter.Visible = False
        '
        'lblIDpon
        '
        Me.lblIDpon.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblIDpon.AutoSize = True
        Me.lblIDpon.Location = New System.Drawing.Point(10, 605)
        Me.lblIDpon.Name = "lblIDpon"
        Me.lblIDpon.Size = New System.Drawing.Size(0, 13)
        Me.lblIDpon.TabIndex = 32
        '
        'prbCalc
        '
        Me.prbCalc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prbCalc.Location = New System.Drawing.Point(11, 621)
        Me.prbCalc.Name = "prbCalc"
        Me.prbCalc.Size = New System.Drawing.Size(161, 23)
        Me.prbCalc.TabIndex = 31
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox3.Location = New System.Drawing.Point(56, 648)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(70, 70)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 25
        Me.PictureBox3.TabStop = False
        '
        'trvPonti
        '
        Me.trvPonti.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trvPonti.HideSelection = False
        Me.trvPonti.ImageIndex = 0
        Me.trvPonti.ImageList = Me.imlTree
        Me.trvPonti.Location = New System.Drawing.Point(11, 15)
        Me.trvPonti.Name = "trvPonti"
        TreeNode1.Name = "ndClimaEst"
        TreeNode1.Tag = "0"
        TreeNode1.Text = "Dati climatici esterni"
        TreeNode2.Name = "ndClimaInt"
        TreeNode2.Tag = "0"
        TreeNode2.Text = "Dati climatici interni"
        TreeNode3.Name = "ndPonti"
        TreeNode3.Tag = "0"
        TreeNode3.Text = "Elenco ponti termici"
        TreeNode4.Name = "ndCalc"
        TreeNode4.Tag = "0"
        TreeNode4.Text = "Calcola tutto"
        TreeNode5.Name = "ndRel"
        TreeNode5.Tag = "0"
        TreeNode5.Text = "Relazione progetto"
        TreeNode6.Name = "ndProg"
        TreeNode6.Tag = "0"
        TreeNode6.Text = "Dati del progetto"
        Me.trvPonti.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode6})
        Me.trvPonti.SelectedImageIndex = 1
        Me.trvPonti.Size = New System.Drawing.Size(161, 629)
        Me.trvPonti.TabIndex = 30
        '
        'imlTree
        '
        Me.imlTree.ImageStream = CType(resources.GetObject("imlTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTree.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTree.Images.SetKeyName(0, "biancoGrigio.png")
        Me.imlTree.Images.SetKeyName(1, "arancio.png")
        '
        'FrmMainIris
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1280, 746)
        Me.Controls.Add(Me.pnlZenvozo)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "FrmMainIris"
        Me.Text = "IRIS 5"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.pnlZenvozo.ResumeLayout(False)
        Me.pnlZenvozo.PerformLayout()
        Me.pnlSfondo.ResumeLayout(False)
        Me.pnlSfondo.PerformLayout()
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlLeft.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GuidaMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents pnlZenvozo As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents pnlSfondo As System.Windows.Forms.Panel
    Friend WithEvents lblZenvozo As System.Windows.Forms.Label
    Friend WithEvents lblTep As System.Windows.Forms.Label
    Friend WithEvents mnuOpa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemNuovo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemApri As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemSalva As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StrumentiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportaDaDatabaseEsterniToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImpostaPercorsoDatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalvaConNomeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents trvPonti As System.Windows.Forms.TreeView
    Friend WithEvents prbCalc As System.Windows.Forms.ProgressBar
    Friend WithEvents lblIDpon As System.Windows.Forms.Label
    Friend WithEvents lnkAggiorn As System.Windows.Forms.LinkLabel
    Friend WithEvents imlTree As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalvaTuttiGliElementiInArchivioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EsciToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArchivioMaterialiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblIter As System.Windows.Forms.Label
    Friend WithEvents TutorialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValidazioneSecondoUNIENISO10211ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EsempiDiCalcoloToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem As ToolStripMenuItem
End Class
