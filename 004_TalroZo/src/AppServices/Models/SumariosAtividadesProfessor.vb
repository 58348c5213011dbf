' Plain data holders for searching a teacher's summaries. Each SumarioPesquisaParametros describes
' one activity to look up, is built by a factory for its kind of activity, and inherits page
' number and page size from PagingObject. SumariosAtividadesProfessor groups these parameter
' objects into four lists, and PagedResult carries one page of results with an overall count. None
' of the types validates or computes anything.
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Shared
Namespace AppServices.Models
	Public Class UltimoSumario

		Public Property ID As Integer

		Public Property Texto As String

		''' <summary>
		''' Leaves Texto as Nothing and ID as 0; the other constructor sets only Texto.
		''' </summary>
		Public Sub New()

		End Sub

		Public Sub New(texto As String)
			Me.Texto = texto
		End Sub

	End Class

	Public Class SumariosAtividadesProfessor

		''' <summary>
		''' Each list starts empty rather than Nothing, so callers can Add to any group at once; all
		''' four hold the same parameter type.
		''' </summary>
		Public Property Aulas As List(Of SumarioPesquisaParametros) = New List(Of SumarioPesquisaParametros)

		Public Property Cargos As List(Of SumarioPesquisaParametros) = New List(Of SumarioPesquisaParametros)

		Public Property Apoios As List(Of SumarioPesquisaParametros) = New List(Of SumarioPesquisaParametros)

		Public Property Substituicoes As List(Of SumarioPesquisaParametros) = New List(Of SumarioPesquisaParametros)

	End Class

	Public Class PagedResult(Of T)
		Public Property Result As T

		''' <summary>
		''' Set by the caller, not derived from Result, so it can give the count across all pages
		''' while Result holds only one page.
		''' </summary>
		Public Property TotalItems As Integer
		Public Sub New(result As T, totalItems As Integer)
			Me.Result = result
			Me.TotalItems = totalItems
		End Sub
	End Class

	Public Class PagingObject
		''' <summary>
		''' Both default to 0 when not set; no range is checked here.
		''' </summary>
		Public Property Page As Integer

		Public Property ItemsPerPage As Integer

	End Class

	Public Class SumarioPesquisaParametros
		Inherits PagingObject

		Public Property IdEscola As Integer

		Public Property NomeEscola As String

		Public Property NomeTurma As String

		Public Property Descricao As String

		Public Property AplicacaoOrigem As AppItem

		Public Property ModalidadeEnsino As ModalidadeDeEnsino
		''' <summary>
		''' The factory stores the caller's list reference, so later changes to that list show
		''' through this property.
		''' </summary>
		Public Property IdsTurmasOfertasTurnos As List(Of HorarioDocenteConjuntoTurmasAgrupadas)

		Public Property AnoLetivo As Integer

		Public Property Inicio As DateTime

		Public Property Fim As DateTime

		Public Property IdProf As Integer

		Public Property IdTurma As Integer

		Public Property IdDisciplina As Integer

		Public Property Aulaconjunta As Boolean

		Public Property DisciplinaConjunta As Boolean

		Public Property IdProfActividadeNaoLetiva As Integer

		Public Property GrupoApoio As String

		Public Property OrderBy As String

		Public Sub New()

		End Sub

		''' <summary>
		''' Each factory fills only the fields its kind of activity needs; the rest keep their
		''' defaults, e.g. this one leaves AnoLetivo at 0 and Inicio and Fim at DateTime.MinValue.
		''' </summary>
		Public Shared Function FromAula(idProf As Integer, descricao As String, nomeTurma As String, idTurma As Integer, idDisciplina As Integer, idsTurmasOfertasTurnos As List(Of HorarioDocenteConjuntoTurmasAgrupadas), aulaConjunta As Boolean, disciplinaConjunta As Boolean, aplicacao As AppItem, modalidade As ModalidadeDeEnsino) As SumarioPesquisaParametros
			Return New SumarioPesquisaParametros() With {
				.IdProf = idProf,
				.Descricao = descricao,
				.NomeTurma = nomeTurma,
				.IdTurma = idTurma,
				.IdDisciplina = idDisciplina,
				.IdsTurmasOfertasTurnos = idsTurmasOfertasTurnos,
				.Aulaconjunta = aulaConjunta,
				.DisciplinaConjunta = disciplinaConjunta,
				.AplicacaoOrigem = aplicacao,
				.ModalidadeEnsino = modalidade
			}
		End Function

		Public Shared Function FromApoio(idProf As Integer, descricao As String, anoLetivo As Integer, idDisciplina As Integer, grupo As String, modalidade As ModalidadeDeEnsino) As SumarioPesquisaParametros
			Return New SumarioPesquisaParametros() With {
				.IdProf = idProf,
				.Descricao = descricao,
				.GrupoApoio = grupo,
				.IdDisciplina = idDisciplina,
				.AnoLetivo = anoLetivo,
				.ModalidadeEnsino = modalidade
			}
		End Function

		''' <summary>
		''' Unlike FromApoio, which leaves AplicacaoOrigem at the enum default, this fixes the
		''' origin to Alunos and the modality to Regular.
		''' </summary>
		Public Shared Function FromCargo(idProf As Integer, descricao As String, idProfessorAtividade As Integer, anoLetivo As Integer) As SumarioPesquisaParametros
			Return New SumarioPesquisaParametros() With {
				.IdProf = idProf,
				.Descricao = descricao,
				.IdProfActividadeNaoLetiva = idProfessorAtividade,
				.AnoLetivo = anoLetivo,
				.AplicacaoOrigem = AppItem.Alunos,
				.ModalidadeEnsino = ModalidadeDeEnsino.Regular
			}
		End Function

		''' <summary>
		''' Takes a class ID instead of a school year, so AnoLetivo stays 0; origin and modality are
		''' both Profissional.
		''' </summary>
		Public Shared Function FromCargoProfissional(idProf As Integer, descricao As String, idAtividade As Integer, idTurma As Integer) As SumarioPesquisaParametros
			Return New SumarioPesquisaParametros() With {
				.IdProf = idProf,
				.Descricao = descricao,
				.IdProfActividadeNaoLetiva = idAtividade,
				.IdTurma = idTurma,
				.AplicacaoOrigem = AppItem.Profissional,
				.ModalidadeEnsino = ModalidadeDeEnsino.Profissional
			}
		End Function

	End Class

	Public Class Professor

		Public Property Id As Integer

		Public Property Nome As String

	End Class
End Namespace
