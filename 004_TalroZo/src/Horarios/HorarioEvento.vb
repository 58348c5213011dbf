' Holds one timetable slot as plain properties: its day, start and end times as text, integer keys
' to teacher, class, school, subject, room and related records, text fields for subject, class and
' room, and the assigned teacher's details.
Namespace Horarios

    Public Class HorarioEvento

        Public Property PK_Horario As Integer
        Public Property Dia As DateTime
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property NumeroTurno As Integer
        Public Property GrupoApoio As String
        Public Property FK_Professor As Integer
        Public Property FK_Turma As Integer
        Public Property FK_Escola As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property FK_ActividadeNaoLectiva As Integer
        Public Property FK_Sala As Integer
        Public Property FK_TipoDisciplina As Integer
        Public Property AplicacaoOrigem As MilaLia.Core.Shared.AppItem
        Public Property AtividadeAberta As Boolean
        Public Property FK_ProfessorActividadeNaoLectiva As Integer
        Public Property IdMatrizCurricular As Integer

        Public Property Disciplina As String
        Public Property Turma As String
        Public Property Sala As String
        Public Property Docente As DocenteInfo
        ''' <summary>
        ''' Teacher details for the slot, covering the period from Inicio to Fim, with an optional
        ''' substitution reason id.
        ''' </summary>
        Public Class DocenteInfo
            Public Property Nome As String
            Public Property NIF As String
            Public Property Inicio As DateTime
            Public Property Fim As DateTime
            Public Property IdMotivoSubstituicao As Integer?

            ''' <summary>
            ''' Joins name, NIF, start and end dates as yyyyMMdd and the reason id with "#". Times
            ''' of day are dropped, so periods that differ only in hour give equal keys.
            ''' </summary>
            Public Function GetKey() As String
                ' A missing reason id leaves the last segment empty, so the key still has five
                ' segments.
                Return String.Join("#", {
                                       Nome,
                                       NIF,
                                       Inicio.ToString("yyyyMMdd"),
                                       Fim.ToString("yyyyMMdd"),
                                       IdMotivoSubstituicao.ToString
                                       })
            End Function
        End Class
    End Class
End Namespace
