Imports TalroZo.DTOConsultas

''' <summary>
''' Reads what a renewal request (DTORenovacaoMatricula, 9, 10, 12) implies beyond its own fields.
''' </summary>
Public Class RenovacaoDecorator

    Private ReadOnly _renovacao As AbstractRenovacao

    Public Sub New(ByVal renovacao As AbstractRenovacao)
        _renovacao = renovacao
    End Sub

    ''' <summary>
    ''' The school year (1 to 12) the student moves to when he passes: the one after his class's (AnoTurma, the
    ''' year's number as RenovaMatriculaService fills it); the 12º is the last (a 12º request stays in the 12º,
    ''' as RenovacaoDeMatriculaAlunoLoger.Add writes it).
    ''' </summary>
    Public Function DaAnoSeguinte() As Integer
        Return Math.Min(_renovacao.AnoTurma + 1, 12)
    End Function

End Class
