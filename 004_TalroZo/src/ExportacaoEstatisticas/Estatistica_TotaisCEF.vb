' Carries one row of totals for a statistics export as plain auto-implemented properties. It
' shares the seven IDadosEstatisticosTotais members with the other total classes and adds
' descriptive course fields plus three student counts.
Imports TalroZo.ExportacaoEstatisticas.Interfaces

Namespace ExportacaoEstatisticas
Public Class Estatistica_TotaisCEF
	Implements IDadosEstatisticosTotais

	Public Property AnoLetivo() As Integer Implements IDadosEstatisticosTotais.AnoLetivo
	Public Property CodigoMunicipio() As Integer Implements IDadosEstatisticosTotais.CodigoMunicipio
	Public Property CodigoAgrupamento() As Integer Implements IDadosEstatisticosTotais.CodigoAgrupamento
	Public Property CodigoEscola() As Integer Implements IDadosEstatisticosTotais.CodigoEscola
	Public Property Curso() As String Implements IDadosEstatisticosTotais.Curso
	Public Property Modalidade() As String Implements IDadosEstatisticosTotais.Modalidade
	Public Property IdCurso() As Integer Implements IDadosEstatisticosTotais.IdCurso
	Public Property EscolaridadeAcesso() As String
	Public Property Tipo() As String
	''' <summary>
	''' Inicio and Duracao are kept as free text, so no date or length is parsed or checked here.
	''' </summary>
	Public Property Inicio() As String
	Public Property Duracao() As String
	Public Property Qualificacao_Nivel() As String
	Public Property TotalAlunos() As Integer
	Public Property NumAlunosCEI() As Integer
	Public Property NumAlunosRedutores() As Integer
End Class
End Namespace
