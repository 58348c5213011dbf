' Finds staff whose pay records for one school, year and month disagree with a monthly file or
' with their IRS figures, and returns them as DTOValidadorDadosFunc items. The three file checks
' share one pattern: a subquery lists the identifiers present in that month's file; if it returns
' no rows the check stops at once; otherwise a second query finds pay records that carry a
' non-zero discount of the matching type for people whose Cf is not in that subquery. The IRS
' check needs no file and flags pay records where a discount is non-zero while its matching
' taxable amount is zero. Every query takes the same @IDEscola, @Ano and @Mes parameters, so one
' parameter set also serves the subquery embedded in each outer query.
Imports Newtonsoft.Json
Imports System.Data
Imports System.Data.SqlClient
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Web

Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonic
Imports SubSonic

Namespace Pessoal


    Partial Public Class ValidadorVencService

        ''' <summary>
        ''' Returns an empty list when no ADSE file rows exist for the month. A month with no file
        ''' at all is therefore never reported by this check; only people absent from an existing
        ''' file are.
        ''' </summary>
        Private Function Check_FaltaVencimentoFicheiroADSE(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim myList As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim _utilService As New TalroZo.GLOBAL_.UtilService

            ' The file stores the identifier as Nif, cast to FLOAT here. The outer query compares
            ' it with Pessoal.Cf through NOT IN, so both sides must compare equal after that
            ' conversion. The same SQL text is run once on its own and then embedded verbatim as
            ' the NOT IN subquery.
            Dim sSQL As String = "SELECT CAST(" & FicheiroADSEValore.NifColumn.QualifiedName & " AS FLOAT) AS NIF "
            sSQL = sSQL & "FROM " & Tables.FicheiroADSEValore & " INNER JOIN " & Tables.FicheiroADSE & " ON " & FicheiroADSEValore.Fk_FicheiroADSEColumn.QualifiedName & " = " & FicheiroADSE.Pk_FicheiroADSEColumn.QualifiedName & " "
            sSQL = sSQL & "WHERE (" & FicheiroADSE.AnoColumn.QualifiedName & " = @Ano) AND (" & FicheiroADSE.MesColumn.QualifiedName & " = @Mes) AND (" & FicheiroADSE.Fk_EscolaColumn.QualifiedName & " = @IDEscola)"
            Dim ds1 As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, sSQL, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            ' ds1 is only used for this row count. Its contents are not reused, because the
            ' database evaluates the subquery again inside sSql1.
            If ds1.Rows.Count = 0 Then
                Return myList
            End If

            ' The result has one row per person, funding source and discount value, carrying the
            ' smallest Pk_Vencimento in that group. Only the five columns read in the loop below
            ' are used.
            Dim sSql1 As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Vencimento.Columns.FonteFinanciamento & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & ", " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & " AS TotalDesconto "
            sSql1 = sSql1 & "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
            sSql1 = sSql1 & Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
            sSql1 = sSql1 & Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
            sSql1 = sSql1 & Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
            ' Only discounts of type 3 or 33 with a non-zero value count. A zero-valued discount
            ' of those types does not make a person expected in the file.
            sSql1 = sSql1 & "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " IN (3, 33)) AND (" & VencimentosDesconto.ValorColumn.QualifiedName & " <> 0) "
            ' Under SQL NOT IN rules, a NULL among the subquery's values makes the condition
            ' unknown for every row, and the query then returns nothing. Also, a person whose Cf
            ' is NULL is never selected.
            sSql1 = sSql1 & "AND (" & GalmelioDal.DALPESSOAL.Pessoal.CfColumn.QualifiedName & " NOT IN (" & sSQL & ")) "
            ' Grouping includes FonteFinanciamento and the discount Valor, so one person can yield
            ' several rows. For example, one person with discounts of 10 and 15 on different pay
            ' records produces two rows, each with its own MIN(Pk_Vencimento).
            sSql1 = sSql1 & "GROUP BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ",  " & Vencimento.Columns.FonteFinanciamento & ", " & VencimentosDesconto.ValorColumn.QualifiedName & ", " & _
                            Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente

            Dim ds As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, sSql1, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            For Each row As DataRow In ds.Rows
                ' DataRow column lookup ignores case, so "PK_Vencimento" and "NUMPROC" still find
                ' the Pk_Vencimento and Numproc columns of the result. Each read supplies 0 or ""
                ' as the default given to row.Try.
                Dim Pk_Vencimento = row.Try("PK_Vencimento", 0)
                Dim Pk_Pessoal = row.Try("PK_Pessoal", 0)
                Dim numproc = row.Try("NUMPROC", 0)
                Dim Nome = row.Try("Nome", "")
                ' Docente becomes True only when the column is non-null and equals "S" after
                ' trimming. NULL or any other value leaves it False.
                Dim Docente = False
                If row.Item("Docente") Is DBNull.Value = False Then
                    If Trim(row.Item("Docente")) = "S" Then
                        Docente = True
                    End If
                End If
                ' Only identity fields are filled. The three numeric arguments are passed as 0 and
                ' the last as an empty string, so callers should not expect amounts in these
                ' items.
                myList.Add(New TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, numproc, Nome, Docente, 0, 0, 0, ""))
            Next
            Return myList
        End Function

        ''' <summary>
        ''' Same two-step pattern as the ADSE check, but for the CGA file and discount type 4. The
        ''' file rows are matched to people through Fk_Pessoal, not through a stored identifier.
        ''' </summary>
        Private Function Check_FaltaVencimentoFicheiroCGA(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim myList As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim _utilService As New TalroZo.GLOBAL_.UtilService

            ' The subquery returns Pessoal.Cf of the people linked to the month's CGA file rows,
            ' so it compares directly with the outer Cf without any cast.
            Dim sSQL As String = "SELECT " & GalmelioDal.DALPESSOAL.Pessoal.CfColumn.QualifiedName & " "
            sSQL = sSQL & "FROM " & Tables.FicheiroCGAValore & " INNER JOIN " & Tables.FicheiroCGA & " ON " & FicheiroCGAValore.Fk_FicheiroCGAColumn.QualifiedName & " = " & FicheiroCGA.Pk_FicheiroCGAColumn.QualifiedName & " "
            sSQL = sSQL & "INNER JOIN " & Tables.Pessoal & " ON " & FicheiroCGAValore.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            sSQL = sSQL & "WHERE (" & FicheiroCGA.AnoColumn.QualifiedName & " = @Ano) AND (" & FicheiroCGA.MesColumn.QualifiedName & " = @Mes) AND (" & FicheiroCGA.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
            Dim ds1 As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, sSQL, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            ' If the CGA file has no rows for this school and month, the check reports no one.
            If ds1.Rows.Count = 0 Then
                Return myList
            End If

            Dim sSql1 As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Vencimento.Columns.FonteFinanciamento & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & ", " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & " AS TotalDesconto "
            sSql1 = sSql1 & "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
            sSql1 = sSql1 & Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
            sSql1 = sSql1 & Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
            sSql1 = sSql1 & Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
            ' The only difference from the ADSE outer query is the filter TipoDesconto = 4 in
            ' place of IN (3, 33).
            sSql1 = sSql1 & "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 4) AND (" & VencimentosDesconto.ValorColumn.QualifiedName & " <> 0) "
            sSql1 = sSql1 & "AND (" & GalmelioDal.DALPESSOAL.Pessoal.CfColumn.QualifiedName & " NOT IN (" & sSQL & ")) "
            ' Rows are grouped per person, funding source and discount value, so one person may
            ' appear more than once with different Pk_Vencimento values.
            sSql1 = sSql1 & "GROUP BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ",  " & Vencimento.Columns.FonteFinanciamento & ", " & VencimentosDesconto.ValorColumn.QualifiedName & ", " & _
                            Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente

            Dim ds As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, sSql1, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            For Each row As DataRow In ds.Rows
                Dim Pk_Vencimento = row.Try("PK_Vencimento", 0)
                Dim Pk_Pessoal = row.Try("PK_Pessoal", 0)
                Dim numproc = row.Try("NUMPROC", 0)
                Dim Nome = row.Try("Nome", "")
                Dim Docente = False
                ' Docente is set only when the value is non-null and trims to "S".
                If row.Item("Docente") Is DBNull.Value = False Then
                    If Trim(row.Item("Docente")) = "S" Then
                        Docente = True
                    End If
                End If
                ' Amount arguments are left at 0 and the text argument is left empty.
                myList.Add(New TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, numproc, Nome, Docente, 0, 0, 0, ""))
            Next
            Return myList
        End Function

        ''' <summary>
        ''' Same pattern as the CGA check, applied to the SS file tables with discount type 12.
        ''' </summary>
        Private Function Check_FaltaVencimentoFicheiroSS(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim myList As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim _utilService As New TalroZo.GLOBAL_.UtilService

            ' The subquery lists the Cf values of people linked through Fk_Pessoal to the SS file
            ' rows for the requested school, year and month.
            Dim sSQL As String = "SELECT " & GalmelioDal.DALPESSOAL.Pessoal.CfColumn.QualifiedName & " "
            sSQL = sSQL & "FROM " & Tables.FicheiroSSValore & " INNER JOIN " & Tables.Ficheiross & " ON " & FicheiroSSValore.Fk_FicheiroSSColumn.QualifiedName & " = " & Ficheiross.Pk_FicheiroSSColumn.QualifiedName & " "
            sSQL = sSQL & "INNER JOIN " & Tables.Pessoal & " ON " & FicheiroSSValore.Fk_PessoalColumn.QualifiedName & " = " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            sSQL = sSQL & "WHERE (" & Ficheiross.AnoColumn.QualifiedName & " = @Ano) AND (" & Ficheiross.MesColumn.QualifiedName & " = @Mes) AND (" & Ficheiross.Fk_EscolaColumn.QualifiedName & " = @IDEscola) "
            Dim ds1 As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, sSQL, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            ' When no SS file rows exist for the month, the method returns an empty list without
            ' running the second query.
            If ds1.Rows.Count = 0 Then
                Return myList
            End If

            Dim sSql1 As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Vencimento.Columns.FonteFinanciamento & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente & ", " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & " AS TotalDesconto "
            sSql1 = sSql1 & "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
            sSql1 = sSql1 & Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
            sSql1 = sSql1 & Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
            sSql1 = sSql1 & Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
            ' People are selected when they have a non-zero discount of type 12 on a pay record
            ' for the month and their Cf does not appear in the SS file.
            sSql1 = sSql1 & "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 12) AND (" & VencimentosDesconto.ValorColumn.QualifiedName & " <> 0) "
            sSql1 = sSql1 & "AND (" & GalmelioDal.DALPESSOAL.Pessoal.CfColumn.QualifiedName & " NOT IN (" & sSQL & ")) "
            ' Grouping by FonteFinanciamento and Valor means each distinct funding source and
            ' discount value combination for a person gives its own result row.
            sSql1 = sSql1 & "GROUP BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ",  " & Vencimento.Columns.FonteFinanciamento & ", " & VencimentosDesconto.ValorColumn.QualifiedName & ", " & _
                            Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente

            Dim ds As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, sSql1, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            For Each row As DataRow In ds.Rows
                Dim Pk_Vencimento = row.Try("PK_Vencimento", 0)
                Dim Pk_Pessoal = row.Try("PK_Pessoal", 0)
                Dim numproc = row.Try("NUMPROC", 0)
                Dim Nome = row.Try("Nome", "")
                Dim Docente = False
                If row.Item("Docente") Is DBNull.Value = False Then
                    If Trim(row.Item("Docente")) = "S" Then
                        Docente = True
                    End If
                End If
                ' Each result row yields one item with only its identity fields set.
                myList.Add(New TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, numproc, Nome, Docente, 0, 0, 0, ""))
            Next
            Return myList
        End Function

        ''' <summary>
        ''' Works directly on the IRS detail rows of the month's pay records, without reference to
        ''' any file. A row qualifies when at least one of five pairs has a taxable amount equal to
        ''' 0 together with a non-zero discount.
        ''' </summary>
        Private Function Check_DiferencasTributavelDescontoIRS(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim myList As New List(Of TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc)
            Dim _utilService As New TalroZo.GLOBAL_.UtilService

            ' Only person columns and MIN(Pk_Vencimento) are selected. This lets the grouping
            ' below collapse all qualifying rows of one person into a single result.
            Dim sSql As String = "SELECT MIN(" & Vencimento.Pk_VencimentoColumn.QualifiedName & ") AS PK_Vencimento, " & GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
            sSql = sSql & "FROM " & Tables.Vencimento & " INNER JOIN "
            sSql = sSql & Tables.VencimentosDescontosIR & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosIR & "." & VencimentosDescontosIR.Columns.Fk_Vencimento & " INNER JOIN "
            sSql = sSql & Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            sSql = sSql & "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) "
            ' The five pairs are ORed inside one outer bracket, so the AND with school, year and
            ' month applies to all of them. For example, ValorTributavelCorrenteAno = 0 with
            ' DescontoCorrenteAno = 12.5 qualifies on its own. Under SQL comparison rules, a NULL
            ' taxable or discount value does not satisfy its pair.
            sSql = sSql & "AND (((" & VencimentosDescontosIR.ValorTributavelCorrenteAnoColumn.QualifiedName & " = 0) AND (" & VencimentosDescontosIR.DescontoCorrenteAnoColumn.QualifiedName & " <> 0)) "
            sSql = sSql & "OR ((" & VencimentosDescontosIR.TributavelSubFeriasColumn.QualifiedName & " = 0) AND (" & VencimentosDescontosIR.DescontoSubFeriasColumn.QualifiedName & " <> 0)) "
            sSql = sSql & "OR ((" & VencimentosDescontosIR.TributavelSubNatalColumn.QualifiedName & " = 0) AND (" & VencimentosDescontosIR.DescontoSubNatalColumn.QualifiedName & " <> 0)) "
            sSql = sSql & "OR ((" & VencimentosDescontosIR.ValorTributavelAnosAnterioresColumn.QualifiedName & " = 0) AND (" & VencimentosDescontosIR.DescontoAnosAnterioresColumn.QualifiedName & " <> 0)) "
            sSql = sSql & "OR ((" & VencimentosDescontosIR.ValorTributavelPensoesColumn.QualifiedName & " = 0) AND (" & VencimentosDescontosIR.DescontoPensoesColumn.QualifiedName & " <> 0))) "
            ' Unlike the file checks, grouping is by person fields only. A person is reported
            ' once, with the lowest pay record id among the qualifying ones.
            sSql = sSql & "GROUP BY " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc & ", " & _
                            Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente
            ' Column lookup in the loop ignores case, so "Pk_Vencimento" matches the PK_Vencimento
            ' alias.
            Dim ds As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, sSql, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            For Each row As DataRow In ds.Rows
                Dim Docente = False
                ' The values read here fall back to 0 or "" through row.Try, as in the file
                ' checks.
                Dim Pk_Vencimento = row.Try("Pk_Vencimento", 0)
                Dim Pk_Pessoal = row.Try("Pk_Pessoal", 0)
                Dim numproc = row.Try("Numproc", 0)
                Dim Nome = row.Try("Nome", "")
                If row.Item("Docente") Is DBNull.Value = False Then
                    If Trim(row.Item("Docente")) = "S" Then
                        Docente = True
                    End If
                End If
                ' As in the other checks, the amount arguments are 0 and the text argument is
                ' empty, so the item identifies the person and pay record without carrying the
                ' mismatched values.
                myList.Add(New TalroZo.DALDTOsPESSOAL.DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, numproc, Nome, Docente, 0, 0, 0, ""))
            Next
            Return myList
        End Function

    End Class


End Namespace
