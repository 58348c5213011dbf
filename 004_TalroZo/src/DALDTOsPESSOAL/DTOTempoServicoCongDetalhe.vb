Namespace DALDTOsPESSOAL
''' <summary>
''' One period behind a frozen-service-time total.
''' </summary>
Public Class DTOTempoServicoCongDetalhe


End Class

End Namespace
