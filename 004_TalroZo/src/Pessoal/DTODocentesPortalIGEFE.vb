Namespace Pessoal
Public Class DTODocentesPortalIGEFE
    Public Property NIF As String
    Public Property AnoLetivoMaisRecente As Integer

    ''' <summary>
    ''' With this constructor, NIF stays Nothing and AnoLetivoMaisRecente stays 0 until set.
    ''' </summary>
    Public Sub New()
        ' apenas para conseguir fazer CloneMembers no DTO.  Se possível encontrar melhor forma de separar Model/DTO seria o ideal
    End Sub

    Public Sub New(NIF As String, AnoLetivoMaisRecente As Integer)
        Me.NIF = NIF
        Me.AnoLetivoMaisRecente = AnoLetivoMaisRecente
    End Sub
End Class
End Namespace
