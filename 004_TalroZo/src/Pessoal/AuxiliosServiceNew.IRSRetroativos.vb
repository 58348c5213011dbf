' Finds payslips from the fixed period in the query (year 2024, month 11) that carried non-zero
' September or October retroactive pay. It recomputes their annual IRS withholding with those
' retroactives removed and builds a SEPA transfer file for employees whose withholding drops by
' more than a given margin. CheckIRSRetroativosSetOut2024 runs the first pass and stores its
' results in the work table Tmp_IRSSETOUT2024, after soft-deleting that table's earlier rows.
' CheckIRSRetroativosSetOut2024_V2 reads only the surviving rows back and derives a corrected
' refund from an effective tax rate, so it depends on the first pass having run. Both passes hand
' their grid to GeraSepaIRSRetroativosSetOut2024 and name the column that holds the amount to pay.
' CheckVencimentosParaIRSRetroSetOut2024 reports whether any active row still holds a second-pass
' refund above 50.
Imports System.IO
Imports System.Xml
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports Ionic.Zip
Imports MilaLia.Core.Shared.Startup
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports i9.Services.Shared.Extensions.String
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports i9.Services.Shared.Extensions.Int
Imports Newtonsoft.Json
Imports Telerik.Reporting.Processing
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports MilaLia.Core.CrossCutting
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.ComponentModel.DataAnnotations
Imports InovarDal.DALOTHER
Imports MilaLia.Core.Externals
Imports MilaLia.E360WsProxy
Imports MilaLia.Auxilio
Imports MilaLia.Reporting

Namespace Pessoal

Partial Public Class AuxiliosServiceNew

    ''' <summary>
    ''' Returns a tuple of the grid, the SEPA XML bytes (or Nothing) and a string. The string is the
    ''' SEPA file name on success, empty when nothing qualifies, and the exception text on failure.
    ''' DiferencaBase is a strict lower bound: a payslip is kept only when its withholding drop is
    ''' greater than it.
    ''' </summary>
    Public Function CheckIRSRetroativosSetOut2024(ByVal PBar As MilaLia.Core.[Shared].ProgressReporter, ByVal PathFicheiroXML As String, ByVal CaminhoFicheiroXSD As String, ByVal User As String, DiferencaBase As Double) As Tuple(Of DataTable, Byte(), String)
        Dim Esc As New Escola(1)
        Dim B() As Byte = Nothing
        Dim DT As New DataTable

        Try

            Dim VService As New VencimentosService

            ' VB string equality treats Nothing as "", so a null user also falls back to
            ' "Auxilio". This keeps the CreatedBY and DeletedBY columns filled.
            If User = "" Then
                User = "Auxilio"
            End If

            ' Column order matters because DT.Rows.Add below passes its values by position.
            ' GeraSepaIRSRetroativosSetOut2024 later reads "Processo" and "ValorAColocarParaSEPA"
            ' by name.
            DT.Columns.Add("PKVencimento", GetType(Integer))
            DT.Columns.Add("Processo", GetType(Integer))
            DT.Columns.Add("Nome", GetType(String))
            DT.Columns.Add("TosybeNiaativos", GetType(Double))
            DT.Columns.Add("TosybeNiaativos_IRS", GetType(Double))
            DT.Columns.Add("ValorTributavel_Atual", GetType(Double))
            DT.Columns.Add("ValorDescontoDoTributavel_Atual", GetType(Double))
            DT.Columns.Add("ValorTributavel_Recalc", GetType(Double))
            DT.Columns.Add("ValorDescontoDoTributavel_Recalc", GetType(Double))
            DT.Columns.Add("ValorAColocarParaSEPA", GetType(Double))

            DT.AcceptChanges()

            ' DISTINCT collapses the repeated rows that the join to VencimentosBaseRetroactivos
            ' produces when both months 9 and 10 have non-zero lines for the same base row.
            Dim sSql As String = "SELECT distinct Vencimentos.PK_Vencimento, VencimentosBase.TosybeNiaactivoVenc, Vencimentos.FK_Pessoal, Pessoal.NUMPROC, VencimentosBase.TosybeNiaactivoIRS, "
            sSql += "Vencimentos.FonteFinanciamento, Vencimentos.Actividade, Pessoal.Nome "
            sSql += "FROM VencimentosBase INNER JOIN "
            sSql += "Vencimentos ON VencimentosBase.FK_Vencimento = Vencimentos.PK_Vencimento INNER JOIN "
            sSql += "VencimentosBaseRetroactivos ON VencimentosBase.PK_VencimentoBase = VencimentosBaseRetroactivos.FK_VencimentoBase INNER JOIN "
            sSql += "Pessoal ON Vencimentos.FK_Pessoal = Pessoal.PK_Pessoal "
            sSql += "WHERE  (VencimentosBaseRetroactivos.Mes IN (9, 10)) AND (VencimentosBaseRetroactivos.TosybeNiaactivoMes <> 0) AND (Vencimentos.Ano = 2024) AND (Vencimentos.Mes = 11) "

            Dim NewDT As DataTable = SQL.Q(BdItem.Inovar, sSql, SQL.EmptyParam)

            ' Returning here leaves the work table untouched, so the previous run's rows stay
            ' active for the second pass.
            If NewDT.Rows.Count = 0 Then
                Return Tuple.Create(Of DataTable, Byte(), String)(DT, B, "")
            End If

            Dim Max_ As Integer = NewDT.Rows.Count

            ' The range runs to count + 1, while the counter below reaches at most the row count.
            If PBar IsNot Nothing Then
                PBar.SetMinMax(1, Max_ + 1)
            End If

            Dim contador As Integer = 1

            Dim NomeTabela As String = "Tmp_IRSSETOUT2024"

            sSql = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" & NomeTabela & "')"
            Dim NewTabela As DataTable = SQL.Q(BdItem.Inovar, sSql, SQL.EmptyParam)

            ' The table is created on first use. It has the grid's columns plus audit columns, and
            ' its identity PK is what the second pass uses to update individual rows.
            If NewTabela.Rows.Count = 0 Then

                sSql = "CREATE TABLE dbo." & NomeTabela & " (PK INT IDENTITY PRIMARY KEY, PKVencimento INT NULL, Processo INT NULL, Nome VARCHAR(250) NULL, TosybeNiaativos FLOAT NULL, TosybeNiaativos_IRS FLOAT NULL, ValorTributavel_Atual FLOAT NULL, "
                sSql += "ValorDescontoDoTributavel_Atual FLOAT NULL, ValorTributavel_Recalc FLOAT NULL, ValorDescontoDoTributavel_Recalc FLOAT NULL, ValorAColocarParaSEPA FLOAT NULL, CreatedON DATETIME NULL, CreatedBY VARCHAR(200) NULL, DeletedON DATETIME NULL, DeletedBY VARCHAR(200) NULL)"
                SQL.X(BdItem.Inovar, sSql, SQL.EmptyParam)
            Else
                ' The UPDATE has no WHERE clause, so every existing row is stamped. This makes the
                ' previous run's results inactive before the new inserts, because the second pass
                ' and CheckVencimentosParaIRSRetroSetOut2024 read only rows whose DeletedON is
                ' null.
                sSql = "UPDATE dbo." & NomeTabela & " SET DeletedON = GETDATE(), DeletedBY = @User "
                SQL.X(BdItem.Inovar, sSql, SQL.Parameter("User", User))
            End If

            For Each DRLinhaVencs As DataRow In NewDT.Rows

                Dim PKVencimento As Integer = DataRows.Try(Of Integer)(DRLinhaVencs, "PK_Vencimento", 0)
                Dim PKFuncionario As Integer = DataRows.Try(Of Integer)(DRLinhaVencs, "FK_Pessoal", 0)
                Dim FF As Integer = DataRows.Try(Of Integer)(DRLinhaVencs, "FonteFinanciamento", 0)
                Dim Actividade As Integer = DataRows.Try(Of Integer)(DRLinhaVencs, "Actividade", 0)

                Dim Func As String = DataRows.Try(Of String)(DRLinhaVencs, "Nome", "")
                Dim NumProc As Integer = DataRows.Try(Of Integer)(DRLinhaVencs, "NumProc", 0)

                Dim TotalVenc As Double = DataRows.Try(Of Double)(DRLinhaVencs, "TosybeNiaactivoVenc", 0)
                Dim TotalIRS As Double = DataRows.Try(Of Double)(DRLinhaVencs, "TosybeNiaactivoIRS", 0)

                PBar?.ReportProgress(contador, NumProc & " - " & Func & " (" & contador & " de " & Max_ & ")")

                contador += 1

                ' Loads the full payslip model for entity 1 and the row's funding source and
                ' activity. The remaining arguments are fixed literals.
                Dim DTO_Func As DTOVencimento = VService.DaVencimentoFuncionario(1, PKFuncionario, 2024, 11, FF, Actividade,
                                                                    0, True, "", 0, "", False, 0, False, 0, "", False)

                'Limpa o Retroativo Base
                For Each RT As DTOVencBaseRetroactivo In DTO_Func.Vencimento_RubricaPrincipal.Tabela_Retroactivos

                    ' The retroactive amounts and their IRS are zeroed so the recalculation below
                    ' treats the payslip as if no retroactive had been paid. These are in-memory
                    ' changes to the DTO; this method never saves them.
                    RT.Total_RetroactivoMes = 0
                    RT.IRS_ADescontar = 0
                    RT.IRS_Diferenca = 0
                Next

                'Limpa o Retroativo por alteração Posterior
                If DTO_Func.Vencimento_RubricaPrincipal._LRetroativosAltPosRemun IsNot Nothing Then
                    For Each Ret As DTOVencBaseRetroativoAltPosRemun In DTO_Func.Vencimento_RubricaPrincipal._LRetroativosAltPosRemun
                        Ret._ValorRetroativo = 0
                    Next
                End If

                ' The principal item's totals are cleared as well, so they agree with the zeroed
                ' lines above.
                DTO_Func.Vencimento_RubricaPrincipal.Total_DiferencaIRS = 0
                DTO_Func.Vencimento_RubricaPrincipal.Total_Retroactivos = 0

                'Limpa o Valor dos Retroativos de Retroativos 
                For Each Abo As DTOVencimentoAbono In DTO_Func.Vencimentos_Abonos.Where(Function(x) x.Valor_Abono > 0 AndAlso x.Tipo_Abono = 21 AndAlso Not x.Abono_Retroactivo)
                    ' Only the first positive, non-retroactive abono of type 21 is reduced, by the
                    ' payslip's retroactive total. Example: Valor_Abono 500 and TotalVenc 300 give
                    ' 200.00.
                    Abo.Valor_Abono = UtilService.Arredonda((Abo.Valor_Abono - TotalVenc), 2)
                    Exit For
                Next

                Dim DescIrs As DTOVencimentoDescontoIRS = Nothing

                Dim ValorDescontoAtual As Double = 0
                Dim ValorTributavelAtual As Double = 0


                ' A payslip with no type 5 discount, or whose type 5 discount has no IRS detail,
                ' is skipped entirely: it gets no grid row and no insert.
                If DTO_Func.Vencimentos_Descontos.Exists(Function(x) x.Tipo_Desconto = 5) Then
                Else
                    Continue For
                End If

                DescIrs = DTO_Func.Vencimentos_Descontos.FirstOrDefault(Function(x) x.Tipo_Desconto = 5).DTO_DescIRS

                If DescIrs Is Nothing Then
                    Continue For
                End If

                ' The current annual figures must be captured here, because the type 5 discount's
                ' DTO_DescIRS is replaced after the recalculation.
                ValorTributavelAtual = DescIrs.Tributavel_Ano
                ValorDescontoAtual = DescIrs.Desconto_Ano

                ' The recalculation receives the already modified pieces of DTO_Func, so the new
                ' annual figures exclude the cleared retroactives.
                Dim NewDto As DTOVencimentoDesconto = VService.CalculaDesconto_IRS(PKVencimento, 1, PKFuncionario, 2024, 11, DTO_Func.Vencimentos_DadosFunc.Vencimentos_Base,
                                                 DTO_Func.Vencimentos_DadosFunc.Vencimento_Horario, DTO_Func.Vencimentos_Abonos,
                                                 DTO_Func.Vencimento_RubricaPrincipal, DTO_Func.Vencimento_SFN, DTO_Func.Vencimento_CessacaoFunc, Nothing,
                                                 DTO_Func.Vencimento_SubRefeicao, 0, DTO_Func
                                                 )

                ' The new IRS detail is swapped onto the existing discount so the lookup just
                ' below reads the recalculated values.
                DTO_Func.Vencimentos_Descontos.FirstOrDefault(Function(x) x.Tipo_Desconto = 5).DTO_DescIRS = NewDto.DTO_DescIRS

                Dim TotalDesconto_Novo As Double = 0
                Dim ValorLinhaDescontoDoTributavelIRS_Novo As Double = 0

                Dim DescIrs_Novo As DTOVencimentoDescontoIRS = DTO_Func.Vencimentos_Descontos.FirstOrDefault(Function(x) x.Tipo_Desconto = 5).DTO_DescIRS

                If DescIrs_Novo IsNot Nothing Then
                    ValorLinhaDescontoDoTributavelIRS_Novo = DescIrs_Novo.Tributavel_Ano
                    TotalDesconto_Novo = DescIrs_Novo.Desconto_Ano
                End If

                ' A positive value means the recalculated withholding is lower. Example: a current
                ' 2400.00 and a recalculated 2310.55 give 89.45, which passes a DiferencaBase of
                ' 50; a value exactly equal to DiferencaBase does not pass.
                Dim NovaDiferenca As Double = UtilService.Arredonda((ValorDescontoAtual - TotalDesconto_Novo), 2)
                'VALORES, COLOCAR NO SETOUT
                If NovaDiferenca > DiferencaBase Then

                    ' TotalIRS fills the TosybeNiaativos_IRS column here, and the same value is
                    ' bound to @TotalDiferenca in the insert below.
                    DT.Rows.Add(PKVencimento, NumProc, Func, TotalVenc, TotalIRS, ValorTributavelAtual, ValorDescontoAtual, ValorLinhaDescontoDoTributavelIRS_Novo, TotalDesconto_Novo, NovaDiferenca)

                    ' The integer keys are concatenated into the SQL text, while the name and all
                    ' Double values go in as parameters.
                    sSql = "INSERT INTO dbo." & NomeTabela & " (PKVencimento, Processo, Nome, TosybeNiaativos, TosybeNiaativos_IRS, ValorTributavel_Atual, ValorDescontoDoTributavel_Atual, "
                    sSql += "ValorTributavel_Recalc, ValorDescontoDoTributavel_Recalc, ValorAColocarParaSEPA, CreatedON, CreatedBY) "
                    sSql += "VALUES (" & PKVencimento & ", " & NumProc & ", @Nome, @TosybeNiaativos, @TotalDiferenca, "
                    sSql += "@TributavelAtual, @DescontoTributavelAtual, @TributavelRecalc, @DescontoTributavelRecalc, @Dif, GETDATE(), @User) "

                    SQL.X(BdItem.Inovar, sSql, SQL.Parameter("Nome", Func), New SqlParameter() {
                             SQL.Parameter("TosybeNiaativos", TotalVenc), SQL.Parameter("TotalDiferenca", TotalIRS), SQL.Parameter("TributavelAtual", ValorTributavelAtual), SQL.Parameter("DescontoTributavelAtual", ValorDescontoAtual),
                             SQL.Parameter("TributavelRecalc", ValorLinhaDescontoDoTributavelIRS_Novo), SQL.Parameter("DescontoTributavelRecalc", TotalDesconto_Novo), SQL.Parameter("Dif", NovaDiferenca), SQL.Parameter("User", User)})
                End If

            Next

            ' When no payslip passes the threshold, no SEPA file is attempted.
            If DT.Rows.Count = 0 Then
                Return Tuple.Create(Of DataTable, Byte(), String)(DT, B, "")
            End If

            ' GeraSepaIRSRetroativosSetOut2024 returns (name, bytes), so the items are reordered
            ' in the returned tuple.
            Dim GerxSepa = GeraSepaIRSRetroativosSetOut2024(DT, PathFicheiroXML, CaminhoFicheiroXSD, "ValorAColocarParaSEPA")

            Return Tuple.Create(Of DataTable, Byte(), String)(DT, GerxSepa.Item2, GerxSepa.Item1)

        Catch ex As Exception

            Dim TService As New TabelasGeraisService
            Dim EmailService As New TalroZo.EMAIL.EmailService

            ' Rows inserted before the failure remain in the work table. The returned grid holds
            ' whatever was added up to that point.
            TService.SaveRegistoLOG(2024, "CheckIRSRetroativosSetOut2024", ex.ToString, Nothing, "Auxilio")

            Return Tuple.Create(Of DataTable, Byte(), String)(DT, Nothing, ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Second pass over the first pass's active rows. It pays DifFinalSepa instead of
    ''' ValorAColocarParaSEPA and returns the same tuple shape as the first pass.
    ''' </summary>
    Public Function CheckIRSRetroativosSetOut2024_V2(ByVal PBar As MilaLia.Core.[Shared].ProgressReporter, ByVal PathFicheiroXML As String, ByVal CaminhoFicheiroXSD As String, ByVal User As String, DiferencaBase As Double) As Tuple(Of DataTable, Byte(), String)
        Dim Esc As New Escola(1)
        Dim B() As Byte = Nothing
        Dim DT As New DataTable

        Try

            If User = "" Then
                User = "Auxilio"
            End If

            DT.Columns.Add("PKVencimento", GetType(Integer))
            DT.Columns.Add("Processo", GetType(Integer))
            DT.Columns.Add("Nome", GetType(String))
            DT.Columns.Add("TosybeNiaativos", GetType(Double))
            DT.Columns.Add("TosybeNiaativos_IRS", GetType(Double))
            DT.Columns.Add("ValorTributavel_Atual", GetType(Double))
            DT.Columns.Add("ValorDescontoDoTributavel_Atual", GetType(Double))
            DT.Columns.Add("ValorTributavel_Recalc", GetType(Double))
            DT.Columns.Add("ValorDescontoDoTributavel_Recalc", GetType(Double))
            DT.Columns.Add("ValorAColocarParaSEPA", GetType(Double))
            DT.Columns.Add("Taxa", GetType(Double))
            DT.Columns.Add("ValorCorreto", GetType(Double))
            DT.Columns.Add("DifFinalSepa", GetType(Double))

            DT.AcceptChanges()

            Dim NomeTabela As String = "Tmp_IRSSETOUT2024"

            Dim sSql As String = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" & NomeTabela & "')"
            Dim NewTabela As DataTable = SQL.Q(BdItem.Inovar, sSql, SQL.EmptyParam)

            ' The work table exists only once the first pass has run.
            If NewTabela.Rows.Count = 0 Then
                ' Não há funcionários da tabela para tratar
                Return Tuple.Create(Of DataTable, Byte(), String)(DT, B, "")
            End If

            ' The UPDATE below writes these five columns, so they must be present on a table that
            ' the first pass created without them.
            CriaCampo("Taxa", NomeTabela, "FLOAT NULL", "0")
            CriaCampo("ValorCorreto", NomeTabela, "FLOAT NULL", "0")
            CriaCampo("DifFinalSepa", NomeTabela, "FLOAT NULL", "0")

            CriaCampo("ModifiedON", NomeTabela, "DATETIME NULL", Nothing)
            CriaCampo("ModifiedBY", NomeTabela, "VARCHAR(150) NULL", "''")

            ' Only the latest first-pass results are active, because older rows were stamped
            ' DeletedON.
            sSql = "SELECT * "
            sSql += "FROM dbo." & NomeTabela & " "
            sSql += "WHERE  (DeletedOn IS NULL) "

            Dim NewDT As DataTable = SQL.Q(BdItem.Inovar, sSql, SQL.EmptyParam)

            If NewDT.Rows.Count = 0 Then
                Return Tuple.Create(Of DataTable, Byte(), String)(DT, B, "")
            End If

            Dim Max_ As Integer = NewDT.Rows.Count

            If PBar IsNot Nothing Then
                PBar.SetMinMax(1, Max_ + 1)
            End If

            Dim contador As Integer = 1

            For Each DRLinhaVencs As DataRow In NewDT.Rows

                Dim PK As Integer = DataRows.Try(Of Integer)(DRLinhaVencs, "PK", 0)
                Dim PKVencimento As Integer = DataRows.Try(Of Integer)(DRLinhaVencs, "PKVencimento", 0)
                Dim Func As String = DataRows.Try(Of String)(DRLinhaVencs, "Nome", "")
                Dim NumProc As Integer = DataRows.Try(Of Integer)(DRLinhaVencs, "Processo", 0)

                PBar?.ReportProgress(contador, NumProc & " - " & Func & " (" & contador & " de " & Max_ & ")")

                contador += 1

                Dim TotalDesc As Double = DataRows.Try(Of Double)(DRLinhaVencs, "ValorDescontoDoTributavel_Recalc", 0)
                Dim TotalTrib As Double = DataRows.Try(Of Double)(DRLinhaVencs, "ValorTributavel_Recalc", 0)

                ' Skipping a zero taxable base avoids dividing by zero when computing the rate.
                If TotalTrib = 0 Then
                    Continue For
                End If

                ' The effective annual rate is kept to 9 decimals so that multiplying it by the
                ' retroactive amount keeps cent precision.
                Dim Taxa As Double = UtilService.Arredonda((TotalDesc / TotalTrib), 9)

                Dim TosybeNia As Double = DataRows.Try(Of Double)(DRLinhaVencs, "TosybeNiaativos", 0)
                ' The rounded sum is floored to whole units. Example: TotalDesc 2310.55 and
                ' TotalTrib 21000 give Taxa 0.110026190. TosybeNia 300 adds 33.01, which rounds
                ' to 2343.56 and floors to 2343. With TotalDescAtual 2400, Dif is 57.00.
                Dim ValorRetro As Double = Math.Floor(UtilService.Arredonda((TotalDesc + TosybeNia * Taxa), 2))

                Dim TotalDescAtual As Double = DataRows.Try(Of Double)(DRLinhaVencs, "ValorDescontoDoTributavel_Atual", 0)

                ' The result is the current annual withholding minus the corrected one, and it is
                ' tested against the same strict threshold as in the first pass.
                Dim Dif As Double = UtilService.Arredonda(TotalDescAtual - ValorRetro, 2)
                If Dif > DiferencaBase Then

                    ' Thirteen values are added by position. ValorAColocarParaSEPA carries the
                    ' first-pass figure unchanged, while DifFinalSepa is the amount that will be
                    ' paid.
                    DT.Rows.Add(PKVencimento, NumProc, Func, TosybeNia, DataRows.Try(Of Double)(DRLinhaVencs, "TosybeNiaativos_IRS", 0),
                                               DataRows.Try(Of Double)(DRLinhaVencs, "ValorTributavel_Atual", 0), TotalDescAtual, TotalTrib,
                                               TotalDesc, DataRows.Try(Of Double)(DRLinhaVencs, "ValorAColocarParaSEPA", 0), Taxa, ValorRetro, Dif)

                    ' Only rows above the threshold are updated, so rows at or below it keep
                    ' whatever their three columns already held.
                    sSql = "UPDATE dbo." & NomeTabela & " SET Taxa = @Taxa, ValorCorreto = @ValorCorreto, DifFinalSepa = @DifFinalSepa, "
                    sSql += " ModifiedON = GETDATE(), ModifiedBY = @User WHERE (PK = @PK) "

                    SQL.X(BdItem.Inovar, sSql, SQL.Parameter("Taxa", Taxa), New SqlParameter() {
                             SQL.Parameter("ValorCorreto", ValorRetro), SQL.Parameter("DifFinalSepa", Dif), SQL.Parameter("User", User), SQL.Parameter("PK", PK)})

                End If
            Next

            If DT.Rows.Count = 0 Then
                Return Tuple.Create(Of DataTable, Byte(), String)(DT, B, "")
            End If

            ' Passing "DifFinalSepa" makes the SEPA builder pay the corrected differences instead
            ' of the first-pass ones.
            Dim GerxSepa = GeraSepaIRSRetroativosSetOut2024(DT, PathFicheiroXML, CaminhoFicheiroXSD, "DifFinalSepa")

            Dim emailService As New TalroZo.EMAIL.EmailService

            Dim Anexos As New List(Of DTOAnexoEmail)
            If DT.Rows.Count > 0 Then
                Anexos.Add(New DTOAnexoEmail(0, 0, "IRS_" & Esc.CodigoEscolaMISI & ".xlsx", DT.ExportToNewByteXLSXArrayExcel))
            End If

            If GerxSepa.Item2 IsNot Nothing AndAlso GerxSepa.Item1 <> "" Then
                Anexos.Add(New DTOAnexoEmail(0, 0, GerxSepa.Item1, GerxSepa.Item2))
            End If

            Dim Assunto As String = "V2_IRSSETOUT - " & Esc.CodigoEscolaMISI & " - " & Esc.NomeEscolaImpressao
            Dim Titulo As String = "Escola com Retroativos e IRS aplicado"
            Dim EmailEscola As String = Esc.Email

            If EmailEscola = "" Then
                EmailEscola = "sem.email@example.com"
            End If

            Return Tuple.Create(Of DataTable, Byte(), String)(DT, GerxSepa.Item2, GerxSepa.Item1)

        Catch ex As Exception

            Dim TService As New TabelasGeraisService
            Dim EmailService As New TalroZo.EMAIL.EmailService

            ' Logged under a separate method name so that failures of the two passes can be told
            ' apart in the log.
            TService.SaveRegistoLOG(2024, "CheckIRSRetroativosSetOut2024_V2", ex.ToString, Nothing, "Auxilio")

            Return Tuple.Create(Of DataTable, Byte(), String)(DT, Nothing, ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' CampoTabela names the grid column that holds each amount. Returns (file name, bytes), and
    ''' ("", Nothing) when the period has no bank file or no grid row matches a payable line.
    ''' </summary>
    Private Function GeraSepaIRSRetroativosSetOut2024(ByVal DT As DataTable, ByVal CaminhoPathFicheiros As String,
                                    ByVal CaminhoFicheiroXSD As String, ByVal CampoTabela As String) As Tuple(Of String, Byte())

        Dim BService As New BancosService

        ' An id of 0 is treated as "no bank file for this period", and the method stops there.
        Dim IdFicheiro = BService.DaIDFicheiroBanco(1, 2024, 11)
        Dim ByteFX() As Byte = Nothing

        If IdFicheiro = 0 Then
            Return Tuple.Create(Of String, Byte())("", ByteFX)
        End If

        Dim DTBancos As Dictionary(Of String, String) = BService.DaListaBancos()
        ' Loads the period's bank file with its salary payment lines. The matched line objects are
        ' reused and their Valor_Receber is overwritten below.
        Dim OFicheiro As DTOFicheiroBanco = BService.DaFicheiroBanco(1, 2024, 11, True, DTBancos, "")

        Dim ListaLinhasParaPagamento As New List(Of DTOLinhaFicheiroBanco)

        For Each DrShowGrelha As DataRow In DT.Rows

            Dim Processo As Integer = DataRows.Try(Of Integer)(DrShowGrelha, "Processo", 0)

            ' Lines are matched by process number only, so employees who are absent from the bank
            ' file are skipped.
            Dim PaySepa As DTOLinhaFicheiroBanco = OFicheiro.Lista_Vencimentos.FirstOrDefault(Function(x) x.Processo = Processo)

            If PaySepa Is Nothing Then
                Continue For
            End If

            Dim Valor_PossivelSender As Double = DataRows.Try(Of Double)(DrShowGrelha, CampoTabela, 0)
            ' Zero or negative amounts are never added to the payment list.
            If Valor_PossivelSender <= 0 Then
                Continue For
            End If
            ' The line carries the refund amount, summed across payslips, instead of the salary amount.
            If ListaLinhasParaPagamento.Contains(PaySepa) Then
                ' A second hit on the same line object adds to it. Example: process 123 with 40.10
                ' and then 25.00 pays 65.10.
                PaySepa.Valor_Receber = UtilService.Arredonda(PaySepa.Valor_Receber + Valor_PossivelSender, 2)
            Else
                PaySepa.Valor_Receber = Valor_PossivelSender
                ListaLinhasParaPagamento.Add(PaySepa)
            End If
        Next

        Dim NomeFicheiro As String = ""

        If ListaLinhasParaPagamento.Count > 0 Then

            Dim ExService As New ExportacoesService
            Dim IGEFE_SEPAService As New FicheiroSepaIGEFEService

            Dim EscService As New DadosEscolaService
            Dim DadosEsc As DTODadosEscolaInovarPessoal = EscService.DaDadosEscola(1)

            ' The DGT entity code is used unless it is blank after Trim, in which case the
            ' school's NIF stands in for it.
            Dim CodEntidadeDGT As String = DadosEsc.FicheiroDGT_Codigo
            Dim NrFicheiro As String = BService.GetNumeroFicheiroDGT(1, 2024, 11)
            Dim NIFEntidade As String = DadosEsc.NIF_Escola

            Dim IGEFEDados As DTOExpIGEFESepa = IGEFE_SEPAService.DaDadosExportacaoIGEFESEPA(1, 2024, 11)

            ' The file name is built from the school code plus the fixed period suffix and is also
            ' used for the output path.
            NomeFicheiro = IGEFEDados._CodigoEscola & "_11_2024.xml"

            Dim Caminho As String = Path.Combine(CaminhoPathFicheiros, NomeFicheiro)

            ' Builds the XML from the selected lines only, with the school's reference, IBAN and
            ' BIC from IGEFEDados, a fixed execution date and batch number 1.
            ByteFX = ExService.BuildXml_SEPA_DGT_Byte(2024, 11, IGEFEDados._ReferenciaEscola, IGEFEDados._Iban, IGEFEDados._BicSwift, New Date(2024, 11, 25).Date, ListaLinhasParaPagamento,
                                                         Caminho, CaminhoFicheiroXSD, If(Trim(CodEntidadeDGT) = "", NIFEntidade, CodEntidadeDGT), NrFicheiro, 1, NIFEntidade)

        End If

        Return Tuple.Create(Of String, Byte())(NomeFicheiro, ByteFX)

    End Function

    ''' <summary>
    ''' True only when the work table exists and has an active row whose DifFinalSepa exceeds 50.
    ''' The threshold is fixed here and does not depend on any DiferencaBase used earlier.
    ''' </summary>
    Public Function CheckVencimentosParaIRSRetroSetOut2024() As Boolean
        Dim sSql As String = ""

        Dim NomeTabela As String = "Tmp_IRSSETOUT2024"

        ' This existence check runs outside the Try, so an error here propagates, while errors in
        ' the query below return False.
        sSql = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" & NomeTabela & "')"
        Dim NewDt As DataTable = SQL.Q(BdItem.Inovar, sSql, SQL.EmptyParam)

        If NewDt.Rows.Count = 0 Then
            Return False
        End If

        Try

            ' This filter relies on the DifFinalSepa column, which the second pass writes; only
            ' the first pass's DeletedON stamping decides which rows are active.
            sSql = "SELECT * FROM dbo." & NomeTabela & " WHERE (DeletedON IS NULL) AND (DifFinalSepa > 50) "
            NewDt = SQL.Q(BdItem.Inovar, sSql, SQL.EmptyParam)

            If NewDt.Rows.Count = 0 Then
                Return False
            End If

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function


End Class

End Namespace
