Namespace EB113b
    Public Class Construtor
        Public Property IDRelatorio As String
    End Class

    ''' <summary>
    ''' A behaviour record of a pupil with its grade and the legend of the grades.
    ''' </summary>
    Public Class Formula
        Public Property Data As String
        Public Property Turma As String
        Public Property NumAluno As String
        Public Property NomeAluno As String
        Public Property Docente As String
        Public Property TextoComportamento As String
        Public Property Grau As String
        Public Property LegendaGraus As String
    End Class

    ''' <summary>
    ''' The behaviour records of the pupils of classes with their grades, one line per record.
    ''' </summary>
    Partial Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New(construtor As Construtor)
            InitializeComponent()
            txtIDRelatorio.Value = construtor.IDRelatorio
        End Sub

        Public Sub SetToReport(formulas As List(Of Formula))
            DataSource = formulas
        End Sub
    End Class
End Namespace
