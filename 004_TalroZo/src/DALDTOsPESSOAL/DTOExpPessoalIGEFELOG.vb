Namespace DALDTOsPESSOAL
''' <summary>
''' One entry of an IGeFE staff export's log.
''' </summary>
Public Class DTOExpPessoalIGEFELOG


End Class

End Namespace
