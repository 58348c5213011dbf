Namespace DALDTOs
    ''' <summary>
    ''' A clause of the FCT (or PAP) regulation of the school.
    ''' </summary>
    Public Class DTORegulamentoFCT

        Public Property PK_Regulamento As Integer
        Public Property Clausula As String
        Public Property Titulo As String
        Public Property Descricao As String

        Public Sub New(ByVal PK_Regulamento As Integer, ByVal Clausula As String, ByVal Titulo As String, ByVal Descricao As String)
            Me.PK_Regulamento = PK_Regulamento
            Me.Clausula = Clausula
            Me.Titulo = Titulo
            Me.Descricao = Descricao
        End Sub

    End Class
End Namespace
