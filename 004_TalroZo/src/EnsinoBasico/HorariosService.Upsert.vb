Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>
        ''' Saves one timetable cell from its DTO: a key of 0 inserts a new cell, any other key
        ''' updates that cell with every value the DTO carries.
        ''' </summary>
        Public Sub UpsertSchedule(horario As DALDTOs.DTOHorario, user As String, ip As String)
            ' The key given to the constructor decides between insert and update; each property
            ' assigned below takes the DTO's value exactly, so an empty value in the DTO replaces
            ' the stored one, while properties not assigned here keep what was loaded.
            Dim cel As New InovarDal.DALIDENT.Horario(horario.PK_Horario)
            ' Only the date part is kept: a Dia of 10:30 on some day is stored as midnight of that
            ' day.
            cel.Dia = horario.Dia.Date
            cel.HoraInicio = horario.HoraInicio
            cel.HoraTermo = horario.HoraTermo
            cel.NumeroTurno = horario.NumeroTurno
            cel.GrupoApoio = horario.GrupoApoio
            cel.Fk_Professor = horario.FK_Professor
            cel.Fk_Turma = horario.FK_Turma
            cel.Fk_Disciplina = horario.FK_Disciplina
            cel.Fk_GrupoOpcaoDisciplinar = horario.FK_GrupoOpcaoDisciplinar
            cel.Fk_TipoDisciplina = horario.FK_TipoDisciplina
            cel.Fk_ActividadeNaoLectiva = horario.FK_ActividadeNaoLectiva
            cel.Fk_ProfessorActividadeNaoLectiva = horario.FK_ProfessorActividadeNaoLectiva
            cel.Fk_Sala = horario.FK_Sala
            cel.Fk_HorarioAlunosDisciplinaProfessor = horario.FK_HorarioAlunosDisciplinaProfessor
            cel.ListaTurmas = horario.ListaTurmas
            cel.ListaAlunos = horario.ListaAlunos
            cel.AtividadeAberta = horario.ActividadeAberta
            cel.AplicacaoOrigem = horario.AplicacaoOrigem
            ' One Save writes the insert or the update, recording the string that BuildBySubSonic
            ' forms from user and ip.
            cel.Save(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

    End Class
End Namespace
