Imports System.Data.SqlClient
Imports MilaLia.Core
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' The lesson summary written for a timetable slot: same subject, class, shift, day and
        ''' times. No match gives a summary with key 0 that carries back the slot's values.
        ''' FKs_Professor holds the teachers recorded as present (empty when none is recorded).
        ''' </summary>
        Public Function Get_SumarioNormal(pkDisciplina As Integer, pkOfertaTurno As Integer, pkTurma As Integer, data As Date, horaInicio As String, horaTermo As String) As DTOSumarios
            ' Column names are unqualified because ProfessorSumario is the only table in the FROM.
            ' The newest saved summary comes first, so when several summaries match the slot the
            ' row taken below is the latest one.
            Dim squery As String = DB.Select.From(ProfessorSumario.Schema).BuildSqlStatement() &
                " WHERE " & ProfessorSumario.Columns.DataSumario & " = @Dia" &
                " AND " & ProfessorSumario.Columns.HoraInicio & " = @HoraInicio" &
                " AND " & ProfessorSumario.Columns.HoraTermo & " = @HoraTermo" &
                " AND " & ProfessorSumario.Columns.Fk_Disciplina & " = @FK_Disciplina" &
                " AND " & ProfessorSumario.Columns.Fk_Turma & " = @FK_Turma" &
                " AND " & ProfessorSumario.Columns.Fk_OfertaTurno & " = @FK_OfertaTurno" &
                " ORDER BY " & ProfessorSumario.Columns.DataGravacao & " DESC"
            ' Only the date part of data is sent, so any time of day in the argument plays no part
            ' in the match. The times are compared as strings and must match exactly.
            Using dt As DataTable = SQL.Q(MilaLia.Core.[Shared].BdItem.Inovar, squery,
                                          SQL.Parameter(Of Date)("Dia", data.Date),
                                          SQL.Parameter(Of String)("HoraInicio", horaInicio),
                                          SQL.Parameter(Of String)("HoraTermo", horaTermo),
                                          SQL.Parameter(Of Integer)("FK_Disciplina", pkDisciplina),
                                          SQL.Parameter(Of Integer)("FK_Turma", pkTurma),
                                          SQL.Parameter(Of Integer)("FK_OfertaTurno", pkOfertaTurno))
                ' An empty result is not an error. It yields a placeholder instead of Nothing.
                If dt.Rows.Count = 0 Then
                    ' The placeholder has key 0 and echoes the slot it was asked for: day, class,
                    ' subject, shift offering and times. MateriaDaDisciplina is True and every
                    ' other number is 0, so callers can tell "no summary yet" by the zero key.
                    Return New DTOSumarios(0, 0, data.Date, pkTurma, pkDisciplina, "", Nothing, pkOfertaTurno, True, 0, 0, 0, "", horaInicio, horaTermo, 0, 0, 0, 0, 0, 0)
                End If
                ' Only the first row, the most recently saved, is read. Any older rows for the
                ' same slot are ignored.
                Dim r As DataRow = dt.Rows(0)
                ' Every column has a fallback for null. The slot-related columns fall back to the
                ' caller's arguments, and the others fall back to 0, "" or Nothing. The
                ' asynchronous-part flag is stored as a Boolean but passed to the DTO as 1 or 0.
                Dim dto As New DTOSumarios(r.Try(ProfessorSumario.Columns.Pk_ProfessorSumario, 0),
                                           r.Try(ProfessorSumario.Columns.Fk_Professor, 0),
                                           r.Try(Of Date)(ProfessorSumario.Columns.DataSumario, data.Date),
                                           r.Try(ProfessorSumario.Columns.Fk_Turma, pkTurma),
                                           r.Try(ProfessorSumario.Columns.Fk_Disciplina, pkDisciplina),
                                           r.Try(Of String)(ProfessorSumario.Columns.DescricaoSumario, ""),
                                           r.Try(Of Date)(ProfessorSumario.Columns.DataGravacao, Nothing),
                                           r.Try(ProfessorSumario.Columns.Fk_OfertaTurno, pkOfertaTurno),
                                           r.Try(Of Boolean)(ProfessorSumario.Columns.MateriaDaDisciplina, True),
                                           r.Try(ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido, 0),
                                           r.Try(ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida, 0),
                                           r.Try(ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida, 0),
                                           r.Try(Of String)(ProfessorSumario.Columns.SumarioAulasConjuntas, ""),
                                           r.Try(Of String)(ProfessorSumario.Columns.HoraInicio, horaInicio),
                                           r.Try(Of String)(ProfessorSumario.Columns.HoraTermo, horaTermo),
                                           0, r.Try(ProfessorSumario.Columns.Fk_MatrizModuloVocacional, 0), 0, 0, 0,
                                           If(r.Try(Of Boolean)(ProfessorSumario.Columns.AulaComParteAssincrona, False), 1, 0),
                                           r.Try(ProfessorSumario.Columns.Fk_HorarioAlunosDisciplinaProfessor, 0))
                ' The two numbering flags and the student list are not constructor arguments. They
                ' are set afterwards and read False or "" when null.
                dto.sumarioSemNumeracao = r.Try(Of Boolean)(ProfessorSumario.Columns.SemNumeracao, False)
                dto.sumarioSemNumeracaoPelaGestao = r.Try(Of Boolean)(ProfessorSumario.Columns.NumeracaoCanceladaPelaGestao, False)
                dto.ListaAlunos = r.Try(Of String)(ProfessorSumario.Columns.ListaAlunos, "")
                ' This second query runs only when a summary was found, and it is keyed on that
                ' summary's primary key. The alias FK_Professor must match the column name read on
                ' the next line.
                Using dtp As DataTable = DB.Select(ProfessorPresenteSumario.Columns.Fk_Professor & " FK_Professor").From(ProfessorPresenteSumario.Schema).
                        Where(ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).IsEqualTo(dto.PK_ProfessorSumario).ExecuteDataSet().Tables(0)
                    ' When no teacher is recorded as present for the summary, the result has no
                    ' rows and FKs_Professor comes out empty.
                    dto.FKs_Professor = DataTables.Distinct(dtp, "FK_Professor")
                End Using
                ' Returning inside the Using block still disposes both DataTables on the way out.
                Return dto
            End Using
        End Function

        ''' <summary>
        ''' The support-lesson summary of a teacher's group for a subject at a day and start time.
        ''' No match gives a summary with key 0 that carries back the slot's values.
        ''' </summary>
        Public Function Get_SumarioApoioIndividual(pkProfessor As Integer, pkDisciplina As Integer, grupo As String, dia As Date, horaInicio As String) As DtoSumarioApoioIndividual
            ' Unlike Get_SumarioNormal, this query has no end-time filter. It matches on teacher,
            ' subject, group text, day (date part only) and start time, with the newest saved row
            ' first.
            Dim dt As DataTable = DB.Select().From(SumarioApoioIndividual.Schema).
                Where(SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor).
                And(SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
                And(SumarioApoioIndividual.Columns.Grupo).IsEqualTo(grupo).
                And(SumarioApoioIndividual.Columns.DataSumario).IsEqualTo(dia.Date).
                And(SumarioApoioIndividual.Columns.HoraInicio).IsEqualTo(horaInicio).
                OrderDesc(SumarioApoioIndividual.Columns.DataGravacao).
                ExecuteDataSet().Tables(0)
            ' An empty result yields a placeholder instead of Nothing.
            If dt.Rows.Count = 0 Then
                ' The placeholder has key 0. Its date text is built from dia and its end time is
                ' empty, and it echoes the group, teacher, subject and start time so callers can
                ' tell "no summary yet" by the zero key.
                Return New DtoSumarioApoioIndividual(0, 0, dia.Date, dia.To_ddmmyyyy_ZeroPadded(), 0, "", Nothing, grupo, pkProfessor, pkDisciplina, horaInicio, "", "")
            End If
            ' Only the newest saved row is read when several share the same group, day and start
            ' time.
            Dim r As DataRow = dt.Rows(0)
            ' The date from the row is used both as a Date and as zero-padded text, so the two
            ' values passed to the DTO always agree. It falls back to dia only when the column is
            ' null.
            Dim data As Date = r.Try(Of Date)(SumarioApoioIndividual.Columns.DataSumario, dia.Date)
            ' The end time falls back to "" because this method receives no end time to echo.
            Dim dto As New DtoSumarioApoioIndividual(r.Try(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual, 0),
                                                     r.Try(SumarioApoioIndividual.Columns.Fk_ProfessorAulasApoioIndividual, 0),
                                                     data, data.To_ddmmyyyy_ZeroPadded(),
                                                     r.Try(SumarioApoioIndividual.Columns.NumeroSumario, 0),
                                                     r.Try(Of String)(SumarioApoioIndividual.Columns.DescricaoSumario, ""),
                                                     r.Try(Of Date)(SumarioApoioIndividual.Columns.DataGravacao, Nothing),
                                                     r.Try(Of String)(SumarioApoioIndividual.Columns.Grupo, grupo),
                                                     r.Try(SumarioApoioIndividual.Columns.Fk_Professor, pkProfessor),
                                                     r.Try(SumarioApoioIndividual.Columns.Fk_Disciplina, pkDisciplina),
                                                     r.Try(Of String)(SumarioApoioIndividual.Columns.HoraInicio, horaInicio),
                                                     r.Try(Of String)(SumarioApoioIndividual.Columns.HoraTermo, ""), "")
            ' The numbering flags are set outside the constructor and read False when the columns
            ' are null.
            dto.sumarioSemNumeracao = r.Try(Of Boolean)(SumarioApoioIndividual.Columns.SemNumeracao, False)
            dto.sumarioSemNumeracaoPelaGestao = r.Try(Of Boolean)(SumarioApoioIndividual.Columns.NumeracaoCanceladaPelaGestao, False)
            Return dto
        End Function

        ''' <summary>
        ''' The summary of a teacher's non-teaching activity (charge) for a class at a day and start
        ''' time. As in the numbering of these summaries, a summary without the newer
        ''' teacher-activity link (null or 0) matches any teacher-activity. No match gives a summary
        ''' with key 0.
        ''' </summary>
        Public Function Get_SumarioCargo(pkProfessor As Integer, pkActividadeNaoLectiva As Integer, pkTurma As Integer, dia As Date, horaInicio As String, pkProfessorActividadeNaoLectiva As Integer) As DTOSumariosActividadesNaoLectivas
            ' Only column names are interpolated into the SQL, and every value goes in as a
            ' parameter. Because the class is wrapped in ISNULL, a pkTurma of 0 finds summaries
            ' that have no class. With pkProfessorActividadeNaoLectiva 7, rows whose link is null,
            ' 0 or 7 match, while a row linked to 5 does not. Newest saved rows come first.
            Dim squery As String = DB.Select().From(SumariosActividadesNaoLectiva.Schema).BuildSqlStatement() &
                $" WHERE {SumariosActividadesNaoLectiva.Columns.DataSumario} = @Dia" &
                $" AND {SumariosActividadesNaoLectiva.Columns.HoraInicio} = @HoraInicio" &
                $" AND {SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva} = @fkActividadeNaoLectiva" &
                $" AND {SumariosActividadesNaoLectiva.Columns.Fk_Professor} = @fkProfessor" &
                $" AND ISNULL({SumariosActividadesNaoLectiva.Columns.Fk_Turma}, 0) = @fkTurma" &
                $" AND ISNULL({SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New}, 0) IN (0, @fkProfessorActividadeNaoLectiva)" &
                $" ORDER BY {SumariosActividadesNaoLectiva.Columns.DataGravacao} DESC"
            ' The query runs against the same database item as Get_SumarioNormal. Only the date
            ' part of dia is sent.
            Using dt As DataTable = SQL.Q(MilaLia.Core.[Shared].BdItem.Inovar, squery,
                                          SQL.Parameter(Of Date)("Dia", dia.Date),
                                          SQL.Parameter(Of String)("HoraInicio", horaInicio),
                                          SQL.Parameter(Of Integer)("fkActividadeNaoLectiva", pkActividadeNaoLectiva),
                                          SQL.Parameter(Of Integer)("fkProfessor", pkProfessor),
                                          SQL.Parameter(Of Integer)("fkTurma", pkTurma),
                                          SQL.Parameter(Of Integer)("fkProfessorActividadeNaoLectiva", pkProfessorActividadeNaoLectiva))
                ' An empty result yields a placeholder instead of Nothing.
                If dt.Rows.Count = 0 Then
                    ' The placeholder has key 0 and echoes the activity, teacher, class,
                    ' teacher-activity link and start time. Its end time and student list are
                    ' empty, and its origin application is Inovar.
                    Return New DTOSumariosActividadesNaoLectivas(0, dia.Date, dia.To_ddmmyyyy_ZeroPadded(), 0, "", Nothing, horaInicio, "", pkActividadeNaoLectiva, pkProfessor, pkTurma, "", pkProfessorActividadeNaoLectiva, MilaLia.Core.[Shared].AppItem.Inovar)
                End If
                ' Only the most recently saved of the matching rows is used.
                Dim r As DataRow = dt.Rows(0)
                ' The date from the row feeds both the Date and its text form, so they stay
                ' consistent. It falls back to dia only when null.
                Dim data As Date = r.Try(Of Date)(SumariosActividadesNaoLectiva.Columns.DataSumario, dia.Date)
                ' A null class falls back to 0, not to pkTurma, and a null link falls back to 0. A
                ' null origin application falls back to Inovar, matching the placeholder.
                Dim dto As New DTOSumariosActividadesNaoLectivas(r.Try(SumariosActividadesNaoLectiva.Columns.Pk_SumarioActividadeNaoLectiva, 0),
                                                                 data, data.To_ddmmyyyy_ZeroPadded(),
                                                                 r.Try(SumariosActividadesNaoLectiva.Columns.NumeroSumario, 0),
                                                                 r.Try(Of String)(SumariosActividadesNaoLectiva.Columns.DescricaoSumario, ""),
                                                                 r.Try(Of Date)(SumariosActividadesNaoLectiva.Columns.DataGravacao, Nothing),
                                                                 r.Try(Of String)(SumariosActividadesNaoLectiva.Columns.HoraInicio, horaInicio),
                                                                 r.Try(Of String)(SumariosActividadesNaoLectiva.Columns.HoraTermo, ""),
                                                                 r.Try(SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva, pkActividadeNaoLectiva),
                                                                 r.Try(SumariosActividadesNaoLectiva.Columns.Fk_Professor, pkProfessor),
                                                                 r.Try(SumariosActividadesNaoLectiva.Columns.Fk_Turma, 0),
                                                                 r.Try(Of String)(SumariosActividadesNaoLectiva.Columns.AlunosInscritos, ""),
                                                                 r.Try(SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New, 0),
                                                                 r.Try(Of MilaLia.Core.[Shared].AppItem)(SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem, MilaLia.Core.[Shared].AppItem.Inovar))
                ' The numbering flags are set after construction and read False when the columns
                ' are null.
                dto.sumarioSemNumeracao = r.Try(Of Boolean)(SumariosActividadesNaoLectiva.Columns.SemNumeracao, False)
                dto.sumarioSemNumeracaoPelaGestao = r.Try(Of Boolean)(SumariosActividadesNaoLectiva.Columns.NumeracaoCanceladaPelaGestao, False)
                ' The Using block disposes dt after the DTO has been built and returned.
                Return dto
            End Using
        End Function

    End Class
End Namespace
