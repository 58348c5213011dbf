Imports InovarDal

Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>The class's timetable lessons in the week that starts on the date given (that day and the six after it).</summary>
        Public Function Get_HorarioTurma(pkTurma As Integer, inicioSemana As Date, modalidade As ModalidadeDeEnsino) As List(Of DALDTOs.DTOHorario)
            Return Get_HorarioTurma(pkTurma, inicioSemana.Date, inicioSemana.Date.AddDays(6), modalidade)
        End Function

        ''' <summary>The fields that single out a timetable lesson (Horario of the Identificacao database), as a teacher's absence records them.</summary>
        Public Class ScheduleSomeAtonicData
            Public Property Dia As Date
            Public Property FK_TipoDisciplina As Integer
            Public Property FK_Disciplina As Integer
            Public Property FK_Turma As Integer
            Public Property FK_Professor As Integer
            Public Property FK_GrupoOpcaoDisciplinar As Integer
            Public Property GrupoApoio As String
            Public Property NumeroTurno As Integer
            Public Property FK_ActividadeNaoLectiva As Integer
            Public Property HoraInicio As String
            Public Property HoraTermo As String
        End Class

        ''' <summary>
        ''' The key (PK_Horario) of the timetable lesson of that day, teacher, class, subject (type and option group),
        ''' shift, support group, non-teaching activity and hours; 0 when none matches (the first by key when several do).
        ''' </summary>
        Public Function GetScheduleKey(dados As ScheduleSomeAtonicData) As Integer
            Dim q = DALIDENT.DB.Select(DALIDENT.Horario.Columns.Pk_Horario).From(DALIDENT.Horario.Schema).
                Where(DALIDENT.Horario.Columns.Dia).IsEqualTo(dados.Dia.Date).
                And(DALIDENT.Horario.Columns.Fk_Professor).IsEqualTo(dados.FK_Professor).
                And(DALIDENT.Horario.Columns.Fk_Turma).IsEqualTo(dados.FK_Turma).
                And(DALIDENT.Horario.Columns.Fk_Disciplina).IsEqualTo(dados.FK_Disciplina).
                And(DALIDENT.Horario.Columns.Fk_TipoDisciplina).IsEqualTo(dados.FK_TipoDisciplina).
                And(DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(dados.FK_GrupoOpcaoDisciplinar).
                And(DALIDENT.Horario.Columns.NumeroTurno).IsEqualTo(dados.NumeroTurno).
                And(DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(dados.FK_ActividadeNaoLectiva).
                And(DALIDENT.Horario.Columns.HoraInicio).IsEqualTo(If(dados.HoraInicio, "")).
                And(DALIDENT.Horario.Columns.HoraTermo).IsEqualTo(If(dados.HoraTermo, ""))
            Dim chaves = q.OrderAsc(DALIDENT.Horario.Columns.Pk_Horario).ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().
                Select(Function(r) New With {.Pk = CInt(r(0))}).ToList()
            If chaves.Count = 0 Then Return 0
            If chaves.Count = 1 OrElse String.IsNullOrEmpty(dados.GrupoApoio) Then Return chaves(0).Pk
            ' several lessons at once (support groups): the one of the absence's support group
            Dim grupos = DALIDENT.DB.Select(DALIDENT.Horario.Columns.Pk_Horario, DALIDENT.Horario.Columns.GrupoApoio).From(DALIDENT.Horario.Schema).
                Where(DALIDENT.Horario.Columns.Pk_Horario).In(chaves.Select(Function(c) c.Pk).ToList()).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)()
            Dim doGrupo = grupos.FirstOrDefault(Function(r) String.Equals(If(TryCast(r(1), String), ""), dados.GrupoApoio, StringComparison.OrdinalIgnoreCase))
            Return If(doGrupo Is Nothing, chaves(0).Pk, CInt(doGrupo(0)))
        End Function

    End Class
End Namespace
