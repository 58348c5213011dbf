Namespace DALDTOs

    ''' <summary>
    ''' A student's third-cycle qualification (D_Habilitacoes3Ciclo): the school year of the 9º and the diploma's
    ''' date (dd/MM/yyyy, empty when none).
    ''' </summary>
    Public Class DTOHabilitacoes3Ciclo
        Public Property PK_Habilitacoes3Ciclo As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Curriculo As Integer
        Public Property AnoLectivo9_Ano As String
        Public Property Data_Diploma As String
    End Class

End Namespace
