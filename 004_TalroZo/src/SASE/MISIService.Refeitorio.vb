Imports InovarDal
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions.Data

Namespace SASE
    Partial Public Class MISIService

        ''' <summary>
        ''' The cycle of a SASE year code, as PreencheTabelaSS10 groups them: 0 pre-school (codes below 5),
        ''' 1 first cycle (5 to 8), 2 second (9, 10), 3 third (11 to 13), 4 secondary (the rest).
        ''' </summary>
        Public Shared Function CicloDoAno(ByVal FkAno As Integer) As Integer
            Select Case FkAno
                Case Is < 5 : Return 0
                Case 5 To 8 : Return 1
                Case 9, 10 : Return 2
                Case 11 To 13 : Return 3
                Case Else : Return 4
            End Select
        End Function

        ''' <summary>
        ''' The school year's applications of the grouping's classes (regular classes whose school is the grouping,
        ''' vocational classes of the grouping), counted by cycle and family-allowance bracket (0 when the tier has
        ''' none). Regular applications count only when the school uses the students' program, vocational ones only
        ''' when it uses the vocational one.
        ''' </summary>
        Public Function GetListaAlunosPorCicloEscalao(ByVal AnoLectivo As Integer, ByVal UsaAlunos As Boolean, ByVal UsaProfissional As Boolean, ByVal IDEscolaAgrupamento As Integer) As List(Of DTONumAlunos)
            Dim turmas As New HashSet(Of Integer)
            If UsaAlunos Then
                turmas.UnionWith(DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma).From(DALENSINOBASICO.Turma.Schema).
                    Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).IsEqualTo(IDEscolaAgrupamento).
                    And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0).Distinct(DALENSINOBASICO.Turma.Columns.Pk_Turma))
            End If
            If UsaProfissional Then
                turmas.UnionWith(BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma).From(BriteRix.DAL.Turma.Schema).
                    Where(BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento).IsEqualTo(IDEscolaAgrupamento).
                    And(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0).Distinct(BriteRix.DAL.Turma.Columns.Pk_Turma))
            End If
            Dim lista As New List(Of DTONumAlunos)
            If turmas.Count = 0 Then Return lista

            Dim difAF = New EscaloesService().GetDicionarioAbonoFamiliaListaIdsEscaloes(AnoLectivo)
            Dim dt As DataTable = DB.Select(Candidatura.Columns.Fk_Ano, Candidatura.Columns.Fk_Escalao, Candidatura.Columns.MatriculaGalmelioProfissional).
                From(Candidatura.Schema).Where(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                And(Candidatura.Columns.Fk_Turma).In(turmas.ToList).ExecuteDataSet.Tables(0)
            Dim contagem As New SortedDictionary(Of Tuple(Of Integer, Integer), Integer)
            For Each r As DataRow In dt.Rows
                Dim pro As Boolean = r.Try(Candidatura.Columns.MatriculaGalmelioProfissional, False)
                If (pro AndAlso Not UsaProfissional) OrElse (Not pro AndAlso Not UsaAlunos) Then Continue For
                Dim idEscalao As Integer = r.Try(Candidatura.Columns.Fk_Escalao, 0)
                Dim escalao As Integer = difAF.Where(Function(kv) kv.Value.Contains(idEscalao)).Select(Function(kv) kv.Key).FirstOrDefault
                Dim chave = Tuple.Create(CicloDoAno(r.Try(Candidatura.Columns.Fk_Ano, 0)), escalao)
                contagem(chave) = If(contagem.ContainsKey(chave), contagem(chave), 0) + 1
            Next
            For Each kv In contagem
                lista.Add(New DTONumAlunos(kv.Value, kv.Key.Item1, kv.Key.Item2))
            Next
            Return lista
        End Function

        ''' <summary>
        ''' The grouping's light meals of the month (the days of its meal record whose meal type's name says
        ''' "ligeira"), grouped by ticket price: per price, its opening days and the tickets by level and tier.
        ''' The month belongs to the school year's first civil year from September on, to the second before.
        ''' </summary>
        Public Function GetRefeicoesLigeiras(ByVal IDEscolaAgrupamento As Integer, ByVal AnoLectivo As Integer, ByVal Mes As Integer) As List(Of DTORefeicaoDiasFunctionamentoPreco)
            Dim lista As New List(Of DTORefeicaoDiasFunctionamentoPreco)
            Dim anoCivil As Integer = If(Mes >= 9, AnoLectivo, AnoLectivo + 1)
            Dim refeicaoMes As Refeicao = DB.Select().From(Refeicao.Schema).Where(Refeicao.Columns.AnoCivil).IsEqualTo(anoCivil).
                And(Refeicao.Columns.Mes).IsEqualTo(Mes).And(Refeicao.Columns.Fk_EscolaAgrupamento).IsEqualTo(IDEscolaAgrupamento).ExecuteSingle(Of Refeicao)()
            If refeicaoMes Is Nothing Then Return lista

            Dim ligeiras As New HashSet(Of Integer)
            For Each r As DataRow In DB.Select(TipoRefeicao.Columns.Pk_TipoRefeicao, TipoRefeicao.Columns.NomeTipoRefeicao).From(TipoRefeicao.Schema).ExecuteDataSet.Tables(0).Rows
                If r.Try(TipoRefeicao.Columns.NomeTipoRefeicao, "").IndexOf("ligeir", StringComparison.OrdinalIgnoreCase) >= 0 Then ligeiras.Add(r.Try(TipoRefeicao.Columns.Pk_TipoRefeicao, 0))
            Next
            If ligeiras.Count = 0 Then Return lista

            Dim dias = (New RefeicaoDiumCollection()).Where(RefeicaoDium.Columns.Fk_Refeicao, refeicaoMes.Pk_Refeicao).Load().GetList().
                Where(Function(d) ligeiras.Contains(d.Fk_TipoRefeicao)).ToList
            If dias.Count = 0 Then Return lista
            Dim diaDe = dias.ToDictionary(Function(d) d.Pk_RefeicaoDia, Function(d) d.DiaRefeicao.Date)

            Dim senhas As DataTable = DB.Select(RefeicaoSenhasSige.Columns.FK_RefeicaoDia, RefeicaoSenhasSige.Columns.FK_NivelEnsino, RefeicaoSenhasSige.Columns.FK_Escalao, RefeicaoSenhasSige.Columns.PrecoSenha).
                From(RefeicaoSenhasSige.Schema).Where(RefeicaoSenhasSige.Columns.FK_RefeicaoDia).In(diaDe.Keys.ToList).ExecuteDataSet.Tables(0)
            For Each grupo In senhas.Rows.Cast(Of DataRow).GroupBy(Function(r) r.Try(RefeicaoSenhasSige.Columns.PrecoSenha, 0.0)).OrderBy(Function(g) g.Key)
                Dim nDias As Integer = grupo.Select(Function(r) diaDe(r.Try(RefeicaoSenhasSige.Columns.FK_RefeicaoDia, 0))).Distinct.Count
                Dim refeicoes = grupo.GroupBy(Function(r) Tuple.Create(r.Try(RefeicaoSenhasSige.Columns.FK_NivelEnsino, 0), r.Try(RefeicaoSenhasSige.Columns.FK_Escalao, 0))).
                    Select(Function(g) New DTORefeicao(g.Key.Item1, g.Key.Item2, g.Count)).ToList
                lista.Add(New DTORefeicaoDiasFunctionamentoPreco(nDias, grupo.Key, refeicoes))
            Next
            Return lista
        End Function

        ''' <summary>
        ''' The code a grouping's canteen is exported under: its MISI code, else its own school code, cut to the
        ''' given length.
        ''' </summary>
        Public Function GetCodigoEscolasMISIExportacao(ByVal CodigoEscolaMISI As String, ByVal Tamanho As Integer, ByVal IDEscolaAgrupamento As Integer, ByVal AnoEconomico As Integer, ByVal Mes As Integer) As String
            Dim codigo As String = If(CodigoEscolaMISI, "").Trim
            If codigo = "" Then
                Dim ag As New DALIDENT.EscolasAgrupamento(IDEscolaAgrupamento)
                If Not ag.IsNew Then codigo = If(ag.CodigoEscola, "").Trim
            End If
            Return If(codigo.Length > Tamanho, codigo.Substring(0, Tamanho), codigo)
        End Function

    End Class
End Namespace
