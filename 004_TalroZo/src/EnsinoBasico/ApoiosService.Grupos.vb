' Lists the support groups and disciplines a teacher covers and loads a support record's report
' for a given period along with its difficulty lines. It also builds one row per student from
' support records, using the school year's dates to count summary and absence rows. Data comes
' from SubSonic query builders, sometimes extended with raw SQL text and run with named
' parameters. The rows are then mapped into DTOs. CarregaListaDtoRelatorio calls RelatorioExiste
' first so that DaRelatorioApoio is only reached when a report exists.
' DaQueryBaseParaFazerDtoGrupos only returns SQL text, and FazerDtoGruposCommon expects a table
' carrying the columns that query selects.
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Utilizadores
Imports TalroZo.DALDTOs
Imports Telerik.Reporting
Imports SubSonic.Sugar

Namespace EnsinoBasico
Partial Public Class ApoiosService

    ''' <summary>
    ''' Has no school-year filter, so groups from every year are merged. Rows are grouped by group,
    ''' teacher, discipline and short name, and then de-duplicated again on group plus discipline
    ''' alone.
    ''' </summary>
    Public Function GetListOfGruposProfessor(idProfessor As Integer) As List(Of DTOGruposDoProfessor) ' PARA TODOS OS ANOS

        Dim returnValue As New List(Of DTOGruposDoProfessor)()
        ' Holds the "group-discipline" keys already emitted so that each pair yields one DTO.
        Dim existentes As New List(Of String)()

        Dim dt As DataTable = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate() {
                              New SubSonic.Aggregate(FichaApoio.Columns.Grupo, "Grupo", SubSonic.AggregateFunction.GroupBy),
                              New SubSonic.Aggregate(FichaApoio.Columns.Fk_ProfessorApoio, "Fk_ProfessorApoio", SubSonic.AggregateFunction.GroupBy),
                              New SubSonic.Aggregate(FichaApoio.Columns.Fk_Disciplina, "Fk_Disciplina", SubSonic.AggregateFunction.GroupBy),
                              New SubSonic.Aggregate(Disciplina.Columns.NomeReduzido, "NomeReduzido", SubSonic.AggregateFunction.GroupBy)}
                          ).From(FichaApoio.Schema
                          ).InnerJoin(Disciplina.Pk_DisciplinaColumn, FichaApoio.Fk_DisciplinaColumn
                          ).Where(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(idProfessor
                          ).ExecuteDataSet().Tables(0)

        dt.UnNullify()

        For Each dr As DataRow In dt.Rows
            ' Builds the key from the group text and the discipline id. For example, group "A"
            ' with discipline 12 gives "A-12". The first row for a key wins, and later rows with
            ' the same key are skipped.
            Dim key As String = dr.Try(Of String)(FichaApoio.Columns.Grupo, "") & "-" & dr.Try(FichaApoio.Columns.Fk_Disciplina, 0)
            If (existentes.Contains(key)) Then Continue For

            existentes.Add(key)

            returnValue.Add(New DTOGruposDoProfessor(
                                dr.Try(Of String)(FichaApoio.Columns.Grupo, ""),
                                dr.Try(FichaApoio.Columns.Fk_Disciplina, 0),
                                dr.Try(Of String)(Disciplina.Columns.NomeReduzido, "")))
        Next

        Return returnValue
    End Function

    ''' <summary>
    ''' Returns the distinct groups, sorted ascending, for one teacher, discipline and school year.
    ''' The SQL DISTINCT is aliased "Grupo" so the extension below can read the column by that name.
    ''' </summary>
    Public Function GetListOfGruposByProfessor(idProfessor As Integer, idDisciplina As Integer, anoLectivo As Integer) As List(Of String)
        Using dt As DataTable = DALENSINOBASICO.DB.Select(New String() {"DISTINCT " & FichaApoio.Columns.Grupo & " Grupo"}
                   ).From(FichaApoio.Schema
                   ).Where(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(idProfessor
                   ).And(FichaApoio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina
                   ).And(FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo
                   ).OrderAsc(New String() {FichaApoio.Columns.Grupo}
                   ).ExecuteDataSet().Tables(0)
            ' The Using block disposes the DataTable once the list of strings has been built from
            ' it.
            Return dt.Distinct(Of String)("Grupo")
        End Using
    End Function


    ''' <summary>
    ''' Returns Nothing when the record has no report for the period. Otherwise it returns the
    ''' report header plus one difficulty DTO per joined row. Because all joins are inner, a report
    ''' with no difficulty lines comes back with an empty list.
    ''' </summary>
    Public Function CarregaListaDtoRelatorio(idFichaApoio As Integer, idEpoca As Integer) As dtoListaRelatoriosPorAluno
        If (Not RelatorioExiste(idFichaApoio, idEpoca)) Then Return Nothing

        ' Safe to call here only because RelatorioExiste has just confirmed a matching row.
        Dim relatorioEmCausa = DaRelatorioApoio(idFichaApoio, idEpoca)

        Dim idRelatorio As Integer = relatorioEmCausa.Pk_Relatorio
        Dim dataRelatorio As Date = relatorioEmCausa.DataRelatorio
        ' Null, empty or whitespace-only report text is normalised to "".
        Dim textoGeral As String = If(String.IsNullOrWhiteSpace(relatorioEmCausa.Texto), "", relatorioEmCausa.Texto)
        Dim lista_dto As New List(Of dtoDificuldadesRelatorio)

        ' Joins the report to its difficulty lines, each difficulty, and its category, all
        ' restricted to the single report id found above. The aliases are read by name in the
        ' loop.
        Dim linhas As DataTable = DALENSINOBASICO.DB.Select(New String() {
                          RelatoriosApoio.Columns.Pk_Relatorio,
                          RelatoriosApoio.Columns.Fk_FichaApoio,
                          RelatoriosApoio.Columns.Fk_EpocaLectiva,
                          RelatoriosApoio.Columns.DataRelatorio,
                          RelatoriosApoio.Columns.Texto,
                          DificuldadesRelatorio.Columns.Fk_Dificuldade,
                          DificuldadesRelatorio.TextoColumn.QualifiedName & "AS textoRelatorio",
                          DificuldadesRelatorio.Columns.Pk_DificuldadeRelatorio,
                          Dificuldade.DescricaoColumn.QualifiedName & "AS descricaoDificuldade",
                          CategoriasDificuldade.DescricaoColumn.QualifiedName & "AS descricaoCategoria",
                          CategoriasDificuldade.Columns.Pk_CategoriaDificuldade}
                      ).From(RelatoriosApoio.Schema
                      ).InnerJoin(DificuldadesRelatorio.Fk_RelatorioApoioColumn, RelatoriosApoio.Pk_RelatorioColumn
                      ).InnerJoin(Dificuldade.Pk_DificuldadeColumn, DificuldadesRelatorio.Fk_DificuldadeColumn
                      ).InnerJoin(CategoriasDificuldade.Pk_CategoriaDificuldadeColumn, Dificuldade.Fk_CategoriaDificuldadeColumn
                      ).Where(RelatoriosApoio.Columns.Pk_Relatorio).IsEqualTo(idRelatorio
                      ).ExecuteDataSet().Tables(0)

        ' Each row becomes one difficulty DTO. The record id comes from the argument rather than
        ' the row.
        For Each dr As DataRow In linhas.Rows
            lista_dto.Add(New dtoDificuldadesRelatorio(
                              dr.Try(DificuldadesRelatorio.Columns.Fk_Dificuldade, 0),
                              dr.Try(Of String)("descricaoDificuldade", ""),
                              idFichaApoio,
                              dr.Try(Of String)("textoRelatorio", ""),
                              dr.Try(DificuldadesRelatorio.Columns.Pk_DificuldadeRelatorio, 0),
                              dr.Try(CategoriasDificuldade.Columns.Pk_CategoriaDificuldade, 0),
                              dr.Try(Of String)("descricaoCategoria", "")))
        Next

        Return New dtoListaRelatoriosPorAluno(idRelatorio, idFichaApoio, idEpoca, dataRelatorio, textoGeral, lista_dto)
    End Function

    ''' <summary>
    ''' Collects the difficulties attached to a record's report for one period. Entries are keyed by
    ''' difficulty id, so if several rows share a difficulty, the last row read replaces the earlier
    ''' ones. The report-line id is always passed as 0.
    ''' </summary>
    Public Function CarregaListaDtoDificuldades(idFichaApoio As Integer, idEpoca As Integer) As List(Of dtoDificuldadesRelatorio)

        Dim lista_dto As New Dictionary(Of Integer, dtoDificuldadesRelatorio)

        ' The builder produces the SELECT and the first four joins. The raw tail then adds a join
        ' on the report difficulties that must match both the difficulty and the report, and
        ' filters by the @idFichaApoio and @idEpoca parameters bound below.
        Dim dif As String = DALENSINOBASICO.DB.Select(New String() {
                       Dificuldade.DescricaoColumn.QualifiedName & "AS descricaoDificuldade",
                       LinhasApoio.Fk_DificuldadeColumn.QualifiedName & " AS Fk_Dificuldade",
                       CategoriasDificuldade.DescricaoColumn.QualifiedName & "AS descricaoCategoria",
                       DificuldadesRelatorio.TextoColumn.QualifiedName & "AS observacaoDificuldade",
                       CategoriasDificuldade.Columns.Pk_CategoriaDificuldade}
                            ).From(FichaApoio.Schema
                            ).InnerJoin(LinhasApoio.Fk_FichaApoioColumn, FichaApoio.Pk_FichaApoioColumn
                            ).InnerJoin(Dificuldade.Pk_DificuldadeColumn, LinhasApoio.Fk_DificuldadeColumn
                            ).InnerJoin(CategoriasDificuldade.Pk_CategoriaDificuldadeColumn, Dificuldade.Fk_CategoriaDificuldadeColumn
                            ).InnerJoin(RelatoriosApoio.Fk_FichaApoioColumn, FichaApoio.Pk_FichaApoioColumn
                            ).BuildSqlStatement() _
                            & " INNER JOIN A_DificuldadesRelatorio ON A_Dificuldades.PK_Dificuldade = A_DificuldadesRelatorio.FK_Dificuldade AND A_RelatoriosApoios.PK_Relatorio = A_DificuldadesRelatorio.FK_RelatorioApoio WHERE A_FichaApoio.PK_FichaApoio = @idFichaApoio AND A_RelatoriosApoios.FK_EpocaLectiva = @idEpoca ORDER BY PK_CategoriaDificuldade ASC"

        ' Runs the assembled text with the two named parameters rather than through the builder,
        ' because the join and WHERE clause were appended as plain SQL.
        Dim dt As DataTable = SQL.Q(BdItem.Default, dif, SQL.Parameter("idFichaApoio", idFichaApoio), SQL.Parameter("idEpoca", idEpoca))
        For Each dr As DataRow In dt.Rows
            ' Assigning through the indexer overwrites instead of throwing on a duplicate key. For
            ' example, two rows for difficulty 5 leave only the second one.
            lista_dto(dr.Try(LinhasApoio.Columns.Fk_Dificuldade, 0)) =
                          New dtoDificuldadesRelatorio(
                              dr.Try(LinhasApoio.Columns.Fk_Dificuldade, 0),
                              dr.Try(Of String)("descricaoDificuldade", ""),
                              idFichaApoio,
                              dr.Try(Of String)("observacaoDificuldade", ""),
                              0,
                              dr.Try(CategoriasDificuldade.Columns.Pk_CategoriaDificuldade, 0),
                              dr.Try(Of String)("descricaoCategoria", ""))
        Next

        Return lista_dto.Values.ToList
    End Function

    ''' <summary>
    ''' Fetches the report for the record and period as a single entity. Callers check
    ''' RelatorioExiste first.
    ''' </summary>
    Private Function DaRelatorioApoio(idFichaApoio As Integer, idEpoca As Integer) As RelatoriosApoio
        Return DALENSINOBASICO.DB.Select().From(RelatoriosApoio.Schema
                              ).Where(RelatoriosApoio.Columns.Fk_FichaApoio).IsEqualTo(idFichaApoio
                              ).And(RelatoriosApoio.Columns.Fk_EpocaLectiva).IsEqualTo(idEpoca
                              ).ExecuteSingle(Of RelatoriosApoio)()
    End Function

    ''' <summary>
    ''' Counts the reports for the record and period. Any count above zero means a report exists.
    ''' </summary>
    Private Function RelatorioExiste(idFichaApoio As Integer, idEpoca As Integer) As Boolean
        Dim count As Integer = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate() {SubsonicExtensions.Count(RelatoriosApoio.Pk_RelatorioColumn, "")}
                                ).From(RelatoriosApoio.Schema
                                ).Where(RelatoriosApoio.Columns.Fk_FichaApoio).IsEqualTo(idFichaApoio
                                ).And(RelatoriosApoio.Columns.Fk_EpocaLectiva).IsEqualTo(idEpoca
                                ).ExecuteScalar(Of Integer)()

        Return count > 0
    End Function
    ''' <summary>
    ''' Returns only SQL text with no WHERE clause, so any filtering is appended by whoever runs it.
    ''' DISTINCT applies to the whole selected row, not just the year column.
    ''' </summary>
    Private Function DaQueryBaseParaFazerDtoGrupos() As String
        ' Chains from the record to the student's enrolment, enrolment lines, shift offers,
        ' curricular offers, teacher offers, discipline and class, giving one row per record and
        ' enrolled class combination.
        Return DALENSINOBASICO.DB.Select(New String() {
                            " DISTINCT " & Turma.Columns.Fk_Ano,
                            Matricula.Columns.Pk_Matricula,
                            FichaApoio.Columns.Pk_FichaApoio,
                            FichaApoio.Columns.Grupo,
                            FichaApoio.Columns.Fk_ProfessorApoio,
                            FichaApoio.Columns.Fk_Aluno,
                            FichaApoio.Columns.PropostoEm,
                            FichaApoio.Columns.AvaliadoEm,
                            FichaApoio.Columns.IniciadoEm,
                            FichaApoio.Columns.TerminadoEm,
                            FichaApoio.Columns.EstadoFicha,
                            FichaApoio.Columns.AprovadoExecutivo,
                            Disciplina.Columns.Pk_Disciplina,
                            Disciplina.Columns.NomeExtenso,
                            Turma.Columns.Designacao,
                            Turma.Columns.Fk_Escola,
                            Turma.Columns.Pk_Turma}
            ).From(FichaApoio.Schema).InnerJoin(Matricula.Fk_AlunoColumn, _
                                     FichaApoio.Fk_AlunoColumn _
                        ).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, _
                                     Matricula.Pk_MatriculaColumn _
                        ).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, _
                                     LinhaMatricula.Fk_OfertaTurnoColumn _
                        ).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, _
                                     OfertaTurno.Fk_OfertaCurricularColumn _
                        ).InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, _
                                             OfertaTurno.Pk_OfertaTurnoColumn _
                        ).InnerJoin(Disciplina.Pk_DisciplinaColumn, _
                                              FichaApoio.Fk_DisciplinaColumn _
                        ).InnerJoin(Turma.Pk_TurmaColumn, _
                                              OfertaCurricular.Fk_TurmaColumn _
                     ).BuildSqlStatement() _
                    & " INNER JOIN " & DALENSINOBASICO.Tables.MatrizCurricular _
                    & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular _
                    & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular _
                    & " AND " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName _
                    & "=" & FichaApoio.Fk_DisciplinaColumn.QualifiedName
    End Function


    ''' <summary>
    ''' Turns rows shaped like the base query into per-student DTOs. It first fetches the school
    ''' year's dates, then bulk-loads student, year-name and teacher lookups, absence rows and
    ''' summary rows. Each row is then matched against those in memory, so there is no per-row
    ''' query.
    ''' </summary>
    Private Function FazerDtoGruposCommon(tabela As DataTable, ano As Integer, paraRelatorio As Boolean) As List(Of dtoAlunosGrupos)
        tabela.UnNullify()
        ' The year's first-period start and third-period end bound both the absence and summary
        ' queries below.
        Dim anoLectivo As DALIDENT.AnoLectivo = DALIDENT.DB.Select().From(DALIDENT.AnoLectivo.Schema
                                        ).Where(DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(ano
                                        ).ExecuteSingle(Of DALIDENT.AnoLectivo)()
        Dim inicio_ano As Date = anoLectivo.P1DataInicio
        Dim fim_ano As Date = anoLectivo.P3DataFim
        Dim lista_dto As New List(Of dtoAlunosGrupos)

        ' These distinct id lists feed the lookup dictionaries. The indexers in the loop need
        ' every student, year and non-zero teacher id in the table to be present in them, or a
        ' KeyNotFoundException is raised.
        Dim alunos_unicos As List(Of Integer) = tabela.Distinct(FichaApoio.Columns.Fk_Aluno)
        Dim anos_unicos As List(Of Integer) = tabela.Distinct(Turma.Columns.Fk_Ano)
        Dim professores_unicos As List(Of Integer) = tabela.Distinct(FichaApoio.Columns.Fk_ProfessorApoio)
        Dim alunos_unicos_para_matriculas As List(Of Integer) = tabela.Distinct(Matricula.Columns.Fk_Aluno)

        Dim hash_dto_identalunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(alunos_unicos)
        Dim hash_dto_naes As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(anos_unicos)
        Dim hash_dto_identprofessores As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(professores_unicos)

        ' Loads absence rows dated inside the school year for the listed students, joined to their
        ' summary to pick up teacher and group.
        Dim lista_faltas As DataTable = DALENSINOBASICO.DB.Select(New String() {
                            SumarioFaltaApoioIndividual.Fk_TempoLectivoColumn.QualifiedName & " AS FkTempoLectivo",
                            SumarioFaltaApoioIndividual.HoraInicioColumn.QualifiedName & " HoraInicio",
                            SumarioFaltaApoioIndividual.HoraTermoColumn.QualifiedName & " HoraTermo",
                            SumarioFaltaApoioIndividual.DataFaltaColumn.QualifiedName & " AS Data",
                            SumarioFaltaApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " AS Fk_Disciplina",
                            SumarioApoioIndividual.Fk_ProfessorColumn.QualifiedName & " AS Fk_Professor",
                            SumarioApoioIndividual.Columns.Grupo & " AS Grupo",
                            SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " AS Fk_Aluno"}
                        ).From(SumarioFaltaApoioIndividual.Schema
                        ).InnerJoin(SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn, SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn
                        ).Where(SumarioFaltaApoioIndividual.Columns.DataFalta).IsBetweenAnd(inicio_ano, fim_ano
                        ).And(SumarioFaltaApoioIndividual.Columns.Fk_Aluno).In(alunos_unicos_para_matriculas
                        ).ExecuteDataSet().Tables(0)

        ' Loads every summary dated inside the school year, with no student filter. Rows are
        ' matched per group, teacher and discipline in the loop.
        Dim lista_sumarios As DataTable = DALENSINOBASICO.DB.Select(New String() {
                          SumarioApoioIndividual.Columns.Grupo & " AS Grupo",
                          SumarioApoioIndividual.Columns.Fk_Professor & " AS " & "FK_Professor ",
                          SumarioApoioIndividual.Columns.Fk_Disciplina & " AS " & "FK_Disciplina ",
                          SumarioApoioIndividual.Columns.DataSumario & " AS Data ",
                          SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual}
                          ).From(SumarioApoioIndividual.Schema
                          ).Where(SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(inicio_ano, fim_ano
                          ).ExecuteDataSet().Tables(0)

        For Each dr As DataRow In tabela.Rows
            Dim id_aluno As Integer = dr.Try(FichaApoio.Columns.Fk_Aluno, 0)
            ' These defaults stay in place when the row has no teacher id. In that case the
            ' filters below search for group "Sem grupo" with teacher 0.
            Dim str_professor As String = "Sem prof."
            Dim str_grupo As String = "Sem grupo"
            Dim id_professor As Integer = dr.Try(FichaApoio.Columns.Fk_ProfessorApoio, 0)
            Dim ano_turma As Integer = dr.Try(Turma.Columns.Fk_Ano, 0)

            Dim nomeAnoEscolar As DALIDENT.NomeAnoEscolar = hash_dto_naes(ano_turma)
            Dim idalunoinst As DALIDENT.IdentAluno = hash_dto_identalunos(id_aluno)
            Dim dataIni As Date? = dr.Try(Of Date?)(FichaApoio.Columns.IniciadoEm, Nothing)
            Dim dataFim As Date? = dr.Try(Of Date?)(FichaApoio.Columns.TerminadoEm, Nothing)
            Dim identDisciplina As Integer = dr.Try(Disciplina.Columns.Pk_Disciplina, 0)

            ' Only a row with a teacher takes its group from the record and the teacher's name
            ' from the lookup.
            If id_professor <> 0 Then
                Dim pessoaprofessor As DALIDENT.Professor = hash_dto_identprofessores(id_professor)
                str_professor = pessoaprofessor.Nome
                str_grupo = dr.Try(Of String)(FichaApoio.Columns.Grupo, "")
            End If
            ' The group name is escaped because it is embedded in a quoted DataTable filter
            ' expression, where an unescaped quote would break the filter.
            Dim grupo_escaped As String = str_grupo.EscapeToSql()

            ' For student 7, group "A", teacher 3 and discipline 12, the filter reads "Fk_Aluno =
            ' 7 AND Grupo = 'A' AND FK_Professor = 3 AND  FK_Disciplina = 12". The summary filter
            ' is the same without the student condition.
            Dim rowsFalta As DataRow() = lista_faltas.[Select]("Fk_Aluno = " & id_aluno & " AND Grupo = '" & grupo_escaped & "' AND " & "FK_Professor = " & id_professor & " AND " & " FK_Disciplina = " & identDisciplina)
            Dim rowsSumario As DataRow() = lista_sumarios.[Select]("Grupo = '" & grupo_escaped & "' AND " & "FK_Professor = " & id_professor & " AND " & " FK_Disciplina = " & identDisciplina)

            ' The first counter counts matching summary rows and the second counts matching
            ' absence rows, both limited to the record's start and end dates.
            Dim numSumariosEfetuados As Integer = 0
            Dim totalSumariosPrevistos As Integer = 0

            ' Without a start date, both counters stay 0.
            If dataIni IsNot Nothing Then
                For Each _sumario As DataRow In rowsSumario
                    ' A missing date falls back to 1900-01-01. Only the date part is compared, and
                    ' an empty end date leaves the range open. For example, with a start of
                    ' 2023-10-02 and no end, a row at 2023-10-02 14:00 counts.
                    Dim _data As Date = _sumario.Try(Of DateTime)("Data", New DateTime(1900, 1, 1)).Date
                    If _data >= dataIni.Value.Date AndAlso (dataFim Is Nothing OrElse _data <= dataFim.Value.Date) Then numSumariosEfetuados = numSumariosEfetuados + 1
                Next


                For Each _sumario As DataRow In rowsFalta
                    Dim _data As Date = _sumario.Try(Of DateTime)("Data", New DateTime(1900, 1, 1)).Date
                    If _data >= dataIni.Value.Date AndAlso (dataFim Is Nothing OrElse _data <= dataFim.Value.Date) Then totalSumariosPrevistos = totalSumariosPrevistos + 1
                Next


            End If


            Dim _designacao As String

            ' Reports show the year designation followed by "º", while other callers get the
            ' abbreviated class-style name.
            If paraRelatorio Then
                _designacao = nomeAnoEscolar.Designacao & "º"
            Else
                _designacao = nomeAnoEscolar.NomeAbreviadoParaTurma
            End If

            ' The counters are passed as strings, and the end date precedes the start date in this
            ' constructor's argument order.
            lista_dto.Add(New dtoAlunosGrupos(
                              dr.Try(FichaApoio.Columns.Pk_FichaApoio, 0),
                              id_aluno,
                              idalunoinst.Nome,
                              dr.Try(Of String)(Disciplina.Columns.NomeExtenso, ""),
                              _designacao,
                              dr.Try(Of String)(Turma.Columns.Designacao, ""),
                              dr.Try(Turma.Columns.Pk_Turma, 0),
                              str_professor,
                              CStr(numSumariosEfetuados),
                              CStr(totalSumariosPrevistos),
                              dataFim,
                              dataIni,
                              str_grupo,
                              dr.Try(Of Boolean)(FichaApoio.Columns.AprovadoExecutivo, False),
                              id_professor,
                              identDisciplina,
                              nomeAnoEscolar.Pk_NomeAnoEscolar,
                              idalunoinst.NumeroProcesso
                                  )
                          )
        Next
        Return lista_dto
    End Function

End Class
End Namespace
