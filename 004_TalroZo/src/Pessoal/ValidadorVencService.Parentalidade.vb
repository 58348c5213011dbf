' Runs four validation checks on salary records (Vencimento rows) for one school, year and month,
' and returns each problem found as a list of DTOValidadorDadosFunc entries. Each check builds a
' SQL query from the DAL's table and column metadata, runs it on the Pessoal connection with
' @IDEscola, @Ano and @Mes bound as parameters, and maps every result row the same way. Null
' columns keep their defaults (0, empty name, not a teacher), and the last four DTO arguments are
' always 0, 0, 0 and an empty string. The methods share no state and can be called in any order;
' only Check_VencimentosDuplicados is public.
Imports System.Data.SqlClient
Imports InovarDal.BaseDal
Imports InovarDal.DbEnums
Imports InovarDal.OperadorApoio
Imports InovarDal.DALPESSOAL
Imports BO = InovarDal.DALPESSOAL
Imports ITables = InovarDal.DALPESSOAL.Tables
Imports InovarDal.SubSonicHelper.ConnString
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports TalroZo.Pessoal

Namespace Pessoal
Partial Public Class ValidadorVencService



#Region "Vencimentos sem atividade marcada"
    ''' <summary>
    ''' Efetua o Check de Validação de Vencimentos
    ''' procurando vencimentos tidos como não lançados
    ''' </summary>
    Private Function Check_VencimentosSemAtividade(IDEscola As Int32, Ano As Int32, Mes As Int32) As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim Lista As New List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim utilsvc As New UtilService
        Dim vencsvc As New VencimentosService

        Dim SQL As String

        ' Selects the school's Vencimento rows for the month whose Actividade column is 0, with
        ' the employee's identifying columns. Because Pessoal is joined with INNER JOIN, a
        ' Vencimento whose Fk_Pessoal has no matching Pessoal row is left out of the check.
        SQL = "SELECT " & ITables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ", " & ITables.Vencimento & "." & Vencimento.Columns.FonteFinanciamento & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Numproc & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Docente & "  "
        SQL &= "FROM " & ITables.Vencimento & " INNER JOIN "
        SQL &= ITables.Pessoal & " ON " & ITables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & " "
        SQL &= "WHERE (" & ITables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & ITables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & ITables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & ITables.Vencimento & "." & Vencimento.Columns.Actividade & " = 0)  "
        ' Most recently modified Vencimento rows come first, so the list follows the last edits
        ' rather than employee name, unlike the other checks.
        SQL &= "ORDER BY " & ITables.Vencimento & "." & Vencimento.Columns.ModifiedOn & " DESC "

        ' The first parameter is passed on its own and the other two in an array; each name must
        ' match a placeholder in the SQL text (@IDEscola, @Ano, @Mes), or the query fails at run
        ' time.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), New SqlParameter() _
                                          {MilaLia.Core.SQL.Parameter("Ano", Ano) _
                                          , MilaLia.Core.SQL.Parameter("Mes", Mes)})

        ' Each result row gives exactly one entry, so an empty result returns an empty list, never
        ' Nothing.
        For Each dr As DataRow In dt.Rows

            'ID da Fonte
            Dim Fonte As Int32 = 0

            'Chave Primaria Vencimento
            Dim PkVenc As Int32 = 0
            'Chave Primaria Funcionario
            Dim PkFunc As Int32 = 0
            'Número Mecanográfico
            Dim Numproc As Int32 = 0
            'Nome do Funcionario
            Dim Nome As String = ""

            'Funcionario Docente
            Dim Docente As Boolean = False

            ' The DBNull test leaves the default 0 in place for a null column; a non-null value
            ' that cannot convert to Integer would still throw at CType.
            If dr.Item("Pk_Vencimento") IsNot DBNull.Value Then
                PkVenc = (CType(dr.Item("Pk_Vencimento"), Integer))
            End If
            If dr.Item("Pk_Pessoal") IsNot DBNull.Value Then
                PkFunc = (CType(dr.Item("Pk_Pessoal"), Integer))
            End If

            If dr.Item("Numproc") IsNot DBNull.Value Then
                Numproc = (CType(dr.Item("Numproc"), Integer))
            End If
            If dr.Item("Nome") IsNot DBNull.Value Then
                Nome = (CType(dr.Item("Nome"), String))
            End If

            'Docente
            If dr.Item("Docente") IsNot DBNull.Value Then
                ' Trim lets a padded value such as "S " count as a teacher; any other value,
                ' including an empty one, leaves Docente False.
                If Trim(CType(dr.Item("Docente"), String)) = "S" Then Docente = True
            End If

            If dr.Item("FonteFinanciamento") IsNot DBNull.Value Then
                Fonte = (CType(dr.Item("FonteFinanciamento"), Integer))
            End If

            ' Only the vencimento key, employee key, Numproc, Nome and Docente come from the row;
            ' the remaining constructor arguments are fixed.
            Lista.Add(New DTOValidadorDadosFunc(PkVenc, PkFunc, Numproc, Nome, Docente, 0, 0, 0, ""))
        Next

        'Devolve Lista
        Return Lista
    End Function
#End Region

#Region "Vencimentos com Justificação Parentalidade sem Abono"
    ''' <summary>
    ''' Efetua o Check de Validação de Vencimentos
    ''' possuidores de justificação de parentalidade
    ''' sem, no entanto, terem abono definido.
    ''' </summary>
    Private Function Check_VencimentosComFaltasParentalidadeSemAbono(IDEscola As Int32, Ano As Int32, Mes As Int32) As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim Lista As New List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim utilsvc As New UtilService
        Dim vencsvc As New VencimentosService

        Dim SQL As String

        SQL = "SELECT " & ITables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ", " & ITables.Vencimento & "." & Vencimento.Columns.FonteFinanciamento & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Numproc & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Docente & "  "
        SQL &= "FROM " & ITables.Vencimento & " INNER JOIN "
        ' Every join in this query is INNER, so a Vencimento appears only if it has at least one
        ' VencimentosAbono row, at least one VencimentosParentalidadeFalta row, and an abono whose
        ' Fk_Abono matches a TabelaRubrica row.
        SQL &= ITables.Pessoal & " ON " & ITables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "

        SQL &= ITables.VencimentosAbono & " ON " & ITables.VencimentosAbono & "." & VencimentosAbono.Columns.Fk_Vencimento & " = " & ITables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        SQL &= ITables.VencimentosParentalidadeFalta & " ON " & ITables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & ITables.VencimentosParentalidadeFalta & "." & VencimentosParentalidadeFalta.Columns.Fk_Vencimento & " INNER JOIN "
        SQL &= ITables.TabelaRubrica & " ON " & ITables.VencimentosAbono & "." & VencimentosAbono.Columns.Fk_Abono & " = " & ITables.TabelaRubrica & "." & TabelaRubrica.Columns.Pk_TabelaRubrica & " "

        ' A Vencimento is flagged when one of its abono rows has Valor 0 and a TabelaRubrica
        ' TipoAbono of 18, and one of its parentalidade rows has a non-zero Fk_FaltaFuncionario.
        ' The two conditions are tested on the joined pair of rows, not on the Vencimento as a
        ' whole.
        SQL &= "WHERE (" & ITables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & ITables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & ITables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & ITables.VencimentosAbono & "." & VencimentosAbono.Columns.Valor & " = 0) AND (" & ITables.VencimentosParentalidadeFalta & "." & VencimentosParentalidadeFalta.Columns.Fk_FaltaFuncionario & " <> 0) AND (" & ITables.TabelaRubrica & "." & TabelaRubrica.Columns.TipoAbono & " = 18)  "
        ' Grouping by every selected column removes duplicates created by the joins. For example,
        ' 2 matching abono rows and 3 matching falta rows for one Vencimento give 6 joined rows,
        ' which collapse to 1 entry.
        SQL &= "GROUP BY " & ITables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ", " & ITables.Vencimento & "." & Vencimento.Columns.FonteFinanciamento & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Numproc & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Docente & " "
        ' Ordered by employee name, as in the remaining two checks.
        SQL &= "ORDER BY " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & " "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), New SqlParameter() _
                                          {MilaLia.Core.SQL.Parameter("Ano", Ano) _
                                          , MilaLia.Core.SQL.Parameter("Mes", Mes)})

        For Each dr As DataRow In dt.Rows

            'ID da Fonte
            Dim Fonte As Int32 = 0

            'Chave Primaria Vencimento
            Dim PkVenc As Int32 = 0
            'Chave Primaria Funcionario
            Dim PkFunc As Int32 = 0
            'Número Mecanográfico
            Dim Numproc As Int32 = 0
            'Nome do Funcionario
            Dim Nome As String = ""

            'Funcionario Docente
            Dim Docente As Boolean = False

            If dr.Item("Pk_Vencimento") IsNot DBNull.Value Then
                PkVenc = (CType(dr.Item("Pk_Vencimento"), Integer))
            End If
            If dr.Item("Pk_Pessoal") IsNot DBNull.Value Then
                PkFunc = (CType(dr.Item("Pk_Pessoal"), Integer))
            End If

            If dr.Item("Numproc") IsNot DBNull.Value Then
                Numproc = (CType(dr.Item("Numproc"), Integer))
            End If
            If dr.Item("Nome") IsNot DBNull.Value Then
                Nome = (CType(dr.Item("Nome"), String))
            End If

            'Docente
            If dr.Item("Docente") IsNot DBNull.Value Then
                If Trim(CType(dr.Item("Docente"), String)) = "S" Then Docente = True
            End If

            If dr.Item("FonteFinanciamento") IsNot DBNull.Value Then
                Fonte = (CType(dr.Item("FonteFinanciamento"), Integer))
            End If

            Lista.Add(New DTOValidadorDadosFunc(PkVenc, PkFunc, Numproc, Nome, Docente, 0, 0, 0, ""))
        Next

        'Devolve Lista
        Return Lista
    End Function
#End Region

#Region "Vencimentos com dias de faltas de parentalidade sem meses definidos"
    ''' <summary>
    ''' Efetua o Check de Validação de Vencimentos para detentores de faltas por parentalidade mas 
    ''' sem, no entanto, haver mês regestado
    ''' </summary>
    Private Function Check_FaltasParentalidadeSemVencimentosMeses(IDEscola As Int32, Ano As Int32, Mes As Int32) As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim Lista As New List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim utilsvc As New UtilService
        Dim vencsvc As New VencimentosService

        Dim SQL As String

        ' MIN picks the lowest matching Vencimento key in each group. For example, matching
        ' Vencimento keys 40 and 55 for the same employee and funding source produce one entry
        ' carrying 40.
        SQL = "SELECT MIN(" & ITables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & ITables.Vencimento & "." & Vencimento.Columns.FonteFinanciamento & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Numproc & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Docente & "  "
        SQL &= "FROM " & ITables.Vencimento & " INNER JOIN "
        SQL &= ITables.Pessoal & " ON " & ITables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        SQL &= ITables.VencimentosParentalidade & " ON "
        ' QualifiedName gives the same table-qualified column reference that the other queries
        ' build by joining table name, dot and column name.
        SQL &= VencimentosParentalidade.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
        SQL &= ITables.VencimentosParentalidadeMese & " ON "
        ' The VencimentosParentalidadeMese and VencimentosParentalidadeDia joins both hang off the
        ' same VencimentosParentalidade row. A parentalidade record needs at least one month row
        ' and one day row to be examined at all.
        SQL &= VencimentosParentalidade.Pk_VencimentoParentalidadeColumn.QualifiedName & " = " & VencimentosParentalidadeMese.Fk_VencimentoParentalidadeColumn.QualifiedName & " INNER JOIN "
        SQL &= ITables.VencimentosParentalidadeDia & " ON " & VencimentosParentalidade.Pk_VencimentoParentalidadeColumn.QualifiedName & " = " & VencimentosParentalidadeDia.Fk_VencimentoParentalidadeColumn.QualifiedName & " "
        ' A record is reported when a day row has a non-zero Dias value while a month row of the
        ' same parentalidade record has Valor 0.
        SQL &= "WHERE (" & ITables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & ITables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & ITables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & VencimentosParentalidadeDia.DiasColumn.QualifiedName & " <> 0) AND (" & VencimentosParentalidadeMese.ValorColumn.QualifiedName & " = 0)  "
        ' Pk_Vencimento is left out of the grouping on purpose, so several Vencimento rows of one
        ' employee under the same funding source yield a single entry.
        SQL &= "GROUP BY " & ITables.Vencimento & "." & Vencimento.Columns.FonteFinanciamento & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Numproc & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Docente & " "
        SQL &= "ORDER BY " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & " "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), New SqlParameter() _
                                          {MilaLia.Core.SQL.Parameter("Ano", Ano) _
                                          , MilaLia.Core.SQL.Parameter("Mes", Mes)})

        For Each dr As DataRow In dt.Rows

            'ID da Fonte
            Dim Fonte As Int32 = 0

            'Chave Primaria Vencimento
            Dim PkVenc As Int32 = 0
            'Chave Primaria Funcionario
            Dim PkFunc As Int32 = 0
            'Número Mecanográfico
            Dim Numproc As Int32 = 0
            'Nome do Funcionario
            Dim Nome As String = ""

            'Funcionario Docente
            Dim Docente As Boolean = False

            ' The query aliases the column as PK_Vencimento; this lookup still resolves because
            ' DataRow column-name lookup falls back to a case-insensitive match.
            If dr.Item("Pk_Vencimento") IsNot DBNull.Value Then
                PkVenc = (CType(dr.Item("Pk_Vencimento"), Integer))
            End If
            If dr.Item("Pk_Pessoal") IsNot DBNull.Value Then
                PkFunc = (CType(dr.Item("Pk_Pessoal"), Integer))
            End If

            If dr.Item("Numproc") IsNot DBNull.Value Then
                Numproc = (CType(dr.Item("Numproc"), Integer))
            End If
            If dr.Item("Nome") IsNot DBNull.Value Then
                Nome = (CType(dr.Item("Nome"), String))
            End If

            'Docente
            If dr.Item("Docente") IsNot DBNull.Value Then
                If Trim(CType(dr.Item("Docente"), String)) = "S" Then Docente = True
            End If

            ' This check reads no funding source from the row; the entry carries the same fixed
            ' trailing values as the others.
            Lista.Add(New DTOValidadorDadosFunc(PkVenc, PkFunc, Numproc, Nome, Docente, 0, 0, 0, ""))
        Next

        'Devolve Lista
        Return Lista
    End Function
#End Region

#Region "Vencimentos Duplicados"
    ''' <summary>
    ''' Efetua o Check de Validação de Vencimentos Duplicados
    ''' </summary>
    Public Function Check_VencimentosDuplicados(IDEscola As Int32, Ano As Int32, Mes As Int32) As List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        ' Unlike the other checks, this one is public, so it can be called on its own outside the
        ' class.
        Dim Lista As New List(Of DALDTOsPESSOAL.DTOValidadorDadosFunc)
        Dim utilsvc As New UtilService
        Dim vencsvc As New VencimentosService

        Dim SQL As String

        ' MAX reports the highest Vencimento key of each duplicated group, which is usually the
        ' most recently inserted row when keys grow with each insert.
        SQL = "SELECT MAX(" & ITables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & ITables.Vencimento & "." & Vencimento.Columns.FonteFinanciamento & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Numproc & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Docente & "  "
        SQL &= "FROM " & ITables.Vencimento & " INNER JOIN "
        SQL &= ITables.Pessoal & " ON " & ITables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & " "
        SQL &= "WHERE (" & ITables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & ITables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & ITables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) "
        ' Rows are grouped per employee and funding source, so two Vencimento rows for one
        ' employee under different funding sources form two groups of one and are not reported.
        SQL &= "GROUP BY " & ITables.Vencimento & "." & Vencimento.Columns.FonteFinanciamento & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Pk_Pessoal & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Numproc & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & ", " & ITables.Pessoal & "." & BO.Pessoal.Columns.Docente & " "
        ' Only groups with more than one row survive. For example, keys 12, 30 and 31 for the same
        ' employee and funding source give a count of 3 and one entry with key 31. COUNT skips
        ' null values, so rows whose Numproc is null do not add to the count.
        SQL &= "HAVING (COUNT(Pessoal.NUMPROC) > 1) "
        SQL &= "ORDER BY " & ITables.Pessoal & "." & BO.Pessoal.Columns.Nome & " "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubsonicProviderHelpers.Pessoal, SQL, MilaLia.Core.SQL.Parameter("IDEscola", IDEscola), New SqlParameter() _
                                          {MilaLia.Core.SQL.Parameter("Ano", Ano) _
                                          , MilaLia.Core.SQL.Parameter("Mes", Mes)})

        ' Rows are mapped the same way as in the other checks, but no funding-source variable is
        ' kept here.
        For Each dr As DataRow In dt.Rows

            'Chave Primaria Vencimento
            Dim PkVenc As Int32 = 0
            'Chave Primaria Funcionario
            Dim PkFunc As Int32 = 0
            'Número Mecanográfico
            Dim Numproc As Int32 = 0
            'Nome do Funcionario
            Dim Nome As String = ""

            'Funcionario Docente
            Dim Docente As Boolean = False

            If dr.Item("Pk_Vencimento") IsNot DBNull.Value Then
                PkVenc = (CType(dr.Item("Pk_Vencimento"), Integer))
            End If
            If dr.Item("Pk_Pessoal") IsNot DBNull.Value Then
                PkFunc = (CType(dr.Item("Pk_Pessoal"), Integer))
            End If

            If dr.Item("Numproc") IsNot DBNull.Value Then
                Numproc = (CType(dr.Item("Numproc"), Integer))
            End If
            If dr.Item("Nome") IsNot DBNull.Value Then
                Nome = (CType(dr.Item("Nome"), String))
            End If

            'Docente
            If dr.Item("Docente") IsNot DBNull.Value Then
                If Trim(CType(dr.Item("Docente"), String)) = "S" Then Docente = True
            End If

            ' Each entry identifies one duplicated group through its highest Vencimento key and
            ' the employee; the other Vencimento rows of the group are not listed.
            Lista.Add(New DTOValidadorDadosFunc(PkVenc, PkFunc, Numproc, Nome, Docente, 0, 0, 0, ""))
        Next

        'Devolve Lista
        Return Lista
    End Function
#End Region

End Class
End Namespace
