''' <summary>
''' The schedule of the modules of one subject of a class: for each module its dates and the
''' lessons (or hours) of the curriculum, taught and missed.
''' </summary>
Partial Public Class EB178b
    Inherits Telerik.Reporting.Report

    Public Class Construtor
        Public Property IDRelatorio As String
        Public Property AnoLetivo As String
        Public Property NomeTurma As String
        Public Property Disciplina As String
        Public Property Docente As String
        ''' <summary>The counts are hours, not lessons.</summary>
        Public Property ValoresEmHoras As Boolean
    End Class

    Public Class Formula
        Public Property NumOrdem As String
        Public Property Modulo As String
        Public Property DataInicio As String
        Public Property DataFim As String
        Public Property TemposCurriculares As String
        Public Property TemposDados As String
        Public Property TemposFalta As String
    End Class

    Public Sub New(construtor As Construtor)
        InitializeComponent()
        txtIDRelatorio.Value = construtor.IDRelatorio
        txtAnoLetivo.Value = construtor.AnoLetivo
        txtNomeTurma.Value = construtor.NomeTurma
        txtDisciplina.Value = construtor.Disciplina
        txtDocente.Value = construtor.Docente
        txtUnidade.Value = If(construtor.ValoresEmHoras, "Horas", "Tempos")
    End Sub

    Public Sub AddSource(formulas As List(Of Formula))
        DataSource = formulas
    End Sub
End Class
