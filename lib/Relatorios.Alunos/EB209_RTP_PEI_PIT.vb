''' <summary>
''' A document of the measures of support to learning and inclusion of a student: the technical
''' report (RTP), the individual educational programme (PEI) or the individual transition plan
''' (PIT), with the answers of its questionnaire and the people responsible.
''' </summary>
Partial Public Class EB209_RTP_PEI_PIT
    Inherits Telerik.Reporting.Report

    Public Enum Relatorio
        RTP
        PEI
        PIT
    End Enum

    Public Class Dados
        Public Property IDRelatorio As String
        Public Property AnoLetivo As String
        Public Property Escola As String
        Public Property Nome As String
        Public Property DataDeNascimento As String
        Public Property Idade As String
        Public Property NivelEducacaoEnsino As String
        Public Property AnoEscolaridade As String
        Public Property NomeTurma As String
        Public Property NomeEE As String
        Public Property NomeCoordenadorIMP As String
        Public Property NomeEMAEI As String
        Public Property NomeDiretor As String
        Public Property NomePresidenteCP As String
        Public Property DataHomologacao As String
        Public Property Questionario As List(Of SubQuestionarios_Perguntas.Formula)
        Public Property ResponsaveisMedidas As List(Of SubDL54_Responsaveis.Responsavel)
        Public Property ResponsaveisPIT As List(Of SubDL54_Responsaveis.Responsavel)
    End Class

    Public ReadOnly Property Tipo As Relatorio

    Public Sub New(tipo As Relatorio)
        InitializeComponent()
        Me.Tipo = tipo
        txtTipo.Value = tipo.ToString()
    End Sub

    Public Sub SetToReport(dados As Dados)
        DataSource = dados
    End Sub
End Class
