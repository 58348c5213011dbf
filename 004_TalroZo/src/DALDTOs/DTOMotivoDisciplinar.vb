Namespace DALDTOs
    ''' <summary>
    ''' A school's reason for a disciplinary action (DALIDENT.MotivoDisciplinar, read by column name).
    ''' </summary>
    Public Class DTOMotivoDisciplinar
        Public Property PK_MotivoDisciplinar As Integer
        Public Property Codigo As String
        Public Property Descricao As String
    End Class

    ''' <summary>
    ''' A school's disciplinary measure (DALIDENT.PenaDisciplinar, read by column name).
    ''' </summary>
    Public Class DTOPenaDisciplinar
        Public Property PK_PenaDisciplinar As Integer
        Public Property Codigo As String
        Public Property Descricao As String
    End Class
End Namespace
