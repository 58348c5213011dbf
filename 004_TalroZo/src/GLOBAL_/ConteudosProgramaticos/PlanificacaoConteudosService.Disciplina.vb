Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.ConteudosProgramaticos
    Partial Public Class PlanificacaoConteudosService
        ''' <summary>
        ''' The planned contents (D_PlanificacaoConteudos, not deleted) of a subject of a course's
        ''' year, option group, subject type and module in a school year, for one application, in
        ''' NumeroOrdem order.
        ''' </summary>
        Public Shared Function DaPlanificacaoDisciplina(idCurso As Integer, idAno As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idModulo As Integer, anoLetivo As Integer, aplicacao As AppItem) As List(Of DALDTOs.DTOPlanificacaoConteudos)
            Return SQL.Q(BdItem.Planificacao,
                         "select * from D_PlanificacaoConteudos where FK_Curso = @IdCurso and FK_Ano = @IdAno and FK_Disciplina = @IdDisciplina and FK_GrupoOpcaoDisciplinar = @IdGrupo" &
                         " and Fk_TipoDisciplina = @IdTipo and FK_Modulo = @IdModulo and AnoLectivo = @anoLetivo and AplicacaoOrigem = @aplicacao and DeletedOn is null order by NumeroOrdem",
                         SQL.Parameter("IdCurso", idCurso), SQL.Parameter("IdAno", idAno), SQL.Parameter("IdDisciplina", idDisciplina),
                         SQL.Parameter("IdGrupo", idGrupo), SQL.Parameter("IdTipo", idTipo), SQL.Parameter("IdModulo", idModulo),
                         SQL.Parameter("anoLetivo", anoLetivo), SQL.Parameter("aplicacao", CInt(aplicacao))).ToTypedList(Of DALDTOs.DTOPlanificacaoConteudos)()
        End Function
    End Class
End Namespace
