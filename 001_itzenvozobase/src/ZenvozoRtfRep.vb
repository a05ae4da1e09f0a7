' Holds shared MigraDoc layout helpers for building a report. A two-column table is built once, on
' first read of Table2, and the same instance is returned on every later read. DefinisciStili sets
' page margins and the Normal, Heading1–Heading4 and Footer styles of a document, so text added
' afterwards picks up these fonts, sizes and alignments.
Imports System
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables


Public NotInheritable Class ZenvozoRtfRep
    Public Shared lightGray As Color = Color.FromRgb(242, 242, 242)

    ''' <summary>
    ''' Lazy accessor: the table is created on the first read only, and every caller receives and
    ''' edits that same shared Table object.
    ''' </summary>
    Public Shared ReadOnly Property Table2() As Table
        Get
            If _table2 Is Nothing Then
                InitializeTable2()
            End If
            Return _table2
        End Get
    End Property
    Private Shared _table2 As Table
    ''' <summary>
    ''' Builds a bordered table whose rows are vertically centred, with a 5.5cm light-gray label
    ''' column and an 11.5cm centred column, 17cm wide in all.
    ''' </summary>
    Private Shared Sub InitializeTable2()
        _table2 = New Table()
        _table2.Borders.Width = 1
        _table2.Rows.VerticalAlignment = VerticalAlignment.Center
        ' AddColumn returns the new Column, so shading and alignment apply to every cell of that
        ' column, not only to one row.
        _table2.AddColumn("5.5cm").Shading.Color = lightGray
        _table2.AddColumn("11.5cm").Format.Alignment = ParagraphAlignment.Center

    End Sub 'InitializeTable2
    ''' <summary>
    ''' Only the last section's margins are set, so the section must already exist when this is
    ''' called, and earlier sections keep their own margins.
    ''' </summary>
    Public Shared Sub DefinisciStili(ByVal doc As Document)
        doc.LastSection.PageSetup.TopMargin = "2.5cm"
        doc.LastSection.PageSetup.BottomMargin = "2cm"
        doc.LastSection.PageSetup.RightMargin = "2cm"
        doc.LastSection.PageSetup.LeftMargin = "2cm"
        Dim norm As MigraDoc.DocumentObjectModel.Style = doc.Styles("Normal")
        norm.Font.Name = "Arial"
        norm.Font.Size = 10
        norm.Font.Color = Colors.Black
        norm.ParagraphFormat.Alignment = ParagraphAlignment.Justify

        norm.Font.Subscript = False
        norm.ParagraphFormat.LineSpacingRule = LineSpacingRule.Single
        Dim Title As MigraDoc.DocumentObjectModel.Style = doc.Styles("Heading1")
        Title.Font.Name = "Arial"
        Title.Font.Size = 14
        Title.Font.Bold = True
        Title.ParagraphFormat.Alignment = ParagraphAlignment.Center
        Title.ParagraphFormat.SpaceAfter = 6
        Title.ParagraphFormat.SpaceBefore = 6
        Dim Heading As MigraDoc.DocumentObjectModel.Style = doc.Styles("Heading2")
        Heading.Font.Name = "Arial"
        Heading.Font.Size = 13
        Heading.Font.Bold = True
        Heading.ParagraphFormat.Alignment = ParagraphAlignment.Justify

        Dim Heading3 As MigraDoc.DocumentObjectModel.Style = doc.Styles("Heading3")
        Heading3.Font.Name = "Arial"
        Heading3.Font.Size = 12
        Heading3.Font.Bold = True
        Heading3.ParagraphFormat.Alignment = ParagraphAlignment.Justify

        Dim Heading4 As MigraDoc.DocumentObjectModel.Style = doc.Styles("Heading4")
        Heading4.Font.Name = "Arial"
        Heading4.Font.Size = 11
        Heading4.Font.Bold = True
        Heading4.ParagraphFormat.Alignment = ParagraphAlignment.Justify

        ' A centred tab stop at 8cm lets footer text placed after a tab be centred around that
        ' point.
        doc.Styles("Footer").ParagraphFormat.AddTabStop("8cm", TabAlignment.Center)

    End Sub
End Class
