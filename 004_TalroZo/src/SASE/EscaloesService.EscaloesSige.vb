Imports InovarDal
Imports TalroZo.DALDTOsSASE

Namespace SASE
    Partial Public Class EscaloesService

        ''' <summary>
        ''' The SIGE tier that the equivalence table (S_EscaloesSaseSige) gives the SASE tier of that
        ''' abbreviation in that year ("&lt;S/D&gt;" for none); -1 when the year has no such row.
        ''' </summary>
        Public Function DaIDEscalaoSigeTabelaEquivalencia(ByVal IDEscola As Integer, ByVal TipoEscalao As String, ByVal AnoLectivo As Integer) As Integer
            ' The table holds no school column (each school group's SASE database holds its own), so IDEscola narrows nothing.
            Dim dt As DataTable = DALSASE.DB.Select(DALSASE.EscaloesSaseSige.Columns.FK_EscalaoSige).From(DALSASE.EscaloesSaseSige.Schema) _
                .Where(DALSASE.EscaloesSaseSige.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                .And(DALSASE.EscaloesSaseSige.Columns.EscalaoSase).IsEqualTo(TipoEscalao) _
                .ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                If Not IsDBNull(r(0)) Then Return CInt(r(0))
            Next
            Return -1
        End Function

        ''' <summary>
        ''' The bonuses (S_BonificacoesEscaloes) of that tier for that school year, with the year's name.
        ''' </summary>
        Public Function DaValoresBonificacoes(ByVal IDEscalao As Integer, ByVal IDAno As Integer) As List(Of DTOBonificacoesEscaloes)
            Dim lista As New List(Of DTOBonificacoesEscaloes)
            Dim dt As DataTable = DALSASE.DB.Select(DALSASE.BonificacoesEscalo.Columns.Pk_BonificacoesEscaloes, DALSASE.BonificacoesEscalo.Columns.Fk_Bonificacao, DALSASE.BonificacoesEscalo.Columns.Valor) _
                .From(DALSASE.BonificacoesEscalo.Schema) _
                .Where(DALSASE.BonificacoesEscalo.Columns.Fk_Escalao).IsEqualTo(IDEscalao) _
                .And(DALSASE.BonificacoesEscalo.Columns.Fk_Ano).IsEqualTo(IDAno) _
                .ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return lista
            Dim ano As New DALIDENT.NomeAnoEscolar(IDAno)
            Dim nomeAno As String = If(ano.IsNew, "", ano.Designacao)
            For Each r As DataRow In dt.Rows
                lista.Add(New DTOBonificacoesEscaloes(CInt(r(0)), IDEscalao, IDAno, If(IsDBNull(r(1)), 0, CInt(r(1))), nomeAno, If(IsDBNull(r(2)), 0, CDbl(r(2)))))
            Next
            Return lista
        End Function

    End Class
End Namespace
