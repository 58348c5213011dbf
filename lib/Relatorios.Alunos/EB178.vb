''' <summary>
''' The schedule of the subjects of a class: for each subject its dates and the lessons (or hours)
''' of the curriculum, taught and missed.
''' </summary>
Partial Public Class EB178
    Inherits Telerik.Reporting.Report

    Public Class Construtor
        Public Property IDRelatorio As String
        Public Property AnoLetivo As String
        Public Property NomeTurma As String
        ''' <summary>The counts are hours, not lessons.</summary>
        Public Property ValoresEmHoras As Boolean
    End Class

    Public Class Formula
        Public Property Disciplina As String
        Public Property Docente As String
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
        txtUnidade.Value = If(construtor.ValoresEmHoras, "Horas", "Tempos")
    End Sub

    Public Sub AddSource(formulas As List(Of Formula))
        DataSource = formulas
    End Sub
End Class
