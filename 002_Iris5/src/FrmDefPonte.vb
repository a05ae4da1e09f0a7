' Declares the controls and working state of a designer-managed Windows Forms form that holds a
' ClsPonte object. As a Partial class, it merges at compile time with the class's other
' declarations, so these fields are shared across all its parts.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmDefPonte
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses bind to this control's events; assigning
    ''' another TextBox to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents TxtBtr2 As System.Windows.Forms.TextBox
    Friend WithEvents PnlBtr3 As System.Windows.Forms.Panel
    Friend WithEvents BtnBtr3 As System.Windows.Forms.Button
    Friend WithEvents CboBtr3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TxtBtr3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Grid columns are kept as fields so code can refer to a column directly instead of by index
    ''' or name.
    ''' </summary>
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtPerimetro As System.Windows.Forms.TextBox
    Friend WithEvents txtArea As System.Windows.Forms.TextBox
    Friend WithEvents lblD As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents BtnInfoMat As System.Windows.Forms.Button
    Friend WithEvents btnC As System.Windows.Forms.Button
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn

    'oggetti di lavoro
    Private ponte As ClsPonte
    Private IDvers As Integer   'indice del vettore ponti (il numerro del ponte in pratica)
    Private grafica As ClsGraf  ' oggetto per la descrizione grafica del ponte con multistrati
    Private gestFrm As ClsGestForm
    Private catMat As String
    Private provDato As String
    Private iIni As Integer
    ''' <summary>
    ''' As a Byte this holds only 0 to 255, and with VB's default overflow checking, assigning a
    ''' value outside that range throws.
    ''' </summary>
    Private bUte As Byte
    'dati di appoggio
    Private IDmat As Integer
    'variabile di lavoro
    Private indOrizz As Integer
    ''' <summary>
    ''' Like the other Integer fields, this starts at zero until code assigns it.
    ''' </summary>
    Private indVert As Integer

    'zoom
    Private Wimg As Integer
    ''' <summary>
    ''' Integer fields hold whole numbers only, so a zoomed size stored here loses any fractional
    ''' part.
    ''' </summary>
    Private Himg As Integer

End Class
