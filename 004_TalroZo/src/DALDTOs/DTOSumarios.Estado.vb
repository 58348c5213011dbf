Namespace DALDTOs
    Partial Public Class DTOSumarios
        ''' <summary>The summary's state, a value of Vocacional.SumarioService.SUMARIOS_ESTADO; 0 while none is set.</summary>
        Public Property Estado As Integer
    End Class
End Namespace
