' Runs monthly payroll consistency checks for one school, year and month, and each check returns a
' list of DTOValidadorDadosFunc rows describing the records it flags. Every check builds a SQL
' string from the DALPESSOAL table and column names and runs it through SQL.Q with named
' parameters. It then maps each result row into the DTO, turning database nulls into zero, empty
' text or False. The checks share no state, since each creates its own helpers and result list, so
' they can be called in any order. Three of them first strip a leading digit from month values
' above 12, and one combines a fixed cut-off query with follow-up queries driven by
' RequisicaoFundos records.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.SubSonicHelper

Namespace Pessoal
Partial Public Class ValidadorVencService

#Region "CHECKS DIVERSAS - VENCIMENTOS DE FUNCIONARIOS INATIVOS NO MES"

    ''' <summary>
    ''' Flags people who have a salary record in the month, whose DataCessacaoFuncao falls on or
    ''' before the first day of that month, and who still have a non-zero abono on a rubric whose
    ''' economic classification is in the principal abono list. The query groups by person, so each
    ''' person yields one row carrying the lowest Pk_Vencimento among their matching records.
    ''' </summary>
    Private Function Check_VencimentosPessoalInativo(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)

        Dim lsRes As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim util As New GLOBAL_.UtilService
        Dim utilVenc As New UtilVencimentosService

        ' Month values above 12 are treated as having an extra leading digit; Mid keeps everything
        ' from the second character, so 25 becomes 5 and 110 becomes 10, and the String result is
        ' converted back to Integer on assignment. The normalized month feeds both the date text
        ' and the @Mes parameter.
        If Mes > 12 Then
            Mes = Mid(Mes, 2, Len(CStr(Mes)))
        End If

        ' The IN list is seeded with '-1' so it stays valid SQL even when the abono list is empty:
        ' with no entries the text is ('-1'), and with two entries A and B it is ('-1', 'A', 'B').
        Dim strClassificacao As String = "('-1'"
        ' Builds a dd-mm-yyyy string for the first day of the month, zero-padding months below 10
        ' (Mes 3 gives "01-03-" followed by the year), which matches the style 105 passed to
        ' CONVERT in the query.
        Dim strData As String = "01-" & If(Mes < 10, "0", "") & Mes & "-" & Ano
        Dim ListaAbonos As List(Of String) = utilVenc.DaListaAbonosRubricaPrincipal()

        ' Each classification is appended in list order, wrapped in single quotes, after the '-1'
        ' seed and before the closing parenthesis added below.
        For t As Integer = 0 To ListaAbonos.Count - 1
            strClassificacao += ", '" & ListaAbonos(t) & "'"
        Next
        strClassificacao += ")"

        Dim strQuery As String = ""
        Dim dt As DataTable

        ' The inner joins to VencimentosAbono and TabelaRubrica keep only salary records with at
        ' least one abono line passing the value and classification filters; because the WHERE
        ' compares the cessation date with @Data, people whose DataCessacaoFuncao is null never
        ' match.
        strQuery = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " _
                   & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
                   & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
                   & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
                   & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
                   & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.DataCessacaoFuncao & "  " _
                   & "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN " _
                    & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal _
                    & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN " _
                    & DALPESSOAL.Tables.VencimentosAbono & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento _
                    & " = " & DALPESSOAL.Tables.VencimentosAbono & "." & DALPESSOAL.VencimentosAbono.Columns.Fk_Vencimento & " INNER JOIN " _
                    & DALPESSOAL.Tables.TabelaRubrica & " ON " & DALPESSOAL.Tables.VencimentosAbono & "." & DALPESSOAL.VencimentosAbono.Columns.Fk_Abono _
                    & " = " & DALPESSOAL.Tables.TabelaRubrica & "." & DALPESSOAL.TabelaRubrica.Columns.Pk_TabelaRubrica & " " _
                   & "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) " _
                   & "AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) " _
                   & "AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) " _
                   & "AND (" & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.DataCessacaoFuncao _
                   & " <= CONVERT(DATETIME,@Data,105)) " _
                   & "AND (" & DALPESSOAL.Tables.VencimentosAbono & "." & DALPESSOAL.VencimentosAbono.Columns.Valor & " <> 0) " _
                   & "AND (" & DALPESSOAL.Tables.TabelaRubrica & "." & DALPESSOAL.TabelaRubrica.Columns.ClassificacaoEconomica & " IN " & strClassificacao & ") " _
                   & " " _
                   & "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
                   & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
                   & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
                   & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
                   & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.DataCessacaoFuncao & " "

        ' SQL.Q runs the text against the Pessoal connection and returns a DataTable; the
        ' parameters fill the school, year, normalized month and the date text read by CONVERT.
        dt = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strQuery _
        , SQL.Parameter("IDEscola", IDEscola) _
        , SQL.Parameter("Ano", Ano) _
        , SQL.Parameter("Mes", Mes) _
        , SQL.Parameter("data", strData))

        ' Each selected column is read only when it is not DBNull, so a missing value leaves the
        ' zero, empty or False default set just above.
        For Each dr As DataRow In dt.Rows
            Dim PK_V As Integer = 0
            Dim PK_P As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False
            Dim strDataCessacao As String = ""
            If dr("Pk_Vencimento") IsNot DBNull.Value Then
                PK_V = dr("Pk_Vencimento")
            End If
            If dr("Pk_Pessoal") IsNot DBNull.Value Then
                PK_P = dr("Pk_Pessoal")
            End If
            If dr("Numproc") IsNot DBNull.Value Then
                Numproc = dr("Numproc")
            End If
            If dr("Nome") IsNot DBNull.Value Then
                Nome = dr("Nome")
            End If
            If dr("Docente") IsNot DBNull.Value Then
                ' Docente is stored as text; only a value equal to "S" after trimming spaces sets
                ' the flag, and any other value leaves it False.
                If Trim(dr("Docente")) = "S" Then
                    Docente = True
                End If
            End If
            If dr("DataCessacaoFuncao") IsNot DBNull.Value Then
                strDataCessacao = dr("DataCessacaoFuncao")
            End If

            ' The three numeric slots are zero, and the last argument carries the readable reason
            ' with the cessation date in whatever text form the DataRow value converts to.
            lsRes.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PK_V, PK_P, Numproc, Nome, Docente, 0, 0, 0, "Cessou Funções a " & strDataCessacao & ""))
        Next

        Return lsRes
    End Function

    ''' <summary>
    ''' For every pay sheet of the school and month, compares the stored ValorFolha with the sum of
    ''' its rubric lines across eight activity value columns, and reports the sheets where the two
    ''' disagree. Unlike the other checks, this one does not normalize months above 12 and sends Mes
    ''' to the query as received.
    ''' </summary>
    Private Function Check_DiferencasFolhasVencTotalParciais(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim util As New GLOBAL_.UtilService
        Dim lsRes As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)

        Dim strQuery As String

        strQuery = ""
        strQuery = "SELECT FolhasVencimentos.FonteFinanciamento, FolhasVencimentosDescricao.NumeroFolha, FolhasVencimentosDescricao.ValorFolha, "
        ' Within one rubric line the eight columns are added before SUM, so under standard SQL a
        ' null in any of them makes that line's sum null, and SUM then skips the whole line.
        strQuery += "SUM(FolhasVencimentosDescricaoRubricas.Activ190Valor + FolhasVencimentosDescricaoRubricas.Activ191Valor + FolhasVencimentosDescricaoRubricas.Activ192Valor " _
        & "+ FolhasVencimentosDescricaoRubricas.Activ197Valor + FolhasVencimentosDescricaoRubricas.Activ198Valor + FolhasVencimentosDescricaoRubricas.Activ199Valor" _
        & " + FolhasVencimentosDescricaoRubricas.Activ957Valor" _
        & " + FolhasVencimentosDescricaoRubricas.Activ519Valor) AS TotalDiscr "
        strQuery += "FROM FolhasVencimentos INNER JOIN " _
        & "FolhasVencimentosDescricao ON FolhasVencimentos.PK_FolhasVencimentos = FolhasVencimentosDescricao.FK_FolhaVencimentos INNER JOIN FolhasVencimentosDescricaoRubricas ON " _
        & "FolhasVencimentosDescricao.PK_FolhasVencimentosDescricao = FolhasVencimentosDescricaoRubricas.FK_FolhaVencimentosDescricao "
        strQuery += "WHERE (FolhasVencimentos.FK_Escola = @IDEscola ) AND (FolhasVencimentos.Ano = @Ano ) AND (FolhasVencimentos.Mes = @Mes) "
        ' Grouping by FonteFinanciamento, NumeroFolha and ValorFolha yields one total per sheet,
        ' and the ORDER BY makes mismatches come out by funding source and then sheet number.
        strQuery += "GROUP BY FolhasVencimentos.FonteFinanciamento, FolhasVencimentosDescricao.NumeroFolha, FolhasVencimentosDescricao.ValorFolha "
        strQuery += "ORDER BY FolhasVencimentos.FonteFinanciamento, FolhasVencimentosDescricao.NumeroFolha"

        Dim dtVencimentosTemp As DataTable
        dtVencimentosTemp = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strQuery _
        , SQL.Parameter("IDEscola", IDEscola) _
        , SQL.Parameter("Ano", Ano) _
        , SQL.Parameter("Mes", Mes))


        ' Null columns fall back to zero, so a sheet whose lines all summed to null is compared
        ' against 0.
        For Each dr As DataRow In dtVencimentosTemp.Rows
            Dim FF As Integer = 0
            Dim Fl As Integer = 0
            Dim ValorFl As Double = 0
            Dim ValTot As Double = 0
            If dr("FonteFinanciamento") IsNot DBNull.Value Then
                FF = dr("FonteFinanciamento")
            End If
            If dr("NumeroFolha") IsNot DBNull.Value Then
                Fl = dr("NumeroFolha")
            End If
            If dr("ValorFolha") IsNot DBNull.Value Then
                ValorFl = dr("ValorFolha")
            End If
            If dr("TotalDiscr") IsNot DBNull.Value Then
                ValTot = dr("TotalDiscr")
            End If
            ' Both values pass through util.Arredonda with 2 before being compared, so differences
            ' that vanish at that precision are not reported; the stored ValorFl is reported as
            ' read, while the total is reported in its rounded form.
            If util.Arredonda(ValorFl, 2) <> util.Arredonda(ValTot, 2) Then
                ' This row reuses the DTO's slots differently: zero for the salary key, the
                ' funding source where other checks put the person key, and the sheet number where
                ' they put the process number, with no name or message.
                lsRes.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(0, FF, Fl, "", False, ValorFl, util.Arredonda(ValTot, 2), 0, ""))
            End If
        Next


        Return lsRes
    End Function

    ''' <summary>
    ''' Collects salary records of the month that were modified late, under two rules. The first
    ''' takes any record of the school and month modified on or after the ninth day of the month.
    ''' The second takes any record modified on or after the creation of a funds request
    ''' (RequisicaoFundos) for the same month code and funding source. Entries from the second rule
    ''' end in " (RF)" and never repeat a salary key already in the list.
    ''' </summary>
    Private Function Check_VencimentosAlteradosAposDia8(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim lsRes As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim util As New GLOBAL_.UtilService
        Dim _VencService As New VencimentosService

        If Mes > 12 Then
            Mes = Mid(Mes, 2, Len(CStr(Mes)))
        End If

        ' Cut-off text in dd-mm-yyyy form for the ninth of the month, read by CONVERT with style
        ' 105; with Mes 4 the string starts "09-04-".
        Dim Data As String = "09-" & If(Mes < 10, "0", "") & Mes & "-" & Ano

        Dim strQuery As String = ""
        ' Results are ordered by ModifiedOn descending, so the newest changes come first in the
        ' list.
        strQuery = "SELECT " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ", " _
                & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " _
                & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
                & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
                & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
                & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
                & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.ModifiedOn & "  " _
                & "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN " _
                & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal _
                & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " " _
                & "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) " _
                & "AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) " _
                & "AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) " _
                & "AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.ModifiedOn _
                & " >= CONVERT(DATETIME,@DataMes,105)) " _
                & " " _
                & "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.ModifiedOn & " DESC "

        Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strQuery _
         , SQL.Parameter("IDEscola", IDEscola) _
         , SQL.Parameter("Ano", Ano) _
         , SQL.Parameter("Mes", Mes) _
         , SQL.Parameter("DataMes", Data))

        For Each dr As DataRow In dt.Rows
            Dim FF As Integer = 0
            Dim PK_V As Integer = 0
            Dim PK_P As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False
            Dim strData As String = ""
            If dr("Pk_Vencimento") IsNot DBNull.Value Then
                PK_V = dr("Pk_Vencimento")
            End If
            If dr("Pk_Pessoal") IsNot DBNull.Value Then
                PK_P = dr("Pk_Pessoal")
            End If
            If dr("Numproc") IsNot DBNull.Value Then
                Numproc = dr("Numproc")
            End If
            If dr("Nome") IsNot DBNull.Value Then
                Nome = dr("Nome")
            End If
            If dr("ModifiedOn") IsNot DBNull.Value Then
                strData = dr("ModifiedOn")
            End If
            If dr("Docente") IsNot DBNull.Value Then
                If Trim(dr("Docente")) = "S" Then
                    Docente = True
                End If
            End If
            If dr("FonteFinanciamento") IsNot DBNull.Value Then
                FF = dr("FonteFinanciamento")
            End If

            ' These entries carry the raw ModifiedOn text with no suffix, which sets them apart
            ' from the funds-request entries added later.
            lsRes.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PK_V, PK_P, Numproc, Nome, Docente, 0, 0, 0, strData))
        Next


        ' Funds requests are matched for the normalized month and for the codes formed by
        ' prefixing 2, 3 or 4, so Mes 5 looks for 5, 25, 35 and 45; requests with a deletedon
        ' value are excluded.
        strQuery = "SELECT FonteFinanciamento, Mes, CreatedOn " _
        & "FROM RequisicaoFundos " _
        & "where ano=@Ano and mes in (@Mes1,@Mes2,@Mes3, @Mes4) and deletedon is null"

        ' CInt("2" & Mes) builds the prefixed code by text concatenation, so Mes 11 gives 211
        ' rather than 13. This query and the follow-ups run through [Shared].BdItem.Pessoal rather
        ' than the ConnString helper used above.
        Dim dt1 As DataTable = SQL.Q([Shared].BdItem.Pessoal, strQuery _
         , SQL.Parameter("Ano", Ano) _
         , SQL.Parameter("Mes1", Mes) _
         , SQL.Parameter("Mes2", CInt("2" & Mes)) _
         , SQL.Parameter("Mes3", CInt("3" & Mes)) _
         , SQL.Parameter("Mes4", CInt("4" & Mes))
         )

        ' Each funds request triggers its own follow-up query, so the number of round trips grows
        ' with the number of matching requests.
        For Each dr As DataRow In dt1.Rows
            Dim MesAnt As Integer = dr.Try("Mes", 0)
            Dim FFAnt As Integer = dr.Try("FonteFinanciamento", 0)
            ' A missing creation date falls back to the fixed early date passed to Try, which
            ' makes the follow-up query accept practically every modification of that month code
            ' and source.
            Dim createdOnAnt As Date = dr.Try("Createdon", New DateTime(1900, 1, 1))

            ' The request's creation date is written into the SQL text through ToSqlDateTime,
            ' while school, year, month code and funding source go in as parameters. @Mes here
            ' receives the request's own month code, which may be one of the prefixed values above
            ' 12.
            strQuery = "SELECT " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ", " _
                & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " _
                & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
                & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
                & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
                & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
                & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.ModifiedOn & "  " _
                & "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN " _
                & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal _
                & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " " _
                & "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) " _
                & "AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) " _
                & "AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) " _
                & "AND (" & DALPESSOAL.Vencimento.ModifiedOnColumn.QualifiedName _
                & " >= '" & createdOnAnt.ToSqlDateTime & "') " _
                & "AND (" & DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & " = @FF) " _
                & "ORDER BY " & DALPESSOAL.Vencimento.ModifiedOnColumn.QualifiedName & " DESC "

            Dim dt2 As DataTable = SQL.Q([Shared].BdItem.Pessoal, strQuery _
                                         , SQL.Parameter("IDEscola", IDEscola) _
                                         , SQL.Parameter("Ano", Ano) _
                                         , SQL.Parameter("Mes", MesAnt) _
                                         , SQL.Parameter("FF", FFAnt)
                                         )

            For Each drInterno As DataRow In dt2.Rows

                ' Unlike the earlier loops, the Docente value read through Try is compared to "S"
                ' without trimming.
                Dim Docente As Boolean = drInterno.Try("Docente", "") = "S"
                Dim PK_V As Integer = drInterno.Try("Pk_Vencimento", 0)

                ' The existence check covers entries from the ninth-day rule and entries added by
                ' earlier funds requests. A salary record matched several times is therefore
                ' listed once, with the text from whichever rule added it first.
                If lsRes.Exists(Function(x) x.PK_V = PK_V) = False Then
                    ' The message is the modification date formatted by To_ddmmyyyyhhmmss followed
                    ' by " (RF)", marking the entry as found through a funds request.
                    lsRes.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PK_V, drInterno.Try("Pk_Pessoal", 0), drInterno.Try("Numproc", 0), drInterno.Try("Nome", ""), Docente, 0, 0, 0, "" & drInterno.Try("ModifiedOn", New DateTime(1900, 1, 1)).To_ddmmyyyyhhmmss & " (RF)"))
                End If


            Next


        Next


        Return lsRes
    End Function

    ''' <summary>
    ''' Lists people who have deleted salary records (VencimentosApagado) for the school and month
    ''' but no remaining record in Vencimento for that same school, year and month.
    ''' </summary>
    Private Function Check_VencimentosApagadosENaoProcessados(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim lsRes As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim util As New GLOBAL_.UtilService
        Dim _VencService As New VencimentosService


        ' Same leading-digit normalization as the other checks; the result is used by both the
        ' outer query and the subquery through the shared @Mes parameter.
        If Mes > 12 Then
            Mes = Mid(Mes, 2, Len(CStr(Mes)))
        End If

        Dim subQueryVencs As String

        ' The subquery lists every person with a current salary record in the period; it is
        ' embedded as text and reuses the @IDEscola, @Ano and @Mes parameters of the outer query.
        subQueryVencs = "SELECT " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " " _
        & "FROM " & DALPESSOAL.Tables.Vencimento & " " _
        & "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) " _
        & "AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) " _
        & "AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes ) " _
        & " "

        Dim strQuery As String
        ' Grouping by person collapses several deleted records into one row, MIN picks the lowest
        ' funding source among them, and the ORDER BY sorts the result by Nome.
        strQuery = "SELECT " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " _
                                & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " _
                                & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " _
                                & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " _
                                & "MIN(" & DALPESSOAL.VencimentosApagado.FonteFinanciamentoColumn.QualifiedName & ") AS FF " _
                                & " " _
                                & "FROM " & DALPESSOAL.Tables.VencimentosApagado & " INNER JOIN " _
                                & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.VencimentosApagado.Fk_PessoalColumn.QualifiedName _
                                & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " " _
                                & "WHERE (" & DALPESSOAL.VencimentosApagado.Fk_EscolaColumn.QualifiedName & " = @IDEscola) " _
                                & "AND (" & DALPESSOAL.VencimentosApagado.AnoColumn.QualifiedName & " = @Ano) " _
                                & "AND (" & DALPESSOAL.VencimentosApagado.MesColumn.QualifiedName & " = @Mes) " _
                                & "AND (" & DALPESSOAL.VencimentosApagado.Fk_PessoalColumn.QualifiedName & " " _
                                & "NOT IN (" & subQueryVencs & ")) " _
                                & " " _
                                & "GROUP BY " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " _
                                & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " _
                                & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " _
                                & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " " _
                                & "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & " "

        Dim dtVencs As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strQuery _
                              , SQL.Parameter("IDEscola", IDEscola) _
                              , SQL.Parameter("Ano", Ano) _
                              , SQL.Parameter("Mes", Mes))

        For Each dr As DataRow In dtVencs.Rows
            Dim PK_P As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False
            Dim FF As String = ""

            PK_P = dr.Try("Pk_Pessoal", 0)
            Numproc = dr.Try("Numproc", 0)
            Nome = dr.Try("Nome", "")

            If dr("Docente") IsNot DBNull.Value Then
                If Trim(dr("Docente")) = "S" Then
                    Docente = True
                End If
            End If

            ' The funding source travels in the DTO's text slot. When FF is absent the fallback is
            ' GetFF_111(Ano, "") converted to a string, and that call is evaluated before Try runs
            ' whether or not the fallback is needed.
            FF = dr.Try("FF", CStr(GLOBAL_.FFService.GetFF_111(Ano, "")))

            ' The salary key slot is zero because the grouped query returns no salary record key.
            lsRes.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(0, PK_P, Numproc, Nome, Docente, 0, 0, 0, FF))
        Next


        Return lsRes
    End Function


#End Region


End Class
End Namespace
