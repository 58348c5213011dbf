' Builds the annual IRS file lines for one school and year from salary discounts, two pension/IRS
' query results and the monthly IRS file already stored. The public method collects each person's
' identifying data and sums their taxable and withheld amounts. For social contribution discounts
' it records the gap between what the monthly file holds and what was actually discounted, using
' the five private readers to fetch the monthly file sums. Type B charge lines are appended
' afterwards. From 2015 the whole list and the discount table are passed on to update the optional
' contributions.
Imports System.Collections.Generic
Imports System.Linq
Imports TalroZo.DALDTOs
Imports TalroZo.FaturaEletronica
Imports MilaLia.Avaliacoes
Imports TalroZo.Pessoal.IRSDecl
Imports MilaLia.Core

Imports System.Web
Imports System.Transactions
Imports System.Data.SqlClient
Imports System.Linq.Enumerable
Imports Globals = Relatorios.Common.Globals
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports InovarDal.SubSonicHelper
Imports InovarDal.DALPESSOAL
Imports Newtonsoft.Json.Linq
Imports MilaLia.Core.Utils.MailService
Imports Newtonsoft.Json
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal

    Partial Public Class IRSService

        ''' <summary>
        ''' Returns the arrears taxable amount already reported in the monthly IRS file for one
        ''' person, month and year, summed over every value row of that person in matching files and
        ''' rounded to two decimals.
        ''' </summary>
        Private Function GetTributavelAnosanterioresFicheiroMensalIRS(ByVal FKPessoal As Integer, ByVal Mes As Integer, ByVal Ano As Integer) As Double
            Dim D_Ret As Double

            ' The inner join ties each value row to its file header, because the year and month
            ' filters are on the header while the person filter is on the value row.
            Dim D_Read As DataSet = DB.Select("SUM(" & FicheiroIRSValore.Columns.ValorAnosAnteriores & ") AS Total").From(FicheiroIR.Schema).InnerJoin(FicheiroIRSValore.Fk_FicheiroIRSColumn, FicheiroIR.Pk_FicheiroIRSColumn).Where(FicheiroIR.Columns.Ano).IsEqualTo(Ano).And(FicheiroIRSValore.Columns.Fk_Pessoal).IsEqualTo(FKPessoal).And(FicheiroIR.Columns.Mes).IsEqualTo(Mes).ExecuteDataSet
            If D_Read.Tables(0).Rows.Count <> 0 Then
                If Not (D_Read.Tables(0).Rows(0)(0) Is System.DBNull.Value) Then
                    ' Rounding to two decimals matters because the caller compares this result for
                    ' exact equality with a row value rounded the same way.
                    D_Ret = Math.Round(CDbl(D_Read.Tables(0).Rows(0)(0)), 2)
                End If
            End If

            Return D_Ret
        End Function

        ''' <summary>
        ''' Same query shape as the arrears reader but sums the ADSE contributions column; the
        ''' annual calculation compares it with discount types 3, 33 and 14 to 17.
        ''' </summary>
        Private Function GetTotalContribuicoesADSEFicheiroMensalIRS(ByVal FKPessoal As Integer, ByVal Mes As Integer, ByVal Ano As Integer) As Double
            Dim D_Ret As Double

            Dim D_Read As DataSet = DB.Select("SUM(" & FicheiroIRSValore.Columns.ContribuicoesADSE & ") AS Total ").From(FicheiroIR.Schema).InnerJoin(FicheiroIRSValore.Fk_FicheiroIRSColumn, FicheiroIR.Pk_FicheiroIRSColumn).Where(FicheiroIR.Columns.Ano).IsEqualTo(Ano).And(FicheiroIRSValore.Columns.Fk_Pessoal).IsEqualTo(FKPessoal).And(FicheiroIR.Columns.Mes).IsEqualTo(Mes).ExecuteDataSet
            If D_Read.Tables(0).Rows.Count <> 0 Then
                If Not (D_Read.Tables(0).Rows(0)(0) Is System.DBNull.Value) Then
                    D_Ret = Math.Round(CDbl(D_Read.Tables(0).Rows(0)(0)), 2)
                End If
            End If

            Return D_Ret
        End Function

        ''' <summary>
        ''' Sums the CGA contributions held in the monthly IRS file for the person and month,
        ''' rounded to two decimals, for comparison with discount type 4.
        ''' </summary>
        Private Function GetTotalContribuicoesCGAFicheiroMensalIRS(ByVal FKPessoal As Integer, ByVal Mes As Integer, ByVal Ano As Integer) As Double
            Dim D_Ret As Double

            Dim D_Read As DataSet = DB.Select("SUM(" & FicheiroIRSValore.Columns.ContribuicoesCGA & ") AS Total ").From(FicheiroIR.Schema).InnerJoin(FicheiroIRSValore.Fk_FicheiroIRSColumn, FicheiroIR.Pk_FicheiroIRSColumn).Where(FicheiroIR.Columns.Ano).IsEqualTo(Ano).And(FicheiroIRSValore.Columns.Fk_Pessoal).IsEqualTo(FKPessoal).And(FicheiroIR.Columns.Mes).IsEqualTo(Mes).ExecuteDataSet
            If D_Read.Tables(0).Rows.Count <> 0 Then
                If Not (D_Read.Tables(0).Rows(0)(0) Is System.DBNull.Value) Then
                    D_Ret = Math.Round(CDbl(D_Read.Tables(0).Rows(0)(0)), 2)
                End If
            End If

            Return D_Ret
        End Function

        ''' <summary>
        ''' Sums the SS contributions held in the monthly IRS file for the person and month, rounded
        ''' to two decimals, for comparison with discount type 12.
        ''' </summary>
        Private Function GetTotalContribuicoesSSFicheiroMensalIRS(ByVal FKPessoal As Integer, ByVal Mes As Integer, ByVal Ano As Integer) As Double
            Dim D_Ret As Double

            Dim D_Read As DataSet = DB.Select("SUM(" & FicheiroIRSValore.Columns.ContribuicoesSS & ") AS Total ").From(FicheiroIR.Schema).InnerJoin(FicheiroIRSValore.Fk_FicheiroIRSColumn, FicheiroIR.Pk_FicheiroIRSColumn).Where(FicheiroIR.Columns.Ano).IsEqualTo(Ano).And(FicheiroIRSValore.Columns.Fk_Pessoal).IsEqualTo(FKPessoal).And(FicheiroIR.Columns.Mes).IsEqualTo(Mes).ExecuteDataSet
            If D_Read.Tables(0).Rows.Count <> 0 Then
                If Not (D_Read.Tables(0).Rows(0)(0) Is System.DBNull.Value) Then
                    D_Ret = Math.Round(CDbl(D_Read.Tables(0).Rows(0)(0)), 2)
                End If
            End If

            Return D_Ret
        End Function

        ''' <summary>
        ''' Sums the union dues column of the monthly IRS file for the person and month; the annual
        ''' calculation compares it with discount type 2.
        ''' </summary>
        Private Function GetTotalContribuicoesSindicatoFicheiroMensalIRS(ByVal FKPessoal As Integer, ByVal Mes As Integer, ByVal Ano As Integer) As Double
            Dim D_Ret As Double

            ' Like the other four readers, this sums every matching row for the same person and
            ' month, and no rows gives 0.
            Dim D_Read As DataSet = DB.Select("SUM(" & FicheiroIRSValore.Columns.QuotizacaoSindicatos & ") AS Total ").From(FicheiroIR.Schema).InnerJoin(FicheiroIRSValore.Fk_FicheiroIRSColumn, FicheiroIR.Pk_FicheiroIRSColumn).Where(FicheiroIR.Columns.Ano).IsEqualTo(Ano).And(FicheiroIRSValore.Columns.Fk_Pessoal).IsEqualTo(FKPessoal).And(FicheiroIR.Columns.Mes).IsEqualTo(Mes).ExecuteDataSet
            If D_Read.Tables(0).Rows.Count <> 0 Then
                If Not (D_Read.Tables(0).Rows(0)(0) Is System.DBNull.Value) Then
                    D_Ret = Math.Round(CDbl(D_Read.Tables(0).Rows(0)(0)), 2)
                End If
            End If

            Return D_Ret
        End Function

        ''' <summary>
        ''' Returns one line per person with non-zero pension or taxable data, followed by the type
        ''' B charge lines. The per-person pass relies on the two pension tables and the discount
        ''' table loaded at the start. From 2015 the closing step may prune the discount table
        ''' before handing it on.
        ''' </summary>
        Public Function CalculaValoresFicheiroIRS_Anual(ByVal IDEscola As Integer, ByVal Ano As Integer) As List(Of DTOLinhaFicheiroIRS)

            Dim UtilVencimentosService As New UtilVencimentosService
            Dim ContabilidadeService As New ContabilidadeService
            Dim Result As New List(Of DTOLinhaFicheiroIRS)
            Dim Query As String = ""
            Dim Util As New TalroZo.GLOBAL_.UtilService
            Dim PessoalService As New PessoalService
            Dim ContribuicoesParaEncargosIRS As Boolean = UtilVencimentosService.CheckRubricaDescontaParaIRS(IDEscola, 8, True)
            Dim DeduzSS_Sidos As Boolean = UtilVencimentosService.CheckRubricaDescontaParaIRS(IDEscola, 8, False)

            Dim RubricasDeduzemSS_ADSE As New List(Of Integer)
            ' Salary record keys returned for the filter types 3 and 33; discounts on these
            ' records are skipped for types 14 to 17 and, before 2016, for types 3 and 33.
            RubricasDeduzemSS_ADSE = GetPKVencimentosDescontaSS_ADSE(IDEscola, Ano, "", "(3, 33)")

            ' The builder yields only the SELECT, FROM and joins. WHERE and GROUP BY are appended
            ' as text so that school and year can be bound as parameters. The result is one summed
            ' discount per salary record, month, person and discount type.
            Query = DB.Select(Vencimento.Columns.Pk_Vencimento & " AS IDVencimento", Vencimento.Columns.Mes, Vencimento.Columns.Fk_Pessoal & " AS FK_Pessoal", "SUM(" & VencimentosDesconto.Columns.Valor & ") AS ValorDesconto", Desconto.Columns.TipoDesconto & " AS TipoDesconto").From(VencimentosDesconto.Schema).InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDesconto.Fk_VencimentoColumn).InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).BuildSqlStatement
            Query &= "WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) "
            ' Grouping by the salary record key means two discount rows of the same type on one
            ' record are summed into a single ValorDesconto.
            Query &= "GROUP BY " & Vencimento.Columns.Pk_Vencimento & ", " & Vencimento.Columns.Mes & " , " & Vencimento.Columns.Fk_Pessoal & ", " & Desconto.Columns.TipoDesconto & " "

            Dim DescontosPessoal As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query, MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano))

            ' Both pension queries run with the same school and year and an FF parameter of 0;
            ' together their rows decide which people can get a line.
            Dim DadosIRSPensoes As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, GetQueryIRS_Pensoes(IDEscola, Ano, 0, "", 0), MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("FF", 0))
            Dim DadosDeducoesPensoes As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, GetQueryGeral_IRSSupl(IDEscola, Ano, 0, "", 0), MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola), MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano), MilaLia.Core.SQL.Parameter(Of Integer)("FF", 0))

            Dim ListaPessoalIsentoIRS As Dictionary(Of Integer, String) = PessoalService.GetListaPessoalIsentoIRS

            Dim FKsPessoalSumario As New Dictionary(Of Integer, List(Of String))

            ' Builds each person's summary (process number, name, tax number) from the first
            ' IRS/pension row seen for them; later rows for the same person are ignored, and a
            ' null tax number becomes an empty string.
            For Each Rw As DataRow In DadosIRSPensoes.Rows

                If Not FKsPessoalSumario.ContainsKey(Rw("FK_Pessoal")) Then

                    Dim S_Rows As New List(Of String)
                    Dim S_CF As String = ""
                    If Not Rw("CF") Is DBNull.Value Then
                        S_CF = Rw("CF")
                    End If

                    S_Rows.Add(Rw("Numproc"))
                    S_Rows.Add(Rw("Nome"))
                    S_Rows.Add(S_CF)

                    FKsPessoalSumario.Add(Rw("FK_Pessoal"), S_Rows)

                End If

            Next

            ' People found only in the supplementary deductions result are added, but only when
            ' one of their rows carries a non-zero taxable or withheld pension amount.
            For Each Rw As DataRow In DadosDeducoesPensoes.Rows
                If (Rw.Try(Of Double)("ValorTributavelPensoes", 0) <> 0) Or (Rw.Try(Of Double)("ValorDescontoPensoes", 0) <> 0) Then
                    If Not FKsPessoalSumario.ContainsKey(Rw("FK_Pessoal")) Then

                        Dim S_Rows As New List(Of String)
                        Dim S_CF As String = ""
                        If Not Rw("CF") Is DBNull.Value Then
                            S_CF = Rw("CF")
                        End If

                        S_Rows.Add(Rw("Numproc"))
                        S_Rows.Add(Rw("Nome"))
                        S_Rows.Add(S_CF)

                        FKsPessoalSumario.Add(Rw("FK_Pessoal"), S_Rows)

                    End If
                End If
            Next

            ' Collects every salary record key whose discounts were matched to a pension row; from
            ' 2016 it decides which discount rows survive the final pruning.
            Dim IDsVencimentoDescontosIRS As New List(Of Integer)

            For Each PkPessoal As Integer In FKsPessoalSumario.Keys

                Dim V_ValorTributavel As Double = 0
                Dim D_ValorTributavelAnosAnteriores As Double = 0
                Dim V_ValorPensoes As Double = 0
                Dim V_ValorTributavelPensoes As Double = 0
                Dim V_ValorDescontoPensoes As Double = 0

                ' Only rows with some non-zero amount are read; the taxable and withheld pension
                ' values are accumulated for the person across all months of the year.
                For Each Dsct As DataRow In DadosIRSPensoes.Select("Fk_Pessoal = " & PkPessoal & " AND (ValorTributavelPensoes <> 0 OR DescontoPensoes <> 0 OR ValorTributavelAnosAnteriores <> 0)")
                    V_ValorTributavel += CDbl(Dsct("ValorTributavelPensoes"))
                    V_ValorPensoes += CDbl(Dsct("DescontoPensoes"))

                    If (Dsct.Try(Of Double)("ValorTributavelAnosAnteriores", 0) <> 0) Then
                        ' Arrears already reported in the monthly file for that month are skipped,
                        ' so they are not counted twice. The match needs both sides rounded to two
                        ' decimals, e.g. 120.456 in the row and 120.46 in the file count as equal.
                        If (GetTributavelAnosanterioresFicheiroMensalIRS(PkPessoal, Dsct.Try("Mes", 0), Ano) = Math.Round(Dsct.Try(Of Double)("ValorTributavelAnosAnteriores", 0), 2)) Then
                            ' Tributa mas já entrou no resumo mensal

                        Else
                            ' When the arrears are not yet reported, the arrears taxable value is
                            ' added, and its withheld tax goes into the same total as the month's
                            ' withheld pension amount.
                            D_ValorTributavelAnosAnteriores += Dsct.Try(Of Double)("ValorTributavelAnosAnteriores", 0)
                            V_ValorPensoes += Dsct.Try(Of Double)("DescontoAnosAnteriores", 0)
                        End If
                    End If
                Next

                Dim V_CBA_FME As Double = 0
                Dim TotalContribuicoesSindicato As Double = 0
                Dim V_ValorDeducoesNCreches As Double = 0
                Dim V_ValorDeducoesOutras As Double = 0
                Dim D_DeducoesCGA As Double = 0
                Dim V_ValorDeducoesADSE As Double = 0
                Dim V_ValorDeducoesSS As Double = 0
                Dim TotalContribuicoesSindicatoDeducao As Double = 0

                ' A discount row is used only when its salary record also appears among this
                ' person's IRS/pension rows, so discounts on records without IRS data are ignored.
                For Each Dsct As DataRow In DescontosPessoal.Select("Fk_Pessoal = " & PkPessoal & "")
                    Dim ChaveVencimento = Dsct.Try(Of Integer)("IDVencimento", 0)
                    If DadosIRSPensoes.Select("Fk_Pessoal = " & PkPessoal & " AND PK_Vencimento = " & ChaveVencimento & " ").Length <> 0 Then

                        If (Not IDsVencimentoDescontosIRS.Contains(ChaveVencimento)) Then
                            IDsVencimentoDescontosIRS.Add(ChaveVencimento)

                        End If

                        ' For each handled type, the monthly file total is compared with the
                        ' discount made on this record, and the absolute difference is added to
                        ' that type's accumulator. For example, a file total of 40.00 and a
                        ' discount of 55.50 add 15.50, while equal values add nothing. The file
                        ' total covers the person's whole month, so several records in one month
                        ' are each compared with that same total.
                        Select Case Dsct.Try(Of Integer)("TipoDesconto", 0)
                            Case 2 'Desconto Sindicato
                                Dim V_contribuicoes = GetTotalContribuicoesSindicatoFicheiroMensalIRS(PkPessoal, Dsct.Try(Of Integer)("Mes", 0), Ano)
                                Dim V_descontoEfetuado = Math.Round(Dsct.Try(Of Double)("ValorDesconto", 0), 2)
                                If Not V_contribuicoes = V_descontoEfetuado Then
                                    If V_contribuicoes > V_descontoEfetuado Then
                                        TotalContribuicoesSindicatoDeducao += V_contribuicoes - V_descontoEfetuado
                                    Else
                                        TotalContribuicoesSindicatoDeducao += V_descontoEfetuado - V_contribuicoes
                                    End If
                                End If

                            Case 3, 33 'Desconto ADSE
                                ' From 2016 every discount of types 3 and 33 is compared; earlier
                                ' years skip salary records listed in RubricasDeduzemSS_ADSE.
                                If Ano >= 2016 Then
                                    Dim V_contribuicoes = GetTotalContribuicoesADSEFicheiroMensalIRS(PkPessoal, Dsct.Try(Of Integer)("Mes", 0), Ano)
                                    Dim V_descontoEfetuado = Math.Round(Dsct.Try(Of Double)("ValorDesconto", 0), 2)
                                    If Not V_contribuicoes = V_descontoEfetuado Then
                                        If V_contribuicoes > V_descontoEfetuado Then
                                            V_ValorDeducoesADSE += V_contribuicoes - V_descontoEfetuado
                                        Else
                                            V_ValorDeducoesADSE += V_descontoEfetuado - V_contribuicoes
                                        End If
                                    End If
                                Else
                                    If Not RubricasDeduzemSS_ADSE.Contains(Dsct.Try(Of Integer)("IDVencimento", 0)) Then
                                        Dim V_contribuicoes = GetTotalContribuicoesADSEFicheiroMensalIRS(PkPessoal, Dsct.Try(Of Integer)("Mes", 0), Ano)
                                        Dim V_descontoEfetuado = Math.Round(Dsct.Try(Of Double)("ValorDesconto", 0), 2)
                                        If Not V_contribuicoes = V_descontoEfetuado Then
                                            If V_contribuicoes > V_descontoEfetuado Then
                                                V_ValorDeducoesADSE += V_contribuicoes - V_descontoEfetuado
                                            Else
                                                V_ValorDeducoesADSE += V_descontoEfetuado - V_contribuicoes
                                            End If
                                        End If
                                    End If
                                End If

                            ' Types 14 to 17 are compared against the ADSE column of the monthly
                            ' file and accumulate into the ADSE deduction, with the same salary
                            ' record exclusion as pre-2016 types 3 and 33.
                            Case 14, 15, 16, 17
                                If Not RubricasDeduzemSS_ADSE.Contains(Dsct.Try(Of Integer)("IDVencimento", 0)) Then
                                    Dim V_contribuicoes = GetTotalContribuicoesADSEFicheiroMensalIRS(PkPessoal, Dsct.Try(Of Integer)("Mes", 0), Ano)
                                    Dim V_descontoEfetuado = Math.Round(Dsct.Try(Of Double)("ValorDesconto", 0), 2)
                                    If Not V_contribuicoes = V_descontoEfetuado Then
                                        If V_contribuicoes > V_descontoEfetuado Then
                                            V_ValorDeducoesADSE += V_contribuicoes - V_descontoEfetuado
                                        Else
                                            V_ValorDeducoesADSE += V_descontoEfetuado - V_contribuicoes
                                        End If
                                    End If
                                End If

                            ' CGA differences accumulate separately and later feed the optional
                            ' contributions total together with ADSE and SS.
                            Case 4 'Desconto CGA
                                Dim V_contribuicoes = GetTotalContribuicoesCGAFicheiroMensalIRS(PkPessoal, Dsct.Try(Of Integer)("Mes", 0), Ano)
                                Dim V_descontoEfetuado = Math.Round(Dsct.Try(Of Double)("ValorDesconto", 0), 2)
                                If Not V_contribuicoes = V_descontoEfetuado Then
                                    If V_contribuicoes > V_descontoEfetuado Then
                                        D_DeducoesCGA += V_contribuicoes - V_descontoEfetuado
                                    Else
                                        D_DeducoesCGA += V_descontoEfetuado - V_contribuicoes
                                    End If
                                End If

                            Case 12 'Desconto SS
                                Dim V_contribuicoes = GetTotalContribuicoesSSFicheiroMensalIRS(PkPessoal, Dsct.Try(Of Integer)("Mes", 0), Ano)
                                Dim V_descontoEfetuado = Math.Round(Dsct.Try(Of Double)("ValorDesconto", 0), 2)
                                If Not V_contribuicoes = V_descontoEfetuado Then
                                    If V_contribuicoes > V_descontoEfetuado Then
                                        V_ValorDeducoesSS += V_contribuicoes - V_descontoEfetuado
                                    Else
                                        V_ValorDeducoesSS += V_descontoEfetuado - V_contribuicoes
                                    End If
                                End If
                        End Select

                    End If

                Next

                ' Supplementary deduction rows add their arrears taxable values without the
                ' monthly file check used above, plus taxable and withheld pension amounts, again
                ' only from rows with a non-zero pension value.
                For Each Dsct As DataRow In DadosDeducoesPensoes.Select("Fk_Pessoal = " & PkPessoal & " AND (ValorTributavelPensoes <> 0 OR ValorDescontoPensoes <> 0)")
                    D_ValorTributavelAnosAnteriores += Dsct.Try(Of Double)("ValorTributavelAnosAnteriores", 0)
                    V_ValorTributavelPensoes += Dsct.Try(Of Double)("ValorTributavelPensoes", 0)
                    V_ValorDescontoPensoes += Dsct.Try(Of Double)("ValorDescontoPensoes", 0)
                Next

                Dim I_AnoFluxo As Integer = 0
                ' The flow year is set only when arrears income is positive. From 2019 it is the
                ' previous year (2020 gives 2019); before 2019 it is the fixed value 1.
                If D_ValorTributavelAnosAnteriores > 0 Then
                    If Ano >= 2019 Then
                        I_AnoFluxo = (Ano - 1)
                    Else
                        I_AnoFluxo = 1
                    End If
                End If

                Dim V_RetencaoIRSReforcoAnual = Util.Arredonda(V_CBA_FME + TotalContribuicoesSindicato + V_ValorDeducoesNCreches, 2)
                ' Optional contributions are the sum of the CGA, ADSE and SS differences, e.g.
                ' 15.50 + 0 + 2.25 = 17.75; union dues differences are passed as their own value
                ' and are not included.
                Dim ValorContribuicoesFacultativas = Util.Arredonda(D_DeducoesCGA + V_ValorDeducoesADSE + V_ValorDeducoesSS, 2)
                ' The values from here down are the same for every line built in this loop: two
                ' fixed codes and zeros for amounts this calculation does not derive.
                Dim S_RetIRSSuplementar As String = "H"
                Dim S_CBC As String = "C"
                Dim i_ValorDeclaracaoTravarDeclaracao As Double = 0
                Dim D_ValorKm As Double = 0
                Dim D_MaximoKm As Double = 0
                Dim D_ValorPorte As Double = 0
                Dim D_ValorReembolso As Double = 0
                Dim D_ValorRepeticao As Double = 0
                Dim D_ValorPensoesEfetivas As Double = 0
                Dim V_LiquidoPenhorado As Double = 0
                Dim V_LiquidoPenhoradoEntreganoESS As Double = 0
                Dim V_ValorLiquidoPenhoradoParaFicheiro As Double = 0
                Dim V_ValorLiquidoPenhoradoEntregueParaFicheiro As Double = 0
                Dim D_ValorAjudasCusto As Double = 0
                Dim D_ValorSubsidios As Double = 0
                Dim D_ValorIsento As Double = 0
                Dim D_ValorOutrosRendimentos As Double = 0

                ' A line is emitted when any of the arrears, taxable, withheld or supplementary
                ' taxable totals is non-zero, or when the supplementary withheld total is
                ' non-zero. The withheld total is passed unrounded, while the other computed
                ' amounts are rounded to two decimals.
                If Not (D_ValorTributavelAnosAnteriores = 0 AndAlso V_ValorTributavel = 0 AndAlso V_ValorPensoes = 0 AndAlso V_ValorTributavelPensoes = 0) OrElse Not (V_ValorDescontoPensoes = 0) Then
                    Result.Add(New DTOLinhaFicheiroIRS( _
                               0 _
                               , 0 _
                               , PkPessoal _
                               , CInt(FKsPessoalSumario(PkPessoal)(0)) _
                               , FKsPessoalSumario(PkPessoal)(1) _
                               , FKsPessoalSumario(PkPessoal)(2) _
                               , Util.Arredonda(D_ValorTributavelAnosAnteriores, 2) _
                               , I_AnoFluxo _
                               , Util.Arredonda(V_ValorTributavel, 2) _
                               , V_ValorPensoes _
                               , Util.Arredonda(V_ValorTributavelPensoes, 2) _
                               , Util.Arredonda(V_ValorDescontoPensoes, 2) _
                               , Util.Arredonda(D_DeducoesCGA, 2) _
                               , Util.Arredonda(V_ValorDeducoesADSE, 2) _
                               , Util.Arredonda(V_ValorDeducoesSS, 2) _
                               , ValorContribuicoesFacultativas _
                               , Util.Arredonda(TotalContribuicoesSindicatoDeducao, 2) _
                               , S_RetIRSSuplementar _
                               , S_CBC _
                               , i_ValorDeclaracaoTravarDeclaracao _
                               , D_ValorKm _
                               , D_MaximoKm _
                               , D_ValorPorte _
                               , D_ValorReembolso _
                               , D_ValorRepeticao _
                               , D_ValorPensoesEfetivas _
                               , V_LiquidoPenhorado _
                               , V_LiquidoPenhoradoEntreganoESS _
                               , V_ValorLiquidoPenhoradoParaFicheiro _
                               , V_ValorLiquidoPenhoradoEntregueParaFicheiro _
                               , D_ValorAjudasCusto _
                               , D_ValorSubsidios _
                               , D_ValorIsento _
                               , D_ValorOutrosRendimentos _
                               , False _
                               , 0 _
                               , False) _
                        )

                End If
            Next

            ' Type B charge lines are appended before the totals are computed, so from 2015 they
            ' are included in DicTotais.
            Result.AddRange(ContabilidadeService.GetEncargosIRSTipoB(IDEscola, Ano, 0, False))

            ' Years before 2015 return the lines as built, without the optional contribution
            ' update.
            If Ano >= 2015 Then
                Dim DicTotais As Dictionary(Of Integer, Double) = Nothing
                Select Case Ano

                    Case 2015
                        DicTotais = GetTotalDescontosFicheiroIRS_ParaAnual(Result, Ano)

                    Case Is >= 2016
                        If IDsVencimentoDescontosIRS.Count > 0 Then
                            ' From 2016, discount rows whose salary record never matched a pension
                            ' row are deleted. Delete only marks loaded rows, so AcceptChanges is
                            ' needed to drop them before the table is handed on. If no record
                            ' matched at all, the table is kept whole.
                            For Each DadosDescontos As DataRow In DescontosPessoal.Select("IDVencimento NOT IN " & Util.BuildIN(IDsVencimentoDescontosIRS, "") & "")

                                DadosDescontos.Delete()

                            Next
                            DescontosPessoal.AcceptChanges()
                        End If

                        DicTotais = GetTotalDescontosFicheiroIRS_ParaAnual(Result, Ano)
                End Select

                Dim IRSServiceNew As New IRSServiceNew
                ' The update receives the lines, the discount table (pruned only from 2016) and
                ' the totals; for 2015 every discount row of the school and year is passed.
                IRSServiceNew.UpdateContribuicoesFacultativas(Result, DescontosPessoal, DicTotais)
            End If

            Return Result
        End Function

    End Class

End Namespace
