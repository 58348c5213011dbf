' Builds the DataTables behind printed maps 116, 111, 122, 123, 124 and 125 of the basic-education
' module. Each method creates a table with fixed string columns, loads records through SubSonic
' queries or service classes, and then filters, looks up and formats them into rows. It returns
' the table after accepting changes. The methods share no state: each creates its own UtilService
' or ApoiosService. Maps 124 and 125 load the same student-group DTOs and process numbers and
' differ only in the field used to filter rows.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports Faturacao
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.SQL
Imports TalroZo.types
Imports TalroZo.DALDTOs

Imports i9.Services.CredentialManager

Namespace EnsinoBasico

Partial Public Class ImpressoesService

    ''' <summary>
    ''' Lists the non-teaching-activity schedule slots of one day that have no matching summary
    ''' record, with one row per class linked to that professor and activity. comHoras chooses
    ''' between a clock range such as "10:00 - 10:50" and a lesson-period label from
    ''' TempoLectivoService.
    ''' </summary>
    Public Function ImprimirMapa116(ByVal data As Date, ByVal comHoras As Boolean) As DataTable

        Dim dTable As New DataTable

        dTable.Columns.Add("Turma", GetType(System.String))
        dTable.Columns.Add("Disciplina", GetType(System.String))
        dTable.Columns.Add("Tempo", GetType(System.String))
        dTable.Columns.Add("Professor", GetType(System.String))

        dTable.AcceptChanges()

        Dim us As New GLOBAL_.UtilService

        ' Loads the Horario rows for the given date that have both a professor and a non-teaching
        ' activity set (both greater than zero). The date is bound as the @data parameter rather
        ' than concatenated into the SQL.
        Dim Horarios As HorarioCollection = New SubSonic.InlineQuery("SubSonicProviderIdentificacao").ExecuteAsCollection(Of HorarioCollection)(DALIDENT.DB.Select().From(Horario.Schema).BuildSqlStatement & " WHERE " & us.SQLDateEqual(Horario.Columns.Dia, "@data") & " AND " & Horario.Columns.Fk_Professor & " > 0 AND " & Horario.Columns.Fk_ActividadeNaoLectiva & " > 0", Dates.ToSqlDate(data.Date))

        ' Activity ids and professor ids are collected as two separate lists. The IN filters below
        ' can therefore return activity/professor combinations that never occur together in a
        ' slot, and the per-slot dt.Select narrows them back to the exact pair.
        Dim pnlRep = (From r In Horarios Select r.Fk_ActividadeNaoLectiva)
        Dim profsRep = (From r In Horarios Select r.Fk_Professor)

        Dim dt As DataTable
        ' The left outer join to Turma keeps activities that have no class. Their PK_Turma is
        ' null, which DataRows.Try turns into 0 and the loop prints as "<Sem Turma>".
        dt = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma & " PK_Turma",
                                       Turma.Columns.Fk_Ano & " FK_Ano",
                                       Turma.Columns.Designacao & " Designacao",
                                       ActividadesNaoLectiva.Columns.Pk_ActividadeNaoLectiva & " PK_ActividadeNaoLectiva",
                                       ActividadesNaoLectiva.Columns.Actividade & " Actividade",
                                       ProfessorActividadesNaoLectiva.Columns.Fk_Professor & " FK_Professor"
                                       ).From(ProfessorActividadesNaoLectiva.Schema).
                        InnerJoin(ActividadesNaoLectiva.Pk_ActividadeNaoLectivaColumn, ProfessorActividadesNaoLectiva.Fk_ActividadeNaoLectivaColumn).
                        LeftOuterJoin(Turma.Pk_TurmaColumn, ProfessorActividadesNaoLectiva.Fk_TurmaColumn).
                        Where(ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva).In(pnlRep).And(ProfessorActividadesNaoLectiva.Columns.Fk_Professor).In(profsRep).ExecuteDataSet().Tables(0)

        ' Distinct professor ids from the joined rows drive both the summary query and the name
        ' lookup, so only professors found here get names.
        Dim lstProfs = DataTables.Distinct(dt, "FK_Professor")

        ' Fetches the summaries written for the same day by those professors. Each summary is
        ' identified by start time, activity and professor so it can be matched against slots.
        Dim sumSql = DALENSINOBASICO.DB.Select(SumariosActividadesNaoLectiva.Columns.HoraInicio & " HoraInicio",
                                               SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva & " Fk_ActividadeNaoLectiva",
                                               SumariosActividadesNaoLectiva.Columns.Fk_Professor & " Fk_Professor"
                                               ).From(SumariosActividadesNaoLectiva.Schema).BuildSqlStatement & _
                                   " WHERE " & us.SQLDateEqual(SumariosActividadesNaoLectiva.Columns.DataSumario, "@data") & _
                                   " AND " & SumariosActividadesNaoLectiva.Columns.Fk_Professor & " IN " & GLOBAL_.UtilService.BuildIN(lstProfs, "")

        Dim dtSums = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sumSql, Parameter("data", data.Date))

        ' The year names, professor names and lesson-period lookup are all built once before the
        ' loop, from the distinct ids in dt.
        Dim dicAnoEscolar = HashNomeAnoEscolar(DataTables.Distinct(dt, "Fk_Ano"))
        Dim dicProf = DaIdentProfs(lstProfs)
        Dim Tempos As New TempoLectivoService(DataTables.Distinct(dt, "PK_Turma"))

        Dim pnlName As String
        For Each row As Horario In Horarios

            ' A slot counts as already summarised when a summary has the same start time, activity
            ' and professor. Such slots are skipped, so the map shows only missing summaries.
            ' HoraInicio is compared as a quoted string in the DataTable filter expression.
            pnlName = "HoraInicio = '" & row.HoraInicio & "' AND FK_ActividadeNaoLectiva = " & row.Fk_ActividadeNaoLectiva & " AND FK_Professor = " & row.Fk_Professor

            If dtSums.Select(pnlName).Length > 0 Then Continue For

            pnlName = "PK_ActividadeNaoLectiva = " & row.Fk_ActividadeNaoLectiva & " AND FK_Professor = " & row.Fk_Professor

            ' One slot can produce several output rows, one per class linked to the activity and
            ' professor, or none if no link row exists.
            Dim rows() = dt.Select(pnlName)

            For Each p In rows

                Dim p_prof = dicProf(DataRows.Try(p, "FK_Professor", 0))

                Dim nomeTurma = "<Sem Turma>"
                Dim idTurma = DataRows.Try(p, "PK_Turma", 0)

                ' An idTurma of 0 means the left join found no class. In that case the year lookup
                ' is skipped and the "<Sem Turma>" label stays.
                If idTurma > 0 Then

                    Dim idAno = DataRows.Try(p, "FK_Ano", 0)
                    Dim nomeAno = dicAnoEscolar(idAno)
                    nomeTurma = nomeAno.Designacao & " " & DataRows.Try(p, "Designacao")

                End If

                Dim nomeActividade As String = CStr(p("Actividade"))
                Dim prof As String = p_prof.Nome
                Dim tempo As String = row.HoraInicio & " - " & row.HoraTermo
                ' Without hours, the period is resolved per class. For rows without a class,
                ' idTurma 0 is passed.
                If Not comHoras Then tempo = CStr(Tempos.DaTempo(idTurma, row.HoraInicio, row.HoraTermo))

                dTable.Rows.Add(nomeTurma, nomeActividade, tempo, prof)

            Next

        Next

        dTable.AcceptChanges()

        Return dTable

    End Function

    ''' <summary>
    ''' Lists discipline and teacher pairs for a pedagogical-team minute. It takes teachers whose
    ''' assignment covers the minute's date, within the given classes and curricular offers, and
    ''' then appends the extra members stored with the minute.
    ''' </summary>
    Public Function ImprimirMapa111(ByVal pkEquipaPedagogicaActa As Integer, ByVal lPkTurma As List(Of Integer), ByVal lPKOfertaCurricular As List(Of Integer), ByVal nomeReduzido As Boolean) As DataTable

        Dim ata As New EquipaPedagogicaActa(pkEquipaPedagogicaActa)

        Dim dTable As New DataTable()

        dTable.Columns.Add("Disciplina", GetType(System.String))
        dTable.Columns.Add("Docente", GetType(System.String))
        dTable.AcceptChanges()

        Dim us As New GLOBAL_.UtilService

        Dim sel As String = DALENSINOBASICO.DB.Select(OfertaProfessor.Columns.Fk_Professor & " FK_Professor",
                                      Disciplina.Columns.NomeExtenso & " Disciplina",
                                      "Min(" & MatrizCurricular.Columns.Ordem & ") Ordem",
                                      OfertaCurricular.Columns.Pk_OfertaCurricular,
                                      MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName,
                                      MatrizCurricular.CategoriaColumn.QualifiedName).
                                            From(OfertaCurricular.Schema).
                                            InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                            InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                                            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                            InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement

        ' An assignment counts when Inicio <= date <= Fim, with @ataData bound later to the
        ' minute's date. Both id lists are expanded inline through BuildIN.
        sel &= " Where " & OfertaCurricular.Columns.Fk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(lPkTurma, "") & " And " & _
            OfertaProfessor.Columns.Inicio & " <= @ataData  And " & _
            OfertaProfessor.Columns.Fim & " >= @ataData "

        sel &= " And " & OfertaCurricular.Columns.Pk_OfertaCurricular & " IN " & GLOBAL_.UtilService.BuildIN(lPKOfertaCurricular, "")

        ' Grouping collapses the matrix rows per professor, discipline, offer, option group and
        ' category, and Min(Ordem) keeps one ordering value for each group. Sorting by Ordem puts
        ' the disciplines in curriculum order.
        sel &= " GROUP BY Fk_Professor, NomeExtenso, Pk_OfertaCurricular, Fk_GrupoOpcaoDisciplinar, Categoria"
        sel &= " ORDER BY " & MatrizCurricular.Columns.Ordem

        Dim lstProfs As List(Of Integer)

        Dim p_prof As Dictionary(Of Integer, String)

        If lPkTurma.HasItems AndAlso lPKOfertaCurricular.HasItems Then ' Impresso Mapa111 - Nao existiam docentes no colegio

            Dim dt_disc_prof_SUB As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sel, Parameter("ataData", ata.Data.Date))

            lstProfs = DataTables.Distinct(dt_disc_prof_SUB, "Fk_Professor")

            ' nomeReduzido selects between full and short professor names in the lookup.
            p_prof = HashNomesProfessores(lstProfs, nomeReduzido)

            ' The case-insensitive set of "professor|discipline" keys drops rows that differ only
            ' in offer or order. For example, two offers of the same discipline taught by
            ' professor 7 print once.
            Dim dt_disc_prof_SET As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim prof As String
            Dim disc As String
            Dim idOfertaCurricular As Integer
            Dim idGrupoOpcaoDisciplinar As Integer
            Dim registo_existe As String
            For Each r As DataRow In dt_disc_prof_SUB.Rows
                prof = p_prof.Try(r.Try("FK_Professor", 0))

                ' A row whose professor id has no entry in the name lookup yields Nothing and is
                ' left out.
                If prof Is Nothing Then Continue For

                disc = r.Try("Disciplina")

                'Colocar a categoria da disciplina no caso de uma disciplina existir em mais do que um grupo opções disciplinares
                idOfertaCurricular = r.Try("Pk_OfertaCurricular", 0)
                idGrupoOpcaoDisciplinar = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
                If idGrupoOpcaoDisciplinar > 0 Then
                    ' If the same discipline name appears in a different option group, the
                    ' category is appended to tell them apart. For example, a discipline found in
                    ' groups 3 and 5 is printed as "Name (Category)" for both. The name is escaped
                    ' because it is embedded in a quoted filter literal.
                    Dim OpcoesDisciplinares() = dt_disc_prof_SUB.Select("Disciplina = '" & StringExt.EscapeToSql(disc) & "' AND " & _
                                                                        "Fk_GrupoOpcaoDisciplinar <> " & idGrupoOpcaoDisciplinar & " ")
                    If Not OpcoesDisciplinares Is Nothing AndAlso OpcoesDisciplinares.Count > 0 Then
                        disc = disc & " (" & r.Try("Categoria", "") & ")"
                    End If
                End If

                ' The key is built after the category suffix, so the same discipline in two option
                ' groups gives two lines for one teacher.
                registo_existe = r.Try("FK_Professor", 0).ToString & "|" & disc
                If dt_disc_prof_SET.Contains(registo_existe) Then Continue For
                dt_disc_prof_SET.Add(registo_existe)

                dTable.Rows.Add(disc, prof)

            Next

        End If



        ' Extra members recorded for this minute are appended after the teachers without
        ' deduplication. They are appended even when the teacher query was skipped.
        Dim dtOutrosElementos As DataTable = New EquipaPedagogicaActasOutrosElementoCollection() _
                    .Where(EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas, pkEquipaPedagogicaActa).Load().ToDataTable()

        For Each rowDados As DataRow In dtOutrosElementos.Rows
            dTable.Rows.Add(DataRows.Try(rowDados, EquipaPedagogicaActasOutrosElemento.Columns.Disciplina), DataRows.Try(rowDados, EquipaPedagogicaActasOutrosElemento.Columns.Professor))
        Next

        Return dTable

    End Function

    ''' <summary>
    ''' Numbers the agenda items of a parents' meeting 1..n in the order the collection loads them.
    ''' </summary>
    Public Function ImprimeMapa122(ByVal pkReuniaoEncEdc As Integer) As DataTable

        Dim dTable As New DataTable

        dTable.Columns.Add("NumeroPonto", GetType(System.String))
        dTable.Columns.Add("DescricaoPonto", GetType(System.String))

        dTable.AcceptChanges()

        Dim dict = New ReuniaoEncarregadoEducacaoOrdemTrabalhoCollection() _
            .Where(ReuniaoEncarregadoEducacaoOrdemTrabalho.Columns.Fk_ReuniaoEncarregadoEducacao, pkReuniaoEncEdc) _
            .Load()

        Dim cont_pontos As Integer = 0

        For Each row As ReuniaoEncarregadoEducacaoOrdemTrabalho In dict

            ' The counter is incremented before the row is added, so the first item gets number 1.
            cont_pontos += 1

            dTable.Rows.Add(cont_pontos, row.OrdemTrabalho)

        Next

        dTable.AcceptChanges()

        Return dTable

    End Function
    ''' <summary>
    ''' Flattens the difficulties of a support file into rows. It follows the key order of the
    ''' grouped result returned by ApoiosService, and the category key itself is not printed.
    ''' </summary>
    Public Function ImprimeMapa123(ByVal idFichaApoio As Integer) As DataTable
        Dim dict As New DataTable
        dict.Columns.Add("NomeDificuldade", GetType(System.String))
        dict.Columns.Add("DescricaoDificuldade", GetType(System.String))
        dict.Columns.Add("Obs", GetType(System.String))

        dict.AcceptChanges()

        Dim srvApoio As New ApoiosService
        Dim tuplos = srvApoio.GetDificuldadesAgrupadasPelaCategoria(idFichaApoio)

        For Each cat As Integer In tuplos.Keys
            For Each tuplo As Tuple(Of String, String, String) In tuplos(cat)
                dict.Rows.Add(tuplo.Item1, tuplo.Item2, tuplo.Item3)
            Next
        Next
        dict.AcceptChanges()

        Return dict
    End Function
    ''' <summary>
    ''' Lists the support-group records for one class in a school year, with the student's process
    ''' number looked up from the identification database.
    ''' </summary>
    Public Function ImprimeMapa125(ByVal idTurma As Integer, ByVal anoLectivoInteiro As Integer) As DataTable

        Dim dTable As New DataTable

        dTable.Columns.Add("Ano", GetType(System.String))
        dTable.Columns.Add("NumeroProcesso", GetType(System.String))
        dTable.Columns.Add("Turma", GetType(System.String))
        dTable.Columns.Add("Aluno", GetType(System.String))
        dTable.Columns.Add("Disciplina", GetType(System.String))
        dTable.Columns.Add("Grupo", GetType(System.String))
        dTable.Columns.Add("Inicio", GetType(System.String))
        dTable.Columns.Add("Termo", GetType(System.String))
        dTable.Columns.Add("TemposDados", GetType(System.String))
        dTable.Columns.Add("TemposFaltas", GetType(System.String))


        dTable.AcceptChanges()

        Dim srvApoio As New ApoiosService

        'os data rows vem em DTO e dai eu pego;

        Dim dtAg = srvApoio.CarregarListaDtoAlunosGuposReport(anoLectivoInteiro)

        ' Student ids are taken from every DTO of the year, not only this class, so process
        ' numbers are fetched in one query before the class filter runs.
        Dim idAlunos As List(Of Integer) = (From p In dtAg Select p.idAluno).Distinct.ToList

        ' Adding -1 keeps the IN list non-empty, so the query is still valid when the year has no
        ' records.
        If idAlunos.Count = 0 Then
            idAlunos.Add(-1)
        End If

        Dim dctIdentAlunos As IdentAlunoCollection


        dctIdentAlunos = DALIDENT.DB.Select().From(IdentAluno.Schema) _
                .Where(IdentAluno.Columns.Pk_IdentAluno).In(idAlunos).ExecuteAsCollection(Of IdentAlunoCollection)


        ' Maps each student id to its process number. Pk_IdentAluno values are keys of the loaded
        ' rows, so no duplicate keys arise.
        Dim dctNumProcAluno As Dictionary(Of Integer, Integer) = dctIdentAlunos.ToDictionary(Function(k) k.Pk_IdentAluno, Function(v) v.NumeroProcesso)

        For Each dtoI As dtoAlunosGrupos In dtAg


            ' Filtering by class happens in memory after all DTOs for the year have been loaded.
            If dtoI.id_Turma <> idTurma Then
                Continue For
            End If

            Dim nProc As String
            ' A student with no identification record gets an empty process number instead of
            ' failing.
            nProc = If(dctNumProcAluno.ContainsKey(dtoI.idAluno), dctNumProcAluno(dtoI.idAluno).ToString(), "")

            ' Missing start or end dates print as "--". Present dates are formatted day/month/year
            ' with zero padding.
            dTable.Rows.Add(dtoI.anoEscolar _
                            , nProc _
                            , dtoI.turma _
                            , dtoI.nomeAluno _
                            , dtoI.nomeDisciplina _
                            , dtoI.grupo _
                            , If(dtoI.inicio Is Nothing, "--", MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(dtoI.inicio.Value)) _
                            , If(dtoI.termo Is Nothing, "--", MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(dtoI.termo, "")) _
                            , dtoI.horasDadas _
                            , dtoI.horasFaltas _
                            )

        Next


        dTable.AcceptChanges()

        Return dTable

    End Function
    ''' <summary>
    ''' Same output as map 125, but it keeps the records whose support professor matches idProfessor
    ''' instead of filtering by class.
    ''' </summary>
    Public Function ImprimeMapa124(ByVal idProfessor As Integer, ByVal anoLectivoInteiro As Integer) As DataTable

        Dim dTable As New DataTable

        dTable.Columns.Add("Ano", GetType(System.String))
        dTable.Columns.Add("NumeroProcesso", GetType(System.String))
        dTable.Columns.Add("Turma", GetType(System.String))
        dTable.Columns.Add("Aluno", GetType(System.String))
        dTable.Columns.Add("Disciplina", GetType(System.String))
        dTable.Columns.Add("Grupo", GetType(System.String))
        dTable.Columns.Add("Inicio", GetType(System.String))
        dTable.Columns.Add("Termo", GetType(System.String))
        dTable.Columns.Add("TemposDados", GetType(System.String))
        dTable.Columns.Add("TemposFaltas", GetType(System.String))


        dTable.AcceptChanges()

        Dim srvApoio As New ApoiosService

        Dim dtAg = srvApoio.CarregarListaDtoAlunosGuposReport(anoLectivoInteiro)

        ' As in map 125, ids from the whole year are gathered so that process numbers come from a
        ' single query.
        Dim idAlunos As List(Of Integer) = (From p In dtAg Select p.idAluno).Distinct.ToList

        ' The -1 placeholder keeps the IN clause valid when the year has no support records.
        If idAlunos.Count = 0 Then
            idAlunos.Add(-1)
        End If

        Dim dctIdentAlunos As IdentAlunoCollection = DALIDENT.DB.Select().From(IdentAluno.Schema) _
                .Where(IdentAluno.Columns.Pk_IdentAluno).In(idAlunos).ExecuteAsCollection(Of IdentAlunoCollection)


        Dim dctNumProcAluno As Dictionary(Of Integer, Integer) = dctIdentAlunos.ToDictionary(Function(k) k.Pk_IdentAluno, Function(v) v.NumeroProcesso)

        For Each dtoI As dtoAlunosGrupos In dtAg


            ' Records for other support professors are skipped. A student can therefore appear
            ' several times, once per discipline or group taught by this professor.
            If dtoI.idProfessorApoio <> idProfessor Then
                Continue For
            End If

            ' The process number falls back to an empty string, and null dates print as "--",
            ' matching map 125.
            dTable.Rows.Add(dtoI.anoEscolar _
                            , If(dctNumProcAluno.ContainsKey(dtoI.idAluno), dctNumProcAluno(dtoI.idAluno).ToString(), "") _
                            , dtoI.turma _
                            , dtoI.nomeAluno _
                            , dtoI.nomeDisciplina _
                            , dtoI.grupo _
                            , If(dtoI.inicio Is Nothing, "--", MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(dtoI.inicio.Value)) _
                            , If(dtoI.termo Is Nothing, "--", MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(dtoI.termo, "")) _
                            , dtoI.horasDadas _
                            , dtoI.horasFaltas _
                            )

        Next


        dTable.AcceptChanges()

        Return dTable

    End Function

End Class

End Namespace
