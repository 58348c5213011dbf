''' <summary>
''' The list of students whose vaccines are out of date on a day: one line per student and vaccine.
''' </summary>
Partial Public Class EB200
    Inherits Telerik.Reporting.Report

    Public Class Info
        Public Property AnoLetivo As String
        Public Property Data As String
        Public Property IdRelatorio As String
    End Class

    Public Class Formula
        Public Property NumProcesso As String
        Public Property NomeAluno As String
        Public Property Turma As String
        Public Property IdAno As Integer
        Public Property DescricaoVacina As String
        Public Property UltimaDose As String
        Public Property ProximaDose As String
    End Class

    Public Sub New(info As Info, formulas As List(Of Formula))
        InitializeComponent()
        txtAnoLetivo.Value = info.AnoLetivo
        txtData.Value = info.Data
        txtIdRelatorio.Value = info.IdRelatorio
        DataSource = formulas
    End Sub
End Class
