' Holds a log title and description, both fixed once the constructor sets them.
Namespace DALDTOs
Public Class DTOLog
    Public ReadOnly Property Titulo As String
    Public ReadOnly Property Descricao As String

    Public Sub New(titulo As String, descricao As String)
        Me.Titulo = titulo
        Me.Descricao = descricao
    End Sub
End Class
End Namespace
