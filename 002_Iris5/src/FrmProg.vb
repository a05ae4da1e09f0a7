''' <summary>
''' Project name and client data (prog.descr and prog.anagr), which modIO saves in the prog and anagr
''' tables and ClsProg.ScriviDatiProg prints in the report.
''' </summary>
Public Class FrmProg

    ''' <summary>
    ''' True while the boxes are filled from prog, so their TextChanged handlers write nothing back.
    ''' </summary>
    Private bCarica As Boolean

    Public Sub New()
        InitializeComponent()
        MdiParent = FrmMainIris
        Size = FrmMainIris.MisuraInt
        InitFormFiglio(Me)
        ColForm(Me, My.Resources.iris, applCol)
    End Sub

    ''' <summary>
    ''' prog is replaced by Nuovo and Apri, so the boxes are reloaded each time the form comes back.
    ''' </summary>
    Private Sub FrmProg_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Carica()
    End Sub

    Private Sub Carica()
        bCarica = True
        txtDescr.Text = prog.descr
        With prog.anagr
            txtCommittente.Text = .committente
            txtIndirizzo.Text = .indirizzo
            txtTelefono.Text = .telefono
            txtEmail.Text = .email
            txtEsecutore.Text = .esecutore
            txtCommento.Text = .commento
        End With
        bCarica = False
    End Sub

    Private Sub TxtDescr_TextChanged(sender As Object, e As EventArgs) Handles txtDescr.TextChanged
        If bCarica Then Exit Sub
        prog.descr = txtDescr.Text
    End Sub

    Private Sub TxtAnagr_TextChanged(sender As Object, e As EventArgs) Handles txtCommittente.TextChanged,
        txtIndirizzo.TextChanged, txtTelefono.TextChanged, txtEmail.TextChanged, txtEsecutore.TextChanged, txtCommento.TextChanged
        If bCarica Then Exit Sub
        With prog.anagr
            .committente = txtCommittente.Text
            .indirizzo = txtIndirizzo.Text
            .telefono = txtTelefono.Text
            .email = txtEmail.Text
            .esecutore = txtEsecutore.Text
            .commento = txtCommento.Text
        End With
    End Sub
End Class
