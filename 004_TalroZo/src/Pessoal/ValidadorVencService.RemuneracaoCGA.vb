' Runs four payroll checks for one school, year and month, each of which reads the Pessoal
' database through SQL.Q with the same three integer parameters (@IDEscola, @Ano, @Mes) and turns
' the rows it keeps into DTOValidadorDadosFunc records naming the employees to flag. The checks
' share no state: each builds its own list and UtilService and can run in any order. Only the
' code-61 remuneration check loads two result sets and matches them in memory by Pk_Vencimento.
' The others flag every row their query returns, or every row that passes one DataTable.Select
' filter.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_

Namespace Pessoal

    Public Class ValidadorVencService

        ''' <summary>
        ''' Flags employees whose CGA discount lines are all of situation code '61' and movement
        ''' code 0, with a DataEfeito in the same year and month. A line is flagged when its summed
        ''' Remuneracao, rounded to cents, differs from the sick-leave amount worked out from the
        ''' VencimentosDoenca rows of the employee's lowest salary key.
        ''' </summary>
        Private Function Check_DescontosCGACodigo61RemunErrada(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)

            Dim Registos = New List(Of DTOValidadorDadosFunc)
            Dim UtilService = New UtilService

            'Ler descontos do vencimento principal
            Dim SQLVencimentosDesconto = "SELECT " &
                                         Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ", " &
                                         VencimentosDoenca.Columns.ValorDiasZeroPerc & ", " &
                                         VencimentosDoenca.Columns.ValorDiasNoventaPerc & ", " &
                                         VencimentosDoenca.Columns.ValorFinalNoventaPerc & " " &
                                         "FROM " & Tables.Vencimento & " INNER JOIN " &
                                         Tables.VencimentosDoenca & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDoenca & "." & VencimentosDoenca.Columns.Fk_Vencimento & " " &
                                         "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) "

            ' Loads the sick-leave values of every salary record of the school and month once. The
            ' loop below then filters them in memory instead of querying once per employee.
            ' Because of the inner join, a salary record with no VencimentosDoenca row is absent
            ' here, so its employee can never be flagged by this check.
            Dim TableVencimentosDesconto = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLVencimentosDesconto, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))

            'Ler descontos CGA
            Dim SQLQuery = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " &
                      "SUM(" & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Remuneracao & ") AS Total " &
                      "FROM " & Tables.Vencimento & " INNER JOIN " &
                      Tables.VencimentosDescontosCGA & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN " &
                      Tables.CodigosSituacaoCGA & " ON " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN " &
                      Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " " &
                      "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Codigo & " = '61') AND (" & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.CodigoMovimento & " = 0) " &
                      "AND (" & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.CodigoMovimento & " = 0) AND (year(" & VencimentosDescontosCGA.Columns.DataEfeito & ") = @Ano) AND (MONTH(" & VencimentosDescontosCGA.Columns.DataEfeito & ") = @Mes) " &
                      "GROUP BY " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " &
                      Vencimento.Columns.FonteFinanciamento & " "

            Dim Table = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLQuery, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))

            For Each Row As DataRow In Table.Rows

                Dim Pk_Vencimento = 0
                Dim Pk_Pessoal = 0
                Dim Numproc = 0
                Dim Nome = ""
                Dim Docente = False

                ' The alias is PK_Vencimento but the lookup is Pk_Vencimento; DataColumnCollection
                ' falls back to a case-insensitive match when there is no exact one. Each field
                ' keeps its default (0, empty or False) when the column is DBNull.
                If Row("Pk_Vencimento") IsNot DBNull.Value Then Pk_Vencimento = Row("Pk_Vencimento")
                If Row("Pk_Pessoal") IsNot DBNull.Value Then Pk_Pessoal = Row("Pk_Pessoal")
                If Row("Numproc") IsNot DBNull.Value Then Numproc = Row("Numproc")
                If Row("Nome") IsNot DBNull.Value Then Nome = Row("Nome")
                ' Only a value that reads exactly "S" after trimming marks a teacher, so "S "
                ' counts but "s" or "N" leave Docente False.
                If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

                ' Read as a Double, with 0 passed as the fallback for the grouped total.
                Dim Remuneracao = UtilService.TryGetValue(Row("Total"), CDbl(0))

                ' The filter expression is built from the integer key, for example "Pk_Vencimento
                ' = 1234". When several sick-leave rows share that key, each one is compared on
                ' its own against the same total.
                Dim RowsDoenca = TableVencimentosDesconto.Select("Pk_Vencimento = " & Pk_Vencimento & "")

                For Each RowDoenca As DataRow In RowsDoenca

                    Dim ValorDiasZeroPerc = UtilService.TryGetValue(RowDoenca("ValorDiasZeroPerc"), CDbl(0))
                    Dim ValorDiasNoventaPerc = UtilService.TryGetValue(RowDoenca("ValorDiasNoventaPerc"), CDbl(0))
                    Dim ValorFinalNoventaPerc = UtilService.TryGetValue(RowDoenca("ValorFinalNoventaPerc"), CDbl(0))

                    ' The 90% amount minus its final value, plus the zero-percent amount. For
                    ' example, ValorDiasNoventaPerc 300, ValorFinalNoventaPerc 270 and
                    ' ValorDiasZeroPerc 50 give (300 - 270) + 50 = 80, so the CGA Remuneracao
                    ' total is expected to be 80.00.
                    Dim ValorTotal = (ValorDiasNoventaPerc - ValorFinalNoventaPerc) + ValorDiasZeroPerc

                    'Se não tem doença, passa á frente:
                    If ValorTotal = 0 Then
                        'Não tem valor, passa á frente
                    Else
                        'Tem doença, confirmar que não bate certo
                        If Math.Round(Remuneracao, 2) = Math.Round(ValorTotal, 2) Then
                            'Doença está ok, nada a fazer...
                        Else
                            'Doença mal feita
                            Registos.Add(New DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
                        End If
                    End If
                Next

            Next

            ' Empty when no sick-leave row mismatches. The same employee can appear more than
            ' once, once per mismatching sick-leave row or per funding-source group.
            Return Registos

        End Function

        ''' <summary>
        ''' Works from the stored CGA file rather than salary records. It joins FicheiroCGA to its
        ''' FicheiroCGAValore lines and to Pessoal, and flags every employee with at least one line
        ''' in the school's file for that month where HorarioCompleto is nonzero and CodigoSituacao
        ''' is not '00'.
        ''' </summary>
        Private Function Check_DescontosCGAComHorarioCompleto(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)

            Dim Registos = New List(Of DTOValidadorDadosFunc)
            Dim UtilService = New UtilService

            'Ler descontos CGA
            Dim SQLQuery = "SELECT " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " " &
                      "FROM " & Tables.FicheiroCGA & " INNER JOIN " &
                      Tables.FicheiroCGAValore & " ON " & FicheiroCGA.Pk_FicheiroCGAColumn.QualifiedName & " = " & FicheiroCGAValore.Fk_FicheiroCGAColumn.QualifiedName & " INNER JOIN " &
                      Tables.Pessoal & " ON " & FicheiroCGAValore.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " " &
                      "WHERE (" & FicheiroCGA.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & FicheiroCGA.AnoColumn.QualifiedName & " = @Ano) AND (" & FicheiroCGA.MesColumn.QualifiedName & " = @Mes) AND (" & FicheiroCGAValore.HorarioCompletoColumn.QualifiedName & " <> 0) AND (" & FicheiroCGAValore.CodigoSituacaoColumn.QualifiedName & " <> '00') " &
                      "GROUP BY " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "

            Dim Table = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLQuery, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))

            For Each Row As DataRow In Table.Rows

                ' This query returns no salary key, so every record gets the fixed value -1000
                ' instead of a key read from the row.
                Dim Pk_Vencimento = -1000
                Dim Pk_Pessoal = 0
                Dim Numproc = 0
                Dim Nome = ""
                Dim Docente = False

                If Row("Pk_Pessoal") IsNot DBNull.Value Then Pk_Pessoal = Row("Pk_Pessoal")
                If Row("Numproc") IsNot DBNull.Value Then Numproc = Row("Numproc")
                If Row("Nome") IsNot DBNull.Value Then Nome = Row("Nome")
                If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

                Registos.Add(New DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
            Next

            Return Registos

        End Function

        ''' <summary>
        ''' Flags employees with at least one CGA discount line in the month that has NumeroDias =
        ''' 0, a situation code in the listed set and a movement code outside '06' and '07'. The
        ''' reported salary key is the lowest one among that employee's matching lines.
        ''' </summary>
        Private Function Check_DescontosCGASemNumeroDias(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)

            Dim Registos = New List(Of DTOValidadorDadosFunc)
            Dim UtilService = New UtilService

            'Ler descontos CGA
            Dim SQLQuery = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " " &
                      "FROM " & Tables.Vencimento & " INNER JOIN " &
                      Tables.VencimentosDescontosCGA & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN " &
                      Tables.CodigosSituacaoCGA & " ON " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN " &
                      Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " " &
                      "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.NumeroDias & " = 0) AND (" & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Codigo & " IN ('01', '02', '31', '49', '56', '58', '60', '61')) AND (" & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.CodigoMovimento & " NOT IN ('06', '07')) " &
                      "GROUP BY " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "


            Dim Table = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLQuery, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))

            For Each Row As DataRow In Table.Rows

                Dim Pk_Vencimento = 0
                Dim Pk_Pessoal = 0
                Dim Numproc = 0
                Dim Nome = ""
                Dim Docente = False

                ' Same null handling as the other checks; Pk_Vencimento comes from the MIN
                ' aggregate, so it is non-null whenever a group exists.
                If Row("Pk_Vencimento") IsNot DBNull.Value Then Pk_Vencimento = Row("Pk_Vencimento")
                If Row("Pk_Pessoal") IsNot DBNull.Value Then Pk_Pessoal = Row("Pk_Pessoal")
                If Row("Numproc") IsNot DBNull.Value Then Numproc = Row("Numproc")
                If Row("Nome") IsNot DBNull.Value Then Nome = Row("Nome")
                If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

                Registos.Add(New DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))
            Next

            Return Registos

        End Function

        ''' <summary>
        ''' Flags employees who have discounts of TipoDesconto 3 or 33 on a salary record that also
        ''' carries a CGA line of situation Tipo 'P', whose Vinculo is not 1, 2, 9 or 11, whose
        ''' summed discount is nonzero and whose EntidadePatronalSS is 0.
        ''' </summary>
        Private Function Check_DescontosCGASemEntidadePatronalSS(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)

            Dim Registos = New List(Of DTOValidadorDadosFunc)
            Dim UtilService = New UtilService

            'Ler descontos CGA
            Dim SQLQuery = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " &
                      "SUM(DISTINCT " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Valor & ") AS Total, " &
                      Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.EntidadePatronalSS & " " &
                      "FROM " & Tables.VencimentosDesconto & " INNER JOIN " &
                      Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN " &
                      Tables.VencimentosDescontosCGA & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_Vencimento & " INNER JOIN " &
                      Tables.CodigosSituacaoCGA & " ON " & Tables.VencimentosDescontosCGA & "." & VencimentosDescontosCGA.Columns.Fk_CodigoSituacaoCGA & " = " & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Pk_CodigoSituacaoCGA & " INNER JOIN " &
                      Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN " &
                      Tables.Desconto & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Desconto & " = " & Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " " &
                      "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " IN (3, 33)) AND (" & Tables.CodigosSituacaoCGA & "." & CodigosSituacaoCGA.Columns.Tipo & " = 'P') AND (" & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Vinculo & " NOT IN (1, 2, 9, 11)) "
            ' EntidadePatronalSS is added to the grouping so it comes back as a column and can be
            ' filtered after the query.
            SQLQuery &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.EntidadePatronalSS

            Dim Table = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, SQLQuery, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))

            ' The filter runs in memory on the returned table rather than in SQL. Only a total of
            ' exactly zero is excluded, so a negative total such as -5 with EntidadePatronalSS 0
            ' is still flagged.
            Dim Rows = Table.Select("Total <> 0 AND EntidadePatronalSS = 0")

            For Each Row As DataRow In Rows

                Dim Pk_Vencimento = 0
                Dim Pk_Pessoal = 0
                Dim Numproc = 0
                Dim Nome = ""
                Dim Docente = False

                ' Fields default to 0, empty or False when DBNull; the lookup again relies on the
                ' case-insensitive match against the PK_Vencimento alias.
                If Row("Pk_Vencimento") IsNot DBNull.Value Then Pk_Vencimento = Row("Pk_Vencimento")
                If Row("Pk_Pessoal") IsNot DBNull.Value Then Pk_Pessoal = Row("Pk_Pessoal")
                If Row("Numproc") IsNot DBNull.Value Then Numproc = Row("Numproc")
                If Row("Nome") IsNot DBNull.Value Then Nome = Row("Nome")
                If Row("Docente") IsNot DBNull.Value Then If Trim(Row("Docente")) = "S" Then Docente = True

                Registos.Add(New DTOValidadorDadosFunc(Pk_Vencimento, Pk_Pessoal, Numproc, Nome, Docente, 0, 0, 0, ""))

            Next

            ' One record per employee that passed the filter, or an empty list when none did.
            Return Registos

        End Function


    End Class

End Namespace
