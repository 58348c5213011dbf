Namespace DALENSINOBASICO
''' <summary>
''' Values of FK_SituacaoMatricula (D_SituacaoMatricula keys) that callers compare against.
''' </summary>
Public Enum SituacoesMatricula
    Anulada = 2
    Transferido = 3
    ' Printed as "EF" (excluded for absences).
    EncarregadoEducao = 4
End Enum

Public Enum SituacaoMatricula
    Tranferido = 3
End Enum
End Namespace
