Namespace GLOBAL_.Profissional
    Partial Public Class ProfissionalApoiosService
        ''' <summary>
        ''' The support summary of the group on the day at the start hour, without its students' absences (the summary
        ''' helpers read its text only); Nothing when no lesson time starts then.
        ''' </summary>
        Function Get_SumarioApoioIndividual(pkProfessor As Integer, pkDisciplina As Integer, grupo As String, Dia As Date, horaInicio As String, anoLectivo As Integer) As BriteRix.DALDTOs.DTOSumarioApoioIndividual
            Return Get_SumarioApoioIndividual(pkProfessor, pkDisciplina, grupo, Dia, horaInicio, anoLectivo, False)
        End Function
    End Class
End Namespace
