' Pairs a modality code, such as those in Modalidade, with its description.
Namespace API.PortalMatriculas.Models
Public Class ModalidadeParaImportacao

    Property Modalidade As String

    Property Descricao As String

End Class
End Namespace
