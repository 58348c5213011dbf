' Holds one planned activity for a class on a given day. It stores the start and end times as
' text, the date, the class and summary keys and the activity text, all set together by the
' constructor.
Namespace DALDTOs
Public Class DTOAtividadesMetas

#Region "Properties"
    Public Property PK_AtividadeMeta As Integer
    Public Property FK_Sumario As Integer
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property DiaDoAno As Date
    Public Property FK_Turma As Integer
    Public Property Atividades As String
#End Region

#Region "Constructor"

    ''' <summary>
    ''' The summary id is the last argument here, although its property is declared second, so
    ''' positional callers must pass idSumario seventh.
    ''' </summary>
    Public Sub New(idAtividadeMeta As Integer, horaInicio As String, horaTermo As String, diaAno As Date, idTurma As Integer, atividades As String, idSumario As Integer)
        Me.PK_AtividadeMeta = idAtividadeMeta
        Me.FK_Sumario = idSumario
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
        Me.DiaDoAno = diaAno
        Me.FK_Turma = idTurma
        Me.Atividades = atividades
    End Sub

#End Region

End Class
End Namespace
