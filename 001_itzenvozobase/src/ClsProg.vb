' Holds a project's descriptive data, namely a description, a ClsAnagr record, the intervention
' type and a few flags with defaults, and writes report content into MigraDoc sections.
' ScriviDatiProg fills a project-data table and DefinisciPieDiPagina sets the footer. CreaDoc,
' ScriviDatiEdif, ScriviLegenda and ScriviClima are empty here and are meant to be overridden.
Imports it.zenvozo.base.ZenvozoUtil
Imports it.zenvozo.base.ZenvozoRtfRep
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.RtfRendering
Imports MigraDoc.DocumentObjectModel.Styles
Public Class ClsProg
    Private mDescr As String = ""
    ''' <summary>
    ''' Created up front so that ScriviDatiProg can read its fields without first creating a record.
    ''' </summary>
    Private mAnagr As New ClsAnagr
    Private mTipoInterv As Byte
    ''' ''' '''compreso nella versione 1.4'''
    Private mBdetr As Boolean
    ''' ''' '''incluso nella versione 1.8.6'''
    Private mAnnoLim As Byte = 2
    Private mDestUsoIsPriv As Byte = 1

    Property Descr() As String
        Get
            Return mDescr
        End Get
        Set(ByVal Value As String)
            mDescr = Value
        End Set
    End Property
    Property Anagr() As ClsAnagr
        Get
            Return mAnagr
        End Get
        Set(ByVal Value As ClsAnagr)
            mAnagr = Value
        End Set
    End Property
    Property TipoInterv() As Byte
        Get
            Return mTipoInterv
        End Get
        Set(ByVal Value As Byte)
            mTipoInterv = Value
        End Set
    End Property
    ''' ''' '''compreso nella versione 1.4'''
    Property Bdetr() As Boolean
        Get
            Return mBdetr
        End Get
        Set(value As Boolean)
            mBdetr = value
        End Set
    End Property
    ''' ''' '''incluso nella versione 1.8.6'''
    Property AnnoLim As Byte
        Get
            Return mAnnoLim
        End Get
        Set(value As Byte)
            mAnnoLim = value
        End Set
    End Property
    Property DestUsoIsPriv As Byte
        Get
            Return mDestUsoIsPriv
        End Get
        Set(value As Byte)
            mDestUsoIsPriv = value
        End Set
    End Property
 
    Overridable Sub CreaDoc(ByRef doc As Document)

    End Sub
    Overridable Sub ScriviDatiProg(ByRef sec As Section)
        sec.AddParagraph()
        sec.AddParagraph("DATI DEL PROGETTO", "Heading2")
        ' A clone of Table2 is added so the template itself stays unchanged, and LastTable then
        ' returns that copy.
        sec.Add(Table2.Clone)
        Dim tab As Tables.Table = sec.LastTable
        ' Assumes the template has at least two columns; the value column is left-aligned.
        tab.Columns(1).Format.Alignment = ParagraphAlignment.Left
        ' Adds seven rows, indexed 0 to 6, one for each label-and-value pair written below.
        For ir = 0 To 6
            tab.AddRow()
        Next
        tab(0, 0).AddParagraph("Nome del progetto")
        tab(0, 1).AddParagraph(Descr)
        tab(1, 0).AddParagraph("Committente")
        tab(1, 1).AddParagraph(Anagr.committente)
        tab(2, 0).AddParagraph("Indirizzo")
        tab(2, 1).AddParagraph(Anagr.indirizzo)
        tab(3, 0).AddParagraph("Telefono")
        tab(3, 1).AddParagraph(Anagr.telefono)
        tab(4, 0).AddParagraph("E-mail")
        tab(4, 1).AddParagraph(Anagr.email)
        tab(5, 0).AddParagraph("Calcolo eseguito da")
        tab(5, 1).AddParagraph(Anagr.esecutore)
        tab(6, 0).AddParagraph("Commento")
        tab(6, 1).AddParagraph(Anagr.commento)
    End Sub

    Overridable Sub ScriviDatiEdif(ByRef sec As Section)
    End Sub

    Overridable Sub ScriviLegenda(ByRef sec As Section)
    End Sub

    Overridable Sub ScriviClima(ByRef sec As Section)
    End Sub
    Sub DefinisciPieDiPagina(ByRef sec As Section)
        Dim par As New Paragraph
        par.AddText($"Calcoli eseguiti con il software {UCase(My.Application.Info.ProductName)} {My.Application.Info.Version.Major}.{My.Application.Info.Version.Minor}.{My.Application.Info.Version.Build}")
        ' A clone of par is attached to the footer, not par itself.
        sec.Footers.Primary.Add(par.Clone)
    End Sub

End Class
