' Main window of a thermal-bridge calculation program. It keeps a tree with fixed project nodes
' plus one child per bridge in prog.ponti, and answers tree clicks and menu items by hiding the
' other open forms and showing the one chosen. It shares state with other forms and modules
' through shared variables: prog, sFile, bVal, IDpon, config and the connections. modIO reads and
' writes project files. Whenever the project is replaced, PulisciForm and then CaricaProg must run
' before a child form is shown, so that the tree matches prog.ponti. Closing asks whether to save,
' then closes the database connections.
Imports it.zenvozo.Base
Imports it.zenvozo.Base.ZenvozoAttiv
Imports System.Data.SQLite

Public Class FrmMainIris

    Private bSalva As Byte
    Private m_ChildFormNumber As Integer

    ''' <summary>
    ''' Size of the area left for child forms: the window minus the left panel's width, and minus
    ''' the menu strip and bottom panel heights. For example, a 1200x800 window with a 250-wide
    ''' panel, a 24-high menu and a 40-high panel gives 950x736.
    ''' </summary>
    Public Function MisuraInt() As Size
        MisuraInt.Width = Width - pnlLeft.Width
        MisuraInt.Height = Height - MenuStrip.Height - pnlZenvozo.Height
    End Function

    Private Sub ExitToolsStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs only when FormClosing did not cancel. Each connection is closed only if it is open,
    ''' then the server connection is closed too.
    ''' </summary>
    Private Sub FrmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        If conn.State = ConnectionState.Open Then
            conn.Close()
        End If
        If connUte.State = ConnectionState.Open Then
            connUte.Close()
        End If
        Call ChiudiConnServer()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Hides rather than closes every open form except this one, so each keeps its state and the
    ''' next Show reuses it. On Error Resume Next makes the loop ignore any error raised while it
    ''' runs.
    ''' </summary>
    Public Sub PulisciForm()
        On Error Resume Next
        For Each frmSubForm As Form In My.Application.OpenForms
            'Code will execute once for each open form.
            If frmSubForm IsNot Me Then frmSubForm.Hide()

        Next

    End Sub

    Private Sub ClimaMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call PulisciForm()
        FrmProg.Show()
    End Sub

    Private Sub IntestazioneRelazioneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call PulisciForm()

    End Sub

    Private Sub GuidaMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuidaMenuItem.Click
        ' Opens the manual from the MANUALE folder under the application directory with the
        ' shell's default viewer.
        Process.Start(My.Application.Info.DirectoryPath & "/MANUALE/ManualeIRIS5.pdf")

    End Sub

    Private Sub AboutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutMenuItem.Click
        FrmAbout.Show()
    End Sub


    Private Sub ImportaDaDatabaseEsterniToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportaDaDatabaseEsterniToolStripMenuItem.Click
        ' When config equals 1 the feature is refused with a message. The same check guards the
        ' report features below.
        If config = 1 Then
            MessageBox.Show("Funzione disponibile nella versione completa", "Versione EDU")
            Exit Sub
        End If
        FrmImporta.ShowDialog()
    End Sub

    Private Sub ImpostaPercorsoDatabaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpostaPercorsoDatabaseToolStripMenuItem.Click
        If config = 1 Then
            MessageBox.Show("Funzione disponibile nella versione completa", "Versione EDU")
            Exit Sub
        End If

        ' The dialog is only used to pick a folder. The filter allows just that file name, and
        ' OverwritePrompt is off so choosing an existing database raises no warning.
        Dim sfd As New Windows.Forms.SaveFileDialog
        sfd.InitialDirectory = percorsoDb
        sfd.FileName = "zenvozoU.db"
        sfd.Filter = "File zenvozo|zenvozoU.db"
        sfd.Title = "Selezionare il percorso del database"
        sfd.OverwritePrompt = False

        If sfd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'Aggiorno la connessione al database
            old_percorsoDb = percorsoDb
            ' Keeps only the folder, e.g. "C:\Dati\zenvozoU.db" becomes "C:\Dati"; the previous
            ' folder is saved first in old_percorsoDb.
            percorsoDb = IO.Path.GetDirectoryName(sfd.FileName)
            MessageBox.Show("Selezionato il percorso '" & percorsoDb & "'")
            ' percorsoDb is changed before VerifAttiv and AvviaSoftware are called.
            Call AvviaSoftware(VerifAttiv(True))
        End If


    End Sub

    Private Sub SalvaConNomeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvaConNomeToolStripMenuItem.Click
        Dim savFile As New SaveFileDialog()
        savFile.Filter = "File Iris (*.iris)|*.iris"
        ' When the dialog is cancelled nothing is saved and the current path is kept.
        If savFile.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' sFile becomes the current project path before saving. Salva(0) receives no path
        ' argument.
        sFile = savFile.FileName
        If sFile <> "" Then modIO.Salva(0)
    End Sub

    Private Sub MnuItemSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemSalva.Click
        modIO.Salva(0)
    End Sub

    Private Sub MnuItemApri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemApri.Click
        ' bVal is reset after opening, so the loaded project counts as an ordinary one and closing
        ' will offer to save it.
        modIO.Apri("")
        bVal = False

        Call PulisciForm()
        Call CaricaProg()

        FrmProg.Show()
    End Sub

    ''' <summary>
    ''' Empties the bridge branch from the last node to the first, which keeps every remaining index
    ''' valid during removal. It then adds one node per bridge, numbered from 1. For example, three
    ''' bridges give nodes tagged 1, 2 and 3. Because the branch is empty first, AggiornaNodo always
    ''' takes its add path here.
    ''' </summary>
    Private Sub CaricaProg()

        Dim iPon As Integer
        For i As Integer = trvPonti.Nodes(0).Nodes("ndPonti").Nodes.Count - 1 To 0 Step -1
            trvPonti.Nodes(0).Nodes("ndPonti").Nodes.RemoveAt(i)
        Next
        For Each pon As ClsPonte In prog.ponti
            iPon = iPon + 1
            Call Me.AggiornaNodo(pon, iPon)
        Next
        trvPonti.CollapseAll()
        trvPonti.Nodes(0).Expand()
        trvPonti.Nodes(0).Nodes("ndPonti").Expand()
    End Sub

    ''' <summary>
    ''' Index is 1-based. If the branch has fewer than Index nodes a new node is appended, otherwise
    ''' node Index-1 is renamed. With two nodes, Index 3 appends and Index 2 renames the second. The
    ''' Tag ties the node to prog.ponti(Index-1) in the click handler.
    ''' </summary>
    Sub AggiornaNodo(ByRef pon As ClsPonte, Index As Integer)
        Dim ndPon As TreeNode
        If trvPonti.Nodes(0).Nodes("ndPonti").Nodes.Count < Index Then
            ndPon = New TreeNode(pon.descr)
            trvPonti.Nodes(0).Nodes("ndPonti").Nodes.Add(ndPon)
        Else
            ndPon = trvPonti.Nodes(0).Nodes("ndPonti").Nodes(Index - 1)
            ndPon.Text = pon.descr
        End If
        ndPon.Tag = Index

        ' A nonzero L2d is what the click handler treats as a computed bridge. The Risultati and
        ' Relazione children are added only once, carrying the same index so clicks on them reach
        ' the right bridge.
        If pon.L2d <> 0 And ndPon.Nodes.Count = 0 Then

            Dim ndRis As New TreeNode("Risultati")
            ndRis.Tag = Index
            Dim ndRel As New TreeNode("Relazione")
            ndRel.Tag = Index

            ndPon.Nodes.Add(ndRis)
            ndPon.Nodes.Add(ndRel)

            ndPon.Expand()
        End If

    End Sub

    ''' <summary>
    ''' The prompt appears only when there are bridges and bVal is False. Cancel keeps the window
    ''' open through e.Cancel, Yes saves and then closes, No closes without saving.
    ''' </summary>
    Private Sub FrmMainIris_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If prog.ponti.Count > 0 And Not bVal Then
            Dim res As DialogResult = MessageBox.Show("Salvare il progetto corrente?", "Salva", MessageBoxButtons.YesNoCancel)
            If res = Windows.Forms.DialogResult.Cancel Then e.Cancel = True
            If res = Windows.Forms.DialogResult.Yes Then modIO.Salva(0)
        End If
    End Sub


    ''' <summary>
    ''' Same save prompt as on closing. Cancel leaves the current project untouched.
    ''' </summary>
    Private Sub MnuItemNuovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemNuovo.Click
        If prog.ponti.Count > 0 Then
            Dim res As DialogResult = MessageBox.Show("Salvare il progetto corrente?", "Salva", MessageBoxButtons.YesNoCancel)
            If res = Windows.Forms.DialogResult.Cancel Then Exit Sub
            If res = Windows.Forms.DialogResult.Yes Then modIO.Salva(0)
        End If

        bVal = False

        prog = New ClsProgIris
        ' The new project has no file yet and no province, which FrmClimaEst's lists would still show.
        sFile = ""
        FrmClimaEst.Close()
        Call PulisciForm()
        Call CaricaProg()
        Me.Text = "IRIS 5 - Nuovo progetto"

    End Sub

    ''' <summary>
    ''' Fixed nodes carry no Tag and CInt(Nothing) yields 0, so they are routed by Name. Bridge
    ''' nodes and their two children carry a 1-based index and are routed by Text. IDpon stays set
    ''' for the forms opened here.
    ''' </summary>
    Public Sub TrvPonti_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trvPonti.NodeMouseClick

        Call PulisciForm()

        IDpon = CInt(e.Node.Tag)

        Select Case True
            Case IDpon = 0

                Select Case e.Node.Name
                    Case "ndProg"
                        FrmProg.Show()

                    Case "ndClimaEst"
                        FrmClimaEst.Show()

                    Case "ndClimaInt"
                        ' An empty Sigla means no external climate has been chosen. The first
                        ' fixed node is selected to point the user there.
                        If prog.clima.Sigla = "" Then
                            MessageBox.Show("Selezionare i dati climatici esterni")
                            trvPonti.SelectedNode = trvPonti.Nodes(0).Nodes(0)
                            Exit Sub
                        End If
                        FrmClimaInt.Show()


                    Case "ndPonti"
                        If prog.clima.Sigla = "" Then
                            MessageBox.Show("Selezionare i dati climatici")
                            trvPonti.SelectedNode = trvPonti.Nodes(0).Nodes(0)
                            Exit Sub
                        End If
                        ' IndMese100 = 0 is taken as internal climate not yet set, so the second
                        ' fixed node is selected instead.
                        If prog.condInt.IndMese100 = 0 Then
                            MessageBox.Show("Selezionare i dati climatici interni")
                            trvPonti.SelectedNode = trvPonti.Nodes(0).Nodes(1)
                            Exit Sub
                        End If
                        FrmPonti.Show()

                    Case "ndCalc"
                        If prog.clima.Sigla = "" Then
                            MessageBox.Show("Selezionare i dati climatici esterni")
                            trvPonti.SelectedNode = trvPonti.Nodes(0).Nodes(0)
                            Exit Sub
                        End If

                        If prog.ponti.Count = 0 Then
                            MessageBox.Show("Nessun ponte da calcolare")
                        End If

                        If MessageBox.Show("Avviare il calcolo di tutti i ponti termici?", "Calcola", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel Then Exit Sub
                        Dim iTemp As Integer
                        ' Three slots, 0 to 2, each overwritten by ValidaMat for every bridge.
                        Dim arrRis(2) As Integer
                        prbCalc.Visible = True

                        ' iTemp is the 1-based position of the bridge, matching the node order
                        ' CaricaProg builds from prog.ponti. Thicknesses are computed first.
                        ' Calcola runs only when all three ValidaMat values are -1: {-1,-1,-1}
                        ' calculates, {-1,2,-1} skips that bridge.
                        For Each pon As ClsPonte In prog.ponti
                            iTemp = iTemp + 1
                            lblIDpon.Text = "Ponte " & iTemp & " su " & prog.ponti.Count
                            pon.CalcSpess()
                            arrRis = pon.ValidaMat
                            If arrRis(0) = -1 And arrRis(1) = -1 And arrRis(2) = -1 Then
                                pon.Calcola()
                            End If

                            ' The node at iTemp-1 belongs to the same bridge only while the tree
                            ' lists prog.ponti in order. Result nodes are added whether or not the
                            ' bridge was calculated.
                            Dim ndPonte As TreeNode = trvPonti.Nodes(0).Nodes("ndPonti").Nodes(iTemp - 1)
                            If ndPonte.Nodes.Count = 0 Then
                                Dim ndRes As New TreeNode("Risultati")
                                ndRes.Tag = iTemp
                                Dim ndRel As New TreeNode("Relazione")
                                ndRel.Tag = iTemp

                                ndPonte.Nodes.Add(ndRes)
                                ndPonte.Nodes.Add(ndRel)
                            End If
                            ndPonte.Expand()


                        Next

                        prbCalc.Visible = False
                        lblIDpon.Text = ""

                    ' The report needs config other than 1 and an external climate before the
                    ' selection dialog opens.
                    Case "ndRel"
                        If config = 1 Then
                            MessageBox.Show("Funzione disponibile nella versione completa", "Versione EDU")
                            Exit Sub
                        End If
                        If prog.clima.Sigla = "" Then
                            MessageBox.Show("Selezionare i dati climatici esterni")
                            trvPonti.SelectedNode = trvPonti.Nodes(0).Nodes(0)
                            Exit Sub
                        End If
                        FrmSelRel.ShowDialog()

                End Select

            Case Else

                Select Case e.Node.Text
                    Case "Risultati"
                        ' IDpon-1 turns the 1-based tag into the list index. An uncalculated
                        ' bridge opens its definition form with focus on the calculate button
                        ' instead of showing results.
                        If prog.ponti(IDpon - 1).L2d = 0 Then
                            MessageBox.Show("Avviare il calcolo per visualizzare i risultati")
                            FrmDefPonte.Show()
                            FrmDefPonte.BtnCalc.Focus()
                            Exit Sub
                        End If
                        FrmRis.Show()

                    Case "Relazione"
                        If config = 1 Then
                            MessageBox.Show("Funzione disponibile nella versione completa", "Versione EDU")
                            Exit Sub
                        End If
                        ' The bridge is calculated on demand before the report dialog, with the
                        ' progress bar visible during the call.
                        If prog.ponti(IDpon - 1).L2d = 0 Then
                            prbCalc.Visible = True
                            prog.ponti(IDpon - 1).Calcola()
                            prbCalc.Visible = False
                            lblIter.Text = ""
                        End If
                        FrmSelRel.ShowDialog()

                    ' The bridge node itself, whose text is its description, opens the definition
                    ' form.
                    Case Else

                        FrmDefPonte.Show()
                End Select


        End Select

    End Sub

    ''' <summary>
    ''' Hides the splash and password forms if they exist. The update check is then read, and the
    ''' command line opens a project passed to the program.
    ''' </summary>
    Private Sub FrmMainIris_Load(sender As Object, e As EventArgs) Handles Me.Load
        If FrmSplash IsNot Nothing Then FrmSplash.Hide()
        If FrmPW IsNot Nothing Then FrmPW.Hide()

        trvPonti.ExpandAll()

        ' Element 0 is the available version text, and empty means nothing to offer. Element 1 is
        ' kept in lnk for the link click. Each VerificaAggiorn() call runs the check again.
        If VerificaAggiorn()(0) <> "" Then
            lnkAggiorn.Text = "E' disponibile la versione " & VerificaAggiorn()(0) & ". Scaricala adesso."
            lnkAggiorn.Visible = True
            lnk = VerificaAggiorn()(1)
        Else
            lnkAggiorn.Visible = False
        End If

        lblZenvozo.Text = "Iris " & My.Application.Info.Version.ToString

        FrmNuovoPonte.Activate()

        ' Command() returns the command-line arguments. A .iris argument is loaded the same way as
        ' the Apri menu item.
        If Command() <> "" Then
            ' A path in quotes ("C:\x.iris", as the shell passes it) or bare (C:\x.iris).
            If Command.Trim(""""c).EndsWith(".iris") Then
                modIO.Apri(Command)
                bVal = False
                Call PulisciForm()
                Call CaricaProg()
                FrmProg.Show()
            Else
                MessageBox.Show("Formato non riconosciuto")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Download link from the update check. When empty, the link click falls back to a fixed
    ''' address.
    ''' </summary>
    Dim lnk As String = ""
    Private Sub LnkAggiorn_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkAggiorn.LinkClicked
        If lnk = "" Then
            Process.Start("http://www.software-termico.example/wp-content/uploads/2017/05/SetupIris40.zip")
        ElseIf lnk.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse lnk.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
            Process.Start(lnk)
        End If
    End Sub

    Private Sub EsciToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EsciToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub SalvaTuttiGliElementiInArchivioToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SalvaTuttiGliElementiInArchivioToolStripMenuItem.Click

        ' Nothing is archived without bridges. A SalvaArch result of zero or less suppresses the
        ' confirmation.
        If prog.ponti.Count = 0 Then Exit Sub
        If modIO.SalvaArch <= 0 Then Exit Sub
        MessageBox.Show("Salvataggio effettuato")

    End Sub

    Private Sub ArchivioMaterialiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ArchivioMaterialiToolStripMenuItem.Click
        FrmArchMat.ShowDialog()
    End Sub

    Private Sub TutorialToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TutorialToolStripMenuItem.Click
        Process.Start("https://www.youtube.com/playlist?list=PLlBumpttzZAbwq33-_AZwzvghdAVZAxvb")
    End Sub

    Private Sub ValidazioneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ValidazioneSecondoUNIENISO10211ToolStripMenuItem.Click

        ' Loads the validation project stored in the PROG folder under the application path.
        sFile = ZenvozoIO.percorsoAppl & "\PROG\validazione.iris"

        Dim connValidazione As New SQLiteConnection
        connValidazione.ConnectionString = "Data Source=" & sFile & ";"

        ' If the file cannot be opened in place, it is copied into an IRIS folder under Temp and
        ' the copy is opened. If the old copy cannot be deleted, whether missing or locked,
        ' Now.ToBinary is appended to get a fresh name.
        Try
            connValidazione.Open()
        Catch ex As Exception
            Dim sDest As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\IRIS\temp.iris"
            Try
                My.Computer.FileSystem.DeleteFile(sDest)
            Catch ex2 As Exception
                sDest = sDest & Now.ToBinary
            End Try
            My.Computer.FileSystem.CopyFile(sFile, sDest)
            connValidazione.ConnectionString = "Data Source=" & sDest & ";"
            connValidazione.Open()
        End Try

        ' The wait cursor covers only the loading done by ApriProg.
        System.Windows.Forms.Application.UseWaitCursor = True

        ApriProg(connValidazione)

        connValidazione.Close()
        connValidazione.Dispose()
        Me.Text = "IRIS 5 - Validazione"

        System.Windows.Forms.Application.UseWaitCursor = False

        ' bVal True skips the save prompt on closing. The empty sFile keeps the validation file
        ' from becoming the project's save path.
        bVal = True
        sFile = ""
        Call PulisciForm()
        Call CaricaProg()
        FrmProg.Show()
    End Sub

    Private Sub EsempiDiCalcoloToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EsempiDiCalcoloToolStripMenuItem.Click
        Process.Start("http://www.software-termico.example/esempi-di-calcolo/")
    End Sub

    ''' <summary>
    ''' The left panel works as a splitter. The cursor becomes a resize arrow right of the tree, and
    ''' while the left button is held the width follows the pointer plus 5 pixels, so X = 300 gives
    ''' 305.
    ''' </summary>
    Private Sub PnlLeft_MouseMove(sender As Object, e As MouseEventArgs) Handles pnlLeft.MouseMove
        If e.X > trvPonti.Left + trvPonti.Width Then
            pnlLeft.Cursor = System.Windows.Forms.Cursors.SizeWE
        Else
            pnlLeft.Cursor = System.Windows.Forms.Cursors.Default
        End If
        trvPonti.Cursor = System.Windows.Forms.Cursors.Default
        If e.Button = System.Windows.Forms.MouseButtons.Left Then pnlLeft.Width = e.X + 5
    End Sub

    Private Sub LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenzaDusoDeiSoftwareZENVOZOToolStripMenuItem.Click
        Process.Start("http://www.software-termico.example/docs/software/LicenzaSoftwareZENVOZO.pdf")
    End Sub

    Private Sub trvPonti_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trvPonti.AfterSelect

    End Sub
End Class
