' Reads support-sheet, school-epoch and teacher-group data from the basic-education database and
' turns the result rows into DTOs and small result objects. The report list builds raw SQL by
' joining SubSonic column names into a string and hands it to FazerDtosRelatorios together with an
' academic-year parameter. The epoch methods read EpocasLectiva rows. The active epoch is the
' earliest-dated editable one, and it is mapped to a period of its academic year. The period comes
' from the semester organisation periods or, failing that, from the year's stored period start
' dates. No state is kept between calls, so each method runs its own queries.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataAcessFactorys
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Notificacoes
Imports TalroZo.DALDTOs
Imports TalroZo.Semestres
Imports SisoDb.Sql2005
Imports SubSonic
Imports DALIDENTCFG = InovarDal.ClassesDAL.IdentConfigs


Namespace EnsinoBasico
    Partial Public Class ApoiosService

        ''' <summary>
        ''' Lists accepted, executive-approved, unfinished support sheets that have a group, for one
        ''' academic year. tipoFiltro 1 keeps only sheets with some report or difficulty text.
        ''' tipoFiltro 2 keeps only sheets where every such text is empty. Any other value adds no
        ''' report joins and no text filter, so every matching sheet is returned.
        ''' </summary>
        Public Function CarregaListaDtoAlunosRelatoriosApoioExecutivo(anolectivo As Integer, tipoFiltro As Integer) As List(Of dtoAlunosRelatorios)
            Dim sQuery = DALENSINOBASICO.DB.Select(FichaApoio.Columns.Pk_FichaApoio, FichaApoio.Columns.Fk_Aluno, FichaApoio.Columns.PropostoEm, FichaApoio.Columns.AvaliadoEm, FichaApoio.Columns.AceiteEm, FichaApoio.Columns.IniciadoEm, FichaApoio.Columns.TerminadoEm, Turma.Columns.Fk_Ano, Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, FichaApoio.Columns.Fk_ProfessorApoio, Turma.Columns.Designacao, Turma.Columns.Pk_Turma, FichaApoio.Columns.Grupo).From(FichaApoio.Schema).BuildSqlStatement()
            ' The join chain runs from sheet to enrolment, enrolment line, shift offer, curricular
            ' offer, offered teachers, discipline and class. Every inner join drops sheets that
            ' have no match at that step.
            sQuery &= " INNER JOIN " & Tables.Matricula & " ON " & FichaApoio.Fk_AlunoColumn.QualifiedName & " = " & Matricula.Fk_AlunoColumn.QualifiedName
            sQuery &= " INNER JOIN " & Tables.LinhaMatricula & " ON " & Matricula.Columns.Pk_Matricula & " = " & LinhaMatricula.Columns.Fk_Matricula
            sQuery &= " INNER JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Columns.Pk_OfertaTurno
            sQuery &= " INNER JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular
            ' Because this is an inner join, each teacher row linked to the shift offer yields its
            ' own result row. A shift offer with no teacher removes the sheet.
            sQuery &= " INNER JOIN " & Tables.OfertaProfessor & " ON " & OfertaTurno.Columns.Pk_OfertaTurno & " = " & OfertaProfessor.Fk_OfertaTurnoColumn.QualifiedName
            sQuery &= " INNER JOIN " & Tables.Disciplina & " ON " & FichaApoio.Fk_DisciplinaColumn.QualifiedName & " = " & Disciplina.Columns.Pk_Disciplina
            sQuery &= " INNER JOIN " & Tables.Turma & " ON " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & Turma.Columns.Pk_Turma
            ' The curricular matrix must belong to the offer and also cover the sheet's own
            ' discipline. Without the second condition, enrolment lines for other subjects of the
            ' same student would match.
            sQuery &= " INNER JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " AND " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & "=" & FichaApoio.Fk_DisciplinaColumn.QualifiedName

            If tipoFiltro = 1 Then
                sQuery &= " INNER JOIN " & Tables.RelatoriosApoio & " ON " & FichaApoio.Columns.Pk_FichaApoio & " = " & RelatoriosApoio.Columns.Fk_FichaApoio
                ' The LEFT JOIN on difficulties keeps reports that have no difficulty lines.
                ' Several difficulty lines repeat the same report row.
                sQuery &= " LEFT JOIN " & Tables.DificuldadesRelatorio & " ON " & RelatoriosApoio.Columns.Pk_Relatorio & " = " & DificuldadesRelatorio.Columns.Fk_RelatorioApoio
            ElseIf tipoFiltro = 2 Then
                sQuery &= " LEFT JOIN " & Tables.RelatoriosApoio & " ON " & FichaApoio.Columns.Pk_FichaApoio & " = " & RelatoriosApoio.Columns.Fk_FichaApoio
                ' Both joins are LEFT here, so sheets with no report at all still reach the WHERE
                ' clause with null texts.
                sQuery &= " LEFT JOIN " & Tables.DificuldadesRelatorio & " ON " & RelatoriosApoio.Columns.Pk_Relatorio & " = " & DificuldadesRelatorio.Columns.Fk_RelatorioApoio
            End If

            ' The year is written as a literal for the class year and passed as @anolectivo for
            ' the sheet year. A TerminadoEm holding an empty string counts as unfinished.
            ' Enrolments whose situation is 7 are excluded.
            sQuery &= " WHERE " & Turma.AnoLectivoColumn.QualifiedName & " = " & anolectivo & " AND " & FichaApoio.Columns.AceiteEm & " IS NOT NULL AND " & FichaApoio.Columns.AprovadoExecutivo & " = " & 1 & " AND " & FichaApoio.Columns.Grupo & " IS NOT NULL AND " & FichaApoio.AnoLectivoColumn.QualifiedName & " = @anolectivo  AND (" & FichaApoio.Columns.TerminadoEm & " IS NULL OR " & FichaApoio.Columns.TerminadoEm & " = '') AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " <> 7"
            If tipoFiltro = 1 Then
                ' A sheet passes if either the report text or the difficulty text on the same row
                ' is non-empty. The null checks matter because difficulty columns are null when
                ' the LEFT JOIN finds nothing.
                sQuery &= " AND ((" & DificuldadesRelatorio.TextoColumn.QualifiedName & " <> '' AND " & DificuldadesRelatorio.TextoColumn.QualifiedName & " IS NOT NULL) OR (" & RelatoriosApoio.TextoColumn.QualifiedName & " <> '' AND " & RelatoriosApoio.TextoColumn.QualifiedName & " IS NOT NULL))"
            ElseIf tipoFiltro = 2 Then
                ' Both texts must be empty or null. A sheet with no report has both null from the
                ' LEFT JOINs, so it passes.
                sQuery &= " And ((" & DificuldadesRelatorio.TextoColumn.QualifiedName & " = '' OR " & DificuldadesRelatorio.TextoColumn.QualifiedName & " IS NULL) AND (" & RelatoriosApoio.TextoColumn.QualifiedName & " = '' OR " & RelatoriosApoio.TextoColumn.QualifiedName & " IS  NULL))"
            End If

            Return FazerDtosRelatorios(SQL.Q(SubsonicProviderHelpers.Basico, sQuery, SQL.Parameter("anolectivo", anolectivo)))
        End Function

        ''' <summary>
        ''' Counts this sheet's reports whose text is neither null nor empty. Blank reports are
        ''' ignored, so a sheet holding only blank reports gives False.
        ''' </summary>
        Public Function TemRelatoriosApoio(idFichaApoio As Integer) As Boolean
            Return DALENSINOBASICO.DB.Select(SubsonicExtensions.Count(RelatoriosApoio.Pk_RelatorioColumn, "")) _
                .From(RelatoriosApoio.Schema) _
                .Where(RelatoriosApoio.Columns.Texto).IsNotNull.And(RelatoriosApoio.Columns.Texto).IsNotEqualTo("") _
                .And(RelatoriosApoio.Columns.Fk_FichaApoio).IsEqualTo(idFichaApoio).ExecuteScalar(Of Integer) > 0
        End Function

        ''' <summary>
        ''' Returns the year's epochs in database order, not sorted. Missing values fall back to 0,
        ''' 1 January 1900, an empty string and False.
        ''' </summary>
        Public Function CarregaListaDtoEpocas(anoLectivo As Integer) As List(Of DtoEpocas)
            Dim result As New List(Of DtoEpocas)
            Dim dt = DALENSINOBASICO.DB.Select(EpocasLectiva.Columns.Pk_EpocaLectiva, EpocasLectiva.Columns.DataEpoca, EpocasLectiva.Columns.Designacao, EpocasLectiva.Columns.Editavel) _
                          .From(EpocasLectiva.Schema) _
                          .Where(EpocasLectiva.Columns.AnoLetivo).IsEqualTo(anoLectivo) _
                          .ExecuteDataSet.Tables(0)

            For Each row As DataRow In dt.Rows
                result.Add(New DtoEpocas(row.Try(EpocasLectiva.Columns.Pk_EpocaLectiva, 0), row.Try(Of Date)(EpocasLectiva.Columns.DataEpoca, New Date(1900, 1, 1)), row.Try(Of String)(EpocasLectiva.Columns.Designacao, ""), row.Try(Of Boolean)(EpocasLectiva.Columns.Editavel, False)))
            Next


            Return result
        End Function

        ''' <summary>
        ''' Maps each epoch id to the DTO's Estado. The indexer assignment lets a repeated id
        ''' overwrite the earlier value instead of throwing.
        ''' </summary>
        Public Function GetDicEpocasAtivas(anoLectivo As Integer) As Dictionary(Of Integer, Boolean)
            Dim dic As New Dictionary(Of Integer, Boolean)
            For Each e In CarregaListaDtoEpocas(anoLectivo)
                dic(e.PK_Epoca) = e.Estado
            Next

            Return dic
        End Function

        ''' <summary>
        ''' A sheet id of 0 returns an empty list without querying. Otherwise the year's epochs are
        ''' returned ordered by date, oldest first.
        ''' </summary>
        Public Function CarregaListaDtoEpocasRelatorios(anoLectivo As Integer, idFichaAoio As Integer) As List(Of DtoEpocasRelatorios)

            Dim result As New List(Of DtoEpocasRelatorios)
            If idFichaAoio = 0 Then
                Return result
            End If
            Dim dt = DALENSINOBASICO.DB.Select(EpocasLectiva.Columns.Pk_EpocaLectiva, EpocasLectiva.Columns.Designacao, EpocasLectiva.Columns.DataEpoca, EpocasLectiva.Columns.AnoLetivo) _
                          .From(EpocasLectiva.Schema).Where(EpocasLectiva.Columns.AnoLetivo).IsEqualTo(anoLectivo).OrderAsc(EpocasLectiva.Columns.DataEpoca) _
                          .ExecuteDataSet.Tables(0)

            For Each row As DataRow In dt.Rows
                result.Add(New DtoEpocasRelatorios(row.Try(EpocasLectiva.Columns.Pk_EpocaLectiva, 0), row.Try(Of Date)(EpocasLectiva.Columns.DataEpoca, New Date(1900, 1, 1)), row.Try(Of String)(EpocasLectiva.Columns.Designacao, "")))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Result object for the active epoch: its id, academic year, period name and that period's
        ''' own start and end dates.
        ''' </summary>
        Public Class EpocaAnoLetivoPeriodoDatas
            Public Property IdEpoca As Integer
            Public Property AnoLetivo As Integer
            Public Property Periodo As String
            Public Property DataInicio As Date
            Public Property DataTermo As Date
        End Class

        ''' <summary>
        ''' Takes the editable epoch with the earliest date and resolves its period. Returns Nothing
        ''' when no epoch is editable.
        ''' </summary>
        Public Function GetEpocaAtivaComPeriodoEDatas() As EpocaAnoLetivoPeriodoDatas
            Dim dt = DALENSINOBASICO.DB.Select(EpocasLectiva.Columns.Pk_EpocaLectiva, EpocasLectiva.Columns.Designacao, EpocasLectiva.Columns.DataEpoca, EpocasLectiva.Columns.AnoLetivo) _
                 .From(EpocasLectiva.Schema).Where(EpocasLectiva.Columns.Editavel).IsEqualTo(1).OrderAsc(EpocasLectiva.Columns.DataEpoca) _
                 .ExecuteDataSet.Tables(0)

            If dt.Rows.Count = 0 Then Return Nothing

            Dim row = dt.Rows(0)


            ' Null columns become 0 or the year 1900, which makes GetPeriodoComDatasFromEpoca
            ' return Nothing.
            Return GetPeriodoComDatasFromEpoca(row.Try(EpocasLectiva.Columns.Pk_EpocaLectiva, 0), row.Try(EpocasLectiva.Columns.AnoLetivo, 0), row.Try(Of Date)(EpocasLectiva.Columns.DataEpoca, New Date(1900, 1, 1)))

        End Function
        Public Function GetPeriodoComDatasFromEpoca(idEpoca As Integer, anoLetivo As Integer, dataEpoca As Date) As EpocaAnoLetivoPeriodoDatas
            ' A zero year or a 1900 date marks missing data, so no period is resolved.
            If anoLetivo = 0 OrElse dataEpoca.Year = 1900 Then Return Nothing

            ' The academic year runs from 1 September of anoLetivo to 31 August of the next year.
            ' For example, 2023 gives 2023-09-01 to 2024-08-31.
            Dim dataStartLetivo As New Date(anoLetivo, 9, 1)
            Dim dataEndLetivo As New Date(anoLetivo + 1, 8, 31)
            ' The semester path applies only when the year is set to use semesters and exactly one
            ' organisation is available. Otherwise control falls through to the stored period
            ' dates below.
            If MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestres(anoLetivo) Then
                Dim orgs = OrganizacaoFactory.GetDisponiveisByAnoLetivo(anoLetivo)
                If orgs.Count = 1 Then
                    Dim allPeriodos = OrganizacaoFactory.GetPeriodosSemIntercalares(orgs.First.Id)
                    ' Periods whose start is in 1900 or earlier are treated as unset and dropped.
                    ' The rest are sorted by start date so that the next index is the following
                    ' period.
                    Dim periodos = allPeriodos.Where(Function(x) x.Inicio.Year > 1900).OrderBy(Function(x) x.Inicio).ToList
                    For i As Integer = 0 To periodos.Count - 1
                        Dim p = periodos(i)
                        Dim dataInicio = p.Inicio
                        Dim dataTermo = p.Fim
                        ' Matching windows are widened: the first starts on 1 September, each ends
                        ' the day before the next starts, and the last ends on 31 August. Dates in
                        ' gaps therefore belong to the earlier period. For example, starts on
                        ' 2023-09-12 and 2024-01-29 give the windows 2023-09-01 to 2024-01-28 and
                        ' 2024-01-29 to 2024-08-31.
                        If i = 0 Then dataInicio = dataStartLetivo
                        If i = periodos.Count - 1 Then
                            dataTermo = dataEndLetivo
                        Else
                            Dim proximoPeriodo = periodos(i + 1)
                            dataTermo = proximoPeriodo.Inicio.AddDays(-1)
                        End If
                        ' The returned dates are the period's own Inicio and Fim, not the widened
                        ' window used for matching.
                        If dataEpoca.IsBetween(dataInicio, dataTermo) Then Return New EpocaAnoLetivoPeriodoDatas() With {.IdEpoca = idEpoca, .AnoLetivo = anoLetivo, .Periodo = p.Designacao, .DataInicio = p.Inicio, .DataTermo = p.Fim}
                    Next
                End If
            End If

            ' Reached when semesters are not used, the organisation count is not 1, or no semester
            ' window matched. A missing or new academic-year record yields Nothing.
            Dim al = New AnoLectivoService().Get_AnoLectivo(1, anoLetivo)
            If al Is Nothing OrElse al.IsNew Then Return Nothing
            ' The three windows run from 1 September to the day before P2 starts, from P2 start to
            ' the day before P3 starts, and from P3 start to 31 August. Each returns the stored
            ' start and end dates of its period.
            If dataEpoca.IsBetween(dataStartLetivo, al.P2DataInicio.AddDays(-1)) Then
                Return New EpocaAnoLetivoPeriodoDatas() With {.IdEpoca = idEpoca, .AnoLetivo = anoLetivo, .Periodo = 1.ToStringPeriodo(), .DataInicio = al.P1DataInicio, .DataTermo = al.P1DataFim}
            ElseIf dataEpoca.IsBetween(al.P2DataInicio, al.P3DataInicio.AddDays(-1)) Then
                Return New EpocaAnoLetivoPeriodoDatas() With {.IdEpoca = idEpoca, .AnoLetivo = anoLetivo, .Periodo = 2.ToStringPeriodo(), .DataInicio = al.P2DataInicio, .DataTermo = al.P2DataFim}
            ElseIf dataEpoca.IsBetween(al.P3DataInicio, dataEndLetivo) Then
                Return New EpocaAnoLetivoPeriodoDatas() With {.IdEpoca = idEpoca, .AnoLetivo = anoLetivo, .Periodo = 3.ToStringPeriodo(), .DataInicio = al.P3DataInicio, .DataTermo = al.P3DataFim}
            End If

            ' A date outside all three windows, such as one before 1 September, has no period.
            Return Nothing
        End Function
        ''' <summary>
        ''' Uses the same filter and order as GetEpocaAtivaComPeriodoEDatas, so it returns the id of
        ''' the first row of that query.
        ''' </summary>
        Public Function DaIDEpocaAtiva() As Integer
            Return DALENSINOBASICO.DB.Select(EpocasLectiva.Columns.Pk_EpocaLectiva) _
                   .From(EpocasLectiva.Schema).Where(EpocasLectiva.Columns.Editavel).IsEqualTo(1).OrderAsc(EpocasLectiva.Columns.DataEpoca) _
                   .ExecuteScalar(Of Integer)
        End Function

        ''' <summary>
        ''' True if any epoch exists in any year, because no year filter is applied.
        ''' </summary>
        Public Function TemEpocasConfiguradas() As Boolean
            Return DALENSINOBASICO.DB.Select(SubsonicExtensions.Count(EpocasLectiva.Pk_EpocaLectivaColumn, "")) _
                        .From(EpocasLectiva.Schema).ExecuteScalar(Of Integer) > 0
        End Function


        ''' <summary>
        ''' Loads the difficulties recorded on one support sheet within one category. The category
        ''' and discipline ids come from the arguments rather than from the query.
        ''' </summary>
        Private Function CarregaListaDtosDificuldadesDescritivas(idFichaApoio As Integer, idCategoriaDificuldade As Integer, idDisciplina As Integer) As List(Of dtoDificuldades)
            Dim result As New List(Of dtoDificuldades)

            ' Both date columns are aliased so they can be read back by name. This keeps the
            ' support-line dates apart from columns of the other joined tables.
            Dim dt = DALENSINOBASICO.DB.Select(CategoriasDificuldade.Columns.Descricao, LinhasApoio.EncerradoEmColumn.QualifiedName & " As dataDificuldadeEncerrada", LinhasApoio.PropostoEmColumn.QualifiedName & " As dataDificuldadeProposta", Dificuldade.Columns.Descricao, LinhasApoio.Columns.Observacoes, Dificuldade.Columns.Pk_Dificuldade) _
                .From(Dificuldade.Schema).InnerJoin(LinhasApoio.Fk_DificuldadeColumn, Dificuldade.Pk_DificuldadeColumn).InnerJoin(CategoriasDificuldade.Pk_CategoriaDificuldadeColumn, Dificuldade.Fk_CategoriaDificuldadeColumn) _
                        .Where(LinhasApoio.Columns.Fk_FichaApoio).IsEqualTo(idFichaApoio) _
                        .And(Dificuldade.Columns.Fk_CategoriaDificuldade).IsEqualTo(idCategoriaDificuldade) _
                         .ExecuteDataSet.Tables(0)


            For Each drow As DataRow In dt.Rows
                ' The dates are nullable and stay Nothing when the support line has no proposed or
                ' closed date.
                result.Add(New dtoDificuldades(drow.Try(Dificuldade.Columns.Pk_Dificuldade, 0), drow.Try(Of String)(Dificuldade.Columns.Descricao, ""), idCategoriaDificuldade, drow.Try(Of String)(CategoriasDificuldade.Columns.Descricao, ""), idDisciplina, idFichaApoio, drow.[Try](Of Date?)("dataDificuldadeProposta", Nothing), drow.[Try](Of Date?)("dataDificuldadeEncerrada", Nothing), drow.Try(Of String)(LinhasApoio.Columns.Observacoes, "")))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Lists every teacher not marked deleted, in name order, with the distinct groups they
        ''' support in the given discipline. Teachers without sheets still appear.
        ''' </summary>
        Public Function CarregaListaDtoProfessoresApoiosGrupos(idDisciplina As Integer) As List(Of DtoListaProfessoresGruposApoio)
            Dim result As New List(Of DtoListaProfessoresGruposApoio)
            Dim auxListaPesquisaProfessoresDocente As New List(Of Integer)

            Dim qSelectProfessores = DALIDENT.DB.Select(DALIDENT.Professor.Columns.Pk_Professor, DALIDENT.Professor.Columns.Nome) _
                        .From(DALIDENT.Professor.Schema) _
                        .Where(DALIDENT.Professor.Columns.Apagado).IsEqualTo(0) _
                        .OrderAsc(DALIDENT.Professor.Columns.Nome)

            Dim listaProfessores = qSelectProfessores.ExecuteDataSet.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) New With {.Pk_Professor = r.Try(DALIDENT.Professor.Columns.Pk_Professor, 0), .Nome = r.Try(Of String)(DALIDENT.Professor.Columns.Nome, "")}).ToList


            Dim u = New GLOBAL_.UtilService()
            Dim grupos As New Dictionary(Of Integer, HashSet(Of String))
            ' Teacher ids are de-duplicated and queried in batches from GetSplittedList with the
            ' size argument 2000, so each IN list stays bounded. Groups from all batches collect
            ' in one dictionary.
            For Each listaIds In u.GetSplittedList(listaProfessores.Distinct(Function(x) x.Pk_Professor), 2000)

                Dim dtAmGrupos = DALENSINOBASICO.DB.Select(FichaApoio.Columns.Fk_ProfessorApoio, FichaApoio.Columns.Grupo) _
                                  .From(FichaApoio.Schema) _
                                  .Where(FichaApoio.Columns.Fk_ProfessorApoio).In(listaIds) _
                                  .And(FichaApoio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                                  .ExecuteDataSet.Tables(0)

                For Each r As DataRow In dtAmGrupos.Rows
                    Dim pkProf = r.Try(FichaApoio.Columns.Fk_ProfessorApoio, 0)
                    ' The HashSet drops repeated group names for a teacher. A null group is stored
                    ' as an empty string.
                    If Not grupos.ContainsKey(pkProf) Then grupos(pkProf) = New HashSet(Of String)
                    grupos(pkProf).Add(r.Try(Of String)(FichaApoio.Columns.Grupo, ""))
                Next
            Next

            For Each p In listaProfessores
                Dim pkProfessor = p.Pk_Professor
                ' Teachers missing from the dictionary get an empty group list instead of an
                ' error.
                result.Add(New DtoListaProfessoresGruposApoio(pkProfessor, p.Nome, grupos.Try(pkProfessor, New HashSet(Of String)).ToList))
            Next

            Return result
        End Function

    End Class
End Namespace
