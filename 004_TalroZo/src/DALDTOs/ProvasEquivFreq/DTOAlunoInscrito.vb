Namespace DALDTOs.ProvasEquivFreq
    ''' <summary>A student registered for an equivalence-to-attendance exam.</summary>
    Public Class DTOAlunoInscrito
        Public Property FK_Aluno As Integer
        Public Property NumeroProcesso As Integer
        Public Property Nome As String
        Public Property FK_Turma As Integer
    End Class
End Namespace
