Namespace DALDTOs
    Partial Public Class DTOHabilitacoesSecundarioNotasComCores
        ''' <summary>
        ''' The year key (EnumAnosEscolares) of the row's subject: the earliest year of the
        ''' student's enrolment lines in that subject, 0 when the student has none. Set by
        ''' AlunoService.DaHabilitacoesSecundario.
        ''' </summary>
        Public Property Fk_Ano As Integer
    End Class
End Namespace
