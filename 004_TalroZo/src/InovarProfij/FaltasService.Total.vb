Namespace InovarProfij
    Partial Public Class FaltasService

        ''' <summary>
        ''' The module absences of the enrolments by kind, module and option group between the dates, every kind
        ''' counted (DaListaNumeroFaltasModulos without soFIeFJ), under the names the vocational report (mapa 056)
        ''' gives. dadosTotal asks for stored totals to be merged in; the modules keep none, so both values count
        ''' the absences alone.
        ''' </summary>
        Public Function DaListaNumeroFaltasModulos(MatriculasList As IEnumerable(Of Integer), dataInicio As Date, dataFim As Date, idsDisciplinas As IEnumerable(Of Integer), dadosTotal As Boolean) As DataTable
            Return DaListaNumeroFaltasModulos(MatriculasList.ToList(), dataInicio, dataFim, idsDisciplinas, False)
        End Function

    End Class
End Namespace
