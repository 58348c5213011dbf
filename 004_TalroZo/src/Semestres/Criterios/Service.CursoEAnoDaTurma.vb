Imports MilaLia.Core.Shared

Namespace Semestres.Criterios

    ''' <summary>
    ''' Lookups the criteria of the semesters share.
    ''' </summary>
    Partial Public Class Service

        ''' <summary>The curriculum, school year (Fk_Ano) and school year (AnoLectivo) of a class.</summary>
        Public Class TurmaCursoAnoHelper
            Public Property idCurriculo As Integer
            Public Property idAno As Integer
            Public Property anoLetivo As Integer
        End Class

        ''' <summary>
        ''' The curriculum of the class as the criteria key it, as CriteriosV2.Service.GetCursoEAnoDaTurma reads it: for the
        ''' professional application the course offer number (NumeroOfertaCurso) with year and school year 0 (the
        ''' professional criteria are stored so); else the course of the class's curricular offers. A class not found gives zeros.
        ''' </summary>
        Public Shared Function GetCursoEAnoDaTurma(idTurma As Integer, app As AppItem) As TurmaCursoAnoHelper
            If app = AppItem.Profissional OrElse app = AppItem.Inovar_Profissional Then
                Dim turmaProf As New BriteRix.DAL.Turma(idTurma)
                If turmaProf.IsNew Then Return New TurmaCursoAnoHelper
                Return New TurmaCursoAnoHelper With {.idCurriculo = turmaProf.NumeroOfertaCurso, .idAno = 0, .anoLetivo = 0}
            End If

            Dim turma As New InovarDal.DALENSINOBASICO.Turma(idTurma)
            If turma.IsNew Then Return New TurmaCursoAnoHelper
            Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn.QualifiedName & " Fk_Curso") _
                .From(InovarDal.DALENSINOBASICO.MatrizCurricular.Schema) _
                .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(InovarDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .ExecuteDataSet().Tables(0)
            Dim idCurso As Integer = If(dt.Rows.Count = 0, 0, dt.Rows(0).Try("Fk_Curso", 0))
            Return New TurmaCursoAnoHelper With {.idCurriculo = idCurso, .idAno = turma.Fk_Ano, .anoLetivo = turma.AnoLectivo}
        End Function

    End Class

End Namespace
