Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace Faltas
    ''' <summary>
    ''' What the absence screens of the summaries share: the extended deadline of a lesson and the
    ''' absence records as the screens' DTOs.
    ''' </summary>
    Partial Public Class FaltasHelper

        ''' <summary>
        ''' Whether the lesson (the day of dataAula, from horaInicio to horaTermo) has a new limit for
        ''' this teacher that has not passed yet and lets absences be marked.
        ''' </summary>
        Public Shared Function GetTemNovoLimiteParaSumariosFaltas(idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, idTipoDisciplina As Integer, numeroTurno As Integer,
                                                                  dataAula As Date, horaInicio As String, horaTermo As String, modalidade As ModalidadeDeEnsino) As Boolean
            Dim novoLimite = New NovosLimitesParaSumarioService().GetNovoLimite(idTurma, idDisciplina, numeroTurno, dataAula.Date.AddTime(horaInicio), dataAula.Date.AddTime(horaTermo),
                                                                                idProfessor, idTipoDisciplina, modalidade)
            Return novoLimite IsNot Nothing AndAlso novoLimite.Item1 > Now AndAlso novoLimite.Item2
        End Function

        ''' <summary>
        ''' One DTO per stored absence: its key and its type.
        ''' </summary>
        Public Shared Function GetDTOsFalta(faltas As IEnumerable(Of FaltasService.FaltaMatricula.Falta)) As List(Of DTOAlunoFaltasBase.DTOFalta)
            Return faltas.Select(Function(f) New DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = f.Id, .FK_TipoFalta = f.Id_TipoFalta}).ToList()
        End Function

    End Class
End Namespace
