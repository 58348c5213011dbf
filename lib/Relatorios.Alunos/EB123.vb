Namespace EB123
    ''' <summary>
    ''' A student's support record in a subject: the difficulties found, the teacher's report and
    ''' the opinions of the class director and of the management.
    ''' </summary>
    Public Class Formula
        Public Property IDRelatorio As String
        Public Property AnoLetivo As String
        Public Property NomeTurma As String
        Public Property Aluno As String
        Public Property Disciplina As String
        Public Property Dificuladades As List(Of Dificuldade)
        Public Property RelatorioDocente As String
        Public Property ParecerDT As String
        Public Property ParecerOrgaoGestao As String

        ''' <summary>
        ''' A difficulty, filled from the listing by column name.
        ''' </summary>
        Public Class Dificuldade
            Public Property NomeDificuldade As String
            Public Property DescricaoDificuldade As String
            Public Property Obs As String
        End Class
    End Class

    ''' <summary>
    ''' A student's support record.
    ''' </summary>
    Partial Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Sub SetToReport(formula As Formula)
            DataSource = formula
        End Sub
    End Class
End Namespace
