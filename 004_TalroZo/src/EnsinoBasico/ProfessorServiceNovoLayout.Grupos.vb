Namespace EnsinoBasico
    Partial Public Class ProfessorServiceNovoLayout
        ''' <summary>The joint-lesson summaries of the classes and shifts, as DaSumariosAulasConjuntas lists them (for ArtisticoService's groups).</summary>
        Friend Function DaSumariosAulasConjuntasDoGrupo(dataInicio As DateTime, dataTermo As DateTime, pksTurmas As List(Of Integer), pkDisciplina As Integer, pkProf As Integer, pksOfertaTurnos As List(Of Integer), discipconjunta As Boolean) As List(Of DALDTOs.DTOSumarios)
            Return DaSumariosAulasConjuntas(dataInicio, dataTermo, pksTurmas, pkDisciplina, pkProf, pksOfertaTurnos, discipconjunta)
        End Function
    End Class
End Namespace
