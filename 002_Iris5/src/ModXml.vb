''' <summary>
''' Imports a thermal bridge from a line-by-line XML text file, and exports its results as a zip
''' holding an XML summary and two images. Reading goes through one StreamReader shared by
''' ImportaXML, ImportaStruttura, ImportaStrato and EstraiDato, and each of them only moves forward,
''' so tags must be asked for in the order the file holds them. ImportaXML reads the header, builds
''' the bridge class from the type code, then takes structures one by one and places each on a side
''' of the bridge by its position. ImportaStruttura reads a structure's orientation and description,
''' then calls ImportaStrato for each of its layers. CreaZip writes ScriviXmlOut's XML and two
''' drawings into a temporary folder, then zips that folder.
''' </summary>
Module ModXml
    ''' <summary>
    ''' Reads the header tags in a fixed order (localita, altitudine, tempEst, tipo, then posizione
    ''' only for type "C"), and gives Nothing when localita is missing or the type code is not
    ''' handled.
    ''' </summary>
    Function ImportaXML(ByVal XmlFile As String) As ClsPonte
        Dim xmlIn As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(XmlFile)
        ' Drops the extension and every folder, so "C:\dati\ponte1.xml" gives "ponte1".
        Dim desc As String = IO.Path.GetFileNameWithoutExtension(XmlFile)
        Dim txLoc As String = EstraiDato(xmlIn, "localita")
        ' A file without the tags gives no bridge.
        If txLoc Is Nothing Then xmlIn.Close() : Return Nothing
        'test localita
        If Not modIris.prog.clima.Istat Like "*" & txLoc Then
            If MessageBox.Show("Località non coincidente. Modificare la località di progetto?", "Località", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                modIris.prog.clima.Istat = txLoc
            End If
        End If
        'test altitudine
        Dim xAlt As Double = Val(it.zenvozo.[base].ZenvozoUtil.VirgPunto(EstraiDato(xmlIn, "altitudine")))
        ' The two Doubles are compared exactly, and the user is asked only when they differ.
        If modIris.prog.clima.Alt <> xAlt Then
            If MessageBox.Show("Altitudine non coincidente. Modificare l'altitudine di progetto?", "Altitudine", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                modIris.prog.clima.Alt = xAlt
            End If
        End If
        Dim TempEst As Double = Val(it.zenvozo.[base].ZenvozoUtil.VirgPunto(EstraiDato(xmlIn, "tempEst")))
        Dim xTipo As String = EstraiDato(xmlIn, "tipo")
        ' The variant is the last character of the code: "IWb2" becomes type "IWb" with variant 2;
        ' "SN" keeps its whole code with variant 1.
        Dim xvar As Integer = 0
        If xTipo = "SN" Then
            xvar = 1
        Else
            'recupera-rimuovi variante
            Try
                xvar = CInt(xTipo.Substring(xTipo.Length - 1))
                xTipo = xTipo.Substring(0, xTipo.Length - 1)
            Catch ex As Exception
                xvar = 1
            End Try
        End If
        'recupera flag
        Dim xdOpposti As Byte = 0
        ' The position flag is read only for type "C", and only after tipo, because EstraiDato
        ' cannot go back.
        If xTipo = "C" Then xdOpposti = CByte(EstraiDato(xmlIn, "posizione"))
        Dim ponte As ClsPonte
        ' Several codes share a class and shift the variant to pick the constructor argument:
        ' "Cb2" gives ClsPonteC(5), "IF1" gives ClsPonteB(3), "SF2" and "UF2" give ClsPonteB(6).
        ' Plain "C" ignores the variant and takes 6 when position is 2, else 3.
        Select Case xTipo
            Case "A"
                ponte = New ClsPonteA(xvar)
            Case "B"
                ponte = New ClsPonteB(xvar)
            Case "Bw"
                Select Case xvar
                    Case 1
                        ponte = New ClsPonteBW1(1)
                    Case 2
                        ponte = New ClsPonteBW2(1)
                End Select
            Case "Ca"
                ponte = New ClsPonteC(xvar)
            Case "Cb"
                ponte = New ClsPonteC(xvar + 3)
            Case "C"
                If xdOpposti = 2 Then
                    ponte = New ClsPonteC(6)
                Else
                    ponte = New ClsPonteC(3)
                End If
            Case "GF"
                ponte = New ClsPonteGF(xvar)
            Case "IWa"
                ponte = New ClsPonteIW(xvar)
            Case "IWb"
                ponte = New ClsPonteIW(xvar + 2)
            Case "IF"
                ponte = New ClsPonteB(xvar + 2)
            Case "SF", "UF"
                ponte = New ClsPonteB(xvar + 4)
            Case "NF", "UC"
                ponte = New ClsPonteB(xvar + 6)
            Case "P"
                ponte = New ClsPonteP(xvar)
            Case "PP"
                ponte = New ClsPontePP(xvar)
            Case "R"
                ponte = New ClsPonteR(xvar)
            Case "S"
                ponte = New ClsPonteP(xvar + 2)
            Case "SN"
                ponte = New ClsPonteSN(xvar)
            Case "T"
                ponte = New ClsPonteT(xvar)
            Case "W"
                ponte = New ClsPonteW(xvar)
            Case Else
                Return Nothing
        End Select
        ' desc comes from the file name, so "ponte1.xml" names the bridge "ponte1".
        ponte.descr = desc
        ponte.cli.Test = TempEst
        'recupera le strutture
        Dim strutt As New ClsPareteIris
        Dim xcontinua As Boolean = True
        Dim i As Integer = 0
        Dim strIn As String
        ' Each pass reads one structure; the line after its closing tag decides whether another
        ' follows.
        Do While xcontinua
            Dim xstrutt As ClsPareteIris = ImportaStruttura(xmlIn)
            ' Structures whose Orient is 10 are read but neither counted nor assigned, so the
            ' count i covers only the accepted ones.
            If xstrutt.Orient <> 10 Then
                i += 1
                ' Every accepted structure goes through InvertiEstInt, except in "Cb" bridges.
                If xTipo <> "Cb" Then xstrutt.InvertiEstInt()
                'assegnazione al ponte
                Select Case i
                    Case 1
                        Select Case xTipo
                            Case "A", "IWa", "IWb", "T"
                                ponte.SolSx = xstrutt
                            Case "B", "IF", "NF", "SF", "UF", "UC", "Ca", "Cb", "C", "P", "R", "S", "W"
                                ponte.ParInf = xstrutt
                            Case "GF", "PP"
                                ponte.ParInf = xstrutt
                            Case "Bw"
                                ponte.SolDx = xstrutt
                        End Select
                    Case 2
                        Select Case xTipo
                            Case "A", "IWa", "IWb", "T", "Bw"
                                ponte.ParInf = xstrutt
                            Case "B", "GF", "IF", "NF", "SF", "UF", "UC", "PP", "R"
                                ponte.SolDx = xstrutt
                            Case "Ca", "Cb", "C"
                                ponte.ParSup = xstrutt
                            Case "P", "S"
                                ponte.ParSup = xstrutt
                                ponte.MergePar(ponte.ParInf, ponte.ParSup)
                        End Select
                    Case 3
                        Select Case xTipo
                            Case "A", "IWa", "IWb", "T"
                                ponte.SolDx = xstrutt
                                ponte.MergePar(ponte.SolSx, ponte.SolDx)
                            Case "B", "IF", "NF", "SF", "UF", "UC"
                                ponte.ParSup = xstrutt
                                ponte.MergePar(ponte.ParInf, ponte.ParSup)
                        End Select
                    Case 4
                        ponte.ParSup = xstrutt
                        ponte.MergePar(ponte.ParInf, ponte.ParSup)
                End Select
            End If
            'cerca fine proprieta
            strIn = xmlIn.ReadLine
            Do Until strIn.Contains("</struttura>")
                strIn = xmlIn.ReadLine
            Loop
            strIn = xmlIn.ReadLine
            If strIn.Contains("</strutture>") Then
                xcontinua = False
            End If
        Loop
        xmlIn.Close()
        xmlIn.Dispose()
        Return ponte
    End Function

    ''' <summary>
    ''' The numeric tipo code picks the orientation; codes 8 and 9 return straight away, with no
    ''' description and no layers, and a code outside 1 to 9 leaves Orient at its default.
    ''' </summary>
    Private Function ImportaStruttura(ByRef f As System.IO.StreamReader) As ClsPareteIris
        Dim par As New ClsPareteIris
        Dim tag As String
        tag = EstraiDato(f, "tipo")
        Select Case CInt(tag)
            Case 1
                par.Orient = ClsPareteIris.EOrientamento.Verticale
            Case 4
                par.Orient = ClsPareteIris.EOrientamento.Orizzontale
            Case 2, 3
                par.Orient = ClsPareteIris.EOrientamento.Inclinata
            Case 8, 9
                par.Orient = ClsPareteIris.EOrientamento.SoloTCorr
                Return par
            Case 5
                par.Orient = ClsPareteIris.EOrientamento.Asola
            Case 6, 7
                par.Orient = ClsPareteIris.EOrientamento.EstesaPonte
        End Select
        par.Descr = EstraiDato(f, "descrizione")
        Dim esci As Boolean = False
        Dim lineIn As String
        'ricerca inizio Strati
        Do
            lineIn = f.ReadLine
        Loop Until lineIn.Contains("<strati>")
        While Not esci
            'strato
            Dim strato As ClsMateriale = ImportaStrato(f)
            par.materiali.Add(strato)
            'cerca fine strato
            lineIn = f.ReadLine
            Do Until lineIn.Contains("</strato>")
                lineIn = f.ReadLine
            Loop
            lineIn = f.ReadLine
            If lineIn.Contains("</strati>") Then
                esci = True
            End If
        End While
        Return par
    End Function

    ''' <summary>
    ''' Reads one layer's tags in file order: descrizione, famiglia, spessore, conduttivita,
    ''' optionally resTermica, massaVol, capTerm, resVapore.
    ''' </summary>
    Private Function ImportaStrato(ByVal f As System.IO.StreamReader) As ClsMateriale
        Dim str As New ClsMateriale
        str.Descr = EstraiDato(f, "descrizione")
        ' The numeric family becomes a three-letter category, with "VAR" for any unlisted code,
        ' and the colour is then taken from that category.
        Select Case CInt(EstraiDato(f, "famiglia"))
            Case 1
                str.cat = "ISO"
            Case 2
                str.cat = "CLS"
            Case 3
                str.cat = "MUR"
            Case 4
                str.cat = "SOL"
            Case 5
                str.cat = "INT"
            Case 6
                str.cat = "IMP"
            Case 9
                str.cat = "INA"
            Case Else
                str.cat = "VAR"
        End Select
        str.Colore = it.zenvozo.[base].ZenvozoGraf.Colore(str.cat)
        ' The thickness value is divided by 1000, so 250 gives 0.25.
        str.Spess = CDbl(Val(it.zenvozo.[base].ZenvozoUtil.VirgPunto(EstraiDato(f, "spessore")))) / 1000
        str.Lambda = CDbl(Val(it.zenvozo.[base].ZenvozoUtil.VirgPunto(EstraiDato(f, "conduttivita"))))
        ' With no conductivity it is worked out from thickness and thermal resistance: 0.25 / 0.5
        ' gives 0.5. When conductivity is present, the resTermica line is skipped later by the
        ' search for massaVol.
        If str.Lambda = 0 Then
            Dim xResTerm As Double = Val(it.zenvozo.base.ZenvozoUtil.VirgPunto(EstraiDato(f, "resTermica")))
            If xResTerm > 0 Then str.Lambda = str.Spess / xResTerm
        End If
        str.Rho = CDbl(Val(it.zenvozo.[base].ZenvozoUtil.VirgPunto(EstraiDato(f, "massaVol"))))
        ' The heat capacity value is multiplied by 1000, so 0.84 gives 840.
        str.C = CDbl(Val(it.zenvozo.[base].ZenvozoUtil.VirgPunto(EstraiDato(f, "capTerm")))) * 1000
        str.Mu = CDbl(Val(it.zenvozo.[base].ZenvozoUtil.VirgPunto(EstraiDato(f, "resVapore"))))
        ' A negative vapour resistance is turned positive, so -5 gives 5.
        If str.Mu < 0 Then str.Mu *= -1
        Return str
    End Function

    ''' <summary>
    ''' Reads forward until a line whose first "&lt;" opens this tag. The value is taken from the
    ''' same line, up to the first "&lt;/". Every call consumes lines, so tags must be requested in
    ''' the order they appear in the file. At the end of the file it gives Nothing.
    ''' </summary>
    Private Function EstraiDato(ByRef f As System.IO.StreamReader, ByVal tag As String) As String
        Dim tg As String = ""
        Dim strIn As String = ""
        Do While tg <> "<" & tag & ">"
            strIn = f.ReadLine
            If strIn Is Nothing Then Return Nothing
            Try
                ' A line with no "<" makes Substring throw and is skipped. The text compared has
                ' tag length plus two characters, so when looking for "tipo" a line "<tipologia>"
                ' yields "<tipol" and does not match.
                tg = strIn.Substring(strIn.IndexOf("<"), tag.Length + 2)
            Catch ex As Exception
                tg = ""
            End Try
        Loop
        ' The value runs from the end of the opening tag to the first "</": "<tipo>B2</tipo>"
        ' gives "B2".
        EstraiDato = strIn.Substring(strIn.IndexOf("<" & tag & ">") + tag.Length + 2, strIn.IndexOf("</") - strIn.IndexOf("<" & tag & ">") - tag.Length - 2)
    End Function

    ''' <summary>
    ''' esporta xml e immagine termica
    ''' </summary>
    Sub CreaZip(ByRef po As ClsPonte, ByRef gra As ClsGraf)
        Dim sdFile As New SaveFileDialog()
        sdFile.Filter = "File compresso (*.zip)|*.zip"
        sdFile.FileName = po.descr
        ' Cancelling the dialog or leaving the name empty ends the export with nothing written.
        If sdFile.ShowDialog(FrmMainIris) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim fis As String = sdFile.FileName
        If fis = "" Then Exit Sub
        ' The temporary folder is reused between exports, and the archive takes everything found
        ' in it.
        Dim fold As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "IrisEC")
        If Not My.Computer.FileSystem.DirectoryExists(fold) Then
            My.Computer.FileSystem.CreateDirectory(fold)
        End If
        Dim xmlFile As String = IO.Path.Combine(fold, "Iris.xml")
        'esporta XML
        ScriviXmlOut(po, xmlFile)
        'esporta immagini
        gra.DisegnaRis(600, 600, 0, 0, po.TMaxScala, po.TMinScala)
        gra.img.Save(IO.Path.Combine(fold, "Iris_0.png"))
        gra.DisegnaRis(600, 600, 1, 0, po.FMax, po.FMin)
        gra.img.Save(IO.Path.Combine(fold, "Iris_1.png"))

        'archivio finale
        Try
            ' An existing archive is deleted first because ZipFile.CreateFromDirectory throws when
            ' the destination file already exists.
            If My.Computer.FileSystem.FileExists(fis) Then
                My.Computer.FileSystem.DeleteFile(fis)
            End If
            System.IO.Compression.ZipFile.CreateFromDirectory(fold, fis)
            MessageBox.Show("Esportazione completata")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes tipo, psi, frsi_min, frsi, temp, temp_min, hum_type and worst_month, with numbers in
    ''' six-decimal format passed through VirgPunto.
    ''' </summary>
    Private Sub ScriviXmlOut(ByRef po As ClsPonte, ByVal xmlFile As String)
        Dim tipo As String
        Dim xOut As System.IO.StreamWriter
        xOut = My.Computer.FileSystem.OpenTextFileWriter(xmlFile, False)
        xOut.WriteLine("<?xml version='1.0' encoding='UTF-8'?>")
        xOut.WriteLine("<Iris>")
        tipo = po.Cat & po.Tipo.ToString
        'BUG 4215
        Select Case po.Cat
            Case "C"
                If po.Tipo < 4 Then
                    tipo = "Ca" & po.Tipo.ToString
                Else
                    tipo = "Cb" & (po.Tipo - 3).ToString
                End If
            Case "B"
                Select Case po.Tipo
                    Case 3, 4
                        tipo = "IF" & (po.Tipo - 2).ToString
                    Case 5, 6
                        tipo = "SF" & (po.Tipo - 4).ToString
                    Case 7, 8
                        tipo = "NF" & (po.Tipo - 6).ToString
                End Select
            Case "IW"
                If po.Tipo < 3 Then
                    tipo = "IWa" & po.Tipo.ToString
                Else
                    tipo = "IWb" & (po.Tipo - 2).ToString
                End If
            Case "P"
                If po.Tipo > 2 Then
                    tipo = "S1"
                End If
        End Select
        xOut.WriteLine("" & vbTab & "<tipo>" & tipo & "</tipo>")
        xOut.WriteLine("" & vbTab & "<psi>" & it.zenvozo.base.ZenvozoUtil.VirgPunto(po.PsiEst.ToString("0.000000")) & "</psi>")
        xOut.WriteLine("" & vbTab & "<frsi_min>" & it.zenvozo.base.ZenvozoUtil.VirgPunto(modIris.prog.condInt.FrsiMax80.ToString("0.000000")) & "</frsi_min>")
        'frsi
        'verifica se è presente un mese valido
        Dim xTin As Double = 20
        Dim xPhiI As Double = modIris.prog.condInt.URInv.Value
        If po.cli.IndMese > 0 And po.cli.IndMese < 13 Then
            xTin = modIris.prog.condInt.Ti(po.cli.IndMese)
            xPhiI = modIris.prog.condInt.URi(po.cli.IndMese)
        End If
        ' fRsi is (surface minimum minus outdoor) over (indoor minus outdoor): with 15, -5 and 20
        ' it gives 20 / 25 = 0.8.
        Dim xFrsi As Double = (po.TempSupIntMin - po.cli.Test) / (xTin - po.cli.Test)
        xOut.WriteLine("" & vbTab & "<frsi>" & it.zenvozo.base.ZenvozoUtil.VirgPunto(xFrsi.ToString("0.000000")) & "</frsi>")
        'temp sup
        xOut.WriteLine("" & vbTab & "<temp>" & it.zenvozo.base.ZenvozoUtil.VirgPunto(po.TempSupIntMin.ToString("0.000000")) & "</temp>")
        xOut.WriteLine("" & vbTab & "<temp_min>" & it.zenvozo.base.ZenvozoUtil.VirgPunto(po.cli.TemperSupMin80.ToString("0.000000")) & "</temp_min>")
        'Hum type
        Dim HumType As String = ""
        ' The humidity description depends on the calculation mode 0, 1 or 2; any other mode
        ' writes an empty tag.
        Select Case modIris.prog.condInt.TipoCalcSup
            Case 0
                HumType = "Classe di concentrazione di vapore " & modIris.prog.condInt.IndClass & " - " & it.zenvozo.base.ZenvozoStringhe.SclassiVap(modIris.prog.condInt.IndClass)
            Case 1
                HumType = "Temperatura interna e umidità interna relativa costanti (" & modIris.prog.condInt.Tint & " °C – " & modIris.prog.condInt.PhiI & " %)"
            Case 2
                HumType = "Ricambio d'aria: " & it.zenvozo.base.ZenvozoUtil.VirgPunto(modIris.prog.condInt.RicAria.ToString) & " vol/h e produzione di vapore: " & it.zenvozo.base.ZenvozoUtil.VirgPunto(modIris.prog.condInt.G.ToString) & " kg/h"
        End Select
        xOut.WriteLine("" & vbTab & "<hum_type>" & HumType & "</hum_type>")
        Dim WorstMonth As String = ""
        ' Month 0 writes "-", 13 writes the design temperature label, and any other index writes
        ' the month name, marked as worst when it equals IndMese80.
        Select Case po.cli.IndMese
            Case 0
                WorstMonth = "-"
            Case 13
                WorstMonth = "Temperatura di progetto"
            Case Else
                WorstMonth = it.zenvozo.base.ZenvozoUtil.Mese(po.cli.IndMese)
                If po.cli.IndMese = modIris.prog.condInt.IndMese80 Then
                    WorstMonth += " (peggiore)"
                End If
        End Select
        xOut.WriteLine("" & vbTab & "<worst_month>" & WorstMonth & "</worst_month>")
        xOut.WriteLine("</Iris>")
        ' Flushing and closing here finishes the file before CreaZip zips the folder.
        xOut.Flush()
        xOut.Close()
        xOut.Dispose()
        xOut = Nothing
    End Sub
End Module
