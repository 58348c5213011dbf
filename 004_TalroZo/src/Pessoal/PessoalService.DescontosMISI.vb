Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The staff records' deduction numbers the MISI staff export reads, and the link of a teacher's login to a staff record.</summary>
Partial Public Class PessoalService

    ''' <summary>Every person's CGA deduction record (by the person's key), as DevDcInformacaoDescontosSegSocialPessoal does for Social Security.</summary>
    Public Function DevDcInformacaoDescontosCGAPessoal() As Dictionary(Of Integer, DTOPessoalDescontos)
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT DISTINCT " & Tables.PessoalDesconto & "." & PessoalDesconto.Columns.Fk_Pessoal & " AS FK FROM " & Tables.PessoalDesconto & " INNER JOIN " & Tables.Desconto & " ON " &
                                   Tables.Desconto & "." & Desconto.Columns.Pk_Desconto & " = " & Tables.PessoalDesconto & "." & PessoalDesconto.Columns.Fk_Desconto & " WHERE (" & Tables.Desconto & "." & Desconto.Columns.TipoDesconto & " = 4)")
        Dim D As New Dictionary(Of Integer, DTOPessoalDescontos)
        For Each R As DataRow In T.Rows
            Dim FK As Integer = R.Try("FK", 0)
            Dim CGA As DTOPessoalDescontos = DaListaPessoalDescontos(FK, False).FirstOrDefault(Function(x) x.Tipo_Desconto = 4)
            If CGA IsNot Nothing Then D(FK) = CGA
        Next
        Return D
    End Function

    ''' <summary>
    ''' The key of the religious fund's deduction, read from the deductions table by its name (the MISI
    ''' export's CaixaReligiosa column names it); 0 when the school has none.
    ''' </summary>
    Public Function DevIdDescontoCaixaReligiosa() As Integer
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT TOP 1 " & Desconto.Columns.Pk_Desconto & " FROM " & Tables.Desconto & " WHERE (" & Desconto.Columns.DescontoX & " LIKE @Nome) OR (" & Desconto.Columns.Descricao & " LIKE @Nome) ORDER BY " & Desconto.Columns.Pk_Desconto,
                                   SQL.Parameter("Nome", "%Religios%"))
        If T.Rows.Count = 0 Then Return 0
        Return T.Rows(0).Try(Desconto.Columns.Pk_Desconto, 0)
    End Function

    ''' <summary>Every beneficiary number of the staff's deductions, keyed "person key#deduction key" (e.g. "42#7").</summary>
    Public Function DevDcDescontosNumBenef() As Dictionary(Of String, String)
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT " & PessoalDesconto.Columns.Fk_Pessoal & " AS FK, " & PessoalDesconto.Columns.Fk_Desconto & " AS FKD, MAX(" & PessoalDesconto.Columns.NumBeneficiario & ") AS Numero FROM " & Tables.PessoalDesconto &
                                   " GROUP BY " & PessoalDesconto.Columns.Fk_Pessoal & ", " & PessoalDesconto.Columns.Fk_Desconto)
        Dim D As New Dictionary(Of String, String)
        For Each R As DataRow In T.Rows
            D(CStr(R.Try("FK", 0)) & "#" & CStr(R.Try("FKD", 0))) = R.Try("Numero", "")
        Next
        Return D
    End Function

    ''' <summary>
    ''' Links the teacher's login to the staff record and gives it the staff application's profile (Docente or
    ''' Não Docente), as SavePessoalComoUtilizador does for a login it finds. False when no login is given, logins
    ''' can't be edited, the staff record does not exist, or the login belongs to another staff record.
    ''' AtualizaPerfil adds the profile; False leaves the profiles as they are.
    ''' </summary>
    Public Function AssociarUtilizadorAoDocenteFuncionario(ByVal FKUtilizador As Integer, ByVal PKPessoal As Integer, ByVal Docente As Boolean, ByVal AtualizaPerfil As Boolean, ByVal LogUtilizadorIP As String) As Boolean
        If FKUtilizador = 0 OrElse Not CanEditCredentials() Then Return False
        Dim oPessoal As New DALPESSOAL.Pessoal(PKPessoal)
        If oPessoal.IsNew Then Return False
        If ConflitoUtilizadorNoutraFicha(FKUtilizador, PKPessoal, CStr(oPessoal.Cf)) Then Return False

        If AtualizaPerfil Then
            Dim IDAplicacaoGestPessoal As Integer = getPKDaAplicacao("GestPessoalAcores")
            Dim IDPerfil As Integer = getPKPerfilDaAplicacao(IDAplicacaoGestPessoal, If(Docente, "Docente", "Não Docente"))
            If IDPerfil <> 0 AndAlso Not VerificaUtilizadorDoPerfil(FKUtilizador, IDPerfil) Then
                SQL.X(BdItem.Administration, "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao, PodeApagar) VALUES (@PKUtil, @IDPerfil, 1)",
                      SQL.Parameter("PKUtil", FKUtilizador), SQL.Parameter("IDPerfil", IDPerfil))
            End If
        End If

        oPessoal.Fk_TabelaUtilizadores = FKUtilizador
        oPessoal.Save(LogUtilizadorIP)
        Return True
    End Function

End Class
End Namespace
