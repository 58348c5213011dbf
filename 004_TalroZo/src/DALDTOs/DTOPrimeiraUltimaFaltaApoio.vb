Namespace DALDTOs
    ''' <summary>
    ''' The first and the last absence date of a student in a discipline's individual support
    ''' (filled by ExecuteTypedList from the grouped SumarioFaltaApoioIndividual rows).
    ''' </summary>
    Public Class DTOPrimeiraUltimaFaltaApoio
        Public Property Fk_Aluno As Integer
        Public Property Fk_Disciplina As Integer
        Public Property PrimeiraFalta As Date
        Public Property UltimaFalta As Date
    End Class
End Namespace
