' Checks a school's payroll for one year and month for inconsistent ADSE deduction data, returning
' the affected salary records as DTOValidadorDadosFunc items. Each private check builds its SQL
' text from the DALPESSOAL table and column names, runs it once through SQL.Q on the Pessoal
' connection with the school, year and month as parameters, and maps the result rows to list
' entries. The checks share no state and need no call order. Three of them flag every row their
' query returns. The entity-remuneration check instead recomputes a value per row through the
' salary services and flags only mismatches.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports TalroZo.Pessoal
Imports System.Data.SqlClient

Namespace Pessoal
Partial Public Class ValidadorVencService
    ''' <summary>
    ''' Flags people whose recorded ADSE discount (Desconto TipoDesconto 3 or 33) does not match the
    ''' sum of their ADSE movement lines for the month. Because the discount Valor is part of the
    ''' GROUP BY, each distinct discount value for a person and funding source forms its own group,
    ''' and that group's ADSE total is compared against it. MIN(Pk_Vencimento) collapses several
    ''' salary records of the same group into one row that reports the lowest id.
    ''' </summary>
    Private Function Check_DiferencasADSE(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim lista As New List(Of DTOValidadorDadosFunc)
        Dim UtilSE As New UtilService

        Dim queryVencDeslocado As String

        queryVencDeslocado = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", "
        queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", "
        queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Valor & " AS TotalDesconto, "
        ' Movements of TipoMovimento 9 are subtracted and all others added, then rounded to 2
        ' decimals; for example, lines of 10.00 and 4.00 plus a type 9 line of 3.00 give 10 + 4 -
        ' 3 = 11.00.
        queryVencDeslocado &= "ROUND(SUM(CASE WHEN (" & DALPESSOAL.VencimentosDescontosADSE.TipoMovimentoColumn.QualifiedName & " = 9) THEN - 1 * " & DALPESSOAL.VencimentosDescontosADSE.ValorDescontoColumn.QualifiedName & " ELSE "
        queryVencDeslocado &= DALPESSOAL.VencimentosDescontosADSE.ValorDescontoColumn.QualifiedName & " END), 2) AS TotalADSE "
        queryVencDeslocado &= "FROM " & DALPESSOAL.Tables.VencimentosDesconto & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.Vencimento & " ON " & DALPESSOAL.Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Vencimento & " = " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.VencimentosDescontosADSE & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosADSE & "." & DALPESSOAL.VencimentosDescontosADSE.Columns.Fk_Vencimento & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto & " = " & DALPESSOAL.Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.Pk_Desconto & " "
        queryVencDeslocado &= "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.TipoDesconto & " IN (3, 33)) "
        queryVencDeslocado &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ",  " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " & DALPESSOAL.VencimentosDesconto.ValorColumn.QualifiedName & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente

        ' The school, year and month go in as SQL parameters, so the same query text serves any
        ' period.
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, queryVencDeslocado, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        For Each dr As DataRow In dt.Rows
            Dim pkVencimento As Integer = 0
            Dim valorADSE As Double = 0
            Dim valorDescontos As Double = 0
            Dim pkPessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False

            ' Each column is read only when not DBNull; a null value leaves the default 0, empty
            ' string or False in place.
            If Not dr("TotalDesconto") Is DBNull.Value Then
                valorDescontos = dr("TotalDesconto")
            End If
            ' TotalADSE is rounded again with Arredonda to 2 decimals, but TotalDesconto is used
            ' as stored, so the comparison below depends on the discount value already having two
            ' decimals.
            If Not dr("TotalADSE") Is DBNull.Value Then
                valorADSE = UtilService.Arredonda(dr("TotalADSE"), 2)
            End If
            ' The query aliases this column as PK_Vencimento; DataRow lookup by name ignores case
            ' on a default DataTable, so Pk_Vencimento still finds it.
            If Not dr("Pk_Vencimento") Is DBNull.Value Then
                pkVencimento = dr("Pk_Vencimento")
            End If
            If Not dr("Pk_Pessoal") Is DBNull.Value Then
                pkPessoal = dr("Pk_Pessoal")
            End If
            If Not dr("Numproc") Is DBNull.Value Then
                Numproc = dr("Numproc")
            End If
            If Not dr("Nome") Is DBNull.Value Then
                Nome = dr("Nome")
            End If
            If Not dr("Docente") Is DBNull.Value Then
                ' Docente counts as true only when the trimmed value is exactly "S"; any other
                ' text, including "s" or "N", leaves it False.
                If Trim(dr("Docente")) = "S" Then
                    Docente = True
                End If
            End If

            ' This is an exact Double comparison: 12.50 against 12.5 passes, while 12.50 against
            ' 12.49 adds the person to the list.
            If Not valorDescontos = valorADSE Then
                ' Only the salary id, person id, process number, name and teacher flag are filled;
                ' the remaining constructor arguments are passed as 0, 0, 0 and an empty string.
                lista.Add(New DTOValidadorDadosFunc(pkVencimento, pkPessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
            End If

        Next
        Return lista
    End Function
    ''' <summary>
    ''' Lists every person who has an ADSE line with a negative RemuneracaoEntidade on a salary
    ''' record carrying an ADSE-type discount (TipoDesconto 3 or 33) for the month. The negative
    ''' test is done entirely in the WHERE clause, so each returned row is added without further
    ''' checks. Grouping by person and funding source with MIN(Pk_Vencimento) yields one row per
    ''' person and funding source.
    ''' </summary>
    Private Function Check_EntidadePatronalADSENegativa(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim lista As New List(Of DTOValidadorDadosFunc)
        Dim UtilSE As New UtilService

        Dim queryVencDeslocado As String

        queryVencDeslocado = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", "
        queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", "
        queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        queryVencDeslocado &= "FROM " & DALPESSOAL.Tables.VencimentosDesconto & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.Vencimento & " ON " & DALPESSOAL.Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Vencimento & " = " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.VencimentosDescontosADSE & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosADSE & "." & DALPESSOAL.VencimentosDescontosADSE.Columns.Fk_Vencimento & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.Tables.VencimentosDesconto & "." & DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto & " = " & DALPESSOAL.Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.Pk_Desconto & " "
        queryVencDeslocado &= "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano ) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) "
        ' A RemuneracaoEntidade of exactly 0 is not selected; only strictly negative values are.
        queryVencDeslocado &= "AND (" & DALPESSOAL.VencimentosDescontosADSE.RemuneracaoEntidadeColumn.QualifiedName & " < 0) AND (" & DALPESSOAL.Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.TipoDesconto & " IN (3, 33)) "
        queryVencDeslocado &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ",  " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, queryVencDeslocado, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        For Each dr As DataRow In dt.Rows
            Dim Docente As Boolean = False

            ' The values are read with DataRows.Try, passing 0 or an empty string as the fallback
            ' instead of the explicit DBNull checks used in the other methods.
            Dim pk_Vencimento As Integer = DataRows.Try(dr, "Pk_Vencimento", 0)
            Dim pk_Pessoal As Integer = DataRows.Try(dr, "Pk_Pessoal", 0)
            Dim Numproc As Integer = DataRows.Try(dr, "Numproc", 0)
            Dim Nome As String = DataRows.Try(Of String)(dr, "Nome", "")

            If Not dr("Docente") Is DBNull.Value Then
                If Trim(dr("Docente")) = "S" Then
                    Docente = True
                End If
            End If

            ' Every row is reported, because the query has already applied the negative-value
            ' condition.
            lista.Add(New DTOValidadorDadosFunc(pk_Vencimento, pk_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))

        Next


        Return lista
    End Function
    ''' <summary>
    ''' Recalculates the employer-side remuneration used for ADSE and flags salary records whose
    ''' stored RemuneracaoEntidade differs from the recalculated value. The work is done only for
    ''' years before 2015; for 2015 onward the method returns an empty list without querying. Angola
    ''' and NIFEscola are passed through unchanged to the salary lookup.
    ''' </summary>
    Private Function Check_EntidadePatronalADSEErrada(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal Angola As Boolean, ByVal NIFEscola As String) As List(Of DTOValidadorDadosFunc)
        Dim lista As New List(Of DTOValidadorDadosFunc)
        Dim UtilSE As New UtilService
        Dim VencSE As New VencimentosService
        Dim UtilVencService As New UtilVencimentosService
        ' The multi-currency setting is read once, before the loop, and reused for every salary
        ' record loaded below.
        Dim multiMoeda As Boolean = VencimentoMultiMoedaService.checkEscolaMultiMoeda()

        If (Ano < 2015) Then
            Dim queryVencDeslocado As String

            queryVencDeslocado = "SELECT " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", "
            queryVencDeslocado &= DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", "
            queryVencDeslocado &= DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosADSE.RemuneracaoEntidadeColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.ActividadeColumn.QualifiedName & " "
            queryVencDeslocado &= "FROM " & DALPESSOAL.Tables.VencimentosDesconto & " INNER JOIN "
            queryVencDeslocado &= DALPESSOAL.Tables.Vencimento & " ON " & DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
            queryVencDeslocado &= DALPESSOAL.Tables.VencimentosDescontosADSE & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosDescontosADSE.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
            queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN "
            queryVencDeslocado &= DALPESSOAL.Tables.Desconto & " ON " & DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " = " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & " INNER JOIN "
            ' The joins to VencimentosAbono and TabelaRubrica restrict the rows to salary records
            ' that have a non-retroactive item of TipoAbono 1 with value 0, where the stored
            ' entity remuneration is below the full remuneration. They also require the ADSE line
            ' to belong to the same year and month being processed.
            queryVencDeslocado &= DALPESSOAL.Tables.VencimentosAbono & " ON " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
            queryVencDeslocado &= DALPESSOAL.Tables.TabelaRubrica & " ON " & DALPESSOAL.VencimentosAbono.Fk_AbonoColumn.QualifiedName & " = " & DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " "
            ' Here the salary year and month are written into the SQL text with CStr, while the
            ' ADSE discount year and month further down use the @Ano and @Mes parameters.
            queryVencDeslocado &= "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = " & CStr(Ano) & ") AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = " & CStr(Mes) & ") AND (" & DALPESSOAL.Tables.Desconto & "." & DALPESSOAL.Desconto.Columns.TipoDesconto & " IN (3, 33)) "
            queryVencDeslocado &= "AND (" & DALPESSOAL.TabelaRubrica.RetroactivoColumn.QualifiedName & " = 0) AND (" & DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName & " = 1) AND (" & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & " = 0) AND (" & DALPESSOAL.VencimentosDescontosADSE.RemuneracaoEntidadeColumn.QualifiedName & " < " & DALPESSOAL.VencimentosDescontosADSE.RemuneracaoColumn.QualifiedName & ") "
            queryVencDeslocado &= "AND (" & DALPESSOAL.VencimentosDescontosADSE.AnoDescontoColumn.QualifiedName & " = @Ano ) AND (" & DALPESSOAL.VencimentosDescontosADSE.MesDescontoColumn.QualifiedName & " = @Mes)  "
            ' No aggregate is selected, so the GROUP BY acts as a DISTINCT; it removes duplicate
            ' rows produced by several matching discount or abono lines on the same salary record.
            queryVencDeslocado &= "GROUP BY " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ",  " & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & DALPESSOAL.VencimentosDescontosADSE.RemuneracaoEntidadeColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.ActividadeColumn.QualifiedName & " "

            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, queryVencDeslocado,
                                    SQL.Parameter("IDEscola", IDEscola),
                                    SQL.Parameter("Ano", Ano),
                                    SQL.Parameter("Mes", Mes))
            For Each dr As DataRow In dt.Rows
                Dim Docente As Boolean = False
                ' This is the stored value, rounded only at the comparison below; a null reads as
                ' 0.
                Dim RemuneracaoEntidadeComDados As Double = DataRows.Try(Of Double)(dr, "RemuneracaoEntidade", 0)

                Dim pk_Vencimento As Integer = DataRows.Try(dr, "Pk_Vencimento", 0)
                Dim pk_Pessoal As Integer = DataRows.Try(dr, "Pk_Pessoal", 0)
                Dim Numproc As Integer = DataRows.Try(dr, "Numproc", 0)
                Dim Nome As String = DataRows.Try(Of String)(dr, "Nome", "")
                ' Funding source and activity are needed so that DaVencimentoFuncionario loads the
                ' exact salary record matching this row.
                Dim FonteFinanciamento As Integer = DataRows.Try(dr, "FonteFinanciamento", 0)
                Dim Actividade As Integer = DataRows.Try(dr, "Actividade", 0)

                If Not dr("Docente") Is DBNull.Value Then
                    If Trim(dr("Docente")) = "S" Then
                        Docente = True
                    End If
                End If

                'validar
                Dim VencimentoFuncionario As DTOVencimento = VencSE.DaVencimentoFuncionario(IDEscola, pk_Pessoal, Ano, Mes, FonteFinanciamento, Actividade, 0, True, "", pk_Vencimento, "", multiMoeda, -1, Angola, 0, NIFEscola, False)
                ' The stored value and the loaded salary record are handed to the utility, which
                ' returns the remuneration that should be subject to the employer ADSE
                ' contribution.
                Dim RemuneracaoEntidadeSemDados As Double = UtilVencService.GetRemuneracaoDescontarADSEEntPatronal(IDEscola, Ano, Mes, RemuneracaoEntidadeComDados, VencimentoFuncionario)

                ' Both sides are rounded to 2 decimals before comparing, so 850.004 against 850.00
                ' is not flagged, while 850.00 against 900.00 is.
                If UtilService.Arredonda(RemuneracaoEntidadeComDados, 2) <> UtilService.Arredonda(RemuneracaoEntidadeSemDados, 2) Then
                    lista.Add(New DTOValidadorDadosFunc(pk_Vencimento, pk_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
                End If

            Next
        End If
        Return lista
    End Function
    ''' <summary>
    ''' Flags people with an ADSE line whose Remuneracao is 0 but whose ValorDesconto is not 0,
    ''' meaning a deduction taken on a zero base. Unlike the other checks, the query neither joins
    ''' Desconto nor filters on TipoDesconto, so ADSE lines are found whatever discount type the
    ''' salary carries. Rows are grouped per person only, not per funding source, with
    ''' MIN(Pk_Vencimento) giving one reported salary id per person.
    ''' </summary>
    Private Function Check_DiferencasRemunDescontoADSE(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim lista As New List(Of DTOValidadorDadosFunc)
        Dim UtilSE As New UtilService

        Dim queryVencDeslocado As String

        queryVencDeslocado = "SELECT MIN(" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, "
        queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", "
        queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
        queryVencDeslocado &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.VencimentosDescontosADSE & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = " & DALPESSOAL.Tables.VencimentosDescontosADSE & "." & DALPESSOAL.VencimentosDescontosADSE.Columns.Fk_Vencimento & " INNER JOIN "
        queryVencDeslocado &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        queryVencDeslocado &= "WHERE (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) "
        ' A negative ValorDesconto also passes the <> 0 test, so both positive deductions and
        ' negative corrections on a zero remuneration are reported.
        queryVencDeslocado &= "AND (" & DALPESSOAL.Tables.VencimentosDescontosADSE & "." & DALPESSOAL.VencimentosDescontosADSE.Columns.Remuneracao & " = 0)  AND (" & DALPESSOAL.Tables.VencimentosDescontosADSE & "." & DALPESSOAL.VencimentosDescontosADSE.Columns.ValorDesconto & " <> 0) "
        queryVencDeslocado &= "GROUP BY " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & DALPESSOAL.Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, queryVencDeslocado, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        For Each dr As DataRow In dt.Rows
            Dim pkVencimento As Integer = 0
            Dim pkPessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False

            ' Nulls are skipped field by field so that one missing column still leaves a complete
            ' entry with defaults.
            If Not dr("Pk_Vencimento") Is DBNull.Value Then
                pkVencimento = dr("Pk_Vencimento")
            End If
            If Not dr("Pk_Pessoal") Is DBNull.Value Then
                pkPessoal = dr("Pk_Pessoal")
            End If
            If Not dr("Numproc") Is DBNull.Value Then
                Numproc = dr("Numproc")
            End If
            If Not dr("Nome") Is DBNull.Value Then
                Nome = dr("Nome")
            End If
            If Not dr("Docente") Is DBNull.Value Then
                If Trim(dr("Docente")) = "S" Then
                    Docente = True
                End If
            End If

            ' Every returned row becomes an entry, since the query itself encodes the
            ' inconsistency.
            lista.Add(New DTOValidadorDadosFunc(pkVencimento, pkPessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
        Next
        Return lista
    End Function
End Class
End Namespace
