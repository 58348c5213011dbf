Namespace DALDTOs

    ''' <summary>The first and the last support absence of a student in a subject (filled by alias from an aggregate query).</summary>
    Public Class DTOPrimeiraUltimaFaltaApoio
        Public Property Fk_Aluno As Integer
        Public Property Fk_Disciplina As Integer
        Public Property PrimeiraFalta As Date
        Public Property UltimaFalta As Date
    End Class

End Namespace
