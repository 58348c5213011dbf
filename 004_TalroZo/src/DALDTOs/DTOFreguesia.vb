Namespace DALDTOs
''' <summary>
''' A parish of the ministry's list (freguesias_misi): its key, code and name.
''' </summary>
Public Class DTOFreguesia

    Public Property PK_Freguesia As Integer
    Public Property Codigo As String
    Public Property Freguesia As String

    Public Sub New(pkFreguesia As Integer, codigo As String, freguesia As String)
        Me.PK_Freguesia = pkFreguesia
        Me.Codigo = codigo
        Me.Freguesia = freguesia
    End Sub

End Class
End Namespace
