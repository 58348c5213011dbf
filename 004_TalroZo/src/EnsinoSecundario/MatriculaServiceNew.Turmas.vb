Namespace EnsinoSecundario
    Partial Public Class MatriculaServiceNew

        ''' <summary>
        ''' The student's class in the subject in a year and school year: class key, class name,
        ''' situation code and its label, as the artistic enrolments read them (the same subject
        ''' lines, the same codes).
        ''' </summary>
        Public Function DaTurmaDaMatriculaDisciplina(idDisciplina As Integer, idAluno As Integer, idAno As Integer, idGrp As Integer, idTipo As Integer, anoLectivo As Integer) As List(Of String)
            Return New EnsinoArtistico.MatriculaArtisticoServiceNew().DaTurmaDaMatriculaDisciplina(idDisciplina, idAluno, idAno, idGrp, idTipo, anoLectivo)
        End Function

    End Class
End Namespace
