Namespace DALDTOs

    ''' <summary>
    ''' A school of the cluster: its id (D_EscolasAgrupamento) and name.
    ''' </summary>
    Public Class DTOEscola
        Public Property Agrup_ID As Integer
        Public Property Nome As String
    End Class

End Namespace
