' Finds the salary records of one school, year and month that have at least 30 sickness days and
' also carry a non-zero, non-retroactive allowance of type 1. It returns one DTO per matching
' salary record and person. The work is done in two queries. The first collects the keys of the
' salary records whose three sickness-day columns add up to 30 or more. The second takes those
' keys as an IN list and looks for qualifying allowances, joined to the staff and rubric tables.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Linq
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.DTOs

Namespace Pessoal
    Partial Public Class ValidadorVencService
        ''' <summary>
        ''' Retorna a listagem de bases de dados onde há, pelo menos, 30 dias de doença, mas existe também o pagamento de subsídio de risco/insalubridade ou equivalente
        ''' </summary>
        Private Function Check_30DiasDoencaComRP(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
            ' The list starts empty, so callers get an empty list, never Nothing, when nothing
            ' qualifies.
            Dim ret As List(Of DTOValidadorDadosFunc) = New List(Of DTOValidadorDadosFunc)

            'guarda o PK dos meses com doença
            Dim strSQL As String = "SELECT " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ", (" & DALPESSOAL.VencimentosDoenca.DiasZeroPercColumn.QualifiedName & " + " & DALPESSOAL.VencimentosDoenca.DiasNoventaPercColumn.QualifiedName & " + " & DALPESSOAL.VencimentosDoenca.DiasCemPercColumn.QualifiedName & ") AS Dias "
            strSQL &= "FROM " & DALPESSOAL.Tables.Vencimento & " INNER JOIN "
            strSQL &= DALPESSOAL.Tables.VencimentosDoenca & " ON " & DALPESSOAL.VencimentosDoenca.Fk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " "
            strSQL &= "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes)  "
            ' The day sum is written out again because a SELECT alias cannot be used in WHERE. For
            ' example, 10 + 5 + 15 = 30 passes, but 29 does not. Under SQL rules, a NULL in any of
            ' the three columns makes the sum NULL, and that row is left out.
            strSQL &= "AND (" & DALPESSOAL.VencimentosDoenca.DiasZeroPercColumn.QualifiedName & " + " & DALPESSOAL.VencimentosDoenca.DiasNoventaPercColumn.QualifiedName & " + " & DALPESSOAL.VencimentosDoenca.DiasCemPercColumn.QualifiedName & " >= 30) "
            Dim Tabela As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            ' Returning here means the second query is never built with an empty IN list.
            If Tabela.Rows.Count = 0 Then Return ret

            'listagem dos ID's dos vencimentos com 30 ou mais dias de doença
            Dim Meses As List(Of Integer) = DirectCast(Tabela.Distinct("Pk_Vencimento"), IEnumerable(Of Integer)).ToList
            'queremos agora ver os abonos desses vencimentos. Se tiver abono de risco ou equivalente, vamos retornar esses registos
            strSQL = "SELECT " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
            strSQL &= "FROM " & DALPESSOAL.Tables.VencimentosAbono & " INNER JOIN "
            strSQL &= DALPESSOAL.Tables.Vencimento & " ON " & DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn.QualifiedName & " = " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " INNER JOIN "
            strSQL &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN "
            strSQL &= DALPESSOAL.Tables.TabelaRubrica & " ON " & DALPESSOAL.VencimentosAbono.Fk_AbonoColumn.QualifiedName & " = " & DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn.QualifiedName & " "
            ' Only the salary records found by the first query are searched, so school, year and
            ' month are already fixed through these keys.
            strSQL &= "WHERE (" & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & " IN " & UtilService.BuildIN(Meses, "") & ")  "
            ' TipoAbono = 1 is the allowance type this check targets. Retroactive rubrics and
            ' zero-valued allowances are excluded.
            strSQL &= "AND (" & DALPESSOAL.TabelaRubrica.RetroactivoColumn.QualifiedName & " = 0) AND (" & DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName & " = 1) AND (" & DALPESSOAL.VencimentosAbono.ValorColumn.QualifiedName & " <> 0) "
            ' Grouping on every selected column collapses several qualifying allowances on the
            ' same salary record into one row. That keeps one DTO per record and person.
            strSQL &= "GROUP BY " & DALPESSOAL.Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " "
            Tabela = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
            For Each reg As DataRow In Tabela.Rows
                Dim IsDocente As Boolean = False
                ' Each column is read with 0 or an empty string as the default passed to Try.
                Dim PK_Vencimento As Int32 = reg.Try("Pk_Vencimento", 0)
                Dim PK_Pessoal As Int32 = reg.Try("Pk_Pessoal", 0)
                Dim Numproc As Int32 = reg.Try("Numproc", 0)
                Dim Nome As String = reg.Try("Nome", "")
                ' A person counts as a teacher only when Docente is not null and equals "S" after
                ' trimming. For example, " S " gives True, while "N" or a null value leaves
                ' IsDocente False.
                If IsDBNull(reg("Docente")) = False Then
                    If Trim(CStr(reg("Docente"))) = "S" Then IsDocente = True
                End If

                ' The four trailing DTO arguments are always 0, 0, 0 and an empty string for this
                ' check.
                ret.Add(New DTOValidadorDadosFunc(PK_Vencimento, PK_Pessoal, Numproc, Nome, IsDocente, 0, 0, 0, ""))
            Next

            Return ret

        End Function

    End Class
End Namespace
