' Runs a set of consistency checks on personnel records, each returning the employees that break
' one rule as a list of DTOValidadorPessoalDadosFunc. Every check builds one SQL string from the
' InovarDal table and column constants and runs it through MilaLia.Core.SQL.Q on the Pessoal
' connection with the empty parameter set. It then maps each returned row to a DTO with the same
' null-to-default conversion. Each query keeps only rows with Deleted = 0 and Activo <> 0, groups
' by the selected columns so that an employee matched by several joined rows is listed once, and
' orders by Nome. The checks share no state, so they can run in any order; only the
' beneficiary-number check also filters in code and fills the DTO's last argument with a value.
Imports System.Collections.Generic
Namespace Pessoal
Partial Public Class ValidadorPessoalService

    ''' <summary>
    ''' Returns active, not deleted employees who have no row at all in PessoalHabilitaco; the query
    ''' takes no school argument and filters only on the flags and the join.
    ''' </summary>
    Private Function Check_PessoalSemHabilitacoes() As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        ' Rows are appended in the order the query returns them, so the list stays sorted by Nome.
        Dim resultado As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim utilDAL As New TalroZo.GLOBAL_.UtilService()


        Dim sqlCommand As String = ""

        'FUNCIONÁRIOS SEM HABILITAÇÕES
        sqlCommand = "SELECT " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                     InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        ' With Pessoal on the right of the RIGHT OUTER JOIN, every employee survives the join, and
        ' one with no qualification row gets NULLs in all PessoalHabilitaco columns, which the
        ' WHERE clause then tests.
        sqlCommand &= "FROM  " & _
                                     InovarDal.DALPESSOAL.Tables.PessoalHabilitaco & " RIGHT OUTER JOIN " & _
                                     InovarDal.DALPESSOAL.Tables.Pessoal & "  ON  " & InovarDal.DALPESSOAL.Tables.PessoalHabilitaco & "." & InovarDal.DALPESSOAL.PessoalHabilitaco.Columns.Fk_Pessoal & " = " & InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "

        ' Requiring the qualification key to be NULL turns the outer join into an anti-join. An
        ' employee with two qualification rows gives two joined rows with non-null keys, and both
        ' are dropped; only the single NULL-padded row of an employee with none is kept.
        sqlCommand &= "WHERE (" & InovarDal.DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & InovarDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND (" & InovarDal.DALPESSOAL.PessoalHabilitaco.Columns.Pk_PessoalHabilitacoes & " IS NULL)  "

        ' The GROUP BY list has to match the SELECT list column for column; a column added to
        ' SELECT without being added here makes the database reject the query.
        sqlCommand &= "GROUP BY " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                     InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        sqlCommand &= "ORDER BY " & _
                                       InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " "


        Dim dataTable As DataTable
        ' The whole query is inline text with no parameters, so every filter value is fixed in the
        ' string built above.
        dataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlCommand, MilaLia.Core.SQL.EmptyParam)


        ' The lookups below use literal column names, which must equal the names the column
        ' constants put into the SELECT; a mismatch throws when Item is read.
        For Each dataRow As DataRow In dataTable.Rows

            ' Each field starts at a default, so a NULL column leaves 0, an empty string or False
            ' instead of failing the conversion; CInt still throws on a non-null value it cannot
            ' convert.
            Dim idPessoal As Integer = 0
            Dim numProcessoDocente As Integer = 0
            Dim nomeFuncionario As String = ""
            Dim isDocente As Boolean = False
            If Not dataRow.Item("Pk_Pessoal") Is DBNull.Value Then idPessoal = CInt(dataRow.Item("Pk_Pessoal"))
            If Not dataRow.Item("Numproc") Is DBNull.Value Then numProcessoDocente = CInt(dataRow.Item("Numproc"))
            If Not dataRow.Item("Nome") Is DBNull.Value Then nomeFuncionario = CStr(dataRow.Item("Nome"))
            If Not dataRow.Item("Docente") Is DBNull.Value Then
                ' Trim runs before the comparison, so "S " counts as a teacher, while "N" or a
                ' blank value leaves isDocente False.
                If Trim(CStr(dataRow.Item("Docente"))) = "S" Then
                    isDocente = True
                End If
            End If


            ' The fifth argument is an empty string here; only Check_NumSSInvalido passes the
            ' checked value in that position.
            resultado.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(
                idPessoal,
                numProcessoDocente,
                nomeFuncionario,
                isDocente,
                ""))

        Next


        ' An empty list means no employee matched the rule; the method never returns Nothing.
        Return resultado

    End Function



    ''' <summary>
    ''' Lists active, not deleted employees who hold discount code 21 while their EntidadePatronalSS
    ''' column is 0.
    ''' </summary>
    Private Function Check_DescontoSS_SemEntidadePatronal(ByVal IDEscola As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim resultado As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim utilDAL As New TalroZo.GLOBAL_.UtilService()


        Dim sqlCommand As String = ""

        'TEM DESCONTO PARA A SS E NÃO TEM ENTIDADE PATRONAL A 1,25%
        sqlCommand = "SELECT " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        ' The INNER JOIN means an employee without any PessoalDesconto row can never appear in
        ' this list.
        sqlCommand &= "FROM " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & _
                    " INNER JOIN " & InovarDal.DALPESSOAL.Tables.Pessoal & _
                    " ON " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & "." & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Pessoal & " = " & InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "

        ' Both tests must hold on the same joined row: an employee with code 21 whose
        ' EntidadePatronalSS is any non-zero value is not reported.
        sqlCommand &= "WHERE (" & InovarDal.DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND " & _
                                               "(" & InovarDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND " & _
                                               "(" & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Desconto & " = 21) AND " & _
                                               "(" & InovarDal.DALPESSOAL.Pessoal.Columns.EntidadePatronalSS & " = 0) "

        ' An employee with two code-21 rows yields two joined rows; grouping collapses them into
        ' one entry.
        sqlCommand &= "GROUP BY " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        sqlCommand &= "ORDER BY " & _
                             InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " "


        Dim dataTable As DataTable
        dataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlCommand, MilaLia.Core.SQL.EmptyParam)


        ' Row mapping follows the same NULL defaults and "S" rule as in
        ' Check_PessoalSemHabilitacoes.
        For Each dataRow As DataRow In dataTable.Rows

            Dim idPessoal As Integer = 0
            Dim numProcessoDocente As Integer = 0
            Dim nomeFuncionario As String = ""
            Dim isDocente As Boolean = False
            If Not dataRow.Item("Pk_Pessoal") Is DBNull.Value Then idPessoal = CInt(dataRow.Item("Pk_Pessoal"))
            If Not dataRow.Item("Numproc") Is DBNull.Value Then numProcessoDocente = CInt(dataRow.Item("Numproc"))
            If Not dataRow.Item("Nome") Is DBNull.Value Then nomeFuncionario = CStr(dataRow.Item("Nome"))
            If Not dataRow.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(dataRow.Item("Docente"))) = "S" Then
                    isDocente = True
                End If
            End If


            resultado.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(
                idPessoal,
                numProcessoDocente,
                nomeFuncionario,
                isDocente,
                ""))

        Next

        Return resultado

    End Function

    ''' <summary>
    ''' Same query shape as Check_DescontoSS_SemEntidadePatronal, with discount code 2 and the
    ''' EntidadePatronalCGA column in place of code 21 and EntidadePatronalSS.
    ''' </summary>
    Private Function Check_DescontoCGA_SemEntidadePatronal(ByVal IDEscola As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim resultado As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim utilDAL As New TalroZo.GLOBAL_.UtilService()


        Dim sqlCommand As String = ""

        'TEM DESCONTO PARA A CGA E NÃO TEM ENTIDADE PATRONAL A 2%
        sqlCommand = "SELECT " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        sqlCommand &= "FROM " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & _
                    " INNER JOIN " & InovarDal.DALPESSOAL.Tables.Pessoal & _
                    " ON " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & "." & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Pessoal & " = " & InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "

        ' An employee holding both code 2 and code 21 is tested by both checks, each against its
        ' own column, so they can appear in both lists.
        sqlCommand &= "WHERE (" & InovarDal.DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND " & _
                                                "(" & InovarDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND " & _
                                                "(" & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Desconto & " = 2) AND " & _
                                                "(" & InovarDal.DALPESSOAL.Pessoal.Columns.EntidadePatronalCGA & " = 0) "

        ' Grouping keeps an employee with repeated code-2 rows to a single entry.
        sqlCommand &= "GROUP BY " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        sqlCommand &= "ORDER BY " & _
                             InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " "


        Dim dataTable As DataTable
        dataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlCommand, MilaLia.Core.SQL.EmptyParam)


        ' Mapping is the same as in the other checks; the fifth DTO argument stays empty.
        For Each dataRow As DataRow In dataTable.Rows

            Dim idPessoal As Integer = 0
            Dim numProcessoDocente As Integer = 0
            Dim nomeFuncionario As String = ""
            Dim isDocente As Boolean = False
            If Not dataRow.Item("Pk_Pessoal") Is DBNull.Value Then idPessoal = CInt(dataRow.Item("Pk_Pessoal"))
            If Not dataRow.Item("Numproc") Is DBNull.Value Then numProcessoDocente = CInt(dataRow.Item("Numproc"))
            If Not dataRow.Item("Nome") Is DBNull.Value Then nomeFuncionario = CStr(dataRow.Item("Nome"))
            If Not dataRow.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(dataRow.Item("Docente"))) = "S" Then
                    isDocente = True
                End If
            End If


            resultado.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(
                idPessoal,
                numProcessoDocente,
                nomeFuncionario,
                isDocente,
                ""))

        Next

        Return resultado

    End Function

    ''' <summary>
    ''' Lists active, not deleted employees with discount code 2 whose NumeroSSDescontaCGA value is
    ''' missing.
    ''' </summary>
    Private Function Check_DescontoCGA_SemNumeroSS(ByVal IDEscola As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim resultado As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim utilDAL As New TalroZo.GLOBAL_.UtilService()


        Dim sqlCommand As String = ""


        'TEM DESCONTO PARA A CGA E NÃO TEM NÚMERO DE S.S. PARA CONTRIBUINTE DA C.G.A., S.S. OU ADSE
        sqlCommand = "SELECT " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        sqlCommand &= "FROM " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & _
                    " INNER JOIN " & InovarDal.DALPESSOAL.Tables.Pessoal & _
                    " ON " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & "." & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Pessoal & " = " & InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "

        ' ISNULL maps NULL to '', so a NULL and an empty string both match. Under SQL Server's
        ' padded string comparison, a value made only of spaces also equals '' and is reported.
        sqlCommand &= "WHERE (" & InovarDal.DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND " & _
                                                "(" & InovarDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND " & _
                                                "(" & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Desconto & " = 2) AND " & _
                                                "(ISNULL(" & InovarDal.DALPESSOAL.Pessoal.Columns.NumeroSSDescontaCGA & ", '') = '') "

        ' Several code-2 rows for one employee collapse into one entry here.
        sqlCommand &= "GROUP BY " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        sqlCommand &= "ORDER BY " & _
                             InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " "


        Dim dataTable As DataTable
        dataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlCommand, MilaLia.Core.SQL.EmptyParam)


        ' Mapping matches the other checks; a reported employee carries no value in the fifth
        ' argument.
        For Each dataRow As DataRow In dataTable.Rows

            Dim idPessoal As Integer = 0
            Dim numProcessoDocente As Integer = 0
            Dim nomeFuncionario As String = ""
            Dim isDocente As Boolean = False
            If Not dataRow.Item("Pk_Pessoal") Is DBNull.Value Then idPessoal = CInt(dataRow.Item("Pk_Pessoal"))
            If Not dataRow.Item("Numproc") Is DBNull.Value Then numProcessoDocente = CInt(dataRow.Item("Numproc"))
            If Not dataRow.Item("Nome") Is DBNull.Value Then nomeFuncionario = CStr(dataRow.Item("Nome"))
            If Not dataRow.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(dataRow.Item("Docente"))) = "S" Then
                    isDocente = True
                End If
            End If


            resultado.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(
                idPessoal,
                numProcessoDocente,
                nomeFuncionario,
                isDocente,
                ""))

        Next

        Return resultado

    End Function

    ''' <summary>
    ''' Lists active, not deleted employees whose Vinculo is neither 7 nor 12 and who hold neither
    ''' discount code 2 nor 21; it takes no school argument.
    ''' </summary>
    Private Function Check_SemDescontoSSouCGA() As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim resultado As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim utilDAL As New TalroZo.GLOBAL_.UtilService()


        Dim sqlCommand As String = ""

        'FUNCIONÁRIOS NÃO DOCENTES (EXCETO DP VÍNCULO COM A MUTUALISTA) SEM DESCONTOS PARA A S.S. OU C.G.A.
        sqlCommand = "SELECT " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        ' The outer query right-outer-joins PessoalDesconto, so an employee with no discount rows
        ' at all still reaches this list. Employees who hold neither code 2 nor 21 are reported,
        ' whether or not they hold other discounts.
        sqlCommand &= "FROM " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & _
                    " RIGHT OUTER JOIN " & InovarDal.DALPESSOAL.Tables.Pessoal & _
                    " ON " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & "." & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Pessoal & " = " & InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "

        ' The subquery collects every active, not deleted employee with a code 2 or 21 row, and
        ' NOT IN removes them. An employee with codes 2 and 5 is excluded, while one with only
        ' code 5 is kept. Because Vinculo NOT IN (7, 12) is unknown for a NULL Vinculo, employees
        ' with NULL there are not reported.
        sqlCommand &= "WHERE (" & InovarDal.DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & InovarDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND " & _
                                                        "(" & InovarDal.DALPESSOAL.Pessoal.Columns.Vinculo & " NOT IN (7, 12)) AND " & _
                                                        "(" & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " NOT IN " & _
                                                          "(SELECT " & InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " " & _
                                                          "FROM " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & _
                                                                    " INNER JOIN " & InovarDal.DALPESSOAL.Tables.Pessoal & _
                                                                    " ON " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & "." & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Pessoal & " = " & InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " " & _
                                                          "WHERE (" & InovarDal.DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & InovarDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND " & _
                                                          "((" & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Desconto & " = 2) OR " & _
                                                           "(" & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Desconto & " = 21))) "

        ' This parenthesis closes the one opened before NOT IN; the subquery text closes only its
        ' own brackets, so leaving it out leaves the SQL unbalanced.
        sqlCommand &= ") "

        ' An employee with three unrelated discount rows, or none, can reach this point as several
        ' or one joined rows; grouping lists each of them once.
        sqlCommand &= "GROUP BY " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " "

        sqlCommand &= "ORDER BY " & _
                             InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " "


        Dim dataTable As DataTable
        dataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlCommand, MilaLia.Core.SQL.EmptyParam)


        ' Mapping matches the other checks; the fifth DTO argument is left empty.
        For Each dataRow As DataRow In dataTable.Rows

            Dim idPessoal As Integer = 0
            Dim numProcessoDocente As Integer = 0
            Dim nomeFuncionario As String = ""
            Dim isDocente As Boolean = False
            If Not dataRow.Item("Pk_Pessoal") Is DBNull.Value Then idPessoal = CInt(dataRow.Item("Pk_Pessoal"))
            If Not dataRow.Item("Numproc") Is DBNull.Value Then numProcessoDocente = CInt(dataRow.Item("Numproc"))
            If Not dataRow.Item("Nome") Is DBNull.Value Then nomeFuncionario = CStr(dataRow.Item("Nome"))
            If Not dataRow.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(dataRow.Item("Docente"))) = "S" Then
                    isDocente = True
                End If
            End If


            resultado.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(
                idPessoal,
                numProcessoDocente,
                nomeFuncionario,
                isDocente,
                ""))

        Next

        Return resultado

    End Function

    ''' <summary>
    ''' Lists active, not deleted employees with discount code 21 whose beneficiary number is
    ''' not 11 characters long or holds a non-numeric character. The number is checked after
    ''' dots are removed and spaces trimmed.
    ''' </summary>
    Private Function Check_NumSSInvalido(ByVal IDEscola As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim resultado As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim utilDAL As New TalroZo.GLOBAL_.UtilService()


        Dim sqlCommand As String = ""

        'DESCONTO DA ADSE COM NÚMERO DE BENEFICIÁRIO SEM 11 ALGARISMOS OU COM LETRAS

        sqlCommand = "SELECT " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                     InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & ", " & _
                                    InovarDal.DALPESSOAL.Tables.PessoalDesconto & "." & InovarDal.DALPESSOAL.PessoalDesconto.Columns.NumBeneficiario & " "

        ' The INNER JOIN limits the rows to employees that actually have a discount row carrying a
        ' beneficiary number.
        sqlCommand &= "FROM " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & _
                                                       " INNER JOIN " & InovarDal.DALPESSOAL.Tables.Pessoal & _
                                                       " ON " & InovarDal.DALPESSOAL.Tables.PessoalDesconto & "." & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Pessoal & " = " & InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "

        ' Only code-21 rows are fetched; the length and digit rules are applied in the loop, not
        ' in SQL.
        sqlCommand &= "WHERE (" & InovarDal.DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND " & _
                                                    "(" & InovarDal.DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND " & _
                                                    "(" & InovarDal.DALPESSOAL.PessoalDesconto.Columns.Fk_Desconto & " = 21) "


        ' NumBeneficiario is part of the grouping. Two code-21 rows for one employee with
        ' different numbers stay as two rows and can each be reported, while identical numbers
        ' collapse into one row.
        sqlCommand &= "GROUP BY " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                                   InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & _
                                    InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & ", " & _
                                    InovarDal.DALPESSOAL.Tables.PessoalDesconto & "." & InovarDal.DALPESSOAL.PessoalDesconto.Columns.NumBeneficiario & " "

        sqlCommand &= "ORDER BY " & _
                             InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim dataTable As DataTable
        dataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlCommand, MilaLia.Core.SQL.EmptyParam)


        ' Besides the usual fields, each row also carries the beneficiary number to validate.
        For Each dataRow As DataRow In dataTable.Rows

            Dim idPessoal As Integer = 0
            Dim numProcessoDocente As Integer = 0
            Dim nomeFuncionario As String = ""
            Dim isDocente As Boolean = False
            ' numBenef stays "" when the column is NULL; that has length 0, so such a row is
            ' always reported with an empty fifth field.
            Dim numBenef As String = ""
            If Not dataRow.Item("Pk_Pessoal") Is DBNull.Value Then idPessoal = CInt(dataRow.Item("Pk_Pessoal"))
            If Not dataRow.Item("Numproc") Is DBNull.Value Then numProcessoDocente = CInt(dataRow.Item("Numproc"))
            If Not dataRow.Item("Nome") Is DBNull.Value Then nomeFuncionario = CStr(dataRow.Item("Nome"))
            If Not dataRow.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(dataRow.Item("Docente"))) = "S" Then
                    isDocente = True
                End If
            End If
            ' Only dots are removed and only outer spaces trimmed; inner spaces or other
            ' separators stay and count toward the length. "12.3456.78901" becomes "12345678901",
            ' 11 characters, and moves on to the digit test.
            If Not dataRow.Item("NumBeneficiario") Is DBNull.Value Then numBenef = Trim(Replace(CStr(dataRow.Item("NumBeneficiario")), ".", "")) 'podem vir em formato XX.XXXX.X num. de beneficiário

            ' Any length other than 11 is rejected here. A number of exactly 11 characters goes on
            ' to the per-character check.
            If Len(numBenef) <> 11 Then
                resultado.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(
                    idPessoal,
                    numProcessoDocente,
                    nomeFuncionario,
                    isDocente,
                    numBenef))

            Else
                ' In this branch the length is always 11, so the loop runs over exactly eleven
                ' positions.
                Dim n_numBenef As Integer = Len(numBenef)

                ' Mid is 1-based, so i runs from 1 to 11 over single characters. "1234567890A"
                ' passes the first ten and is caught at i = 11.
                For i As Integer = 1 To n_numBenef
                    If IsNumeric(Mid(numBenef, i, 1)) = False Then

                        resultado.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(
                             idPessoal,
                             numProcessoDocente,
                             nomeFuncionario,
                             isDocente,
                             numBenef))

                        ' Leaving the loop on the first failing character keeps one entry per
                        ' number: "12AB5678901" is added at i = 3 and never again for the B.
                        Exit For
                    End If
                Next
            End If


        Next

        ' The reported numbers are the cleaned values, so a stored "12.3456.7890" comes back as
        ' "123456789012"-style text without dots, not as it was saved.
        Return resultado

    End Function

End Class
End Namespace
