' Describes périodos (épocas). DtoEpocas carries a key, date, description and a Boolean state,
' while DtoEpocasRelatorios carries just an id, date and description for reports.
Imports SubSonic
Imports SubSonic.Utilities

Namespace DALDTOs

Public Class DtoEpocas

    Public Property PK_Epoca() As Integer
    Public Property Data() As Date
    Public Property Descricao() As String
    Public Property Estado() As Boolean

    Public Sub New(pkEpoca As Integer, data As Date, descricao As String, estado As Boolean)
        Me.PK_Epoca = pkEpoca
        Me.Data = data
        Me.Descricao = descricao
        Me.Estado = estado
    End Sub
End Class

Public Class DtoEpocasRelatorios
    ''' <summary>
    ''' Members declared without an access modifier, like these, are Public by default inside a
    ''' class.
    ''' </summary>
    Property idEpoca As Integer
    Property data As Date
    Property descricao As String

    Sub New(idEpoca As Integer, data As Date, descricao As String)
        Me.idEpoca = idEpoca
        Me.data = data
        Me.descricao = descricao
    End Sub
End Class
End Namespace
