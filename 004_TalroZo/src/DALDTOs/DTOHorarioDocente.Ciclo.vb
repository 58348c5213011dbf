Namespace DALDTOs
    Partial Public Class DTOHorarioDocente
        ''' <summary>The school year (AnoLectivo) the entry belongs to; 0 when it belongs to none (older records).</summary>
        Public Property FK_CicloAnoLetivo As Integer
    End Class
End Namespace
