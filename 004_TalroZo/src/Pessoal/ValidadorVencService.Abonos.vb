' Runs a set of consistency checks over the monthly salary records (Vencimento) of one school,
' each check taking the school ID, year and month. Each check builds one SQL statement from the
' DAL table and column names, filters Vencimento by the three values as bound parameters, joins
' Pessoal for the employee's key, process number, name and teacher flag, and runs it on the
' Pessoal connection through Core.SQL.Q. The rows are then read one by one, and each row that
' fails the check becomes a DTOValidadorDadosFunc in the returned list. The checks share no state,
' each creates its own UtilService, and they can be called in any order.
Imports System.Data.SqlClient
Imports TalroZo.DALDTOsPESSOAL
Imports InovarDal
Imports MilaLia

Namespace Pessoal
    Partial Public Class ValidadorVencService
        ''' <summary>
        ''' Verifica se existem diferenças entre o cáculo dos abonos e descontos e o total a receber
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="Mes"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Check_DiferencasAbonosDescontosReceber(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
            ' Compares, per employee, the sum of all abonos minus all descontos with the sum of
            ' the amounts to receive for the month, and returns one entry for each employee whose
            ' figures do not match.
            Dim result As New List(Of DTOValidadorDadosFunc)

            Dim UtilService As New GLOBAL_.UtilService

            ' The GROUP BY has only Pessoal columns, so every Vencimento record of a person in
            ' that month, across funding sources, is summed into one row, and MIN picks the lowest
            ' record key to identify the entry.
            Dim SQLstring As String = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & _
            DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
            DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
            DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & _
            DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & _
            "SUM(" & DALPESSOAL.Vencimento.Columns.TotalAbonos & ") AS Abonos , " & _
            "SUM(" & DALPESSOAL.Vencimento.Columns.TotalDescontos & ") AS Descontos, " & _
            "SUM(" & DALPESSOAL.Vencimento.Columns.TotalReceber & ") AS Receber  "
            SQLstring += "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
            SQLstring += DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            SQLstring += "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes)  "
            SQLstring += "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "

            ' Only DAL names are concatenated into the text; the school, year and month travel as
            ' @IDEscola, @Ano and @Mes parameters.
            Dim dt As DataTable = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLstring, Core.SQL.Parameter("IDEscola", IDEscola),
                                        Core.SQL.Parameter("Ano", Ano), Core.SQL.Parameter("Mes", Mes))

            For Each dr As DataRow In dt.Rows
                Dim Abono As Double = 0
                Dim Desconto As Double = 0
                Dim Receber As Double = 0
                Dim PK_Vencimento As Integer = 0
                Dim PK_Pessoal As Integer = 0
                Dim Numproc As Integer = 0
                Dim NomeFunc As String = ""
                Dim Docente As Boolean = False
                ' A SUM over nothing but NULLs comes back as DBNull, and here that counts as 0, so
                ' a person with no values on any side compares 0 with 0 and is not reported.
                If dr("Abonos") IsNot DBNull.Value Then
                    Abono = UtilService.Arredonda(CDbl(dr("Abonos")), 2)
                End If
                If dr("Descontos") IsNot DBNull.Value Then
                    Desconto = UtilService.Arredonda(CDbl(dr("Descontos")), 2)
                End If
                If dr("Receber") IsNot DBNull.Value Then
                    Receber = UtilService.Arredonda(CDbl(dr("Receber")), 2)
                End If
                ' The query aliases the key as PK_Vencimento while the row is read as
                ' Pk_Vencimento; DataTable column lookup by name ignores case, so both refer to
                ' the same column.
                If dr("Pk_Vencimento") IsNot DBNull.Value Then
                    PK_Vencimento = CInt(dr("Pk_Vencimento"))
                End If
                If dr("Pk_Pessoal") IsNot DBNull.Value Then
                    PK_Pessoal = CInt(dr("Pk_Pessoal"))
                End If
                If dr("Numproc") IsNot DBNull.Value Then
                    Numproc = CInt(dr("Numproc"))
                End If
                If dr("Nome") IsNot DBNull.Value Then
                    NomeFunc = CStr(dr("Nome"))
                End If
                ' The teacher flag is true only when the stored text, after trimming, is exactly
                ' "S"; any other value or NULL leaves it false.
                If dr("Docente") IsNot DBNull.Value Then
                    If Trim(CStr(dr("Docente"))) = "S" Then
                        Docente = True
                    End If
                End If

                ' The difference goes through the same Arredonda(…, 2) call as the three sums, so
                ' both sides of the comparison are handled alike: with Abonos 1200, Descontos 300
                ' and Receber 900 the total is 900 and nothing is added, while Receber 905 would
                ' flag the person.
                Dim total As Double = UtilService.Arredonda(Abono - Desconto, 2)

                If total <> Receber Then
                    ' The three zeros and the final string are fields of the DTO that this check
                    ' does not fill; the last argument is left empty because the mismatch is over
                    ' the whole person, not one funding source.
                    result.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, NomeFunc, Docente, 0, 0, 0, ""))
                End If

            Next

            Return result
        End Function

        Private Function Check_VencimentosZero(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
            ' Lists every salary record of the month in which the abonos, descontos or
            ' amount-to-receive total is zero, and tells in the DTO's last field which totals are
            ' zero.
            Dim result As New List(Of DTOValidadorDadosFunc)

            Dim UtilService As New GLOBAL_.UtilService

            ' No aggregation is used here, so each Vencimento record gives its own row and one
            ' person can appear several times, once per record.
            Dim sqlString As String = "SELECT " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ", "

            sqlString += DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " &
                        DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " &
                        DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " &
                        DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " &
                        DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", "

            sqlString += DALPESSOAL.Vencimento.TotalAbonosColumn.QualifiedName & ", " &
                          DALPESSOAL.Vencimento.TotalDescontosColumn.QualifiedName & ", " &
                          DALPESSOAL.Vencimento.TotalReceberColumn.QualifiedName & "  "

            sqlString += "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
            sqlString += DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            ' The inner join on Fk_Vinculo drops any Vencimento record whose link has no matching
            ' Me_Acesso row, and the CodigoMISI filter below removes the records whose Me_Acesso
            ' row has the code 9999.
            sqlString += "INNER JOIN " & DALPESSOAL.Tables.Me_Acesso & " ON " & DALPESSOAL.Vencimento.Fk_VinculoColumn.QualifiedName & " = " & DALPESSOAL.Me_Acesso.Pk_MEAcessosColumn.QualifiedName & " "
            sqlString += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) "
            ' Any single zero total is enough to include a record; a NULL total is not equal to 0
            ' in SQL, so NULL alone does not bring a record in.
            sqlString += "AND ((" & DALPESSOAL.Vencimento.TotalAbonosColumn.QualifiedName & " = 0) OR (" & DALPESSOAL.Vencimento.TotalDescontosColumn.QualifiedName & " = 0) OR (" & DALPESSOAL.Vencimento.TotalReceberColumn.QualifiedName & " = 0)) AND (" & DALPESSOAL.Me_Acesso.CodigoMISIColumn.QualifiedName & " <> 9999)  "
            ' Records are returned most recently modified first, and the result list keeps that
            ' order.
            sqlString += "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.ModifiedOn & " DESC "

            Dim dt As DataTable = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlString, Core.SQL.Parameter("IDEscola", IDEscola),
                                        Core.SQL.Parameter("Ano", Ano), Core.SQL.Parameter("Mes", Mes))

            For Each dr As DataRow In dt.Rows
                Dim PKVencimento As Integer = Core.Extensions.Data.DataRows.Try(dr, "Pk_Vencimento", 0)
                Dim PK_Pessoal As Integer = Core.Extensions.Data.DataRows.Try(dr, "Pk_Pessoal", 0)
                Dim Numproc As Integer = Core.Extensions.Data.DataRows.Try(dr, "Numproc", 0)
                Dim NomeFunc As String = Core.Extensions.Data.DataRows.Try(dr, "Nome", "")

                Dim Docente As Boolean = False
                If dr("Docente") IsNot DBNull.Value Then
                    If Trim(CStr(dr("Docente"))) = "S" Then
                        Docente = True
                    End If
                End If

                Dim FonteFin As Integer = Core.Extensions.Data.DataRows.Try(dr, "FonteFinanciamento", 0)

                ' The text lists the zero totals in a fixed order joined by " ;": a record with
                ' TotalAbonos 0 and TotalReceber 0 but TotalDescontos 50 gives "Abonos ;Receber".
                Dim tipo As String = ""
                If Core.Extensions.Data.DataRows.Try(dr, "TotalAbonos", 0.0) = 0 Then
                    tipo = "Abonos"
                End If
                If Core.Extensions.Data.DataRows.Try(dr, "TotalDescontos", 0.0) = 0 Then
                    tipo &= If(Trim(tipo) <> "", " ;", "") & "Descontos"
                End If
                If Core.Extensions.Data.DataRows.Try(dr, "TotalReceber", 0.0) = 0 Then
                    tipo &= If(Trim(tipo) <> "", " ;", "") & "Receber"
                End If
                ' No further test is made here, because the WHERE clause already selected only
                ' records with at least one zero total.
                result.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PKVencimento, PK_Pessoal, Numproc, NomeFunc, Docente, 0, 0, 0, tipo))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Verifica se existem diferenças entre a coluna dos abonos de vencimento com a coluna Total de Abonos e a soma dos valores de abonos na tabela VencimentosAbono
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="Mes"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Check_DiferencasAbonos_TotalAbonos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
            ' For each salary record with abono lines, compares the abonos total stored on the
            ' record with the sum of its lines in VencimentosAbono and returns the records where
            ' they differ, tagged with the funding source.
            Dim result As New List(Of DTOValidadorDadosFunc)

            Dim UtilService As New GLOBAL_.UtilService

            ' Because Pk_Vencimento is in the GROUP BY, MIN only returns that record's own key.
            Dim SQLstring As String = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & _
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & _
                                      "MAX(" & DALPESSOAL.Vencimento.Columns.TotalAbonos & ") AS Abonos , " & _
                                      "SUM(" & DALPESSOAL.VencimentosAbono.Columns.Valor & ") AS TotalAbonos, " & _
                                       DALPESSOAL.Vencimento.Columns.FonteFinanciamento & "  "
            SQLstring += "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
            SQLstring += DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            ' The inner join keeps only records that have at least one abono line, so a record
            ' with a nonzero total but no lines is not checked here.
            SQLstring += "INNER JOIN " & DALPESSOAL.Tables.VencimentosAbono & " ON " & DALPESSOAL.VencimentosAbono.Columns.Fk_Vencimento & " = " & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " "
            SQLstring += "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes)  "
            ' Groups are per Vencimento record, person and FonteFinanciamento, so MAX of the
            ' header and the line sum always cover the same single record.
            SQLstring += "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " "

            Dim dt As DataTable = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLstring, Core.SQL.Parameter("IDEscola", IDEscola),
                                        Core.SQL.Parameter("Ano", Ano), Core.SQL.Parameter("Mes", Mes))

            For Each dr As DataRow In dt.Rows
                Dim Abono As Double = 0
                Dim TotalAbono As Double = 0
                Dim PK_Vencimento As Integer = 0
                Dim PK_Pessoal As Integer = 0
                Dim Numproc As Integer = 0
                Dim NomeFunc As String = ""
                Dim Docente As Boolean = False
                Dim FonteFin As Integer = 0
                ' Both values go through Arredonda(…, 2) before the comparison, and a NULL on
                ' either side is taken as 0.
                If dr("Abonos") IsNot DBNull.Value Then
                    Abono = UtilService.Arredonda(CDbl(dr("Abonos")), 2)
                End If
                If dr("TotalAbonos") IsNot DBNull.Value Then
                    TotalAbono = UtilService.Arredonda(CDbl(dr("TotalAbonos")), 2)
                End If
                If dr("FonteFinanciamento") IsNot DBNull.Value Then
                    FonteFin = CInt(dr("FonteFinanciamento"))
                End If
                If dr("Pk_Vencimento") IsNot DBNull.Value Then
                    PK_Vencimento = CInt(dr("Pk_Vencimento"))
                End If
                If dr("Pk_Pessoal") IsNot DBNull.Value Then
                    PK_Pessoal = CInt(dr("Pk_Pessoal"))
                End If
                If dr("Numproc") IsNot DBNull.Value Then
                    Numproc = CInt(dr("Numproc"))
                End If
                If dr("Nome") IsNot DBNull.Value Then
                    NomeFunc = CStr(dr("Nome"))
                End If
                If dr("Docente") IsNot DBNull.Value Then
                    If Trim(CStr(dr("Docente"))) = "S" Then
                        Docente = True
                    End If
                End If
                ' Example: a record with TotalAbonos 800 and lines of 500 and 250 gives Abonos 800
                ' and TotalAbonos 750, so it is reported; lines of 500 and 300 would match and be
                ' skipped.
                If Abono <> TotalAbono Then
                    ' The funding source number is passed as text in the DTO's last field so the
                    ' report can tell which source of the record disagrees.
                    result.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, NomeFunc, Docente, 0, 0, 0, CStr(FonteFin)))
                End If

            Next

            Return result
        End Function

        ''' <summary>
        ''' Verifica se existem diferenças entre a coluna dos deconatos de vencimento com a coluna Total de Descontos e a soma dos valores de descontos na tabela VencimentosDesconto
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="Mes"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Check_DiferencasDescontos_TotalDescontos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
            ' For each salary record with desconto lines, compares the descontos total stored on
            ' the record with the sum of its VencimentosDesconto lines and returns the records
            ' where they differ, tagged with the funding source.
            Dim result As New List(Of DTOValidadorDadosFunc)

            Dim UtilService As New GLOBAL_.UtilService

            ' This has the same shape as the abono check. MAX takes the header total because the
            ' join to VencimentosDesconto repeats it once per line, SUM adds the line values, and
            ' there is one group per Vencimento record, person and FonteFinanciamento.
            Dim SQLstring As String = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & _
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & _
                                      "MAX(" & DALPESSOAL.Vencimento.Columns.TotalDescontos & ") AS Descontos , " & _
                                      "SUM(" & DALPESSOAL.VencimentosDesconto.Columns.Valor & ") AS TotalDescontos, " & _
                                       DALPESSOAL.Vencimento.Columns.FonteFinanciamento & "  "
            SQLstring += "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
            SQLstring += DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            ' As with abonos, the inner join leaves out records with no desconto lines, so a
            ' record with a stored total but no lines never appears in this check.
            SQLstring += "INNER JOIN " & DALPESSOAL.Tables.VencimentosDesconto & " ON " & DALPESSOAL.VencimentosDesconto.Columns.Fk_Vencimento & " = " & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " "
            SQLstring += "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes)  "
            SQLstring += "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " "

            Dim dt As DataTable = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLstring, Core.SQL.Parameter("IDEscola", IDEscola),
                                        Core.SQL.Parameter("Ano", Ano), Core.SQL.Parameter("Mes", Mes))

            For Each dr As DataRow In dt.Rows
                Dim Docente As Boolean = False
                ' The stored total and the line sum both pass through Arredonda(…, 2) before the
                ' comparison; Core.Extensions.Data.DataRows.Try supplies the default given as its
                ' third argument where needed.
                Dim Descontos As Double = UtilService.Arredonda(Core.Extensions.Data.DataRows.Try(dr, "Descontos", 0.0), 2)
                Dim TotalDescontos As Double = UtilService.Arredonda(Core.Extensions.Data.DataRows.Try(dr, "TotalDescontos", 0.0), 2)
                Dim FonteFin As Integer = Core.Extensions.Data.DataRows.Try(dr, "FonteFinanciamento", 0)
                Dim PK_Vencimento As Integer = Core.Extensions.Data.DataRows.Try(dr, "Pk_Vencimento", 0)
                Dim PK_Pessoal As Integer = Core.Extensions.Data.DataRows.Try(dr, "Pk_Pessoal", 0)
                Dim Numproc As Integer = Core.Extensions.Data.DataRows.Try(dr, "Numproc", 0)
                Dim NomeFunc As String = Core.Extensions.Data.DataRows.Try(dr, "Nome", "")
                If dr("Docente") IsNot DBNull.Value Then
                    If Trim(CStr(dr("Docente"))) = "S" Then
                        Docente = True
                    End If
                End If
                ' Example: a record with TotalDescontos 120 and lines of 100 and 20 gives equal
                ' values and is skipped; lines of 100 and 15 give 115 against 120 and the record
                ' is reported.
                If Descontos <> TotalDescontos Then
                    result.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, NomeFunc, Docente, 0, 0, 0, CStr(FonteFin)))
                End If

            Next

            Return result
        End Function

        ''' <summary>
        ''' Verifica a existencia de abonos negativos
        ''' </summary>
        ''' <param name="IDEscola"></param>
        ''' <param name="Ano"></param>
        ''' <param name="Mes"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Check_AbonosNegativos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
            ' Finds employees who have at least one negative abono line in the month and returns
            ' one entry per employee and funding source.
            Dim result As New List(Of DTOValidadorDadosFunc)

            Dim UtilService As New GLOBAL_.UtilService

            Dim SQLstring As String = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " &
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                                      DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " &
                                      DALPESSOAL.Vencimento.Columns.FonteFinanciamento & "  "

            SQLstring += "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
            SQLstring += DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            SQLstring += "INNER JOIN " & DALPESSOAL.Tables.VencimentosAbono & " ON " & DALPESSOAL.VencimentosAbono.Columns.Fk_Vencimento & " = " & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " "
            ' The Valor < 0 condition filters the individual abono lines before grouping, so only
            ' records with a negative line take part and the sign of the other lines does not
            ' matter.
            SQLstring += "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & " < 0) "
            ' Grouping is by person and funding source, not by record, so several negative lines,
            ' even on different records, give one row; MIN picks the lowest record key, e.g. keys
            ' 101 and 105 for the same person and source give 101.
            SQLstring += "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " "

            Dim dt As DataTable = Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLstring, Core.SQL.Parameter("IDEscola", IDEscola),
                                        Core.SQL.Parameter("Ano", Ano), Core.SQL.Parameter("Mes", Mes))

            For Each dr As DataRow In dt.Rows
                Dim PK_Vencimento As Integer = 0
                Dim PK_Pessoal As Integer = 0
                Dim Numproc As Integer = 0
                Dim NomeFunc As String = ""
                Dim Docente As Boolean = False
                Dim FonteFin As Integer = 0

                If dr("FonteFinanciamento") IsNot DBNull.Value Then
                    FonteFin = CInt(dr("FonteFinanciamento"))
                End If
                If dr("Pk_Vencimento") IsNot DBNull.Value Then
                    PK_Vencimento = CInt(dr("Pk_Vencimento"))
                End If
                If dr("Pk_Pessoal") IsNot DBNull.Value Then
                    PK_Pessoal = CInt(dr("Pk_Pessoal"))
                End If
                If dr("Numproc") IsNot DBNull.Value Then
                    Numproc = CInt(dr("Numproc"))
                End If
                If dr("Nome") IsNot DBNull.Value Then
                    NomeFunc = CStr(dr("Nome"))
                End If
                If dr("Docente") IsNot DBNull.Value Then
                    If Trim(CStr(dr("Docente"))) = "S" Then
                        Docente = True
                    End If
                End If
                ' Every returned row is added as it is, because the query already kept only the
                ' groups with a negative line.
                result.Add(New DALDTOsPESSOAL.DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, NomeFunc, Docente, 0, 0, 0, CStr(FonteFin)))
            Next

            Return result
        End Function
    End Class

End Namespace
