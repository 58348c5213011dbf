' Lists the schools in one school's cluster, each with the teaching levels it offers. The main
' query returns one row per cluster school, ordered by name. For each of those rows, a separate
' query fetches that school's offered levels, so the database is called once more per school.
Imports InovarDal.DALIdent
Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
Partial Public Class EscolaService

    Public Function DaListaEscolasAgrupamento(ByVal IDEscola As Integer) As List(Of DALDTOs.DTOEscolasAgrup)

        Dim listaEscolas As New List(Of DALDTOs.DTOEscolasAgrup)

        ' Every selected column is grouped on, which collapses the repeated rows the two inner
        ' joins create (one per level and time-period row) back to one per cluster school. Because
        ' the joins are inner, a cluster school appears only if it has at least one teaching level
        ' with at least one AnoLectivoTempoLectivo row.
        Dim Dataset = InovarDal.DALIDENT.DB.Select(New Aggregate(EscolasAgrupamento.Pk_EscolaAgrupamentoColumn, "Pk_EscolaAgrupamento", AggregateFunction.GroupBy),
                              New Aggregate(EscolasAgrupamento.Fk_EscolaColumn, "Fk_Escola", AggregateFunction.GroupBy),
                              New Aggregate(EscolasAgrupamento.Fk_EscolaSedeColumn, "Fk_EscolaSede", AggregateFunction.GroupBy),
                              New Aggregate(EscolasAgrupamento.CodigoEscolaColumn, "CodigoEscola", AggregateFunction.GroupBy),
                              New Aggregate(EscolasAgrupamento.NomeEscolaColumn, "NomeEscola", AggregateFunction.GroupBy)) _
              .From(EscolasAgrupamento.Schema) _
              .InnerJoin(EscolasAgrupamentoNivelEnsino.Fk_EscolaAgrupamentoColumn, EscolasAgrupamento.Pk_EscolaAgrupamentoColumn) _
              .InnerJoin(AnoLectivoTempoLectivo.Fk_EscolaAgrupamentoNivelEnsinoColumn, EscolasAgrupamentoNivelEnsino.Pk_EscolasAgrupamentoNivelEnsinoColumn) _
              .Where(EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
              .OrderAsc(EscolasAgrupamento.Columns.NomeEscola).ExecuteDataSet

        For Each dr As DataRow In Dataset.Tables(0).Rows
            ' The cluster school's own id is passed to DaListaNiveisEnsinoEscolaAgrupamento, so
            ' the level list is built per school, inside the loop.
            listaEscolas.Add(New DALDTOs.DTOEscolasAgrup(CInt(dr.Item("PK_EscolaAgrupamento")), CInt(dr.Item("FK_Escola")), CInt(dr.Item("FK_EscolaSede")), CStr(dr.Item("CodigoEscola")), CStr(dr.Item("NomeEscola")), DaListaNiveisEnsinoEscolaAgrupamento(CInt(dr.Item("PK_EscolaAgrupamento")))))
        Next

        Return listaEscolas

    End Function


    Public Function DaListaNiveisEnsinoEscolaAgrupamento(idEscolaAgrupamento As Integer) As List(Of Integer)
        ' Levels whose Oferecido is 0 are left out, and Distinct returns each level id once. A
        ' school with no offered level gets an empty list.
        Return InovarDal.DALIDENT.DB.Select(EscolasAgrupamentoNivelEnsino.Columns.Fk_NivelEnsino) _
                         .From(EscolasAgrupamentoNivelEnsino.Schema) _
                         .Where(EscolasAgrupamentoNivelEnsino.Columns.Fk_EscolaAgrupamento).IsEqualTo(idEscolaAgrupamento) _
                         .And(EscolasAgrupamentoNivelEnsino.Columns.Oferecido).IsNotEqualTo(0) _
                         .ExecuteDataSet.Tables(0).Distinct(Of Integer)(EscolasAgrupamentoNivelEnsino.Columns.Fk_NivelEnsino).ToList()
    End Function

End Class
End Namespace
