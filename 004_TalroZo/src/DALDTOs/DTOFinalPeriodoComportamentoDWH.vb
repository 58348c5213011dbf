Namespace DALDTOs
    ''' <summary>
    ''' A behaviour grade given to an enrolment in a subject and class (D_MatriculaComportamentoAluno), as the data
    ''' warehouse loads it; AplicacaoOrigem is the application that recorded it (2 the regular one).
    ''' </summary>
    Public Class DTOFinalPeriodoComportamentoDWH
        Public Property Data As Date
        Public Property Grau As Integer
        Public Property PK_Matricula As Integer
        Public Property PK_Turma As Integer
        Public Property AplicacaoOrigem As Integer
        Public Property PK_Disciplina As Integer
    End Class
End Namespace
