' Builds lists of staff records, as DTOListaPessoal or DTOProcuraPessoal, for salary processing,
' for a yearly tax listing and for name searches. Each method queries the Pessoal table through
' SubSonic's query builder or through hand-built SQL run by SQL.Q. It skips rows flagged Deleted
' and copies each row into a DTO, using Try defaults where a column may be missing or null. The
' salary list merges up to three queries, with two ID lists that carry state between the steps so
' that a person is not added twice.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports SubSonic
Imports TabelaPessoal = InovarDal.DALPESSOAL.Pessoal

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' Returns the staff to show for a salary run of Ano/Mes. Docente is expected to be 0 (all
        ''' staff), 1 (Docente LIKE 'S') or 2 (Docente LIKE 'N'). The list is made in three steps:
        ''' staff whose Activo matches the flag, then already processed staff not yet listed, then,
        ''' only when Activo is True, staff whose function ends on or after the first day of the
        ''' month.
        ''' </summary>
        Public Function DaListaPessoal_Vencimentos(Activo As Boolean, Docente As Integer, LVencProcessados As List(Of Integer), Ano As Integer, Mes As Integer) As List(Of DALDTOs.DTOListaPessoal)

            Dim lst = New List(Of DALDTOs.DTOListaPessoal)

            Dim LinhasVenc = New DataSet
            Dim T = New DataSet

            Dim LTodosVenc = New DataTable

            Dim us As UtilService

            us = New UtilService()

            ' The caller's list is changed here, so that the IN clause below always gets at least
            ' one value even when nothing has been processed yet.
            If LVencProcessados.Count = 0 Then
                LVencProcessados.Add(-1)
            End If

            ' T holds the non-deleted staff whose key is in LVencProcessados, with the same
            ' Docente filter but no Activo filter.
            Select Case Docente
                Case 0
                    T = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
       Where(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(TabelaPessoal.Columns.Pk_Pessoal).In(LVencProcessados).OrderAsc(TabelaPessoal.Columns.Nome).ExecuteDataSet()
                Case 1
                    T = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
                   Where(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(TabelaPessoal.Columns.Docente).Like("S").And(TabelaPessoal.Columns.Pk_Pessoal).In(LVencProcessados).OrderAsc(TabelaPessoal.Columns.Nome).ExecuteDataSet()
                Case 2
                    T = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
                   Where(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(TabelaPessoal.Columns.Docente).Like("N").And(TabelaPessoal.Columns.Pk_Pessoal).In(LVencProcessados).OrderAsc(TabelaPessoal.Columns.Nome).ExecuteDataSet()
            End Select

            ' IDsListados starts as every processed ID. IDs that the main query also returns are
            ' removed below, so the IDs left over are processed people the main query did not
            ' list.
            Dim IDsListados = DataTables.Distinct(T.Tables(0), "PK_Pessoal").ToList

            ' IDsListadosPesquisa starts as the same processed IDs and gains every ID the main
            ' query returns. The third query uses it to skip anyone already covered.
            Dim IDsListadosPesquisa = DataTables.Distinct(T.Tables(0), "PK_Pessoal").ToList

            ' Main query: staff whose Activo equals the flag (stored as 1 or 0), not deleted, with
            ' AbonadoNestaEscola non-zero, ordered by Nome.
            Select Case Docente
                Case 0
                    LinhasVenc = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
                      Where(TabelaPessoal.Columns.Activo).IsEqualTo(IIf(Activo = True, 1, 0)).And(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(TabelaPessoal.Columns.AbonadoNestaEscola).IsNotEqualTo(0).OrderAsc(TabelaPessoal.Columns.Nome) _
                    .ExecuteDataSet()
                Case 1
                    LinhasVenc = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
                      Where(TabelaPessoal.Columns.Activo).IsEqualTo(IIf(Activo = True, 1, 0)).And(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(TabelaPessoal.Columns.Docente).Like("S").And(TabelaPessoal.Columns.AbonadoNestaEscola).IsNotEqualTo(0).OrderAsc(TabelaPessoal.Columns.Nome) _
                      .ExecuteDataSet()
                Case 2
                    LinhasVenc = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
                      Where(TabelaPessoal.Columns.Activo).IsEqualTo(IIf(Activo = True, 1, 0)).And(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(TabelaPessoal.Columns.Docente).Like("N").And(TabelaPessoal.Columns.AbonadoNestaEscola).IsNotEqualTo(0).OrderAsc(TabelaPessoal.Columns.Nome) _
                      .ExecuteDataSet()
            End Select

            Dim CF As String
            Dim Email As String

            ' Every row of the main query becomes a DTO. Missing numeric fields fall back to 0 and
            ' missing text fields to "".
            For Each LinPes In LinhasVenc.Tables(0).Rows
                CF = CType(LinPes, DataRow).Try("CF", "")
                Email = CType(LinPes, DataRow).Try("Email", "")
                ' A person who appears in both the processed set and the main set is dropped from
                ' IDsListados, so the leftover loop does not add them a second time.
                If IDsListados.Contains(DirectCast(LinPes, DataRow).Item("PK_Pessoal")) Then
                    IDsListados.Remove(DirectCast(LinPes, DataRow).Item("PK_Pessoal"))
                End If
                ' This may add an ID that is already present. The list is only used for Contains
                ' checks, so a duplicate does no harm.
                IDsListadosPesquisa.Add(DirectCast(LinPes, DataRow).Item("PK_Pessoal"))
                lst.Add(New DALDTOs.DTOListaPessoal(CType(LinPes, DataRow).Try("Pk_Pessoal", 0), CType(LinPes, DataRow).Try("NumProc", 0), CType(LinPes, DataRow).Try("Nome", ""), Trim(CType(LinPes, DataRow).Try("Docente", "")), CF, Email, "", CType(LinPes, DataRow).Try("Activo", False), CType(LinPes, DataRow).Try("EmailInstitucional", ""), False))


            Next

            ' Adds processed people whose Activo value or AbonadoNestaEscola kept them out of the
            ' main query, using their rows from T.
            For x = 0 To IDsListados.Count - 1
                Dim Posicao As DataRow() = T.Tables(0).Select("PK_Pessoal = " & IDsListados(x) & "")
                For Each LinPesquisa In Posicao
                    ' When Activo cannot be read, the person is treated as active.
                    Dim ActivoDocente As Boolean = us.TryGetValue(Of Boolean)(LinPesquisa("Activo"), True)
                    ' When an inactive list is asked for, processed people who are still active
                    ' are left out. When Activo is True, every leftover processed person is kept.
                    If ActivoDocente = True And Activo = False Then Continue For

                    Dim CFPesquisa As String
                    Dim EmailPesquisa As String
                    CFPesquisa = CType(LinPesquisa, DataRow).Try("CF", "")
                    EmailPesquisa = CType(LinPesquisa, DataRow).Try("Email", "")
                    lst.Add(New DALDTOs.DTOListaPessoal(CType(LinPesquisa, DataRow).Try("Pk_Pessoal", 0), CType(LinPesquisa, DataRow).Try("NumProc", 0), CType(LinPesquisa, DataRow).Try("Nome", ""), Trim(CType(LinPesquisa, DataRow).Try("Docente", "")), CFPesquisa, EmailPesquisa, "", ActivoDocente, CType(LinPesquisa, DataRow).Try("EmailInstitucional", ""), False))
                Next
            Next

            Dim CFVenc As String
            Dim EmailVenc As String

            ' The third step runs only for the active list. It picks up staff whose function ends
            ' within or after the period, whatever their Activo flag says.
            If Activo = True Then

                Dim uvService = New UtilVencimentosService()

                ' Month numbers above 12 are mapped to a month from 1 to 12 by
                ' GetMesNormalPeloMesAdicional before a date is built from them.
                If Mes > 12 Then
                    Mes = uvService.GetMesNormalPeloMesAdicional(Mes)
                End If

                ' Builds a dd-MM-yyyy string for the first of the month. For example, Mes = 3
                ' gives "01-03-" followed by the year. A month from 10 to 12 gets no leading zero.
                Dim DataVerificacao As String = "01-" & If(Mes < 10, "0", "") & Mes & "-" & Ano

                ' If the string is not a valid date, LTodosVenc stays an empty DataTable and the
                ' loop below adds nothing.
                If IsDate(DataVerificacao) = True Then

                    Select Case Docente
                        Case 0
                            Dim sqlText = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema).BuildSqlStatement()
                            ' CONVERT style 105 in SQL Server reads dd-mm-yyyy, which matches
                            ' DataVerificacao. A null DataCessacaoFuncao fails the >= comparison,
                            ' so people with no end date are not returned by this query.
                            sqlText &= "WHERE (" & TabelaPessoal.Columns.Deleted & " = 0) AND (" & TabelaPessoal.Columns.DataCessacaoFuncao & " >= CONVERT(DATETIME,@Data,105)) " & "AND (" & TabelaPessoal.Columns.AbonadoNestaEscola & " <> 0) "
                            LTodosVenc = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlText, SQL.Parameter("Data", DataVerificacao))
                        Case 1
                            Dim sqlText = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema).BuildSqlStatement()
                            ' Same query as for Docente 0, with Docente compared exactly to 'S'
                            ' instead of with LIKE.
                            sqlText &= "WHERE (" & TabelaPessoal.Columns.Deleted & " = 0) AND (" & TabelaPessoal.Columns.Docente & " = 'S') AND (" & TabelaPessoal.Columns.DataCessacaoFuncao & " >= CONVERT(DATETIME,@Data,105)) " & "AND (" & TabelaPessoal.Columns.AbonadoNestaEscola & " <> 0) "
                            LTodosVenc = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlText, SQL.Parameter("Data", DataVerificacao))
                        Case 2
                            Dim sqlText = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema).BuildSqlStatement()
                            ' Same query again, limited to Docente = 'N'.
                            sqlText &= "WHERE (" & TabelaPessoal.Columns.Deleted & " = 0) AND (" & TabelaPessoal.Columns.Docente & " = 'N') AND (" & TabelaPessoal.Columns.DataCessacaoFuncao & " >= CONVERT(DATETIME,@Data,105)) " & "AND (" & TabelaPessoal.Columns.AbonadoNestaEscola & " <> 0) "
                            LTodosVenc = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlText, SQL.Parameter("Data", DataVerificacao))
                    End Select

                End If

                ' Each row from the end-date query is added unless it has no usable key or is
                ' already covered.
                For Each LinhaPesquisa As DataRow In LTodosVenc.Rows

                    Dim idsPessoal As New Integer

                    idsPessoal = us.TryGetValue(Of Integer)(LinhaPesquisa("PK_Pessoal"), 0)

                    ' A key that is missing or cannot be read becomes 0 and is skipped.
                    If idsPessoal = 0 Then
                        Continue For
                    End If

                    ' Skips people already listed by the main query or found among the processed
                    ' IDs, whether or not they were added in the leftover step.
                    If IDsListadosPesquisa.Contains(idsPessoal) Then
                        Continue For
                    End If

                    CFVenc = LinhaPesquisa.Try("CF", "")
                    EmailVenc = LinhaPesquisa.Try("Email", "")
                    ' The DTO's Activo is set to True, because this query selects no Activo
                    ' column.
                    lst.Add(New DALDTOs.DTOListaPessoal(LinhaPesquisa.Try("Pk_Pessoal", 0), LinhaPesquisa.Try("NumProc", 0), LinhaPesquisa.Try("Nome", ""), Trim(LinhaPesquisa.Try("Docente", "")), CFVenc, EmailVenc, "", True, LinhaPesquisa.Try("EmailInstitucional", ""), False))

                Next
            End If

            ' The result is not sorted as a whole. Each step's rows follow its own query order,
            ' and the end-date query has no ORDER BY.
            Return lst

        End Function

        ''' <summary>
        ''' Lists non-deleted staff who have at least one Vencimento row in Ano. Docente has the
        ''' same 0/1/2 meaning as in DaListaPessoal_Vencimentos.
        ''' </summary>
        Public Function DaListaPessoal_VencimentosIRS(Docente As Integer, Ano As Integer) As List(Of DALDTOs.DTOListaPessoal)

            Dim lst = New List(Of DALDTOs.DTOListaPessoal)

            Dim LinhasVenc = New DataSet

            Dim us = New UtilService()

            Select Case Docente
                Case 0
                    ' The inner join returns one row for each Vencimento row, so DISTINCT is
                    ' needed to reduce each person to a single row. Nome is qualified so the
                    ' column reference stays unambiguous next to the joined table.
                    LinhasVenc = DB.Select("DISTINCT " & TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.NomeColumn.QualifiedName, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
                       InnerJoin(Vencimento.Fk_PessoalColumn, TabelaPessoal.Pk_PessoalColumn). _
                       Where(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(Vencimento.Columns.Ano).IsEqualTo(Ano).OrderAsc(TabelaPessoal.NomeColumn.QualifiedName) _
                    .ExecuteDataSet()
                Case 1
                    LinhasVenc = DB.Select("DISTINCT " & TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.NomeColumn.QualifiedName, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
                         InnerJoin(Vencimento.Fk_PessoalColumn, TabelaPessoal.Pk_PessoalColumn). _
                       Where(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(TabelaPessoal.Columns.Docente).Like("S").And(Vencimento.Columns.Ano).IsEqualTo(Ano).OrderAsc(TabelaPessoal.NomeColumn.QualifiedName) _
                      .ExecuteDataSet()
                Case 2
                    LinhasVenc = DB.Select("DISTINCT " & TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.NomeColumn.QualifiedName, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
                         InnerJoin(Vencimento.Fk_PessoalColumn, TabelaPessoal.Pk_PessoalColumn). _
                       Where(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(TabelaPessoal.Columns.Docente).Like("N").And(Vencimento.Columns.Ano).IsEqualTo(Ano).OrderAsc(TabelaPessoal.NomeColumn.QualifiedName) _
                      .ExecuteDataSet()
            End Select

            Dim CF As String
            Dim Email As String

            ' Pk_Pessoal, NumProc, Nome and Docente are read directly rather than through Try.
            ' Only CF, Email, Activo and EmailInstitucional get fallback values.
            For Each LinPes In LinhasVenc.Tables(0).Rows
                CF = CType(LinPes, DataRow).Try("CF", "")
                Email = CType(LinPes, DataRow).Try("Email", "")
                lst.Add(New DALDTOs.DTOListaPessoal(CType(LinPes, DataRow)("Pk_Pessoal"), CType(LinPes, DataRow)("NumProc"), CType(LinPes, DataRow)("Nome"), Trim(CType(LinPes, DataRow)("Docente")), CF, Email, "", CType(LinPes, DataRow).Try("Activo", False), CType(LinPes, DataRow).Try("EmailInstitucional", ""), False))
            Next

            Return lst

        End Function

        ''' <summary>
        ''' Returns active, non-deleted staff whose name starts with Letra, ordered by name.
        ''' </summary>
        Public Function DaListaPessoalFiltroLetra(Letra As String) As List(Of DALDTOs.DTOListaPessoal)

            Dim lst = New List(Of DALDTOs.DTOListaPessoal)

            ' The filter is Letra followed by "%". For example, "A" becomes LIKE 'A%', and an
            ' empty Letra matches every name.
            Dim T = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente, TabelaPessoal.Columns.Cf, TabelaPessoal.Columns.Email, TabelaPessoal.Columns.Activo, TabelaPessoal.EmailInstitucionalColumn.QualifiedName).From(TabelaPessoal.Schema). _
               Where(TabelaPessoal.Columns.Activo).IsEqualTo(1).And(TabelaPessoal.Columns.Deleted).IsEqualTo(0).And(TabelaPessoal.Columns.Nome).Like(Letra & "%").OrderAsc(TabelaPessoal.Columns.Nome).ExecuteDataSet()
            Dim CF As String
            Dim Email As String

            For Each LinPes In T.Tables(0).Rows
                CF = CType(LinPes, DataRow).Try("CF", "")
                Email = CType(LinPes, DataRow).Try("Email", "")
                lst.Add(New DALDTOs.DTOListaPessoal(CType(LinPes, DataRow).Try("Pk_Pessoal", 0), CType(LinPes, DataRow).Try("NumProc", 0), CType(LinPes, DataRow).Try("Nome", ""), Trim(CType(LinPes, DataRow).Try("Docente", "")), CF, Email, "", CType(LinPes, DataRow).Try("Activo", False), CType(LinPes, DataRow).Try("EmailInstitucional", ""), False))
            Next

            Return lst

        End Function

        ''' <summary>
        ''' Search by part of a name: returns non-deleted staff whose name contains the text,
        ''' optionally only active staff, as DTOProcuraPessoal rows.
        ''' </summary>
        Public Function DaListaPessoalFiltroNome(Nome As String, SoAtivos As Boolean) As List(Of DALDTOs.DTOProcuraPessoal)

            Dim lst = New List(Of DALDTOs.DTOProcuraPessoal)

            Dim uServ = New UtilService()

            Dim sqlText = DB.Select(TabelaPessoal.Columns.Pk_Pessoal, TabelaPessoal.Columns.Numproc, TabelaPessoal.Columns.Nome, TabelaPessoal.Columns.Docente).From(TabelaPessoal.Schema).BuildSqlStatement()
            sqlText &= "Where (" & TabelaPessoal.Columns.Deleted & " = 0) "
            ' upper() on the column, together with the upper-cased parameter, makes the match
            ' ignore letter case. The explicit collation sets how the LIKE comparison is done.
            sqlText &= "AND (upper(" & TabelaPessoal.Columns.Nome & ") collate SQL_Latin1_General_Cp1251_CS_AS LIKE @Nome) "
            ' With SoAtivos, only rows with a non-zero Activo are kept.
            If SoAtivos Then
                sqlText &= "AND (" & TabelaPessoal.Columns.Activo & " <> 0) "
            End If
            sqlText &= "Order BY " & TabelaPessoal.Columns.Nome & " "

            ' The term is passed as a parameter and wrapped in "%" on both sides, after
            ' StripAccents and ToUpper. For example, "ana" becomes "%ANA%", and an empty Nome
            ' gives "%%", which matches every non-null name.
            Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlText, SQL.Parameter("Nome", "%" & Nome.StripAccents().ToUpper() & "%"))

            For Each Lin In T.Rows
                ' The third DTO argument is always "". Docente is trimmed the same way as in the
                ' other lists.
                lst.Add(New DALDTOs.DTOProcuraPessoal(CType(Lin, DataRow).Try("Pk_Pessoal", 0), CType(Lin, DataRow).Try("NumProc", 0), "", CType(Lin, DataRow).Try("Nome", ""), Trim(CType(Lin, DataRow).Try("Docente", ""))))
            Next

            Return lst

        End Function

    End Class
End Namespace
