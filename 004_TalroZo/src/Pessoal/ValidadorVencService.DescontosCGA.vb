' Runs four independent CGA checks on one school's payslips for a given year and month, each
' returning one DTOValidadorDadosFunc per flagged case. Each check builds its SQL text from the
' generated table and column name constants and runs it through SQL.Q on the Pessoal provider.
' @IDEscola, @Ano and @Mes are bound as parameters, while the fixed filter values are written
' straight into the text. Results are grouped per person, with MIN of the payslip key picked as
' the payslip to report. The checks share no state, so they can be called in any order, and every
' DTO they build carries zeros for its three amounts and an empty string for its last field.
Imports TalroZo.DALDTOsPESSOAL
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALPESSOAL
Imports System.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.PessoalService
Imports MilaLia.Notificacoes
Imports System.Net.Mail

Namespace Pessoal
Partial Public Class ValidadorVencService

#Region "Seguros"

#End Region






#Region "Desconto CGA"

    ''' <summary>
    ''' Flags people whose type-4 deductions, joined to CGA situation codes of type 'P', add up to a
    ''' nonzero total while their own EntidadePatronalCGA rate is 0. The SQL only aggregates; the
    ''' nonzero and zero-rate conditions are applied afterwards in memory.
    ''' </summary>
    Private Function Check_DescontosCGASemEntidadePatronal(ByVal IDEscola As Integer, _
                                  ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)

        Dim listaRetorno As New List(Of DTOValidadorDadosFunc)
        Dim serv As New UtilService
        Dim strSql As String


        ' SUM(DISTINCT ...) adds each distinct deduction value once, so two deductions of 50 and
        ' 50 give a Total of 50, not 100. The result still tells zero apart from nonzero, and that
        ' is all the later filter needs. MIN gives one representative payslip key per group.
        strSql = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
              & "SUM(DISTINCT " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & ") AS Total, " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.EntidadePatronalCGA & " "

        ' The join chain runs from deduction line to payslip, CGA record, CGA situation code,
        ' person and deduction definition. The inner joins drop any payslip that lacks one of
        ' these links.
        strSql &= "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
        strSql &= Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        strSql &= Tables.VencimentosDescontosCGA & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN "
        strSql &= Tables.CodigosSituacaoCGA & " ON " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN "
        strSql &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        strSql &= Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
        ' Only deduction type 4 and CGA situation codes of type 'P' are kept. Both literals are
        ' part of the query text, not parameters.
        strSql &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 4) AND (" & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Tipo & " = 'P') "
        ' Every non-aggregated column in the SELECT must appear here. EntidadePatronalCGA is a
        ' column of the person row, so grouping still gives one row per person.
        strSql &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.EntidadePatronalCGA


        ' SQL.Q takes the first parameter on its own and the rest as an array. All three are
        ' matched by name to the @ placeholders in the text.
        Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, strSql,
                                                     SQL.Parameter("IDEscola", IDEscola),
                                                     New SqlClient.SqlParameter() {
                                                     SQL.Parameter("Ano", Ano),
                                                     SQL.Parameter("Mes", Mes)
                                                     })


        ' DataTable.Select filters the already loaded rows in memory. A person is reported only
        ' when the grouped Total is not zero and the person's rate column is exactly 0.
        For Each dr As DataRow In Dt.Select("Total <> 0 AND EntidadePatronalCGA = 0")
            Dim PK_Vencimento As Integer = 0
            Dim PK_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False


            ' Each DBNull guard leaves the default (0 or an empty string) in place, so a null
            ' column never reaches CInt or CStr.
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
                Nome = CStr(dr("Nome"))
            End If

            If dr("Docente") IsNot DBNull.Value Then
                ' The value is trimmed before it is compared, so "S " counts as a teacher. Any
                ' other value, such as "N", gives False.
                Select Case Trim(CStr(dr("Docente")))
                    Case "S"
                        Docente = True
                    Case Else : Docente = False
                End Select
            End If


            ' The three 0.0 amounts and the empty text are placeholders; this check reports only
            ' who is affected and on which payslip.
            listaRetorno.Add(New DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, Nome, Docente, 0.0, 0.0, 0.0, ""))

        Next

        Return listaRetorno


    End Function

    ''' <summary>
    ''' Checks the employer contribution recorded on each CGA line against remuneration times the
    ''' person's own rate. On a mismatch it recomputes the expected amount with the rate for the
    ''' year of the effective date. The payslip is reported only if that second comparison is also
    ''' off by more than 0.01.
    ''' </summary>
    Private Function Check_DescontosCGAComEntidadePatronalErrada(ByVal IDEscola As Integer, _
                               ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)

        Dim listaRetorno As New List(Of DTOValidadorDadosFunc)
        Dim serv As New UtilService
        Dim strSql As String

        ' Supplies the year-based rate used in the second comparison.
        Dim utilVencimentoService = New UtilVencimentosService()

        ' Remuneration, effective date and employer amount are taken as plain columns, not
        ' aggregates. They must therefore also appear in the GROUP BY, so one person can produce
        ' several rows when these values differ.
        strSql = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
              & DALPESSOAL.VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName & " AS " & "TotalRemun, " _
              & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & " AS " & "DataEfeito, " _
              & DALPESSOAL.VencimentosDescontosCGA.EntidadePatronalColumn.QualifiedName & " AS " & "TotalEntidade, " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.EntidadePatronalCGA & " "


        strSql &= "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
        strSql &= Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
        strSql &= Tables.VencimentosDescontosCGA & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN "
        strSql &= Tables.CodigosSituacaoCGA & " ON " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN "
        strSql &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
        strSql &= Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " "
        ' Adds two filters to the base conditions of the first check: a zero employer amount or a
        ' null effective date is excluded in SQL. As a result, the 1900 fallback used for
        ' DataEfeito below only applies if the column cannot be read.
        strSql &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 4) AND (" & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Tipo & " = 'P') AND (" & DALPESSOAL.VencimentosDescontosCGA.EntidadePatronalColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & " IS NOT NULL) "

        ' Grouping by the three CGA values makes each distinct combination its own row, each with
        ' the MIN payslip key of that combination.
        strSql &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.EntidadePatronalCGA & ", " _
                           & DALPESSOAL.VencimentosDescontosCGA.EntidadePatronalColumn.QualifiedName & ", " _
                           & DALPESSOAL.VencimentosDescontosCGA.DataEfeitoColumn.QualifiedName & ", " _
                           & DALPESSOAL.VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName


        Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, strSql,
                                                     SQL.Parameter("IDEscola", IDEscola),
                                                     New SqlClient.SqlParameter() {
                                                     SQL.Parameter("Ano", Ano),
                                                     SQL.Parameter("Mes", Mes)
                                                     })

        ' Different groups can share the same MIN payslip. Every row is checked, and the list
        ' makes sure each payslip is reported only once.
        Dim vencimentos As New List(Of Integer)()

        ' No in-memory pre-filter is applied here; every grouped row goes through the rate
        ' comparison.
        For Each dr As DataRow In Dt.Rows

            Dim Docente As Boolean = False
            ' dr.Try reads the named column with the second argument as the fallback value.
            Dim PK_Vencimento As Integer = dr.Try("Pk_Vencimento", 0)

            Dim EntidadePatronal As Double = dr.Try(Of Double)("TotalEntidade", 0)
            Dim Remuneracao As Double = dr.Try(Of Double)("TotalRemun", 0)
            ' The person's rate is stored as a percentage and turned into a multiplier, so 23.75
            ' becomes 0.2375.
            Dim Taxa As Double = dr.Try(Of Double)("EntidadePatronalCGA", 0) / 100

            ' For example, a remuneration of 1000 at 0.2375 gives 237.5, which rounds to 237.50.
            Dim taxaCalculada = UtilService.Arredonda(Remuneracao * Taxa, 2)

            ' Both sides are rounded to two decimals before the exact Double comparison. A
            ' recorded 237.50 against the computed 237.50 is not flagged, and nothing more is
            ' checked for that row.
            If (UtilService.Arredonda(EntidadePatronal, 2) <> taxaCalculada) Then

                Dim DataEfeito As Date = dr.Try(Of Date)("DataEfeito", New Date(1900, 1, 1))

                ' Taxa is replaced by the rate for the effective-date year and used directly as
                ' the multiplier. The /100 conversion applied to the person's rate is not applied
                ' here.
                Taxa = utilVencimentoService.GetTaxaCGAEntidadePatronal(DataEfeito.Year)

                ' Both terms are rounded to two decimals before subtracting, and the difference is
                ' rounded again. For example, 250.00 recorded against 1000 × 0.25 gives 0, while
                ' against 1000 × 0.2375 it gives 12.50.
                Dim entidadeCalculada As Double = UtilService.Arredonda(UtilService.Arredonda(EntidadePatronal, 2) - UtilService.Arredonda(Remuneracao * Taxa, 2), 2)

                ' A difference of exactly ±0.01 is tolerated. Anything beyond it in either
                ' direction flags the payslip.
                If ((entidadeCalculada < -0.01 Or entidadeCalculada > 0.01)) Then

                    Dim PK_Pessoal As Integer = dr.Try("Pk_Pessoal", 0)
                    Dim Numproc As Integer = dr.Try("Numproc", 0)
                    Dim Nome As String = dr.Try("Nome", "")

                    If dr("Docente") IsNot DBNull.Value Then
                        Select Case Trim(CStr(dr("Docente")))
                            Case "S"
                                Docente = True
                            Case Else : Docente = False
                        End Select
                    End If

                    ' Only the first failing row for a payslip key produces a DTO, so its person
                    ' data is the data reported.
                    If Not vencimentos.Contains(PK_Vencimento) Then
                        vencimentos.Add(PK_Vencimento)
                        listaRetorno.Add(New DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, Nome, Docente, 0.0, 0.0, 0.0, ""))
                    End If

                End If
            End If

        Next

        Return listaRetorno


    End Function

    ''' <summary>
    ''' Reports people with a nonzero CGA deduction on a line whose situation code is '61'. This
    ''' query starts from the payslip and never joins the deduction tables, so there is no type-4
    ''' filter here.
    ''' </summary>
    Private Function Check_DescontosCGACodigo61ComQuotas(ByVal IDEscola As Integer, _
                               ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)


        Dim listaRetorno As New List(Of DTOValidadorDadosFunc)
        Dim serv As New UtilService
        Dim strSql As String

        strSql = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "

        strSql &= "FROM " & Tables.Vencimento & " INNER JOIN "
        strSql &= Tables.VencimentosDescontosCGA & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN "
        strSql &= Tables.CodigosSituacaoCGA & " ON " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN "
        strSql &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        ' The situation code is compared as the text '61'. The deduction condition is "not zero",
        ' so negative values are also caught.
        strSql &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Desconto & " <> 0) AND (" & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Codigo & " = '61') "
        ' Grouping only by person columns gives one row per person, with the lowest matching
        ' payslip key.
        strSql &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "


        Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, strSql,
                                                     SQL.Parameter("IDEscola", IDEscola),
                                                     New SqlClient.SqlParameter() {
                                                     SQL.Parameter("Ano", Ano),
                                                     SQL.Parameter("Mes", Mes)
                                                     })

        ' The SQL conditions already decide everything, so every returned row becomes a DTO
        ' without further filtering.
        For Each dr As DataRow In Dt.Rows
            Dim PK_Vencimento As Integer = 0
            Dim PK_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False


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
                Nome = CStr(dr("Nome"))
            End If

            ' Same teacher mapping as the other checks: only a trimmed "S" gives True.
            If dr("Docente") IsNot DBNull.Value Then
                Select Case Trim(CStr(dr("Docente")))
                    Case "S"
                        Docente = True
                    Case Else : Docente = False
                End Select
            End If

            listaRetorno.Add(New DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, Nome, Docente, 0.0, 0.0, 0.0, ""))

        Next

        Return listaRetorno

    End Function

    ''' <summary>
    ''' Reports people whose CGA lines carry movement code 9 together with a positive deduction,
    ''' remuneration or employer amount.
    ''' </summary>
    Private Function Check_DescontosCGACodigoMovimento9Positivo(ByVal IDEscola As Integer, _
                              ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)


        Dim listaRetorno As New List(Of DTOValidadorDadosFunc)
        Dim serv As New UtilService
        Dim strSql As String

        strSql = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
              & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "

        strSql &= "FROM " & Tables.Vencimento & " INNER JOIN "
        strSql &= Tables.VencimentosDescontosCGA & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN "
        strSql &= Tables.CodigosSituacaoCGA & " ON " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN "
        strSql &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
        ' This WHERE uses the QualifiedName properties instead of concatenating table and column
        ' constants. At least one of the three values must be strictly positive. Desconto -5 with
        ' the other two at 0 is excluded, while Remuneracao 100 with the others at 0 is included.
        strSql &= "WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & VencimentosDescontosCGA.CodigoMovimentoColumn.QualifiedName & " = 9) AND ((" & VencimentosDescontosCGA.DescontoColumn.QualifiedName & " > 0) OR (" & VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName & " > 0) OR (" & VencimentosDescontosCGA.EntidadePatronalColumn.QualifiedName & " > 0)) "
        ' One row per person, with MIN picking the lowest matching payslip key.
        strSql &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " _
                           & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "


        Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.Pessoal, strSql,
                                                     SQL.Parameter("IDEscola", IDEscola),
                                                     New SqlClient.SqlParameter() {
                                                     SQL.Parameter("Ano", Ano),
                                                     SQL.Parameter("Mes", Mes)
                                                     })

        ' Rows are mapped exactly as in the first check, with the same DBNull fallbacks.
        For Each dr As DataRow In Dt.Rows
            Dim PK_Vencimento As Integer = 0
            Dim PK_Pessoal As Integer = 0
            Dim Numproc As Integer = 0
            Dim Nome As String = ""
            Dim Docente As Boolean = False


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
                Nome = CStr(dr("Nome"))
            End If

            If dr("Docente") IsNot DBNull.Value Then
                Select Case Trim(CStr(dr("Docente")))
                    Case "S"
                        Docente = True
                    Case Else : Docente = False
                End Select
            End If

            ' The zero amounts and empty text follow the same DTO convention as the other checks.
            listaRetorno.Add(New DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, Nome, Docente, 0.0, 0.0, 0.0, ""))

        Next

        Return listaRetorno

    End Function

#End Region


End Class
End Namespace
