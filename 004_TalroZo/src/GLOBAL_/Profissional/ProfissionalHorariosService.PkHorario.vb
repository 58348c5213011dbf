Imports DALPROF = BriteRix.DAL

Namespace GLOBAL_.Profissional
    Partial Public Class ProfissionalHorariosService

        ''' <summary>
        ''' The key (Pk_HorarioDatas) of the class's lesson of the subject and shift on Dia from HoraInicio to HoraTermo,
        ''' at the school in the school year, taught by FK_Professor; 0 when there is none. The teacher is read as
        ''' Horarios.HorarioLoader reads it: the teacher of that date, else the shift's teacher in its period; a lesson
        ''' of shift 0 belongs to every shift of its offer.
        ''' </summary>
        Public Shared Function Get_PkHorario(FK_Escola As Integer, AnoLectivo As Integer, Dia As Date, HoraInicio As String, HoraTermo As String,
                                             FK_Disciplina As Integer, FK_Professor As Integer, FK_Turma As Integer, NumeroTurno As Integer) As Integer
            Dim where = " WHERE " & DALPROF.Turma.AnoLectivoColumn.QualifiedName & " = @anoLetivo AND " &
                DALPROF.HorarioData.DataColumn.QualifiedName & " = @dia AND " &
                DALPROF.HorarioData.HoraInicioColumn.QualifiedName & " = @horaInicio AND " &
                DALPROF.HorarioData.HoraTermoColumn.QualifiedName & " = @horaTermo AND " &
                DALPROF.HorarioData.Fk_TurmaColumn.QualifiedName & " = @turma AND " &
                DALPROF.OfertaCurricular.Fk_EscolaColumn.QualifiedName & " = @escola AND " &
                DALPROF.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = @disciplina AND " &
                "ISNULL(" & DALPROF.OfertaTurno.NumeroColumn.QualifiedName & ", 0) = @turno AND " &
                "ISNULL(" & DALPROF.HorarioProfessore.Fk_ProfessorColumn.QualifiedName & ", " & DALPROF.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & ") = @professor AND " &
                "(" & DALPROF.HorarioData.DataColumn.QualifiedName & " BETWEEN " & DALPROF.ProfessorTurno.InicioColumn.QualifiedName & " AND " & DALPROF.ProfessorTurno.FimColumn.QualifiedName & ")"

            ' Lessons of one shift take it from the date row; lessons of shift 0 are joined to every shift of the offer.
            Dim half = Function(turnoDaData As Boolean) DALPROF.DB.Select(DALPROF.HorarioData.Pk_HorarioDatasColumn.QualifiedName) _
                .From(DALPROF.HorarioData.Schema) _
                .InnerJoin(DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn, DALPROF.HorarioData.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALPROF.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DALPROF.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(DALPROF.MatrizCurricular.Pk_MatrizCurricularColumn, DALPROF.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(If(turnoDaData, DALPROF.OfertaTurno.Pk_OfertaTurnoColumn, DALPROF.OfertaTurno.Fk_OfertaCurricularColumn),
                           If(turnoDaData, DALPROF.HorarioData.Fk_OfertaTurnoColumn, DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn)) _
                .InnerJoin(DALPROF.ProfessorTurno.Fk_OfertaTurnoColumn, DALPROF.OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(DALPROF.Turma.Pk_TurmaColumn, DALPROF.OfertaCurricular.Fk_TurmaColumn) _
                .LeftOuterJoin(DALPROF.HorarioProfessore.Fk_HorarioDatasColumn, DALPROF.HorarioData.Pk_HorarioDatasColumn) _
                .BuildSqlStatement() & where & " AND " & DALPROF.HorarioData.Fk_OfertaTurnoColumn.QualifiedName & If(turnoDaData, " <> 0", " = 0")

            Dim dt = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.BD_PROFISSIONAL, half(True) & vbCrLf & " UNION " & vbCrLf & half(False),
                                        MilaLia.Core.SQL.Parameter("anoLetivo", AnoLectivo),
                                        MilaLia.Core.SQL.Parameter("dia", Dia.Date),
                                        MilaLia.Core.SQL.Parameter("horaInicio", HoraInicio),
                                        MilaLia.Core.SQL.Parameter("horaTermo", HoraTermo),
                                        MilaLia.Core.SQL.Parameter("turma", FK_Turma),
                                        MilaLia.Core.SQL.Parameter("escola", FK_Escola),
                                        MilaLia.Core.SQL.Parameter("disciplina", FK_Disciplina),
                                        MilaLia.Core.SQL.Parameter("turno", NumeroTurno),
                                        MilaLia.Core.SQL.Parameter("professor", FK_Professor))
            If dt.Rows.Count = 0 Then Return 0
            Return CInt(dt.Rows(0)(0))
        End Function

    End Class
End Namespace
