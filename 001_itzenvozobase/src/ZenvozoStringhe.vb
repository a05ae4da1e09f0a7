' Holds shared lookup data and helpers that turn numeric codes into Italian labels for intended
' uses, orientations, vapour classes, unheated-room types and adjacent-environment types, with
' empty strings for codes out of range. The shared tables pair period labels with the keys
' "Pubblico", "Privato" and "LOMBARDIA", and pair letters A–F with start and end dates. NomeDupl
' builds a name that is not yet used by any item of a collection, reading each item's Descr
' property through reflection.
Imports System.Collections.Generic

Public NotInheritable Class ZenvozoStringhe

    ''' <summary>
    ''' A start date (Ini) and an end date (Fin) for one heating period; the values in the
    ''' dictionary below are the only ones shown.
    ''' </summary>
    Public Structure PeriodoRiscaldamento
        Public Ini As Date
        Public Fin As Date
        Public Sub New(inizio As Date, fine As Date)
            Ini = inizio
            Fin = fine
        End Sub
    End Structure


#Region "Variabili"
    Public Shared mSdestUso() As String = {"E.1 (1)-(2) Edifici residenziali", "E.1 (1) Collegi, luoghi di ricovero, case di pena, caserme, conventi", _
                                     "E.1 (3) Alberghi, pensioni", "E.2 Uffici e assimilabili", "E.3 Ospedali, cliniche, case di cura e assimilabili", "E.4 (1) Cinema e teatri, sale di riunione per congressi", _
                                     "E.4 (2) Mostre, musei", "E.4 (2) Biblioteche", "E.4 (2) Luoghi di culto", "E.4 (3) Bar", "E.4 (3) Ristoranti", "E.4 (3) Sale da ballo", "E.5 Edifici adibiti ad attività commerciali e assimilabili", _
                                     "E.6 (1) Piscine, saune e assimilabili", "E.6 (2) Palestre e assimilabili", "E.6 (3) Servizi di supporto alle attività sportive", "E.7 Edifici adibiti ad attività scolastiche a tutti i livelli e assimilabili", "E.8 Edifici adibiti ad attività industriali ed artigianali e assimilabili"}

    ''' <summary>
    ''' A list of pairs rather than a dictionary, so the order of the keys and of their period
    ''' labels is kept as written.
    ''' </summary>
    Public Shared ReadOnly PeriodoLim As New List(Of KeyValuePair(Of String, List(Of String)))() From _
    {
        {New KeyValuePair(Of String, List(Of String))("Pubblico", New List(Of String)() From _
        {
            "Dal 01-Ottobre-2015 al 31-Dicembre-2018",
            "Dal 01-Gennaio-2019 al 31-Dicembre-2020",
            "Dal 01-Gennaio-2021"
        })},
        {New KeyValuePair(Of String, List(Of String))("Privato", New List(Of String)() From _
        {
            "Dal 01-Ottobre-2015 al 05-Ottobre-2020",
            "Dal 06-Ottobre-2020 al 31-Dicembre-2020",
            "Dal 01-Gennaio-2021"
        })},
        {New KeyValuePair(Of String, List(Of String))("LOMBARDIA", New List(Of String)() From _
        {
            "Dal 01-Gennaio-2016 al 31-Dicembre-2016",
            "Dal 01-Gennaio-2017"
        })}
    }

    ''' <summary>
    ''' Each letter maps to a period whose end falls after its start, and every period except F runs
    ''' across the change of year.
    ''' </summary>
    Public Shared periodiRiscaldamento As New Dictionary(Of String, PeriodoRiscaldamento)() From _
    {
        {"A", New PeriodoRiscaldamento(New Date(2014, 12, 1), New Date(2015, 3, 15))},
        {"B", New PeriodoRiscaldamento(New Date(2014, 12, 1), New Date(2015, 3, 31))},
        {"C", New PeriodoRiscaldamento(New Date(2014, 11, 15), New Date(2015, 3, 31))},
        {"D", New PeriodoRiscaldamento(New Date(2014, 11, 1), New Date(2015, 4, 15))},
        {"E", New PeriodoRiscaldamento(New Date(2014, 10, 15), New Date(2015, 4, 15))},
        {"F", New PeriodoRiscaldamento(New Date(2015, 1, 1), New Date(2015, 12, 31))}
    }
#End Region


    ''' <summary>
    ''' Returns base itself when no item's Descr equals it; otherwise it appends "(n)" with the
    ''' lowest n from 1 upward whose name is free.
    ''' </summary>
    Public Shared Function NomeDupl(base As String, collection As IEnumerable(Of Object)) As String
        ' nome keeps the name as passed, so the first check is against the full original name,
        ' before any numbered suffix is removed.
        Dim nome As String = base
        Try
            ' A trailing "(digit…)" suffix is cut off so that counting restarts from the bare
            ' name: "Muro(2)", if taken, yields "Muro(1)", then "Muro(2)", and so on, never
            ' "Muro(2)(1)".
            If base.EndsWith(")") AndAlso base.Length > 2 Then
                Dim l As Integer = base.LastIndexOf("("c)
                If l <> -1 AndAlso Char.IsDigit(base(l + 1)) Then base = base.Substring(0, l)
            End If
            Dim counter As Integer = 0

            ' Any exception, such as an item without a readable Descr value, ends the search, and
            ' the name reached so far is returned.
            While collection.Any(Function(el As Object) el.[GetType]().GetProperty("Descr").GetValue(el).Equals(nome))
                counter += 1
                nome = String.Format("{0}({1})", base, counter)
            End While
        Catch ex As Exception

        End Try
        Return nome
    End Function

    ''' <summary>
    ''' The index is 1-based: 1 gives the first label and 4 gives "E.2 Uffici e assimilabili"; zero,
    ''' negatives and values above 18 return an empty string.
    ''' </summary>
    Public Shared Function SdestUso(ByVal Index As Integer) As String
        If (Index <= 0 Or Index > 18) Then
            Return ""
        Else

            Return mSdestUso(Index - 1)

        End If

    End Function

    ''' <summary>
    ''' The index is 0-based, from 0 to 9. A bSigla of 1 returns the abbreviation and any other
    ''' value returns the full name, so 2 gives "SE" or "Sud-Est".
    ''' </summary>
    Public Shared Function Sorient(ByVal Index As Integer, ByVal bSigla As Byte) As String
        Dim mSori() As String = {"Orizzontale", "Sud", "Sud-Est", "Est", "Nord-Est", "Nord", "Nord-Ovest", "Ovest", "Sud-Ovest", "Diffusa"}
        Dim mSigOri() As String = {"Oriz.", "S", "SE", "E", "NE", "N", "NO", "O", "SO", "Diff."}

        If Index >= 0 AndAlso Index < mSori.Length Then
            If bSigla = 1 Then
                Return (mSigOri(Index))
            Else
                Return (mSori(Index))
            End If
        Else
            Return ("")
        End If

    End Function

    ''' <summary>
    ''' The index is 1-based, from 1 to 5; zero, negatives and values above 5 return an empty
    ''' string.
    ''' </summary>
    Public Shared Function SclassiVap(ByVal Index As Integer) As String
        Dim mSclassiv() As String = {"Magazzini per stoccaggio di materiale secco, edifici non occupati", "Uffici, negozi, alloggi con ventilazione meccanica controllata", _
                                     "Alloggi senza ventilazione meccanica controllata, edifici con indice di affollamento non noto", "Palestre, cucine, mense", _
                                     "Edifici particolari, per esempio lavanderie, distillerie, piscine"}
        If Index <= 0 Or Index > 5 Then
            Return ("")
        Else
            Return mSclassiv(Index - 1)
        End If
    End Function

    Public Shared Function TipoAmbNrisc(ByVal Index As Integer) As String
        Dim mT() As String = {"Sottotetto con tasso di ventilazione elevato senza rivestimento con feltro o assito", "Sottotetto con tetto non isolato", "Sottotetto con tetto isolato", _
            "Ambiente con una parete esterna", "Ambiente senza serramenti esterni e con almeno due pareti esterne", "Ambiente con serramenti esterni e con almeno due pareti esterne (per esempio autorimesse)", _
           "Ambiente con tre pareti esterne (per esempio vani scala esterni)", "Piano interrato o seminterrato senza finestre e serramenti esterni", _
            "Piano interrato o seminterrato con finestre e serramenti esterni", "Aree interne di circolazione (senza muri esterni e con ricambio d'aria minore di 0.5 Vol/h", _
            "Aree interne di ventilazione liberamente ventilate", "Controterra", "Vespaio aerato"}

        ' Zero means no selection and gives an empty string; from 1 upward the index is 1-based
        ' into the thirteen labels.
        If Index = 0 Then
            Return ("")
        Else
            Return mT(Index - 1)
        End If

    End Function

    ''' <summary>
    ''' The keys run from -1 to 2, so -1 gives "Controterra" and 0 gives "Esterno"; any other code
    ''' returns an empty string.
    ''' </summary>
    Public Shared Function SAmbConf(ByVal Index As Integer) As String
        Dim mA As New Dictionary(Of Integer, String) From {{-1, "Controterra"}, {0, "Esterno"}, {1, "Zona non riscaldata"}, _
        {2, "Zona riscaldata"}}

        If Not mA.ContainsKey(Index) Then
            Return ""
        Else
            Return mA(Index)
        End If
    End Function
End Class
