' Builds the data table behind a printed class sheet for one school term. It produces one row per
' enrolment in the class, holding justified and unjustified absence counts, the term grade or
' mention and a pass flag for each discipline, plus a status or final-cycle text. Listar first
' turns the term number into a date window from lDatasPeriodo, then loads the class enrolments up
' to that window's end. It bulk-fetches identities, per-offer situations, absences and grades
' before looping over the enrolments. Legend entries for grades, alíneas and statuses build up
' across all rows and are written identically into every row after the loop, followed by optional
' clearing of the status column and sorting.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Impressao
Public Class EA031A

    ''' <summary>
    ''' lDatasPeriodo is read as start/end pairs: indexes 0–1 for term 1, 2–3 for term 2 and 4–5 for
    ''' term 3. Indexes 2 and 4 are read for every enrolment, so the list needs five dates once any
    ''' row exists, and six for term 3. A periodo outside 1 to 3 leaves PeriodoMax at the default
    ''' Date.
    ''' </summary>
    Public Function Listar(ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal lDisciplinas As IEnumerable(Of TalroZo.DALDTOs.DTODisciplinasTurma),
                           ByVal ordemProcesso As Boolean, ByVal faltasPorPeriodo As Boolean, ByVal anoLectivo As Integer, ByVal lDatasPeriodo As List(Of Date),
                           ByVal ordenarAlfa As Boolean, ByVal dadosTrancados As Boolean, ByVal nomeAbreviado As Boolean, ByVal preencherAverbamentos As Boolean) As DataTable
        ' PeriodoMax limits which enrolments load and which absences count, and it decides whether
        ' a status change is shown as dated.
        Dim PeriodoMax As Date

        Dim uS As New TalroZo.GLOBAL_.UtilService
        Dim srvMatriculas As New MatriculasNovoLayoutService
        Dim srvFaltas As New FaltasServiceNovoLayout
        Dim srvUtil As New UtilService
        Dim srvMatriculaService As New MatriculaService

        Dim lAlineasAvaliacoes As New List(Of String)
        Dim lNotasAvaliacoes As New Dictionary(Of String, Integer)
        Dim lSituacoesDaLista As New List(Of Integer)

        Dim PeriodoInicial As Date

        PeriodoInicial = lDatasPeriodo(0)

        ' With faltasPorPeriodo the absence window covers only the chosen term; otherwise it
        ' starts at lDatasPeriodo(0), so counts are cumulative. Example: periodo 2 gives dates
        ' (2)..(3) in the first case and (0)..(3) in the second, with the same end date either
        ' way.
        If (faltasPorPeriodo) Then
            Select Case periodo
                Case 1
                    PeriodoMax = lDatasPeriodo(1)
                Case 2
                    PeriodoInicial = lDatasPeriodo(2)
                    PeriodoMax = lDatasPeriodo(3)
                Case 3
                    PeriodoInicial = lDatasPeriodo(4)
                    PeriodoMax = lDatasPeriodo(5)
            End Select
        Else
            Select Case periodo
                Case 1
                    PeriodoMax = lDatasPeriodo(1)
                Case 2
                    PeriodoMax = lDatasPeriodo(3)
                Case 3
                    PeriodoMax = lDatasPeriodo(5)
            End Select
        End If

        ' Rows are later added positionally from an array, so this column order must match the
        ' order in which values are appended to addLinha.
        Dim dList As New DataTable
        dList.Columns.Add("Num_Matricula", GetType(String))
        dList.Columns.Add("Nome", GetType(String))

        Dim countD As Integer = lDisciplinas.Count
        ' Four columns per discipline, suffixed 1..countD in the order of lDisciplinas, which is
        ' also the order of the inner loop below.
        For i = 1 To countD
            dList.Columns.Add("FJ" + i.ToString, GetType(String))
            dList.Columns.Add("FI" + i.ToString, GetType(String))
            dList.Columns.Add("CF" + i.ToString, GetType(String))
            dList.Columns.Add("Positiva" + i.ToString, GetType(Integer))
        Next

        dList.Columns.Add("Averbamentos", GetType(String))
        dList.Columns.Add("Num_Processo", GetType(Integer))
        dList.Columns.Add("Alineas", GetType(String))
        dList.Columns.Add("LegendaNotas", GetType(String))
        dList.Columns.Add("NomeCompleto", GetType(String))
        dList.AcceptChanges()

        ' Maps SQL expressions to aliases. Every key is both selected and grouped, so MIN of the
        ' status id and MAX of the status date are taken over rows that share all these fields,
        ' and a null PIEF flag reads as 0.
        Dim SQLColumns = New Dictionary(Of String, String)
        SQLColumns(Matricula.Columns.Pk_Matricula) = "PK_Matricula"
        SQLColumns(Matricula.Columns.Fk_Aluno) = "IDAluno"
        SQLColumns(Matricula.Columns.NumeroOrdemTurma) = "NumeroOrdem"
        SQLColumns(Matricula.Columns.Fk_Nivel) = "IDNivel"
        SQLColumns(Matricula.Columns.Fk_AnoNaTurma) = "IDAnoNaTurma"
        SQLColumns(Matricula.Columns.NaoSujeitoAvaliacao) = "NaoAvaliacao"
        SQLColumns(Matricula.Columns.Fk_MotivoNaoSujeitoAvaliacao) = "IDNaoAval"
        SQLColumns(Matricula.Columns.Fk_AlineaAverbamento) = "IDAlineaAverbamento"
        SQLColumns("ISNULL(" + Matricula.Columns.AlunoPIEF + ", 0)") = "PIEF"
        SQLColumns(Matricula.Columns.DataConclusaoPIEF) = "DataConclusaoPIEF"

        ' Loads only the class's enrolments dated on or before PeriodoMax, passed as the dataTermo
        ' parameter.
        Dim dMatriculas As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, String.Concat(DALENSINOBASICO.DB.Select("MIN(" + Matricula.Columns.Fk_SituacaoDaMatricula + ") IDSituacao", "MAX(" + Matricula.Columns.DataSituacaoDaMatricula + ") DataSituacao", String.Join(", ", SQLColumns.Select(Function(x) x.Key + " " + x.Value))).
                                                 From(Matricula.Schema).BuildSqlStatement, " WHERE ", Matricula.Columns.Fk_Turma, " = ", pkTurma, " AND ", uS.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo"), " GROUP BY ", String.Join(", ", SQLColumns.Keys)),
                 Parameter("dataTermo", PeriodoMax.Date),
                 Parameter("pkTurma", pkTurma))



        Dim AlunosMatricula As List(Of Integer) = dMatriculas.Distinct("PK_Matricula")

        ' Discipline keys match absence and grade rows, while offer keys match the situation
        ' lookup keyed at the inner loop.
        Dim OfertasCurriculares As List(Of Integer) = (From c In lDisciplinas
                                                       Select c.PK_Disciplina).ToList

        Dim OfertasCurricularesBase As List(Of Integer) = (From c In lDisciplinas
                                                           Select c.FK_OfertaCurricular).ToList

        Dim dAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(dMatriculas.Distinct("IDAluno"))
        Dim dSituacoes As Dictionary(Of String, List(Of String)) = srvMatriculas.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(AlunosMatricula, OfertasCurricularesBase, 1)

        Dim dNaoFrequencia As DataTable = srvFaltas.DaListaNumeroFaltasPorPeriodo(AlunosMatricula, PeriodoInicial, PeriodoMax, OfertasCurriculares, periodo, False, False)
        Dim dNotasAlineas As DataTable = srvMatriculas.DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma, OfertasCurriculares, AlunosMatricula, periodo)
        Dim dSituacoesExport As Dictionary(Of Integer, SituacaoMatricula) = srvUtil.HashSituacao(dMatriculas.Distinct("IDSituacao"))

        Dim dNomeCurto As Dictionary(Of Integer, String)
        ' The short-name step receives the whole set of identities, since it must keep the reduced
        ' names distinct from one another.
        If Not nomeAbreviado Then
            dNomeCurto = dAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome)
        Else
            dNomeCurto = uS.ReduzNomesMantendoDiferencasEntreEles(dAlunos)
        End If

        ' Placeholder for zero or missing cells: "--" when dadosTrancados is set, otherwise empty.
        Dim ZeroPadrao As String = If(dadosTrancados, "--", "")

        For Each m As DataRow In dMatriculas.Rows
            ' Enrolments for which the PIEF check returns False are left off the sheet entirely.
            If Not srvMatriculaService.VerificaSeAlunoPIEFDeveAparecerNaPauta(m.Try(Of Boolean)("PIEF", False), m.Try(Of Date)("DataConclusaoPIEF", #01/01/1900#), periodo, lDatasPeriodo(2), lDatasPeriodo(4)) Then Continue For

            Dim DataAlteracaoSituacao As Date = m.Try(Of Date)("DataSituacao", #01/01/1900#)
            Dim SituacaoID As Integer = m.Try("IDSituacao", 0)

            ' Annulled enrolments are dropped only when the status change is before the chosen
            ' term's end date. Example: for term 2 ending at lDatasPeriodo(3), an annulment one
            ' day earlier is skipped, while one on that date still appears.
            If SituacaoID = 11 Then  ' é um Anulado
                Select Case periodo
                    Case 1
                        If DataAlteracaoSituacao.Date < lDatasPeriodo(1).Date Then Continue For
                    Case 2
                        If DataAlteracaoSituacao.Date < lDatasPeriodo(3).Date Then Continue For
                    Case 3
                        If DataAlteracaoSituacao.Date < lDatasPeriodo(5).Date Then Continue For
                End Select
            End If

            Dim MatriculaID As Integer = m("PK_Matricula")
            Dim AlineaFinalCiclo As Integer = 0

            If Not m("IDAlineaAverbamento") Is DBNull.Value Then
                AlineaFinalCiclo = m("IDAlineaAverbamento")
            End If

            ' Grades are read only when this list of terms covered by the enrolment date includes
            ' periodo, whereas absences are always counted.
            Dim dPeriodoDataMatricula As List(Of Integer) = srvMatriculaService.Get_PeriodosQueDataMatriculaAbrange(MatriculaID)

            Dim Aluno As DALIDENT.IdentAluno = dAlunos(m("IDAluno"))

            Dim addLinha As New List(Of String)

            ' The first column shows the order number, or the process number when ordemProcesso is
            ' set, and "0" becomes ZeroPadrao.
            Dim NumOrdem As String = m.Try(Of String)("NumeroOrdem", "0")
            If ordemProcesso Then NumOrdem = Aluno.NumeroProcesso
            addLinha.Add(If(NumOrdem = "0", ZeroPadrao, NumOrdem))
            addLinha.Add(dNomeCurto(Aluno.pk_IdentAluno))

            Dim NaoAvaliadoDescricao As String = ""

            ' A not-evaluated reason later blanks every grade cell of the row and replaces its
            ' status text.
            If m.Try(Of Boolean)("NaoAvaliacao", False) Then
                Dim NA As New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(m.Try("IDNaoAval", 0))
                NaoAvaliadoDescricao = NA.Motivo
            End If

            ' Faltas holds the value of the CF cell (grade, alínea or NF), not an absence count.
            For Each d In lDisciplinas
                Dim Faltas As String = ZeroPadrao
                Dim FaltasInjustificadas As Integer = 0
                Dim FaltasJustificadas As Integer = 0
                Dim Mencao As Integer = 0
                Dim PositivaNota As Integer = -1

                Dim chaveSituacaoOferta As String = MatriculaID & "#" & d.FK_OfertaCurricular
                ' Only the first entry of the situation list for this enrolment and offer is used.
                If dSituacoes.ContainsKey(chaveSituacaoOferta) Then
                    Mencao = dSituacoes(chaveSituacaoOferta)(0)
                End If

                ' Mencao 5 sets the CF cell to "NF" and skips absence and grade lookup for that
                ' discipline. Its legend entry gets order 999.
                If Mencao = 5 Then
                    Faltas = "NF"
                    lSituacoesDaLista.Add(5)
                    lNotasAvaliacoes("NF » Não Frequenta") = 999
                Else
                    ' One filter string serves both the absence and grade tables, so both must
                    ' expose these three columns.
                    Dim filterFrequencia As String = "Fk_Matricula = " & MatriculaID &
                            " AND Fk_Disciplina = " & d.PK_Disciplina &
                            " AND Fk_GrupoOpcaoDisciplinar = " & d.FK_GrupoOpcaoDisciplinar

                    For Each fR As DataRow In dNaoFrequencia.Select(filterFrequencia)
                        Dim fD = fR.Try("Faltas", 0)

                        ' Types 1 and 3 add to the unjustified count and type 4 to the justified
                        ' count; any other type is ignored.
                        Select Case fR.Try("Fk_TipoFalta", 0)
                            Case 1 'Falta Injustificada
                                FaltasInjustificadas += fD
                            Case 3 'Falta Ausência ao Estabelecimento
                                FaltasInjustificadas += fD
                            Case 4 'Falta Justificada
                                FaltasJustificadas += fD
                        End Select
                    Next

                    If dPeriodoDataMatricula.Contains(periodo) Then
                        For Each nR As DataRow In dNotasAlineas.Select(filterFrequencia) 'Datatable(linha) com informação de cada nota
                            Dim AlineaAV As Integer = nR.Try("Fk_Alinea", 0)

                            ' On each row a grade value wins over an alínea. When several rows
                            ' match, the last one sets CF, and PositivaNota stays -1 if no grade
                            ' is found. Non-numeric grades enter the legend keyed by label, so
                            ' repeats collapse and the last OrdemNota wins.
                            If nR.Try("ValorNota") <> "" Then
                                Dim ValorNota As String = nR.Try("ValorNota", "")
                                Dim DescricaoNota As String = nR.Try("DescricaoNota", "")
                                Faltas = ValorNota
                                PositivaNota = If(nR.Try("PositivaNota", False), 1, 0)

                                If Not IsNumeric(ValorNota) Then
                                    lNotasAvaliacoes(ValorNota + " » " + DescricaoNota) = nR.Try("OrdemNota", 0)
                                End If
                            ElseIf AlineaAV <> 0 Then
                                Dim ValorAlinea As String = nR.Try("ValorAlinea", "")
                                Dim DescricaoAlinea As String = nR.Try("DescricaoAlinea", "")
                                Faltas = ValorAlinea
                                lAlineasAvaliacoes.Add(ValorAlinea + " » " + DescricaoAlinea)
                            End If
                        Next
                    End If
                End If

                ' Absence counts stay visible for a not-evaluated enrolment; only the CF cell is
                ' blanked.
                If NaoAvaliadoDescricao <> "" Then
                    Faltas = ZeroPadrao
                End If

                addLinha.Add(If(FaltasJustificadas = 0, ZeroPadrao, FaltasJustificadas))
                addLinha.Add(If(FaltasInjustificadas = 0, ZeroPadrao, FaltasInjustificadas))
                addLinha.Add(Faltas)
                addLinha.Add(PositivaNota)
            Next

            Dim SituacaoTexto As String = ""

            ' SituacaoID must be a key of dSituacoesExport, or this lookup throws.
            Dim Situacao As SituacaoMatricula = dSituacoesExport(SituacaoID)

            Dim Cancelado As Boolean
            ' Status ids 1, 4 and 6 are never treated as cancelled. Any other status counts as
            ' cancelled when its change date is valid and on or before PeriodoMax, and it then
            ' shows as abbreviation plus zero-padded date.
            Select Case SituacaoID
                Case 1, 4, 6
                    Cancelado = False
                Case Else
                    If uS.EData(DataAlteracaoSituacao) Then
                        Cancelado = (DataAlteracaoSituacao <= PeriodoMax)
                    Else
                        Cancelado = False
                    End If
            End Select

            If Cancelado Then
                SituacaoTexto = Situacao.Abreviatura & " - " & DataAlteracaoSituacao.To_ddmmyyyy_ZeroPadded
            ElseIf SituacaoID = 4 Then
                Dim DFMStr As String = Situacao.Abreviatura & " - " & DataAlteracaoSituacao.To_ddmmyyyy_ZeroPadded
                Select Case periodo
                    Case 1
                        SituacaoTexto = If(DataAlteracaoSituacao < lDatasPeriodo(2), DFMStr, "")
                    Case 2
                        SituacaoTexto = If(DataAlteracaoSituacao < lDatasPeriodo(4), DFMStr, "")
                    Case 3
                        SituacaoTexto = If(DataAlteracaoSituacao < lDatasPeriodo(5), DFMStr, "")
                End Select
            End If

            ' The same extended cut-off for status 4 decides below whether the status enters the
            ' legend.
            Dim DtMaxConsiderada As Date = PeriodoMax
            If SituacaoID = 4 Then
                Select Case periodo
                    Case 1
                        DtMaxConsiderada = lDatasPeriodo(2)
                    Case 2
                        DtMaxConsiderada = lDatasPeriodo(4)
                    Case 3
                        DtMaxConsiderada = lDatasPeriodo(5)
                End Select
            End If

            ' Each status id outside the matriculated set enters the legend once, if dated within
            ' the cut-off. Its order 999 places it after any entry with a lower order.
            If (Not uS.GetSituacoesMatriculado.Contains(SituacaoID) AndAlso (uS.EData(DataAlteracaoSituacao) AndAlso DataAlteracaoSituacao <= DtMaxConsiderada)) Then
                If Not lSituacoesDaLista.Contains(SituacaoID) Then
                    lSituacoesDaLista.Add(SituacaoID)
                    lNotasAvaliacoes(Situacao.Abreviatura + " » " + Situacao.Descricao) = 999
                End If
            End If

            ' Final-cycle text is filled only when no status text was set, in term 3 or for a PIEF
            ' student. It uses the averbamento alínea if present, otherwise the enrolment's
            ' mention.
            If Trim(SituacaoTexto) = "" AndAlso (periodo = 3 OrElse srvMatriculas.CheckAlunoPIEF(MatriculaID)) Then
                If AlineaFinalCiclo <> 0 Then
                    Dim Alinea As New DALENSINOBASICO.TabelaAvaliacaoAlinea(AlineaFinalCiclo)
                    SituacaoTexto = Alinea.Valor
                    lAlineasAvaliacoes.Add(Alinea.Valor + " » " + Alinea.Descricao)
                Else
                    SituacaoTexto = srvMatriculas.ListarMencaoByIdMatricula(MatriculaID, pkTurma)
                End If
            End If

            If NaoAvaliadoDescricao <> "" Then SituacaoTexto = NaoAvaliadoDescricao

            ' These last five values fill Averbamentos, Num_Processo, Alineas, LegendaNotas and
            ' NomeCompleto; the two empty strings are overwritten after the loop.
            addLinha.Add(SituacaoTexto) 'Situação Aluno
            addLinha.Add(Aluno.NumeroProcesso)
            addLinha.Add("")
            addLinha.Add("")
            addLinha.Add(Aluno.Nome)

            dList.Rows.Add(addLinha.ToArray)
        Next

        dList.AcceptChanges()

        ' Orders the legend ascending by the stored order value, so grade orders come before the
        ' 999 entries of NF and statuses.
        Dim Notas As List(Of String) = (From k As KeyValuePair(Of String, Integer) In lNotasAvaliacoes
                                        Order By k.Value
                                        Select k.Key).ToList

        ' The returned table replaces dList, so the legend and sorting steps below work on the
        ' converted Averbamentos values.
        dList = srvUtil.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(dList, "Averbamentos", pkTurma, Notas)

        ' Alíneas are added once per occurrence, so Distinct keeps each label only once in the
        ' joined text.
        Dim AlineasTexto = String.Join("; ", lAlineasAvaliacoes.Distinct)
        Dim NotasTexto = String.Join("; ", Notas.Distinct)

        ' Every row gets the same class-wide legend text.
        For Each row As DataRow In dList.Rows
            row("Alineas") = AlineasTexto
            row("LegendaNotas") = NotasTexto
            row.AcceptChanges()
        Next

        ' Sorts by full name when ordenarAlfa is set, otherwise by process number or by the first
        ' column, following ordemProcesso.
        Dim bySortOrder As String = "NomeCompleto"
        If Not ordenarAlfa Then
            bySortOrder = If(ordemProcesso, "Num_Processo", "Num_Matricula")
        End If

        ' Clearing happens after the conversion step, so it wipes whatever that step produced.
        If Not preencherAverbamentos Then
            For Each row As DataRow In dList.Rows
                row("Averbamentos") = ""
                row.AcceptChanges()
            Next
        End If


        Return GLOBAL_.UtilService.SortDT(Of Integer)(dList, bySortOrder, True)
    End Function

End Class
End Namespace
