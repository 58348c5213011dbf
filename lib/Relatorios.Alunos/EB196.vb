Namespace EB196
    ''' <summary>
    ''' The students of a teacher's non-teaching activities: one line per student and activity,
    ''' with its dates and the lessons given and missed.
    ''' </summary>
    Public Class Formula
        Public Property NomeProfessor As String
        Public Property DadosAlunos As List(Of Dados)

        Public Class Dados
            Public Property NomeActividade As String
            Public Property Inicio As String
            Public Property Termo As String
            Public Property NumProcesso As String
            Public Property NomeAluno As String
            Public Property Ano As String
            Public Property Turma As String
            Public Property TDados As String
            Public Property TFaltas As String
        End Class
    End Class

    ''' <summary>
    ''' The students of a teacher's non-teaching activities.
    ''' </summary>
    Partial Public Class RelatorioEB196
        Inherits Telerik.Reporting.Report

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Sub SetToReport(formula As Formula)
            txtNomeProfessor.Value = formula.NomeProfessor
            DataSource = formula.DadosAlunos
        End Sub
    End Class
End Namespace
