Namespace EnsinoBasico
    ''' <summary>
    ''' CEF courses whose subjects are taught in UFCD modules: a subject uses UFCDs when its matrix row has modules
    ''' (M_MatrizModuloVocacional).
    ''' </summary>
    Public Class ServiceCEF

        Public Shared Function GetDisciplinaUsaUFCDs(pkMatrizCurricular As Integer) As Boolean
            Return InovarDal.DALENSINOBASICO.DB.Select("TOP 1 " & InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn.QualifiedName) _
                   .From(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Schema) _
                   .Where(InovarDal.DALENSINOBASICO.MatrizModuloVocacional.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular) _
                   .ExecuteScalar(Of Integer)() > 0
        End Function

        ''' <summary>
        ''' Whether the matrix row, as a row of that course, uses UFCDs.
        ''' </summary>
        Public Shared Function GetCursoMatrizUsaUFCDs(pkCurso As Integer, pkMatrizCurricular As Integer) As Boolean
            Return New InovarDal.DALENSINOBASICO.MatrizCurricular(pkMatrizCurricular).Fk_Curso = pkCurso AndAlso GetDisciplinaUsaUFCDs(pkMatrizCurricular)
        End Function

        ''' <summary>
        ''' Whether the course of the class has any subject in UFCDs.
        ''' </summary>
        Public Shared Function GetTurmaUsaUFCDs(pkTurma As Integer) As Boolean
            Return New Vocacional.CursoService().GetIfTurmaOfereceModulos(pkTurma)
        End Function

        ''' <summary>
        ''' Whether the subject, in the course of the class, is taught in UFCDs.
        ''' </summary>
        Public Shared Function GetTurmaDisciplinaUsaUFCDs(pkTurma As Integer, pkDisciplina As Integer) As Boolean
            Dim pkCurso = New CurriculosService().DaPKCursoPelaTurma(pkTurma)
            Dim matriz = New InovarDal.DALENSINOBASICO.MatrizCurricularCollection() _
                         .Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso, pkCurso) _
                         .Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, pkDisciplina).Load()
            Return matriz.Any(Function(m) GetDisciplinaUsaUFCDs(m.Pk_MatrizCurricular))
        End Function

    End Class
End Namespace
