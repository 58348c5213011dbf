' Builds reports on lesson-summary addenda: how many students each addendum was sent to and how
' many consulted it, plus a per-student delivery grid for export to Excel. Both GetData overloads
' read from the basic-education database and, when the professional subsystem exists, also from
' the professional database. Both then prefix each class name with its school-year abbreviation
' and merge the rows of each addendum into one, joining the teacher names. GetDadosExcel queries
' only one of the two databases, chosen by the app argument, and passes the rows to GenerateExcel,
' which lays them out as rows of cells.
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DAL
Imports ServiceStack.Text
Imports SubSonic

Public Class AdendaGestaoService

    ''' <summary>
    ''' Returns one entry per addendum whose summary date falls between inicio and fim, gathered
    ''' from both databases, with no class or teacher filter.
    ''' </summary>
    Public Shared Function GetData(inicio As DateTime, fim As DateTime) As List(Of Inffo)
        Dim result As List(Of Inffo)
        ' The doubled braces survive interpolation as a literal {0}, which FormatWith later fills
        ' with the application number. The addendum, consultation and teacher tables live in the
        ' identity database, so they are qualified with its name. Only rows with Extra = 0 are
        ' counted, and grouping by teacher yields one row per addendum per teacher present.
        Dim query As String = $"
                Select ad.Id IdAdenda, s.dataSumario, t.FK_Ano, t.Designacao Turma, d.Sigla Disciplina, p.pk_professor, p.nome,dt.pk_professor fk_professorDT, dt.nome NomeDT,
                Count(adc.Idaluno) TotAlunos, sum(case when adc.dataConsulta is null then 0 else 1 end) Consultas, PK_Turma, Aplicacao, ComResolucao 
                from P_professorsumario s 
                join P_ProfessorPresenteSumario pps on s.PK_ProfessorSumario = pps.FK_ProfessorSumario
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdenda ad on s.PK_ProfessorSumario=ad.IdSumario and ad.Aplicacao={{0}}
                join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdendaConsulta adc on ad.Id=adc.IdSumarioAdenda And adc.Extra = 0
                join {SQL.GetBdName(BdItem.BdIdent)}.dbo.D_Professor p on pps.FK_Professor = p.PK_Professor
                Join C_Disciplina d on s.FK_Disciplina = d.PK_Disciplina
                Join m_turma t on s.FK_Turma= t.PK_Turma
                left join {SQL.GetBdName(BdItem.BdIdent)}.dbo.D_Professor dt on t.FK_ProfessorDirectorTurma = dt.PK_Professor
                where s.dataSumario between @inicio and @fim
                group by ad.Id, s.dataSumario,t.FK_Ano, t.Designacao, d.Sigla, p.pk_professor, p.nome, dt.pk_professor, dt.nome, PK_Turma, Aplicacao, ComResolucao"

        ' Both dates are reduced to midnight, and BETWEEN includes both ends.
        result = SQL.Q(BdItem.BdEB, query.FormatWith(CInt(AppItem.MilaLia)), SQL.Parameter("inicio", inicio.Date), SQL.Parameter("fim", fim.Date)).ToTypedList(Of Inffo)

        If SubSistema.TemProfissional(False) Then
            ' Same report for the professional database, except that teachers come from the shift
            ' assignments of the summary's offering rather than from presence records.
            query = $"
                Select ad.Id IdAdenda, s.dataSumario, t.FK_Ano, t.Designacao Turma, d.Sigla Disciplina, p.pk_professor, p.nome,dt.pk_professor fk_professorDT, dt.nome NomeDT,
                Count(adc.Idaluno) TotAlunos, sum(case when adc.dataConsulta is null then 0 else 1 end) Consultas, PK_Turma, Aplicacao, ComResolucao 
                from P_professorsumario s 
                join M_OfertaTurno on s.FK_OfertaTurno = PK_OfertaTurno
                join M_ProfessorTurno pt on PK_OfertaTurno = pt.FK_OfertaTurno
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdenda ad on s.PK_ProfessorSumario=ad.IdSumario and ad.Aplicacao={{0}}
                join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdendaConsulta adc on ad.Id=adc.IdSumarioAdenda And adc.Extra = 0
                join {SQL.GetBdName(BdItem.BdIdent)}.dbo.D_Professor p on pt.FK_Professor = p.PK_Professor
                Join C_Disciplina d on s.FK_Disciplina = d.PK_Disciplina
                Join m_turma t on s.FK_Turma= t.PK_Turma
                left join {SQL.GetBdName(BdItem.BdIdent)}.dbo.D_Professor dt on t.FK_ProfessorDirectorTurma = dt.PK_Professor
                where s.dataSumario between @inicio and @fim
                group by ad.Id, s.dataSumario,t.FK_Ano, t.Designacao, d.Sigla, p.pk_professor, p.nome, dt.pk_professor, dt.nome, PK_Turma, Aplicacao, ComResolucao"

            ' Ids from both queries come from the same S_SumarioAdenda table in the identity
            ' database, so the later grouping by IdAdenda can merge them.
            result.AddRange(SQL.Q(BdItem.BdProf, query.FormatWith(CInt(AppItem.ProInovar)), SQL.Parameter("inicio", inicio.Date), SQL.Parameter("fim", fim.Date)).ToTypedList(Of Inffo))
        End If

        ' A year missing from the dictionary yields an empty prefix, so a class such as "A"
        ' becomes " A" with a leading space.
        Dim nomeAnosDict = (New InovarDal.DALIDENT.NomeAnoEscolarCollection).Load.ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(x) x.NomeAbreviadoParaTurma)
        result.ForEach(Sub(x) x.Turma = nomeAnosDict.Try(x.FK_Ano, "") & " " & x.Turma)

        ' Collapses the per-teacher rows into one entry per addendum; the fields other than nome
        ' and lIdProfessores come from the group's first row.
        Dim resultGroup = result.GroupBy(Function(x) x.IdAdenda)
        Dim finalResult As New List(Of Inffo)

        For Each grp In resultGroup
            Dim r = grp.FirstOrDefault
            ' For rows with names "Ana" and "Rui", nome becomes "Ana, Rui" and lIdProfessores
            ' holds both teacher ids in the same order.
            r.nome = String.Join(", ", grp.Select(Function(x) x.nome))
            r.lIdProfessores = grp.Select(Function(x) x.pk_professor).ToList
            finalResult.Add(r)
        Next

        Return finalResult
    End Function

    ''' <summary>
    ''' Filtered variant: the class filter applies only to the database that matches app, while the
    ''' teacher filter applies to both.
    ''' </summary>
    Public Shared Function GetData(inicio As DateTime, fim As DateTime, idTurma As Integer, app As AppItem, idProfessor As Integer) As List(Of Inffo)
        Dim result As New List(Of Inffo)
        Dim query As String

        ' The WHERE clause is left open so that the optional filters and the GROUP BY can be
        ' appended.
        query = $"
                Select ad.Id IdAdenda, s.dataSumario, t.FK_Ano, t.Designacao Turma, d.pk_disciplina, d.Sigla Disciplina, p.pk_professor, p.nome,dt.pk_professor fk_professorDT, dt.nome NomeDT,
                Count(adc.Idaluno) TotAlunos, sum(case when adc.dataConsulta is null then 0 else 1 end) Consultas, PK_Turma, Aplicacao, ComResolucao 
                from P_professorsumario s
                join P_ProfessorPresenteSumario ps on s.PK_ProfessorSumario = ps.FK_ProfessorSumario
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdenda ad on s.PK_ProfessorSumario=ad.IdSumario and ad.Aplicacao= {{0}}
                join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdendaConsulta adc on ad.Id=adc.IdSumarioAdenda And adc.Extra = 0
                join {SQL.GetBdName(BdItem.BdIdent)}.dbo.D_Professor p on ps.FK_Professor = p.PK_Professor
                Join C_Disciplina d on s.FK_Disciplina = d.PK_Disciplina
                Join m_turma t on s.FK_Turma= t.PK_Turma
                left join {SQL.GetBdName(BdItem.BdIdent)}.dbo.D_Professor dt on t.FK_ProfessorDirectorTurma = dt.PK_Professor
                where s.dataSumario between @inicio AND @fim "

        Dim condicoes As New List(Of String)

        ' The filters are joined with OR. With class 12 and teacher 5, a row matches if it belongs
        ' to class 12 or to teacher 5. Because And does not short-circuit, both comparisons are
        ' always evaluated.
        If idTurma > 0 And app = AppItem.MilaLia Then condicoes.Add("PK_Turma = @idTurma ")
        If idProfessor > 0 Then condicoes.Add("p.pk_professor = @idProfessor ")

        Dim condicao As String = If(condicoes.Any, " and (" & String.Join(" or ", condicoes) & ") ", "")
        Dim ending As String = "group by ad.Id, s.dataSumario,t.FK_Ano, t.Designacao, d.pk_disciplina,d.Sigla, p.pk_professor, p.nome, dt.pk_professor, dt.nome, PK_Turma, Aplicacao, ComResolucao"

        ' With no filter at all, the basic-education query is not run and contributes nothing.
        If condicoes.Any Then
            result.AddRange(
                SQL.Q(BdItem.BdEB, query.FormatWith(CInt(AppItem.MilaLia)) & condicao & ending,
                  SQL.Parameter("inicio", inicio.Date), SQL.Parameter("fim", fim.Date),
                      SQL.Parameter("idTurma", idTurma), SQL.Parameter("idProfessor", idProfessor)).ToTypedList(Of Inffo))
        End If

        If SubSistema.TemProfissional(False) Then
            ' Adds the curricular module and the teacher-shift id, so each row can be checked
            ' against that shift's list of modules that were not taught.
            query = $"
                Select ad.Id IdAdenda, s.dataSumario, t.FK_Ano, t.Designacao Turma, d.pk_disciplina, d.Sigla Disciplina, p.pk_professor, p.nome,dt.pk_professor fk_professorDT, dt.nome NomeDT,
                Count(adc.Idaluno) TotAlunos, sum(case when adc.dataConsulta is null then 0 else 1 end) Consultas, PK_Turma, Aplicacao, ComResolucao, fk_modulocurricular, pt.pk_ProfessorTurno 
                from P_professorsumario s
                join M_DistribuicaoModulo on s.fk_distribuicaomodulo = pk_distribuicaomodulo
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdenda ad on s.PK_ProfessorSumario=ad.IdSumario and ad.Aplicacao= {{0}}
                join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdendaConsulta adc on ad.Id=adc.IdSumarioAdenda And adc.Extra = 0
                join M_OfertaTurno on s.FK_OfertaTurno = PK_OfertaTurno
                join M_ProfessorTurno pt on PK_OfertaTurno = pt.FK_OfertaTurno
                join {SQL.GetBdName(BdItem.BdIdent)}.dbo.D_Professor p on pt.FK_Professor = p.PK_Professor
                Join C_Disciplina d on s.FK_Disciplina = d.PK_Disciplina
                Join m_turma t on s.FK_Turma= t.PK_Turma
                left join {SQL.GetBdName(BdItem.BdIdent)}.dbo.D_Professor dt on t.FK_ProfessorDirectorTurma = dt.PK_Professor
                where s.dataSumario between @inicio AND @fim "

            ' The list is rebuilt so that the class filter now depends on app being ProInovar.
            condicoes.Clear()

            If idTurma > 0 And app = AppItem.ProInovar Then condicoes.Add("PK_Turma = @idTurma ")
            If idProfessor > 0 Then condicoes.Add("p.pk_professor = @idProfessor ")

            condicao = If(condicoes.Any, " and (" & String.Join(" or ", condicoes) & ") ", "")
            ending = "group by ad.Id, s.dataSumario,t.FK_Ano, t.Designacao, d.pk_disciplina,d.Sigla, p.pk_professor, p.nome, dt.pk_professor, dt.nome, PK_Turma, Aplicacao, ComResolucao, fk_modulocurricular, pt.pk_ProfessorTurno"

            ' Unlike the first query, this one is run even when there are no filters. Its rows are
            ' kept only when at least one filter applies.
            Dim tmp As List(Of Inffo) = SQL.Q(BdItem.BdProf, query.FormatWith(CInt(AppItem.ProInovar)) & condicao & ending,
                                  SQL.Parameter("inicio", inicio.Date), SQL.Parameter("fim", fim.Date),
                                  SQL.Parameter("idTurma", idTurma), SQL.Parameter("idProfessor", idProfessor)).ToTypedList(Of Inffo)

            ' Loads in one query every teacher shift referenced by the rows.
            Dim l As List(Of ProfessorTurno) = New ProfessorTurnoCollection().Where(ProfessorTurno.Columns.Pk_ProfessorTurno, Comparison.In, tmp.Select(Function(x) x.pk_ProfessorTurno).Distinct.ToList).Load.ToList
            Dim mod_nl_p As New Dictionary(Of Integer, List(Of ModuloNaoLecionadoService.ModuloNaoLecionado))
            ' Each shift stores its not-taught modules as JSON. The dictionary maps the shift id
            ' to the parsed list.
            l.ForEach(Sub(x) mod_nl_p(x.Pk_ProfessorTurno) = x.ModulosNaoLecionados.FromJson(Of List(Of ModuloNaoLecionadoService.ModuloNaoLecionado))())
            Dim sumariosNaoLeccionados As New List(Of String)

            For Each s In tmp 'Remove sumários de Módulos não lecionados
                ' The indexer throws if a row's shift id was not loaded. A JSON value that parses
                ' to no list is skipped below.
                Dim t__ As List(Of ModuloNaoLecionadoService.ModuloNaoLecionado) = mod_nl_p(s.pk_ProfessorTurno)
                If t__ Is Nothing Then Continue For
                Dim mnl As ModuloNaoLecionadoService.ModuloNaoLecionado = t__.FirstOrDefault(Function(x) x.IdModulo = s.fk_modulocurricular)

                If mnl IsNot Nothing AndAlso mnl.NaoLecionado Then
                    ' The key pairs the addendum with the shift, so addendum 15 on shift 7 gives
                    ' "15#7". Only that shift's rows for the addendum are removed, not the whole
                    ' addendum.
                    sumariosNaoLeccionados.Add(s.IdAdenda & "#" & s.pk_ProfessorTurno)
                End If
            Next

            tmp.RemoveAll(Function(x) sumariosNaoLeccionados.Contains(x.IdAdenda & "#" & x.pk_ProfessorTurno))

            If condicoes.Any Then result.AddRange(tmp)
        End If

        Dim nomeAnosDict = (New InovarDal.DALIDENT.NomeAnoEscolarCollection).Load.ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(x) x.NomeAbreviadoParaTurma)
        result.ForEach(Sub(x) x.Turma = nomeAnosDict.Try(x.FK_Ano, "") & " " & x.Turma)

        ' Same merge as in the unfiltered overload: one entry per addendum, with teacher names
        ' joined and their ids collected.
        Dim resultGroup = result.GroupBy(Function(x) x.IdAdenda)
        Dim finalResult As New List(Of Inffo)

        For Each grp In resultGroup
            Dim r = grp.FirstOrDefault
            r.nome = String.Join(", ", grp.Select(Function(x) x.nome))
            r.lIdProfessores = grp.Select(Function(x) x.pk_professor).ToList
            finalResult.Add(r)
        Next

        Return finalResult
    End Function

    ''' <summary>
    ''' Returns the cell rows for the delivery grid of one class and subject over a date range. It
    ''' returns Nothing when app matches neither branch, when the professional subsystem is absent
    ''' for ProInovar, or when no rows are found.
    ''' </summary>
    Public Shared Function GetDadosExcel(inicio As DateTime, fim As DateTime, idTurma As Integer, app As AppItem, idProfessor As Integer, idDisciplina As Integer) As List(Of ManageExcel.PretyXLS2007.Cell())
        Dim result As New List(Of InfoExcel)
        Dim query As String
        Dim titulo As String

        If app = AppItem.MilaLia Then
            ' Lists one row per student consultation of each addendum, with the student's process
            ' number, name and delivery date.
            query = $"
                Select ad.Id IdAdenda, ad.tipo, s.dataSumario, numeroprocesso, nome, dataentrega
                from P_professorsumario s
                join P_ProfessorPresenteSumario ps on s.PK_ProfessorSumario = ps.FK_ProfessorSumario
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdenda ad on s.PK_ProfessorSumario=ad.IdSumario and ad.Aplicacao= {{0}}
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdendaConsulta adc on ad.Id = adc.IdSumarioAdenda
                Join M_Matricula on adc.IdMatricula = Pk_Matricula
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.I_IdentAluno i on Fk_Aluno = i.Pk_IdentAluno
                where s.dataSumario between @inicio and @fim "

            Dim condicoes As New List(Of String)
            ' Unlike GetData, these conditions are joined with AND and all three always apply:
            ' only addenda with resolution, for this class and this subject.
            condicoes.Add("ComResolucao = 1")
            condicoes.Add("s.FK_Turma = @idTurma ")
            condicoes.Add("s.FK_Disciplina = @idDisciplina ")
            Dim condicao As String = " and (" & String.Join(" and ", condicoes) & ") "
            ' A GROUP BY with no aggregates acts as DISTINCT. It collapses duplicates, such as the
            ' same consultation repeated once per teacher present on the summary.
            Dim ending As String = "group by ad.Id, ad.tipo, s.dataSumario, numeroprocesso, nome, dataentrega "
            result = SQL.Q(BdItem.BdEB, query.FormatWith(CInt(AppItem.MilaLia)) & condicao & ending,
                  SQL.Parameter("inicio", inicio.Date), SQL.Parameter("fim", fim.Date),
                      SQL.Parameter("idTurma", idTurma), SQL.Parameter("idDisciplina", idDisciplina)).ToTypedList(Of InfoExcel)

            Dim turma = (New EnsinoBasico.TurmaService).DaNomeTurmaComAno(idTurma, True)
            Dim disciplina As String = (New InovarDal.DALENSINOBASICO.Disciplina(idDisciplina)).NomeExtenso
            ' The title reads as class, subject and the two dates formatted as zero-padded
            ' day/month/year.
            titulo = $"{turma} - {disciplina} ({inicio.To_ddmmyyyy_ZeroPadded} - {fim.To_ddmmyyyy_ZeroPadded})"

            Return GenerateExcel(result, titulo)
        ElseIf SubSistema.TemProfissional(False) AndAlso app = AppItem.ProInovar Then
            query = $"
                Select ad.Id IdAdenda, ad.tipo, s.dataSumario, numeroprocesso, nome, dataentrega 
                from P_professorsumario s
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdenda ad on s.PK_ProfessorSumario=ad.IdSumario and ad.Aplicacao= {{0}}
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.S_SumarioAdendaConsulta adc on ad.Id = adc.IdSumarioAdenda
                Join M_Matricula on adc.IdMatricula = Pk_Matricula
                Join {SQL.GetBdName(BdItem.BdIdent)}.dbo.I_IdentAluno i on Fk_Aluno = i.Pk_IdentAluno
                where s.dataSumario between @inicio and @fim "

            Dim condicoes As New List(Of String)
            condicoes.Add("ComResolucao = 1")
            condicoes.Add("s.FK_Turma = @idTurma ")
            condicoes.Add("s.FK_Disciplina = @idDisciplina ")
            Dim condicao As String = " and (" & String.Join(" and ", condicoes) & ") "
            Dim ending As String = "group by ad.Id, ad.tipo, s.dataSumario, numeroprocesso, nome, dataentrega"
            result = SQL.Q(BdItem.BdProf, query.FormatWith(CInt(AppItem.ProInovar)) & condicao & ending,
                  SQL.Parameter("inicio", inicio.Date), SQL.Parameter("fim", fim.Date),
                      SQL.Parameter("idTurma", idTurma), SQL.Parameter("idDisciplina", idDisciplina)).ToTypedList(Of InfoExcel)


            Dim turmaService = New BriteRix.DAL.TurmaService
            Dim turma = turmaService.DaNomeDaTurma(idTurma, False)
            Dim disciplina As String = (New BriteRix.DAL.Disciplina(idDisciplina)).NomeExtenso
            titulo = $"{turma} - {disciplina} ({inicio.To_ddmmyyyy_ZeroPadded} - {fim.To_ddmmyyyy_ZeroPadded})"

            Return GenerateExcel(result, titulo)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Turns the flat rows into a grid. The first row holds the title, then comes a header row,
    ''' then one row per student with an X for each delivered addendum and a row total, and finally
    ''' a row of per-addendum totals.
    ''' </summary>
    Private Shared Function GenerateExcel(lista As List(Of InfoExcel), titulo As String) As List(Of ManageExcel.PretyXLS2007.Cell())
        ' An empty list gives Nothing rather than a sheet with only headers.
        If Not lista.Any Then Return Nothing


        ' Students are identified by the (process number, name) pair and sorted by name. Addenda
        ' are distinct (id, date, type) triples sorted by summary date, which fixes the column
        ' order.
        Dim listaNumerosProcessoNomeAluno = (From l In lista Select l.NumeroProcesso, l.Nome Distinct).OrderBy(Function(x) x.Nome).ToList
        Dim adendas = (From l In lista Select l.IdAdenda, l.DataSumario, l.Tipo Distinct).OrderBy(Function(x) x.DataSumario).ToList

        Dim table As New List(Of ManageExcel.PretyXLS2007.Cell)
        Dim listTitles As New List(Of ManageExcel.PretyXLS2007.Cell)
        Dim result As New List(Of ManageExcel.PretyXLS2007.Cell())

        Dim fontSizeExcel As Int16 = 64
        Dim alignmentConsulta As NPOI.SS.UserModel.HorizontalAlignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        Dim alignmentNomeAluno As NPOI.SS.UserModel.HorizontalAlignment = NPOI.SS.UserModel.HorizontalAlignment.Left

        ' The title cell gets adendas.Count + 2 as its second argument, where ordinary cells get
        ' 1.
        table.Add(New ManageExcel.PretyXLS2007.Cell(titulo, adendas.Count + 2, fontSizeExcel, alignmentConsulta))
        result.Add(table.ToArray)

        listTitles.Add(New ManageExcel.PretyXLS2007.Cell("Proc.", 1, fontSizeExcel, alignmentConsulta))
        listTitles.Add(New ManageExcel.PretyXLS2007.Cell("Aluno", 1, fontSizeExcel, alignmentNomeAluno))

        adendas.ForEach(Sub(x)
                            ' The column heading is the summary date converted with CStr, so it
                            ' follows the current culture, then "TC" for type 1 and "PT" for any
                            ' other type.
                            listTitles.Add(New ManageExcel.PretyXLS2007.Cell(CStr(x.DataSumario) & " - " & If(x.Tipo = 1, "TC", "PT"), 1, fontSizeExcel, alignmentNomeAluno))
                        End Sub)

        listTitles.Add(New ManageExcel.PretyXLS2007.Cell("Total", 1, fontSizeExcel, alignmentNomeAluno))

        result.Add(listTitles.ToArray)

        ' Maps each addendum id to the number of students who delivered it, feeding the footer
        ' row.
        Dim d As New Dictionary(Of Integer, Integer)

        For Each l In listaNumerosProcessoNomeAluno
            ' A student's rows are matched by process number only.
            Dim res As List(Of InfoExcel) = lista.FindAll(Function(x) x.NumeroProcesso = l.NumeroProcesso)
            Dim row As New List(Of ManageExcel.PretyXLS2007.Cell)
            row.Add(New ManageExcel.PretyXLS2007.Cell(CStr(l.NumeroProcesso), 1, fontSizeExcel, alignmentNomeAluno))
            row.Add(New ManageExcel.PretyXLS2007.Cell(l.Nome, 1, fontSizeExcel, alignmentNomeAluno))
            Dim tcount As Integer = 0

            For Each d_ In adendas
                ' Keys are added in adendas order during the first student's pass, and none are
                ' removed. The footer loop therefore reads totals in header column order, and
                ' since the list is non-empty there is always at least one student to fill it.
                If Not d.ContainsKey(d_.IdAdenda) Then d.Item(d_.IdAdenda) = 0

                Dim marcaEntregue As String = ""
                ' If there are several delivery rows for this addendum, the first one with a
                ' delivery date is taken.
                Dim resi As InfoExcel = res.FirstOrDefault(Function(x) x.IdAdenda = d_.IdAdenda AndAlso x.DataEntrega.Year > 1900)

                ' A year of 1900 or earlier counts as not delivered, so a Date left at its default
                ' (year 1) shows a blank cell.
                If resi IsNot Nothing AndAlso resi.DataEntrega.Year > 1900 Then
                    tcount += 1
                    marcaEntregue = "X"
                    d(d_.IdAdenda) += 1
                End If

                row.Add(New ManageExcel.PretyXLS2007.Cell(marcaEntregue, 1, fontSizeExcel, alignmentConsulta))
            Next

            ' For example, delivering the first and third of three addenda gives the cells X,
            ' blank, X and a total of 2.
            row.Add(New ManageExcel.PretyXLS2007.Cell(tcount.ToString, 1, fontSizeExcel, NPOI.SS.UserModel.HorizontalAlignment.Right))

            result.Add(row.ToArray)
        Next

        Dim last As New List(Of ManageExcel.PretyXLS2007.Cell)
        ' The label gets 2 as its second argument, against the Proc. and Aluno columns, so the
        ' counts that follow line up under the addendum columns.
        last.Add(New ManageExcel.PretyXLS2007.Cell("Total", 2, fontSizeExcel, alignmentNomeAluno))

        For Each v In d
            last.Add(New ManageExcel.PretyXLS2007.Cell(CStr(v.Value), 1, fontSizeExcel, NPOI.SS.UserModel.HorizontalAlignment.Right))
        Next

        result.Add(last.ToArray)

        Return result
    End Function


    ''' <summary>
    ''' Row shape for the GetData queries. The property names match the column aliases, and after
    ''' merging, nome and lIdProfessores cover every teacher of the addendum.
    ''' </summary>
    Public Class Inffo
        Public Property IdAdenda As Integer
        Public Property dataSumario As Date
        Public Property FK_Ano As Integer
        Public Property Turma As String
        Public Property Disciplina As String
        Public Property Numero As Integer
        Public Property pk_professor As Integer
        Public Property nome As String
        Public Property fk_professorDT As Integer
        Public Property NomeDT As String
        Public Property TotAlunos As Integer
        Public Property Consultas As Integer
        Public Property PK_Turma As Integer
        Public Property Aplicacao As Integer
        Public Property pk_disciplina As Integer
        Public Property ComResolucao As Boolean
        Public Property lIdProfessores As List(Of Integer)
        Public Property fk_modulocurricular As Integer
        Public Property pk_ProfessorTurno As Integer

        ''' <summary>
        ''' The share of students who consulted, rounded to two decimals: 3 consultations out of 8
        ''' students gives 37.5. VB's / is floating-point division, so a zero TotAlunos produces NaN
        ''' or infinity instead of throwing.
        ''' </summary>
        Public Function Percentagem() As Double
            Return Math.Round(Consultas * 100 / TotAlunos, 2)
        End Function

    End Class

    ''' <summary>
    ''' Row shape for the GetDadosExcel queries, one per student consultation of an addendum.
    ''' </summary>
    Public Class InfoExcel
        Public Property IdAdenda As Integer
        Public Property Tipo As Integer
        Public Property DataSumario As Date
        Public Property NumeroProcesso As Integer
        Public Property Nome As String
        Public Property DataEntrega As Date
    End Class


End Class
