' Contract for an alert generator with an ID whose GeraAlertas returns texts keyed by alert type.
' TipoAlerta numbers ten kinds from 0 to 9, each with a display text in its Description attribute.
Imports System.ComponentModel

Namespace GLOBAL_.Alertas.Gerador

	Public Interface IGeradorAlertas

		Enum TipoAlerta

			<Description("Sumários em atraso")>
			SumariosEmFalta = 0

			<Description("Faltas do docente")>
			FaltasDocente = 1

			<Description("Alertas para o(a) diretor(a) de turma")>
			AlertaDT = 2

			<Description("Pedido de atualização de dados")>
			AlertaAtualizacaoDados = 3

			<Description("Documentos de identificação a caducar ou já caducados")>
			AlertaDocID = 4

			<Description("Alunos maiores de idade ou que o serão nos próximos 30 dias")>
			AlertaAlunosMaiores18 = 5

			<Description("Validação de classificações")>
			DisciplinasComModulosParaAutorizarNotasDT = 6

			<Description("Módulos por avaliar")>
			DisciplinasComModulosPorAvaliar = 7

			<Description("Resumo de alunos com módulos por avaliar")>
			AlunosComModulosPorAvaliar = 8

			<Description("Resumo de alunos com módulos por avaliar da direcção de turma")>
			AlunosComModulosPorAvaliarDT = 9

		End Enum

		Readonly Property ID As Integer

		''' <summary>
		''' A dictionary key occurs once, so one call yields at most one text per TipoAlerta.
		''' </summary>
		Function GeraAlertas() As Dictionary(Of TipoAlerta, String)

	End Interface
End Namespace
