' Two private checks of ValidadorVencService, each looking at the Vencimento records of one
' school, year and month and returning one DTOValidadorDadosFunc per flagged person.
' Check_DescontosNegativos flags people whose Vencimento rows have a VencimentosDesconto with a
' negative value. Check_DescontosCGAeSS flags people who, in the same period, have a Desconto of
' TipoDesconto 4 and also appear in a subquery of people with TipoDesconto 12. Both queries group
' by person and FonteFinanciamento and keep the lowest Pk_Vencimento as the representative record.
' Both then map the rows the same way, with DBNull fields falling back to defaults.
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core

Namespace Pessoal
Partial Public Class ValidadorVencService


    Private Function Check_DescontosNegativos(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim incons As New List(Of DTOValidadorDadosFunc)
        Dim util As New UtilService

        Dim strSQL As String = ""

        'Descontos negativos.
        strSQL = "SELECT MIN(" + Tables.Vencimento + "." + Vencimento.Columns.Pk_Vencimento + ") AS PK_Vencimento, " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Numproc + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Nome + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Docente + ", " + Vencimento.Columns.FonteFinanciamento + "  "
        strSQL += "FROM " + Tables.Vencimento + " INNER JOIN "
        ' The join with VencimentosDesconto yields one row per desconto, so a Vencimento with
        ' several negative descontos appears several times until GROUP BY collapses it.
        strSQL += Tables.Pessoal + " ON " + Tables.Vencimento + "." + Vencimento.Columns.Fk_Pessoal + " = " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal + " INNER JOIN " + Tables.VencimentosDesconto + " ON " + VencimentosDesconto.Columns.Fk_Vencimento + " = " + Vencimento.Columns.Pk_Vencimento + " "
        ' The < 0 test is applied to each desconto row on its own, not to a per-Vencimento total.
        strSQL += "WHERE (" + Tables.Vencimento + "." + Vencimento.Columns.Fk_Escola + " = @IDEscola) AND (" + Tables.Vencimento + "." + Vencimento.Columns.Ano + " = @Ano) AND (" + Tables.Vencimento + "." + Vencimento.Columns.Mes + " = @Mes) AND (" + VencimentosDesconto.ValorColumn.QualifiedName + " < 0) "
        ' FonteFinanciamento is part of the grouping key. A person with negative descontos on
        ' Vencimento 10 (source 1) and on Vencimentos 11 and 12 (source 2) gives two rows, with
        ' PK_Vencimento 10 and 11.
        strSQL += "GROUP BY " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Numproc + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Nome + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Docente + ", " + Tables.Vencimento + "." + Vencimento.Columns.FonteFinanciamento + " "

        ' The DRow.Item lookups below rely on these result column names. The alias PK_Vencimento
        ' is still found as "Pk_Vencimento" because DataTable column lookup falls back to a
        ' case-insensitive match.
        Dim dadosNegativos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))

        For Each DRow As DataRow In dadosNegativos.Rows
            ' Assigning Nothing to an Integer or Boolean gives 0 or False. Any field that is
            ' DBNull therefore stays 0, False or the empty string.
            Dim PkVenc As Integer = Nothing
            Dim IdPessoal As Integer = Nothing
            Dim Numproc As Integer = Nothing
            Dim Nome As String = ""
            Dim Docente As Boolean = Nothing
            Dim FonteFinanciamento As Integer = 0

            If Not DRow.Item("FonteFinanciamento") Is DBNull.Value Then
                FonteFinanciamento = CType(DRow.Item("FonteFinanciamento"), Integer)
            End If

            If Not DRow.Item("Pk_Vencimento") Is DBNull.Value Then
                PkVenc = CType(DRow.Item("Pk_Vencimento"), Integer)
            End If

            If Not DRow.Item("Pk_Pessoal") Is DBNull.Value Then
                IdPessoal = CType(DRow.Item("Pk_Pessoal"), Integer)
            End If

            If Not DRow.Item("Numproc") Is DBNull.Value Then
                Numproc = CType(DRow.Item("Numproc"), Integer)
            End If

            If Not DRow.Item("Nome") Is DBNull.Value Then
                Nome = CType(DRow.Item("Nome"), String)
            End If

            If Not DRow.Item("Docente") Is DBNull.Value Then
                ' Only a value equal to "S" after trimming marks the person as Docente. Any other
                ' value leaves False.
                If Trim(CType(DRow.Item("Docente"), String)) = "S" Then
                    Docente = True
                End If
            End If

            ' The three zeros fill numeric DTO slots that this check does not compute.
            incons.Add(New DTOValidadorDadosFunc(PkVenc, IdPessoal, Numproc, Nome, Docente, 0, 0, 0, FonteFinanciamento))
        Next

        Return incons
    End Function

    Private Function Check_DescontosCGAeSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOValidadorDadosFunc)
        Dim incons As New List(Of DTOValidadorDadosFunc)
        Dim util As New UtilService

        Dim strSubSQL As String = ""

        'Funcionários com desconto CGA e com desconto SS.
        strSubSQL = "SELECT DISTINCT " + Vencimento.Fk_PessoalColumn.QualifiedName + "  "
        ' The subquery lists, once each through DISTINCT, every Fk_Pessoal with a TipoDesconto 12
        ' desconto in the same school, year and month. It reuses the outer parameter names, so the
        ' same three values serve both queries.
        strSubSQL += "FROM " + Tables.Vencimento + " INNER JOIN "
        strSubSQL += Tables.Pessoal + " ON " + Tables.Vencimento + "." + Vencimento.Columns.Fk_Pessoal + " = " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal + " INNER JOIN " + Tables.VencimentosDesconto + " ON " + VencimentosDesconto.Columns.Fk_Vencimento + " = " + Vencimento.Columns.Pk_Vencimento + " "
        ' Desconto is joined only to reach its TipoDesconto column for filtering.
        strSubSQL += " INNER JOIN " + Tables.Desconto + " ON " + VencimentosDesconto.Columns.Fk_Desconto + " = " + Desconto.Columns.Pk_Desconto + " "
        strSubSQL += "WHERE (" + Tables.Vencimento + "." + Vencimento.Columns.Fk_Escola + " = @IDEscola) AND (" + Tables.Vencimento + "." + Vencimento.Columns.Ano + " = @Ano) AND (" + Tables.Vencimento + "." + Vencimento.Columns.Mes + " = @Mes) AND (" + Desconto.TipoDescontoColumn.QualifiedName + " = 12) "

        Dim strSQL As String = "SELECT MIN(" + Tables.Vencimento + "." + Vencimento.Columns.Pk_Vencimento + ") AS PK_Vencimento, " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Numproc + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Nome + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Docente + ", " + Vencimento.Columns.FonteFinanciamento + "  "
        strSQL += "FROM " + Tables.Vencimento + " INNER JOIN "
        strSQL += Tables.Pessoal + " ON " + Tables.Vencimento + "." + Vencimento.Columns.Fk_Pessoal + " = " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal + " INNER JOIN " + Tables.VencimentosDesconto + " ON " + VencimentosDesconto.Columns.Fk_Vencimento + " = " + Vencimento.Columns.Pk_Vencimento + " "
        strSQL += " INNER JOIN " + Tables.Desconto + " ON " + VencimentosDesconto.Columns.Fk_Desconto + " = " + Desconto.Columns.Pk_Desconto + " "
        strSQL += "WHERE (" + Tables.Vencimento + "." + Vencimento.Columns.Fk_Escola + " = @IDEscola) AND (" + Tables.Vencimento + "." + Vencimento.Columns.Ano + " = @Ano) AND (" + Tables.Vencimento + "." + Vencimento.Columns.Mes + " = @Mes) AND (" + Desconto.TipoDescontoColumn.QualifiedName + " = 4) "
        ' The IN test only requires both desconto types for the same person in that period. The
        ' two types may sit on different Vencimento rows, and the rows reported here are those
        ' carrying type 4.
        strSQL += "AND (" + Vencimento.Fk_PessoalColumn.QualifiedName + " IN (" + strSubSQL + ")) "
        ' Grouping matches the first check, giving one row per person and FonteFinanciamento with
        ' the minimum Pk_Vencimento.
        strSQL += "GROUP BY " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Numproc + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Nome + ", " + Tables.Pessoal + "." + InovarDal.DALPESSOAL.Pessoal.Columns.Docente + ", " + Tables.Vencimento + "." + Vencimento.Columns.FonteFinanciamento + " "

        Dim dadosSemCGA As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter(Of Integer)("IDEscola", IDEscola), SQL.Parameter(Of Integer)("Ano", Ano), SQL.Parameter(Of Integer)("Mes", Mes))

        ' This mapping mirrors the loop in Check_DescontosNegativos, so both checks produce DTOs
        ' of the same shape with the same DBNull defaults.
        For Each DRow As DataRow In dadosSemCGA.Rows
            Dim PkVenc As Integer = Nothing
            Dim IdPessoal As Integer = Nothing
            Dim Numproc As Integer = Nothing
            Dim Nome As String = ""
            Dim Docente As Boolean = Nothing
            Dim FonteFinanciamento As Integer = 0

            If Not DRow.Item("FonteFinanciamento") Is DBNull.Value Then
                FonteFinanciamento = CType(DRow.Item("FonteFinanciamento"), Integer)
            End If

            If Not DRow.Item("Pk_Vencimento") Is DBNull.Value Then
                PkVenc = CType(DRow.Item("Pk_Vencimento"), Integer)
            End If

            If Not DRow.Item("Pk_Pessoal") Is DBNull.Value Then
                IdPessoal = CType(DRow.Item("Pk_Pessoal"), Integer)
            End If

            If Not DRow.Item("Numproc") Is DBNull.Value Then
                Numproc = CType(DRow.Item("Numproc"), Integer)
            End If

            If Not DRow.Item("Nome") Is DBNull.Value Then
                Nome = CType(DRow.Item("Nome"), String)
            End If

            If Not DRow.Item("Docente") Is DBNull.Value Then
                If Trim(CType(DRow.Item("Docente"), String)) = "S" Then
                    Docente = True
                End If
            End If

            ' As in the first check, the numeric slots are left at 0 and only identity, Docente
            ' and funding source are filled.
            incons.Add(New DTOValidadorDadosFunc(PkVenc, IdPessoal, Numproc, Nome, Docente, 0, 0, 0, FonteFinanciamento))
        Next

        Return incons
    End Function
End Class
End Namespace
