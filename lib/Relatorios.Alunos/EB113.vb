Namespace EB113
    ''' <summary>
    ''' A behaviour record of a pupil.
    ''' </summary>
    Public Class Formula
        Public Property Data As String
        Public Property Turma As String
        Public Property NumAluno As String
        Public Property NomeAluno As String
        Public Property Docente As String
        Public Property TextoComportamento As String
    End Class

    ''' <summary>
    ''' The behaviour records of the pupils of classes, one line per record.
    ''' </summary>
    Partial Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New(idRelatorio As String)
            InitializeComponent()
            txtIDRelatorio.Value = idRelatorio
        End Sub

        Public Sub SetToReport(formulas As List(Of Formula))
            DataSource = formulas
        End Sub
    End Class
End Namespace
