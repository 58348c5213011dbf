' Each method fills or adjusts one yearly reference table for a given year, and one private helper
' computes Easter for the holiday table. The table copiers (income-tax brackets, IRT,
' mutual-agreement rates, activities, holidays, performance grades) follow one pattern. They count
' the rows for Ano, and only when there are none they read the rows of Ano - 1 and save a copy of
' each under Ano. The vacation-days table instead writes a single computed row. The two step-table
' routines under "Motorista" work through direct SQL on Escaloes and PessoalEscaloes: one rewrites
' matching steps and logs each change, the other detaches steps from staff records and groups.
Imports System.Data.SqlClient
Imports InovarDal.DALPESSOAL
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Imports TalroZo.GLOBAL_
Imports TalroZo.EmailService
Imports TalroZo.ConfigService
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared



Namespace Pessoal
    Partial Public Class AnoLectivoService
#Region "Motorista"

        ''' <summary>
        ''' Finds every step whose category name, step code and remuneration position match the old
        ''' values, through the GrupoEscalao and CategoriaProfissional joins. Each match is moved to
        ''' the new step code, position, index and salary. Matching is by these three values, not by
        ''' key, so several steps across different groups can be rewritten by one call.
        ''' </summary>
        Private Sub UpdateValoresTabelaEscaloes(ByVal PosicaoRemuAntiga As Integer, ByVal PosicaoRemuNova As Integer, ByVal EscalaoAntigo As String, ByVal NovoEscalao As String, ByVal CategoriaProf As String, ByVal Indice As Integer, ByVal NovoValor As Double, ByVal UtilizadorLOG As String, ByVal Ano As Integer)
            Dim Pk_Esc As Integer
            Dim NovoValorAntigo As Double

            Dim sSql As String = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento "
            sSql = sSql & "FROM Escaloes INNER JOIN "
            sSql = sSql & "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao INNER JOIN "
            sSql = sSql & "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional "
            sSql = sSql & "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) AND (Escaloes.Escalao = @EscalaoAntigo) AND (Escaloes.PosicaoRemuneratoria = @PosicaoRemuAntiga) "

            Dim dt As DataTable = SQL.Q(BdItem.Pessoal, sSql, SQL.Parameter("CategoriaProf", CategoriaProf), SQL.Parameter("EscalaoAntigo", EscalaoAntigo), SQL.Parameter("PosicaoRemuAntiga", PosicaoRemuAntiga))
            ' No match means nothing to log or update, so the method ends without touching D_LOG.
            If dt.Rows.Count = 0 Then Return

            For Each Row As DataRow In dt.Rows
                Pk_Esc = Row.Try("PK_Escaloes", 0)
                NovoValorAntigo = Row.Try("Vencimento", 0.0)
                ' Decimal commas are replaced by dots in both amounts. With a comma-decimal
                ' culture, an old value of 1234,5 and a new one of 1300 appear as "De:1234.5;
                ' Para:1300".
                Dim logAtualizacao As String = "Atualizou PK:" & Pk_Esc & "; Categoria:" & CategoriaProf & "; Escalao:" & EscalaoAntigo & "; PosicaoRemuneratoria:" & PosicaoRemuAntiga & "; Indice:" & Row.Try("Indice", 0) & "; " & "De:" & Replace(NovoValorAntigo, ",", ".") & "; Para:" & Replace(NovoValor, ",", ".") & ""

                ' The log row is written before the update for each step, so the text records the
                ' value as it stood before the change. If the update then fails, the log row
                ' already exists.
                sSql = "INSERT INTO D_LOG (AnoEconomico, TipoLOG, RegistoLOG, AnexoLOG, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy) "
                sSql = sSql & "VALUES (@Ano, @AtualizaTabelaEscaloes, @Texto, NULL, GETDATE(), @UtilizadorLOG, GETDATE(), @UtilizadorLOG)"
                ' The log type embeds the year, e.g. Ano 2025 gives "ATUALIZACAO TABELA ESCALOES
                ' ND 2025_V2".
                SQL.X(SubsonicProviderHelpers.Pessoal, sSql, SQL.Parameter("Ano", Ano), SQL.Parameter("AtualizaTabelaEscaloes", "ATUALIZACAO TABELA ESCALOES ND " & Ano & "_V2"), SQL.Parameter("Texto", logAtualizacao), SQL.Parameter("UtilizadorLOG", UtilizadorLOG))

                sSql = "UPDATE Escaloes SET Escalao = @NovoEscalao, PosicaoRemuneratoria = @PosicaoRemuNova, Indice = @Indice, Vencimento = @NovoValor WHERE (PK_Escaloes = @PK) "
                ' NovoValor is passed as text with a dot decimal separator, not as a Double, so
                ' the conversion to the Vencimento column happens on the database side.
                SQL.X(SubsonicProviderHelpers.Pessoal, sSql, SQL.Parameter("NovoEscalao", NovoEscalao), SQL.Parameter("PosicaoRemuNova", PosicaoRemuNova), SQL.Parameter("Indice", Indice), SQL.Parameter("NovoValor", Replace(NovoValor, ",", ".")), SQL.Parameter("PK", Pk_Esc))
            Next
        End Sub

        ''' <summary>
        ''' Detaches a step from the staff records that reference it, by negating their IDEscalao.
        ''' It then detaches the step itself from its group by negating IDGrupoEscalao, but only
        ''' when none of those staff records has a change date. Negated keys no longer match the
        ''' positive keys used in these joins, so later lookups skip both.
        ''' </summary>
        Private Sub RemoveEscalao(ByVal PosicaoRemuAntiga As Integer, ByVal EscalaoAntigo As String, ByVal CategoriaProf As String, ByVal UtilizadorLOG As String)
            Dim TabelaDesatualizada As DateTime
            Dim PK_Escalao As Integer = 0
            Dim PodeApagarEscalao As Boolean = True
            Dim EscaloesApagar As New Dictionary(Of Integer, Boolean)

            Dim sSql As String = "SELECT Escaloes.PK_Escaloes, Escaloes.Escalao, Escaloes.Indice, Escaloes.Anos, Escaloes.Vencimento, PessoalEscaloes.DataAlteracao, PessoalEscaloes.PK_PessoalEscaloes "
            sSql = sSql & "FROM Escaloes INNER JOIN "
            sSql = sSql & "GrupoEscalao ON Escaloes.IDGrupoEscalao = GrupoEscalao.PK_GrupoEscalao INNER JOIN "
            sSql = sSql & "CategoriaProfissional ON GrupoEscalao.IDCategoria = CategoriaProfissional.PK_CategoriaProfissional INNER JOIN "
            ' This inner join returns only steps linked to at least one PessoalEscaloes row. A
            ' matching step with no staff links is not returned, so it is neither flagged nor
            ' removed from its group.
            sSql = sSql & "PessoalEscaloes ON PessoalEscaloes.IDEscalao = Escaloes.PK_Escaloes  "
            sSql = sSql & "WHERE (CategoriaProfissional.CATEGORIA = @CategoriaProf) AND (Escaloes.Escalao = @EscalaoAntigo) AND (Escaloes.PosicaoRemuneratoria = @PosicaoRemuAntiga) "

            Dim dt As DataTable = SQL.Q(BdItem.Pessoal, sSql, SQL.Parameter("CategoriaProf", CategoriaProf), SQL.Parameter("EscalaoAntigo", EscalaoAntigo), SQL.Parameter("PosicaoRemuAntiga", PosicaoRemuAntiga))
            If dt.Rows.Count = 0 Then Return

            For Each Row As DataRow In dt.Rows
                PK_Escalao = Row.Try("PK_Escaloes", 0)
                ' A missing change date falls back to 1 January 1900, which the year test below
                ' reads as "no change recorded".
                TabelaDesatualizada = Row.Try("DataAlteracao", New DateTime(1900, 1, 1))
                TabelaDesatualizada = TabelaDesatualizada.Date
                ' Each step starts as removable the first time it is seen. One dated staff record
                ' is enough to set it to False. Because the key already exists on later rows, a
                ' later undated row cannot set it back to True.
                If Not EscaloesApagar.ContainsKey(PK_Escalao) Then EscaloesApagar(PK_Escalao) = True
                If TabelaDesatualizada.Year > 1900 Then EscaloesApagar(PK_Escalao) = False
                ' Every matched staff link is negated, whatever the step's flag. Staff records are
                ' detached even when their step stays in its group.
                sSql = "UPDATE PessoalEscaloes SET IDEscalao = -1 * IDEscalao, ModifiedON = GETDATE(), ModifiedBY = @UtilizadorLOG  WHERE (PK_PessoalEscaloes = @PkPessoalEscaloes) "
                SQL.X(SubsonicProviderHelpers.Pessoal, sSql, SQL.Parameter("UtilizadorLOG", UtilizadorLOG), SQL.Parameter("PkPessoalEscaloes", Row.Try("PK_PessoalEscaloes", 0)))
            Next

            ' The second pass runs after all rows are read, so each step's flag reflects all of
            ' its staff links, not only the first.
            For Each Escalao As KeyValuePair(Of Integer, Boolean) In EscaloesApagar
                PK_Escalao = Escalao.Key
                PodeApagarEscalao = Escalao.Value
                If (PodeApagarEscalao = True) Then
                    ' Negating IDGrupoEscalao takes the step out of the GrupoEscalao join these
                    ' queries use. PK_Escalao holds each matching step in turn.
                    sSql = "UPDATE Escaloes SET IDGrupoEscalao = -1 * IDGrupoEscalao WHERE (PK_Escaloes = @PKEscalao) "
                    SQL.X(SubsonicProviderHelpers.Pessoal, sSql, SQL.Parameter("PKEscalao", PK_Escalao))
                End If
            Next
        End Sub
#End Region

#Region "Tabelas de Calculo "

        ''' <summary>
        ''' Copies the previous year's income-tax brackets to Ano when Ano has none yet. On a second
        ''' call it finds rows for Ano and does nothing.
        ''' </summary>
        Public Sub ActualizaTabelasIRS(ByVal Ano As Integer, ByVal LogUtilizadorIP As String)
            Dim ObjUtilGlobal As New UtilService
            Dim ObjTabelaIR As TabelaIR
            Dim ObjTabelaIRSVersao As TabelaIRSVersao
            Dim dsIR As DataSet = DB.Select(TabelaIR.Columns.Pk_TabelaIRS).From(TabelaIR.Schema) _
                                          .Where(TabelaIR.AnoCivilColumn).IsEqualTo(Ano).ExecuteDataSet

            Dim dsIRNovo As DataSet
            If dsIR.Tables(0).Rows.Count = 0 Then
                dsIRNovo = DB.Select.From(TabelaIR.Schema) _
                                          .Where(TabelaIR.Columns.AnoCivil).IsEqualTo(Ano - 1).ExecuteDataSet

                For Each rTabIR As DataRow In dsIRNovo.Tables(0).Rows
                    Dim tipoRTabIR As String = rTabIR.Try(Of String)("Tipo", "")
                    ' From 2024 on, only rows whose Tipo starts with "T" are carried forward. For
                    ' Ano 2025, a 2024 row with a Tipo not starting with "T" is skipped.
                    If Ano > 2023 AndAlso Not tipoRTabIR.StartsWith("T") Then Continue For  'vai deixar de existir a partir de 2024

                    ObjTabelaIR = New TabelaIR(0)
                    ObjTabelaIR.AnoCivil = Ano
                    ObjTabelaIR.Tipo = tipoRTabIR
                    ObjTabelaIR.Descricao = ObjUtilGlobal.TryGetValue(Of String)(rTabIR("Descricao"), "")
                    ObjTabelaIR.LimiteInferior = ObjUtilGlobal.TryGetValue(Of Double)(rTabIR("LimiteInferior"), 0)
                    ObjTabelaIR.LimiteSuperior = ObjUtilGlobal.TryGetValue(Of Double)(rTabIR("LimiteSuperior"), 0)
                    ObjTabelaIR.Dep0 = ObjUtilGlobal.TryGetValue(Of Double)(rTabIR("Dep0"), 0)
                    ObjTabelaIR.Dep1 = ObjUtilGlobal.TryGetValue(Of Double)(rTabIR("Dep1"), 0)
                    ObjTabelaIR.Dep2 = ObjUtilGlobal.TryGetValue(Of Double)(rTabIR("Dep2"), 0)
                    ObjTabelaIR.Dep3 = ObjUtilGlobal.TryGetValue(Of Double)(rTabIR("Dep3"), 0)
                    ObjTabelaIR.Dep4 = ObjUtilGlobal.TryGetValue(Of Double)(rTabIR("Dep4"), 0)
                    ObjTabelaIR.Dep5Mais = ObjUtilGlobal.TryGetValue(Of Double)(rTabIR("Dep5Mais"), 0)
                    ObjTabelaIR.TxMarginalMaxima = rTabIR.Try(Of Double)("TxMarginalMaxima", 0)
                    ObjTabelaIR.ParcelaAbater = rTabIR.Try(Of Double)("ParcelaAbater", 0)
                    ObjTabelaIR.ParcelaAbaterComFormula = rTabIR.Try(Of Boolean)("ParcelaAbaterComFormula", False)
                    ObjTabelaIR.ParcelaAbaterX1 = rTabIR.Try(Of Double)("ParcelaAbaterX1", 0)
                    ObjTabelaIR.ParcelaAbaterX2 = rTabIR.Try(Of Double)("ParcelaAbaterX2", 0)
                    ObjTabelaIR.ParcelaAbaterX3 = rTabIR.Try(Of Double)("ParcelaAbaterX3", 0)
                    ObjTabelaIR.ParcelaAdicionalAbaterDep = rTabIR.Try(Of Double)("ParcelaAdicionalAbaterDep", 0)

                    ObjTabelaIR.Save(LogUtilizadorIP)
                Next

                ' A version row such as "2025.0" for Ano 2025 is saved whenever Ano had no
                ' brackets. This happens even if no bracket was copied because the previous year
                ' was empty or fully filtered.
                ObjTabelaIRSVersao = New TabelaIRSVersao(0)
                ObjTabelaIRSVersao.Ano = Ano
                ObjTabelaIRSVersao.Versao = Ano & ".0"
                ObjTabelaIRSVersao.Save(LogUtilizadorIP)
            End If
        End Sub

        ''' <summary>
        ''' Same copy-forward pattern for the IRT brackets, carrying the limits, installment and
        ''' excess fields over unchanged.
        ''' </summary>
        Public Sub ActualizaTabelasIRT(ByVal Ano As Integer, ByVal LogUtilizadorIP As String)
            Dim ObjTabelaIRT As TabelaIRT
            ' Rows with DeletedOn set are ignored here and in the source query. A year holding
            ' only deleted rows counts as empty, and deleted rows of Ano - 1 are never copied.
            Dim dsIRT As DataSet = DB.Select(TabelaIRT.Columns.Pk_Irt).From(TabelaIRT.Schema) _
                                          .Where(TabelaIRT.AnoCivilColumn).IsEqualTo(Ano).And(TabelaIRT.DeletedOnColumn).IsNull.ExecuteDataSet

            Dim dsIRNovo As DataSet
            If dsIRT.Tables(0).Rows.Count = 0 Then
                dsIRNovo = DB.Select.From(TabelaIRT.Schema) _
                                          .Where(TabelaIRT.AnoCivilColumn).IsEqualTo(Ano - 1).And(TabelaIRT.DeletedOnColumn).IsNull.ExecuteDataSet

                For Each rTabIRT As DataRow In dsIRNovo.Tables(0).Rows
                    ObjTabelaIRT = New TabelaIRT(0)
                    ObjTabelaIRT.AnoCivil = Ano
                    ObjTabelaIRT.Escalao = rTabIRT.Try(Of String)("Escalao", "")
                    ObjTabelaIRT.LimiteDe = rTabIRT.Try(Of Double)("LimiteDe", 0)
                    ObjTabelaIRT.LimiteAte = rTabIRT.Try(Of Double)("LimiteAte", 0)
                    ObjTabelaIRT.TipoParcela = rTabIRT.Try(Of String)("TipoParcela", "")
                    ObjTabelaIRT.ValorParcela = rTabIRT.Try(Of Double)("ValorParcela", 0)
                    ObjTabelaIRT.Taxa = rTabIRT.Try(Of Double)("Taxa", 0)
                    ObjTabelaIRT.TipoExcesso = rTabIRT.Try(Of String)("TipoExcesso", "")
                    ObjTabelaIRT.ValorExcesso = rTabIRT.Try(Of Double)("ValorExcesso", 0)

                    ObjTabelaIRT.Save(LogUtilizadorIP)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Same copy-forward pattern for the mutual-agreement rate table, carrying only the two
        ''' limits and the rate, with 0 when a value is missing.
        ''' </summary>
        Public Sub ActualizaTabelasIRSMutuoAcordo(ByVal Ano As Integer, ByVal LogUtilizadorIP As String)
            Dim ObjUtilGlobal As New UtilService
            Dim ObjTabelaIRSMutuoAcordo As TabelaIRSMutuoAcordo
            Dim dsIRMutuoAcordo As DataSet = DB.Select(TabelaIRSMutuoAcordo.Columns.Pk_TabelaIRSMutuoAcordo).From(TabelaIRSMutuoAcordo.Schema) _
                                          .Where(TabelaIRSMutuoAcordo.AnoCivilColumn).IsEqualTo(Ano).ExecuteDataSet

            Dim dsIRNovo As DataSet
            If dsIRMutuoAcordo.Tables(0).Rows.Count = 0 Then
                dsIRNovo = DB.Select.From(TabelaIRSMutuoAcordo.Schema) _
                                          .Where(TabelaIRSMutuoAcordo.Columns.AnoCivil).IsEqualTo(Ano - 1).ExecuteDataSet

                For Each rTablIRSMA As DataRow In dsIRNovo.Tables(0).Rows
                    ObjTabelaIRSMutuoAcordo = New TabelaIRSMutuoAcordo(0)
                    ObjTabelaIRSMutuoAcordo.AnoCivil = Ano
                    ObjTabelaIRSMutuoAcordo.LimiteInferior = ObjUtilGlobal.TryGetValue(Of Double)(rTablIRSMA("LimiteInferior"), 0)
                    ObjTabelaIRSMutuoAcordo.LimiteSuperior = ObjUtilGlobal.TryGetValue(Of Double)(rTablIRSMA("LimiteSuperior"), 0)
                    ObjTabelaIRSMutuoAcordo.Taxa = ObjUtilGlobal.TryGetValue(Of Double)(rTablIRSMA("Taxa"), 0)

                    ObjTabelaIRSMutuoAcordo.Save(LogUtilizadorIP)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Copies the previous year's activity codes to Ano when Ano has no activity rows.
        ''' </summary>
        Public Sub ActualizaTabelaActividade(ByVal Ano As Integer, ByVal LogUtilizadorIP As String)
            Dim ObjTabelaActividade As TabelaActividade
            Dim dsActividade As DataSet = DB.Select(TabelaActividade.Columns.Pk_Actividade).From(TabelaActividade.Schema) _
                                          .Where(TabelaActividade.Columns.AnoCivil).IsEqualTo(Ano).ExecuteDataSet

            Dim dsActividadeNovo As DataSet
            If dsActividade.Tables(0).Rows.Count = 0 Then
                dsActividadeNovo = DB.Select.From(TabelaActividade.Schema) _
                                          .Where(TabelaActividade.Columns.AnoCivil).IsEqualTo(Ano - 1).ExecuteDataSet

                For Each rTablActividade As DataRow In dsActividadeNovo.Tables(0).Rows
                    ObjTabelaActividade = New TabelaActividade(0)
                    ' These fields are converted with CInt and no fallback, unlike the copiers
                    ' above. A null Actividade or CodME raises an exception partway through, after
                    ' the earlier rows have already been saved.
                    ObjTabelaActividade.Actividade = CInt(rTablActividade("Actividade"))
                    ObjTabelaActividade.AnoCivil = Ano
                    ObjTabelaActividade.CodME = CInt(rTablActividade("CodME"))

                    ObjTabelaActividade.Save(LogUtilizadorIP)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds Ano's holidays from the previous year's fixed holidays, moving each to the same
        ''' day and month of Ano. Good Friday, Easter and Corpus Christi are then re-dated. The new
        ''' rows are collected and saved together at the end.
        ''' </summary>
        Private Sub ActualizaTabelaFeriados(ByVal Ano As Integer, ByVal UtilizadorLOG As String)
            '--Cria tabelas com o Ano Lectivo seleccionado
            Dim ObjTabelaFeriados As New TabFeriadoCollection
            Dim oTabFeriado As TabFeriado

            Dim dsTabFeriado As DataSet
            dsTabFeriado = DB.Select(TabFeriado.Columns.Pk_TabFeriado).From(TabFeriado.Schema) _
                .Where(TabFeriado.Columns.AnoCivil).IsEqualTo(Ano).ExecuteDataSet
            If dsTabFeriado.Tables(0).Rows.Count = 0 Then


                ' Only rows with FeriadoFixo not equal to 0 are read, so holidays flagged as not
                ' fixed in Ano - 1 are not carried forward.
                Dim dsFeriadosNovo As DataSet = DB.Select.From(TabFeriado.Schema) _
                    .Where(TabFeriado.Columns.AnoCivil).IsEqualTo(Ano - 1).And(TabFeriado.Columns.FeriadoFixo).IsNotEqualTo(0).ExecuteDataSet

                'Percorre Feriados e converte data para o ano novo
                For Each rFeriado As DataRow In dsFeriadosNovo.Tables(0).Rows
                    ' The new date is built as text "day-month-Ano" and parsed by CDate under the
                    ' current culture, so it relies on a day-first date order. A 29 February
                    ' source date makes the parse fail when Ano is not a leap year.
                    oTabFeriado = New TabFeriado(0)
                    'Todos os Feriados são Fixos (o que muda é o ano) pelo que a data facilmente é calculada com o cálculo mais abaixo

                    oTabFeriado.DataFeriado = CDate(Day(CDate(rFeriado("DataFeriado")).Date) & "-" & Month(CDate(rFeriado("DataFeriado")).Date) & "-" & Ano).Date
                    oTabFeriado.Descricao = rFeriado.Try(Of String)("Descricao", "")
                    oTabFeriado.AnulaSab = rFeriado.Try(Of Boolean)("AnulaSab", False)
                    oTabFeriado.AnulaDom = rFeriado.Try(Of Boolean)("AnulaDom", False)
                    oTabFeriado.AnoCivil = CShort(Ano)
                    ' These three flags are set for every copied row, whatever the source row
                    ' held. A municipal holiday from the previous year is therefore stored as
                    ' national.
                    oTabFeriado.FeriadoNacional = True
                    oTabFeriado.FeriadoMunicipal = False
                    oTabFeriado.FeriadoFixo = True

                    ' Moveable dates are corrected from the Easter date of the year, matching the
                    ' description case-insensitively.
                    Select Case Ano
                        ' For 2019 the two dates are set directly. DataPascoa gives Easter on 21
                        ' April 2019, so they match the computed Good Friday, 19 April, and Corpus
                        ' Christi, 20 June. In this branch a row named "Páscoa" keeps its copied
                        ' day and month.
                        Case 2019
                            If UCase(oTabFeriado.Descricao) = UCase("Sexta-Feira Santa") Then
                                oTabFeriado.DataFeriado = New DateTime(Ano, 4, 19).Date
                            ElseIf UCase(oTabFeriado.Descricao) = UCase("Corpo de Deus") Then
                                oTabFeriado.DataFeriado = New DateTime(Ano, 6, 20).Date
                            End If
                        ' Example for 2025: Easter falls on 20 April, so Good Friday becomes 18
                        ' April and Corpus Christi, 60 days after Easter, becomes 19 June.
                        Case Else
                            If UCase(oTabFeriado.Descricao) = UCase("Sexta-Feira Santa") Then
                                oTabFeriado.DataFeriado = DataPascoa(Ano).AddDays(-2).Date
                            ElseIf UCase(oTabFeriado.Descricao) = UCase("Páscoa") Then
                                oTabFeriado.DataFeriado = DataPascoa(Ano).Date
                            ElseIf UCase(oTabFeriado.Descricao) = UCase("Corpo de Deus") Then
                                oTabFeriado.DataFeriado = DataPascoa(Ano).AddDays(60).Date
                            End If
                    End Select

                    ObjTabelaFeriados.Add(oTabFeriado)
                Next
            End If

            ' BatchSave runs even when Ano already had holidays, in which case the collection is
            ' empty.
            ObjTabelaFeriados.BatchSave(UtilizadorLOG)
        End Sub


        ''' <summary>
        ''' Computes the Gregorian Easter Sunday for Ano with integer-only arithmetic. a is the
        ''' year's position in the 19-year lunar cycle, and b and c split the year into century and
        ''' year within century. f and g correct for century leap-year and lunar drift, h locates
        ''' the paschal full moon, and l counts the days to the following Sunday.
        ''' </summary>
        Private Function DataPascoa(ByVal Ano As Integer) As DateTime
            Dim a As Integer = Ano Mod 19
            Dim b As Integer = Ano \ 100
            Dim c As Integer = Ano Mod 100
            Dim d As Integer = b \ 4
            Dim e As Integer = b Mod 4
            Dim f As Integer = (b + 8) \ 25
            Dim g As Integer = (b - f + 1) \ 3
            Dim h As Integer = (19 * a + b - d - g + 15) Mod 30
            Dim i As Integer = c \ 4
            Dim k As Integer = c Mod 4
            Dim l As Integer = (32 + 2 * e + 2 * i - h - k) Mod 7
            ' m is 1 only in the rare years where h and l would push Easter past 25 April.
            ' Subtracting 7 * m pulls it back one week.
            Dim m As Integer = (a + 11 * h + 22 * l) \ 451
            ' For 2025: h = 23, l = 6 and m = 0, so 23 + 6 + 114 = 143. Then 143 \ 31 gives month
            ' 4, and 143 Mod 31 + 1 gives day 20, which is 20 April 2025.
            Dim mes As Integer = (h + l - 7 * m + 114) \ 31
            Dim dia As Integer = ((h + l - 7 * m + 114) Mod 31) + 1
            Return New DateTime(Ano, mes, dia)
        End Function

        ''' <summary>
        ''' Creates Ano's vacation row with a school-year label and 25 days, but only when no row
        ''' exists for Ano. Unlike the copiers, nothing is read from the previous year.
        ''' </summary>
        Public Sub ActualizaTabelaFeriasPorAno(ByVal Ano As Integer, ByVal LogUtilizadorIP As String)
            Dim AnoLectivo As String
            Dim ObjFeriasPorAno As FeriasPorAno
            Dim dsFeriasPorAno As DataSet = DB.Select(FeriasPorAno.Columns.Pk_FeriasPorAno).From(FeriasPorAno.Schema) _
                                          .Where(FeriasPorAno.Columns.AnoCivil).IsEqualTo(Ano).ExecuteDataSet
            If dsFeriasPorAno.Tables(0).Rows.Count = 0 Then
                AnoLectivo = ""
                ' The digit tests assume a four-digit year, with Mid position 4 as the last digit.
                ' For last digits 0 to 8 the label joins the third digit with the last digit plus
                ' one, so 2024 gives "2024/25". The + binds before &, so the increment happens
                ' before concatenation.
                Select Case CInt(Mid(CStr(Ano), 4, 1))
                    Case 0 To 8
                        AnoLectivo = Ano & "/" & Mid(CStr(Ano), 3, 1) & CInt(Mid(CStr(Ano), 4, 1)) + 1
                    Case Else
                        ' A last digit of 9 rolls the decade: 2029 gives "2029/30". When the third
                        ' digit is also 9 the century rolls, so 2099 gives "2099/00".
                        If CInt(Mid(CStr(Ano), 3, 1)) = 9 Then
                            AnoLectivo = Ano & "/00"
                        Else
                            AnoLectivo = Ano & "/" & CInt(Mid(CStr(Ano), 3, 2)) + 1
                        End If
                End Select
                ObjFeriasPorAno = New FeriasPorAno(0)
                ObjFeriasPorAno.AnoCivil = Ano
                ObjFeriasPorAno.AnoLectivo = AnoLectivo
                ' The day count is always 25, not carried over from the previous year's row.
                ObjFeriasPorAno.Dias = 25
                ObjFeriasPorAno.Save(LogUtilizadorIP)
            End If
        End Sub

        ''' <summary>
        ''' Copies the previous year's performance-grade rows to Ano, stamping each with a
        ''' school-year label. The label is computed before the existence check, so it is built on
        ''' every call.
        ''' </summary>
        Private Sub ActualizaTabelaAvaliacaoDesempenho(ByVal Ano As Integer, ByVal LogUtilizadorIP As String)
            Dim oTabelaAvaliacao As TabelaAvaliacaoDesempenho
            Dim AnoFinal As Integer
            Dim AnoLectivo As String
            AnoFinal = CInt(Mid(CStr(Ano), 3, 2)) + 1
            ' The last two digits plus one give the second half of the label. 2024 gives
            ' "2024/25", 2008 gives 9 and is padded to "2008/09", and 2099 gives 100, which
            ' becomes "2099/00".
            AnoLectivo = Ano & "/" & IIf(AnoFinal < 10, "0", "") & IIf(AnoFinal > 99, "00", AnoFinal)

            Dim dsTabelaAvalDes As DataSet = DB.Select(TabelaAvaliacaoDesempenho.Columns.Pk_TabelaAvaliacaoDesempenho).From(TabelaAvaliacaoDesempenho.Schema) _
                                          .Where(TabelaAvaliacaoDesempenho.Columns.AnoCivil).IsEqualTo(Ano).ExecuteDataSet
            Dim dsTabelaAvalDesNovo As DataSet
            If dsTabelaAvalDes.Tables(0).Rows.Count = 0 Then
                dsTabelaAvalDesNovo = DB.Select.From(TabelaAvaliacaoDesempenho.Schema) _
                                          .Where(TabelaAvaliacaoDesempenho.Columns.AnoCivil).IsEqualTo(Ano - 1).ExecuteDataSet
                For Each rTablAvaliacao As DataRow In dsTabelaAvalDesNovo.Tables(0).Rows
                    oTabelaAvaliacao = New TabelaAvaliacaoDesempenho(0)
                    oTabelaAvaliacao.AnoCivil = Ano
                    oTabelaAvaliacao.AnoLectivo = AnoLectivo
                    ' Docente and Nota use CBool and CStr with no fallback. A null in either
                    ' raises an exception, leaving any rows saved before it in place.
                    oTabelaAvaliacao.Docente = CBool(rTablAvaliacao("Docente"))
                    oTabelaAvaliacao.Nota = CStr(rTablAvaliacao("Nota"))

                    oTabelaAvaliacao.Save(LogUtilizadorIP)
                Next
            End If
        End Sub

#End Region

    End Class
End Namespace
