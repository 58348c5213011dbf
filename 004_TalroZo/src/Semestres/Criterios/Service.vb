Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.IdentOrmModel.CriteriosSemestre
Imports MilaLia.Core.Shared

Namespace Semestres.Criterios
    ''' <summary>
    ''' The evaluation criteria setups (AnosCriteriosAvaliacaoSemestres, kept by CriteriosFactory) that
    ''' apply to a class.
    ''' </summary>
    Public Class Service

        ''' <summary>
        ''' The setups of the subject (discipline, type, option group and module) for the class's
        ''' curriculum and year, the school year, the organisation of the year and the application.
        ''' </summary>
        Public Shared Function GetCriteriosDaTurmaDisciplina(idTurma As Integer, idDisciplina As Integer, idTipoDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer,
                                                             anoLetivo As Integer, idOrganizacao As Integer, idModulo As Integer, app As AppItem) As List(Of AnosCriteriosAvaliacaoSemestres)
            Dim turma As New Turma(idTurma)
            Dim dt = DB.Select(MatrizCurricular.Fk_CursoColumn.QualifiedName & " Fk_Curso").From(OfertaCurricular.Schema).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma).
                And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(idDisciplina).ExecuteDataSet().Tables(0)
            Dim res As New List(Of AnosCriteriosAvaliacaoSemestres)
            For Each idCurriculo In dt.Rows.Cast(Of DataRow)().Select(Function(r) r.Try("Fk_Curso", 0)).Distinct()
                res.AddRange(DataAcessFactorys.CriteriosFactory.GetCriteriosByAno(idCurriculo, turma.Fk_Ano, anoLetivo, idOrganizacao, CInt(app)).
                    Where(Function(x) x.IDDisciplina = idDisciplina AndAlso x.IDTipoDisciplina = idTipoDisciplina AndAlso
                                      x.IDGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar AndAlso x.IDModulo = idModulo))
            Next
            Return res
        End Function

    End Class
End Namespace
