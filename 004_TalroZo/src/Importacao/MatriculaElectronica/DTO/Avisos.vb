Namespace Importacao.MatriculaElectronica.DTO
''' <summary>
''' What the validation of an import found: whether to warn the user, and the errors.
''' </summary>
Public Class Avisos
    Public Property Avisa As Boolean
    Public Property Erros As New List(Of String)
End Class
End Namespace
