Namespace Cursos

    ''' <summary>
    ''' The courses defined in code reached from the basic-education course table.
    ''' </summary>
    Public Module CursosEnsinoBasico

        ''' <summary>
        ''' The course defined in code whose ID is the internal code (Codigo_Interno) of the basic-education
        ''' course given (as CurriculosService.GetCodigoInternoCurso reads it); Nothing when it has none.
        ''' </summary>
        Public Function GetFromEnsinoBasicoCursoID(idCurso As Integer) As Curso
            If idCurso = 0 Then Return Nothing
            Dim codigoInterno = New InovarDal.DALENSINOBASICO.Curso(idCurso).Codigo_Interno
            If codigoInterno = 0 Then Return Nothing
            Return New Curso().CursoByID(codigoInterno)
        End Function

    End Module

End Namespace
