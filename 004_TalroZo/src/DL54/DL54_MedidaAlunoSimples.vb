' Flat record of one measure attached to a student's process, carrying the measure and category
' descriptions alongside the proposed and decided flags.
Namespace DL54
    Public Class DL54_MedidaAlunoSimples
        Public Property IdProcesso As Integer
        Public Property IdAluno As Integer
        Public Property IdMedida As Integer
        Public Property Descricao As String
        Public Property Ordem As Integer
        Public Property IdCategoria As Integer
        Public Property Decidida As Boolean
        Public Property Proposta As Boolean
        Public Property Categoria As String
        Public Property CategoriaPlural As String
    End Class
End Namespace
