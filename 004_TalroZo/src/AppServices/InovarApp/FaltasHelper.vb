Imports MilaLia.Core.Extensions.Collections

Namespace AppServices.InovarApp

''' <summary>
''' Maps absence percentages and enrolment situations to the warning level shown for absences.
''' </summary>
Public Class FaltasHelper

    ''' <summary>
    ''' No enrolment situation means no warning.
    ''' </summary>
    Public Shared Function GetTipoPercentagemFaltas(situacaoAluno As TalroZo.EnsinoBasico.MatriculasNovoLayoutService.SituacaoDaMatricula, fi As Integer, fj As Integer, fd As Integer, mx As Integer) As Models.TipoPercentagemFaltas
        If situacaoAluno Is Nothing Then
            Return Models.TipoPercentagemFaltas.Nenhum
        End If
        Dim percentagem = EnsinoBasico.FaltasService.ListarPercentagem(fd, fi, fj, mx)

        Return GetTipoPercentagemFaltas(percentagem, situacaoAluno.IdSituacao)

    End Function

    ''' <summary>
    ''' Situation ids 2, 3, 4 and 7 never produce a warning, whatever the percentage.
    ''' </summary>
    Public Shared Function GetTipoPercentagemFaltas(percentagem As Double, idSituacaoMatricula As Integer) As Models.TipoPercentagemFaltas
        'Vê se a situação não tem reflexo na ocultação de limite de faltas (entra na contabilidade de resultados mas não quando ultrapassa os limites)
        If idSituacaoMatricula.IsIn(2, 3, 4, 7) Then
            Return Models.TipoPercentagemFaltas.Nenhum
        End If

        Return GetTipoPercentagemFaltas(percentagem)

    End Function

    ''' <summary>
    ''' 100 or more gives Excedeu, 50 up to below 100 gives MaisMetade, and anything lower gives Nenhum.
    ''' </summary>
    Public Shared Function GetTipoPercentagemFaltas(percentagem As Double) As Models.TipoPercentagemFaltas

        If percentagem >= 50 AndAlso percentagem < 100 Then
            Return Models.TipoPercentagemFaltas.MaisMetade
        ElseIf percentagem >= 100 Then
            Return Models.TipoPercentagemFaltas.Excedeu
        Else
            Return Models.TipoPercentagemFaltas.Nenhum
        End If

    End Function

    ''' <summary>
    ''' Verifica se todas as faltas são justificáveis, ou seja, não estão já justificadas
    ''' e que se adequam a algum tipo de falta (se não é uma falta antiga que não tenha
    ''' tipo de falta associado) 
    ''' </summary>
    Friend Shared Function IsFaltaJustificavel(source As TalroZo.DALDTOs.DTOAlunoFaltas) As Boolean

        ' Every absence item must have FK_TipoFalta = 1. A row with no items counts as
        ' justifiable, because All is true on an empty sequence.
        Return source.Faltas.All(Function(x) x.FK_TipoFalta = 1)
    End Function

End Class

End Namespace
