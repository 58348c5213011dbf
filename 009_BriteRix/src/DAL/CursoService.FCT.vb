Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class CursoService

        ''' <summary>
        ''' The yearly hours over a course's three classes of the FCT subject alone (SoDisciplinaFCT, as every caller
        ''' passes), or, without it, of every subject of the course (as PreencheDisciplinasCursoDisponivel).
        ''' </summary>
        Public Function DaCargaHorariaDisciplinaFCT(ByVal IDTurma1 As Integer, ByVal IDTurma2 As Integer, ByVal IDTurma3 As Integer, ByVal SoDisciplinaFCT As Boolean) As List(Of DTODisciplinasCurso)
            Return DisciplinasCurso(IDTurma1, IDTurma2, IDTurma3, SoDisciplinaFCT)
        End Function

    End Class
End Namespace
