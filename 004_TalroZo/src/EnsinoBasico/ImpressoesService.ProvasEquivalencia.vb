' Builds the DataTables behind two class reports. The first is a grade sheet for students
' registered for equivalence-by-attendance exams. It runs one grouped query for the class and
' school year, then loads the lookups it needs in bulk: students, per-discipline line situations,
' the assessment helper and each student's exam registrations. It then builds each student's row
' from those dictionaries. Legend and alinea texts are collected across all students and written
' into every row at the end. The second lists each student's guardian with contacts, address and
' parent-representative data, sorted on a field chosen by the caller.
Imports Telerik.Reporting.Processing
Imports Telerik.Reporting
Imports System.Drawing.Printing
Imports TalroZo.RelatoriosProcessings
Imports Relatorios.Common
Imports Relatorios.Common.Reports
Imports Relatorios.Common.Enums
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Column layout follows the order of lDisciplinas. Discipline i owns N{i}, Ex{i}, CF{i} and
    ''' Positiva{i}, and row values are appended positionally in that same order. The fase argument
    ''' is passed to NotaFinal and TemNotaPositiva when the exam result is read.
    ''' </summary>
    Public Function ImprimirMapa031ExProvasEquivalenciaFrequenciaSemestres(pkTurma As Integer, lDisciplinas As IEnumerable(Of DALDTOs.DTODisciplinasTurma), ordemProcesso As Boolean, acores As Boolean, anoLectivo As Integer, FK_Escola As Integer, fase As Integer, formatoNome As FormatoNomeAluno) As DataTable

        Dim globalUtilService As New GLOBAL_.UtilService
        Dim MLService As New MatriculasNovoLayoutService
        Dim TurmaService As New TurmaServiceNovoLayout
        Dim MatriculaService As New MatriculaService
        Dim examesService As New ExamesService



        Dim utilEnsBasico As New UtilService

        Dim Alineas As New List(Of String)
        ' Only the keys are used: they are joined into LegendaNotas at the end. Assigning an
        ' existing key just overwrites its value, so each legend text appears once.
        Dim LegendaNotasEscolaridade As New Dictionary(Of String, Integer)
        Dim pksMatricula As New List(Of Integer)

        Dim dtRelatorio As New DataTable()
        dtRelatorio.Columns.Add("Num_Matricula", GetType(String))
        dtRelatorio.Columns.Add("Nome", GetType(String))

        ' With three disciplines this adds N1, Ex1, CF1, Positiva1 through Positiva3, which is 12
        ' columns between Nome and Averbamentos. That makes 19 columns in all, and each row must
        ' supply 19 values in this order.
        For i As Integer = 1 To lDisciplinas.Count
            dtRelatorio.Columns.Add("N" & i, GetType(String))
            dtRelatorio.Columns.Add("Ex" & i, GetType(String))
            dtRelatorio.Columns.Add("CF" & i, GetType(String))
            dtRelatorio.Columns.Add("Positiva" & i, GetType(Integer))
        Next

        dtRelatorio.Columns.Add("Averbamentos", GetType(String))
        dtRelatorio.Columns.Add("Num_Processo", GetType(Integer))
        dtRelatorio.Columns.Add("Alineas", GetType(String))
        dtRelatorio.Columns.Add("LegendaNotas", GetType(String))
        dtRelatorio.Columns.Add("NomeCompleto", GetType(String))
        dtRelatorio.AcceptChanges()

        ' The join is by student, not by matriculation. Because the registration columns Externo,
        ' Apagada, AnoLectivo and Situacao are in the GROUP BY, a matriculation yields one row per
        ' distinct combination of them. Situation id is reduced with Min and situation date with
        ' Max.
        Dim strSQL As String = DB.Select(Matricula.Pk_MatriculaColumn.Group("PK_Matricula"), Matricula.Fk_AlunoColumn.Group("IDAluno"),
                                        Matricula.NumeroOrdemTurmaColumn.Group("NumeroOrdem"),
                                        Matricula.Fk_SituacaoDaMatriculaColumn.Min("IDSituacao"),
                                        Matricula.DataSituacaoDaMatriculaColumn.Max("DataSituacao"),
                                        Matricula.Fk_TurmaColumn.Group(""), Matricula.Fk_NivelColumn.Group("IDNivel"), Matricula.Fk_AnoNaTurmaColumn.Group("IDAnoNaTurma"),
                                        Matricula.NaoSujeitoAvaliacaoColumn.Group("NaoAvaliacao"), Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn.Group("IDNaoAval"),
                                        Matricula.Fk_AlineaAverbamentoColumn.Group("IDAlineaAverbamento"), Matricula.AlunoPIEFColumn.Group("PIEF"), Matricula.DataConclusaoPIEFColumn.Group("DataConclusaoPIEF"),
                                        InscricaoProvasEquivFreq.AlunoExternoColumn.Group("Externo"), InscricaoProvasEquivFreq.ApagadaColumn.Group("Apagada"), InscricaoProvasEquivFreq.AnoLectivoColumn.Group("AnoLectivo"),
                                        InscricaoProvasEquivFreq.SituacaoColumn.Group("Situacao")
                                        ).
                            From(Matricula.Schema).InnerJoin(InscricaoProvasEquivFreq.Fk_AlunoColumn, Matricula.Fk_AlunoColumn).BuildSqlStatement()

        ' The filter is appended as a HAVING clause after the statement is built, so it applies to
        ' the grouped rows. Class and year are bound as parameters, and deleted registrations are
        ' excluded.
        strSQL = strSQL & " HAVING " & Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma " _
                                & " AND " & InscricaoProvasEquivFreq.Columns.Apagada & " = 0 AND " & InscricaoProvasEquivFreq.Columns.AnoLectivo & " = @anoLectivo "

        Dim dtMatriculas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSQL, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("anoLectivo", anoLectivo))

        ' The distinct ids collected here feed the bulk lookups below, so the per-row loop works
        ' from dictionaries instead of querying each student.
        pksMatricula = dtMatriculas.Distinct("PK_Matricula")
        Dim pksOC = lDisciplinas.Select(Function(x) x.PK_Disciplina)
        Dim fks_OfertaCurricular = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular)

        Dim lstIDsAlunos = dtMatriculas.Distinct("IDAluno")
        Dim hahsAluno = UtilService.DaIdentAlunos(lstIDsAlunos)
        ' Keys have the form "pkMatricula#FK_OfertaCurricular", matching the key built for each
        ' discipline in the loop. The first element of each value is read as the line situation
        ' id.
        Dim hashSituacoesMat = MLService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(pksMatricula, fks_OfertaCurricular, 1)


        Dim ultimoMomento = Semestres.MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
        ' The helper is initialised for the class's last assessment moment and for these
        ' matriculations and disciplines. Update_CF_Positiva_NotasInternas later reads from it per
        ' matriculation and discipline.
        Dim oMomentosHelper = Semestres.ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, lDisciplinas.ToList(), pksMatricula.ToList(), ultimoMomento.Id, anoLectivo, Nothing)
        Dim periodos = New AnoLectivoService().DaDatasPeriodoAnoLectivo(3, anoLectivo, False)
        Dim configuracao As Configuracao = New Configuracao(Configuracao.Columns.Fk_Escola, 1)
        Dim hashSituacoes = UtilService.HashSituacao(dtMatriculas.Distinct("IDSituacao"))
        Dim hashNomeAlunoFormat = GLOBAL_.AlunoService.GetNomeAlunoFormatado(hahsAluno.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)

        Dim idNivel = New TurmaService().DaIDNivelEnsinoPelaTurma(pkTurma)

        Dim strNumMecanizadoNaoAttribuido As String = "--"

        ' Keyed by student identity id, the same key used for hahsAluno entries. CodAC and
        ' PK_Disciplina are matched against these lists when looking up a discipline's
        ' registration.
        Dim HashListaInscricoesPorAluno = ProvasEquivFreq.ProvasEquivFreqService.DaListaRegistosDeProvasPorAluno(lstIDsAlunos, idNivel, anoLectivo, FK_Escola)

        '#Numero & #NumProcesso & #Nome
        For Each r As DataRow In dtMatriculas.Rows

            ' PIEF students are filtered by the service, using their completion date and the
            ' earliest date of the school year's periods.
            If Not MatriculaService.VerificaSeAlunoPIEFDeveAparecerNaPauta(r.Try("PIEF", False), r.Try("DataConclusaoPIEF", New Date(1900, 1, 1)), 3, Nothing, periodos.Min()) Then Continue For

            Dim oAluno = hahsAluno(r("IDAluno"))

            Dim lstInscricoesDoAluno = HashListaInscricoesPorAluno(oAluno.Pk_IdentAluno)

            ' A student is skipped unless at least one of their registrations reports TurmaAberta.
            If Not lstInscricoesDoAluno.Any(Function(t) t.TurmaAberta) Then Continue For

            Dim pkMatricula As Integer = CInt(r("PK_Matricula"))
            Dim IDAlineaAverbamento As Integer = r.Try("IDAlineaAverbamento", 0)

            ' The grade, exam and CF values below are computed only when this list of periods
            ' covered by the matriculation contains 3.
            Dim DataDeMatricula As List(Of Integer) = MatriculaService.Get_PeriodosQueDataMatriculaAbrange(pkMatricula)

            Dim dados As New List(Of String)

            Dim IDSituacao As Integer = r.Try("IDSituacao", 0)

            ' A null or missing NumeroOrdem defaults to "0", and ordemProcesso replaces it with
            ' the process number. Either way, "0" is printed as "--", so a student with no order
            ' number shows "--".
            Dim numOrdemTurma As String = globalUtilService.TryGetValue(Of String)(r("NumeroOrdem"), "0")
            If ordemProcesso Then
                numOrdemTurma = oAluno.NumeroProcesso
            End If

            dados.Add(If(numOrdemTurma = "0", strNumMecanizadoNaoAttribuido, numOrdemTurma))

            dados.Add(hashNomeAlunoFormat(oAluno.Pk_IdentAluno))


            Dim motivoNaoAvaliacao = ""

            ' A non-empty motive later overrides each discipline's CF and the Averbamentos text.
            ' The grade and exam columns are not affected.
            If r.Try("NaoAvaliacao", False) Then
                Dim oMotivo = New MotivoNaoSujeitoAvaliacao(r.Try("IDNaoAval", 0))
                motivoNaoAvaliacao = oMotivo.Motivo
            End If


            'iterar disciplinas
            For Each o In lDisciplinas

                Dim disciplina As Integer = o.PK_Disciplina
                ' Every value starts as "--" and CifValor as -1. A discipline for which nothing is
                ' found therefore prints "--" in N, Ex and CF and -1 in Positiva.
                Dim SituacaoMatriculaDisciplina As String = strNumMecanizadoNaoAttribuido

                Dim IDSituacaoLM As Integer = 0
                Dim chaveSituaMat As String

                Dim NotaInterna = strNumMecanizadoNaoAttribuido
                Dim CF_Adicional = strNumMecanizadoNaoAttribuido
                Dim DescricaoLegendaAdicional = strNumMecanizadoNaoAttribuido
                Dim Ex = strNumMecanizadoNaoAttribuido
                Dim CifValor As Integer = -1


                'Valores

                chaveSituaMat = pkMatricula & "#" & o.FK_OfertaCurricular

                ' With no line for this discipline, IDSituacaoLM stays 0 and the Else branch runs.
                If hashSituacoesMat.ContainsKey(chaveSituaMat) Then
                    IDSituacaoLM = CInt(hashSituacoesMat(chaveSituaMat)(0))
                End If

                ' For a line situation of 5, CF shows "NF" when the periods include 3, otherwise
                ' "--". The grade and exam columns keep "--".
                If IDSituacaoLM = 5 Then
                    SituacaoMatriculaDisciplina = If(DataDeMatricula.Contains(3), "NF", strNumMecanizadoNaoAttribuido)
                Else
                    If DataDeMatricula.Contains(3) Then

                        ' NotaInterna, CifValor and DescricaoLegendaAdicional as checked below are
                        ' the values left after this call. Legend entries and alineas are handed
                        ' over in the same shared collections used for every student.
                        oMomentosHelper.Update_CF_Positiva_NotasInternas(False, True, pkMatricula, o.PK_Disciplina, o.FK_GrupoOpcaoDisciplinar, o.IDTipo, NotaInterna, CifValor, DescricaoLegendaAdicional, LegendaNotasEscolaridade, Alineas)
                        Dim oRegistoPteste As DALDTOs.ProvasEquivFreq.DTORegistoProvaDisciplinaAluno = Nothing
                        ' For discipline 379, the registration is searched under 168 when 168 is
                        ' in the list and has a line situation other than 5. Otherwise the
                        ' matriculation line for the curricular matrix is resolved, and its first
                        ' parameter item's Codigo is matched against CodAC.
                        If disciplina = 379 Then
                            Dim oOD2 = lDisciplinas.FirstOrDefault(Function(x) x.PK_Disciplina = 168)
                            If Not IsNothing(oOD2) AndAlso hashSituacoesMat.ContainsKey(pkMatricula & "#" & oOD2.FK_OfertaCurricular) AndAlso Not CInt(hashSituacoesMat(pkMatricula & "#" & oOD2.FK_OfertaCurricular)(0)) = 5 Then
                                disciplina = 168
                            Else
                                Dim idmatLinha = (New MatriculaService().DaIDLinhaMatriculaPelaMatrizCurricular(pkMatricula, o.FK_MatrizCurricular))
                                Dim itemEnsino = (DataAcessFactorys.ParametroMegaFactory.GetListaParametros(MilaLia.Core.[Shared].AppItem.EnsinoBasico, (New List(Of Integer) From {idmatLinha}).ToList)).FirstOrDefault
                                If Not IsNothing(itemEnsino) Then
                                    oRegistoPteste = HashListaInscricoesPorAluno(oAluno.Pk_IdentAluno).FirstOrDefault(Function(x) x.CodAC = itemEnsino.Codigo)
                                End If
                            End If
                        End If

                        ' The fallback matches on PK_Disciplina, which may have been switched to
                        ' 168 above.
                        If IsNothing(oRegistoPteste) Then
                            oRegistoPteste = HashListaInscricoesPorAluno(oAluno.Pk_IdentAluno).FirstOrDefault(Function(x) x.PK_Disciplina = disciplina)
                        End If

                        Dim addNota As Boolean = r.Try("Externo", False)

                        ' "--" is not empty, so an unchanged NotaInterna of "--" still becomes the
                        ' CF text here.
                        If Not String.IsNullOrEmpty(NotaInterna) Then SituacaoMatriculaDisciplina = NotaInterna

                        ' A registration counts only when it has a positive inscription id and a
                        ' positive last phase. In that case the exam grade replaces CF, and
                        ' CifValor becomes 1 or 0 from TemNotaPositiva, overriding what the helper
                        ' set.
                        If Not IsNothing(oRegistoPteste) AndAlso oRegistoPteste.FK_InscricaoProvasEquivFreq > 0 Then
                            If oRegistoPteste.UltimaFaseInscrito > 0 Then

                                Ex = oRegistoPteste.NotaFinal(fase, UtilService.VerificaSeDisciplinaUsaMencoes(o.PK_Disciplina, idNivel, anoLectivo), True)
                                SituacaoMatriculaDisciplina = Ex
                                CifValor = If(oRegistoPteste.TemNotaPositiva(fase), 1, 0)
                                If Ex = "F" Then
                                    LegendaNotasEscolaridade("F - Faltou") = 8888
                                End If
                            End If
                        End If

                        ' The legend description fills the grade column only when no real internal
                        ' grade exists. It fills CF only when CF is still empty or "--", so an
                        ' exam grade set above is kept.
                        If (String.IsNullOrEmpty(NotaInterna) OrElse NotaInterna = strNumMecanizadoNaoAttribuido) AndAlso Not String.IsNullOrEmpty(DescricaoLegendaAdicional) AndAlso Not DescricaoLegendaAdicional = strNumMecanizadoNaoAttribuido Then
                            NotaInterna = DescricaoLegendaAdicional

                            If String.IsNullOrEmpty(SituacaoMatriculaDisciplina) OrElse SituacaoMatriculaDisciplina = strNumMecanizadoNaoAttribuido Then
                                SituacaoMatriculaDisciplina = NotaInterna
                            End If

                        End If
                    End If

                End If

                If Not motivoNaoAvaliacao = "" Then
                    SituacaoMatriculaDisciplina = strNumMecanizadoNaoAttribuido
                End If
                'Fim de Valores

                dados.Add(NotaInterna) 'nota Interna
                dados.Add(Ex) 'exame
                dados.Add(SituacaoMatriculaDisciplina) 'cif , Cfd
                ' dados is a List(Of String), so CifValor is stored as text, such as "-1". It is
                ' converted back when it lands in the Integer column Positiva{i} on Rows.Add.
                dados.Add(CifValor)

            Next


            ' The Averbamentos text comes from the registration's Situacao. When that is blank, it
            ' falls back to the alinea (whose "Valor » Descricao" is also recorded for the legend)
            ' or, when there is no alinea, to the matriculation's listed mention.
            Dim DescricaoSituacaoMatricula As String = r.Try(Of String)("Situacao", "")

            If Trim(DescricaoSituacaoMatricula) = "" AndAlso IDAlineaAverbamento <> 0 Then

                Dim oAlinea As New TabelaAvaliacaoAlinea(IDAlineaAverbamento)
                DescricaoSituacaoMatricula = oAlinea.Valor
                Alineas.Add(oAlinea.Valor & " » " & oAlinea.Descricao)

            ElseIf Trim(DescricaoSituacaoMatricula) = "" AndAlso IDAlineaAverbamento = 0 Then
                DescricaoSituacaoMatricula = MLService.ListarMencaoByIdMatricula(pkMatricula, pkTurma)

            End If

            If Not motivoNaoAvaliacao = "" Then
                DescricaoSituacaoMatricula = motivoNaoAvaliacao
            End If

            dados.Add(DescricaoSituacaoMatricula)
            dados.Add(oAluno.NumeroProcesso)

            ' These are placeholders for Alineas and LegendaNotas. They are filled after the loop
            ' because both accumulate across all students.
            dados.Add("")
            dados.Add("")

            dados.Add(oAluno.Nome)

            ' The array position must match the column order built at the top: number, name, four
            ' values per discipline, then the five trailing columns.
            dtRelatorio.Rows.Add(dados.ToArray())


        Next

        dtRelatorio.AcceptChanges()

        ' Distinct collapses repeats, so two students with the same alinea contribute one entry to
        ' the shared text.
        Dim joinAlineas As String = String.Join("; ", Alineas.Distinct)
        Dim joinLegenda As String = String.Join("; ", LegendaNotasEscolaridade.Keys.Distinct)

        ' The same joined strings are copied into every row so the report can read them from any
        ' record.
        For Each dr As DataRow In dtRelatorio.Rows
            dr("Alineas") = joinAlineas
            dr("LegendaNotas") = joinLegenda
            dr.AcceptChanges()
        Next
        ' The table is sorted on the full name.
        Return GLOBAL_.UtilService.SortDT(Of String)(dtRelatorio, "NomeCompleto", True)


    End Function

    ''' <summary>
    ''' Builds one row per matriculation that has a guardian. The number column follows
    ''' ordemProcesso only through the final sort field.
    ''' </summary>
    Public Function ImprimirRelacaoEncarregadosEducacao(idTurma As Integer, ordenarAlfa As Boolean, ordemProcesso As Boolean) As DataTable
        Dim globalUtilService As New GLOBAL_.UtilService

        Dim dtRelatorio As New DataTable
        dtRelatorio.Columns.Add("Numero", GetType(String))
        dtRelatorio.Columns.Add("Nome", GetType(String))
        dtRelatorio.Columns.Add("EncarregadoEducacao", GetType(String))
        dtRelatorio.Columns.Add("ContactoTelefonico", GetType(String))
        dtRelatorio.Columns.Add("E-mail", GetType(String))
        dtRelatorio.Columns.Add("Morada", GetType(String))
        dtRelatorio.Columns.Add("CodigoPostal", GetType(String))
        dtRelatorio.Columns.Add("Nº processo", GetType(String))
        dtRelatorio.Columns.Add("RepresentanteDosPais", GetType(String))
        dtRelatorio.Columns.Add("ContactoEE", GetType(String))
        dtRelatorio.Columns.Add("Fk_EncarregadoEducacao", GetType(Integer))

        dtRelatorio.AcceptChanges()

        ' Matriculation is joined through its lines, turno offers and curricular offers to reach
        ' the class. Grouping collapses the per-discipline lines to one row per matriculation,
        ' guardian, representative flag and class, and rows are ordered by class order number.
        Dim strSQL As String = DB.Select(New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", SubSonic.AggregateFunction.GroupBy),
                                                New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", SubSonic.AggregateFunction.GroupBy),
                                                New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
                                                New SubSonic.Aggregate(Matricula.Columns.Fk_EncarregadoEducacao, "IDEncarregadoEducacao", SubSonic.AggregateFunction.GroupBy),
                                                New SubSonic.Aggregate(Matricula.Columns.RepresentanteDosPais, "RepresentanteDosPais", SubSonic.AggregateFunction.GroupBy),
                                                New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy)).From(Matricula.Schema).
                                                    InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                                    BuildSqlStatement()

        strSQL = strSQL & " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & idTurma

        strSQL = strSQL & " ORDER BY " & Matricula.Columns.NumeroOrdemTurma & " ASC "

        Dim dtMatriculas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSQL, SQL.Parameter("idTurma", idTurma))

        Dim iDAno As Integer = New TurmaService().DaIDAnoPeloIDTurma(idTurma)

        Dim hashAlunos = UtilService.DaIdentAlunos(dtMatriculas.Distinct("FK_Aluno"))
        ' Guardians are loaded once for all distinct guardian ids and then fetched per row from
        ' this dictionary.
        Dim HashEncEdc = UtilService.HashEncEdc(dtMatriculas.Distinct("IDEncarregadoEducacao"))

        '#Numero Aluno & #Nome  & #EncEducacao & #ContactoTelefone & #Email & #Morada 

        For Each r As DataRow In dtMatriculas.Rows


            ' Rows with no guardian id, or whose id is not found, are skipped.
            Dim encarregado = HashEncEdc.Try(r.Try("IDEncarregadoEducacao", 0), Nothing)

            If encarregado Is Nothing Then Continue For

            Dim oAluno = hashAlunos(r("FK_Aluno"))

            Dim pkMatricula As Integer = r.Try("PK_Matricula", 0)

            ' Both parts are always joined. For example, Telemovel "912" with no Telefone gives
            ' "912 / ".
            Dim contactoTelef As String = String.Join(" / ", New String() {globalUtilService.TryGetValue(encarregado.Telemovel, ""), globalUtilService.TryGetValue(encarregado.Telefone, "")})

            Dim CP As New DALMISI.T_Codigos_Postai(encarregado.Fk_CodigoPostal)
            ' The result has the form "Codigo-CP3 Localidade", built from the guardian's postal
            ' code record.
            Dim CodPostal = CP.Codigo & "-" & CP.CP3 & " " & CP.Localidade

            Dim email As String = globalUtilService.TryGetValue(encarregado.Email, "")
            Dim morada As String = globalUtilService.TryGetValue(encarregado.Residencia, "")

            Dim representanteDosPais = ""
            ' The guardian's name is shown as representative only when the matriculation's flag is
            ' true. The representative contact prefers Telemovel and falls back to Telefone when
            ' that is empty.
            If globalUtilService.TryGetValue(r("RepresentanteDosPais"), False) Then
                representanteDosPais = encarregado.Nome
            End If
            Dim contactoEE = ""
            If Not representanteDosPais = "" Then
                contactoEE = encarregado.Telemovel
                If contactoEE = "" Then contactoEE = encarregado.Telefone
            End If


            Dim NumeroOrdem As Integer = r.Try("NumeroOrdem", 0)

            ' For year ids 14, 15 and 16, the order number is taken from the secondary-school
            ' matriculation service instead of the query.
            If Lists.IsIn(iDAno, 14, 15, 16) Then
                NumeroOrdem = (New EnsinoSecundario.MatriculasService).GetNumeroOrdemTurma(pkMatricula, idTurma)
            End If

            ' Values are positional and must follow the column order defined at the top.
            dtRelatorio.Rows.Add(New Object() {NumeroOrdem, oAluno.Nome, encarregado.Nome, contactoTelef, email, morada, CodPostal, oAluno.NumeroProcesso, representanteDosPais, contactoEE, encarregado.Pk_EncarregadoEducacao})


        Next

        dtRelatorio.AcceptChanges()
        Dim fieldOrderBy = "Nome"

        ' Alphabetical order sorts by Nome. Otherwise the sort uses the process number or the
        ' class order number, depending on ordemProcesso.
        If ordenarAlfa = False Then
            fieldOrderBy = If(ordemProcesso, "Nº processo", "Numero")
        End If
        Return GLOBAL_.UtilService.SortDT(Of Integer)(dtRelatorio, fieldOrderBy, True)


    End Function


End Class
End Namespace
