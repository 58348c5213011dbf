Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports DALPROF = BriteRix.DAL

Namespace GLOBAL_.Profissional
    Partial Public Class ProfissionalHorariosService

        ''' <summary>
        ''' The teacher's vocational lessons between the two dates (both included) of the school year, read as
        ''' Horarios.HorarioLoader reads them: the per-date teacher of a cell (H_HorarioProfessores) or else the
        ''' teachers of its shift whose assignment covers the date; a cell of shift 0 belongs to every shift of its
        ''' offer. With SumariosPorHoraInicioFim the times are the cell's own, otherwise those of its lesson period
        ''' (AnoLectivoTempoLectivo) in the school year. Empty without the vocational subsystem.
        ''' </summary>
        Public Shared Function Get_HorarioDocente(pkProfessor As Integer, inicio As Date, fim As Date, anoLetivo As Integer, SumariosPorHoraInicioFim As Boolean) As List(Of DALDTOs.DTOHorarioDocente)
            ' Filled row by row from the query below and returned as is, so every early exit gives
            ' an empty list rather than Nothing.
            Dim retorno As New List(Of DALDTOs.DTOHorarioDocente)
            ' A missing teacher key or a school without the vocational subsystem returns before
            ' any query is built or run.
            If pkProfessor <= 0 OrElse Not SubSistema.TemProfissional(False) Then Return retorno

            Dim u As New GLOBAL_.UtilService()
            ' Both halves of the UNION share this filter. It keeps the class's school year and a
            ' cell date inside the requested range. The date must also fall within the
            ' ProfessorTurno assignment's Inicio..Fim. The ISNULL takes the per-date teacher from
            ' the left-joined HorarioProfessore and falls back to the shift's teacher only when
            ' that join found none.
            Dim onde = DALPROF.Turma.Columns.AnoLectivo & " = @anoLetivo AND " &
                u.SQLIsBetweenParam(DALPROF.HorarioData.Columns.Data, "dataInicio", "dataTermo") & " AND " &
                "(" & DALPROF.HorarioData.DataColumn.QualifiedName & " BETWEEN " & DALPROF.ProfessorTurno.InicioColumn.QualifiedName & " AND " & DALPROF.ProfessorTurno.FimColumn.QualifiedName & ") AND " &
                "ISNULL(" & DALPROF.HorarioProfessore.Fk_ProfessorColumn.QualifiedName & ", " & DALPROF.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & ") = @pkProfessor"

            ' The DISTINCT applies to the whole select list. It collapses the repeated rows that
            ' several matching ProfessorTurno rows of one shift would give. Each column is aliased
            ' so DataRows.Try can read it by name. The ISNULLs turn a missing option group or
            ' shift number into 0. Both halves use this same list, which keeps the UNION's columns
            ' aligned.
            Dim colunas = {"DISTINCT " & DALPROF.HorarioData.Pk_HorarioDatasColumn.QualifiedName & " Pk_HorarioDatas",
                DALPROF.HorarioData.DataColumn.QualifiedName & " Data",
                DALPROF.HorarioData.HoraInicioColumn.QualifiedName & " HoraInicio",
                DALPROF.HorarioData.HoraTermoColumn.QualifiedName & " HoraTermo",
                DALPROF.HorarioData.TempoLectivoColumn.QualifiedName & " TempoLectivo",
                DALPROF.HorarioData.Fk_SalaColumn.QualifiedName & " Fk_Sala",
                DALPROF.Turma.Pk_TurmaColumn.QualifiedName & " Pk_Turma",
                DALPROF.Turma.DesignacaoColumn.QualifiedName & " Turma",
                DALPROF.Turma.Fk_AnoColumn.QualifiedName & " Fk_Ano",
                DALPROF.DistribuicaoCurricular.AnoColumn.QualifiedName & " Ano",
                DALPROF.Disciplina.Pk_DisciplinaColumn.QualifiedName & " Pk_Disciplina",
                DALPROF.Disciplina.SiglaColumn.QualifiedName & " Sigla",
                DALPROF.Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso",
                "ISNULL(" & DALPROF.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & ", 0) Fk_GrupoOpcaoDisciplinar",
                DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " Pk_OfertaCurricular",
                DALPROF.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " Pk_OfertaTurno",
                "ISNULL(" & DALPROF.OfertaTurno.NumeroColumn.QualifiedName & ", 0) Numero"}

            ' Cells of one shift take the shift from the cell; cells of shift 0 are joined to every shift of the offer.
            Dim porTurno = DALPROF.DB.Select(colunas).From(DALPROF.HorarioData.Schema) _
                .InnerJoin(DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn, DALPROF.HorarioData.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALPROF.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DALPROF.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(DALPROF.MatrizCurricular.Pk_MatrizCurricularColumn, DALPROF.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(DALPROF.Disciplina.Pk_DisciplinaColumn, DALPROF.MatrizCurricular.Fk_DisciplinaColumn) _
                .InnerJoin(DALPROF.OfertaTurno.Pk_OfertaTurnoColumn, DALPROF.HorarioData.Fk_OfertaTurnoColumn) _
                .InnerJoin(DALPROF.ProfessorTurno.Fk_OfertaTurnoColumn, DALPROF.OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(DALPROF.Turma.Pk_TurmaColumn, DALPROF.OfertaCurricular.Fk_TurmaColumn) _
                .LeftOuterJoin(DALPROF.HorarioProfessore.Fk_HorarioDatasColumn, DALPROF.HorarioData.Pk_HorarioDatasColumn) _
                .BuildSqlStatement() & " WHERE " & DALPROF.HorarioData.Fk_OfertaTurnoColumn.QualifiedName & " <> 0 AND " & onde
            ' This differs from porTurno only in the OfertaTurno join, which goes through the
            ' offer instead of the cell. A shift-0 cell therefore yields one row per shift of its
            ' offer, each matched against that shift's teachers. A shift-0 cell whose offer has no
            ' shift yields no row.
            Dim daTurma = DALPROF.DB.Select(colunas).From(DALPROF.HorarioData.Schema) _
                .InnerJoin(DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn, DALPROF.HorarioData.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALPROF.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DALPROF.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(DALPROF.MatrizCurricular.Pk_MatrizCurricularColumn, DALPROF.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(DALPROF.Disciplina.Pk_DisciplinaColumn, DALPROF.MatrizCurricular.Fk_DisciplinaColumn) _
                .InnerJoin(DALPROF.OfertaTurno.Fk_OfertaCurricularColumn, DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(DALPROF.ProfessorTurno.Fk_OfertaTurnoColumn, DALPROF.OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(DALPROF.Turma.Pk_TurmaColumn, DALPROF.OfertaCurricular.Fk_TurmaColumn) _
                .LeftOuterJoin(DALPROF.HorarioProfessore.Fk_HorarioDatasColumn, DALPROF.HorarioData.Pk_HorarioDatasColumn) _
                .BuildSqlStatement() & " WHERE " & DALPROF.HorarioData.Fk_OfertaTurnoColumn.QualifiedName & " = 0 AND " & onde

            ' UNION, not UNION ALL, also drops rows repeated across the two halves. The dates are
            ' passed without their time part.
            Dim dt = SQL.Q(BdItem.BD_PROFISSIONAL, porTurno & vbCrLf & " UNION " & vbCrLf & daTurma,
                           SQL.Parameter("anoLetivo", anoLetivo),
                           SQL.Parameter("dataInicio", inicio.Date),
                           SQL.Parameter("dataTermo", fim.Date),
                           SQL.Parameter("pkProfessor", pkProfessor))
            ' With no lessons the period and teacher lookups below are skipped.
            If dt.Rows.Count = 0 Then Return retorno

            ' The lesson periods of the school year, by number, for the times when the cell's own are not used.
            Dim tempos As New Dictionary(Of Integer, DataRow)
            ' The periods are filtered on the year number (AnoLectivo.Ano), not on its key, and
            ' joined through AnoLectivo to reach that column.
            For Each r As DataRow In DALPROF.DB.Select(DALPROF.AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn.QualifiedName & " Pk_AnoLectivoTempoLectivo",
                                                       DALPROF.AnoLectivoTempoLectivo.TempoColumn.QualifiedName & " Tempo",
                                                       DALPROF.AnoLectivoTempoLectivo.HoraInicioColumn.QualifiedName & " HoraInicio",
                                                       DALPROF.AnoLectivoTempoLectivo.HoraTermoColumn.QualifiedName & " HoraTermo") _
                    .From(DALPROF.AnoLectivoTempoLectivo.Schema) _
                    .InnerJoin(DALPROF.AnoLectivo.Pk_AnoLectivoColumn, DALPROF.AnoLectivoTempoLectivo.Fk_AnoLectivoColumn) _
                    .Where(DALPROF.AnoLectivo.Columns.Ano).IsEqualTo(anoLetivo).ExecuteDataSet().Tables(0).Rows
                ' Keyed by period number. A later row with the same number replaces an earlier
                ' one, and a row with no Tempo goes under 0.
                tempos(DataRows.Try(r, "Tempo", 0)) = r
            Next

            ' Read once for every row. If the teacher is not in the returned map, a new
            ' DALIDENT.Professor stands in, so a missing identity does not stop the list.
            Dim nomeProfessor = EnsinoBasico.UtilService.DaIdentProfs({pkProfessor}).Try(pkProfessor, New DALIDENT.Professor).Nome
            ' All rooms the rows mention are loaded in one call, keyed by room id, instead of one
            ' lookup per row.
            Dim salas = GLOBAL_.SalasService.HashSalas(DataTables.Distinct(dt, "Fk_Sala"))

            For Each r As DataRow In dt.Rows
                Dim tempo = DataRows.Try(r, "TempoLectivo", 0)
                Dim linhaTempo As DataRow = Nothing
                tempos.TryGetValue(tempo, linhaTempo)
                ' For example, with TempoLectivo 3, period 3 present and SumariosPorHoraInicioFim
                ' off, the times come from period 3's row. With the setting on, or with no period
                ' 3 for the year, they come from the cell itself.
                Dim origemHoras = If(SumariosPorHoraInicioFim OrElse linhaTempo Is Nothing, r, linhaTempo)
                Dim fkSala = DataRows.Try(r, "Fk_Sala", 0)
                ' A room id of 0, or one not found, leaves the abbreviation empty.
                Dim sala = If(salas.ContainsKey(fkSala), salas(fkSala).Abreviatura, "")

                ' One DTO per result row. The period key is filled whenever the period row exists,
                ' even when the cell's own times were used, and is 0 otherwise. The lesson is
                ' marked as vocational in both modality and application.
                retorno.Add(New DALDTOs.DTOHorarioDocente(DataRows.Try(r, "Pk_HorarioDatas", 0), DataRows.Try(Of Date)(r, "Data", Nothing),
                    DataRows.Try(Of String)(origemHoras, "HoraInicio", ""), DataRows.Try(Of String)(origemHoras, "HoraTermo", ""),
                    DataRows.Try(r, "Numero", 0), "", pkProfessor, DataRows.Try(r, "Pk_Turma", 0), DataRows.Try(r, "Pk_Disciplina", 0),
                    DataRows.Try(r, "Fk_GrupoOpcaoDisciplinar", 0), 0, fkSala, DataRows.Try(Of String)(r, "Sigla", ""), sala,
                    DataRows.Try(r, "Pk_OfertaTurno", 0), DataRows.Try(r, "Pk_OfertaCurricular", 0), "", DataRows.Try(Of String)(r, "Turma", ""),
                    DataRows.Try(Of String)(r, "Ano", ""), 0, nomeProfessor, DataRows.Try(Of String)(r, "NomeExtenso", ""), 0,
                    If(linhaTempo Is Nothing, 0, DataRows.Try(linhaTempo, "Pk_AnoLectivoTempoLectivo", 0)), DataRows.Try(r, "Fk_Ano", 0),
                    False, ModalidadeDeEnsino.Profissional, AppItem.Profissional))
            Next
            ' No ORDER BY is applied, so the order is whatever the UNION query returns.
            Return retorno
        End Function

        ''' <summary>
        ''' Get_HorarioDocente in boxes: the lessons that start together in the same subject and option group (joint
        ''' lessons of several classes or shifts) make one box, which lists each class, shift and cell.
        ''' </summary>
        Public Shared Function Get_HorarioDocenteConjuntoAgrupado(pkProfessor As Integer, inicio As Date, fim As Date, anoLetivo As Integer, SumariosPorHoraInicioFim As Boolean) As List(Of DALDTOs.DTOHorarioDocenteConjunto)
            ' The boxes are built from exactly the list Get_HorarioDocente returns, with its
            ' filters and fallbacks.
            Return AgrupaHorarioDocente(Get_HorarioDocente(pkProfessor, inicio, fim, anoLetivo, SumariosPorHoraInicioFim))
        End Function

        ''' <summary>
        ''' The first lesson of a key makes the box; the others add their class, cell, shift, offer and year to it.
        ''' </summary>
        Friend Shared Function AgrupaHorarioDocente(aulas As IEnumerable(Of DALDTOs.DTOHorarioDocente)) As List(Of DALDTOs.DTOHorarioDocenteConjunto)
            ' Boxes are keyed by a string built from start, subject and option group.
            Dim caixas As New Dictionary(Of String, DALDTOs.DTOHorarioDocenteConjunto)
            For Each aula In aulas
                ' The key has no class, shift or end time. Two lessons starting at the same moment
                ' in subject 12 with option group 0 share one box even across classes, and a later
                ' lesson with a different end joins the first one's box.
                Dim chave = String.Join("##", aula.DataInicio().ToString(), aula.FK_Disciplina, aula.FK_GrupoOpcaoDisciplinar)
                If caixas.ContainsKey(chave) Then
                    ' Only these values of a later lesson reach the box. Everything else in the
                    ' box comes from the first lesson of the key.
                    caixas(chave).AddAll(aula.FK_Turma, aula.Turma, aula.PK_Horario, aula.FK_OfertaTurno, aula.FK_OfertaCurricular, aula.Ano, aula.NumeroTurno, aula.GrupoApoio)
                Else
                    ' The first lesson seen for a key decides the box's times, room and other
                    ' single values.
                    caixas(chave) = New DALDTOs.DTOHorarioDocenteConjunto(aula)
                End If
            Next
            ' The boxes come out in dictionary enumeration order; no sort is applied here.
            Return caixas.Values.ToList()
        End Function

    End Class
End Namespace
