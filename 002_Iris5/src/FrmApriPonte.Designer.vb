<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmApriPonte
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmApriPonte))
        Me.BtnApri = New System.Windows.Forms.Button()
        Me.BtnElim = New System.Windows.Forms.Button()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.GrdPon = New System.Windows.Forms.DataGridView()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtFiltro = New System.Windows.Forms.TextBox()
        Me.CboCat = New System.Windows.Forms.ComboBox()
        Me.btnSucc = New System.Windows.Forms.Button()
        Me.btnPrec = New System.Windows.Forms.Button()
        Me.lblNrElem = New System.Windows.Forms.Label()
        CType(Me.GrdPon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnApri
        '
        Me.BtnApri.Location = New System.Drawing.Point(154, 410)
        Me.BtnApri.Name = "BtnApri"
        Me.BtnApri.Size = New System.Drawing.Size(80, 40)
        Me.BtnApri.TabIndex = 1
        Me.BtnApri.Text = "Apri"
        Me.BtnApri.UseVisualStyleBackColor = True
        '
        'BtnElim
        '
        Me.BtnElim.Location = New System.Drawing.Point(240, 410)
        Me.BtnElim.Name = "BtnElim"
        Me.BtnElim.Size = New System.Drawing.Size(80, 40)
        Me.BtnElim.TabIndex = 2
        Me.BtnElim.Text = "Elimina"
        Me.BtnElim.UseVisualStyleBackColor = True
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.Location = New System.Drawing.Point(326, 410)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(80, 40)
        Me.BtnAnnulla.TabIndex = 3
        Me.BtnAnnulla.Text = "Annulla"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'GrdPon
        '
        Me.GrdPon.AllowUserToAddRows = False
        Me.GrdPon.AllowUserToDeleteRows = False
        Me.GrdPon.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.GrdPon.BackgroundColor = System.Drawing.SystemColors.ControlDark
        Me.GrdPon.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdPon.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdPon.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column1})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdPon.DefaultCellStyle = DataGridViewCellStyle1
        Me.GrdPon.Location = New System.Drawing.Point(20, 85)
        Me.GrdPon.Name = "GrdPon"
        Me.GrdPon.ReadOnly = True
        Me.GrdPon.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdPon.Size = New System.Drawing.Size(520, 307)
        Me.GrdPon.TabIndex = 4
        '
        'Column2
        '
        Me.Column2.HeaderText = "Tipo di ponte"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 80
        '
        'Column1
        '
        Me.Column1.HeaderText = "Descrizione"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 350
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(252, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Cerca"
        '
        'TxtFiltro
        '
        Me.TxtFiltro.Location = New System.Drawing.Point(255, 21)
        Me.TxtFiltro.Name = "TxtFiltro"
        Me.TxtFiltro.Size = New System.Drawing.Size(285, 20)
        Me.TxtFiltro.TabIndex = 7
        '
        'CboCat
        '
        Me.CboCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCat.FormattingEnabled = True
        Me.CboCat.Items.AddRange(New Object() {"A - Nodi a croce", "B - Balconi", "Bw - Balconi con serramento", "C - Angoli", "GF - Controterra", "IF - Solai interpiano", "IW - Parete interna", "NF - Solai sotto ambiente non riscaldato", "P - Pilastri", "PP - Piano pilotis", "R - Coperture", "S - Cambiamento di spessore o materiale", "SF - Solai su ambiente non riscaldato", "SN - Elementi non omogenei", "T - Terrazze", "W - Serramenti", "Tutti i ponti"})
        Me.CboCat.Location = New System.Drawing.Point(20, 20)
        Me.CboCat.Name = "CboCat"
        Me.CboCat.Size = New System.Drawing.Size(215, 21)
        Me.CboCat.TabIndex = 12
        '
        'btnSucc
        '
        Me.btnSucc.Enabled = False
        Me.btnSucc.Location = New System.Drawing.Point(465, 56)
        Me.btnSucc.Name = "btnSucc"
        Me.btnSucc.Size = New System.Drawing.Size(75, 23)
        Me.btnSucc.TabIndex = 15
        Me.btnSucc.Text = "successivi"
        Me.btnSucc.UseVisualStyleBackColor = True
        '
        'btnPrec
        '
        Me.btnPrec.Enabled = False
        Me.btnPrec.Location = New System.Drawing.Point(385, 56)
        Me.btnPrec.Name = "btnPrec"
        Me.btnPrec.Size = New System.Drawing.Size(75, 23)
        Me.btnPrec.TabIndex = 14
        Me.btnPrec.Text = "precedenti"
        Me.btnPrec.UseVisualStyleBackColor = True
        '
        'lblNrElem
        '
        Me.lblNrElem.AutoSize = True
        Me.lblNrElem.Location = New System.Drawing.Point(263, 61)
        Me.lblNrElem.Name = "lblNrElem"
        Me.lblNrElem.Size = New System.Drawing.Size(0, 13)
        Me.lblNrElem.TabIndex = 13
        '
        'FrmApriPonte
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(560, 465)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnSucc)
        Me.Controls.Add(Me.btnPrec)
        Me.Controls.Add(Me.lblNrElem)
        Me.Controls.Add(Me.BtnApri)
        Me.Controls.Add(Me.CboCat)
        Me.Controls.Add(Me.TxtFiltro)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GrdPon)
        Me.Controls.Add(Me.BtnAnnulla)
        Me.Controls.Add(Me.BtnElim)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmApriPonte"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Apri ponte termico"
        CType(Me.GrdPon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BtnApri As Button
    Friend WithEvents BtnElim As Button
    Friend WithEvents BtnAnnulla As Button
    Friend WithEvents GrdPon As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents TxtFiltro As TextBox
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents CboCat As ComboBox
    Friend WithEvents btnSucc As Button
    Friend WithEvents btnPrec As Button
    Friend WithEvents lblNrElem As Label
End Class
