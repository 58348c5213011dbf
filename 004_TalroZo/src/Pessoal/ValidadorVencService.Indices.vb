' Flags staff whose monthly pay records for one school, year and month look suspect, with one
' private check per rule, and each check returns a list of DTOValidadorDadosFunc entries. Each
' check builds its SQL text from the Tables and Columns name constants and passes the school, year
' and month as named parameters through SQL.Q. It then walks the returned DataTable, and any
' DBNull field stays at its default of 0, "" or False. The checks share no state and need no
' calling order. Check_TaxasZeroSS looks for zero social-security rates, Check_DiasAbonosFalhas
' for too many abono days school-wide, and Check_DiferencasIndices for Indice values that
' disappear between the previous and the current month.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.Pessoal
Imports TalroZo.GLOBAL_

Namespace Pessoal
    Partial Public Class ValidadorVencService

        ''' <summary>
        ''' Returns one entry per person who has at least one social-security discount row with
        ''' TaxaAplicada = 0 in the month. The inner joins also require a VencimentosDesconto row
        ''' for the same Vencimento. Grouping by the person's columns collapses repeated join rows
        ''' into a single result row per person, and MIN picks the lowest Pk_Vencimento as that
        ''' person's representative pay record.
        ''' </summary>
        Private Function Check_TaxasZeroSS(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
            Dim Lista As New List(Of DTOValidadorDadosFunc)

            Dim utils As New UtilService

            ' The reads below use the literal names "Pk_Vencimento", "Pk_Pessoal", "Numproc",
            ' "Nome" and "Docente", so the selected columns must come back under those names.
            ' DataTable column lookup falls back to a case-insensitive match, which lets the alias
            ' PK_Vencimento be read as "Pk_Vencimento".
            Dim sqlSelect1 As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
            sqlSelect1 &= "FROM " & Tables.VencimentosDesconto & " INNER JOIN "
            sqlSelect1 &= Tables.Vencimento & " ON " & Tables.VencimentosDesconto & "." & VencimentosDesconto.Columns.Fk_Vencimento & " = " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " INNER JOIN "
            sqlSelect1 &= Tables.VencimentosDescontosSegSocial & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosDescontosSegSocial & "." & VencimentosDescontosSegSocial.Columns.Fk_Vencimento & " INNER JOIN "
            sqlSelect1 &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            sqlSelect1 &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.VencimentosDescontosSegSocial & "." & VencimentosDescontosSegSocial.Columns.TaxaAplicada & " = 0) "
            sqlSelect1 &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente

            ' The parameter names must match the @IDEscola, @Ano and @Mes placeholders in the
            ' query text.
            Dim Tabela As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                            sqlSelect1,
                                            SQL.Parameter("IDEscola", IDEscola),
                                            SQL.Parameter("Ano", Ano),
                                            SQL.Parameter("Mes", Mes))

            For Each Linha As DataRow In Tabela.Rows

                Dim _PkVenc As Integer = 0
                Dim _PkPessoal As Integer = 0
                Dim _Numproc As Integer = 0
                Dim _Nome As String = ""
                Dim _Docente As Boolean = False

                If Not Linha("Pk_Vencimento") Is DBNull.Value Then _PkVenc = Linha("Pk_Vencimento")
                If Not Linha("Pk_Pessoal") Is DBNull.Value Then _PkPessoal = Linha("Pk_Pessoal")
                If Not Linha("Numproc") Is DBNull.Value Then _Numproc = Linha("Numproc")
                If Not Linha("Nome") Is DBNull.Value Then _Nome = Linha("Nome")
                ' Docente is True only when the trimmed value is exactly "S"; NULL or any other
                ' value leaves it False.
                If Not Linha("Docente") Is DBNull.Value Then If Trim(Linha("Docente")) = "S" Then _Docente = True

                Lista.Add(New DTOValidadorDadosFunc(_PkVenc, _PkPessoal, _Numproc, _Nome, _Docente))
            Next

            Return Lista
        End Function

        ''' <summary>
        ''' Lists every person with a positive total of abono days in the month, but only when the
        ''' school-wide total exceeds DiasMes; otherwise it returns an empty list. For example, in
        ''' 2019 totals of 12, 10 and 9 give 31, which is more than 30, so all three people are
        ''' returned; totals of 10, 10 and 10 give exactly 30, so nothing is returned.
        ''' </summary>
        Private Function Check_DiasAbonosFalhas(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
            Dim Lista As New List(Of DTOValidadorDadosFunc)

            Dim utils As New UtilService

            Dim utilsVencimentos As New UtilVencimentosService
            ' DaDiasUteisMes is called for every year, but from 2019 onward its result is replaced
            ' by a fixed 30.
            Dim DiasMes As Integer = utilsVencimentos.DaDiasUteisMes(IDEscola, Ano, Mes)
            If Ano >= 2019 Then DiasMes = 30
            Dim DiasTotalAbonosFalha As Integer = 0

            ' SUM adds NumeroDiasAbono across all of the person's pay records and abono rows in
            ' the month, and Dias is read back as that person's total.
            Dim sqlSelect1 As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", SUM(" & VencimentosAbonoFalha.Columns.NumeroDiasAbono & ") AS Dias  "
            sqlSelect1 &= "FROM " & Tables.Vencimento & " INNER JOIN "
            sqlSelect1 &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " INNER JOIN "
            sqlSelect1 &= Tables.VencimentosAbonoFalha & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & " = " & Tables.VencimentosAbonoFalha & "." & VencimentosAbonoFalha.Columns.Fk_Vencimento & " "
            sqlSelect1 &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes)  "
            sqlSelect1 &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & " "
            ' HAVING drops people whose summed days are zero or negative, so they neither appear
            ' in the list nor count toward the total.
            sqlSelect1 &= "HAVING (SUM(" & VencimentosAbonoFalha.Columns.NumeroDiasAbono & ") > 0) "


            Dim Tabela As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                            sqlSelect1,
                                            SQL.Parameter("IDEscola", IDEscola),
                                            SQL.Parameter("Ano", Ano),
                                            SQL.Parameter("Mes", Mes))

            For Each Linha As DataRow In Tabela.Rows
                Dim _Dias As Integer = 0

                Dim _PkVenc As Integer = 0
                Dim _PkPessoal As Integer = 0
                Dim _Numproc As Integer = 0
                Dim _Nome As String = ""
                Dim _Docente As Boolean = False

                If Not Linha("Dias") Is DBNull.Value Then _Dias = Linha("Dias")


                If Not Linha("Pk_Vencimento") Is DBNull.Value Then _PkVenc = Linha("Pk_Vencimento")
                If Not Linha("Pk_Pessoal") Is DBNull.Value Then _PkPessoal = Linha("Pk_Pessoal")
                If Not Linha("Numproc") Is DBNull.Value Then _Numproc = Linha("Numproc")
                If Not Linha("Nome") Is DBNull.Value Then _Nome = Linha("Nome")
                If Not Linha("Docente") Is DBNull.Value Then If Trim(Linha("Docente")) = "S" Then _Docente = True

                ' The three zeros fill the numeric constructor arguments, and the last argument
                ' carries the day count as text, such as "12 Dias de Abono".
                Lista.Add(New DTOValidadorDadosFunc(_PkVenc, _PkPessoal, _Numproc, _Nome, _Docente, 0, 0, 0, _Dias & " Dias de Abono"))
                ' The total runs across all returned people and is compared with DiasMes only
                ' after the loop ends.
                DiasTotalAbonosFalha = DiasTotalAbonosFalha + _Dias

            Next

            ' A total equal to DiasMes still counts as within the limit, so the list is cleared.
            If DiasTotalAbonosFalha <= DiasMes Then
                Lista.Clear()
                Return Lista
            Else
                Return Lista
            End If
        End Function

        ''' <summary>
        ''' Flags a person who had active pay records (Actividade &lt;&gt; 0) in the previous month
        ''' when any Indice value from that month is absent among their active records in the
        ''' current month. The comparison runs only in that direction: for example, previous {3, 5}
        ''' against current {3} is flagged, while previous {3} against current {3, 5} is not. People
        ''' found only in the current month are never examined.
        ''' </summary>
        Private Function Check_DiferencasIndices(IDEscola As Integer, Ano As Integer, Mes As Integer) As List(Of DTOValidadorDadosFunc)
            Dim Lista As New List(Of DTOValidadorDadosFunc)

            Dim utils As New UtilService

            Dim AnoAnterior As Integer = 0
            Dim MesAnterior As Integer = 0

            ' January wraps to December of the previous year; for example, Mes 1 of 2020 compares
            ' against Mes 12 of 2019.
            Select Case Mes
                Case 1
                    MesAnterior = 12
                    AnoAnterior = Ano - 1
                Case Else
                    MesAnterior = Mes - 1
                    AnoAnterior = Ano
            End Select

            ' Grouping with Indice included yields one row per distinct pairing of person and
            ' Indice, which gives the loop below each previous-month index to look for.
            Dim sqlSelect0 As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & Tables.Vencimento & "." & Vencimento.Columns.Indice & "  "
            sqlSelect0 &= "FROM " & Tables.Vencimento & " INNER JOIN "
            sqlSelect0 &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            sqlSelect0 &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @AnoAnterior) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @MesAnterior) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Actividade & " <> 0) "
            sqlSelect0 &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & Tables.Vencimento & "." & Vencimento.Columns.Indice & " "

            Dim Tabela0 As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                            sqlSelect0,
                                            SQL.Parameter("IDEscola", IDEscola),
                                            SQL.Parameter("AnoAnterior", AnoAnterior),
                                            SQL.Parameter("MesAnterior", MesAnterior))

            Dim sqlSelect1 As String = "SELECT MIN(" & Tables.Vencimento & "." & Vencimento.Columns.Pk_Vencimento & ") AS PK_Vencimento, " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & Tables.Vencimento & "." & Vencimento.Columns.Indice & "  "
            sqlSelect1 &= "FROM " & Tables.Vencimento & " INNER JOIN "
            sqlSelect1 &= Tables.Pessoal & " ON " & Tables.Vencimento & "." & Vencimento.Columns.Fk_Pessoal & " = " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
            sqlSelect1 &= "WHERE (" & Tables.Vencimento & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Mes & " = @Mes) AND (" & Tables.Vencimento & "." & Vencimento.Columns.Actividade & " <> 0) "
            sqlSelect1 &= "GROUP BY " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Pk_Pessoal & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Numproc & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Nome & ", " & Tables.Pessoal & "." & DALPESSOAL.Pessoal.Columns.Docente & ", " & Tables.Vencimento & "." & Vencimento.Columns.Indice & " "

            Dim Tabela As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                            sqlSelect1,
                                            SQL.Parameter("IDEscola", IDEscola),
                                            SQL.Parameter("Ano", Ano),
                                            SQL.Parameter("Mes", Mes))

            ' Holds the distinct person keys from the previous month in first-seen order, and that
            ' order becomes the order of the returned list.
            Dim ListaPK As New List(Of Integer)

            For Each Linha As DataRow In Tabela0.Rows
                If Not ListaPK.Contains(Linha("PK_Pessoal")) Then ListaPK.Add(Linha("PK_Pessoal"))
            Next

            For i As Integer = 0 To ListaPK.Count - 1
                Dim Continua As Boolean = False

                ' DataTable.Select filters the already-loaded rows in memory, so no further
                ' database query is made.
                For Each LinhaMesAnterior As DataRow In Tabela0.Select("PK_Pessoal = " & ListaPK(i) & "")
                    Dim _Indice As Integer = 0
                    If Not LinhaMesAnterior("Indice") Is DBNull.Value Then _Indice = LinhaMesAnterior("Indice")

                    ' A filter that returns no rows means this previous-month index is missing in
                    ' the current month, and the first such miss is enough to flag the person.
                    If Tabela.Select("PK_Pessoal = " & ListaPK(i) & " AND Indice = " & _Indice & "").Length = 0 Then
                        Continua = True
                        Exit For
                    End If
                Next
                'If Continua Then Select All Data from this pessoas rows
                If Continua = True Then
                    Dim _PkVenc As Integer = 0
                    Dim _PkPessoal As Integer = 0
                    Dim _Numproc As Integer = 0
                    Dim _Nome As String = ""
                    Dim _Docente As Boolean = False

                    ' Only the first current-month row returned by the filter supplies the
                    ' reported fields, because of the Exit For below; when the person has several
                    ' indices, the other rows are ignored.
                    For Each Linha As DataRow In Tabela.Select("PK_Pessoal = " & ListaPK(i) & "")
                        If Not Linha("Pk_Vencimento") Is DBNull.Value Then _PkVenc = Linha("Pk_Vencimento")
                        If Not Linha("Pk_Pessoal") Is DBNull.Value Then _PkPessoal = Linha("Pk_Pessoal")
                        If Not Linha("Numproc") Is DBNull.Value Then _Numproc = Linha("Numproc")
                        If Not Linha("Nome") Is DBNull.Value Then _Nome = Linha("Nome")
                        If Not Linha("Docente") Is DBNull.Value Then If Trim(Linha("Docente")) = "S" Then _Docente = True
                        Exit For
                    Next

                    ' A flagged person with no active current-month row leaves _PkPessoal at 0 and
                    ' is skipped, so someone who simply stopped having records is not reported by
                    ' this check.
                    If _PkPessoal <> 0 Then

                        Lista.Add(New DTOValidadorDadosFunc(_PkVenc, _PkPessoal, _Numproc, _Nome, _Docente))

                    End If
                End If
            Next

            Return Lista
        End Function

    End Class
End Namespace
