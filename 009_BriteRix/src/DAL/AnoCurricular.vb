Namespace DAL
    ''' <summary>
    ''' The keys of D_NomeAnoEscolar of the three years of a professional course (Turma.Fk_Ano): a
    ''' class label shows Fk_Ano - 4 as the course year, so 5, 6 and 7 are its 10th, 11th and 12th
    ''' years.
    ''' </summary>
    Public Enum AnoCurricular
        Décimo = 5
        Undécimo = 6
        Décimo_Segundo = 7
    End Enum
End Namespace
