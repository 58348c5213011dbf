' Gathers a student's assessment instruments and each one's result, turning teacher-defined tests
' plus stored evaluations into display objects. A public entry point starts from an enrollment, a
' class or a whole school year and resolves student and class. It then loads the class's tests for
' one application origin and drops those outside the student's enrollment window. It fetches all
' evaluations for the remaining tests in one service call and merges each with its discipline,
' module and domain data. Two parallel paths exist, a Sybenia-specific one producing
' InstrumentoDeAvaliacaoSybenia and a general one producing InstrumentoDeAvaliacao, with
' secondary-level enrollments diverted to their own query.
Imports System.Collections.Generic
Imports System.Data
Imports ServiceStack.Text
Imports ServiceStack
Imports MilaLia.Core
Imports MilaLia.Avaliacoes.V3
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Enums
Imports MilaLia.Core.Shared
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.ModelosDeInstrumentosDeAvaliacao
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_.Profissional
Imports TalroZo.GLOBAL_.DALDTOsProfissional


Namespace Consulta
    ''' <summary>
    ''' Holds no state between calls; every public method builds its services and lookup
    ''' dictionaries afresh.
    ''' </summary>
    Public Class TestesLoader

#Region "Busca os dados"
        ''' <summary>
        ''' Covers every class sharing the given class's school year and Fk_Ano, concatenating each
        ''' class's per-student results without removing duplicates.
        ''' </summary>
        Public Function DaListaTesteSybeniaDoAno(idTurma As Integer) As List(Of InstrumentoDeAvaliacaoSybenia)
            Dim turma As New BriteRix.DAL.Turma(idTurma)
            ' The given class is loaded first only to read its AnoLectivo and Fk_Ano, which then
            ' filter all classes, the given one included.
            Dim turmas As BriteRix.DAL.TurmaCollection = BriteRix.DAL.DB.Select().From(BriteRix.DAL.Turma.Schema).Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(turma.AnoLectivo).And(BriteRix.DAL.Turma.Columns.Fk_Ano).IsEqualTo(turma.Fk_Ano).ExecuteAsCollection(Of BriteRix.DAL.TurmaCollection)()

            Dim listaTestesdoAno As New List(Of InstrumentoDeAvaliacaoSybenia)

            For Each t As BriteRix.DAL.Turma In turmas
                listaTestesdoAno.AddRange(DaListaTesteSybeniaDaTurma(t.Pk_Turma))
            Next

            Return listaTestesdoAno
        End Function

        ''' <summary>
        ''' Runs the single-enrollment lookup once per student listed in the class, so the result
        ''' holds one entry per student and evaluated test.
        ''' </summary>
        Public Function DaListaTesteSybeniaDaTurma(idTurma As Integer) As List(Of InstrumentoDeAvaliacaoSybenia)
            Dim serAlunos As New BriteRix.DAL.TurmaWebService
            Dim listaTestesdaTurma As New List(Of InstrumentoDeAvaliacaoSybenia)


            For Each al As BriteRix.DALDTOs.DTOAlunoTurma_InovarAlunos In serAlunos.GetListaAlunosTurma_InovarAlunos(idTurma)
                listaTestesdaTurma.AddRange(DaListaTestesSybenia(al._IDMatricula))
            Next

            Return listaTestesdaTurma
        End Function

        ''' <summary>
        ''' Thin public wrapper so callers holding an enrollment key reach the private Sybenia
        ''' lookup.
        ''' </summary>
        Public Function LoadFromSessionForSybenia(pkMatricula As Integer) As List(Of InstrumentoDeAvaliacaoSybenia)
            Return DaListaTestesSybenia(pkMatricula)
        End Function

        ''' <summary>
        ''' Resolves student and class from the enrollment and loads the class's Sybenia tests. It
        ''' drops tests dated after the student's discipline enrollment date, then hands them to
        ''' GetTestesSybenia.
        ''' </summary>
        Private Function DaListaTestesSybenia(pkMatricula As Integer) As List(Of InstrumentoDeAvaliacaoSybenia)
            Dim idAluno = New BriteRix.DAL.MatriculaService().GetIDAlunoPelaMatricula(pkMatricula)
            Dim idTurma = New BriteRix.DAL.TurmaService().DaIDTurmaPelaMatricula(pkMatricula)

            ' Keyed by discipline only, unlike DaListaTestes, which also keys by option group; the
            ' value is the converted DataMatricula used by the date filter below.
            Dim datasMatriculas = ProfissionalSituacaoDaMatricula.LoadFrom(idTurma, idAluno) _
                .ToDictionaryKeepLast(Function(k) k.idDisciplina, Function(v) GLOBAL_.UtilService.CDateMinha(v.DataMatricula))

            ' An enrollment with no resolvable class yields an empty list before any test or level
            ' query runs.
            If idTurma = 0 Then
                Return New List(Of InstrumentoDeAvaliacaoSybenia)
            End If

            Dim avaliacoesService = New MilaLia.Avaliacoes.V3.API("", AppItem.MaisSybenia)

            ' First takes the class's first teaching level; it expects GetNivelEnsinoTurma to
            ' return at least one.
            Dim ne = NivelDeEnsino.GetNivelEnsinoTurma(idTurma, AppItem.MaisSybenia).First
            ' True when that level's code is among the levels graded on the 0 to 20 scale; the
            ' flag is passed into every result object.
            Dim notasZeroVinte = NivelDeEnsino.NiveisQueUsamNotasZeroVinte.Where(Function(x) x.Codigo = ne.Codigo).Any

            ' Only the listed columns are read; HelperTestes properties for other columns, such as
            ' option group or observations, keep their defaults.
            Dim listaActividades = DB.Select(ProfessorTeste.Columns.Pk_ProfessorTeste, ProfessorTeste.Columns.Data, ProfessorTeste.Columns.DescricaoInstrumento, ProfessorTeste.Columns.Fk_Disciplina,
                                              ProfessorTeste.Columns.Fk_TipoAvaliacao, ProfessorTeste.Columns.Fk_Modulo, ProfessorTeste.Columns.Fk_Dominio, ProfessorTeste.Columns.Fk_Turma) _
                .From(ProfessorTeste.Schema) _
                .Where(ProfessorTeste.Fk_TurmaColumn).IsEqualTo(idTurma) _
                .And(ProfessorTeste.Columns.AplicacaoOrigem).IsEqualTo(AppItem.MaisSybenia) _
                .ExecuteTypedList(Of HelperTestes)()

            ' With no tests for the class, disciplines and modules are never queried.
            If Not listaActividades.Any Then Return New List(Of InstrumentoDeAvaliacaoSybenia)

            ' Discipline names and abbreviations are fetched once for the distinct discipline ids
            ' of the class's tests.
            Dim disciplinas = GetHashDisciplinas(AppItem.MaisSybenia,
                                         listaActividades.Distinct(ProfessorTeste.Columns.Fk_Disciplina).ToList)

            Dim idsModulos = listaActividades.Distinct(Function(x) x.Fk_Modulo).ToList
            ' Module id to module, used later to build the " / code - description" suffix.
            Dim modulos = ProfissionalModulosService.GetModulos(idsModulos).ToDictionaryKeepLast(Function(x) x.ID, Function(z) z)

            ' A test is dropped only when its discipline has a stored date later than 1900-01-01
            ' and that date is earlier than the test's date. Tests with no stored date, or an
            ' unset one, are always kept.
            Dim listaActividadesComDatas = listaActividades _
                .Where(Function(x) Not (datasMatriculas.ContainsKey(x.Fk_Disciplina) AndAlso
                                              (Date.Compare(datasMatriculas(x.Fk_Disciplina), New Date(1900, 1, 1)) > 0) AndAlso
                                                (Date.Compare(datasMatriculas(x.Fk_Disciplina), x.Data) < 0))).ToList()


            Return GetTestesSybenia(listaActividadesComDatas, disciplinas, modulos, idAluno, notasZeroVinte)
        End Function

        ''' <summary>
        ''' Fetches the student's evaluations for the given tests in one call and builds one Sybenia
        ''' result per test that has an evaluation, adding final module grade and a percentage.
        ''' </summary>
        Private Function GetTestesSybenia(testes As List(Of HelperTestes), disciplinas As Dictionary(Of Integer, HelperDisciplina), modulos As Dictionary(Of Integer, ModuloSimples), idAluno As Integer, notasZeroVinte As Boolean) As List(Of InstrumentoDeAvaliacaoSybenia)
            Dim listaReturn = New List(Of InstrumentoDeAvaliacaoSybenia)

            ' Empty tests or empty disciplines short-circuit before the remote evaluation call.
            If testes Is Nothing OrElse Not testes.Any OrElse (disciplinas Is Nothing OrElse Not disciplinas.Any) Then
                Return listaReturn
            End If

            Dim listaAtividades As New List(Of String)

            ' The serialized instrument JSON is both the request item and the key later matched
            ' against each evaluation's Actividade, so both sides must serialize identically.
            For Each activ In testes
                activ.ActividadeString = CreateAtividade(activ.Pk_ProfessorTeste).ToJson
                listaAtividades.Add(activ.ActividadeString)
            Next


            Dim avaliacoesService = New MilaLia.Avaliacoes.V3.API("", AppItem.MaisSybenia)

            ' One batched request for all tests of this student instead of one call per test.
            Dim avaliacoes = avaliacoesService.ListarAvaliacoesDasActividades(idAluno.ToString, listaAtividades)
            Dim avaliacoesDictionary = avaliacoes.ToDictionaryKeepLast(Function(x) x.Actividade, Function(z) z)

            '#########
            'Parte 4 e final: cria os objetos da classe final
            Dim listaDTONotasPorModulo As New Dictionary(Of String, List(Of DTONotaPorModulo))
            For Each dto In testes
                Dim idTeste = dto.Pk_ProfessorTeste
                Dim fkDisciplina = dto.Fk_Disciplina
                Dim data = dto.Data
                Dim fkModulo = dto.Fk_Modulo
                Dim fkTipoAValiacao = dto.Fk_TipoAvaliacao

                ' Tests without an evaluation for this student are left out of the result
                ' entirely.
                If Not avaliacoesDictionary.ContainsKey(dto.ActividadeString) Then Continue For

                Dim ava = avaliacoesDictionary(dto.ActividadeString)


                ' The numeric grade is the default display value; a non-empty Mencao in the JSON
                ' description replaces it below, while notaValor keeps the number.
                Dim nota = ava.NotaValor
                Dim notaValor = ava.NotaValor

                ' NotaDescricao is parsed as a Nota JSON only when present; a null parse or an
                ' empty Mencao leaves the numeric grade in place.
                If Not String.IsNullOrEmpty(ava.NotaDescricao) Then
                    Dim notaJson = StringExtensions.FromJson(Of InstrumentosDeAvaliacao.Nota)(ava.NotaDescricao)

                    If notaJson IsNot Nothing Then
                        If Not String.IsNullOrEmpty(notaJson.Mencao) Then
                            nota = notaJson.Mencao
                        End If
                    End If
                End If

                Dim positiva = ava.NotaPositiva

                ' An unknown discipline id falls back to an empty HelperDisciplina, so name and
                ' abbreviation are left unset rather than failing.
                Dim helperDis = disciplinas.Try(fkDisciplina, New HelperDisciplina)
                Dim nomeDis = helperDis.Nome
                Dim siglaDis = helperDis.Sigla

                Dim moduloDescricao = ""
                ' Skips module text when the test has no module (id 0 or less) or no modules were
                ' loaded; an id missing from the dictionary yields a default ModuloSimples.
                If fkModulo > 0 AndAlso modulos IsNot Nothing AndAlso modulos.Any Then
                    Dim mo1 = modulos.Try(fkModulo, New ModuloSimples)
                    moduloDescricao = " / " + mo1.Codigo + " - " + mo1.Descricao
                End If

                ' Caches the module grade list per module, turma and discipline, e.g. "12#5#7".
                ' Each combination calls LoadNotasPorModulosSybenia only once per call of this
                ' method.
                Dim key As String = dto.Fk_Modulo & "#" & dto.FK_Turma & "#" & dto.Fk_Disciplina

                ' The fresh list is overwritten by either the cached or the newly loaded list, so
                ' it never reaches the result object.
                Dim lstDTONotasPorModulo As New List(Of DTONotaPorModulo)
                'Garante que tudo esta descrito pela turma
                If listaDTONotasPorModulo.ContainsKey(key) Then
                    lstDTONotasPorModulo = listaDTONotasPorModulo(key)
                Else
                    lstDTONotasPorModulo = New ProfissionalAvaliacoesService().LoadNotasPorModulosSybenia(dto.Fk_Modulo, dto.FK_Turma, dto.Fk_Disciplina, 1)
                    listaDTONotasPorModulo(key) = lstDTONotasPorModulo
                End If

                ' Unlike GetTestes, the date comes from the evaluation (ava.Data) rather than the
                ' test, and the type description is left empty.
                Dim t = New InstrumentoDeAvaliacaoSybenia(idTeste, ava.Data, nota, "", nomeDis, fkTipoAValiacao,
                                                        dto.DescricaoInstrumento, siglaDis, notasZeroVinte,
                                                        notaValor, positiva)

                t.Modulo = moduloDescricao
                ' Momento of the evaluation becomes the objective, and the domain id is copied raw
                ' without looking up its text.
                t.Objetivo = ava.Momento
                t.IdDominio = dto.Fk_Dominio

                ' The student's own row in the module grade list supplies the final grade; without
                ' one, NotaFinal keeps its default.
                Dim dtoNota = lstDTONotasPorModulo.Find(Function(x) x.FK_Aluno = idAluno)
                If dtoNota IsNot Nothing Then
                    t.NotaFinal = dtoNota.Nota
                End If

                ' Counts rows with Situacao "X" and rows with a non-zero grade across the whole
                ' module list, not just this student.
                Dim qtFalta = lstDTONotasPorModulo.Where(Function(x) x.Situacao = "X").Count
                Dim qtComNota = lstDTONotasPorModulo.Where(Function(x) x.Nota <> 0).Count

                ' Percentage is nonzero-grade rows times 100 over "X" rows, rounded to 2 places
                ' away from zero, e.g. 3 and 4 give 75. It is set only when some row is "X" and
                ' the result is finite.
                If qtFalta > 0 Then
                    Dim pct As Double = (qtComNota * 100) / qtFalta
                    If Not (Double.IsNaN(pct) OrElse Double.IsInfinity(pct)) Then
                        t.Percentagem = Math.Round(pct, 2, MidpointRounding.AwayFromZero)
                    End If
                End If

                listaReturn.Add(t)
            Next
            '#########


            Return listaReturn
        End Function
#End Region

#Region "Busca os dados"

        ''' <summary>
        ''' Public wrapper keeping the session-style entry name for the general path.
        ''' </summary>
        Public Function LoadFromSessionFor(pkMatricula As Integer, AplicacaoOrigem As AppItem) As List(Of InstrumentoDeAvaliacao)
            Return DaListaTestes(pkMatricula, AplicacaoOrigem)
        End Function

        ''' <summary>
        ''' Resolves student and class by origin, diverts secondary-level enrollments, filters the
        ''' class's tests by the stored per-discipline date, and passes them to GetTestes.
        ''' </summary>
        Public Function DaListaTestes(pkMatricula As Integer, AplicacaoOrigem As AppItem) As List(Of InstrumentoDeAvaliacao)
            ' Key joining discipline and option group with "#", e.g. discipline 12 in group 3
            ' gives "12#3"; both the date dictionary and the filter use it.
            Dim keyFunc As Func(Of Integer, Integer, String) = Function(fkDisciplina, fkGrupoOpcaoDisciplinar) String.Join("#", fkDisciplina, fkGrupoOpcaoDisciplinar)

            Dim idAluno, idTurma As Integer

            Dim notasZeroVinte As Boolean
            Dim datasMatriculas As Dictionary(Of String, Date)

            ' MaisSybenia resolves the enrollment through the Profissional services; every other
            ' origin reads it from the basic-education enrollment record.
            If AplicacaoOrigem = AppItem.MaisSybenia Then
                ' Without the Profissional subsystem, MaisSybenia requests return an empty list
                ' before any lookup.
                If Not SubSistema.TemProfissional(False) Then Return New List(Of InstrumentoDeAvaliacao)

                Dim servMatriculas As New BriteRix.DAL.MatriculaService
                idAluno = servMatriculas.GetIDAlunoPelaMatricula(pkMatricula)

                Dim servTurmas As New BriteRix.DAL.TurmaService
                idTurma = servTurmas.DaIDTurmaPelaMatricula(pkMatricula)


                datasMatriculas = ProfissionalSituacaoDaMatricula.LoadFrom(idTurma, idAluno) _
                    .ToDictionaryKeepLast(Function(k) keyFunc(k.idDisciplina, k.idGrupoOpcaoDisciplinar), Function(v) GLOBAL_.UtilService.CDateMinha(v.DataMatricula))
            Else
                ' Fk_Turma and Fk_Aluno come straight from the enrollment record.
                Dim matricula As New GalmelioDal.DALENSINOBASICO.Matricula(pkMatricula)
                idTurma = matricula.Fk_Turma
                idAluno = matricula.Fk_Aluno

                'Se for ensino secudário
                Dim niveisSecundario As Integer() = {GalmelioDal.Enumeradores.Nivel.CursoSecundarioNovo, GalmelioDal.Enumeradores.Nivel.SecundarioRecorrente, GalmelioDal.Enumeradores.Nivel.SecundarioRecorrenteNovo}

                ' Enrollments at the three secondary levels listed above leave this path and use
                ' the row-by-row secondary lookup instead.
                If Lists.IsIn(matricula.Fk_Nivel, niveisSecundario) Then
                    Return DaListaTestesSecundario(pkMatricula, idAluno)
                End If

                ' For non-Sybenia origins the filter date is each enrollment line's DataSituacao,
                ' keyed by discipline and option group.
                Dim serMatricula As New MatriculasNovoLayoutService
                datasMatriculas = serMatricula.DaListaSituacoesLinhaMatricula(pkMatricula) _
                    .ToDictionaryKeepLast(Function(k) keyFunc(k.IdDisciplina, k.IdGrupoOpcaoDisciplinar), Function(v) v.DataSituacao)
            End If


            ' No class means no tests can be found, so an empty list is returned.
            If idTurma = 0 Then
                Return New List(Of InstrumentoDeAvaliacao)
            End If

            Dim avaliacoesService = New MilaLia.Avaliacoes.V3.API("", AplicacaoOrigem)

            ' Level lookup needs at least one level for the class, as First is used.
            Dim nivelEnsino = NivelDeEnsino.GetNivelEnsinoTurma(idTurma, AplicacaoOrigem).First
            notasZeroVinte = NivelDeEnsino.NiveisQueUsamNotasZeroVinte.Where(Function(x) x.Codigo = nivelEnsino.Codigo).Any

            ' Also reads option group, observations and publish flag, which GetTestes needs for
            ' the date key and observation text.
            Dim listaActividades = DB.Select(ProfessorTeste.Columns.Pk_ProfessorTeste, ProfessorTeste.Columns.Data, ProfessorTeste.Columns.Fk_Dominio, ProfessorTeste.Columns.DescricaoInstrumento, ProfessorTeste.Columns.Fk_Disciplina, ProfessorTeste.Columns.Fk_TipoAvaliacao, ProfessorTeste.Columns.Fk_Turma, ProfessorTeste.Columns.Fk_Modulo, ProfessorTeste.Columns.Fk_GrupoOpcaoDisciplinar, ProfessorTeste.Columns.Observacoes, ProfessorTeste.Columns.PublicarObservacao) _
                .From(ProfessorTeste.Schema) _
                .Where(ProfessorTeste.Fk_TurmaColumn).IsEqualTo(idTurma) _
                .And(ProfessorTeste.Columns.AplicacaoOrigem).IsEqualTo(AplicacaoOrigem) _
                .ExecuteTypedList(Of HelperTestes)()

            ' Stops before the discipline and module lookups when the class has no tests for this
            ' origin.
            If Not listaActividades.Any Then Return New List(Of InstrumentoDeAvaliacao)

            Dim disciplinas = GetHashDisciplinas(AplicacaoOrigem, listaActividades.Distinct(ProfessorTeste.Columns.Fk_Disciplina).ToList)

            ' Stays empty for other origins, which makes GetTestes leave every module text empty.
            Dim modulos As New Dictionary(Of Integer, ModuloSimples)
            If AplicacaoOrigem = AppItem.MaisSybenia Then
                Dim idsModulos = listaActividades.Distinct(Function(x) x.Fk_Modulo).ToList
                modulos = ProfissionalModulosService.GetModulos(idsModulos).ToDictionaryKeepLast(Function(x) x.ID, Function(z) z)
            End If

            ' Drops a test only when its discipline-and-group key has a stored date after
            ' 1900-01-01 that is earlier than the test date; tests without such a date are kept.
            Dim listaActividadesComDatas = listaActividades _
                .Where(Function(x) Not (datasMatriculas.ContainsKey(keyFunc(x.Fk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)) AndAlso
                                              (Date.Compare(datasMatriculas(keyFunc(x.Fk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)), New Date(1900, 1, 1)) > 0) AndAlso
                                                (Date.Compare(datasMatriculas(keyFunc(x.Fk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)), x.Data) < 0))).ToList()


            ' Filtered tests, the discipline lookup, modules and the 0-20 flag are all that
            ' GetTestes needs to build the results.
            Return GetTestes(listaActividadesComDatas, disciplinas, modulos, idAluno, notasZeroVinte, AplicacaoOrigem)
        End Function

        'Ensino secundário
        Private Function DaListaTestesSecundario(pkMatricula As Integer, idAluno As Integer) As List(Of InstrumentoDeAvaliacao)
            ' Matches tests to the student's secondary enrollment lines, each line bounded by its
            ' own start and situation dates, then builds results with GetTestes.
            Dim listaReturn = New List(Of InstrumentoDeAvaliacao)

            ' A zero enrollment key returns an empty list without querying.
            If pkMatricula = 0 Then Return listaReturn

            ' One row per distinct class, student, dates, discipline, option group and discipline
            ' type reachable from the enrollment's lines. The left join keeps lines without a
            ' discipline type, which then read as 0.
            Dim tb = DB.Select({"DISTINCT " & Turma.Columns.Pk_Turma, Matricula.Columns.Fk_Aluno, Matricula.Columns.DataMatricula, LinhaMatricula.Columns.DataSituacao, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                 CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina}) _
                .From(Matricula.Schema) _
                .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula) _
                .ExecuteDataSet().Tables(0)

            ' An enrollment with no lines yields an empty list, so the level lookup below never
            ' runs without a class.
            If tb.Rows.Count = 0 Then
                Return listaReturn
            End If

            ' A student may hold lines in several classes, so tests are loaded for all of them at
            ' once.
            Dim idsTurmas = tb.Distinct(Turma.Columns.Pk_Turma)
            Dim disciplinas = GetHashDisciplinas(AppItem.BlocosEnsinoSecundario,
                                            tb.Distinct(MatrizCurricular.Columns.Fk_Disciplina))

            ' Selects the discipline type as well, since each line matches tests on it.
            Dim listaActividades = DB.Select({ProfessorTeste.Columns.Pk_ProfessorTeste, ProfessorTeste.Columns.Data, ProfessorTeste.Columns.DescricaoInstrumento, ProfessorTeste.Columns.Fk_Dominio, ProfessorTeste.Columns.Fk_Professor, ProfessorTeste.Columns.Fk_Turma,
                                                ProfessorTeste.Columns.Fk_Disciplina, ProfessorTeste.Columns.Fk_TipoAvaliacao, ProfessorTeste.Columns.Fk_Modulo,
                                               ProfessorTeste.Columns.Fk_GrupoOpcaoDisciplinar, ProfessorTeste.Columns.Fk_TipoDisciplina, ProfessorTeste.Columns.Observacoes, ProfessorTeste.Columns.PublicarObservacao}) _
                .From(ProfessorTeste.Schema) _
                .Where(ProfessorTeste.Fk_TurmaColumn).In(idsTurmas) _
                .And(ProfessorTeste.Columns.AplicacaoOrigem).IsEqualTo(AppItem.BlocosEnsinoSecundario) _
                .ExecuteTypedList(Of HelperTestes)()

            Dim avaliacoesService As New MilaLia.Avaliacoes.V3.API("", AppItem.BlocosEnsinoSecundario)

            'Ele pega somente a partir da data da primeira matricula na turma
            Dim nivel = NivelDeEnsino.GetNivelEnsinoTurma(idsTurmas.FirstOrDefault, AppItem.BlocosEnsinoSecundario).First
            ' The level, and so the 0-20 flag, comes from the first class only and is applied to
            ' every line.
            Dim notasZeroVinte = NivelDeEnsino.NiveisQueUsamNotasZeroVinte.Where(Function(x) x.Codigo = nivel.Codigo).Any

            Dim listaTestes As New List(Of HelperTestes)
            ' 1900-01-01 marks a missing date; a null or absent column falls back to it through
            ' row.Try.
            Dim dataMin As Date = New Date(1900, 1, 1)
            'cria o filtro considerando somente os instrumentos posteriores a matricula atual
            For Each row As DataRow In tb.Rows

                ' Each line contributes its own class, discipline, option group, type and date
                ' bounds.
                Dim idTurma = row.Try(Turma.Columns.Pk_Turma, 0)
                Dim dataMatricula = row.Try(Of Date)(Matricula.Columns.DataMatricula, dataMin)
                Dim dataMatriculaSituacao = row.Try(Of Date)(LinhaMatricula.Columns.DataSituacao, dataMin)
                Dim idDisciplina = row.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim idGrupoOpcaoDisciplinar = row.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim idTipoDisciplina = row.Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

                ' Keeps tests matching all four ids and dated from the enrollment date to the
                ' situation date, both inclusive; an unset bound is treated as open.
                Dim testesdaLinha = listaActividades.FindAll(Function(x) x.FK_Turma = idTurma AndAlso
                                                                         x.Fk_Disciplina = idDisciplina AndAlso
                                                                         x.Fk_GrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar AndAlso
                                                                         x.Fk_TipoDisciplina = idTipoDisciplina AndAlso
                                                                         (Date.Compare(dataMatricula, dataMin) = 0 OrElse Date.Compare(x.Data, dataMatricula) >= 0) AndAlso
                                                                         (Date.Compare(dataMatriculaSituacao, dataMin) = 0 OrElse Date.Compare(x.Data, dataMatriculaSituacao) <= 0))
                listaTestes.AddRange(testesdaLinha)
            Next


            ' Secondary results never carry module text, as an empty module dictionary is passed.
            Return GetTestes(listaTestes, disciplinas, New Dictionary(Of Integer, ModuloSimples), idAluno, notasZeroVinte, AppItem.BlocosEnsinoSecundario)
        End Function
#End Region

#Region "A Classe Final"
        ''' <summary>
        ''' Shared builder for the general path: serializes each test, fetches all evaluations in
        ''' one call, and creates one InstrumentoDeAvaliacao per evaluated test with type, domain
        ''' and observation text.
        ''' </summary>
        Private Function GetTestes(testes As List(Of HelperTestes), disciplinas As Dictionary(Of Integer, HelperDisciplina), modulos As Dictionary(Of Integer, ModuloSimples), idAluno As Integer, notasZeroVinte As Boolean, AplicacaoOrigem As AppItem) As List(Of InstrumentoDeAvaliacao)
            Dim listaReturn = New List(Of InstrumentoDeAvaliacao)

            ' Empty input returns an empty list without calling the evaluation service.
            If testes Is Nothing OrElse Not testes.Any OrElse (disciplinas Is Nothing OrElse Not disciplinas.Any) Then
                Return listaReturn
            End If

            '#########
            'Parte 1: cria a string da atividade, gera a lista de strings para consultar o banco 
            Dim listaAtividades As New List(Of String)
            ' Serialized instruments serve as both request items and match keys, so the JSON
            ' produced here must equal each evaluation's Actividade exactly.
            For Each activ In testes
                activ.ActividadeString = CreateAtividade(activ.Pk_ProfessorTeste).ToJson
                listaAtividades.Add(activ.ActividadeString)
            Next
            '#########

            '#########
            'Parte 2: Pega todos os registos do banco atraves de uma consulta única

            Dim avaliacoesService = New MilaLia.Avaliacoes.V3.API("", AplicacaoOrigem)

            ' The student id is sent as text together with every test key in a single request.
            Dim avaliacoes = avaliacoesService.ListarAvaliacoesDasActividades(idAluno.ToString, listaAtividades)
            Dim avaliacoesDictionary = avaliacoes.ToDictionaryKeepLast(Function(x) x.Actividade, Function(z) z)
            '#########

            '#########
            'Parte 4 e final: cria os objetos da classe final
            Dim dominiosPorTurma As New Dictionary(Of Integer, Dictionary(Of Integer, String))
            ' Dominion texts are cached per class so each class triggers one GetDominiosDaTurma
            ' call per method call.
            For Each dto In testes
                Dim idTeste = dto.Pk_ProfessorTeste
                Dim fkDisciplina = dto.Fk_Disciplina
                Dim data = dto.Data
                Dim fkModulo = dto.Fk_Modulo
                Dim fkTipoAValiacao = dto.Fk_TipoAvaliacao

                ' Tests the student has no evaluation for are skipped.
                If Not avaliacoesDictionary.ContainsKey(dto.ActividadeString) Then Continue For

                Dim ava = avaliacoesDictionary(dto.ActividadeString)


                ' The school year used for the domain lookup is the one from the first evaluation
                ' seen for that class.
                If Not dominiosPorTurma.ContainsKey(dto.FK_Turma) Then
                    dominiosPorTurma(dto.FK_Turma) = InstrumentosDeAvaliacao.GetDominiosDaTurma(dto.FK_Turma, ava.AnoLectivo, AplicacaoOrigem)
                End If

                ' All three start as the numeric grade; a Mencao in the JSON replaces the display
                ' grade and its Descricao becomes the long-form text.
                Dim nota = ava.NotaValor
                Dim notaExtenso = ava.NotaValor
                Dim notaValor = ava.NotaValor

                ' A missing, unparseable or Mencao-less description leaves both display values
                ' numeric.
                If Not String.IsNullOrEmpty(ava.NotaDescricao) Then
                    Dim notaJson = StringExtensions.FromJson(Of InstrumentosDeAvaliacao.Nota)(ava.NotaDescricao)

                    If notaJson IsNot Nothing Then
                        If Not String.IsNullOrEmpty(notaJson.Mencao) Then
                            nota = notaJson.Mencao
                            notaExtenso = notaJson.Descricao
                        End If
                    End If
                End If

                ' Positive flag is copied from the evaluation, not recomputed here.
                Dim positiva = ava.NotaPositiva

                ' Missing disciplines fall back to an empty helper with no name or abbreviation.
                Dim helperDis = disciplinas.Try(fkDisciplina, New HelperDisciplina)
                Dim nomeDis = helperDis.Nome
                Dim siglaDis = helperDis.Sigla

                Dim moduloDescricao = ""
                ' Modules are only loaded for MaisSybenia, so other origins always get an empty
                ' module text. For a module with Codigo "M1", the text is " / M1 - " followed by
                ' its description.
                If fkModulo > 0 AndAlso modulos IsNot Nothing AndAlso modulos.Any Then
                    Dim mo1 = modulos.Try(fkModulo, New ModuloSimples)
                    moduloDescricao = " / " + mo1.Codigo + " - " + mo1.Descricao
                End If


                ' Maps the instrument type to a label; A5 and A3 both become "Qualitativa", and
                ' any other type leaves the label empty.
                Dim tipoAvaliacaoDescricao As String = ""
                Select Case fkTipoAValiacao
                    Case TipoDeInstrumentoDeAvaliacao.Valores
                        tipoAvaliacaoDescricao = "Valores"
                    Case TipoDeInstrumentoDeAvaliacao.PorCento
                        tipoAvaliacaoDescricao = "%"
                    Case TipoDeInstrumentoDeAvaliacao.Pontos
                        tipoAvaliacaoDescricao = "Pontos"
                    Case TipoDeInstrumentoDeAvaliacao.AvaliacaoQualitativa_A5, TipoDeInstrumentoDeAvaliacao.AvaliacaoQualitativa_A3
                        tipoAvaliacaoDescricao = "Qualitativa"
                End Select

                ' The domain id is looked up in this class's domain texts, with an empty string
                ' when absent.
                Dim dominio = dominiosPorTurma(dto.FK_Turma).Try(dto.Fk_Dominio, "")
                ' Uses the test's own date, unlike the Sybenia builder, which takes it from the
                ' evaluation.
                Dim t = New InstrumentoDeAvaliacao(idTeste, data, nota, tipoAvaliacaoDescricao, nomeDis, fkTipoAValiacao,
                                                   dto.DescricaoInstrumento, siglaDis, notasZeroVinte, notaValor, positiva,
                                                   notaExtenso, dominio)

                t.Modulo = moduloDescricao

                ' Teacher observations are exposed only when the test is marked for publishing.
                If dto.PublicarObservacao Then
                    t.Observacao = dto.Observacoes
                End If

                listaReturn.Add(t)
            Next
            '#########


            Return listaReturn
        End Function

        ''' <summary>
        ''' Wraps only the test key into an instrument object; its serialized form identifies the
        ''' activity to the evaluation service.
        ''' </summary>
        Private Shared Function CreateAtividade(id As Integer) As InstrumentosDeAvaliacao.InstrumentoAvaliacao
            Return New InstrumentosDeAvaliacao.InstrumentoAvaliacao With {
                .IDInstrumentoAvaliacao = id
            }
        End Function
#End Region

#Region "Helpers"
        ''' <summary>
        ''' SubSonic fills these properties by column name. Columns a query does not select keep
        ''' their default, e.g. the Sybenia query leaves the option group at 0 and observations
        ''' empty.
        ''' </summary>
        Private Class HelperTestes

            Public Property Pk_ProfessorTeste As Integer

            Public Property Data As Date
            Public Property DescricaoInstrumento As String
            Public Property Fk_Disciplina As Integer
            Public Property Fk_TipoAvaliacao As Integer
            Public Property Fk_Modulo As Integer
            Public Property FK_Turma As Integer
            Public Property Fk_GrupoOpcaoDisciplinar As Integer
            Public Property Fk_TipoDisciplina As Integer

            ''' <summary>
            ''' Not a database column; GetTestes and GetTestesSybenia set it before the lookup.
            ''' </summary>
            Public Property ActividadeString As String

            Public Property Observacoes As String
            Public Property PublicarObservacao As Boolean

            Public Property Fk_Dominio As Integer

        End Class

        ''' <summary>
        ''' The parameterless constructor supplies the fallback value used when a discipline id is
        ''' missing from the lookup.
        ''' </summary>
        Private Class HelperDisciplina
            Public Property IdDisciplina As Integer
            Public Property Nome As String
            Public Property Sigla As String

            Public Sub New()
            End Sub

            Public Sub New(id As Integer, nome As String, sigla As String)
                Me.IdDisciplina = id
                Me.Nome = nome
                Me.Sigla = sigla
            End Sub
        End Class

        ''' <summary>
        ''' Builds a discipline id to name and abbreviation dictionary, choosing the Profissional
        ''' source for MaisSybenia and the basic-education source otherwise; both use NomeExtenso as
        ''' the name.
        ''' </summary>
        Private Function GetHashDisciplinas(aplicacaoOrigem As AppItem, idsDisciplinas As List(Of Integer)) As Dictionary(Of Integer, HelperDisciplina)
            ' Null or empty id lists return an empty dictionary, which makes the result builders
            ' return no items.
            If (idsDisciplinas Is Nothing OrElse Not idsDisciplinas.Any) Then Return New Dictionary(Of Integer, HelperDisciplina)

            ' Only MaisSybenia uses the Profissional discipline table; secondary and other origins
            ' share the basic one.
            If aplicacaoOrigem = AppItem.MaisSybenia Then
                Dim disciplinas = EnsinoBasico.UtilService.HashDisciplinasProfissional(idsDisciplinas)

                Return disciplinas.ToDictionaryKeepLast(Function(x) x.Key, Function(z) New HelperDisciplina(z.Key, z.Value.NomeExtenso, z.Value.Sigla))
            Else
                Dim disciplinas = EnsinoBasico.UtilService.HashDisciplinas(idsDisciplinas)

                Return disciplinas.ToDictionaryKeepLast(Function(x) x.Key, Function(z) New HelperDisciplina(z.Key, z.Value.NomeExtenso, z.Value.Sigla))
            End If
        End Function

#End Region

    End Class

End Namespace
