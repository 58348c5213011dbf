' Holds one record's fields as plain auto-implemented properties with no validation; Partial lets
' another file of the same namespace add members to this class.
Imports TalroZo.GLOBAL_.DALDTOs

Namespace GLOBAL_.DALDTOsProfissional
Partial Public Class DTOActas
    Public Property idActa() As Integer
    Public Property Data() As Date
    Public Property Hora() As String
    ''' <summary>
    ''' Both lists start as Nothing, so callers must assign a list before adding items.
    ''' </summary>
    Public Property Constituintes As List(Of DALDTOs.DTOElemento)
    Public Property OrdemTrabalhos() As List(Of DALDTOs.DTOTrabalho)
    Public Property idPresidente() As Integer
    Public Property idSecretario() As Integer
    Public Property NomePresidente() As String
    Public Property NomeSecretario() As String
    Public Property TextoActa() As String
    Public Property ActaBloqueada() As Boolean
    Public Property TemAnexos() As Boolean
    ''' <summary>
    ''' With no modifier, a class property defaults to Public, matching the others.
    ''' </summary>
    Property idReuniao As Integer
    Public Property _NomeSala As String
    Public Property Numero As String
End Class
End Namespace
