Imports InovarDal.DataAcessFactorys

Namespace EducacaoFormacaoAdultos
    ''' <summary>
    ''' The lesson summaries of the adult-education (EFA) classes.
    ''' </summary>
    Partial Public Class SumarioService

        ''' <summary>
        ''' The EFA summary of the subject in the class on the day whose lesson starts at horaInicio (as a time of day), as a
        ''' summary DTO (its Id as PK_ProfessorSumario); with PK 0 and only the given data when there is none.
        ''' </summary>
        Public Shared Function Get_Sumario(idDisciplina As Integer, idTurma As Integer, dia As Date, horaInicio As String, horaTermo As String) As DALDTOs.DTOSumarios
            Dim dto As New DALDTOs.DTOSumarios With {.FK_Turma = idTurma, .FK_Disciplina = idDisciplina, .DataSumario = dia.Date, .HoraInicio = horaInicio, .HoraTermo = horaTermo}
            Dim hora As TimeSpan
            If Not TimeSpan.TryParse(If(horaInicio, "").Trim(), hora) Then Return dto

            Dim s = EFASumariosFactory.GetSumarioByIdTurmaInicioFim(idTurma, dia.Date, dia.Date) _
                    .FirstOrDefault(Function(x) x.IdDisciplina = idDisciplina AndAlso x.Inicio.TimeOfDay = hora)
            If s IsNot Nothing Then
                dto.PK_ProfessorSumario = s.Id
                dto.FK_Professor = s.IdProfessor
                dto.DescricaoSumario = s.Texto
                dto.DataGravacao = If(s.CreatedOn, s.Data)
                dto.HoraTermo = s.Fim.ToString("HH:mm")
            End If
            Return dto
        End Function

    End Class
End Namespace
