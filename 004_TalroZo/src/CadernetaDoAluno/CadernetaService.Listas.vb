' Builds the lists used by the student record book from the school database: monthly planning
' entries for a descriptor year, the courses of a school and teaching level, the classes of a
' teaching level, and domain/content/descriptor rows together with their weekly planning. Each
' method runs one main query, through the SubSonic query builder or, for courses, an inline SQL
' string, and maps the rows to DTOs. The class list loads its year names, school groupings and
' course data in bulk before mapping the classes. The two weekly methods run the same join and
' fetch the weekly planning separately for each row, so their cost grows with the number of rows.
' The methods share no state, and each creates its own helper services.
Imports TalroZo.DALDTOs
Imports TalroZo.FillDtoService
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Web.Json
Imports i9.Services.URL
Imports MilaLia.Core.Web.Authentication
Imports MilaLia.Core.Web.Authentication.Roles
Imports RestSharp
Imports InovarDal
Imports System.Web.Script.Serialization
Imports i9.Services.Courses
Imports MilaLia.Core.Extensions.Data

Namespace CadernetaDoAluno
    Partial Public Class CadernetaService

        ''' <summary>
        ''' Returns one entry per monthly planning row that matches the months and the descriptor
        ''' year, plus a placeholder (id 0, inactive) for each requested month without a row. For
        ''' example, lMeses {9,10,11} with rows only for 9 and 11 gives the rows for 9 and 11 first,
        ''' then (0,10,False). Database rows come first, and placeholders follow in lMeses order.
        ''' </summary>
        Function DaListaMesesDescritores(lMeses As List(Of Integer), idDescritorAno As Integer) As List(Of DALDTOs.DtoMesesDescritores)
            Dim query = New List(Of DtoMesesDescritores)
            Dim planificacoesMensais = DALENSINOBASICO.DB.Select() _
               .From(DALENSINOBASICO.PlanificacaoMensal.Schema) _
               .Where(DALENSINOBASICO.PlanificacaoMensal.Columns.Mes).In(lMeses) _
               .And(DALENSINOBASICO.PlanificacaoMensal.Columns.Fk_AnoDescritivo).IsEqualTo(idDescritorAno) _
               .ExecuteAsCollection(Of DALENSINOBASICO.PlanificacaoMensalCollection)()

            For Each pm In planificacoesMensais
                query.Add(New DtoMesesDescritores(pm.Pk_PlanificacaoMesal, pm.Mes, pm.MesActivo))
            Next

            ' Se não existir o mes no descritivo ano -> adicionar o mês à lista com o id = 0
            For Each mes In lMeses
                ' The count runs against the list as it grows, so it also sees placeholders
                ' already added. A month repeated in lMeses therefore gets at most one
                ' placeholder, while duplicate database rows for a month are all kept.
                Dim count = query.Where(Function(x) x.Mes = mes).Count()

                If count = 0 Then
                    query.Add(New DtoMesesDescritores(0, mes, False))
                End If
            Next

            Return query
        End Function

        ''' <summary>
        ''' Lists the courses of one school and teaching level, optionally only unofficial ones and
        ''' optionally only those running in the given school year, each joined with the teaching
        ''' level's id, abbreviation and name.
        ''' </summary>
        Function DaListaNivelEnsinoECursosCaderneta(ByVal idEscola As Integer, idNivelEnsino As Integer, ByVal soNaoOficial As Boolean, ByVal escolaAcores As Boolean, ByVal soActivos As Boolean, anolectivo As Integer) As List(Of DALDTOs.DTOCursos)
            Dim l As New List(Of DALDTOs.DTOCursos)

            ' Only the base SELECT comes from the builder; the WHERE clause is appended as text so
            ' that the unofficial filter can be added conditionally.
            Dim cQuery As String = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Curso.Schema).BuildSqlStatement()
            Dim wsqlNaoOficial As String = ""
            If soNaoOficial Then
                ' Only a schema column name and the literal 0 are concatenated here; the school
                ' and level ids reach the SQL as parameters.
                wsqlNaoOficial = " AND " & DALENSINOBASICO.Curso.Columns.CursoOficial & " = 0"
            End If
            Dim wQuery = " WHERE " & DALENSINOBASICO.Curso.Columns.Fk_Escola & " = @idEscola " _
               & " AND " & DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino & " = @idNivelEnsino " _
               & wsqlNaoOficial

            ' The parameters are passed by position, so idEscola and idNivelEnsino must stay in
            ' the same order as @idEscola and @idNivelEnsino appear in wQuery.
            Dim cc = New SubSonic.InlineQuery("SubSonicProviderEnsinoBasico").ExecuteAsCollection(Of DALENSINOBASICO.CursoCollection)(cQuery & wQuery, idEscola, idNivelEnsino)

            Dim utilServ As New GLOBAL_.UtilService
            ' The teaching level is loaded once, and its fields are copied into every course DTO.
            Dim nivel As New DALMISI.NivelEnsino(idNivelEnsino)

            For Each c As DALENSINOBASICO.Curso In cc
                ' A course is active when it started on or before the year and has no end
                ' (AnoLectivoFim 0) or ends on or after it. With start 2019 and year 2022, an end
                ' of 0 or 2023 counts as active, and an end of 2021 does not.
                Dim cursoActivo As Boolean = c.AnoLectivoInicio <= anolectivo AndAlso (c.AnoLectivoFim = 0 OrElse c.AnoLectivoFim >= anolectivo)

                ' With soActivos False, inactive courses are still returned, marked by the Not
                ' cursoActivo argument of the DTO.
                If soActivos AndAlso Not cursoActivo Then
                    ' não adicionar cursos inativos
                Else
                    ' TryGetValue supplies defaults ("" for the professional outcome, 0 for the
                    ' training area, False for the curriculum and UC flags) when a column has no
                    ' usable value.
                    l.Add(New DALDTOs.DTOCursos(c.Pk_Curso, c.Nome, c.Abreviatura, c.DecretoLei,
                               nivel.Pk_NivelEnsino,
                               nivel.Abreviatura,
                               nivel.Designacao,
                               c.CursoOficial,
                               utilServ.TryGetValue(Of String)(c.SaidaProfissional, ""),
                               utilServ.TryGetValue(Of Integer)(c.Fk_CEFAreaFormacao, 0), Not cursoActivo, utilServ.TryGetValue(Of Boolean)(c.CurriculoAcores, False),
                               c.AnoLectivoInicio, c.AnoLectivoFim, c.Fk_ProfessorDirectorCurso, c.Codigo_Interno, c.DiretorDeCursoPodeEditarCurso, utilServ.TryGetValue(Of Boolean)(c.CursoComUC, False)))

                End If
            Next

            Return l

        End Function

        ''' <summary>
        ''' Retorna uma lista Todas as turmas de um nível de ensino.
        ''' </summary>
        ''' <param name="pkEscola">Id da escola.</param>
        ''' <param name="anoLectivo">Ano letivo pretendido.</param>
        ''' <param name="idNivel">Id do nível de ensino.</param>
        ''' <returns>Retorna uma lista de turmas.</returns>
        Function DaListaTurmasByNivel(pkEscola As Integer, anoLectivo As Integer, idNivel As Integer) As List(Of DTOTurmas)
            ' The result is ordered by school grouping, then school year, then class designation,
            ' as the query sets it.
            Dim l As New List(Of DTOTurmas)
            ' The school-year names of the level supply the Fk_Ano values that restrict the
            ' classes to that level.
            Dim qAnosEscolaresNivel = DALIDENT.DB.Select() _
                .From(DALIDENT.NomeAnoEscolar.Schema) _
                .Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivel) _
                .ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)()

            ' Distinct is lazy, so it is only evaluated when the class query uses idsAnos.
            Dim idsAnos = qAnosEscolaresNivel.Select(Function(x) x.Pk_NomeAnoEscolar).Distinct()

            ' AGRUPAMENTOS
            Dim idsAgrupamentos = DataTables.Distinct(Of Integer)(DALIDENT.DB.Select(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento) _
                .From(DALIDENT.EscolasAgrupamento.Schema) _
                .Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                .ExecuteDataSet().Tables(0), DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento)
            ' Classes are matched against the school's grouping keys, not against pkEscola itself.
            ' When the school has no grouping, the single value 0 keeps the IN list non-empty, and
            ' only classes with Fk_Escola 0 can match.
            If idsAgrupamentos.Count = 0 Then
                idsAgrupamentos.Add(0)
            End If

            Dim queryTurmas = DALENSINOBASICO.DB.Select() _
                .From(DALENSINOBASICO.Turma.Schema) _
                .Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(idsAgrupamentos) _
                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).In(idsAnos) _
                .OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Escola) _
                .OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Ano) _
                .OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao) _
                .ExecuteAsCollection(Of DALENSINOBASICO.TurmaCollection)()

            Dim utilServ As New GLOBAL_.UtilService
            Dim cService = New CurriculosServiceNovoLayout

            ' The year names, groupings and course data are each loaded once for all classes and
            ' then looked up by key inside the loop, avoiding one query per class.
            Dim nomeAnoEscolarHash = EnsinoBasico.UtilService.HashNomeAnoEscolar(queryTurmas.Select(Function(x) x.Fk_Ano).ToList())
            Dim escolaAgrupamentosHash = EnsinoBasico.UtilService.HashEscolaAgrupamento(queryTurmas.Select(Function(x) x.Fk_Escola).ToList())
            Dim dadosCursosHash = cService.DaDadosCursosPelasTurmas(queryTurmas.Select(Function(x) x.Pk_Turma).ToList())

            For Each t As DALENSINOBASICO.Turma In queryTurmas
                Dim eAgrupamento As DALIDENT.EscolasAgrupamento = escolaAgrupamentosHash.Item(t.Fk_Escola)
                Dim nomeAnoEscolar As DALIDENT.NomeAnoEscolar = nomeAnoEscolarHash.Item(t.Fk_Ano)
                ' The course data of a class is a list of strings: item 0 holds the course id,
                ' converted with CInt (which throws on non-numeric text), and item 1 holds the
                ' text passed to the DTO after it.
                Dim cursoTurma As List(Of String) = dadosCursosHash.Item(t.Pk_Turma)

                l.Add(New DTOTurmas(
                                t.Pk_Turma,
                                t.Fk_Ano,
                                t.Fk_Escola,
                                t.Designacao,
                                nomeAnoEscolar.Designacao,
                                nomeAnoEscolar.NomeAbreviadoParaTurma,
                                eAgrupamento.NomeEscola,
                                t.MigrouTurmaParaNovoAno,
                                CInt(cursoTurma.Item(0)),
                                cursoTurma.Item(1),
                                t.Fk_ProfessorDirectorTurma,
                                t.DTDiaSemanaAtende,
                                t.Fk_Gestor,
                                t.HoraInicioDTAtende,
                                t.HoraTermoDTAtende,
                                t.AnoLectivo
                                ))
            Next

            Return l

        End Function

        ''' <summary>
        ''' Loads the monthly planning row by its id and returns its month number as text, for
        ''' example 10 becomes "10".
        ''' </summary>
        Function GetMesInteiroByPlanificacaoMensalId(ByVal idPlanificacaoMensal As Integer) As String
            Dim _mes = New DALENSINOBASICO.PlanificacaoMensal(idPlanificacaoMensal)
            Return _mes.Mes.ToString()
        End Function

        ''' <summary>
        ''' Método que devolve lista de dominios filtrado por nivel, disciplinas e mes
        ''' Este metodo devolve objectos do tipo DtoPlanificacaoSemanal só com os atributos preenchidos do dominio
        ''' </summary>
        Function FetchListOfDtoDominiosSemana(idNivel As Integer, idDisciplinas As List(Of Integer), mes As List(Of Integer), listaDias As List(Of DateTime), periodo As Integer, idTurma As Integer, anoLetivo As Integer) As List(Of DALDTOs.DtoPlanificacaoSemanal)
            ' Returns one DTO per domain, content, descriptor, descriptor year and active month
            ' combination for the given disciplines, level and months, restricted to domains of
            ' the given school year. The inner joins drop any domain that lacks contents,
            ' descriptors, descriptor years or monthly planning.
            Dim uS As New GLOBAL_.UtilService
            Dim l As New List(Of DALDTOs.DtoPlanificacaoSemanal)

            ' The three description columns come from different tables, so they are aliased
            ' (nomeConteudo, nomeDescritor, nomeDominio) to be read by name from the row. Only
            ' descriptor years with Estado 1 and months with MesActivo 1 are kept.
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo", DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor", DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio", DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, DALENSINOBASICO.PlanificacaoMensal.Columns.Mes, DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor) _
            .From(DALENSINOBASICO.Dominio.Schema) _
            .InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn) _
            .InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn) _
            .InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn) _
            .InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn) _
            .Where(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).In(idDisciplinas) _
            .And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
            .And(DALENSINOBASICO.AnosDescritore.Columns.Estado).IsEqualTo(1) _
             .And(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1) _
            .And(DALENSINOBASICO.PlanificacaoMensal.Columns.Mes).In(mes) _
.And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
            .ExecuteDataSet().Tables(0)

            For Each row As DataRow In dt.Rows

                ' Missing ids fall back to 0. The weekly planning for the row's monthly planning
                ' id, the listed days and the class is fetched here, once per row, which is where
                ' most of the method's time goes as the row count grows.
                l.Add(New DtoPlanificacaoSemanal(DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), _
                                              DataRows.Try(row, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), _
                                              DataRows.Try(row, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), _
                                              DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, 0), _
                                              DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), _
                                              DataRows.Try(row, "nomeDominio"), _
                                              DataRows.Try(row, "nomeDescritor"), _
                                              DataRows.Try(row, "nomeConteudo"), _
                                              DataRows.Try(row, DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), _
                                              GetListOfPlanifcacaoSemanalByIDPlanificacaoMensal(DataRows.Try(row, DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), listaDias, idTurma),
                                                          DataRows.Try(row, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, 0)))
            Next
            Return l

        End Function

        ''' <summary>
        ''' Método que devolve lista de conteudos filtrado por nivel, disciplinas e mes
        ''' Este metodo devolve objectos do tipo DtoPlanificacaoSemanal só com os atributos preenchidos do conteudo
        ''' </summary>
        Function FetchListOfDtoConteudosSemana(idNivel As Integer, idDisciplinas As List(Of Integer), mes As List(Of Integer), listaDias As List(Of DateTime), periodo As Integer, idDominio As Integer, idTurma As Integer) As List(Of DALDTOs.DtoPlanificacaoSemanal)
            ' Uses the same join and filters as FetchListOfDtoDominiosSemana, except that there is
            ' no school-year filter on the domain. The result can optionally be narrowed to one
            ' domain in memory.
            Dim uS As New GLOBAL_.UtilService
            Dim l As New List(Of DALDTOs.DtoPlanificacaoSemanal)

            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, DALENSINOBASICO.Conteudo.DescricaoColumn.QualifiedName & " AS nomeConteudo", DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS nomeDescritor", DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName & " AS nomeDominio", DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, DALENSINOBASICO.PlanificacaoMensal.Columns.Mes, DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor) _
           .From(DALENSINOBASICO.Dominio.Schema) _
           .InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn) _
           .InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn) _
           .InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn) _
           .InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn) _
           .Where(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).In(idDisciplinas) _
           .And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel) _
           .And(DALENSINOBASICO.AnosDescritore.Columns.Estado).IsEqualTo(1) _
            .And(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1) _
           .And(DALENSINOBASICO.PlanificacaoMensal.Columns.Mes).In(mes) _
           .ExecuteDataSet().Tables(0)

            ' idDominio 0 keeps every row, and any other value keeps only that domain's rows. For
            ' example, idDominio 5 skips the rows of domains 3 and 7 before their weekly planning
            ' is fetched.
            For Each row As DataRow In dt.Rows
                If idDominio = 0 Then
                    l.Add(New DtoPlanificacaoSemanal(DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), _
                                                     DataRows.Try(row, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), _
                                                     DataRows.Try(row, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), _
                                                     DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, 0), _
                                                     DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), _
                                                     DataRows.Try(row, "nomeDominio"), _
                                                     DataRows.Try(row, "nomeDescritor"), _
                                                     DataRows.Try(row, "nomeConteudo"), _
                                                     DataRows.Try(row, DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), _
                                                     GetListOfPlanifcacaoSemanalByIDPlanificacaoMensal(DataRows.Try(row, DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), listaDias, idTurma),
                                                          DataRows.Try(row, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, 0)))
                Else

                    ' The comparison uses the same default of 0 as the DTO, so a row whose domain
                    ' id cannot be read is only kept when idDominio is 0.
                    If DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0) = idDominio Then
                        l.Add(New DtoPlanificacaoSemanal(DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), _
                                                                            DataRows.Try(row, DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), _
                                                                            DataRows.Try(row, DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), _
                                                                            DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino, 0), _
                                                                            DataRows.Try(row, DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), _
                                                                            DataRows.Try(row, "nomeDominio"), _
                                                                            DataRows.Try(row, "nomeDescritor"), _
                                                                            DataRows.Try(row, "nomeConteudo"), _
                                                                            DataRows.Try(row, DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), _
                                                                            GetListOfPlanifcacaoSemanalByIDPlanificacaoMensal(DataRows.Try(row, DALENSINOBASICO.PlanificacaoMensal.Columns.Pk_PlanificacaoMesal, 0), listaDias, idTurma),
                                                                           DataRows.Try(row, DALENSINOBASICO.AnosDescritore.Columns.Pk_AnosDescritor, 0)))
                    End If
                End If
            Next
            ' The list is empty when the query returns no rows or when no row belongs to the
            ' requested domain.
            Return l

        End Function


    End Class


End Namespace
