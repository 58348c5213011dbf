' Builds the data source for a class report of final grades with absence totals. Each enrolment of
' the class becomes one row, with one grade and positive-flag column pair per chosen subject, two
' absence totals, a remarks column and the process number. Enrolments are loaded first. Subject
' situations, absences, grades and student identities are then fetched in bulk and looked up while
' each row is assembled in column order. Legend texts for non-numeric grades and items are
' collected across all rows and written into every row at the end, before the remarks column is
' optionally cleared and the table sorted.
Imports TalroZo.GLOBAL_
Imports System.Linq
Imports System.Data
Imports Ionic.Zip
Imports System.Security.Cryptography
Imports MilaLia.Reporting
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.Impressao
Imports SubSonic


Namespace EnsinoBasico
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Rows are filled positionally, so listaDisciplinas fixes both the number of CF/Positiva
    ''' column pairs and the order in which each row fills them; the two loops over it must stay
    ''' aligned. periodo decides how the remarks are built, since only period 3 adds items or
    ''' mentions. maxDataSituacaoEF is the cut-off date for situation 4 in periods 1 and 2.
    ''' </summary>
    Function ImprimirMapa013bComFaltasTotais(pkTurma As Integer, periodo As Integer, dataInicio As Date, dataTermo As Date, maxDataSituacaoEF As Date, listaDisciplinas As List(Of DTODisciplina), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, nomeAbreviado As Boolean, preencheAverbamentos As Boolean, MostraCFPauta As Boolean) As DataTable

        ' Item legend texts from every student; duplicates are allowed here and removed by
        ' Distinct when the legend is joined.
        Dim listaTextoLegendaAlineaAvaliacao As New List(Of String)
        ' Legend entries for non-numeric grades and "NF", keyed by display text with a sort order
        ' as value; setting an existing key overwrites it instead of adding a duplicate.
        Dim ht_GroupHead As New Dictionary(Of String, Integer)

        '-- Services
        Dim PServ As New ProfessorService
        Dim MServ As New MatriculaService
        Dim MServNovoLayout As New MatriculasNovoLayoutService
        Dim FServ As New FaltasService
        Dim FServNovoLayout = New FaltasServiceNovoLayout

        Dim utilServ As New GLOBAL_.UtilService
        Dim idAno As Integer = (New TurmaService).DaIDAnoPeloIDTurma(pkTurma)
        '-- End of Services

        '-- Cria a datatable-fonte
        Dim fonte As New DataTable
        fonte.Columns.Add("NumOrdem", GetType(String))
        fonte.Columns.Add("Nome", GetType(String))
        fonte.Columns.Add("Nivel", GetType(String))
        fonte.Columns.Add("Ano", GetType(String))

        ' Pairs are numbered from 1 and interleaved, so three subjects give CF1, Positiva1, CF2,
        ' Positiva2, CF3, Positiva3 before FI.
        Dim cont As Integer = listaDisciplinas.Count
        For i As Integer = 1 To cont
            fonte.Columns.Add("CF" & i, GetType(String))
            fonte.Columns.Add("Positiva" & i, GetType(String))
        Next

        ' FI receives the type-1 absence total and FT the broader total, matching the two values
        ' appended to each row after the subject loop.
        fonte.Columns.Add("FI", GetType(String))
        fonte.Columns.Add("FT", GetType(String))
        fonte.Columns.Add("Averbamentos", GetType(String))
        fonte.Columns.Add("NumProcesso", GetType(String))

        fonte.AcceptChanges()
        '-- Fim - Cria a datatable-fonte

        '--1-- Dados Gerais

        '-- Lista de Matrículas de Alunos válidos
        Dim dtMatriculas As DataTable = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                                                  New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                                  New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                                                  New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Min),
                                                  New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max),
                                                  New Aggregate(Matricula.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                                  New Aggregate(Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy),
                                                  New Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy),
                                                  New Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy),
                                                  New Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy),
                                                  New Aggregate(Matricula.Fk_AlineaAverbamentoColumn, "IDAlineaAverbamento", AggregateFunction.GroupBy)
                                                  ).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                                  .And(Matricula.Columns.DataMatricula).IsLessThanOrEqualTo(dataTermo) _
                                                  .And(Matricula.Columns.Fk_Nivel).IsEqualTo(8) _
                                                  .ExecuteDataSet.Tables(0)

        ' The query above groups per enrolment, keeping the lowest situation id and the latest
        ' situation date. Only enrolments of this class dated on or before dataTermo with level 8
        ' are included. These enrolment ids drive every bulk lookup below.
        Dim listaMatriculas As List(Of Integer) = Extensions.Data.DataTables.Distinct(Of Integer)(dtMatriculas, "PK_Matricula")

        '-- Lista de ofertas curriculares e disciplinas
        Dim listaOfertas As New List(Of Integer)
        Dim listaDisciplinas_ As New List(Of Integer)
        ' Two parallel id lists: offering ids key the subject-situation lookup, while subject ids
        ' filter the absence and grade queries.
        For Each disc In listaDisciplinas
            listaOfertas.Add(disc.Pk_OfertaCurricular)
            listaDisciplinas_.Add(disc.Pk_Disciplina)
        Next

        '-- Lista de ident_anosnaTurma
        Dim lstIDAno = Extensions.Data.DataTables.Distinct(dtMatriculas, "IDAnoNaTurma").Concat(Extensions.Data.DataTables.Distinct(dtMatriculas, "IDNivel")).ToList
        ' Year-in-class ids and level ids are concatenated into one list, so a single dictionary
        ' resolves both the Nivel and the Ano designation of each row.
        Dim hshAnosNaTurmaIdent As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = utilServ.DaListaNomeAnoEscolar(lstIDAno)

        '-- Lista de ident_alunos
        Dim lstIDAluno = Extensions.Data.DataTables.Distinct(dtMatriculas, "IDAluno")
        Dim hshIdentAlunos = UtilService.DaIdentAlunos(lstIDAluno)

        '-- Lista de Ofertas pela Situação da Linha de Matrícula
        Dim ht_Ofertas = MServNovoLayout.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(listaMatriculas, listaOfertas, 1)

        '-- Lista de Numero de faltas de disciplinas e Nota de préescolar ou 1c do EB
        Dim dtFaltas As DataTable = FServNovoLayout.DaListaNumeroFaltasPorPeriodo(listaMatriculas, dataInicio, dataTermo, listaDisciplinas_, periodo, False, False)

        ' Grade and item rows for all enrolments and subjects of the period, later filtered per
        ' enrolment and subject with the same expression used for absences.
        Dim dtNotasFaltas As DataTable = MServNovoLayout.DaListaNotasEAlineasPorMatriculasEDisciplinas(listaDisciplinas_, listaMatriculas, periodo)

        '-- LIsta de Motivos da situação da Matricula
        Dim ht_Situacoes = UtilService.HashSituacao(Extensions.Data.DataTables.Distinct(dtMatriculas, "IDSituacao"))

        'Prepara turma para Processamento
        '---- Determina se pda/disciplina
        Dim pdaPorDisciplina As Boolean = (New UtilService).VerificaSePDAsPorDisciplina(pkTurma)

        '--2-- Percorre Dados Gerais / Alunos e preenche dt
        For Each rLinhaMatricula As DataRow In dtMatriculas.Rows

            Dim nota As String
            Dim pos As Integer
            Dim msgNaoFrequenta As String = ""

            '-- Obtem Dados Aluno
            Dim idmatricula As Integer
            Dim pkAluno As Integer

            Dim averbada As Integer = 0
            idmatricula = CInt(rLinhaMatricula("PK_Matricula"))

            ' A null item id leaves averbada at 0, which period 3 treats as "no item" and falls
            ' back to the mention.
            If Not rLinhaMatricula("IDAlineaAverbamento") Is DBNull.Value Then
                averbada = CInt(rLinhaMatricula("IDAlineaAverbamento"))
            End If

            pkAluno = CInt(rLinhaMatricula("IDAluno"))

            Dim identAluno As DALIDENT.IdentAluno = hshIdentAlunos(pkAluno)
            Dim RNivel As DALIDENT.NomeAnoEscolar = hshAnosNaTurmaIdent(CInt(rLinhaMatricula("IDNivel")))
            ' Both lookups index a dictionary built from the IDAnoNaTurma and IDNivel values; an
            ' id with no school-year record throws KeyNotFoundException.
            Dim RAno As DALIDENT.NomeAnoEscolar = hshAnosNaTurmaIdent(CInt(rLinhaMatricula("IDAnoNaTurma")))

            '-- Cria dataRow para DT Processamento
            Dim rProc As List(Of String) = New List(Of String)
            ' The order of these Add calls must match the column order of fonte, because the row
            ' is added from this list by position.
            rProc.Add(CStr(rLinhaMatricula("NumeroOrdem")))
            rProc.Add(If(nomeAbreviado, utilServ.ReduzNomeEColocaPriLetraMaiuscula(identAluno.Nome), identAluno.Nome))
            rProc.Add(RNivel.Designacao)
            rProc.Add(RAno.Designacao)

            msgNaoFrequenta = ""
            ' A student not subject to evaluation gets a reason text. That text leaves every
            ' subject at "--" with flag 0, keeps both absence totals at 0, and later replaces the
            ' remarks.
            If Extensions.Data.DataRows.Try(rLinhaMatricula, "NaoAvaliacao", False) Then
                Dim MNAvaliacao = New MotivoNaoSujeitoAvaliacao(CInt(rLinhaMatricula("IDNaoAval")))
                msgNaoFrequenta = MNAvaliacao.Motivo
            End If

            ' Reset per student; totFaltasTotais counts only absence type 1, while totFaltas
            ' counts a wider set of rows.
            Dim totFaltas As Integer = 0
            Dim totFaltasTotais As Integer = 0

            '-- Cahces de turma/disciplina
            For Each rprof As DTODisciplina In listaDisciplinas
                ' Per-subject defaults kept when no grade or item row matches or the subject is
                ' not attended.
                Dim semaval As String = "--"
                Dim pos_ As Integer = 0
                pos = 0

                '-- Verifica se falta Preencher
                If msgNaoFrequenta = "" Then

                    Dim keyKey As String = CStr(idmatricula) & "#" & rprof.Pk_OfertaCurricular
                    ' The situation lookup is keyed "enrolment#offering", e.g. "123#45"; the first
                    ' element of the stored value is the situation code, and pos_ stays 0 when the
                    ' key is absent.
                    If ht_Ofertas.ContainsKey(keyKey) Then pos_ = CType(ht_Ofertas(keyKey)(0), Integer)
                    If pos_ = 5 Then '-- NÃO FREQUENTA
                        semaval = "NF"
                        ' 999 places the NF entry after legend entries with lower order values
                        ' when the legend is sorted.
                        ht_GroupHead("NF - Não Frequenta") = 999
                    Else

                        ' One filter expression serves both the absence and the grade tables; the
                        ' ids are concatenated directly into the DataTable.Select syntax.
                        Dim where = "Fk_Matricula = " & idmatricula & " AND " &
                                    "Fk_Disciplina = " & rprof.Pk_Disciplina & " AND " &
                                    "Fk_GrupoOpcaoDisciplinar = " & rprof.Fk_GrupoOpcaoDisciplinar

                        '-- Caso PDA por disciplina
                        If pdaPorDisciplina Then
                            ' With absences recorded per subject, both totals accumulate over
                            ' every attended subject of the student.
                            totFaltasTotais += dtFaltas.Select(where & " AND Fk_TipoFalta = 1").Sum(Function(x) Extensions.Data.DataRows.Try(x, "Faltas", 0))
                            totFaltas += dtFaltas.Select(where).Sum(Function(x) Extensions.Data.DataRows.Try(x, "Faltas", 0))

                        ElseIf (totFaltas = 0 AndAlso totFaltasTotais = 0) Then

                            ' Otherwise totals come from the per-day query for the whole enrolment
                            ' and are assigned, not added. A later subject repeats the call only
                            ' while both totals are still zero.
                            Dim dtNumFaltas As DataTable = FServNovoLayout.DaNumeroDiasFaltasPrePriCiclo(idmatricula, dataInicio, dataTermo, False)
                            totFaltas = dtNumFaltas.Select("FK_TipoFalta > 0").Sum(Function(x) CInt(x("Faltas")))
                            totFaltasTotais = dtNumFaltas.Select("FK_TipoFalta = 1").Sum(Function(x) CInt(x("Faltas")))
                        End If

                        ' When several rows match, the last one processed decides semaval and pos.
                        Dim notasAlineas = dtNotasFaltas.Select(where)
                        For Each rNota In notasAlineas
                            nota = Extensions.Data.DataRows.Try(rNota, "ValorNota")
                            Dim alinea_ = Extensions.Data.DataRows.Try(rNota, "Fk_Alinea", 0)

                            ' A grade takes precedence; the item is used only when ValorNota is
                            ' empty and Fk_Alinea is non-zero.
                            If nota <> "" Then 'Ver Notas

                                Dim valornota As String = Extensions.Data.DataRows.Try(rNota, "ValorNota")
                                Dim notaint As String = Extensions.Data.DataRows.Try(rNota, "DescricaoNota")

                                semaval = valornota
                                ' Positiva becomes "1" when NotaPositiva is true and "0"
                                ' otherwise, including when the field is missing.
                                pos = If(Extensions.Data.DataRows.Try(Of Boolean)(rNota, "NotaPositiva", False), 1, 0)

                                ' Only non-numeric grades reach the legend, with OrdemNota as
                                ' their sort value; numeric grades need no explanation.
                                If Not IsNumeric(valornota) Then ht_GroupHead(valornota & " - " & notaint) = Extensions.Data.DataRows.Try(rNota, "OrdemNota", 0)
                            ElseIf alinea_ <> 0 Then
                                Dim alinea As String = CStr(rNota("ValorAlinea"))
                                Dim alineadescricao As String = CStr(rNota("DescricaoAlinea"))
                                semaval = alinea
                                pos = If(Extensions.Data.DataRows.Try(Of Boolean)(rNota, "NotaPositiva", False), 1, 0)
                                listaTextoLegendaAlineaAvaliacao.Add(alinea & " » " & alineadescricao)
                            End If
                        Next
                    End If
                End If

                '-- Adiciona numa tabela temporaria
                rProc.Add(semaval)
                rProc.Add(pos.ToString)
            Next

            ' Appended after all subject pairs, in the FI then FT column order.
            rProc.Add(CStr(totFaltasTotais))
            rProc.Add(CStr(totFaltas))

            ' A missing situation date falls back to a fixed early date so the comparisons below
            ' still work.
            Dim dtSit As Date = Extensions.Data.DataRows.Try(Of Date)(rLinhaMatricula, "DataSituacao", New Date(1900, 1, 1))
            Dim dataom As String = ""
            Dim situacao As Integer = CInt(rLinhaMatricula("IDSituacao"))
            Dim mot As DALMISI.SituacaoMatricula = ht_Situacoes(situacao)
            ' Situations 1 and 6 leave the remarks empty here; situation 4 depends on the period;
            ' any other situation shows its abbreviation and the zero-padded date.
            If situacao <> 1 AndAlso Not situacao = 6 Then
                If situacao = 4 Then
                    Dim lDataMotivo As String = mot.Abreviatura & " - " & Extensions.Dates.To_ddmmyyyy_ZeroPadded(dtSit)
                    Select Case periodo
                        Case 1
                            ' For example, in period 1 or 2 a situation-4 date before
                            ' maxDataSituacaoEF yields "abbreviation - dd/mm/yyyy", while a date
                            ' on or after it yields empty remarks; a period outside 1 to 3 also
                            ' leaves them empty.
                            dataom = If(dtSit < maxDataSituacaoEF, lDataMotivo, "")
                        Case 2
                            dataom = If(dtSit < maxDataSituacaoEF, lDataMotivo, "")
                        Case 3
                            dataom = lDataMotivo
                    End Select
                Else
                    dataom = mot.Abreviatura & " - " & Extensions.Dates.To_ddmmyyyy_ZeroPadded(dtSit)
                End If
            End If

            ' Only in period 3 and only when no situation text was produced: the enrolment's item
            ' value is shown and added to the legend, otherwise the mention listed for the
            ' enrolment.
            If Trim(dataom) = "" AndAlso periodo = 3 Then
                If averbada <> 0 Then
                    Dim mAlineaAverba As New TabelaAvaliacaoAlinea(averbada)
                    dataom = mAlineaAverba.Valor
                    listaTextoLegendaAlineaAvaliacao.Add(mAlineaAverba.Valor & " » " & mAlineaAverba.Descricao)
                Else
                    dataom = MServNovoLayout.ListarMencaoByIdMatricula(idmatricula, pkTurma)
                End If
            End If

            '-- Verificar Não Frequenta
            If msgNaoFrequenta <> "" Then
                ' The not-evaluated reason overrides any situation, item or mention text set
                ' above.
                dataom = msgNaoFrequenta
            End If

            rProc.Add(dataom)
            rProc.Add(CStr(identAluno.NumeroProcesso))
            fonte.Rows.Add(rProc.ToArray)
        Next 'Matriculas

        fonte.AcceptChanges()

        Dim utilServBasico As New UtilService

        ' Legend keys in ascending order of their sort value, so "NF" with 999 comes after
        ' lower-ordered grades.
        Dim lstLegendGroupHead As List(Of String) = (From x In ht_GroupHead Order By x.Value Select x.Key).ToList
        ' The returned table replaces fonte; the call receives the remarks column name, the class
        ' and the ordered legend keys.
        fonte = utilServBasico.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(fonte, "Averbamentos", pkTurma, lstLegendGroupHead)

        ' Legend columns are added after all rows exist, so the loop below writes the same joined
        ' text into every row.
        fonte.Columns.Add("LegendaNota", GetType(String))
        fonte.Columns.Add("LegendaAlinea", GetType(String))

        Dim legendNota = String.Join("; ", lstLegendGroupHead.Distinct())
        Dim legendAlinea = String.Join("; ", listaTextoLegendaAlineaAvaliacao.Distinct())

        For Each dr As DataRow In fonte.Rows
            dr("LegendaNota") = legendNota
            dr("LegendaAlinea") = legendAlinea
            ' Accepting changes per row and on the table keeps every row in the unchanged state
            ' for the caller.
            dr.AcceptChanges()
        Next

        fonte.AcceptChanges()

        ' The sort column is Nome when ordenarAlfa is set, otherwise NumProcesso or NumOrdem
        ' depending on ordemProcesso.
        Dim orderBy As String = "Nome"
        If Not ordenarAlfa Then
            orderBy = If(ordemProcesso, "NumProcesso", "NumOrdem")
        End If


        ' Clearing happens after the legends are built, so item texts collected from the remarks
        ' still appear in LegendaAlinea when the column is blanked.
        If Not preencheAverbamentos Then
            For Each dr As DataRow In fonte.Rows
                dr("Averbamentos") = ""
                dr.AcceptChanges()
            Next
        End If

        Return GLOBAL_.UtilService.SortDT(Of Integer)(fonte, orderBy, True)
    End Function

    Public Function ImprimirMapa031ExFaltas(pkTurma As Integer, lDisciplinas As IEnumerable(Of DTODisciplinasTurma), ordemProcesso As Boolean, faltasPorPeriodo As Boolean, anoLectivo As Integer, lDatasPeriodo As List(Of Date), ordenarAlfa As Boolean, dadosTrancados As Boolean, acores As Boolean, apenas4Nivel As Boolean, formatoNome As FormatoNomeAluno) As System.Data.DataTable
        ' Resolves the period dates for the class from lDatasPeriodo and faltasPorPeriodo, passing
        ' 3, then forwards them with the remaining arguments unchanged to the overload taking
        ' explicit dates.
        Dim dadosPeriodo As DadosPeriodoParaPautas = Helper.GetDatasSemestresOuPeriodos(pkTurma, 3, lDatasPeriodo, faltasPorPeriodo)
        Return ImprimirMapa031ExFaltas(pkTurma, dadosPeriodo.DataInicioPeriodo, dadosPeriodo.DataInicio, dadosPeriodo.DataTermo, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, dadosTrancados, acores, apenas4Nivel, formatoNome)
    End Function

End Class
End Namespace
