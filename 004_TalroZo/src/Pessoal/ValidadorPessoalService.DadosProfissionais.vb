' Seven private checks on the partial ValidadorPessoalService each run one SQL query against the
' Pessoal table. Each returns the active, non-deleted staff records that break one data-quality
' rule, sorted by name. Every check builds its SQL by joining table and column names from
' DALPESSOAL, then runs it through MilaLia.Core.SQL.Q on the Pessoal connection with no
' parameters. It maps each row into a DTOValidadorPessoalDadosFunc holding key, process number,
' name and a teacher flag. The checks share no state and can be called in any order. Only the
' IRS-rate check fills the DTO's last string argument; the others pass an empty string.
Option Strict On
Option Explicit On

Imports TalroZo.ACTIVIDADES
Imports TalroZo.DALDTOsPESSOAL

Imports InovarDal.SubSonicHelper

Imports MilaLia.ManuaisEscolares.Services
Imports MilaLia.ManuaisEscolares.DTOs

Imports MilaLia.Utilizadores.Services
Imports MilaLia.Utilizadores.DTOs

Imports MilaLia.Core.Extensions.Data

Imports System.Linq
Imports InovarDal


Namespace Pessoal
Partial Public Class ValidadorPessoalService

#Region "CHECKS"
    ''' <summary>
    ''' Lists staff with a non-zero IRS rate and passes that rate, as text, as the DTO's last
    ''' argument. In SQL, NULL &lt;&gt; 0 is not true, so rows with a NULL rate are left out along
    ''' with rows holding 0. That means the DBNull branch below never leaves the rate at its default
    ''' here.
    ''' </summary>
    Private Function Check_TaxaIRSSolicitada(IDEscola As Int32) As List(Of DTOValidadorPessoalDadosFunc)
        Dim LDados As New List(Of DTOValidadorPessoalDadosFunc)
        Dim Blocal As New TalroZo.GLOBAL_.UtilService

        Dim Sql As String = ""
        ' The GROUP BY repeats exactly these selected columns. SQL requires every non-aggregated
        ' selected column to appear there, so a column added to this SELECT must also be added to
        ' the GROUP BY. The grouping also collapses rows that are identical in all five columns.
        Sql &= "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
        ' Deleted = 0 leaves out rows whose Deleted is NULL, while Activo <> 0 accepts any
        ' non-zero value, not just 1. Every check below opens its WHERE with the same two
        ' conditions.
        Sql &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND (" & DALPESSOAL.Pessoal.Columns.Taxairs & " <> 0)  "
        Sql &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim DT As DataTable
        ' No parameters are bound because nothing in the SQL text comes from input. An empty
        ' result table yields an empty list.
        DT = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, Sql, MilaLia.Core.SQL.EmptyParam)
        For Each DR As DataRow In DT.Rows
            Dim _Pk_Pessoal As Integer = 0
            Dim _Numproc As Integer = 0
            Dim _Nome As String = ""
            Dim _Docente As Boolean = False
            Dim _TaxaIRS As Double = 0

            ' Columns are read by literal names, not the DALPESSOAL constants, so these strings
            ' must match the names the query returns. DataTable name lookup falls back to a
            ' case-insensitive match, so only the spelling has to agree.
            If Not DR.Item("Pk_Pessoal") Is DBNull.Value Then
                ' CInt throws if a non-null value cannot be converted to Integer, which aborts the
                ' whole check rather than skipping the row.
                _Pk_Pessoal = CInt(DR.Item("Pk_Pessoal"))
            End If

            If Not DR.Item("Numproc") Is DBNull.Value Then
                _Numproc = CInt(DR.Item("Numproc"))
            End If

            If Not DR.Item("Nome") Is DBNull.Value Then
                _Nome = CStr(DR.Item("Nome"))
            End If

            If Not DR.Item("Docente") Is DBNull.Value Then
                ' The teacher flag is set only when the value equals "S" after Trim. A padded "S "
                ' from a fixed-width column still matches, while any other value, such as "N",
                ' leaves the flag False.
                If Trim(CStr(DR.Item("Docente"))) = "S" Then
                    _Docente = True
                End If
            End If

            If Not DR.Item("TaxaIRS") Is DBNull.Value Then
                _TaxaIRS = CDbl(DR.Item("TaxaIRS"))
            End If

            ' CStr formats the Double with the current culture. A stored 12.5 is passed as "12,5"
            ' under a Portuguese culture and as "12.5" under an English one, and a whole rate such
            ' as 20 becomes "20" with no decimals.
            LDados.Add(New DTOValidadorPessoalDadosFunc(_Pk_Pessoal, _Numproc, _Nome, _Docente, CStr(_TaxaIRS)))
        Next

        Return LDados
    End Function

    ''' <summary>
    ''' Lists staff whose Vinculo is 0 or NULL. The explicit IS NULL test is needed because Vinculo
    ''' = 0 alone never matches a NULL row.
    ''' </summary>
    Private Function Check_SemVinculo(IDEscola As Int32) As List(Of DTOValidadorPessoalDadosFunc)
        Dim LDados As New List(Of DTOValidadorPessoalDadosFunc)
        Dim Blocal As New TalroZo.GLOBAL_.UtilService

        Dim Sql As String = ""
        Sql &= "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
        Sql &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND ((" & DALPESSOAL.Pessoal.Columns.Vinculo & " = 0) OR (" & DALPESSOAL.Pessoal.Columns.Vinculo & " IS NULL))  "
        Sql &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim DT As DataTable
        DT = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, Sql, MilaLia.Core.SQL.EmptyParam)
        For Each DR As DataRow In DT.Rows
            Dim _Pk_Pessoal As Integer = 0
            Dim _Numproc As Integer = 0
            Dim _Nome As String = ""
            Dim _Docente As Boolean = False
            Dim _TaxaIRS As Double = 0

            If Not DR.Item("Pk_Pessoal") Is DBNull.Value Then
                _Pk_Pessoal = CInt(DR.Item("Pk_Pessoal"))
            End If

            If Not DR.Item("Numproc") Is DBNull.Value Then
                _Numproc = CInt(DR.Item("Numproc"))
            End If

            If Not DR.Item("Nome") Is DBNull.Value Then
                _Nome = CStr(DR.Item("Nome"))
            End If

            If Not DR.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(DR.Item("Docente"))) = "S" Then
                    _Docente = True
                End If
            End If

            ' TaxaIRS is still read and converted here, so Taxairs must stay in this method's
            ' SELECT; otherwise DR.Item would throw for a missing column.
            If Not DR.Item("TaxaIRS") Is DBNull.Value Then
                _TaxaIRS = CDbl(DR.Item("TaxaIRS"))
            End If

            LDados.Add(New DTOValidadorPessoalDadosFunc(_Pk_Pessoal, _Numproc, _Nome, _Docente, ""))
        Next

        ' The order follows ORDER BY Nome. Ties between equal names come back in whatever order
        ' the database chooses.
        Return LDados
    End Function

    ''' <summary>
    ''' Lists staff with Id_Categoria 0 or NULL, except those with Vinculo 12. A NULL Vinculo makes
    ''' NOT IN (12) unknown, so people with no Vinculo at all are not returned by this check.
    ''' Check_SemVinculo is the one that reports them.
    ''' </summary>
    Private Function Check_SemCategoriaProfissional(IDEscola As Int32) As List(Of DTOValidadorPessoalDadosFunc)
        Dim LDados As New List(Of DTOValidadorPessoalDadosFunc)
        Dim Blocal As New TalroZo.GLOBAL_.UtilService

        Dim Sql As String = ""
        Sql &= "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
        ' The category test pairs = 0 with IS NULL, because either value means no category is
        ' recorded and NULL would not match = 0 on its own.
        Sql &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND (" & DALPESSOAL.Pessoal.Columns.Vinculo & " NOT IN (12)) AND ((" & DALPESSOAL.Pessoal.Columns.Id_Categoria & " = 0) OR (" & DALPESSOAL.Pessoal.Columns.Id_Categoria & " IS NULL))  "
        Sql &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim DT As DataTable
        DT = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, Sql, MilaLia.Core.SQL.EmptyParam)
        For Each DR As DataRow In DT.Rows
            Dim _Pk_Pessoal As Integer = 0
            Dim _Numproc As Integer = 0
            Dim _Nome As String = ""
            Dim _Docente As Boolean = False
            Dim _TaxaIRS As Double = 0

            If Not DR.Item("Pk_Pessoal") Is DBNull.Value Then
                _Pk_Pessoal = CInt(DR.Item("Pk_Pessoal"))
            End If

            If Not DR.Item("Numproc") Is DBNull.Value Then
                _Numproc = CInt(DR.Item("Numproc"))
            End If

            If Not DR.Item("Nome") Is DBNull.Value Then
                _Nome = CStr(DR.Item("Nome"))
            End If

            If Not DR.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(DR.Item("Docente"))) = "S" Then
                    _Docente = True
                End If
            End If

            If Not DR.Item("TaxaIRS") Is DBNull.Value Then
                _TaxaIRS = CDbl(DR.Item("TaxaIRS"))
            End If

            LDados.Add(New DTOValidadorPessoalDadosFunc(_Pk_Pessoal, _Numproc, _Nome, _Docente, ""))
        Next

        Return LDados
    End Function

    ''' <summary>
    ''' Lists staff with Vinculo 1 or 2 whose CodProvimentoME is an empty string or NULL. Both tests
    ''' are needed because SQL treats '' and NULL as distinct values. Rows with a NULL Vinculo fail
    ''' the IN test and are excluded.
    ''' </summary>
    Private Function Check_SemProvimento(IDEscola As Int32) As List(Of DTOValidadorPessoalDadosFunc)
        Dim LDados As New List(Of DTOValidadorPessoalDadosFunc)
        Dim Blocal As New TalroZo.GLOBAL_.UtilService

        Dim Sql As String = ""
        ' This SELECT has four columns, with no Taxairs, and the GROUP BY below lists the same
        ' four. They must be changed together, and the row loop must not read TaxaIRS.
        Sql &= "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        Sql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
        Sql &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND (" & DALPESSOAL.Pessoal.Columns.Vinculo & " IN (1, 2)) AND ((" & DALPESSOAL.Pessoal.Columns.CodProvimentoME & " = '') OR (" & DALPESSOAL.Pessoal.Columns.CodProvimentoME & " IS NULL))  "
        Sql &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        Sql &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim DT As DataTable
        DT = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, Sql, MilaLia.Core.SQL.EmptyParam)
        For Each DR As DataRow In DT.Rows
            Dim _Docente As Boolean = False

            ' DR.Try, an extension imported from MilaLia.Core.Extensions.Data, reads these three
            ' columns in place of the explicit DBNull checks used earlier. Docente keeps the
            ' explicit check because it needs the trimmed "S" comparison.
            Dim _Pk_Pessoal As Integer = DR.Try("Pk_Pessoal", 0)
            Dim _Numproc As Integer = DR.Try("Numproc", 0)
            Dim _Nome As String = DR.Try("Nome", "")

            If Not DR.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(DR.Item("Docente"))) = "S" Then
                    _Docente = True
                End If
            End If

            LDados.Add(New DTOValidadorPessoalDadosFunc(_Pk_Pessoal, _Numproc, _Nome, _Docente, ""))
        Next

        Return LDados
    End Function

    ''' <summary>
    ''' Lists staff with Vinculo below 5 and Situacao equal to 3 whose Escola is 0 or NULL. ISNULL,
    ''' a SQL Server function, folds NULL into 0 so that one comparison covers both cases. Rows with
    ''' a NULL Vinculo fail the &lt; 5 test and are excluded.
    ''' </summary>
    Private Function Check_SemEscolaLeciona(IDEscola As Int32) As List(Of DTOValidadorPessoalDadosFunc)
        Dim LDados As New List(Of DTOValidadorPessoalDadosFunc)
        Dim Blocal As New TalroZo.GLOBAL_.UtilService

        Dim Sql As String = ""
        Sql &= "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        Sql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
        ' Situacao is referenced through SituacaoColumn.QualifiedName rather than a bare Columns
        ' constant. With one table in FROM, both forms resolve to columns of Pessoal.
        Sql &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND (" & DALPESSOAL.Pessoal.Columns.Vinculo & " < 5) AND (ISNULL(" & DALPESSOAL.Pessoal.Columns.Escola & ",0) = 0) AND (" & DALPESSOAL.Pessoal.SituacaoColumn.QualifiedName & " = 3)  "
        Sql &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        Sql &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim DT As DataTable
        DT = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, Sql, MilaLia.Core.SQL.EmptyParam)
        For Each DR As DataRow In DT.Rows
            Dim _Docente As Boolean = False

            ' Mapping matches Check_SemProvimento, because this SELECT also has no Taxairs column
            ' to read.
            Dim _Pk_Pessoal As Integer = DR.Try("Pk_Pessoal", 0)
            Dim _Numproc As Integer = DR.Try("Numproc", 0)
            Dim _Nome As String = DR.Try("Nome", "")

            If Not DR.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(DR.Item("Docente"))) = "S" Then
                    _Docente = True
                End If
            End If

            LDados.Add(New DTOValidadorPessoalDadosFunc(_Pk_Pessoal, _Numproc, _Nome, _Docente, ""))
        Next

        Return LDados
    End Function

    ''' <summary>
    ''' Checks only teachers, since the WHERE requires Docente = 'S', and lists those whose Gr is
    ''' empty or NULL. The flag built below repeats that test in VB on the trimmed value.
    ''' </summary>
    Private Function Check_SemGrupo(IDEscola As Int32) As List(Of DTOValidadorPessoalDadosFunc)
        Dim LDados As New List(Of DTOValidadorPessoalDadosFunc)
        Dim Blocal As New TalroZo.GLOBAL_.UtilService

        Dim Sql As String = ""
        Sql &= "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
        ' Gr is compared with both '' and NULL because either means no group is recorded. Without
        ' the IS NULL test, records where Gr was never filled in would not be reported.
        Sql &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND (" & DALPESSOAL.Pessoal.Columns.Docente & " = 'S') AND ((" & DALPESSOAL.Pessoal.Columns.Gr & " = '') OR (" & DALPESSOAL.Pessoal.Columns.Gr & " IS NULL))  "
        Sql &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim DT As DataTable
        DT = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, Sql, MilaLia.Core.SQL.EmptyParam)
        For Each DR As DataRow In DT.Rows
            Dim _Pk_Pessoal As Integer = 0
            Dim _Numproc As Integer = 0
            Dim _Nome As String = ""
            Dim _Docente As Boolean = False
            Dim _TaxaIRS As Double = 0

            If Not DR.Item("Pk_Pessoal") Is DBNull.Value Then
                _Pk_Pessoal = CInt(DR.Item("Pk_Pessoal"))
            End If

            If Not DR.Item("Numproc") Is DBNull.Value Then
                _Numproc = CInt(DR.Item("Numproc"))
            End If

            If Not DR.Item("Nome") Is DBNull.Value Then
                _Nome = CStr(DR.Item("Nome"))
            End If

            If Not DR.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(DR.Item("Docente"))) = "S" Then
                    _Docente = True
                End If
            End If

            ' As in the other five-column checks, this read depends on Taxairs being selected
            ' above.
            If Not DR.Item("TaxaIRS") Is DBNull.Value Then
                _TaxaIRS = CDbl(DR.Item("TaxaIRS"))
            End If

            LDados.Add(New DTOValidadorPessoalDadosFunc(_Pk_Pessoal, _Numproc, _Nome, _Docente, ""))
        Next

        Return LDados
    End Function

    ''' <summary>
    ''' Lists staff with Id_CodPostal 0 or NULL. There is no Vinculo, Situacao or Docente filter, so
    ''' every active, non-deleted person is checked.
    ''' </summary>
    Private Function Check_SemCodigoPostal(IDEscola As Int32) As List(Of DTOValidadorPessoalDadosFunc)
        Dim LDados As New List(Of DTOValidadorPessoalDadosFunc)
        Dim Blocal As New TalroZo.GLOBAL_.UtilService

        Dim Sql As String = ""
        Sql &= "SELECT " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "FROM " & DALPESSOAL.Tables.Pessoal & " "
        ' The OR pair treats 0 and NULL alike, with the same effect as ISNULL(Id_CodPostal, 0) = 0
        ' in Check_SemEscolaLeciona.
        Sql &= "WHERE (" & DALPESSOAL.Pessoal.Columns.Deleted & " = 0) AND (" & DALPESSOAL.Pessoal.Columns.Activo & " <> 0) AND ((" & DALPESSOAL.Pessoal.Columns.Id_CodPostal & " = 0) OR (" & DALPESSOAL.Pessoal.Columns.Id_CodPostal & " IS NULL))  "
        Sql &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Taxairs & " "
        Sql &= "ORDER BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & " "

        Dim DT As DataTable
        DT = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, Sql, MilaLia.Core.SQL.EmptyParam)
        For Each DR As DataRow In DT.Rows
            Dim _Pk_Pessoal As Integer = 0
            Dim _Numproc As Integer = 0
            Dim _Nome As String = ""
            Dim _Docente As Boolean = False
            Dim _TaxaIRS As Double = 0

            If Not DR.Item("Pk_Pessoal") Is DBNull.Value Then
                _Pk_Pessoal = CInt(DR.Item("Pk_Pessoal"))
            End If

            If Not DR.Item("Numproc") Is DBNull.Value Then
                _Numproc = CInt(DR.Item("Numproc"))
            End If

            If Not DR.Item("Nome") Is DBNull.Value Then
                _Nome = CStr(DR.Item("Nome"))
            End If

            If Not DR.Item("Docente") Is DBNull.Value Then
                If Trim(CStr(DR.Item("Docente"))) = "S" Then
                    _Docente = True
                End If
            End If

            If Not DR.Item("TaxaIRS") Is DBNull.Value Then
                _TaxaIRS = CDbl(DR.Item("TaxaIRS"))
            End If

            LDados.Add(New DTOValidadorPessoalDadosFunc(_Pk_Pessoal, _Numproc, _Nome, _Docente, ""))
        Next

        ' Rows are appended in the sequence the query returns them, so the list keeps the ORDER BY
        ' Nome order.
        Return LDados
    End Function

#End Region

End Class
End Namespace
