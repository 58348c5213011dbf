Namespace EnsinoBasico
    ''' <summary>
    ''' A class's place in the meeting scheduling, kept as a list under the keys
    ''' RestricoesBlocosTurmaRegular / RestricoesBlocosTurmaProfissional of NewModelPersistence
    ''' (EscalonarReunioesService reads them): a class with Ativo False is left out of the
    ''' scheduling.
    ''' </summary>
    Public Class RestricoesBlocosTurma
        Public Property IDTurma As Integer
        Public Property Ativo As Boolean = True
    End Class
End Namespace
