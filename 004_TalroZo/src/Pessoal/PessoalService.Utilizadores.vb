Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core

Namespace Pessoal

    Partial Public Class PessoalService

        ''' <summary>The key of the application with this name in the users' database; 0 when there is none.</summary>
        Public Function getPKDaAplicacao(NomeAplicacao As String) As Integer
            Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.BuildConnectionUtilizadores,
                                        "SELECT PK_Aplicacao FROM Aplicacao WHERE Nome = @NomeAplicacao",
                                        SQL.Parameter("NomeAplicacao", NomeAplicacao))

            If Dt.Rows.Count <> 0 AndAlso Not Dt.Rows(0)(0) Is DBNull.Value Then Return Dt.Rows(0)(0)
            Return 0
        End Function

        ''' <summary>
        ''' The keys of the user's profile rows (UtilizadorNoPerfil) in the profiles of the application with
        ''' this name; empty when the user has none there.
        ''' </summary>
        Public Function getPKsUtilizadorNoPerfilDaAplicacao(IDUtilizador As Integer, NomeAplicacao As String) As List(Of Integer)
            Dim StSql As String = "SELECT UtilizadorNoPerfil.PK_UtilizadorNoPerfil "
            StSql += "FROM UtilizadorNoPerfil INNER JOIN "
            StSql += "PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao INNER JOIN "
            StSql += "Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao "
            StSql += "WHERE (UtilizadorNoPerfil.FK_Utilizador = @IDUtilizador) AND (Aplicacao.Nome = @NomeAplicacao)"

            Dim Dt As DataTable = SQL.Q(SubsonicProviderHelpers.BuildConnectionUtilizadores, StSql, SQL.Parameter("IDUtilizador", IDUtilizador), SQL.Parameter("NomeAplicacao", NomeAplicacao))

            Dim Lista As New List(Of Integer)
            For Each Row As DataRow In Dt.Rows
                Lista.Add(CInt(Row(0)))
            Next
            Return Lista
        End Function

        ''' <summary>The staff record (not deleted) linked to this user; 0 when there is none.</summary>
        Public Shared Function DaIDPessoalPeloIDUtilizador(IDUtilizador As Integer) As Integer
            If IDUtilizador = 0 Then Return 0
            Return InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal).
                From(InovarDal.DALPESSOAL.Pessoal.Schema).
                Where(InovarDal.DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).IsEqualTo(IDUtilizador).
                And(InovarDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' True when the user is already linked to another staff record (not deleted) than PKPessoal; the
        ''' conflict is kept in _ConflitosUtilizador for the caller to show.
        ''' </summary>
        Public Function ConflitoUtilizadorNoutraFicha(IDUtilizador As Integer, PKPessoal As Integer, NIF As String) As Boolean
            If IDUtilizador = 0 Then Return False

            Dim Dt As DataTable = InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, InovarDal.DALPESSOAL.Pessoal.Columns.Nome, InovarDal.DALPESSOAL.Pessoal.Columns.Numproc).
                From(InovarDal.DALPESSOAL.Pessoal.Schema).
                Where(InovarDal.DALPESSOAL.Pessoal.Columns.Fk_TabelaUtilizadores).IsEqualTo(IDUtilizador).
                And(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal).IsNotEqualTo(PKPessoal).
                And(InovarDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0).
                ExecuteDataSet().Tables(0)

            If Dt.Rows.Count = 0 Then Return False

            Dim Outra As DataRow = Dt.Rows(0)
            _ConflitosUtilizador.Add("O utilizador " & NIF & " já está associado à ficha do funcionário " & Outra(2).ToString() & " - " & Outra(1).ToString())
            Return True
        End Function

    End Class

End Namespace
