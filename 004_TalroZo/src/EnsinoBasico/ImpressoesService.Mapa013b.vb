Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Map 013b for explicit period dates, as the undated overload passes them.
    ''' </summary>
    Public Function ImprimirMapa013b(pkTurma As Integer, periodo As Integer, dataInicio As Date, dataTermo As Date, maxDataSituacaoEF As Date, listaDisciplinas As List(Of DTODisciplina), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, nomeAbreviado As Boolean, preencheAverbamentos As Boolean, MostraCFPauta As Boolean) As DataTable
        ' Rests on ImprimirMapa013bComFaltasTotais, the map 013b builder with these same arguments.
        Return ImprimirMapa013bComFaltasTotais(pkTurma, periodo, dataInicio, dataTermo, maxDataSituacaoEF, listaDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, nomeAbreviado, preencheAverbamentos, MostraCFPauta)
    End Function

End Class
End Namespace
