Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

    ''' <summary>
    ''' The sources of a student's timetable (Get_HorarioAlunoInovarAlunos): the regular lessons,
    ''' the vocational lessons, the class agenda, the tests, the support lessons and the
    ''' non-teaching activities, each as DTOHorario rows between two dates.
    ''' </summary>
    Partial Public Class HorariosService

        ''' <summary>
        ''' The regular lessons of the enrolment (Get_HorarioAlunoInovarAlunos). Without
        ''' comApoiosEAtividades the support and activity slots are left out, as the caller reads
        ''' those from their own sources.
        ''' </summary>
        Private Function Get_HorarioAlunoInovarAlunosRegular(alunoId As Integer, matriculaId As Integer, dataInicio As Date, dataTermo As Date, dataFiltro As Date?, comApoiosEAtividades As Boolean) As List(Of DTOHorario)
            Dim horarios As List(Of DTOHorario) = Get_HorarioAlunoInovarAlunos(alunoId, matriculaId, dataInicio, dataTermo, dataFiltro)
            If Not comApoiosEAtividades Then horarios.RemoveAll(Function(h) h.EApoio() OrElse h.ECargo())
            Return horarios
        End Function

        ''' <summary>
        ''' The vocational lessons of the student (BriteRix's timetable cells of the enrolment's
        ''' shifts), in the school year of dataInicio; with dataFiltro only from that day on.
        ''' </summary>
        Private Function Get_HorarioAlunoInovarAlunosProfissional(alunoId As Integer, matriculaId As Integer, dataInicio As Date, dataTermo As Date, dataFiltro As Date?) As List(Of DTOHorario)
            Dim celulas = BriteRix.DAL.HorariosService.DaHorarioAlunoEntreDatas(alunoId, dataInicio, dataTermo, UtilService.DaAnoLetivo(dataInicio), BriteRix.DAL.UtilService.GetSumariosPorHoraInicioFim())

            Dim horarios As New List(Of DTOHorario)
            For Each c In celulas
                If dataFiltro.HasValue AndAlso c.Dia < dataFiltro.Value.Date Then Continue For
                Dim h As New DTOHorario(c.PKHorario, c.Dia, c.HoraInicio, c.HoraTermo, c.NumeroTurno, "", c.FK_Professor, c.FK_Turma, c.FK_Disciplina, c.FK_GrupoOpcaoDisciplinar,
                                        0, c.FK_Sala, c.Disciplina, c.Sala, c.FK_Turno, c.FK_OfertaCurricular, c.Professor, "", c.DisciplinaExtenso, 0, "",
                                        c.Ano, c.Turma, matriculaId, alunoId, 0, 0)
                h.AplicacaoOrigem = AppItem.Profissional
                h.IDTempoLetivo = c.FK_TempoLetivo
                horarios.Add(h)
            Next
            Return horarios
        End Function

        ''' <summary>
        ''' The class agenda (P_ProfessorAgenda of the class) from the enrolment date on.
        ''' </summary>
        Private Function Get_HorarioAgendaAlunoInovarAlunos(appItem As AppItem, matriculaId As Integer, dataMatricula As Date, alunoId As Integer, idTurma As Integer, anoLetivo As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorario)
            Dim horarios As New List(Of DTOHorario)
            ' The professional classes keep no agenda in this store.
            If appItem = AppItem.Profissional Then Return horarios
            If dataInicio < dataMatricula Then dataInicio = dataMatricula

            Dim dt As DataTable = SQL.Q(BdItem.INOVAR,
                "SELECT * FROM " & InovarDal.DALENSINOBASICO.Tables.ProfessorAgenda & " WHERE " & ProfessorAgenda.Columns.Fk_Turma & " = @turma AND " & ProfessorAgenda.Columns.Data & " BETWEEN @de AND @ate",
                SQL.Parameter("turma", idTurma), SQL.Parameter("de", dataInicio.Date), SQL.Parameter("ate", dataTermo.Date))
            For Each r As DataRow In dt.Rows
                Dim fkDisciplina As Integer = r.Try(Of Integer)(ProfessorAgenda.Columns.Fk_Disciplina, 0)
                Dim disc As New InovarDal.DALENSINOBASICO.Disciplina(fkDisciplina)
                horarios.Add(New DTOHorario(0, r.Try(Of Date)(ProfessorAgenda.Columns.Data, Date.MinValue), r.Try(ProfessorAgenda.Columns.HoraInicio, ""), r.Try(ProfessorAgenda.Columns.HoraTermo, ""), 0, "",
                                            r.Try(Of Integer)(ProfessorAgenda.Columns.Fk_Professor, 0), idTurma, fkDisciplina, 0, 0, 0, If(fkDisciplina > 0, disc.Sigla, ""), "", 0, 0, "",
                                            r.Try(ProfessorAgenda.Columns.Descricao, ""), If(fkDisciplina > 0, disc.NomeExtenso, ""), 0, "", "", "", matriculaId, alunoId, 0, 0))
            Next
            Return horarios
        End Function

        ''' <summary>
        ''' The tests (P_ProfessorTestes) of the subjects of the student's enrolment lines in their
        ''' classes, between the two dates.
        ''' </summary>
        Private Function Get_HorarioAvaliacaoAlunoInovarAlunos(alunoId As Integer, matriculaId As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorario)
            Dim horarios As New List(Of DTOHorario)
            Dim dt As DataTable = SQL.Q(BdItem.INOVAR,
                "SELECT DISTINCT t.*, d.Sigla, d.NomeExtenso FROM P_ProfessorTestes t" &
                " JOIN M_OfertaCurricular oc ON oc.FK_Turma = t.FK_Turma" &
                " JOIN C_MatrizCurricular mc ON mc.PK_MatrizCurricular = oc.FK_MatrizCurricular AND mc.FK_Disciplina = t.FK_Disciplina AND ISNULL(mc.FK_GrupoOpcaoDisciplinar, 0) = ISNULL(t.FK_GrupoOpcaoDisciplinar, 0)" &
                " JOIN M_OfertaTurno ot ON ot.FK_OfertaCurricular = oc.PK_OfertaCurricular" &
                " JOIN M_LinhaMatricula lm ON lm.FK_OfertaTurno = ot.PK_OfertaTurno" &
                " JOIN D_Disciplina d ON d.PK_Disciplina = t.FK_Disciplina" &
                " WHERE lm.FK_Matricula = @matricula AND lm.FK_SituacaoMatricula <> 5 AND t.Data BETWEEN @de AND @ate",
                SQL.Parameter("matricula", matriculaId), SQL.Parameter("de", dataInicio.Date), SQL.Parameter("ate", dataTermo.Date))
            For Each r As DataRow In dt.Rows
                horarios.Add(New DTOHorario(0, r.Try(Of Date)("Data", Date.MinValue), "", "", 0, "", r.Try(Of Integer)("FK_Professor", 0), r.Try(Of Integer)("FK_Turma", 0),
                                            r.Try(Of Integer)("FK_Disciplina", 0), r.Try(Of Integer)("FK_GrupoOpcaoDisciplinar", 0), 0, 0, r.Try("Sigla", ""), "", 0, 0, "",
                                            r.Try("DescricaoInstrumento", ""), r.Try("NomeExtenso", ""), r.Try(Of Integer)("FK_TipoDisciplina", 0), "", "", "", matriculaId, alunoId, 0, 0))
            Next
            Return horarios
        End Function

        ''' <summary>
        ''' The support lessons of the student: the timetable slots of the support groups whose
        ''' support file (FichaApoio) of the school year names the student, teacher and subject, on
        ''' the days the file is running, from the enrolment date on.
        ''' </summary>
        Private Function Get_HorarioApoioAlunoInovarAlunos(appItem As AppItem, matriculaId As Integer, dataMatricula As Date, alunoId As Integer, idTurma As Integer, anoLetivo As Integer, dataInicio As Date, dataTermo As Date, dataFiltro As Date?) As List(Of DTOHorario)
            ' The professional supports are cells of the student's shifts, read with the lessons.
            If appItem = AppItem.Profissional Then Return New List(Of DTOHorario)
            If dataInicio < dataMatricula Then dataInicio = dataMatricula

            Dim filtro As String = "h.GrupoApoio <> '' AND EXISTS (SELECT 1 FROM " & SQL.GetBdName(BdItem.INOVAR) & ".dbo." & InovarDal.DALENSINOBASICO.Tables.FichaApoio & " fa" &
                " WHERE fa.FK_Aluno = @aluno AND fa.AnoLectivo = @ano AND fa.Grupo = h.GrupoApoio AND fa.FK_Disciplina = h.FK_Disciplina AND fa.FK_ProfessorApoio = h.FK_Professor" &
                " AND fa.IniciadoEm IS NOT NULL AND fa.IniciadoEm <= h.Dia AND (fa.TerminadoEm IS NULL OR fa.TerminadoEm >= h.Dia))"
            Return LeHorariosAluno(filtro, matriculaId, alunoId, dataInicio, dataTermo, dataFiltro, SQL.Parameter("aluno", alunoId), SQL.Parameter("ano", anoLetivo))
        End Function

        ''' <summary>
        ''' The non-teaching activities the student is signed up to (AlunosInscritos of the
        ''' teacher's activity, a ", "-separated list of student ids): their timetable slots, from
        ''' the enrolment date on.
        ''' </summary>
        Private Function Get_HorarioAtividadeAlunoInovarAlunos(appItem As AppItem, matriculaId As Integer, dataMatricula As Date, alunoId As Integer, idTurma As Integer, anoLetivo As Integer, dataInicio As Date, dataTermo As Date, dataFiltro As Date?) As List(Of DTOHorario)
            If dataInicio < dataMatricula Then dataInicio = dataMatricula

            Dim dtAtividades As DataTable = SQL.Q(BdItem.INOVAR,
                "SELECT " & ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva & ", " & ProfessorActividadesNaoLectiva.Columns.AlunosInscritos &
                " FROM " & InovarDal.DALENSINOBASICO.Tables.ProfessorActividadesNaoLectiva & " WHERE " & ProfessorActividadesNaoLectiva.Columns.AnoLectivo & " = @ano AND ISNULL(" & ProfessorActividadesNaoLectiva.Columns.AplicacaoOrigem & ", 0) IN (0, @app)",
                SQL.Parameter("ano", anoLetivo), SQL.Parameter("app", CInt(appItem)))
            Dim ids As New List(Of Integer)
            For Each r As DataRow In dtAtividades.Rows
                Dim inscritos = r.Try(ProfessorActividadesNaoLectiva.Columns.AlunosInscritos, "").Split(","c).Select(Function(s) s.Trim())
                If inscritos.Contains(CStr(alunoId)) Then ids.Add(r.Try(Of Integer)(ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva, 0))
            Next
            If Not ids.Any() Then Return New List(Of DTOHorario)

            Dim horarios = LeHorariosAluno("h.FK_ProfessorActividadeNaoLectiva IN (" & String.Join(",", ids.Distinct().Select(Function(id, i) "@act" & i)) & ")", matriculaId, alunoId, dataInicio, dataTermo, dataFiltro,
                                           ids.Distinct().Select(Function(id, i) SQL.Parameter("act" & i, id)).ToArray())
            For Each h In horarios
                h.AplicacaoOrigem = appItem
                h.Actividade = New InovarDal.DALENSINOBASICO.ActividadesNaoLectiva(h.FK_ActividadeNaoLectiva).Actividade
            Next
            Return horarios
        End Function

        ''' <summary>
        ''' The timetable slots (H_Horario, with the room's abbreviation) that meet filtro between
        ''' the two dates; with dataFiltro only those changed since then.
        ''' </summary>
        Private Function LeHorariosAluno(filtro As String, matriculaId As Integer, alunoId As Integer, dataInicio As Date, dataTermo As Date, dataFiltro As Date?, ParamArray parametros() As System.Data.SqlClient.SqlParameter) As List(Of DTOHorario)
            Dim query As String = "SELECT h.*, s." & Sala.Columns.Abreviatura & " SalaAbreviatura FROM " & InovarDal.DALIDENT.Tables.Horario & " h LEFT JOIN " & InovarDal.DALIDENT.Tables.Sala & " s ON s." & Sala.Columns.Pk_Sala & " = h." & Horario.Columns.Fk_Sala &
                " WHERE (" & filtro & ") AND h." & Horario.Columns.Dia & " BETWEEN @de AND @ate"
            Dim ps As New List(Of System.Data.SqlClient.SqlParameter)(parametros)
            ps.Add(SQL.Parameter("de", dataInicio.Date))
            ps.Add(SQL.Parameter("ate", dataTermo.Date))
            If dataFiltro.HasValue Then
                query &= " AND (h." & Horario.Columns.ModifiedOn & " >= @filtro OR s." & Sala.Columns.ModifiedOn & " >= @filtro)"
                ps.Add(SQL.Parameter("filtro", dataFiltro.Value.Date))
            End If

            Dim horarios As New List(Of DTOHorario)
            For Each r As DataRow In SQL.Q(BdItem.Ident, query, ps.ToArray()).Rows
                Dim fkDisciplina As Integer = r.Try(Of Integer)(Horario.Columns.Fk_Disciplina, 0)
                Dim disc As New InovarDal.DALENSINOBASICO.Disciplina(fkDisciplina)
                horarios.Add(New DTOHorario(r.Try(Of Integer)(Horario.Columns.Pk_Horario, 0), r.Try(Of Date)(Horario.Columns.Dia, Date.MinValue), r.Try(Horario.Columns.HoraInicio, ""), r.Try(Horario.Columns.HoraTermo, ""),
                                            r.Try(Of Integer)(Horario.Columns.NumeroTurno, 0), r.Try(Horario.Columns.GrupoApoio, ""), r.Try(Of Integer)(Horario.Columns.Fk_Professor, 0), r.Try(Of Integer)(Horario.Columns.Fk_Turma, 0),
                                            fkDisciplina, r.Try(Of Integer)(Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0), r.Try(Of Integer)(Horario.Columns.Fk_ActividadeNaoLectiva, 0), r.Try(Of Integer)(Horario.Columns.Fk_Sala, 0),
                                            If(fkDisciplina > 0, disc.Sigla, ""), r.Try("SalaAbreviatura", ""), 0, 0, "", "", If(fkDisciplina > 0, disc.NomeExtenso, ""), r.Try(Of Integer)(Horario.Columns.Fk_TipoDisciplina, 0), "",
                                            "", "", matriculaId, alunoId, r.Try(Of Integer)(Horario.Columns.Fk_HorarioAlunosDisciplinaProfessor, 0), r.Try(Of Integer)(Horario.Columns.Fk_ProfessorActividadeNaoLectiva, 0)))
            Next
            Return horarios
        End Function

    End Class

End Namespace
