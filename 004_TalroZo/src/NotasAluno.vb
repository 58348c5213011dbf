''' <summary>
''' A student's averages per subject in one period beside the class's and the school year's, as the
''' consultation portal's evolution chart reads them (kept as JSON in EvolucaoAlunoConsulta.dados).
''' The three series line up with Disciplinas by index.
''' </summary>
Public Class NotasAluno

    Public Property Disciplinas As String()
    Public Property DisciplinasAbreviaturas As String()
    Public Property DadosAluno As New Serie
    Public Property DadosTurma As New Serie
    Public Property DadosAno As New Serie

    ''' <summary>
    ''' One named series of averages.
    ''' </summary>
    Public Class Serie
        Public Property Nome As String
        Public Property Medias As Double()
    End Class

End Class
