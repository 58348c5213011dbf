Namespace SubLegenda
    ''' <summary>
    ''' One entry of a legend: a code and what it means.
    ''' </summary>
    Public Class Legenda
        Public Property Id As String
        Public Property Descricao As String

        Public Sub New(id As String, descricao As String)
            Me.Id = id
            Me.Descricao = descricao
        End Sub
    End Class
End Namespace
