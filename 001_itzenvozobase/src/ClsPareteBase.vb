''' <summary>
''' Struttura a strati: elenco dei materiali con spessore totale e massa superficiale.
''' </summary>
Public Class ClsPareteBase
    ''' <summary>
    ''' Orient &gt; 0: struttura verticale (strati affiancati, flusso orizzontale); 0 e -2: strati
    ''' dall'alto in basso; -1: pavimento (strati dal basso in alto, flusso verso il basso).
    ''' SoloTCorr indica una struttura di sola correzione, non disegnata.
    ''' </summary>
    Public Enum EOrientamento
        Inclinata = -2
        Orizzontale = 0
        Verticale = 1
        Asola = 2
        EstesaPonte = 3
        SoloTCorr = 10
    End Enum

    Public materiali As New System.Collections.ObjectModel.Collection(Of ClsMateriale)
    Public Property Descr As String = ""

    Protected mOrient As Integer
    Protected mSpess As Double
    Protected mMassaSup As Double

    Public Property Orient As Integer
        Get
            Return mOrient
        End Get
        Set(value As Integer)
            mOrient = value
        End Set
    End Property

    ''' <summary>
    ''' Spessore totale [m], aggiornato da CalcMassaSup.
    ''' </summary>
    Public Property Spess As Double
        Get
            Return mSpess
        End Get
        Set(value As Double)
            mSpess = value
        End Set
    End Property

    ''' <summary>
    ''' Massa superficiale Σ ρ·s [kg/m²], aggiornata da CalcMassaSup.
    ''' </summary>
    Public Property MassaSup As Double
        Get
            Return mMassaSup
        End Get
        Set(value As Double)
            mMassaSup = value
        End Set
    End Property

    ''' <summary>
    ''' Somma spessori e masse superficiali di tutti gli strati, celle vuote comprese.
    ''' </summary>
    Public Overridable Sub CalcMassaSup()
        mSpess = 0
        mMassaSup = 0
        For Each m As ClsMateriale In materiali
            mSpess += m.Spess
            mMassaSup += m.MassaSup
        Next
    End Sub
End Class
