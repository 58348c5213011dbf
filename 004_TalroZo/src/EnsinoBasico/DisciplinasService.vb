' Looks up, for one offer-shift id, the discipline, option group and, where available, discipline
' type of the curricular matrix behind it. Each function runs a single joined select, reads only
' the first returned row, and passes 0 as the fallback to DataRows.Try for every column it maps.
' When the id matches nothing, Nothing is returned instead of an object. The professional variant
' uses a separate data layer and reaches the matrix through an extra distribution table.
Imports InovarDal.DALENSINOBASICO
Imports System.Web
Imports Newtonsoft.Json.Linq
Imports Newtonsoft
Imports RestSharp
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions

Namespace EnsinoBasico
Public Class DisciplinasService

    ''' <summary>
    ''' Result shape shared by both lookups; IdTipo is filled only by the non-professional one.
    ''' </summary>
    Public Class DisciplinaOfertaTurno
        Public Property IdDisciplina As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipo As Integer
    End Class

    ''' <summary>
    ''' Joins shift to curricular offer to matrix; the left outer join keeps the row even when the
    ''' matrix has no secondary type correspondence.
    ''' </summary>
    Public Shared Function GetDisciplinaByOfertaTurno(idOfertaTurno As Integer) As DisciplinaOfertaTurno
        Using dt = DB.Select(MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                    CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).From(OfertaTurno.Schema) _
                   .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                   .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                   .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn,
                                  MatrizCurricular.Pk_MatrizCurricularColumn) _
                   .Where(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(idOfertaTurno) _
                   .ExecuteDataSet().Tables(0)

            ' Callers must handle Nothing for an unknown or unlinked shift id.
            If dt.Rows.Count = 0 Then Return Nothing
            ' If several correspondence rows join to the matrix, only the first is read, and no
            ' ordering is applied.
            Dim r = dt.Rows(0)
            Return New DisciplinaOfertaTurno With
                {
                    .IdDisciplina = MilaLia.Core.Extensions.Data.DataRows.Try(r, MatrizCurricular.Columns.Fk_Disciplina, 0),
                    .IdGrupo = MilaLia.Core.Extensions.Data.DataRows.Try(r, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                    .IdTipo = MilaLia.Core.Extensions.Data.DataRows.Try(r, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                }
        End Using
    End Function

    ''' <summary>
    ''' Here the matrix is reached through DistribuicaoCurricular, so all three joins are inner and
    ''' any missing link drops the row.
    ''' </summary>
    Public Shared Function GetDisciplinaByOfertaTurnoProfissional(idOfertaTurno As Integer) As DisciplinaOfertaTurno
        Using dt = BriteRix.DAL.DB.Select(BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina, BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) _
                                   .From(BriteRix.DAL.OfertaTurno.Schema) _
                                   .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                   .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                   .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                   .Where(BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(idOfertaTurno) _
                                   .ExecuteDataSet().Tables(0)

            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            ' IdTipo is not queried here and stays at its Integer default of 0.
            Return New DisciplinaOfertaTurno With
                {
                    .IdDisciplina = MilaLia.Core.Extensions.Data.DataRows.Try(r, BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina, 0),
                    .IdGrupo = MilaLia.Core.Extensions.Data.DataRows.Try(r, BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                }
        End Using
    End Function

End Class
End Namespace
