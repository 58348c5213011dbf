' Carries one row of totals for a statistics export with no logic, implementing the same seven
' IDadosEstatisticosTotais members as the other total classes.
Imports TalroZo.ExportacaoEstatisticas.Interfaces

Namespace ExportacaoEstatisticas
Public Class Estatistica_TotaisEFA
	Implements IDadosEstatisticosTotais

	Public Property AnoLetivo() As Integer Implements IDadosEstatisticosTotais.AnoLetivo
	Public Property CodigoMunicipio() As Integer Implements IDadosEstatisticosTotais.CodigoMunicipio
	Public Property CodigoAgrupamento() As Integer Implements IDadosEstatisticosTotais.CodigoAgrupamento
	Public Property CodigoEscola() As Integer Implements IDadosEstatisticosTotais.CodigoEscola
	Public Property Curso() As String Implements IDadosEstatisticosTotais.Curso
	Public Property Modalidade() As String Implements IDadosEstatisticosTotais.Modalidade
	Public Property IdCurso() As Integer Implements IDadosEstatisticosTotais.IdCurso
	Public Property Instituicao() As String
	Public Property Tipo() As String
	Public Property Inicio() As String
	Public Property Duracao() As String

	''' <summary>
	''' Unlike Estatistica_TotaisCEF, this class keeps only this one count, with no NumAlunosCEI or
	''' NumAlunosRedutores.
	''' </summary>
	Public Property TotalAlunos() As Integer

End Class
End Namespace
