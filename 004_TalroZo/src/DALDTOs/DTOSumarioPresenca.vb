Namespace DALDTOs
    ''' <summary>
    ''' A student's presence in a lesson summary (S_SumarioPresencas); Apagar marks it for deletion on the next save.
    ''' </summary>
    Public Class DTOSumarioPresenca
        Public Property PK_SumarioPresenca As Integer
        Public Property FK_Sumario As Integer
        Public Property FK_Aluno As Integer
        Public Property Apagar As Boolean

        Public Sub New()
        End Sub

        Public Sub New(pkSumarioPresenca As Integer, fkSumario As Integer, fkAluno As Integer)
            Me.PK_SumarioPresenca = pkSumarioPresenca
            Me.FK_Sumario = fkSumario
            Me.FK_Aluno = fkAluno
        End Sub
    End Class
End Namespace
