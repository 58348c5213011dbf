' Builds per-student evaluation sheet tables for one class and one evaluation period, with one
' CF/Positiva column pair per discipline, absence totals, an averbamento text and shared legend
' columns. Listar and ListarB both delegate to Listar_Implementation, which loads enrollments with
' SQL; ListarA loads them through a SubSonic aggregate and hands the averbamento to
' ImpressoesPautasAvaliacaoHelper.TrataAverbamento. Both paths create the empty table with
' GetDatatableStructure, then preload lookups (year names, student idents, per-discipline line
' situations, absences, CF data). They then add one row per enrollment in column order, fill the
' legend columns with SetLegendas, and sort the result.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Semestres.Relatorios
Public Class EB013

    ''' <summary>
    ''' Entry point that keeps enrollments of every level and lets the retained-for-absences check
    ''' replace the situation text with the RF form.
    ''' </summary>
    Public Shared Function Listar(ByVal pkTurma As Integer, momentoAtivo As OrganizacaoPeriodo, lDisciplinas As List(Of DALDTOs.DTODisciplina), ordemProcesso As Boolean, ByVal anoLectivo As Integer, _
                                  ByVal ordenarAlfa As Boolean, ByVal formatoNome As FormatoNomeAluno, _
                                   ByVal preencheAverbamento As Boolean, ByVal MostrarCFNaPauta As Boolean, ByVal comFaltasTotais As Boolean) As DataTable
        Return Listar_Implementation(pkTurma, momentoAtivo, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, formatoNome, preencheAverbamento, MostrarCFNaPauta, comFaltasTotais, Nothing, verificaRetidoFaltas:=True)
    End Function
    ''' <summary>
    ''' Same as Listar, but it keeps only enrollments whose Fk_Nivel equals 8. It also turns off the
    ''' retained-for-absences age check, so an RF situation keeps its own abbreviation and adds no
    ''' legend entry.
    ''' </summary>
    Public Shared Function ListarB(ByVal pkTurma As Integer, momentoAtivo As OrganizacaoPeriodo, lDisciplinas As List(Of DALDTOs.DTODisciplina), ordemProcesso As Boolean, ByVal anoLectivo As Integer, _
                                  ByVal ordenarAlfa As Boolean, ByVal formatoNome As FormatoNomeAluno, _
                                   ByVal preencheAverbamento As Boolean, ByVal MostrarCFNaPauta As Boolean, ByVal comFaltasTotais As Boolean) As DataTable
        Return Listar_Implementation(pkTurma, momentoAtivo, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, formatoNome, preencheAverbamento, MostrarCFNaPauta, comFaltasTotais, 8, verificaRetidoFaltas:=False)
    End Function
    ''' <summary>
    ''' A null fk_nivelMatricula means no level filter. The returned table always has the columns
    ''' from GetDatatableStructure, even when the period cannot be resolved.
    ''' </summary>
    Private Shared Function Listar_Implementation(ByVal pkTurma As Integer, momentoAtivo As OrganizacaoPeriodo, lDisciplinas As List(Of DALDTOs.DTODisciplina),
                                                  ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean,
                                                  formatoNome As FormatoNomeAluno, preencheAverbamento As Boolean, MostrarCFNaPauta As Boolean,
                                                  comFaltasTotais As Boolean, fk_nivelMatricula As Integer?, verificaRetidoFaltas As Boolean) As DataTable
        ' Column layout depends on the discipline count and on comFaltasTotais, and must match the
        ' order in which rowData is filled below.
        Dim result As DataTable = GetDatatableStructure(lDisciplinas, comFaltasTotais)
        Dim lNotas As New List(Of String)
        Dim lLegendasAlinea As New Dictionary(Of String, Integer)
        Dim _ProfessorService As New EnsinoBasico.ProfessorService
        Dim _MatriculaService As New EnsinoBasico.MatriculaService
        Dim _MatriculaServiceB As New EnsinoBasico.MatriculasNovoLayoutService
        Dim _FaltasService As New EnsinoBasico.FaltasService
        Dim _FaltasServiceB As New EnsinoBasico.FaltasServiceNovoLayout
        Dim _UtilService As New GLOBAL_.UtilService
        Dim utilEB As New EnsinoBasico.UtilService

        Dim _DadosExtraTurma As New DadosExtraTurmaService
        Dim configTurma = _DadosExtraTurma.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)
        ' The caller's period is swapped for the instance held in the class configuration, matched
        ' by Id, so its dates come from that configuration.
        momentoAtivo = configTurma.Periodos.FirstOrDefault(Function(x) x.Id = momentoAtivo.Id)

        ' An Id that is not among the class periods yields the empty, column-only table.
        If momentoAtivo Is Nothing Then Return result

        Dim dtIniPeriodo As DateTime = momentoAtivo.Inicio
        Dim dtFimPeriodo As DateTime = momentoAtivo.Fim

        ' dtInicioCF is the start of the first non-intercalar period, in list order, that starts
        ' after the active period. When there is none, it is the active period's end. It is the
        ' cut-off date for showing a retained-for-absences situation.
        Dim lperiodosAteMomento = configTurma.Periodos.FindAll(Function(x) Not x.Intercalar)
        Dim momentoCorrecto = lperiodosAteMomento.Find(Function(x) x.Inicio > momentoAtivo.Inicio)
        Dim dtInicioCF = If(momentoCorrecto IsNot Nothing, momentoCorrecto.Inicio, momentoAtivo.Fim)


        ' A PeriodoClassico of 3 marks the annual period. Only there are alineas or mentions
        ' filled, and the RF cut-off is ignored.
        Dim isAnuais = momentoAtivo.PeriodoClassico = 3


        'Verifica se as FJ / FT são registadas por momento ou valor global
        Dim isAulasFaltasPorPeriodo = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(configTurma.IdOrganizacao)

        ' Min throws on an empty sequence, so this branch needs at least one non-intercalar
        ' period. The end date stays at the active period's end.
        If Not isAulasFaltasPorPeriodo Then
            'Quando o total de aulas e faltas é registado 1 x por ano, o periodo de pesquisa de faltas deve nao estar limitado ao momento ativo
            dtIniPeriodo = lperiodosAteMomento.Min(Function(x) x.Inicio)
        End If
        ' Maps each enrollment column to the alias read from dtMatriculas rows. The same keys
        ' drive both the SELECT list and the GROUP BY, so duplicate rows collapse into one.
        Dim optionsJoins As New Dictionary(Of String, String)
        optionsJoins(Matricula.Columns.Pk_Matricula) = "PK_Matricula"
        optionsJoins(Matricula.Columns.Fk_Aluno) = "IDAluno"
        optionsJoins(Matricula.Columns.NumeroOrdemTurma) = "NumeroOrdem"
        optionsJoins(Matricula.Columns.Fk_SituacaoDaMatricula) = "IDSituacao"
        optionsJoins(Matricula.Columns.DataSituacaoDaMatricula) = "DataSituacao"
        optionsJoins(Matricula.Columns.Fk_Turma) = "FK_Turma"
        optionsJoins(Matricula.Columns.Fk_Nivel) = "IDNivel"
        optionsJoins(Matricula.Columns.Fk_AnoNaTurma) = "IDAnoNaTurma"
        optionsJoins(Matricula.Columns.NaoSujeitoAvaliacao) = "NaoAvaliacao"
        optionsJoins(Matricula.Columns.Fk_MotivoNaoSujeitoAvaliacao) = "IDNaoAval"
        optionsJoins(Matricula.Columns.Fk_AlineaAverbamento) = "IDAlineaAverbamento"
        ' dataTermo is the period end. Enrollments registered after it are excluded, so students
        ' enrolled later do not appear on this sheet.
        Dim commandArgs As List(Of SqlClient.SqlParameter) = {SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataTermo", dtFimPeriodo)}.ToList
        Dim strQuery = DB.Select(String.Join(", ", optionsJoins.Select(Function(x) x.Key + " " + x.Value))).From(Matricula.Schema).BuildSqlStatement
        strQuery += " WHERE " & Matricula.Columns.Fk_Turma & " = @pkTurma AND " & _UtilService.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo")

        ' The level is sent as a string parameter and compared to Fk_Nivel only when a value was
        ' passed.
        If fk_nivelMatricula.HasValue Then
            strQuery += " AND " + Matricula.Columns.Fk_Nivel + "= @fk_nivelMatricula"
            commandArgs.Add(SQL.Parameter("fk_nivelMatricula", fk_nivelMatricula.Value.ToString))
        End If
        ' Grouping on every selected column removes only exact duplicates. Two rows for the same
        ' PK_Matricula with different values would both remain.
        strQuery += " GROUP BY " + String.Join(", ", optionsJoins.Keys)

        Dim dtMatriculas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strQuery, SQL.EmptyParam, commandArgs.ToArray)
        ' List of distinct enrollment keys, reused by every bulk preload below so each lookup is
        ' fetched once rather than per row.
        Dim lMatriculas As List(Of Integer) = dtMatriculas.Distinct("PK_Matricula")


        Dim lPKs_Disc = lDisciplinas.Select(Function(x) x.Pk_OfertaCurricular).ToList
        Dim lPKsDisciplina = lDisciplinas.Select(Function(x) x.Pk_Disciplina).ToList()

        Dim configSEE As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

        'Preload of NomeAnos to process
        Dim dicNomeAnos = _UtilService.DaListaNomeAnoEscolar(dtMatriculas.Distinct("IDAnoNaTurma").Concat(dtMatriculas.Distinct("IDNivel")).ToList)

        'Preload of idents to process
        Dim dicIdents = EnsinoBasico.UtilService.DaIdentAlunos(dtMatriculas.Distinct("IDAluno"))
        'Dic pk_linha das matriculas
        Dim dicSituacoesMat = _MatriculaServiceB.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lPKs_Disc, 1)

        ' Absences for all enrollments and disciplines in the window dtIniPeriodo..dtFimPeriodo.
        ' The window covers the whole year when absences are not recorded per period.
        Dim dtFaltas As DataTable = _FaltasServiceB.DaListaNumeroFaltasPorPeriodo(lMatriculas, dtIniPeriodo, dtFimPeriodo, lPKsDisciplina, momentoAtivo.PeriodoClassico, False, False)
        Dim dicSituacoes As Dictionary(Of Integer, GalmelioDal.DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dtMatriculas.Distinct("IDSituacao"))

        'nova estrutura de CodCF negativas
        Dim negativaCodService As ImpressoesPautasAvaliacaoHelper = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, lDisciplinas, lMatriculas, momentoAtivo.Id, anoLectivo)
        ' Computed once for the class and passed to each UpdateFaltas call.
        Dim verificaSePDAs As Boolean = New EnsinoBasico.UtilService().VerificaSePDAsPorDisciplina(pkTurma)

        ' One output row per enrollment row, unless the class-change rule below skips it.
        For Each Row As DataRow In dtMatriculas.Rows

            Dim pkMat As Integer = Row("PK_Matricula")
            Dim pk_AlineaAverbamento As Integer = 0
            ' A null averbamento alinea becomes 0, which later means "no alinea".
            If Not Row("IDAlineaAverbamento") Is DBNull.Value Then pk_AlineaAverbamento = Row("IDAlineaAverbamento")

            ' A missing situation date defaults to 1 Jan 1900, which is earlier than any period
            ' end in the comparisons below.
            Dim DataSituacao As DateTime = DataRows.Try(Row, "DataSituacao", New DateTime(1900, 1, 1))

            Dim IDSituacao As Integer = Row("IDSituacao")

            ' An enrollment that left through a class change before the period's last day is
            ' omitted. A change dated on or after that day still gets a row.
            If IDSituacao = SituacaoMatricula.MudancaTurma AndAlso DataSituacao.Date < dtFimPeriodo.Date Then Continue For

            Dim objAluno = dicIdents(Row("IDAluno"))
            Dim objNivel = dicNomeAnos(Row("IDNivel"))
            Dim objAnoNaTurma = dicNomeAnos(Row("IDAnoNaTurma"))

            ' With ordemProcesso the first column shows the student's process number instead of
            ' the class order number. Sorting later uses the NumProcesso column in that case.
            Dim NumeroOrdem As String = If(ordemProcesso, objAluno.NumeroProcesso, DataRows.Try(Row, "NumeroOrdem", ""))
            ' Values are appended in the same order as the columns of GetDatatableStructure.
            ' LegendaNota and LegendaAlinea are left out here and filled by SetLegendas.
            Dim rowData As New List(Of String)
            rowData.Add(NumeroOrdem)
            rowData.Add(GLOBAL_.AlunoService.GetNomeAlunoFormatado(objAluno.Nome, formatoNome))
            rowData.Add(objNivel.Designacao)
            rowData.Add(objAnoNaTurma.Designacao)

            Dim sNaoAvaliacao = ""
            ' A student not subject to evaluation keeps "--" and -1 in every discipline, gets no
            ' absences counted, and has the motive as the averbamento.
            If _UtilService.TryGetValue(Of Boolean)(Row("NaoAvaliacao"), False) Then
                Dim objMotivo As New MotivoNaoSujeitoAvaliacao(_UtilService.TryGetValue(Of Integer)(Row("IDNaoAval"), 0))
                sNaoAvaliacao = objMotivo.Motivo
            End If

            'TOTAL DE FALTAS POR DISCIPLINA
            Dim FI As Integer = 0
            ' FI, FT and FJ start at zero per student. They are handed to UpdateFaltas for each
            ' discipline so the totals span all disciplines of the sheet.
            Dim FT As Integer = 0
            Dim FJ As Integer = 0

            ' Each discipline contributes a grade cell and a Positiva cell. The defaults "--" and
            ' -1 remain when no branch below changes them.
            For Each objDisc In lDisciplinas
                Dim Nota = "--"
                Dim situacao As Integer = 0
                Dim Positiva As Integer = -1

                If sNaoAvaliacao = "" Then
                    ' The line situation lookup key is "enrollment#curricular offer", for example
                    ' 120#45. The first element of the stored value is the situation code. A
                    ' missing key leaves situacao at 0.
                    Dim pkLinhaMat As String = pkMat & "#" & objDisc.Pk_OfertaCurricular
                    If dicSituacoesMat.ContainsKey(pkLinhaMat) Then situacao = dicSituacoesMat(pkLinhaMat)(0)

                    ' Legend entries are dictionary keys, so each text appears once however many
                    ' cells use it. Every entry gets weight 999.
                    If situacao = u_SituacaoDisciplina.NaoFrequenta Then
                        Nota = "NF"
                        lLegendasAlinea("NF - Não Frequenta") = 999
                    ElseIf IDSituacao = SituacaoMatricula.Transferido AndAlso DataSituacao.Date < dtFimPeriodo.Date Then
                        ' A transfer before the period's last day blanks the grade and skips
                        ' absence counting for that discipline.
                        Nota = "--"
                    Else
                        ' The literal True is passed where ListarA passes its somaFDcomFI
                        ' argument.
                        ImpressoesPautasAvaliacaoHelper.UpdateFaltas(FT, FI, FJ, comFaltasTotais, True, dtFaltas, verificaSePDAs, pkMat, objDisc.Pk_Disciplina, objDisc.Fk_GrupoOpcaoDisciplinar, dtIniPeriodo, dtFimPeriodo)
                        ' Given the current Nota and Positiva together with both legend
                        ' collections. Grade text, positive flag and any CF legend or note come
                        ' from this helper.
                        negativaCodService.Update_CF_Positiva(pkMat, objDisc.Pk_Disciplina, objDisc.Fk_GrupoOpcaoDisciplinar, objDisc.FK_TipoDisciplina, Nota, Positiva, lLegendasAlinea, lNotas)
                    End If
                End If
                ' Positiva is an Integer added to a List(Of String), relying on implicit
                ' conversion, so -1 is stored as "-1".
                rowData.Add(Nota)
                rowData.Add(Positiva)
            Next

            ' With totals, both counts are written even when zero. Otherwise FI and FJ show "--"
            ' for zero. The second column is named FT or FJ by the same flag in
            ' GetDatatableStructure.
            If comFaltasTotais Then
                rowData.Add(FI)
                rowData.Add(FT)
            Else
                rowData.Add(If(FI = 0, "--", FI))
                rowData.Add(If(FJ = 0, "--", FJ))
            End If

            Dim s As String = ""
            ' The dictionary was built from the distinct situation ids of dtMatriculas, so every
            ' row's IDSituacao has an entry.
            Dim situacaoMat As GalmelioDal.DALMISI.SituacaoMatricula = dicSituacoes.Item(IDSituacao)

            ' Active and successful enrollments leave s empty, which lets the annual branch below
            ' fill an alinea or mention.
            If IDSituacao <> SituacaoMatricula.Ativo AndAlso IDSituacao <> SituacaoMatricula.Sucesso Then
                If IDSituacao = SituacaoMatricula.RetidoFaltas Then
                    Dim a As String = situacaoMat.Abreviatura & " - " + DataSituacao.To_ddmmyyyy_ZeroPadded
                    ' Outside the annual period, a retention dated on or after dtInicioCF is
                    ' hidden. For example, with the next period starting on day 100, a retention
                    ' on day 120 shows nothing and one on day 90 shows "abbreviation - date".
                    s = If(Not isAnuais AndAlso DataSituacao >= dtInicioCF.Date, "", a)
                    ' Only reached for a visible retention and only when the caller asked for the
                    ' check. ListarB keeps the plain abbreviation text without a legend.
                    If verificaRetidoFaltas AndAlso s <> "" Then
                        'Se a data da situacao estiver entre os dois periodos prevalece o estado Anterior, para os outros momentos mantem-se RF
                        If configSEE.VerificaRF Then
                            ' Age is measured at the situation date, not today. Only students
                            ' under 18 then get the "RF - date" form and the RF legend. Older
                            ' students keep the abbreviation text with no legend entry.
                            Dim idade = New GLOBAL_.UtilService().CalculaIdade(objAluno.Nascimento, DataSituacao)
                            If idade < 18 Then
                                s = "RF - " + DataSituacao.To_ddmmyyyy_ZeroPadded
                                lLegendasAlinea("RF - Retido por Faltas") = 999
                            End If
                        Else
                            ' Without the school setting, the situation's own abbreviation and
                            ' description become the legend.
                            lLegendasAlinea(situacaoMat.Abreviatura & " - " & situacaoMat.Descricao) = 999
                        End If
                    End If

                Else
                    ' Any other non-active situation, such as a transfer, is shown with its date
                    ' at any period, and its description goes to the legend.
                    s = situacaoMat.Abreviatura & " - " & DataSituacao.To_ddmmyyyy_ZeroPadded
                    lLegendasAlinea(situacaoMat.Abreviatura & " - " & situacaoMat.Descricao) = 999
                End If

            End If

            'SO MOSTRA AVERBAMENTOS NO ULTIMO PERIODO (ALINEAS E MENCAO)
            If Trim(s) = "" AndAlso isAnuais Then
                ' Only in the annual period and only when no situation text was set. An enrollment
                ' alinea shows its value and adds "value » description" to the notes. Without one,
                ' the text comes from the enrollment mention lookup.
                If pk_AlineaAverbamento <> 0 Then
                    Dim alinea As New TabelaAvaliacaoAlinea(pk_AlineaAverbamento)
                    s = alinea.Valor
                    lNotas.Add(alinea.Valor & " » " & alinea.Descricao)
                Else
                    'Verificar o Nivel de ensino Secundário Cientifico humanistico comprofissional e obter a alinea dos mesmos
                    s = _MatriculaServiceB.ListarMencaoByIdMatricula(pkMat, pkTurma)
                End If

            End If

            ' The motive for not being evaluated overrides any situation, alinea or mention text.
            If sNaoAvaliacao <> "" Then s = sNaoAvaliacao
            rowData.Add(s)
            rowData.Add(objAluno.NumeroProcesso)
            ' The array has two fewer items than there are columns, so the legend columns start
            ' empty.
            result.Rows.Add(rowData.ToArray)

        Next

        result.AcceptChanges()
        ' Every legend weight is 999, so OrderBy, being stable, keeps the enumeration order of the
        ' dictionary.
        Dim lAlineas = lLegendasAlinea.OrderBy(Function(x) x.Value).Select(Function(x) x.Key).ToList

        'Transforma alineas com o CVALOR para Admitido_exame nas finais de Ciclo
        result = utilEB.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(result, "Averbamentos", pkTurma, lAlineas)

        'PREENCHE AVERBAMENTOS E NOTAS NA COLUNA COM AS LEGENDAS
        SetLegendas(result, lAlineas, lNotas)

        ' Alphabetical order wins. Otherwise rows sort by process number or order number to match
        ' what the first column showed.
        Dim sortBy As String = "Nome"
        If Not ordenarAlfa Then
            sortBy = If(ordemProcesso = True, "NumProcesso", "NumOrdem")
        End If

        ' Blanking happens after the legends were built, so LegendaAlinea can still list
        ' situations whose cells are now empty.
        If Not preencheAverbamento Then
            For Each r As DataRow In result.Rows
                r("Averbamentos") = ""
                r.AcceptChanges()
            Next
        End If

        ' Sorting is the last step and returns the table that reaches the caller.
        Return GLOBAL_.UtilService.SortDT(Of Integer)(result, sortBy, True)

    End Function
    ''' <summary>
    ''' Variant that ignores the enrollment date, so later enrollments are included. The order
    ''' column always shows the class order number, and names are shortened rather than formatted.
    ''' It keeps every row, including class changes, and hands the averbamento to TrataAverbamento.
    ''' </summary>
    Public Shared Function ListarA(pkTurma As Integer, lDisciplinas As List(Of DALDTOs.DTODisciplina), ordemProcesso As Boolean, _
                                  anoLectivo As Integer, ordenarAlfa As Boolean, MostrarCFNaPauta As Boolean, momentoAtivo As OrganizacaoPeriodo, comFaltasTotais As Boolean, somaFDcomFI As Boolean) As DataTable
        Dim result As DataTable = GetDatatableStructure(lDisciplinas, comFaltasTotais)
        Dim lNotas As New List(Of String)
        Dim lLegendasAlinea As New Dictionary(Of String, Integer)
        Dim _ProfessorService As New EnsinoBasico.ProfessorService
        Dim _MatriculaService As New EnsinoBasico.MatriculaService
        Dim _MatriculaServiceB As New EnsinoBasico.MatriculasNovoLayoutService
        Dim _FaltasService As New EnsinoBasico.FaltasService
        Dim _FaltasServiceB As New EnsinoBasico.FaltasServiceNovoLayout
        Dim _UtilService As New GLOBAL_.UtilService

        Dim _DadosExtraTurma As New DadosExtraTurmaService
        Dim configTurma = _DadosExtraTurma.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)
        ' Same period resolution as Listar_Implementation. An unknown Id returns the column-only
        ' table.
        momentoAtivo = configTurma.Periodos.FirstOrDefault(Function(x) x.Id = momentoAtivo.Id)

        If momentoAtivo Is Nothing Then Return result


        Dim dtIniPeriodo As DateTime = momentoAtivo.Inicio
        Dim dtFimPeriodo As DateTime = momentoAtivo.Fim
        ' The RF cut-off here is the active period's end rather than the next period's start.
        Dim dtInicioCF = dtFimPeriodo

        'Verifica se as FJ / FT são registadas por momento ou valor global
        Dim isAulasFaltasPorPeriodo = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(configTurma.IdOrganizacao)
        ' Same rule as the other path: with yearly absence totals, the window starts at the
        ' earliest non-intercalar period and requires at least one to exist.
        If Not isAulasFaltasPorPeriodo Then
            'Quando o total de aulas e faltas é registado 1 x por ano, o periodo de pesquisa de faltas deve nao estar limitado ao momento ativo
            dtIniPeriodo = configTurma.Periodos.FindAll(Function(x) Not x.Intercalar).Min(Function(x) x.Inicio)
        End If

        Dim objTurma = New Turma(pkTurma)
        Dim pkAno = objTurma.Fk_Ano
        ' Grouped per enrollment, student, order, class, level, year, evaluation flags and alinea.
        ' Situation id uses Min and situation date uses Max, so rows that differ only in those two
        ' fields merge into one.
        Dim dtMatriculas As DataTable = DB.Select(New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", SubSonic.AggregateFunction.GroupBy),
        New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
        New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.Min),
            New SubSonic.Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", SubSonic.AggregateFunction.Max),
        New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Matricula.Fk_NivelColumn, "IDNivel", SubSonic.AggregateFunction.GroupBy),
        New SubSonic.Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", SubSonic.AggregateFunction.GroupBy),
            New SubSonic.Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Matricula.Fk_AlineaAverbamentoColumn, "IDAlineaAverbamento", SubSonic.AggregateFunction.GroupBy)
        ).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0)

        ' The distinct keys feed the same bulk preloads as in Listar_Implementation.
        Dim lMatriculas As List(Of Integer) = dtMatriculas.Distinct("PK_Matricula")

        Dim lPKs_Disc = lDisciplinas.Select(Function(x) x.Pk_OfertaCurricular).ToList

        Dim lPKsDisciplina = lDisciplinas.Select(Function(x) x.Pk_Disciplina).ToList()

        'Preload of NomeAnos to process
        Dim dicNomeAnos = _UtilService.DaListaNomeAnoEscolar(dtMatriculas.Distinct("IDAnoNaTurma").Concat(dtMatriculas.Distinct("IDNivel")).ToList)

        'Preload of idents to process
        Dim dicIdents = EnsinoBasico.UtilService.DaIdentAlunos(dtMatriculas.Distinct("IDAluno"))

        'Dic pk_linha das matriculas
        Dim dicSituacoesMat = _MatriculaServiceB.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lPKs_Disc, 1)

        Dim dicSituacoes As Dictionary(Of Integer, GalmelioDal.DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dtMatriculas.Distinct("IDSituacao"))
        Dim dtFaltas As DataTable = _FaltasServiceB.DaListaNumeroFaltasPorPeriodo(lMatriculas, dtIniPeriodo, dtFimPeriodo, lPKsDisciplina, momentoAtivo.PeriodoClassico, False, False)
        Dim negativaCodService As ImpressoesPautasAvaliacaoHelper = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, lDisciplinas, lMatriculas, momentoAtivo.Id, anoLectivo)

        Dim configSEE As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

        Dim verificaSePDAs As Boolean = New EnsinoBasico.UtilService().VerificaSePDAsPorDisciplina(pkTurma)

        ' There is no class-change skip here, so every grouped enrollment yields a row.
        For Each Row As DataRow In dtMatriculas.Rows
            Dim pkMat As Integer = Row("PK_Matricula")
            Dim pk_AlineaAverbamento As Integer = 0
            If Not Row("IDAlineaAverbamento") Is DBNull.Value Then pk_AlineaAverbamento = Row("IDAlineaAverbamento")
            Dim objAluno = dicIdents(Row("IDAluno"))
            Dim objNivel = dicNomeAnos(Row("IDNivel"))
            Dim objAnoNaTurma = dicNomeAnos(Row("IDAnoNaTurma"))
            Dim rowData As New List(Of String)
            ' A null order number becomes an empty string. ordemProcesso only affects sorting in
            ' this method.
            rowData.Add(_UtilService.TryGetValue(Of String)(Row("NumeroOrdem"), ""))
            rowData.Add(_UtilService.ReduzNomeEColocaPriLetraMaiuscula(objAluno.Nome))
            rowData.Add(objNivel.Designacao)
            rowData.Add(objAnoNaTurma.Designacao)
            Dim sNaoAvaliacao = ""
            If _UtilService.TryGetValue(Of Boolean)(Row("NaoAvaliacao"), False) Then
                Dim objMotivo As New MotivoNaoSujeitoAvaliacao(_UtilService.TryGetValue(Of Integer)(Row("IDNaoAval"), 0))
                sNaoAvaliacao = objMotivo.Motivo
            End If

            'TOTAL DE FALTAS POR DISCIPLINA
            Dim FI As Integer = 0
            Dim FT As Integer = 0
            Dim FJ As Integer = 0

            For Each objDisc In lDisciplinas
                Dim Nota = "--"
                Dim situacao As Integer = 0
                Dim Positiva As Integer = -1

                ' Same per-discipline rules as Listar_Implementation, except that no transfer
                ' check blanks the grade.
                If sNaoAvaliacao = "" Then
                    Dim pkLinhaMat As String = pkMat & "#" & objDisc.Pk_OfertaCurricular
                    If dicSituacoesMat.ContainsKey(pkLinhaMat) Then situacao = dicSituacoesMat(pkLinhaMat)(0)

                    If situacao = u_SituacaoDisciplina.NaoFrequenta Then
                        Nota = "NF"
                        lLegendasAlinea("NF - Não Frequenta") = 999
                    Else
                        ' somaFDcomFI comes from the caller instead of being fixed to True.
                        ImpressoesPautasAvaliacaoHelper.UpdateFaltas(FT, FI, FJ, comFaltasTotais, somaFDcomFI, dtFaltas, verificaSePDAs, pkMat, objDisc.Pk_Disciplina, objDisc.Fk_GrupoOpcaoDisciplinar, dtIniPeriodo, dtFimPeriodo)
                        negativaCodService.Update_CF_Positiva(pkMat, objDisc.Pk_Disciplina, objDisc.Fk_GrupoOpcaoDisciplinar, objDisc.FK_TipoDisciplina, Nota, Positiva, lLegendasAlinea, lNotas)
                    End If

                End If

                rowData.Add(Nota)
                rowData.Add(Positiva.ToString)
            Next

            ' Same absence layout as the other path, tied to comFaltasTotais in
            ' GetDatatableStructure.
            If comFaltasTotais Then
                rowData.Add(FI)
                rowData.Add(FT)
            Else
                rowData.Add(If(FI = 0, "--", FI))
                rowData.Add(If(FJ = 0, "--", FJ))
            End If

            ' Read after the grade loop and defaulted to 1 Jan 1900 when null. A null situation id
            ' becomes 0 in the next call.
            Dim DataSituacao As DateTime = DataRows.Try(Row, "DataSituacao", New DateTime(1900, 1, 1))


            Dim sAverbamento = ""
            ' The not-evaluated motive, situation, RF school setting, period dates, birth date and
            ' situation dictionary all go to TrataAverbamento, which also receives the legend
            ' dictionary.
            sAverbamento = ImpressoesPautasAvaliacaoHelper.TrataAverbamento(sNaoAvaliacao, DataRows.Try(Row, "IDSituacao", 0), DataSituacao, configSEE.VerificaRF, dtFimPeriodo, dtInicioCF, False, objAluno.Nascimento, dicSituacoes, lLegendasAlinea)

            rowData.Add(sAverbamento)

            rowData.Add(objAluno.NumeroProcesso)

            ' As in the other path, the legend columns are filled afterwards by SetLegendas.
            result.Rows.Add(rowData.ToArray)
        Next

        result.AcceptChanges()
        Dim utilEB As New EnsinoBasico.UtilService

        'SET LEGENDAS NOTAS E SITUACOES
        Dim lNotasAVR As List(Of String) = lLegendasAlinea.OrderBy(Function(x) x.Value).Select(Function(x) x.Key).ToList

        'PREENCHE AVERBAMENTOS E NOTAS NA COLUNA COM AS LEGENDAS
        SetLegendas(result, lNotasAVR, lNotas)
        ' Unlike Listar_Implementation, the averbamento column is never cleared and no final-cycle
        ' rewrite is applied.
        result.AcceptChanges()

        ' Same sort rule as the other path.
        Dim sortBy As String = "Nome"
        If Not ordenarAlfa Then
            sortBy = If(ordemProcesso = True, "NumProcesso", "NumOrdem")
        End If

        Return GLOBAL_.UtilService.SortDT(Of Integer)(result, sortBy, True)
    End Function

    ''' <summary>
    ''' The first list fills LegendaNota and the second fills LegendaAlinea. Both callers pass the
    ''' situation legends first and the grade notes second. Each row gets the same two texts.
    ''' </summary>
    Private Shared Sub SetLegendas(ByRef result As DataTable, lNotas As List(Of String), lAlineas As List(Of String))
        ' Duplicates are dropped before joining with "; ", so a note added by several students
        ' appears once. An empty list yields an empty string.
        Dim sLegendaNotas As String = String.Join("; ", lNotas.Distinct)
        Dim sLegendaAlinea As String = String.Join("; ", lAlineas.Distinct)

        'PREENCHE AVERBAMENTOS E NOTAS NA COLUNA COM AS LEGENDAS
        For Each r As DataRow In result.Rows
            ' Every row carries the full legend, so whichever row is rendered last still has it.
            r("LegendaNota") = sLegendaNotas
            r("LegendaAlinea") = sLegendaAlinea
            r.AcceptChanges()
        Next
        ' Accepting changes leaves the table with no pending edits before it is returned to the
        ' caller.
        result.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Every column is typed String, including the counts and the Positiva flags. Callers rely on
    ''' this exact order when adding rows as arrays.
    ''' </summary>
    Private Shared Function GetDatatableStructure(lDisciplinas As List(Of DALDTOs.DTODisciplina), comFaltasTotais As Boolean) As DataTable
        Dim result As New DataTable

        result.Columns.Add("NumOrdem", GetType(String))
        result.Columns.Add("Nome", GetType(String))
        result.Columns.Add("Nivel", GetType(String))
        result.Columns.Add("Ano", GetType(String))

        ' Columns are numbered from 1 in discipline list order. For example, three disciplines
        ' give CF1, Positiva1, CF2, Positiva2, CF3, Positiva3. An empty list gives none.
        For i As Integer = 1 To lDisciplinas.Count
            result.Columns.Add("CF" & i, GetType(String))
            result.Columns.Add("Positiva" & i, GetType(String))
        Next

        result.Columns.Add("FI", GetType(String))
        ' The second absence column is named FT or FJ by the same flag the callers use when
        ' writing its value.
        result.Columns.Add(If(comFaltasTotais, "FT", "FJ"), GetType(String))
        result.Columns.Add("Averbamentos", GetType(String))
        result.Columns.Add("NumProcesso", GetType(String))

        ' These last two columns are not part of rowData and are written only by SetLegendas.
        result.Columns.Add("LegendaNota", GetType(String))
        result.Columns.Add("LegendaAlinea", GetType(String))

        Return result
    End Function

   
End Class
End Namespace
