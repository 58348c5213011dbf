Namespace DALDTOs
    ''' <summary>
    ''' The texts of a support proposal: the teacher's report, the class director's opinion and the
    ''' management's opinion.
    ''' </summary>
    Public Class dtoPropostaApoioDtDiretor
        Public Property descricao As String = ""
        Public Property descricaoDt As String = ""
        Public Property descricaoDiretor As String = ""
    End Class
End Namespace
