Namespace DAL
    Partial Public Class TurmaWebService

        ''' <summary>
        ''' The classes of the school year whose course director (M_Turma.FK_ProfessorDirectorCurso) is the teacher.
        ''' </summary>
        Public Function DaListaTurmasDirectorCursoNoAnoLectivo(ByVal AnoLectivo As Integer, ByVal IDProfessor As Integer) As List(Of Integer)
            Return DB.Select(Turma.Columns.Pk_Turma).From(Turma.Schema) _
                     .Where(Turma.Columns.Fk_ProfessorDirectorCurso).IsEqualTo(IDProfessor) _
                     .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                     .ExecuteTypedList(Of Integer)()
        End Function

    End Class
End Namespace
