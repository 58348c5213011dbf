Namespace EnsinoSecundario
    ''' <summary>
    ''' The curricula of the secondary courses.
    ''' </summary>
    Public Class CurriculosService

        ''' <summary>
        ''' True for the regular secondary courses, those of the scientific-humanistic and the
        ''' technological programmes (by the course's Codigo_Interno); False for any other course
        ''' and for an unknown course.
        ''' </summary>
        Public Function VerificaCursoECientificoTecnologico(pkCurso As Integer) As Boolean
            Dim curso As New InovarDal.DALENSINOBASICO.Curso(pkCurso)
            If curso.IsNew Then Return False
            Return CodigosCursoSecundario.IsCientificoHumanistico(curso.Codigo_Interno) OrElse CodigosCursoSecundario.IsTecnologico(curso.Codigo_Interno)
        End Function

        ''' <summary>
        ''' The parameters of a secondary curricular matrix in a school year: they are stored with the basic ones
        ''' (ParametroCurriculoDisciplina of the basic-education database), so they are read the same way.
        ''' </summary>
        Public Function DaListaParametrosDisciplinaCurriculo(pkMatrizCurricular As Integer, anoLectivo As Integer) As List(Of DALDTOs.DTOParametroCurriculoDisciplina)
            Return New EnsinoBasico.CurriculosService().DaListaParametrosDisciplinaCurriculo(pkMatrizCurricular, anoLectivo)
        End Function

    End Class
End Namespace
