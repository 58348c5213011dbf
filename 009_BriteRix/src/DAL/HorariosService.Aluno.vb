Namespace DAL
Partial Public Class HorariosService

    ''' <summary>
    ''' The timetable cells of a student between two dates (both included): the cells of the shifts
    ''' (M_OfertaTurno) of the student's enrolment lines, one row per cell and teacher. Times as in
    ''' DaHorarioTurmaEntreDatas.
    ''' </summary>
    Public Shared Function DaHorarioAlunoEntreDatas(pkAluno As Integer, dataInicio As Date, dataTermo As Date, anoLetivo As Integer, SumariosPorHoraInicioFim As Boolean) As List(Of HorarioInovarAlunos)
        Dim turnosAluno = "SELECT lm." & LinhaMatricula.Columns.Fk_OfertaTurno & " FROM " & Tables.LinhaMatricula & " lm " &
            "INNER JOIN " & Tables.Matricula & " m ON m." & Matricula.Columns.Pk_Matricula & " = lm." & LinhaMatricula.Columns.Fk_Matricula &
            " WHERE m." & Matricula.Columns.Fk_Aluno & " = @Aluno"
        Dim filtro = "hd." & HorarioData.Columns.Fk_OfertaTurno & " IN (" & turnosAluno & ") AND hd." & HorarioData.Columns.Data & " BETWEEN @Inicio AND @Termo"
        Dim qc = ComandoHorario(filtro, "@AnoLetivo", False)
        qc.AddParameter("@Aluno", pkAluno, DbType.Int32)
        qc.AddParameter("@Inicio", dataInicio.Date, DbType.DateTime)
        qc.AddParameter("@Termo", dataTermo.Date, DbType.DateTime)
        qc.AddParameter("@AnoLetivo", anoLetivo, DbType.Int32)
        Return LeHorario(qc, SumariosPorHoraInicioFim)
    End Function

End Class
End Namespace
