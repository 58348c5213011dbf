Imports TalroZo.EnsinoBasico
Imports TalroZo.Profissional

Public Class RegistoDiarioService

    ''' <summary>
    ''' Verifica se algum ano da turma pode usar o registo diário.
    ''' </summary>
    ''' <param name="idTurma">Turma</param>
    ''' <returns>True/False</returns>
    ''' <remarks>Regra válida para Pre/Creche/Pre_Angola</remarks>
    Public Shared Function PodeUsar(idTurma As Integer) As Boolean
        ' The result maps each level to whether the class has a year at that level.
        Dim anoService = New EnsinoBasico.TurmaServiceNovoLayout
        Dim nivelDaTurma = anoService.VerificaAnoTurmaPelaTurma(idTurma)

        Return PodeUsar(nivelDaTurma)
    End Function

    ''' <summary>
    ''' Verifica se algum ano da turma pode usar o registo diário.
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks>Regra válida para Pre/Creche/Pre_Angola</remarks>
    Public Shared Function PodeUsar(nivelDaTurma As Dictionary(Of NivelEnsino, Boolean)) As Boolean
        ' True when any of Pre, Creche or Pre_Angola is true. The indexer throws
        ' KeyNotFoundException if any of the three keys is missing.
        Return nivelDaTurma(NivelEnsino.Pre) OrElse nivelDaTurma(NivelEnsino.Creche) OrElse nivelDaTurma(NivelEnsino.Pre_Angola)
    End Function

End Class
