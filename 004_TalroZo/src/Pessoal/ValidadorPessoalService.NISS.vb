Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
Partial Public Class ValidadorPessoalService

    ''' <summary>
    ''' The people paid in the month (school, year, month) whose Social Security number (their Social Security
    ''' deduction's beneficiary number) another person paid that month also has.
    ''' </summary>
    Public Function Check_NISSRepetidos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        Dim P As String = Tables.Pessoal, PD As String = Tables.PessoalDesconto, D As String = Tables.Desconto, V As String = Tables.Vencimento
        ' The query keeps a person only if they have a salary record for that school, year and
        ' month plus a type-12 deduction with a beneficiary number that is not blank after
        ' trimming. DISTINCT can still give one person several rows when they hold different
        ' numbers.
        Dim S As String = "SELECT DISTINCT " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " AS PK, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Numproc, " &
                          P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " AS Nome, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Docente & " AS Docente, " & PD & "." & PessoalDesconto.Columns.NumBeneficiario & " AS NISS" &
                          " FROM " & P & " INNER JOIN " & PD & " ON " & PD & "." & PessoalDesconto.Columns.Fk_Pessoal & " = " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal &
                          " INNER JOIN " & D & " ON " & D & "." & Desconto.Columns.Pk_Desconto & " = " & PD & "." & PessoalDesconto.Columns.Fk_Desconto &
                          " INNER JOIN " & V & " ON " & V & "." & Vencimento.Columns.Fk_Pessoal & " = " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal &
                          " WHERE (" & D & "." & Desconto.Columns.TipoDesconto & " = 12) AND (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" &
                          V & "." & Vencimento.Columns.Mes & " = @Mes) AND (LTRIM(RTRIM(ISNULL(" & PD & "." & PessoalDesconto.Columns.NumBeneficiario & ", ''))) <> '')"
        ' School, year and month are passed as the named parameters the query text refers to.
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        ' The number is trimmed here because the SQL trims it only for the blank test, so " 123"
        ' and "123" fall into the same group.
        Dim Linhas = T.Rows.Cast(Of DataRow).Select(Function(r) New With {.PK = r.Try("PK", 0), .Numproc = r.Try("Numproc", 0), .Nome = r.Try("Nome", ""),
                                                                        .Docente = Trim(r.Try("Docente", "")) = "S", .NISS = Trim(r.Try("NISS", ""))}).ToList()
        Dim Result As New List(Of DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc)
        ' A number counts as repeated only when at least two distinct PKs share it. For example,
        ' persons 5 and 9 both holding "123" are reported, but person 5 holding "456" on two rows
        ' is not.
        For Each G In Linhas.GroupBy(Function(x) x.NISS).Where(Function(y) y.Select(Function(x) x.PK).Distinct().Count() > 1)
            ' Each person appears once per repeated number, yet can appear again under another
            ' shared number.
            For Each L In G.GroupBy(Function(x) x.PK).Select(Function(x) x.First())
                Result.Add(New DALDTOsPESSOAL.DTOValidadorPessoalDadosFunc(L.PK, L.Numproc, L.Nome, L.Docente, "NISS " & L.NISS & " repetido"))
            Next
        Next
        ' The list is empty when no number is shared.
        Return Result
    End Function

End Class
End Namespace
