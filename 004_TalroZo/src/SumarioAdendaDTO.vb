''' <summary>
''' Holds one addendum's data as plain properties, and IsNew is its only logic.
''' </summary>
Public Class SumarioAdendaDTO
    Public Property Id As Integer
    Public Property IdSumario As Integer
    Public Property Aplicacao As Integer
    Public Property KeyAulasConjuntas As String
    Public Property Tipo As TipoAdenda
    Public Property Descricao As String
    Public Property DataLimite As Date
    Public Property ComResolucao As Boolean
    Public Property Encerrada As Boolean

    Public Function IsNew() As Boolean
        ' Any Id of zero or below counts as new, so the default Id of 0 returns True.
        Return Id <= 0
    End Function
End Class
