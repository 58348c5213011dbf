Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace Auxilios
    ''' <summary>
    ''' The subject types of the scientific-humanistic courses of the new decree (internal codes 278 to
    ''' 281) that the school's copies of those courses take.
    ''' </summary>
    Public Class BuildMatriz

        ''' <summary>
        ''' One entry per matrix row of the official courses 278 to 281 that has a subject type:
        ''' course code, order, subject, option group and type (C_CorrespondenciaTipoDisciplinasSecundario).
        ''' </summary>
        ''' <remarks>Rests on the official courses' own curricula, which CriaCurriculo copies with the same order, subject and group.</remarks>
        Public Function Build() As List(Of DTOMatriz)
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Curso.Codigo_InternoColumn.QualifiedName & " Codigo_Interno",
                                               DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName & " Ordem",
                                               DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " FK_Disciplina",
                                               DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " FK_GrupoOpcaoDisciplinar",
                                               DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & " FK_TipoDisciplina") _
                .From(DALENSINOBASICO.Curso.Schema) _
                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn, DALENSINOBASICO.Curso.Pk_CursoColumn) _
                .InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0) _
                .And(DALENSINOBASICO.Curso.Columns.Codigo_Interno).In(278, 279, 280, 281) _
                .ExecuteDataSet().Tables(0)

            Return (From r As DataRow In dt.Rows
                    Select New DTOMatriz(r.Try("Codigo_Interno", 0), r.Try("Ordem", 0), r.Try("FK_Disciplina", 0),
                                         r.Try("FK_GrupoOpcaoDisciplinar", 0), r.Try("FK_TipoDisciplina", 0))).ToList()
        End Function

    End Class
End Namespace
