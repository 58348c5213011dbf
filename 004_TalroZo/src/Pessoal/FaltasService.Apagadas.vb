Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    Partial Public Class FaltasService

        ''' <summary>
        ''' What is left of a deleted absence that a payslip still counts: one of the keys names the
        ''' payslip's absence row (strike, justified, unjustified, sickness, parental leave or meal
        ''' allowance, in that order; the others are 0), and its absence (FK_FaltaFuncionario) is looked
        ''' up among the employee's deleted absences (FaltasApagadas). Always three items: the absence's
        ''' date (dd-MM-yyyy), its type's description, and who deleted it and when; blank when not found.
        ''' </summary>
        Public Function GetInfoFaltaApagadaComVencimento(ByVal FKPessoal As Integer, ByVal PKFaltaGreve As Integer, ByVal PKFaltaJustificada As Integer,
                                                         ByVal PKFaltaInjustificada As Integer, ByVal PKDoencaFalta As Integer,
                                                         ByVal PKParentalidadeFalta As Integer, ByVal PKSubsidioRefeicaoFalta As Integer) As List(Of String)
            Dim Info As New List(Of String) From {"", "", ""}

            ' The first non-zero key picks the table and the rest are ignored. For example,
            ' PKFaltaJustificada = 12 with PKDoencaFalta = 40 queries the justified-absence table
            ' for row 12. Negative keys are non-zero too, so they also select a table.
            Dim Tabela As String = "", Chave As String = "", PK As Integer = 0
            If PKFaltaGreve <> 0 Then
                Tabela = Tables.VencimentosBaseFaltasGreve : Chave = VencimentosBaseFaltasGreve.Columns.Pk_VencimentoBaseFaltaGreve : PK = PKFaltaGreve
            ElseIf PKFaltaJustificada <> 0 Then
                Tabela = Tables.VencimentosBaseFaltasJustificada : Chave = VencimentosBaseFaltasJustificada.Columns.Pk_VencimentoBaseFaltaJustificada : PK = PKFaltaJustificada
            ElseIf PKFaltaInjustificada <> 0 Then
                Tabela = Tables.VencimentosBaseFaltasInjustificada : Chave = VencimentosBaseFaltasInjustificada.Columns.Pk_VencimentoBaseFaltaInjustificada : PK = PKFaltaInjustificada
            ElseIf PKDoencaFalta <> 0 Then
                Tabela = Tables.VencimentosDoencaFalta : Chave = VencimentosDoencaFalta.Columns.Pk_VencimentoDoencaFalta : PK = PKDoencaFalta
            ElseIf PKParentalidadeFalta <> 0 Then
                Tabela = Tables.VencimentosParentalidadeFalta : Chave = VencimentosParentalidadeFalta.Columns.Pk_VencimentoParentalidadeFalta : PK = PKParentalidadeFalta
            ElseIf PKSubsidioRefeicaoFalta <> 0 Then
                Tabela = Tables.VencimentosSubsidioRefeicaoFalta : Chave = VencimentosSubsidioRefeicaoFalta.Columns.Pk_VencimentoSubsidioRefeicaoFalta : PK = PKSubsidioRefeicaoFalta
            Else
                ' With all six keys zero, no query runs and the three blanks come back.
                Return Info
            End If

            Dim S As String = "SELECT TOP 1 " & FaltasApagada.DataFaltaColumn.QualifiedName & ", " & Falta.DescrColumn.QualifiedName & ", " &
                FaltasApagada.FuncionarioColumn.QualifiedName & ", " & FaltasApagada.DataApagadaColumn.QualifiedName & " "
            ' Only PK and FKPessoal are bound as parameters. The table and key column names come
            ' from the branch chosen above.
            S &= "FROM " & Tabela & " INNER JOIN " & Tables.FaltasApagada & " ON " & Tabela & ".FK_FaltaFuncionario = " & FaltasApagada.Fk_FaltaFuncionarioColumn.QualifiedName & " "
            ' The left join keeps a deleted absence whose IDFalta matches no Falta row. Descr is
            ' then null, and Info(1) stays blank.
            S &= "LEFT OUTER JOIN " & Tables.Falta & " ON " & FaltasApagada.IDFaltaColumn.QualifiedName & " = " & Falta.Pk_FaltaColumn.QualifiedName & " "
            ' A matching payslip row whose deleted absence belongs to another employee yields no
            ' row, so all three items stay blank.
            S &= "WHERE (" & Tabela & "." & Chave & " = @PK) AND (" & FaltasApagada.Fk_FuncionarioColumn.QualifiedName & " = @FKPessoal) "
            ' With TOP 1, the descending deletion date means that when several deleted rows match,
            ' the most recently deleted one is used.
            S &= "ORDER BY " & FaltasApagada.DataApagadaColumn.QualifiedName & " DESC"
            Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("PK", PK), SQL.Parameter("FKPessoal", FKPessoal))
            If T.Rows.Count = 0 Then Return Info

            Dim R As DataRow = T.Rows(0)
            ' A null absence date leaves Info(0) blank rather than failing in CDate.
            If R("DataFalta") IsNot DBNull.Value Then Info(0) = CDate(R("DataFalta")).To_ddmmyyyy_ZeroPadded
            Info(1) = R.Try(Of String)("Descr", "")
            Info(2) = R.Try(Of String)("Funcionario", "")
            ' Trim drops the joining space when either part is missing. A blank name with a
            ' deletion date gives just the timestamp, and a null deletion date leaves the name
            ' alone.
            If R("DataApagada") IsNot DBNull.Value Then Info(2) = Trim(Info(2) & " " & CDate(R("DataApagada")).To_ddmmyyyyhhmmss)
            Return Info
        End Function

    End Class
End Namespace
