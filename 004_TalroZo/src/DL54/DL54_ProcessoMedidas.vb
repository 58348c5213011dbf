' Links one measure to a process, marking whether it was proposed and whether it was decided, with
' its justification, order, description and category id.
Namespace DL54
    Public Class DL54_ProcessoMedidas

        Public Property Id As Integer
        Public Property IdProcesso As Integer
        Public Property Proposta As Boolean
        Public Property Decidida As Boolean
        Public Property IdMedida As Integer
        Public Property Fundamentacao As String
        Public Property Ordem As Integer
        Public Property Descricao As String
        Public Property IdCategoria As Integer

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets only the linking ids and the two flags; Id stays 0, and the description,
        ''' justification, order and category stay unset until they are filled separately.
        ''' </summary>
        Public Sub New(idProcesso As Integer, proposta As Boolean, decidida As Boolean, idMedida As Integer)
            Me.IdProcesso = idProcesso
            Me.Proposta = proposta
            Me.Decidida = decidida
            Me.IdMedida = idMedida
        End Sub
    End Class
End Namespace
