Imports ContabilidadeDAL.DALContab

Namespace DAL

    ''' <summary>The ledger table of an economic year and the prefix that qualifies its field names.</summary>
    Public Class TabMLancPoc
        Public _NomeTabela As String
        Public _NomeTabelaPCampos As String
    End Class

    Public NotInheritable Class UtilsSNCService

        Private Sub New()
        End Sub

        ''' <summary>The accounting database's connection string (the SubSonicProviderContabilidade connection).</summary>
        Friend Shared Function ConnectionString() As String
            Return DB.Provider.DefaultConnectionString
        End Function

        ''' <summary>Ledger entries sit in one table per economic year: M_LancamentoContaPOC2023 for 2023.</summary>
        Public Shared Function GetTableNameLancamentosPOC(anoEconomico As Integer) As TabMLancPoc
            Dim nome = "M_LancamentoContaPOC" & anoEconomico
            Return New TabMLancPoc With {._NomeTabela = nome, ._NomeTabelaPCampos = nome & "."}
        End Function

    End Class

    Public Class SaseService

        ''' <summary>
        ''' The opening balance of each SASE sector in the economic year, from the accounting: per sector, the
        ''' debits less the credits of the year's opening-balance entries (origin SALDOSFF) of the school.
        ''' </summary>
        Public Function GetSaldoAnoEconomicoParaSASE(idEscola As Integer, anoEconomico As Integer) As Dictionary(Of Integer, Double)
            Dim tabela = UtilsSNCService.GetTableNameLancamentosPOC(anoEconomico)
            Dim p = tabela._NomeTabelaPCampos
            Dim query = $"SELECT {p}FK_SetorSASE AS Setor, SUM(ISNULL({p}ValorDebito, 0)) - SUM(ISNULL({p}ValorCredito, 0)) AS Saldo " &
                      $"FROM {tabela._NomeTabela} WHERE {p}FK_Escola = @escola AND {p}CodigoTipoLancamento = @origem " &
                      $"GROUP BY {p}FK_SetorSASE"
            Dim dt = MilaLia.Core.SQL.Q(UtilsSNCService.ConnectionString(), query, MilaLia.Core.SQL.Parameter("escola", idEscola),
                           MilaLia.Core.SQL.Parameter("origem", OrigemLancamento.SALDOSFF.NomeReduzido))
            Dim result As New Dictionary(Of Integer, Double)
            For Each row As DataRow In dt.Rows
                If row("Setor") Is DBNull.Value Then Continue For
                result(CInt(row("Setor"))) = If(row("Saldo") Is DBNull.Value, 0, CDbl(row("Saldo")))
            Next
            Return result
        End Function

    End Class

    Public Class EncargosService

        ''' <summary>
        ''' Copies a SASE commitment's data onto its accounting commitment; False when the accounting has none
        ''' for it.
        ''' </summary>
        Public Function UpdateDadosEncargoDoSase(idEncargoSASE As Integer, numeroDeCompromisso As Integer, numeroRDF As Integer, numAutorizacao As Integer,
                                                 fkFornecedorSASE As Integer, fkClEconomica As Integer, valorTotalSemIva As Decimal, valorTotalIva As Decimal,
                                                 valorTotalComIva As Decimal, fkFolio As Integer, fkEncargoEstornadoSASE As Integer, numExtraO As Integer,
                                                 valorTotalComIvaInicial As Decimal, valorTotalIvaInicial As Decimal, valorTotalSemIvaInicial As Decimal,
                                                 utilizador As String) As Boolean
            Dim encargo As New M_Encargo(M_Encargo.Columns.FK_EncargoSASE, idEncargoSASE)
            If encargo.IsNew Then Return False
            encargo.NumeroDeCompromisso = numeroDeCompromisso
            encargo.NumeroRDF = numeroRDF
            encargo.NumAutorizacao = numAutorizacao
            encargo.FK_FornecedorSASE = fkFornecedorSASE
            encargo.FK_ClEconomica = fkClEconomica
            encargo.ValorTotalSemIva = valorTotalSemIva
            encargo.ValorTotalIva = valorTotalIva
            encargo.ValorTotalComIva = valorTotalComIva
            encargo.FK_Folio = fkFolio
            encargo.FK_EncargoEstornadoSASE = fkEncargoEstornadoSASE
            encargo.NumExtraO = numExtraO
            encargo.ValorTotalComIvaInicial = valorTotalComIvaInicial
            encargo.ValorTotalIvaInicial = valorTotalIvaInicial
            encargo.ValorTotalSemIvaInicial = valorTotalSemIvaInicial
            encargo.Save(utilizador)
            Return True
        End Function

    End Class

    Public Class FornecedorService

        ''' <summary>The highest numeric supplier code in the accounting; -1 when there is none.</summary>
        Public Function GetUltimoCodigoFornecedor() As Integer
            Dim query = "SELECT MAX(CAST(" & F_Fornecedor.Columns.CodigoFornecedor & " AS INT)) AS Ultimo FROM " & Tables.F_Fornecedor &
                      " WHERE ISNUMERIC(" & F_Fornecedor.Columns.CodigoFornecedor & ") <> 0"
            Dim dt = MilaLia.Core.SQL.Q(UtilsSNCService.ConnectionString(), query)
            If dt.Rows.Count = 0 OrElse dt.Rows(0)("Ultimo") Is DBNull.Value Then Return -1
            Return CInt(dt.Rows(0)("Ultimo"))
        End Function

    End Class

    ''' <summary>The accounting's chart-of-accounts services.</summary>
    Public Class ContasService
    End Class

End Namespace
