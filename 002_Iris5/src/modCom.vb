''' <summary>
''' Shared state of the program: its colours, the kind of version, and the start after the licence
''' check (ZenvozoAttiv.VerifAttiv).
''' </summary>
Module modCom
    ''' <summary>
    ''' Colours of every form (ColForm): white background with black text, buttons and grid headers
    ''' in the Iris accent colour with white text, and the same accent for selected cells.
    ''' </summary>
    Public applCol As ClsSistCol = New ClsSistCol(Color.White, Color.Black, colIris, Color.White, colIris, Color.White)
    ''' <summary>Kind of version: 0 complete (also the timed version), 1 EDU.</summary>
    Public config As Byte = 0

    ''' <summary>
    ''' Opens the program for the licence state x of VerifAttiv: 1 activated, straight to the main
    ''' window; otherwise the activation form FrmPW, with the days left of the timed version
    ''' (0) or with the timed version closed when its period is over (-1). Called again from the
    ''' main window after the database folder changes: the new folder is kept for the next starts
    ''' and the user database is opened there.
    ''' </summary>
    Public Sub AvviaSoftware(x As Integer)
        If System.Windows.Forms.Application.OpenForms.OfType(Of FrmMainIris).Any Then
            My.Computer.FileSystem.WriteAllText(ZenvozoIO.percorsoUte & "\percorsoDb.txt", ZenvozoIO.percorsoDb & vbCrLf, False)
            If ZenvozoIO.connUte.State = ConnectionState.Open Then ZenvozoIO.connUte.Close()
            ZenvozoIO.ApriConnUte()
            Exit Sub
        End If

        If x = 1 Then
            FrmMainIris.Show()
        Else
            If x = 0 Then
                FrmPW.lblTempo.Text = "Versione a tempo: restano " & ZenvozoAttiv.giorniRes & " giorni di utilizzo"
            Else
                FrmPW.lblTempo.Text = "Il periodo di utilizzo della versione a tempo è terminato"
            End If
            FrmPW.btnAvanti.Enabled = (x = 0)
            FrmPW.ShowDialog()
        End If
    End Sub
End Module
