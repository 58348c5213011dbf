Namespace DAL
    ''' <summary>A state of a file exchange: its code and the text shown for it.</summary>
    Partial Public Class Estado

        Public ReadOnly Property Codigo As String
        Public ReadOnly Property Descricao As String

        Private Sub New(ByVal Codigo As String, ByVal Descricao As String)
            Me.Codigo = Codigo
            Me.Descricao = Descricao
        End Sub

        Public Overrides Function ToString() As String
            Return Descricao
        End Function

    End Class
End Namespace
