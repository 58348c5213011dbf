Namespace DALDTOs
''' <summary>
''' A descriptor's link to one school year (AnosDescritores), with its state there (1: active).
''' </summary>
Public Class DtoAnosDescritores

    Public Property idAnosDescritor As Integer
    Public Property estado As Integer
    Public Property idAnoNome As Integer
    Public Property idDescritor As Integer

    Public Sub New(idAnosDescritor As Integer, estado As Integer, idAnoNome As Integer, idDescritor As Integer)
        Me.idAnosDescritor = idAnosDescritor
        Me.estado = estado
        Me.idAnoNome = idAnoNome
        Me.idDescritor = idDescritor
    End Sub

End Class
End Namespace
