' Holds one row keyed by PK_EstadoCivil; the constructor stores its EstadoCivil argument in
' Descricao and a further text in _DescricaoExtra.
Namespace DALDTOs
    Public Class DTOEstadosCivis

        Public Property PK_EstadoCivil() As Integer

        Public Property Descricao() As String

        Public Property _DescricaoExtra() As String

        Public Sub New(ByVal PKEstadoCivil As Integer, ByVal EstadoCivil As String, ByVal DescricaoExtra As String)
            PK_EstadoCivil = PKEstadoCivil
            Descricao = EstadoCivil
            _DescricaoExtra = DescricaoExtra
        End Sub

    End Class
End Namespace
