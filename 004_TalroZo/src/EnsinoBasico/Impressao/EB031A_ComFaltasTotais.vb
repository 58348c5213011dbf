' Builds a grade-sheet DataTable for one class and one term, with a row per enrolment and, for
' each subject, unjustified and total absence counts, the grade or letter shown and a pass flag.
' Enrolment rows are read once from the database up to the term's end date, and the absence,
' grade, situation and name lookups are then fetched in bulk for all of those enrolments. The
' per-row loop fills the values and also gathers legend entries into two collections shared across
' all rows. Only after every row exists are the legend strings written into every row, zero counts
' blanked, annotations optionally cleared and the table sorted.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_
Imports System.Linq
Imports MilaLia.Core.Extensions.Dates
Imports InovarDal.DALMISI
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports System.Data.SqlClient
Imports InovarDal
Imports MilaLia.Core

Namespace EnsinoBasico.Impressao
Public Class EB031A_ComFaltasTotais

#Region " Pauta com Faltas Resumidas "

    ''' <summary>
    ''' lDatasPeriodo is read as three start/end pairs, indexes 0 to 5, so it needs at least six
    ''' dates. periodo is expected to be 1, 2 or 3, since only those values set dataFim and pick the
    ''' dates used throughout. lDisciplinas fixes both the number of per-subject column groups and
    ''' their order.
    ''' </summary>
    Public Function Listar(ByVal pkTurma As Int32,
                           ByVal periodo As Integer,
                           ByVal lDisciplinas As IEnumerable(Of TalroZo.DALDTOs.DTODisciplinasTurma),
                           ByVal ordemProcesso As Boolean,
                           ByVal faltasPorPeriodo As Boolean,
                           ByVal anoLectivo As Integer,
                           ByVal lDatasPeriodo As List(Of Date),
                           ByVal ordenarAlfa As Boolean,
                           ByVal dadosTrancados As Boolean,
                           ByVal formatoNome As FormatoNomeAluno,
                           ByVal preencherAverbamentos As Boolean) As DataTable

        'instâncias de classes
        Dim u As New GLOBAL_.UtilService
        Dim mServ As New MatriculasNovoLayoutService
        Dim faltasData As New FaltasServiceNovoLayout
        Dim uServ As New UtilService
        Dim mtServ As New MatriculaService

        'variáveis auxiliares
        Dim lAlineaNotasIntercalares As New List(Of String)
        Dim dictAlineasNotas As New Dictionary(Of String, Integer)
        Dim lEstadosLegenda As New List(Of Integer)

        'inicialização de variáveis auxiliares
        Dim dataInicio As Date = lDatasPeriodo(0)
        Dim dataFim As Date

        ' With faltasPorPeriodo the window covers just the chosen term, otherwise it runs from the
        ' first term's start. For periodo = 2, the first case gives lDatasPeriodo(2) to
        ' lDatasPeriodo(3) and the second gives lDatasPeriodo(0) to lDatasPeriodo(3).
        If faltasPorPeriodo = True Then
            Select Case periodo
                Case 1 : dataFim = lDatasPeriodo(1)
                Case 2 : dataInicio = lDatasPeriodo(2) : dataFim = lDatasPeriodo(3)
                Case 3 : dataInicio = lDatasPeriodo(4) : dataFim = lDatasPeriodo(5)
            End Select
        Else
            Select Case periodo
                Case 1 : dataFim = lDatasPeriodo.Item(1)
                Case 2 : dataFim = lDatasPeriodo.Item(3)
                Case 3 : dataFim = lDatasPeriodo.Item(5)
            End Select
        End If

        'tabela resultado
        Dim dtResult As New DataTable
        dtResult.Columns.Add("Num_Matricula", GetType(String))
        dtResult.Columns.Add("Nome", GetType(String))

        Dim dtMatriculas As DataTable
        Dim lAlunos As List(Of Integer)
        Dim nDisciplinas As Integer = lDisciplinas.Count()
        Dim lDisciplinasFkOC As IEnumerable(Of Integer)
        Dim lDisciplinasPk As IEnumerable(Of Integer)
        Dim dtNotas As DataTable

        ' Each subject w adds FI, FT, NV and Positiva columns in that order. The values added per
        ' subject further down must follow this exact order, because rows are added positionally
        ' from an array.
        For w As Integer = 1 To nDisciplinas
            dtResult.Columns.Add("FI" & w, GetType(String))
            dtResult.Columns.Add("FT" & w, GetType(String))
            dtResult.Columns.Add("NV" & w, GetType(String))
            dtResult.Columns.Add("Positiva" & w, GetType(Integer))
        Next
        dtResult.Columns.Add("Averbamentos", GetType(String))
        dtResult.Columns.Add("Num_Processo", GetType(String))
        dtResult.Columns.Add("Alineas", GetType(String))
        dtResult.Columns.Add("LegendaNotas", GetType(String))
        dtResult.Columns.Add("NomeCompleto", GetType(String))

        dtResult.AcceptChanges()

        'ia buscar todas as matriculas onde o aluno estava matriculado com data <= ao periodo requerido. Trabalha na tabela C_Mtr
        dtMatriculas = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, DB.Select(Matricula.Pk_MatriculaColumn.Group("PK_Matricula"),
                                                                                                            Matricula.Fk_AlunoColumn.Group("IDAluno"),
                                                                                                            Matricula.NumeroOrdemTurmaColumn.Group("NumeroOrdem"),
                                                                                                            Matricula.Fk_SituacaoDaMatriculaColumn.Min("IDSituacao"),
                                                                                                            Matricula.DataSituacaoDaMatriculaColumn.Max("DataSituacao"),
                                                                                                            Matricula.Fk_TurmaColumn.Group(""),
                                                                                                            Matricula.Fk_NivelColumn.Group("IDNivel"),
                                                                                                            Matricula.Fk_AnoNaTurmaColumn.Group("IDAnoNaTurma"),
                                                                                                            Matricula.NaoSujeitoAvaliacaoColumn.Group("NaoAvaliacao"),
                                                                                                            Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn.Group("IDNaoAval"),
                                                                                                            Matricula.Fk_AlineaAverbamentoColumn.Group("IDAlineaAverbamento"),
                                                                                                            Matricula.DataMatriculaColumn.Group(""),
                                                                                                            Matricula.AlunoPIEFColumn.Group("PIEF"),
                                                                                                            Matricula.DataConclusaoPIEFColumn.Group("DataConclusaoPIEF")).From(Matricula.Schema).BuildSqlStatement _
                                                                                                            & " HAVING " & Matricula.Columns.Fk_Turma & " = @pkTurma AND " & u.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo"),
                                                                                                            SQL.Parameter("pkTurma", pkTurma),
                                                                    New SqlParameter() {SQL.Parameter("dataTermo", dataFim.Date)})

        ' Holds the distinct PK_Matricula values, so every bulk service call below is keyed by
        ' enrolment, not by student.
        lAlunos = dtMatriculas.Distinct("PK_Matricula")

        lDisciplinasPk = From x In lDisciplinas Select x.PK_Disciplina
        lDisciplinasFkOC = From x In lDisciplinas Select x.FK_OfertaCurricular

        ' All lookups are fetched once, before the loop, so the loop only does in-memory searches
        ' on dtFaltas and dtNotas and dictionary reads.
        Dim htAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(dtMatriculas.Distinct("IDAluno"))
        Dim htSituacoes As Dictionary(Of String, List(Of String)) = mServ.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lAlunos, lDisciplinasFkOC, 1)
        Dim dtFaltas As DataTable = faltasData.DaListaNumeroFaltasPorPeriodo(lAlunos, dataInicio, dataFim, lDisciplinasPk, periodo, False, False)
        dtNotas = mServ.DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma, lDisciplinasPk, lAlunos, periodo)

        Dim htSituacao As Dictionary(Of Integer, SituacaoMatricula) = UtilService.HashSituacao(dtMatriculas.Distinct("IDSituacao"))
        Dim htAlunosNome As Dictionary(Of Integer, String) = AlunoService.GetNomeAlunoFormatado(htAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)
        ' A single placeholder serves for locked data: "--" when dadosTrancados, else an empty
        ' string. It is used for a missing order number, an absent grade, a non-assessed student
        ' and zero absence counts.
        Dim dataTrancamento As String = If(dadosTrancados, "--", "")

        For Each dr As DataRow In dtMatriculas.Rows
            ' Rows for PIEF students are dropped when the service says they should not appear for
            ' this term. Missing PIEF fields default to False and 1900-01-01.
            If mtServ.VerificaSeAlunoPIEFDeveAparecerNaPauta(dr.Try("PIEF", False), dr.Try("DataConclusaoPIEF", New Date(1900, 1, 1)), periodo, lDatasPeriodo.Item(2), lDatasPeriodo.Item(4)) = False Then Continue For

            Dim dataSituacao As Date = dr.Try("DataSituacao", New Date(1900, 1, 1))
            Dim situacao As Integer = dr.Try("IDSituacao", 0)

            ' An enrolment in situation 11 is left out when its situation date is before the end
            ' of the requested term. For example, with periodo = 2 and a date before
            ' lDatasPeriodo(3), no row is added.
            If situacao = 11 Then
                Select Case periodo
                    Case 1
                        If dataSituacao.Date < lDatasPeriodo(1).Date Then Continue For
                    Case 2
                        If dataSituacao.Date < lDatasPeriodo(3).Date Then Continue For
                    Case 3
                        If dataSituacao.Date < lDatasPeriodo(5).Date Then Continue For
                End Select
            End If

            Dim idMatricula As Integer = dr("PK_Matricula")
            Dim idAlinea As Integer = dr.Try("IDAlineaAverbamento", 0)
            Dim lPeriodosqueMatriculaAbrangeValido = mtServ.Get_PeriodosQueDataMatriculaAbrange(idMatricula)
            Dim iAluno As IdentAluno = htAlunos.Item(dr("IDAluno"))

            Dim lColumns As New List(Of String)()

            ' The class order number is shown by default, and the process number when
            ' ordemProcesso is set. A value of "0" is replaced by the placeholder.
            Dim strNrOrdem As String = dr.Try("NumeroOrdem", "0")
            If ordemProcesso Then strNrOrdem = iAluno.NumeroProcesso
            lColumns.Add(If(strNrOrdem = "0", dataTrancamento, strNrOrdem))
            lColumns.Add(htAlunosNome(iAluno.Pk_IdentAluno))

            'Começamos por ir buscar os motivos de não avaliação
            Dim motivoNaoAvaliacao As String = ""
            ' Once a non-assessment reason is found, it later overrides every subject's grade cell
            ' and the annotation column for this row.
            If u.TryGetValue(dr("NaoAvaliacao"), False) = True Then

                Dim motivoNaoSujeito As New MotivoNaoSujeitoAvaliacao(dr.Try("IDNaoAval", 0))
                motivoNaoAvaliacao = motivoNaoSujeito.Motivo
            End If

            For Each item In lDisciplinas
                Dim valor As String = dataTrancamento
                Dim FI As Integer = 0
                Dim ft As Integer = 0
                Dim estado As Integer = 0
                Dim positiva As Integer = -1

                ' The key has the form enrolment#curricular offer, for example 1234#56. The first
                ' item of the matching list is taken as the subject state, and it stays 0 when
                ' there is no entry.
                Dim key As String = idMatricula & "#" & item.FK_OfertaCurricular

                If htSituacoes.ContainsKey(key) Then estado = htSituacoes(key)(0)

                'verificar se o aluno deve ter falta, se estiver transferido ou abandono então nao vai ter faltas
                If estado = 5 Then 'Nao Frequenta
                    valor = "NF"
                    lEstadosLegenda.Add(5)
                    dictAlineasNotas("NF » Não Frequenta") = 999

                Else
                    ' The same filter expression is reused for dtFaltas and dtNotas, so both
                    ' tables must expose Fk_Matricula, Fk_Disciplina and Fk_GrupoOpcaoDisciplinar
                    ' columns.
                    Dim strDadoscacheDisciplina As String = "Fk_Matricula = " & idMatricula & " AND " & _
                                                            "Fk_Disciplina = " & item.PK_Disciplina & " AND " & _
                                                            "Fk_GrupoOpcaoDisciplinar = " & item.FK_GrupoOpcaoDisciplinar


                    'vai buscas as faltas 'Injusificadas Presença e Ausências Disciplinares'
                    'Para as que se mandam para a Pressenca Injustificada e as Justificadas desmandam-se das(as) Ausências Disciplinares
                    'e somam-se as que não se mandaram para a Pressenca Injustificada  justificada

                    Dim dr_nt() = dtFaltas.Select(strDadoscacheDisciplina)

                    ' Types 1 and 3 count toward both FI and FT, type 4 only toward FT, and any
                    ' other type is ignored. For example, rows of type 1 with 3, type 4 with 2 and
                    ' type 3 with 1 give FI = 4 and FT = 6.
                    For Each faltaData As DataRow In dr_nt
                        Dim numFaltas As Integer = faltaData.Try("Faltas", 0)
                        Select Case faltaData.Try("Fk_TipoFalta", 0)
                            Case 1 ' Falta Injustificada

                                'Total de faltas
                                ft += numFaltas

                                'Presenças Injustificadas
                                FI += numFaltas
                            Case 3 ' Indisciplina

                                'Total de faltas
                                ft += numFaltas
                                ''Presencas Injustificadas
                                FI += numFaltas
                            Case 4 ' Falta Justificada

                                'Total de faltas
                                ft += numFaltas

                        End Select
                    Next

                    Dim arrcacheNotas As DataRow()
                    ' A grade is only looked up when the enrolment covers the requested term.
                    ' Otherwise valor keeps the placeholder and positiva keeps -1.
                    If lPeriodosqueMatriculaAbrangeValido.Contains(periodo) Then

                        arrcacheNotas = dtNotas.Select(strDadoscacheDisciplina)
                        ' When several rows match, the last one processed sets valor. A non-empty
                        ' ValorNota wins and sets positiva to 1 or 0. Non-numeric grades are added
                        ' to the sorted legend with their OrdemNota, while interim letters with a
                        ' non-zero Fk_Alinea go to the separate letter legend.
                        For Each Dr_N As DataRow In arrcacheNotas
                            Dim idDescri As Integer = Dr_N.Try("Fk_Alinea", 0)
                            If Dr_N.Try("ValorNota") <> "" Then
                                Dim valNota As String = Dr_N.Try("ValorNota", "")
                                Dim textoNota As String = Dr_N.Try("DescricaoNota", "")
                                valor = valNota
                                positiva = If(Dr_N.Try("PositivaNota", False) = True, 1, 0)
                                If IsNumeric(valNota) = False Then
                                    dictAlineasNotas(valNota & " » " & textoNota) = Dr_N.Try("OrdemNota", 0)
                                End If
                            Else
                                If idDescri <> 0 Then
                                    Dim valNota As String = Dr_N.Try("ValorAlinea", "")
                                    Dim textoNota As String = Dr_N.Try("DescricaoAlinea", "")
                                    valor = valNota
                                    lAlineaNotasIntercalares.Add(valNota & " » " & textoNota)

                                End If
                            End If
                        Next


                    End If

                End If

                ' Applied after the absence and grade work, so a non-assessment reason hides any
                ' grade found, while the absence counts are still kept.
                If motivoNaoAvaliacao <> "" Then valor = dataTrancamento

                ' Each subject contributes four values in the same order as the FI, FT, NV and
                ' Positiva columns.
                lColumns.Add(FI)
                lColumns.Add(ft)
                lColumns.Add(valor)
                lColumns.Add(positiva)
            Next

            Dim descricaoSituacaoData As String = ""

            Dim objSMS As SituacaoMatricula = htSituacao(situacao)

            ' Situations other than 1, 4 and 6, with a date accepted by u.EData and on or before
            ' the term end, print their abbreviation and date.
            If situacao.IsIn(1, 4, 6) = False AndAlso u.EData(dataSituacao) AndAlso dataSituacao <= dataFim Then
                'Caso a situação calculada da matricula não seja a INSCRITO(1), ALUNO PIEF EF(4) ou N.PARTICIPOU EXAME(6) então apresenta essa mesma informação na legenda
                descricaoSituacaoData = objSMS.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded
            ElseIf situacao = 4 Then
                'Caso o aluno seja PIEF, então a sua situação a sair na legenda depende da data atual.

                'Isto porque nos perguntaram, por exemplo, que se a data atual for >= 16 então deve-se sair o aluno ainda matriculado e não PIEF.

                Dim descricaoPIEF As String = objSMS.Abreviatura & " - " & dataSituacao.To_ddmmyyyy_ZeroPadded
                ' For situation 4, terms 1 and 2 show the abbreviation only if its date is before
                ' the next term's start, lDatasPeriodo(2) or lDatasPeriodo(4). Term 3 always shows
                ' it.
                Select Case periodo
                    Case 1
                        descricaoSituacaoData = If(dataSituacao < lDatasPeriodo(2), descricaoPIEF, "")
                    Case 2
                        descricaoSituacaoData = If(dataSituacao < lDatasPeriodo(4), descricaoPIEF, "")
                    Case 3
                        descricaoSituacaoData = descricaoPIEF
                End Select


            End If

            ' The cut-off used to decide whether the situation enters the legend is normally the
            ' term end.
            Dim dataSituacaoFinal As Date = dataFim

            'Caso um aluno passe a PIEF ainda no peirodo em questão, Fomos informados de que o aluno não pode constar da pauta do periodo
            'por isso apresentamos o número de faltas até essa data. A nota é que não sai positiva ou negativa. Só direccional nível.

            If situacao = 4 Then
                ' For situation 4 the cut-off moves to the next term's start for terms 1 and 2,
                ' and to the situation date itself for term 3.
                Select Case periodo
                    Case 1
                        dataSituacaoFinal = lDatasPeriodo(2)
                    Case 2
                        dataSituacaoFinal = lDatasPeriodo(4)
                    Case 3
                        dataSituacaoFinal = dataSituacao ' como o aluno já não esta matriculado então apresenta o número de faltas até essa data.
                End Select

            End If
            ' Each situation outside the enrolled set goes into the legend once. Order 999 keeps
            ' it after the grade entries, and the dictionary key collapses repeats.
            If u.GetSituacoesMatriculado().Contains(situacao) = False AndAlso u.EData(dataSituacao) AndAlso dataSituacao <= dataSituacaoFinal Then
                If lEstadosLegenda.Contains(situacao) = False Then
                    lEstadosLegenda.Add(situacao)
                    dictAlineasNotas(objSMS.Abreviatura & " » " & objSMS.Descricao) = 999 'Evitar qu misture com as outras alineas
                End If
            End If

            ' When no situation text was produced, and it is term 3 or the enrolment is PIEF, the
            ' column shows the enrolment's annotation letter (also added to the letter legend).
            ' Without a letter it shows the mention returned by the service.
            If Trim(descricaoSituacaoData) = "" AndAlso (periodo = 3 OrElse mServ.CheckAlunoPIEF(idMatricula)) Then
                If idAlinea <> 0 Then
                    Dim objAlineaEspecifica As New TabelaAvaliacaoAlinea(idAlinea)
                    descricaoSituacaoData = objAlineaEspecifica.Valor
                    lAlineaNotasIntercalares.Add(objAlineaEspecifica.Valor & " » " & objAlineaEspecifica.Descricao)
                Else
                    descricaoSituacaoData = mServ.ListarMencaoByIdMatricula(idMatricula, pkTurma)
                End If
            End If

            'Começamos por ir buscar os motivos de não avaliação
            If motivoNaoAvaliacao <> "" Then descricaoSituacaoData = motivoNaoAvaliacao

            ' Fills the Averbamentos column, which follows the last subject group.
            lColumns.Add(descricaoSituacaoData)

            lColumns.Add(iAluno.NumeroProcesso)
            ' These empty placeholders keep the positions of Alineas and LegendaNotas, which are
            ' filled for every row after the loop.
            lColumns.Add("")
            lColumns.Add("")
            lColumns.Add(iAluno.Nome)

            dtResult.Rows.Add(lColumns.ToArray())
        Next

        dtResult.AcceptChanges()

        'Alterar o texto do averbamento caso este esteja configurado para admitido a exame
        Dim lLegendaAverbamentos As List(Of String) = (From keyvalpair In dictAlineasNotas.OrderBy(Function(x) x.Value) Select keyvalpair.Key).ToList()
        ' The service may rewrite the Averbamentos values and the legend list, and the table it
        ' returns replaces dtResult.
        dtResult = uServ.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(dtResult, "Averbamentos", pkTurma, lLegendaAverbamentos)

        ' Both legends are deduplicated and joined with "; ". The same two strings are then
        ' written into every row.
        Dim strLegAlineas = String.Join("; ", lAlineaNotasIntercalares.Distinct())
        Dim strLegNotas = String.Join("; ", lLegendaAverbamentos.Distinct())
        For Each dr As DataRow In dtResult.Rows
            dr("Alineas") = strLegAlineas
            dr("LegendaNotas") = strLegNotas

            For w As Integer = 1 To lDisciplinas.Count()
                ' Counts are stored as strings, so CInt reads back values such as "0". Zero counts
                ' are then shown as the placeholder, which means they are blank or "--".
                If CInt(dr("FI" & w)) = 0 Then dr("FI" & w) = dataTrancamento
                If CInt(dr("FT" & w)) = 0 Then dr("FT" & w) = dataTrancamento
            Next

            dr.AcceptChanges()
        Next

        ' Alphabetical order takes precedence. Otherwise the sort uses the process number or the
        ' class number, following ordemProcesso.
        Dim campoOrdenacao As String = "NomeCompleto"
        If ordenarAlfa = False Then
            If ordemProcesso Then
                campoOrdenacao = "Num_Processo"
            Else
                campoOrdenacao = "Num_Matricula"
            End If
        End If

        ' Annotations are cleared only after the legends were built, so their legend entries still
        ' appear even when the column is emptied.
        If preencherAverbamentos = False Then
            For Each dr As DataRow In dtResult.Rows
                dr("Averbamentos") = ""
                dr.AcceptChanges()
            Next
        End If

        ' The finished table is returned as sorted by SortDT on the chosen column.
        Return UtilService.SortDT(Of Integer)(dtResult, campoOrdenacao, True)

    End Function

#End Region

End Class
End Namespace
