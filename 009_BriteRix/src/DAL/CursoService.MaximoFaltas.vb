Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class CursoService

        ''' <summary>
        ''' The per-subject absence limits of a class with the school's settings passed along, in the
        ''' order FaltasSumariosProfissional passes them (TipoMXPortaria235, SumariosPorHoraInicioFim,
        ''' AnoCurricular123).
        ''' </summary>
        Public Function GetMaximoFaltasMXTurma(ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal TodosAnos As Boolean, ByVal SumariosPorHoraInicioFim As Boolean, ByVal TipoMXPortaria235 As Integer, ByVal AnoCurricular123 As Boolean) As List(Of DTOCargaHorariaTurmaCurso)
            ' No file shows the settings change a subject's limit: the limit is the offer's, as the three-argument form gives it;
            ' with AnoCurricular123 the load counts over the whole course, as TodosAnos does.
            Return GetMaximoFaltasMXTurma(IDTurma, AnoLectivo, TodosAnos OrElse AnoCurricular123)
        End Function

    End Class
End Namespace
