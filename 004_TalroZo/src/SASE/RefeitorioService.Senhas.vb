Imports InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    Partial Public Class RefeitorioService

        ''' <summary>
        ''' The meal tickets of one meal day, one line per user type, level and escalão, with the meals booked
        ''' and their revenue. S_RefeicaoSenha holds no price: the price of a line is the highest price of the
        ''' day's tickets (S_RefeicaoSenhasSige) of the same escalão abbreviation and level, 0 when there are none.
        ''' </summary>
        Public Function GetRefeitorioSenhas(IDRefeicaoDia As Integer, AnoLectivo As Integer) As List(Of DTORefeitorioSenha)
            Dim senhas As DataTable = DB.Select().From(RefeicaoSenha.Schema).
                Where(RefeicaoSenha.Columns.Fk_RefeicaoDia).IsEqualTo(IDRefeicaoDia).
                OrderAsc(RefeicaoSenha.Columns.TipoRegisto, RefeicaoSenha.Columns.NomeEscalao).ExecuteDataSet.Tables(0)

            ' The escalões of that school year, by id, name the SIGE tickets' escalão.
            Dim escaloes As DataTable = DB.Select(Escalo.Columns.Pk_Escalao, Escalo.Columns.Abreviatura).From(Escalo.Schema).
                Where(Escalo.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0)
            Dim nomeEscalao As New Dictionary(Of Integer, String)
            For Each dr As DataRow In escaloes.Rows
                nomeEscalao(dr.Try(Escalo.Columns.Pk_Escalao, 0)) = dr.Try(Escalo.Columns.Abreviatura, "")
            Next

            Dim tickets As DataTable = DB.Select(RefeicaoSenhasSige.Columns.FK_Escalao, RefeicaoSenhasSige.Columns.FK_NivelEnsino, RefeicaoSenhasSige.Columns.PrecoSenha).
                From(RefeicaoSenhasSige.Schema).Where(RefeicaoSenhasSige.Columns.FK_RefeicaoDia).IsEqualTo(IDRefeicaoDia).ExecuteDataSet.Tables(0)
            Dim preco As New Dictionary(Of String, Double)
            For Each dr As DataRow In tickets.Rows
                Dim idEscalao As Integer = dr.Try(RefeicaoSenhasSige.Columns.FK_Escalao, 0)
                Dim chave As String = If(nomeEscalao.ContainsKey(idEscalao), nomeEscalao(idEscalao), "") & "#" & dr.Try(RefeicaoSenhasSige.Columns.FK_NivelEnsino, 0)
                Dim p As Double = dr.Try(RefeicaoSenhasSige.Columns.PrecoSenha, 0.0)
                If Not preco.ContainsKey(chave) OrElse preco(chave) < p Then preco(chave) = p
            Next

            Dim lista As New List(Of DTORefeitorioSenha)
            For Each dr As DataRow In senhas.Rows
                Dim s As New DTORefeitorioSenha With {
                    .Tipo_Registo = dr.Try(RefeicaoSenha.Columns.TipoRegisto, ""),
                    .Nome_Escalao = dr.Try(RefeicaoSenha.Columns.NomeEscalao, ""),
                    .FK_NivelEnsino = dr.Try(RefeicaoSenha.Columns.Fk_NivelEnsino, 0),
                    .Refeicoes_Marcadas = dr.Try(RefeicaoSenha.Columns.RefeicoesMarcadas, 0)}
                Dim chave As String = s.Nome_Escalao & "#" & s.FK_NivelEnsino
                s.Preco_Senha = If(preco.ContainsKey(chave), preco(chave), 0.0)
                s.Receita_Marcadas = Math.Round(s.Preco_Senha * s.Refeicoes_Marcadas, 2)
                lista.Add(s)
            Next
            Return lista
        End Function

    End Class
End Namespace
