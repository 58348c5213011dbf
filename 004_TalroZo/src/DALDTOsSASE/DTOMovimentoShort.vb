Namespace DALDTOsSASE
''' <summary>
''' A movement listed in a management account (DTOContaGerencia).
''' </summary>
Public Class DTOMovimentoShort
End Class
End Namespace
