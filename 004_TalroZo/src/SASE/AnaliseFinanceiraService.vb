' Builds monthly summaries of paid charges for one school and economic year, one for papelaria
' sectors (group 'P') and one for seguro escolar sectors (group 'S'). Both methods follow the same
' path. First they look up the key of an existing child record when an analysis id is given. Then
' they extend a SubSonic-built SELECT with raw WHERE and GROUP BY text and named parameters, and
' run it on the Sase connection. Finally they sort the summed rows into buckets, add the buckets
' into a total, and wrap everything in a DTO. The two methods share no state and need no call
' order.
Imports InovarDal.Interface
Imports SubSonic
Imports InovarDal.SASE
Imports TalroZo.DALDTOsSASE
Imports TalroZo.guiao
Imports InovarDal
Imports InovarDal.DALSASE
Imports System.Web
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Modules

Namespace SASE
    Partial Public Class AnaliseFinanceiraService

        Private Function GetPapelariaVerso(IdAnaliseFinanceira As Integer, mes As Integer, anoeconomico As Integer, idescola As Integer) As DTOAnaliseFinanceiraPapelaria

            ' Stays 0 when no analysis id is given, so the DTO's key of 0 marks a record that does
            ' not exist yet.
            Dim pk_AnaliseFinanceiraProdutos As Integer = 0

            If (IdAnaliseFinanceira <> 0) Then
                pk_AnaliseFinanceiraProdutos = New AnaliseFinanceiraPapelarium(AnaliseFinanceiraPapelarium.Columns.Fk_AnaliseFinanceira, IdAnaliseFinanceira).Pk_AnaliseFinanceiraProdutos
            End If

            ' The builder emits only SELECT, FROM and INNER JOIN, so the filter must begin with
            ' WHERE. GROUP BY must come last because TipoSector is selected without aggregation.
            Dim sqlEncargos As String = DB.Select(Sector.Columns.TipoSector, "SUM (" & Encargo.Columns.ValorTotalComIva & ") AS Valor").From(Encargo.Schema).InnerJoin(Sector.Pk_SectorColumn, Encargo.Fk_SetorColumn).BuildSqlStatement()
            sqlEncargos += " WHERE " & Encargo.Columns.Fk_Escola & " = @idescola"
            sqlEncargos += " AND " & Encargo.Columns.AnoEconomico & " = @anoeconomico"
            ' Three conditions restrict the sum to charges paid in the given month: the payment
            ' month matches, and the payment date is neither NULL nor empty.
            sqlEncargos += " AND MONTH (" & Encargo.Columns.DataPagamento & ") = @mes"
            sqlEncargos += " AND " & Encargo.Columns.DataPagamento & " Is Not NULL "
            sqlEncargos += " AND " & Encargo.Columns.DataPagamento & " <> '' "
            sqlEncargos += " AND " & Sector.Columns.GrupoSector & " = 'P' "
            sqlEncargos += " GROUP BY " & Sector.Columns.TipoSector

            ' Values go in as parameters, never concatenated into the SQL; only column names come
            ' from the schema constants.
            Dim dtEncargos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sqlEncargos, SQL.Parameter("idescola", idescola), SQL.Parameter("anoeconomico", anoeconomico), SQL.Parameter("mes", mes))
            ' UnNullify runs before any row is read so the loop below reads the table in that
            ' state.
            dtEncargos.UnNullify()

            Dim valorProdutos As Double = 0
            Dim ValorPapelariaPB As Double = 0
            Dim ValorPapelariaPM As Double = 0
            Dim ValorPapelariaPPRE As Double = 0
            Dim valorPapelariaPO As Double = 0
            Dim valorTotalPapelaria As Double = 0

            For Each rEncargo As DataRow In dtEncargos.Rows

                ' Grouping is by TipoSector alone, so each type normally arrives as one row. The
                ' += still sums correctly if a type repeats.
                Dim valor As Double = rEncargo.Try("Valor", 0R)
                Select Case rEncargo.Try("TipoSector", "")

                    Case "PP"
                        valorProdutos += valor

                    Case "PB"
                        ValorPapelariaPB += valor

                    Case "PM"
                        ValorPapelariaPM += valor

                    Case "PPRE"
                        ValorPapelariaPPRE += valor

                    Case "PO"
                        valorPapelariaPO += valor
                End Select
            Next

            ' Only the five listed types reach the total. For example, rows PP 100, PB 20, PO 5
            ' and an unlisted type 7 give a total of 125, and the 7 is dropped.
            valorTotalPapelaria = valorProdutos + ValorPapelariaPM + ValorPapelariaPB + ValorPapelariaPPRE + valorPapelariaPO

            Dim DTOPapelaria As New DTOAnaliseFinanceiraPapelaria(pk_AnaliseFinanceiraProdutos, IdAnaliseFinanceira, "", valorPapelariaPO, ValorPapelariaPM, ValorPapelariaPB, ValorPapelariaPPRE, valorTotalPapelaria, valorProdutos)
            Return DTOPapelaria
        End Function

        Private Function GetSeguroVerso(IdAnaliseFinanceira As Integer, mes As Integer, anoeconomico As Integer, idescola As Integer) As DTOAnaliseFinanceiraSeguroEscolar
            ' Not initialised explicitly, so it holds VB's default of 0 when IdAnaliseFinanceira
            ' is 0.
            Dim pk_AnaliseFinanceiraSeguroEscolar As Integer

            If (IdAnaliseFinanceira <> 0) Then
                pk_AnaliseFinanceiraSeguroEscolar = New AnaliseFinanceiraSeguroEscolar(AnaliseFinanceiraSeguroEscolar.Columns.Fk_AnaliseFinanceira, IdAnaliseFinanceira).Pk_AnaliseFinanceiraSeguroEscolar
            End If

            ' Fk_Setor is selected and grouped as well as TipoSector, because the non-SP/SV
            ' buckets below are chosen by sector key rather than by type.
            Dim sqlEncargos As String = DB.Select(Encargo.Columns.Fk_Setor, "SUM (" & Encargo.Columns.ValorTotalComIva & ") AS Valor", Sector.Columns.TipoSector).From(Encargo.Schema).InnerJoin(Sector.Pk_SectorColumn, Encargo.Fk_SetorColumn).BuildSqlStatement()
            sqlEncargos += " WHERE " & Encargo.Columns.Fk_Escola & " = @idescola"
            sqlEncargos += " AND " & Encargo.Columns.AnoEconomico & " = @anoeconomico"
            sqlEncargos += " AND MONTH (" & Encargo.Columns.DataPagamento & ") = @mes"
            sqlEncargos += " AND " & Encargo.Columns.DataPagamento & " Is Not NULL "
            sqlEncargos += " AND " & Encargo.Columns.DataPagamento & " <> '' "
            sqlEncargos += " AND " & Sector.Columns.GrupoSector & " = 'S' "
            ' Grouping by both columns can return several rows with the same TipoSector, one per
            ' sector key. Each row is added separately.
            sqlEncargos += " GROUP BY " & Encargo.Columns.Fk_Setor & ", " & Sector.Columns.TipoSector

            Dim dtEncargos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sqlEncargos, SQL.Parameter("idescola", idescola), SQL.Parameter("anoeconomico", anoeconomico), SQL.Parameter("mes", mes))
            dtEncargos.UnNullify()
            Dim ValorBenemeritas As Double = 0
            Dim ValorCruzVermelha As Double = 0
            Dim ValorMedCruzVermelha As Double = 0
            Dim ValorSindic As Double = 0
            Dim ValorSeguradoraRc As Double = 0
            Dim ValorSeguradoraAa As Double = 0
            Dim valorSeguroEscolarPrimario As Double = 0
            Dim valorSeguroEscolarVerde As Double = 0
            Dim valorTotalSeguroEscolar As Double = 0

            For Each rEncargo As DataRow In dtEncargos.Rows

                Dim valor As Double = rEncargo.Try("Valor", 0R)
                Dim tipoSector As String = rEncargo.Try("TipoSector", "")

                ' The type test runs before the key test. A row with key 90 and type SP therefore
                ' goes to valorSeguroEscolarPrimario, not ValorSindic.
                If tipoSector = "SP" Then 'seguro escolar primário
                    valorSeguroEscolarPrimario += valor
                ElseIf tipoSector = "SV" Then 'seguro escolar verde
                    valorSeguroEscolarVerde += valor
                Else
                    ' Rows whose type is neither SP nor SV and whose key matches none of these
                    ' cases fall into no bucket, so they are left out of the total as well.
                    Select Case rEncargo.Try("Fk_Setor", 0)
                        Case 90 ' sindic
                            ValorSindic += valor
                        Case 26 'Seguradora Acidentes Pessoais
                            ValorSeguradoraAa += valor
                        Case 91 'Seguradora Responsabilidade Civil
                            ValorSeguradoraRc += valor
                        Case 88 'Cruz Vermelha
                            ValorCruzVermelha += valor
                        Case 87 'Beneméritas
                            ValorBenemeritas += valor
                        Case 89 'Assistência médica Cruz Vermelha
                            ValorMedCruzVermelha += valor
                    End Select
                End If

            Next

            ' The total is exactly the eight buckets. For example, SP 10, SV 5 and key 26 with 3
            ' give 18.
            valorTotalSeguroEscolar = ValorBenemeritas + ValorCruzVermelha + ValorMedCruzVermelha + ValorSindic + ValorSeguradoraRc + ValorSeguradoraAa + valorSeguroEscolarPrimario + valorSeguroEscolarVerde

            Dim DTOSeguro As New DTOAnaliseFinanceiraSeguroEscolar(pk_AnaliseFinanceiraSeguroEscolar, IdAnaliseFinanceira, "", ValorSeguradoraAa, ValorBenemeritas, ValorCruzVermelha, ValorMedCruzVermelha, ValorSindic, ValorSeguradoraRc, valorSeguroEscolarPrimario, valorSeguroEscolarVerde, valorTotalSeguroEscolar)

            Return DTOSeguro
        End Function

    End Class
End Namespace
