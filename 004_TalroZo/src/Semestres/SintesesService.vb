' Builds, per evaluation period, a flat list of area rows and their parameter rows for a set of a
' student's enrolled disciplines, each row filled with any saved synthesis grade. The public
' method sends idAno 14, 15 or 16 to a secondary variant and handles every other idAno itself.
' Both variants run in the same order: map enrolment lines to grade lines and OfertaTurno ids to
' curriculum matrices, fetch each discipline's area list, bulk-load saved area grades, parameter
' definitions and saved parameter grades, then assemble the rows in memory. A discipline with no
' grade line gets one created through CriaLinhaMatriculaNotaSeNaoExiste, so reading the list can
' insert rows. The grade and parameter queries add -1 to their id lists so their IN filters never
' get an empty set.
Imports System.Web.HttpContext
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace Semestres
''' <summary>
''' Has no fields; each call creates the services it needs and builds its result from fresh queries.
''' </summary>
Public Class SintesesService

#Region "Methods"

    ''' <summary>
    ''' Returns a dictionary keyed by each value in periodos. Each list holds, for every discipline
    ''' with a matrix, an area row (sixth constructor argument True) followed by that area's
    ''' parameter rows (False), with areas in OrdemArea order. Rows with no saved grade keep key 0
    ''' and empty texts. Example: periods {1,2} and one discipline with one area of two parameters
    ''' give two lists of three rows each.
    ''' </summary>
    Public Function DaListaParametrosDominiosAvaliacaoSintesesPeriodo(disciplinas As List(Of DTODisciplinaAluno), periodos As List(Of Int32), anoLectivo As Int32, idAno As Int32, user As String, ip As String) As Dictionary(Of Integer, List(Of DTOSintesesParametrosDominiosAvaliacao))


        ' These three idAno values go to the secondary variant, which finds parameters by
        ' discipline, option group and type instead of by matrix.
        If idAno.IsIn({14, 15, 16}) Then
            Return DaListaParametrosDominiosAvaliacaoSintesesPeriodoSecundario(disciplinas, periodos, anoLectivo, idAno, user, ip)
        End If

        Dim disciplinasIds = From x In disciplinas
                             Select x.Pk_LinhaMatricula

        ' Maps Fk_LinhaMatricula to Pk_LinhaMatriculaNota only for disciplines that already have a
        ' grade line; the others are absent here and get a line created in the row loop below.
        Dim linhasMaticulaNota As Dictionary(Of Int32, Int32) = DB.Select(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota).From(Tables.LinhaMatriculaNota).
                                                                         Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula).In(disciplinasIds).
                                                                         ExecuteDataSet.Tables(0).ToDictionary(Of Int32, Int32)(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota)

        Dim ofertasTurnosIds = From x In disciplinas
                               Select x.Pk_OfertaTurno

        ' Maps each OfertaTurno id to its MatrizCurricular through OfertaCurricular; an
        ' OfertaTurno with no joined row gets no entry, and its discipline is skipped later.
        Dim matrizesCorricularesIDs As Dictionary(Of Int32, Int32) = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno, MatrizCurricular.Columns.Pk_MatrizCurricular).From(MatrizCurricular.Schema).
                                                                          InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                                                          InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                                                         Where(OfertaTurno.Columns.Pk_OfertaTurno).In(ofertasTurnosIds).
                                                                      ExecuteDataSet.Tables(0).ToDictionary(Of Int32, Int32)(OfertaTurno.Columns.Pk_OfertaTurno, MatrizCurricular.Columns.Pk_MatrizCurricular)


        Dim parametrosDominiosdict As New Dictionary(Of Int32, List(Of DTOAreasParametrosCurriculos))
        Dim curriculosService As New EnsinoBasico.CurriculosService

        ' Keys are OfertaTurno ids, so this dictionary has an entry for exactly the offerings in
        ' the matrix map, which is why the matrix lookup in the row loop cannot miss.
        For Each kvp As KeyValuePair(Of Integer, Integer) In matrizesCorricularesIDs
            parametrosDominiosdict(kvp.Key) = curriculosService.DaListaDominiosDisciplina(kvp.Value, anoLectivo, idAno)
        Next

        ' No offering had a matrix, so nothing is assembled, no grade line is created and no
        ' further query runs.
        If Not parametrosDominiosdict.Any Then Return New Dictionary(Of Int32, List(Of DTOSintesesParametrosDominiosAvaliacao))

        Dim parametroCurriculoDisciplinaIds As List(Of Integer) = (From p In parametrosDominiosdict.Values.SelectMany(Function(x) x)
                                                                   Select p.Pk_AreaParametroCurriculoDisciplina).Distinct.ToList()
        ' The -1 keeps the IN list non-empty when every area list came back empty; e.g. one
        ' offering with an empty list would otherwise give an empty id list for the two queries
        ' below.
        parametroCurriculoDisciplinaIds.Add(-1)

        ' Loads all saved area grades for these grade lines, periods and areas in one query; rows
        ' are then matched in memory. Grade lines created later in the loop are not in this
        ' filter, so their rows start ungraded.
        Dim professorSinteseDominiosCol As ProfessorSintesesDominiosAvaliacaoCollection = DB.Select.From(ProfessorSintesesDominiosAvaliacao.Schema).
                                                                                                                           Where(ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).In(linhasMaticulaNota.Values.Concat({-1})).
                                                                                                                           And(ProfessorSintesesDominiosAvaliacao.Columns.Periodo).In(periodos).
                                                                                                                           And(ProfessorSintesesDominiosAvaliacao.Columns.Fk_AreaParametroCurriculoDisciplina).In(parametroCurriculoDisciplinaIds).
                                                                                                                           ExecuteAsCollection(Of ProfessorSintesesDominiosAvaliacaoCollection)

        ' Only parameters of this school year, of the given year, available there (Disponivel not
        ' 0) and belonging to AppItem.MilaLia are listed, in ascending OrdemParametro.
        Dim parametrosCurricularListfull As List(Of ParametroCurriculoDisciplina) = DB.Select.From(ParametroCurriculoDisciplina.Schema).
                                                                                             InnerJoin(ParametroCurriculoDisciplinaAnoEscolar.Fk_ParametroColumn,
                                                                                                       ParametroCurriculoDisciplina.Pk_ParametroCurriculoDisciplinaColumn).
                                                                                             Where(ParametroCurriculoDisciplina.Columns.Fk_MatrizCurricular).In(matrizesCorricularesIDs.Values).
                                                                                             And(ParametroCurriculoDisciplina.Columns.Fk_AreaParametroCurriculoDisciplina).In(parametroCurriculoDisciplinaIds).
                                                                                             And(ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(anoLectivo).
                                                                                             And(ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_AnoEscolar).IsEqualTo(idAno).
                                                                                             And(ParametroCurriculoDisciplinaAnoEscolar.Columns.Disponivel).IsNotEqualTo(0).
                                                                                             And(ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(AppItem.MilaLia).
                                                                                                                                              OrderAsc(ParametroCurriculoDisciplina.Columns.OrdemParametro).
                                                                                             ExecuteAsCollection(Of ParametroCurriculoDisciplinaCollection).GetList

        ' Ids of the parameters just loaded; with -1 added, as for the area ids, they filter the
        ' saved parameter grades.
        Dim parametroCurriculoDisciplinaIdsList As List(Of Integer) = (From p In parametrosCurricularListfull
                                                                       Select p.Pk_ParametroCurriculoDisciplina).Distinct.ToList()
        parametroCurriculoDisciplinaIdsList.Add(-1)

        ' Descending NotaDescricao order matters: when more than one saved grade matches a
        ' parameter, grade line and period, FirstOrDefault below takes the one whose NotaDescricao
        ' sorts highest.
        Dim professorNotasCol As ProfessorSintesesAvaliacaoCollection = DB.Select.From(ProfessorSintesesAvaliacao.Schema).
                                                                                 Where(ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).In(linhasMaticulaNota.Values.Concat({-1})).
                                                                                 And(ProfessorSintesesAvaliacao.Columns.Periodo).In(periodos).
                                                                                 And(ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina).In(parametroCurriculoDisciplinaIdsList).
                                                                                 OrderDesc(ProfessorSintesesAvaliacao.Columns.NotaDescricao).
                                                                                 ExecuteAsCollection(Of ProfessorSintesesAvaliacaoCollection)


        ' Filled in period order; a period listed twice in periodos overwrites its earlier list.
        Dim paramsDominiosDictPorPeriodo As New Dictionary(Of Integer, List(Of DTOSintesesParametrosDominiosAvaliacao))

        For Each per As Integer In periodos

            Dim pk_periodo As Integer = per

            Dim paramsDominioDTO As New List(Of DTOSintesesParametrosDominiosAvaliacao)

            For Each disciplina As DTODisciplinaAluno In disciplinas
                'Nomenclatura diferente para garantir a legibilidade do código.
                Dim pk_ofertaTurno As Int32 = disciplina.Pk_OfertaTurno
                Dim pk_linhaMatricula As Int32 = disciplina.Pk_LinhaMatricula

                ' A discipline whose OfertaTurno had no matrix is left out of every period's list
                ' and gets no grade line.
                If Not parametrosDominiosdict.ContainsKey(pk_ofertaTurno) Then
                    Continue For
                End If

                Dim parametrosDominios As List(Of DTOAreasParametrosCurriculos) = parametrosDominiosdict(pk_ofertaTurno)

                ' Try gives 0 when the enrolment line has no grade line yet; 0 triggers creation,
                ' and the new key is stored in the map so later periods reuse it instead of
                ' creating again.
                Dim pkLinhaMatriculaNota As Int32 = linhasMaticulaNota.Try(pk_linhaMatricula, 0)
                If pkLinhaMatriculaNota = 0 Then
                    pkLinhaMatriculaNota = CriaLinhaMatriculaNotaSeNaoExiste(pk_linhaMatricula, user, ip)
                    linhasMaticulaNota(pk_linhaMatricula) = pkLinhaMatriculaNota
                End If

                ' Each area row is added right before its own parameter rows, so the list reads
                ' area, its parameters, next area.
                For Each par As DTOAreasParametrosCurriculos In parametrosDominios.OrderBy(Function(x) x.OrdemArea)

                    Dim pkAreaParamCurric As Integer = par.Pk_AreaParametroCurriculoDisciplina


                    Dim pkProfessorDominioAvaliacao As Integer = 0
                    Dim notaDescricao As String = ""
                    Dim nota As String = ""
                    Dim notaPositiva As Boolean = False

                    ' Matches by area, period and grade line; with no match the defaults above
                    ' stay, giving key 0 and empty texts.
                    Dim ProfessorSintesesDominiosAvaliacao As ProfessorSintesesDominiosAvaliacao = professorSinteseDominiosCol.FirstOrDefault(Function(f) f.Fk_AreaParametroCurriculoDisciplina = pkAreaParamCurric AndAlso f.Periodo = pk_periodo AndAlso f.Fk_LinhaMatriculaNota = pkLinhaMatriculaNota)
                    If ProfessorSintesesDominiosAvaliacao IsNot Nothing Then
                        notaDescricao = ProfessorSintesesDominiosAvaliacao.NotaDescricao
                        nota = ProfessorSintesesDominiosAvaliacao.Nota
                        notaPositiva = ProfessorSintesesDominiosAvaliacao.NotaPositiva
                        pkProfessorDominioAvaliacao = ProfessorSintesesDominiosAvaliacao.Pk_ProfessorSinteseDominioAvaliacao

                    End If

                    ' An empty DescricaoArea is shown as "Sem Domínio"; the raw DescricaoArea is
                    ' still passed as the seventh argument.
                    Dim pDescricaoArea As String = If(par.DescricaoArea = "", "Sem Domínio", par.DescricaoArea)

                    ' notaDescricao fills both the fifth and tenth arguments here; the parameter
                    ' rows below also pass this area's notaDescricao in the tenth position, so
                    ' every row carries its area's grade text.
                    Dim dominio As New DTOSintesesParametrosDominiosAvaliacao(pkProfessorDominioAvaliacao,
                                                                              pkLinhaMatriculaNota,
                                                                              par.Pk_AreaParametroCurriculoDisciplina,
                                                                              pDescricaoArea,
                                                                              notaDescricao,
                                                                              True,
                                                                              par.DescricaoArea,
                                                                              nota,
                                                                              notaPositiva,
                                                                              notaDescricao,
                                                                              par.OrdemArea) With {.IdDisciplina = disciplina.Pk_Disciplina, .IdGrupo = disciplina.Fk_GrupoOpcaoDisciplinar}
                    paramsDominioDTO.Add(dominio)

                    ' The key is present: parametrosDominiosdict was filled only from
                    ' matrizesCorricularesIDs, and disciplines without an entry were skipped
                    ' above.
                    Dim pkMatriz As Int32 = matrizesCorricularesIDs(pk_ofertaTurno)

                    ' Parameters are matched by area and matrix; FindAll keeps the OrdemParametro
                    ' order the query returned.
                    For Each paramDisc As ParametroCurriculoDisciplina In parametrosCurricularListfull.FindAll(Function(t) t.Fk_AreaParametroCurriculoDisciplina = pkAreaParamCurric AndAlso t.Fk_MatrizCurricular = pkMatriz)

                        Dim _pKeyParametroProfessorAvaliação As Integer = 0
                        Dim _sNotaDescricao As String = ""
                        Dim _sNota As String = ""
                        Dim _bNotaPositiva As Boolean = False

                        ' Same matching as for areas, by parameter instead; an unmatched parameter
                        ' stays at key 0 with empty texts.
                        Dim professorAvaliacao As ProfessorSintesesAvaliacao = professorNotasCol.FirstOrDefault(Function(k) k.Fk_ParametroCurriculoDisciplina = paramDisc.Pk_ParametroCurriculoDisciplina AndAlso k.Fk_LinhaMatriculaNota = pkLinhaMatriculaNota And k.Periodo = pk_periodo)
                        If professorAvaliacao IsNot Nothing Then
                            _pKeyParametroProfessorAvaliação = professorAvaliacao.Pk_ProfessorSinteseAvaliacao
                            _sNotaDescricao = professorAvaliacao.NotaDescricao
                            _sNota = professorAvaliacao.Nota
                            _bNotaPositiva = professorAvaliacao.NotaPositiva
                        End If


                        ' The label is prefixed with "  » " to sit under its area, carries the
                        ' area's display text, and uses OrdemParametro as its order value.
                        Dim dtoNota As New DTOSintesesParametrosDominiosAvaliacao(_pKeyParametroProfessorAvaliação, pkLinhaMatriculaNota, paramDisc.Pk_ParametroCurriculoDisciplina, "  » " & paramDisc.Parametro, _sNotaDescricao, False, pDescricaoArea, _sNota, _bNotaPositiva, notaDescricao, paramDisc.OrdemParametro) With {.IdDisciplina = disciplina.Pk_Disciplina, .IdGrupo = disciplina.Fk_GrupoOpcaoDisciplinar}
                        paramsDominioDTO.Add(dtoNota)

                    Next

                Next

            Next

            ' Each period's list is built from the same collections loaded once above, so adding
            ' periods adds no queries.
            paramsDominiosDictPorPeriodo(pk_periodo) = paramsDominioDTO

        Next


        Return paramsDominiosDictPorPeriodo

    End Function


    ''' <summary>
    ''' Gives the same result shape as the public method for idAno 14, 15 and 16. Area lists come
    ''' per discipline from EnsinoSecundario.ProfessorService, and parameters come from
    ''' ParametroSecundario, matched on discipline, option group and the type read for the matrix.
    ''' </summary>
    Private Function DaListaParametrosDominiosAvaliacaoSintesesPeriodoSecundario(disciplinas As List(Of DTODisciplinaAluno), periodos As List(Of Int32), anoLectivo As Int32, idAno As Int32, user As String, ip As String) As Dictionary(Of Integer, List(Of DTOSintesesParametrosDominiosAvaliacao))

        Dim disciplinasIds As IEnumerable(Of Int32) = From x In disciplinas
                             Select x.Pk_LinhaMatricula

        Dim linhasMaticulaNota As Dictionary(Of Int32, Int32) = DB.Select(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota).From(Tables.LinhaMatriculaNota).
                                                                         Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula).In(disciplinasIds).
                                                                         ExecuteDataSet.Tables(0).ToDictionary(Of Int32, Int32)(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota)

        Dim ofertasTurnosIds As IEnumerable(Of Int32) = From x In disciplinas
                               Select x.Pk_OfertaTurno

        Dim matrizesCorricularesIDs As Dictionary(Of Int32, Int32) = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno, MatrizCurricular.Columns.Pk_MatrizCurricular).From(MatrizCurricular.Schema).
                                                                          InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                                                          InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                                                         Where(OfertaTurno.Columns.Pk_OfertaTurno).In(ofertasTurnosIds).
                                                                      ExecuteDataSet.Tables(0).ToDictionary(Of Int32, Int32)(OfertaTurno.Columns.Pk_OfertaTurno, MatrizCurricular.Columns.Pk_MatrizCurricular)

        Dim parametrosDominiosdict As New Dictionary(Of Int32, List(Of DTOAreasParametrosCurriculos))
        ' One SQL condition per discipline with a matrix; they are joined with OR below so all
        ' disciplines' parameters load in one query.
        Dim filtroIds As New List(Of String)
        Dim professorService As New EnsinoSecundario.ProfessorService

        For Each disciplina As DTODisciplinaAluno In disciplinas
            ' As in the basic path, an offering the join above did not return has no matrix row.
            ' It is skipped, and no grade record is created for it.
            If Not matrizesCorricularesIDs.ContainsKey(disciplina.Pk_OfertaTurno) Then
                Continue For
            End If
            Dim pKMatriz As Integer = matrizesCorricularesIDs(disciplina.Pk_OfertaTurno)
            ' Loads the CorrespondenciaTipoDisciplinasSecundario row for this matrix to get
            ' Fk_TipoDisciplina, which both the area list and the parameter filter use.
            Dim correspondencia As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, pKMatriz)
            ' Keyed by OfertaTurno, like the basic path, so the row loop below finds the list with
            ' the same key.
            parametrosDominiosdict(disciplina.Pk_OfertaTurno) = professorService.DaListaDominiosDisciplina(anoLectivo, disciplina.Pk_Disciplina, disciplina.Fk_GrupoOpcaoDisciplinar, correspondencia.Fk_TipoDisciplina, idAno)
            ' Integer values from the DTO are concatenated into the text; e.g. discipline 12,
            ' group 3, type 2 give "(... = 12 AND ... = 3 AND ... = 2)" with the column names from
            ' ParametroSecundario.Columns.
            filtroIds.Add("(" & ParametroSecundario.Columns.Fk_Disciplina & " = " & disciplina.Pk_Disciplina & " AND " & ParametroSecundario.Columns.Fk_GrupoOpcaoDisciplinar & " = " & disciplina.Fk_GrupoOpcaoDisciplinar & " AND " & ParametroSecundario.Columns.Fk_TipoDisciplina & " = " & correspondencia.Fk_TipoDisciplina & ")")
        Next

        ' Each dictionary entry added above also added a filter, so past this check filtroIds is
        ' not empty and the OR clause below has at least one term.
        If Not parametrosDominiosdict.Any Then Return New Dictionary(Of Int32, List(Of DTOSintesesParametrosDominiosAvaliacao))

        Dim parametroCurriculoDisciplinaIds As List(Of Integer) = (From p In parametrosDominiosdict.Values.SelectMany(Function(x) x)
                                                                   Select p.Pk_AreaParametroCurriculoDisciplina).Distinct.ToList()
        ' The -1 keeps both the area IN list of the next query and the CSV list in the raw SQL
        ' below non-empty.
        parametroCurriculoDisciplinaIds.Add(-1)

        Dim professorSinteseDominiosCol As ProfessorSintesesDominiosAvaliacaoCollection = DB.Select.From(ProfessorSintesesDominiosAvaliacao.Schema).
                                                                                                                           Where(ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota).In(linhasMaticulaNota.Values.Concat({-1})).
                                                                                                                           And(ProfessorSintesesDominiosAvaliacao.Columns.Periodo).In(periodos).
                                                                                                                           And(ProfessorSintesesDominiosAvaliacao.Columns.Fk_AreaParametroCurriculoDisciplina).In(parametroCurriculoDisciplinaIds).
                                                                                                                           ExecuteAsCollection(Of ProfessorSintesesDominiosAvaliacaoCollection)

        ' The query builder gives only the base SELECT with its join; the WHERE clause is appended
        ' as text because the OR of per-discipline conditions is built by hand.
        Dim sql As String = DB.Select.From(ParametroSecundario.Schema).
                                                InnerJoin(ParametroSecundarioAnoEscolar.Fk_ParametroColumn,
                                                          ParametroSecundario.Pk_ParametroSecundarioColumn).
                                                BuildSqlStatement()
        sql &= " Where "
        sql &= "(" & String.Join(" OR ", filtroIds) & ")"
        ' Besides matching a discipline condition, a row must have an area id in the CSV list, the
        ' given anoLectivo and idAno, and Disponivel not 0; rows come back by Ordem ascending.
        ' anoLectivo and idAno are bound as named parameters.
        sql &= " And " & ParametroSecundario.Columns.Fk_AreaParametro & " IN (" & parametroCurriculoDisciplinaIds.ToCsv & ")  And " & ParametroSecundario.Columns.AnoLectivo & " = @anoLectivo And " & ParametroSecundarioAnoEscolar.Columns.Fk_AnoEscolar & " = @idAno And " & ParametroSecundarioAnoEscolar.Columns.Disponivel & " <> 0  ORDER BY " & ParametroSecundario.Columns.Ordem & " ASC "
        ' Runs the text against BdItem.MilaLia with the two parameters and maps each row to
        ' ParametroSecundario.
        Dim parametrosCurricularListfull As List(Of ParametroSecundario) = Q(BdItem.MilaLia, sql, Parameter(Of Int32)("anoLectivo", anoLectivo), Parameter(Of Int32)("idAno", idAno)).ToTypedList(Of ParametroSecundario)()

        Dim parametroCurriculoDisciplinaIdsList As List(Of Integer) = (From p In parametrosCurricularListfull
                                                                       Select p.Pk_ParametroSecundario).Distinct.ToList()
        ' Secondary parameter ids filter saved grades through the same
        ' Fk_ParametroCurriculoDisciplina column that the basic path uses.
        parametroCurriculoDisciplinaIdsList.Add(-1)

        ' As in the basic path, descending NotaDescricao decides which saved grade FirstOrDefault
        ' picks when several match.
        Dim professorNotasCol As ProfessorSintesesAvaliacaoCollection = DB.Select.From(ProfessorSintesesAvaliacao.Schema).
                                                                                 Where(ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota).In(linhasMaticulaNota.Values.Concat({-1})).
                                                                                 And(ProfessorSintesesAvaliacao.Columns.Periodo).In(periodos).
                                                                                 And(ProfessorSintesesAvaliacao.Columns.Fk_ParametroCurriculoDisciplina).In(parametroCurriculoDisciplinaIdsList).
                                                                                 OrderDesc(ProfessorSintesesAvaliacao.Columns.NotaDescricao).
                                                                                 ExecuteAsCollection(Of ProfessorSintesesAvaliacaoCollection)

        Dim paramsDominiosDictPorPeriodo As New Dictionary(Of Integer, List(Of DTOSintesesParametrosDominiosAvaliacao))

        For Each periodo As Integer In periodos

            Dim pkPeriodo As Integer = periodo

            Dim paramsDominioDTO As New List(Of DTOSintesesParametrosDominiosAvaliacao)

            For Each disciplina As DTODisciplinaAluno In disciplinas
                'Nomenclatura diferente para garantir a legibilidade do código.
                Dim pkOfertaTurno As Int32 = disciplina.Pk_OfertaTurno
                Dim pkLinhaMatricula As Int32 = disciplina.Pk_LinhaMatricula

                ' Offerings skipped in the loop above have no entry and are skipped here too.
                If Not parametrosDominiosdict.ContainsKey(pkOfertaTurno) Then
                    Continue For
                End If
                Dim parametrosDominios As List(Of DTOAreasParametrosCurriculos) = parametrosDominiosdict(pkOfertaTurno)
                Dim pkDisciplina As Integer = disciplina.Pk_Disciplina
                Dim pkGrupo As Integer = disciplina.Fk_GrupoOpcaoDisciplinar

                ' A missing grade line is created once and cached in the map, so later periods
                ' find it here.
                Dim pkLinhaMatriculaNota As Int32 = linhasMaticulaNota.Try(pkLinhaMatricula, 0)
                If pkLinhaMatriculaNota = 0 Then
                    pkLinhaMatriculaNota = CriaLinhaMatriculaNotaSeNaoExiste(pkLinhaMatricula, user, ip)
                    linhasMaticulaNota(pkLinhaMatricula) = pkLinhaMatriculaNota
                End If

                For Each par As DTOAreasParametrosCurriculos In parametrosDominios.OrderBy(Function(x) x.OrdemArea)

                    Dim pkAreaParamCurric As Integer = par.Pk_AreaParametroCurriculoDisciplina


                    Dim pkProfessorDominioAvaliacao As Integer = 0
                    Dim notaDescricao As String = ""
                    Dim nota As String = ""
                    Dim notaPositiva As Boolean = False

                    Dim ProfessorSintesesDominiosAvaliacao As ProfessorSintesesDominiosAvaliacao = professorSinteseDominiosCol.FirstOrDefault(Function(f) f.Fk_AreaParametroCurriculoDisciplina = pkAreaParamCurric AndAlso f.Periodo = pkPeriodo AndAlso f.Fk_LinhaMatriculaNota = pkLinhaMatriculaNota)
                    If ProfessorSintesesDominiosAvaliacao IsNot Nothing Then
                        notaDescricao = ProfessorSintesesDominiosAvaliacao.NotaDescricao
                        nota = ProfessorSintesesDominiosAvaliacao.Nota
                        notaPositiva = ProfessorSintesesDominiosAvaliacao.NotaPositiva
                        pkProfessorDominioAvaliacao = ProfessorSintesesDominiosAvaliacao.Pk_ProfessorSinteseDominioAvaliacao

                    End If

                    Dim pDescricaoArea As String = If(par.DescricaoArea = "", "Sem Domínio", par.DescricaoArea)

                    Dim dominio As New DTOSintesesParametrosDominiosAvaliacao(pkProfessorDominioAvaliacao,
                                                                              pkLinhaMatriculaNota,
                                                                              par.Pk_AreaParametroCurriculoDisciplina,
                                                                              pDescricaoArea,
                                                                              notaDescricao,
                                                                              True,
                                                                              par.DescricaoArea,
                                                                              nota,
                                                                              notaPositiva,
                                                                              notaDescricao,
                                                                              par.OrdemArea) With {.IdDisciplina = disciplina.Pk_Disciplina, .IdGrupo = disciplina.Fk_GrupoOpcaoDisciplinar}
                    paramsDominioDTO.Add(dominio)

                    Dim pkMatriz As Int32 = matrizesCorricularesIDs(pkOfertaTurno)
                    ' The correspondence row is read again here, once per area, to get the same
                    ' Fk_TipoDisciplina used in the SQL filter; the matrix key exists because only
                    ' disciplines found in matrizesCorricularesIDs got a list.
                    Dim correspondencia As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, pkMatriz)

                    ' A parameter belongs under this area when area, discipline, option group and
                    ' type all match, mirroring the per-discipline SQL condition; FindAll keeps
                    ' the Ordem order from the query.
                    For Each paramDisc As ParametroSecundario In parametrosCurricularListfull.FindAll(Function(t) t.Fk_AreaParametro = pkAreaParamCurric AndAlso t.Fk_Disciplina = pkDisciplina And t.Fk_GrupoOpcaoDisciplinar = pkGrupo And t.Fk_TipoDisciplina = correspondencia.Fk_TipoDisciplina)

                        Dim _pKeyParametroProfessorAvaliação As Integer = 0
                        Dim _sNotaDescricao As String = ""
                        Dim _sNota As String = ""
                        Dim _bNotaPositiva As Boolean = False

                        ' Secondary parameter keys are compared with
                        ' Fk_ParametroCurriculoDisciplina, the column the saved grades were loaded
                        ' by above.
                        Dim professorAvaliacao As ProfessorSintesesAvaliacao = professorNotasCol.FirstOrDefault(Function(k) k.Fk_ParametroCurriculoDisciplina = paramDisc.Pk_ParametroSecundario AndAlso k.Fk_LinhaMatriculaNota = pkLinhaMatriculaNota And k.Periodo = pkPeriodo)
                        If professorAvaliacao IsNot Nothing Then
                            _pKeyParametroProfessorAvaliação = professorAvaliacao.Pk_ProfessorSinteseAvaliacao
                            _sNotaDescricao = professorAvaliacao.NotaDescricao
                            _sNota = professorAvaliacao.Nota
                            _bNotaPositiva = professorAvaliacao.NotaPositiva
                        End If

                        ' Built like the basic parameter row, with Ordem as the order value and
                        ' the area's notaDescricao in the tenth position.
                        Dim dtoNota As New DTOSintesesParametrosDominiosAvaliacao(_pKeyParametroProfessorAvaliação, pkLinhaMatriculaNota, paramDisc.Pk_ParametroSecundario, "  » " & paramDisc.Parametro, _sNotaDescricao, False, pDescricaoArea, _sNota, _bNotaPositiva, notaDescricao, paramDisc.Ordem) With {.IdDisciplina = disciplina.Pk_Disciplina, .IdGrupo = disciplina.Fk_GrupoOpcaoDisciplinar}
                        paramsDominioDTO.Add(dtoNota)

                    Next

                Next

            Next

            ' Each period gets its own list, built from collections loaded once before the loop.
            paramsDominiosDictPorPeriodo(pkPeriodo) = paramsDominioDTO

        Next


        Return paramsDominiosDictPorPeriodo

    End Function

    ''' <summary>
    ''' Returns the Pk_LinhaMatriculaNota for an enrolment line, first reading the database again so
    ''' an existing row is reused; it inserts a row only when none is found.
    ''' </summary>
    Private Function CriaLinhaMatriculaNotaSeNaoExiste(pkLinhaMatricula As Int32, user As String, ip As String) As Integer

        Dim linhaMatriculaNota As New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, pkLinhaMatricula)

        ' A key above 0 means a row matched the enrolment line, so it is returned without saving.
        If linhaMatriculaNota.Pk_LinhaMatriculaNota > 0 Then Return linhaMatriculaNota.Pk_LinhaMatriculaNota

        ' The foreign key is set on the object before saving, so the new row belongs to this
        ' enrolment line.
        linhaMatriculaNota.Fk_LinhaMatricula = pkLinhaMatricula
        ' The user string for Save is built from user and ip by UtilService.BuildBySubSonic, with
        ' 50 passed as given.
        Dim u As String = TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
        linhaMatriculaNota.Save(u)

        ' Returns the key as the object holds it after Save; both callers store it in their
        ' grade-line map so the line is not created twice.
        Return linhaMatriculaNota.Pk_LinhaMatriculaNota

    End Function

#End Region

End Class
End Namespace
