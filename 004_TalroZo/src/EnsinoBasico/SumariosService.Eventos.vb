Imports MilaLia.Core.Extensions

Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' A lesson slot of the regular subsystem that still lacks a finished summary (Estado tells which step is
        ''' missing); GLOBAL_.SumariosService.EventoEmFalta.ConverteDe turns it into the shape both subsystems share.
        ''' ProfessorSumarioId is the teacher's summary row the slot's limits are read by.
        ''' </summary>
        Public Class EventoEmFalta
            Public Property AnoId As Integer
            Public Property Ano As String
            Public Property TurmaId As Integer
            Public Property Turma As String
            Public Property CodigoEscolaMISI As String
            Public Property EscolaId As Integer
            Public Property Escola As String
            Public Property DisciplinaId As Integer
            Public Property GrupoOpcaoId As Integer
            Public Property TipoDisciplinaId As Integer
            Public Property MatrizCurricularId As Integer
            Public Property Disciplina As String
            Public Property Dia As Date
            Public Property HoraInicio As String
            Public Property HoraTermo As String
            Public Property ProfessorId As Integer
            Public Property Professor As String
            Public Property ProfessorNIF As String
            Public Property ProfessorSumarioId As Integer
            Public Property Turno As Integer
            Public Property Estado As GLOBAL_.SumariosService.EstadoEventoEmFalta

            ''' <summary>The day and start time, parsed as GLOBAL_'s event does (day first, current culture).</summary>
            Public ReadOnly Property DataInicio() As Date
                Get
                    Return Date.Parse(Dia.To_ddmmyyyy_ZeroPadded & " " & HoraInicio)
                End Get
            End Property
        End Class

    End Class
End Namespace
