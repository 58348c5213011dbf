' Carries one renewal log entry (an integer IdRenovacao, a Codigo string and an optional
' CreatedOn), filled by the full constructor or left at defaults by the empty one.
Namespace DALDTOs
Public Class DTORenovacaoMatriculaLog
    Public Sub New(idRenovacao As Integer, codigo As String, createdOn As Nullable(Of DateTime))
        Me.IdRenovacao = idRenovacao
        Me.Codigo = codigo
        Me.CreatedOn = createdOn
    End Sub

    Public Sub New()

    End Sub

    Property IdRenovacao As Integer
    Property Codigo As String
    Property CreatedOn As Nullable(Of DateTime)
End Class
End Namespace
