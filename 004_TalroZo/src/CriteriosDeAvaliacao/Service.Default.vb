Imports MilaLia.Core.Shared

Namespace CriteriosDeAvaliacao
    Partial Public Class Service

        ''' <summary>
        ''' The default (not yet configured) criteria of a curriculum in the classic model: one empty setup,
        ''' visible and not customised, for each year, subject, option group, subject type and module of the
        ''' curriculum in that school year, as CriteriosV2's GetDisciplinasAnosCurriculo lists them.
        ''' </summary>
        <Obsolete("Usar os critérios em ORM", True)>
        Public Shared Function GetCriteriosCurriculoDefault(idCurriculo As Integer, anoletivo As Integer, numeroDePeriodos As Integer, AplicacaoOrigem As AppItem) As List(Of Models.AnosCriteriosAvaliacao)
            ' numeroDePeriodos is taken and unused: a default setup has no domains, so no period weights to shape.
            Dim toR As New List(Of Models.AnosCriteriosAvaliacao)
            For Each a In CriteriosV2.Service.GetDisciplinasAnosCurriculo(idCurriculo, anoletivo, False, AplicacaoOrigem)
                toR.Add(New Models.AnosCriteriosAvaliacao() With {
                        .IDCurriculo = idCurriculo,
                        .AnoLetivo = anoletivo,
                        .IDAno = a.Fk_Ano,
                        .IDDisciplina = a.Fk_Disciplina,
                        .IDGrupoOpcaoDisciplinar = a.Fk_GrupoOpcaoDisciplinar,
                        .IDTipoDisciplina = a.Fk_TipoDisciplina,
                        .IDModulo = a.FK_Modulo,
                        .Disciplina = a.Disciplina,
                        .Ano = a.Ano,
                        .OrdemAno = a.OrdemAno,
                        .OrdemDisciplina = a.OrdemDisciplina,
                        .AplicacaoOrigem = CInt(AplicacaoOrigem),
                        .Customizado = False,
                        .Visivel = True})
            Next
            Return toR
        End Function

    End Class
End Namespace
