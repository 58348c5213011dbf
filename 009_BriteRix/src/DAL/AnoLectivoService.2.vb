' Returns every start date followed by every end date of the year's events whose type is in the
' given list; callers take Min and Max themselves, and no match gives an empty list.
Namespace DAL
Partial Public Class AnoLectivoService
    Public Function DaDataMinimaMaximaPeriodos(ByVal TipoPeriodoEspecificado As List(Of Integer), ByVal AnoLectivo As Integer) As List(Of Date)

        Dim dt = (From de In DaListaDatasEventosTodosRaiz(AnoLectivo)
                  Where TipoPeriodoEspecificado.Contains(de.fk_TipoEventoAula)
                  Select de.DataInicio).ToList


        dt.AddRange(From de In DaListaDatasEventosTodosRaiz(AnoLectivo)
                   Where TipoPeriodoEspecificado.Contains(de.fk_TipoEventoAula)
                   Select de.DataFim)

        Return dt
    End Function
End Class
End Namespace
