' Builds a grade-sheet DataTable for one class and period, with one row per enrolment holding
' order number, name, two year designations, one cell per discipline, two absence totals, an
' annotation and the process number. The date-less overload resolves the period dates through
' Helper and passes them to the explicit-dates overload. That overload reads the class enrolments
' with one grouped query and collects their ids. It then bulk-loads names, students, per-offer
' situations, absences and grades for those ids, and fills each row by filtering those in-memory
' tables. Legend texts gathered during the fill are copied into two extra columns on every row
' before sorting.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports System.Data.SqlClient
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper.ConnString
Imports InovarRecorrenteDAL.DALRECORRENTE
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports InovarDal.DALMISI
Imports InovarDal.DALIDENT
Imports InovarDal.DALAUXILIO
Imports InovarDal.DALAVALIACOES

Namespace EnsinoBasico.Impressao
    Public Class EB013_ComFaltasTotais
		<Obsolete("Usar Listar com as datas do período explicitas. Este overload carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas", False)>
        Public Function Listar(ByVal pkTurma As Integer, ByVal periodo As Integer,
                               ByVal listaDisciplinas As List(Of DTODisciplina), ByVal ordemProcesso As Boolean, ByVal faltasPorPeriodo As Boolean,
                               ByVal anoLectivo As Integer, ByVal listaDatasPeriodo As List(Of Date), ByVal ordenarAlfa As Boolean,
                               ByVal formatoNome As FormatoNomeAluno, ByVal preencheAverbamento As Boolean, ByVal MostrarCFNaPauta As Boolean) As DataTable

            'Obter datas do período segundo o modelo de pauta e as configurações da turma (se tem Semestres)
            Dim datas = Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, listaDatasPeriodo, faltasPorPeriodo)
            ' listaDatasPeriodo and faltasPorPeriodo only drive the date resolution; the delegated
            ' call receives the resulting start, end and situation cut-off dates instead.
            Return Listar(pkTurma, periodo, datas.DataInicio, datas.DataTermo, datas.DataMaxSituacaoEF, listaDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, formatoNome, preencheAverbamento, MostrarCFNaPauta)


        End Function

        Public Function Listar(ByVal pkTurma As Integer, ByVal periodo As Integer,
                               ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal maxDataSituacaoEF As Date,
                               ByVal listaDisciplinas As List(Of DTODisciplina), ByVal ordemProcesso As Boolean,
                               ByVal anoLectivo As Integer, ByVal ordenarAlfa As Boolean,
                               ByVal formatoNome As FormatoNomeAluno, ByVal preencheAverbamento As Boolean, ByVal MostrarCFNaPauta As Boolean) As DataTable


            ' ListaNotasLegenda collects alinea legend lines and may hold repeats, which are
            ' removed when joined. ListaNotas maps each legend text to a sort weight, so a
            ' repeated text keeps one entry with the last weight assigned.
            Dim ListaNotasLegenda As New List(Of String)
            Dim ListaNotas As New Dictionary(Of String, Integer)
            Dim ProfessorService As New ProfessorService
            Dim MatriculaService As New MatriculaService
            Dim _matriculaServiceNL As New MatriculasNovoLayoutService
            Dim _FaltasService As New FaltasService
            Dim _FaltasServiceNovoLayout As New FaltasServiceNovoLayout
            Dim _s As New GLOBAL_.UtilService

            Dim objTurma As New Turma(pkTurma)
            Dim anoCurricular As Integer = objTurma.Fk_Ano

            Dim datatable As New DataTable
            datatable.Columns.Add("NumOrdem", GetType(String))
            datatable.Columns.Add("Nome", GetType(String))
            datatable.Columns.Add("Nivel", GetType(String))
            datatable.Columns.Add("Ano", GetType(String))

            ' Creates CF1..CFn in the same order as listaDisciplinas, because the row loop appends
            ' one value per discipline in that order. With 3 disciplines the table has 11 columns:
            ' NumOrdem, Nome, Nivel, Ano, CF1, CF2, CF3, FI, FT, Averbamentos and NumProcesso.
            ' Each rowAluno must then hold exactly 11 values.
            For i = 1 To listaDisciplinas.Count
                datatable.Columns.Add("CF" & i, GetType(String))
            Next
            datatable.Columns.Add("FI", GetType(String))
            datatable.Columns.Add("FT", GetType(String))
            datatable.Columns.Add("Averbamentos", GetType(String))
            datatable.Columns.Add("NumProcesso", GetType(String))
            datatable.AcceptChanges()

            ' Keys are Matricula column names and values are their aliases. The same keys feed
            ' both the SELECT list ("column alias") and the GROUP BY, so identical enrolment rows
            ' collapse into one.
            Dim colunasDistinct = New Dictionary(Of String, String)
            colunasDistinct(Matricula.Columns.Pk_Matricula) = "PK_Matricula"
            colunasDistinct(Matricula.Columns.Fk_Aluno) = "IDAluno"
            colunasDistinct(Matricula.Columns.NumeroOrdemTurma) = "NumeroOrdem"
            colunasDistinct(Matricula.Columns.Fk_SituacaoDaMatricula) = "IDSituacao"
            colunasDistinct(Matricula.Columns.DataSituacaoDaMatricula) = "DataSituacao"
            colunasDistinct(Matricula.Columns.Fk_Turma) = "FK_Turma"
            colunasDistinct(Matricula.Columns.Fk_Nivel) = "IDNivel"
            colunasDistinct(Matricula.Columns.Fk_AnoNaTurma) = "IDAnoNaTurma"
            colunasDistinct(Matricula.Columns.NaoSujeitoAvaliacao) = "NaoAvaliacao"
            colunasDistinct(Matricula.Columns.Fk_MotivoNaoSujeitoAvaliacao) = "IDNaoAval"
            colunasDistinct(Matricula.Columns.Fk_AlineaAverbamento) = "IDAlineaAverbamento"

            ' Keeps enrolments of the class whose DataMatricula is on or before dataTermo.
            ' dataInicio does not limit this query, so enrolments that began before the period are
            ' included too.
            Dim sqlMatriculas = SQL.Q(Basico, $"{CType(DB.Select(String.Join(", ", colunasDistinct.Select(Function(x) x.Key & " " & x.Value))), SubSonic.SqlQuery).From(Matricula.Schema).BuildSqlStatement()} WHERE {Matricula.Columns.Fk_Turma} = @pkTurma  AND {_s.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo")} GROUP BY {String.Join(", ", colunasDistinct.Keys)}",
                                                    SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataTermo", dataTermo.Date))

            Dim idsMatriculasDT = sqlMatriculas.Distinct(Of Integer)("PK_Matricula")

            Dim listaDisciplinasOferta As New List(Of Integer)
            Dim listaDisciplinasID As New List(Of Integer)
            For Each disciplina In listaDisciplinas
                listaDisciplinasOferta.Add(disciplina.Pk_OfertaCurricular)
                listaDisciplinasID.Add(disciplina.Pk_Disciplina)
            Next

            ' Level ids and year-in-class ids are merged so that a single lookup fills DicNomes
            ' for both the Nivel and the Ano columns.
            Dim idsAnosEscolares = sqlMatriculas.Distinct("IDNivel").Concat(sqlMatriculas.Distinct("IDAnoNaTurma")).ToList

            ''''' CARREGAR DICIONÁRIOS DOS DADOS DAS MATRICULAS
            Dim DicNomes = _s.DaListaNomeAnoEscolar(idsAnosEscolares)
            Dim DicAlunos = UtilService.DaIdentAlunos(sqlMatriculas.Distinct("IDAluno"))

            ' Keyed as "idMatricula#Pk_OfertaCurricular", the same format built inside the
            ' discipline loop; only the first list item is read, as the situation id.
            Dim dicSituacao As Dictionary(Of String, List(Of String)) = _matriculaServiceNL.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(idsMatriculasDT, listaDisciplinasOferta, 1)

            ' Absences and grades for every enrolment are fetched once here and later narrowed per
            ' student and discipline with DataTable.Select, instead of querying inside the loop.
            Dim FaltasDataTable = _FaltasServiceNovoLayout.DaListaNumeroFaltasPorPeriodo(idsMatriculasDT, dataInicio, dataTermo, listaDisciplinasID, periodo, False, False)

            Dim NotasDataTable As DataTable = _matriculaServiceNL.DaListaNotasEAlineasPorMatriculasEDisciplinas(listaDisciplinasID, idsMatriculasDT, periodo)

            Dim DicSituacoes = UtilService.HashSituacao(sqlMatriculas.Distinct("IDSituacao"))

            Dim ConfigService = New Configuracao(Configuracao.Columns.Fk_Escola, 1)

            ' Chooses how absences are counted: summed per discipline from FaltasDataTable, or
            ' loaded once per student as day counts.
            Dim PDAsPorDisciplina = New UtilService().VerificaSePDAsPorDisciplina(pkTurma)
            ''''' PREENCHER DATATABLE

            For Each row As DataRow In sqlMatriculas.Rows
                Dim idMatricula As Integer = CInt(row("PK_Matricula"))

                Dim idAlinea As Integer = 0
                ' A null alinea stays 0, which later sends period 3 to the mention lookup instead
                ' of an alinea.
                If row("IDAlineaAverbamento") IsNot DBNull.Value Then idAlinea = CInt(row("IDAlineaAverbamento"))

                Dim objIdent As IdentAluno = DicAlunos(CInt(row("IDAluno")))
                Dim anoNivel As NomeAnoEscolar = DicNomes(CInt(row("IDNivel")))
                Dim anoNaTurma As NomeAnoEscolar = DicNomes(CInt(row("IDAnoNaTurma")))

                Dim rowAluno As New List(Of String)
                rowAluno.Add(CStr(row("NumeroOrdem")))
                rowAluno.Add(AlunoService.GetNomeAlunoFormatado(objIdent.Nome, formatoNome))
                rowAluno.Add(anoNivel.Designacao)
                rowAluno.Add(anoNaTurma.Designacao)

                Dim ajust As String = ""
                ' A non-evaluation motive skips all discipline processing, so every cell stays
                ' "--" and FI and FT stay 0. The motive text also replaces the annotation at the
                ' end.
                If row.Try(Of Boolean)("NaoAvaliacao", False) Then
                    Dim obj As New MotivoNaoSujeitoAvaliacao(CInt(row("IDNaoAval")))
                    ajust = obj.Motivo
                End If

                ' FI sums only absence type 1, while acumFaltas (column FT) sums types 1, 4 and 3.
                Dim acumFaltas As Integer = 0
                Dim FI As Integer = 0

                For Each disciplina As DTODisciplina In listaDisciplinas

                    Dim linha As String = "--"
                    Dim idSituacaoMatriculaAnoCurricular As Integer = 0

                    If ajust = "" Then

                        Dim chave As String = idMatricula & "#" & disciplina.Pk_OfertaCurricular
                        If dicSituacao.ContainsKey(chave) Then
                            idSituacaoMatriculaAnoCurricular = CInt(dicSituacao(chave).Item(0))
                        End If

                        ' Situation id 5 shows "NF" and adds its legend with weight 999. That
                        ' discipline's absences and grades are not read.
                        If idSituacaoMatriculaAnoCurricular = 5 Then
                            linha = "NF"
                            ListaNotas("NF - Não Frequenta") = 999
                        Else
                            ' The same filter on enrolment, discipline and option group is applied
                            ' to both the absence table and the grade table.
                            Dim strFiltro = "Fk_Matricula = " & idMatricula & " AND Fk_Disciplina = " & disciplina.Pk_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & disciplina.Fk_GrupoOpcaoDisciplinar

                            If PDAsPorDisciplina Then
                                ' Rows with no Faltas value count as 0 through the Try fallback.
                                FI += CInt(FaltasDataTable.Select(strFiltro & " AND Fk_TipoFalta = 1").Sum(Function(x) x.Try(Of Integer)("Faltas", 0)))
                                acumFaltas += CInt(FaltasDataTable.Select(strFiltro & " AND Fk_TipoFalta IN (1, 4, 3)").Sum(Function(x) x.Try(Of Integer)("Faltas", 0)))
                            Else
                                ' Both totals are still zero only before the first day-count load,
                                ' so the per-student counts are normally added once rather than
                                ' once per discipline. If that load returns zeros, the next
                                ' discipline loads and adds zero again, which leaves the totals
                                ' unchanged.
                                If acumFaltas = 0 AndAlso FI = 0 Then
                                    Dim dtFaltas As DataTable = _FaltasServiceNovoLayout.DaNumeroDiasFaltasPrePriCiclo(idMatricula, dataInicio, dataTermo, False)
                                    acumFaltas += CInt(dtFaltas.Select("FK_TipoFalta IN (1, 4, 3)").Sum(Function(x) CInt(x("Faltas"))))
                                    FI += CInt(dtFaltas.Select("FK_TipoFalta = 1").Sum(Function(x) CInt(x("Faltas"))))
                                End If
                            End If

                            ' Each matching grade row overwrites linha, so the last match wins. A
                            ' grade value takes precedence over an alinea on the same row, and
                            ' only non-numeric grades enter the legend, weighted by OrdemNota.
                            For Each dr As DataRow In NotasDataTable.Select(strFiltro)

                                Dim valorNota As String = dr.Try(Of String)("ValorNota")
                                Dim idAlineaNota As Integer = CInt(dr("Fk_Alinea"))

                                If valorNota <> "" Then
                                    Dim valor = CStr(dr("ValorNota"))
                                    Dim descricao = CStr(dr("DescricaoNota"))
                                    linha = valor
                                    If Not IsNumeric(valor) Then ListaNotas(valor & " - " & descricao) = dr.Try(Of Integer)("OrdemNota", 0)

                                ElseIf idAlineaNota <> 0 Then
                                    Dim valor = CStr(dr("ValorAlinea"))
                                    Dim descricao = CStr(dr("DescricaoAlinea"))
                                    linha = valor
                                    ListaNotasLegenda.Add(valor & " » " & descricao)
                                End If
                            Next


                        End If
                    End If

                    ' Every discipline adds exactly one cell, defaulting to "--", which keeps the
                    ' CF columns aligned.
                    rowAluno.Add(linha)
                Next

                rowAluno.Add(CStr(FI))
                rowAluno.Add(CStr(acumFaltas))

                '''''para as situações de matriculas que não sendo válidas, indicam os anos descontinuados
                Dim DataSituacao As Date = row.Try(Of Date)("DataSituacao", New Date(1900, 1, 1))
                Dim situacao As String = ""
                Dim idSituacao = CInt(row("IDSituacao"))
                Dim obj_situacao As SituacaoMatricula = DicSituacoes(idSituacao)

                ' Situations 1 and 6 leave the annotation empty and situation 4 depends on the
                ' period. Any other id always shows its abbreviation with the date and adds its
                ' legend with weight 999.
                If idSituacao = 1 OrElse idSituacao = 6 Then
                ElseIf idSituacao = 4 Then
                    Dim tstr = obj_situacao.Abreviatura & " - " & DataSituacao.To_ddmmyyyy_ZeroPadded()
                    ' In periods 1 and 2, situation 4 appears only when its date is strictly
                    ' before maxDataSituacaoEF; period 3 always shows it, and any other period
                    ' value leaves it empty.
                    Select Case periodo
                        Case 1, 2
                            situacao = If(DataSituacao < maxDataSituacaoEF, tstr, "")
                        Case 3
                            situacao = tstr
                    End Select

                    If situacao <> "" Then
                        '''So processar a validação RF<18 para as matriculas que entraram noutro ano a retido
                        '''As retidas na propria turma vão processar a validação no loop
                        If ConfigService.VerificaRF Then
                            Dim idade As Integer = New UtilService().CalculaIdade(objIdent.Nascimento, DataSituacao)
                            If idade < 18 Then
                                situacao = "RF - " & DataSituacao.To_ddmmyyyy_ZeroPadded()
                                ListaNotas("RF - Retido por Faltas") = 999
                            End If
                        Else
                            ListaNotas(obj_situacao.Abreviatura & " - " & obj_situacao.Descricao) = 999
                        End If
                    End If

                Else
                    situacao = obj_situacao.Abreviatura & " - " & DataSituacao.To_ddmmyyyy_ZeroPadded()
                    ListaNotas(obj_situacao.Abreviatura & " - " & obj_situacao.Descricao) = 999
                End If

                ' Only in period 3, an annotation still empty is filled from the enrolment's
                ' averbamento alinea, or, when there is none, from ListarMencaoByIdMatricula.
                If Trim(situacao) = "" AndAlso periodo = 3 Then
                    If idAlinea <> 0 Then
                        Dim obj As New TabelaAvaliacaoAlinea(idAlinea)
                        situacao = obj.Valor
                        ListaNotasLegenda.Add(obj.Valor & " » " & obj.Descricao)
                    Else
                        situacao = _matriculaServiceNL.ListarMencaoByIdMatricula(idMatricula, pkTurma)
                    End If

                End If

                ' The non-evaluation motive overrides any situation, alinea or mention text
                ' computed above.
                If ajust <> "" Then situacao = ajust
                rowAluno.Add(situacao)
                rowAluno.Add(CStr(objIdent.NumeroProcesso))

                datatable.Rows.Add(rowAluno.ToArray)
            Next

            datatable.AcceptChanges()

            Dim tUtilService As New UtilService
            ' Ordering by weight ascending puts grade legends (OrdemNota) before every entry
            ' weighted 999. The ordered texts go to the averbamento helper and are reused for
            ' LegendaNota.
            Dim listaAvAdmitidos As List(Of String) = ListaNotas.OrderBy(Function(x) x.Value).Select(Function(x) x.Key).ToList
            ' The helper returns the table that all later steps use, so the result must be
            ' reassigned.
            datatable = tUtilService.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(datatable, "Averbamentos", pkTurma, listaAvAdmitidos)

#Region "Semestres"
            datatable.Columns.Add("LegendaNota", GetType(String))
            datatable.Columns.Add("LegendaAlinea", GetType(String))

            ' Both legends are built once and copied unchanged to every row, so each student row
            ' carries the full legend of the sheet.
            Dim strLegendaNota = String.Join("; ", listaAvAdmitidos.Distinct())
            Dim strLegendaAlinea = String.Join("; ", ListaNotasLegenda.Distinct)

            For Each r As DataRow In datatable.Rows
                r("LegendaNota") = strLegendaNota
                r("LegendaAlinea") = strLegendaAlinea
                r.AcceptChanges()
            Next

            datatable.AcceptChanges()

            ' ordenarAlfa takes precedence; only when it is off does ordemProcesso choose between
            ' NumProcesso and NumOrdem.
            Dim ordenacao As String = "Nome"
            If ordenarAlfa = False Then
                ordenacao = If(ordemProcesso, "NumProcesso", "NumOrdem")
            End If

            ' Blanking happens after the legends are built, so texts contributed by annotations
            ' still appear in LegendaNota even when the Averbamentos column is emptied.
            If Not preencheAverbamento Then
                For Each r As DataRow In datatable.Rows
                    r("Averbamentos") = ""
                    r.AcceptChanges()
                Next
            End If

            Return UtilService.SortDT(Of Integer)(datatable, ordenacao, True)
#End Region

        End Function

    End Class

End Namespace
