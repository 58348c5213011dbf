Namespace DAL
    Partial Public Class HorariosService
        ''' <summary>A deleted lesson of the timetable as the logs keep it (LogHorarioItem.Obj holds a JSON list of them).</summary>
        Public Class HorarioInovarAlunosParaLogs
            ''' <summary>
            ''' Every property from here to FK_Sala has the same name and type as a property of
            ''' HorarioInovarAlunos, so a read cell can be copied across field by field. PKHorario,
            ''' FK_Turno, FK_OfertaCurricular, FK_TempoLetivo and the short subject and room names
            ''' have no place here.
            ''' </summary>
            Public Property FK_Turma As Integer
            Public Property Turma As String
            Public Property Ano As String
            Public Property FK_Disciplina As Integer
            Public Property DisciplinaExtenso As String
            Public Property FK_GrupoOpcaoDisciplinar As Integer
            Public Property NumeroTurno As Integer
            Public Property FK_Professor As Integer
            Public Property Professor As String
            Public Property Dia As Date
            Public Property HoraInicio As String
            Public Property HoraTermo As String
            Public Property FK_Sala As Integer
            ''' <summary>
            ''' The four audit fields have no counterpart in HorarioInovarAlunos.
            ''' </summary>
            Public Property CreatedBy As String
            Public Property CreatedOn As Date
            Public Property ModifiedBy As String
            Public Property ModifiedOn As Date
        End Class
    End Class
End Namespace
