''' <summary>
''' The summaries of the lessons a teacher gave a class in a period, one line per summary, in the order added.
''' </summary>
Partial Public Class EB033
    Inherits Telerik.Reporting.Report

    Public Class Construtor
        Public Property IDRelatorio As String
        Public Property AnoLetivo As String
        Public Property Turma As String
    End Class

    Public Class Formula
        Public Property Data As String
        Public Property Tempo As String
        Public Property Disciplina As String
        Public Property Turno As String
        Public Property Docente As String
        Public Property NumSumario As String
        Public Property TextoSumario As String
        Public Property FaltasAluno As String
    End Class

    Private ReadOnly formulas As New List(Of Formula)

    ''' <param name="financiado">A class funded by the European social fund shows the fund's logo.</param>
    Public Sub New(construtor As Construtor, financiado As Boolean)
        InitializeComponent()
        txtIDRelatorio.Value = construtor.IDRelatorio
        txtAnoLetivo.Value = construtor.AnoLetivo
        txtTurma.Value = construtor.Turma
        picLogotipoFinanciamento.Visible = financiado
    End Sub

    Public Sub AddSource(formula As Formula)
        formulas.Add(formula)
    End Sub

    ''' <summary>
    ''' Binds the report to the summaries added so far.
    ''' </summary>
    Public Sub SetToReport()
        DataSource = formulas
    End Sub
End Class
