Imports TalroZo.DataWareHouseV2
''' <summary>The grades the warehouse loaders read apart from the regular ones.</summary>
Friend NotInheritable Class DataWareHouseLoaderNotas

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The module grades of the vocational enrolments (in batches) of the school year, by
    ''' enrolment, as DataWareHouseLoaderProfissional reads them.
    ''' </summary>
    Public Shared Function DaNotasProfissional_Modulos(idsMatriculas As List(Of List(Of Integer)), anoLetivo As Integer) As Dictionary(Of Integer, List(Of LoaderHelperDataStructs.NotaDW))
        Return New DataWareHouseLoaderProfissional(anoLetivo, idsMatriculas, False, False, True, Nothing).GetNotasModulosPorMatricula()
    End Function

End Class
