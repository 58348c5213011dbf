Namespace DALDTOs
''' <summary>
''' A reason for justifying absences: its text, whether it is still offered, and whether it is one of
''' the application's own (built-in) reasons, which cannot be deleted.
''' </summary>
Public Class DTOMotivoJustificacaoFalta

    Public Property PK_Motivo As Integer
    Public Property Motivo As String
    Public Property Activo As Boolean
    Public Property Galmelio As Boolean

    ''' <summary>
    ''' An empty reason (key 0), the entry that stands for "no reason".
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(pkMotivo As Integer, motivo As String, activo As Boolean, galmelio As Boolean)
        Me.PK_Motivo = pkMotivo
        Me.Motivo = motivo
        Me.Activo = activo
        Me.Galmelio = galmelio
    End Sub

End Class
End Namespace
