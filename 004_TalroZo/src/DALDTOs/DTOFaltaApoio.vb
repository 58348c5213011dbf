' Carries one absence record that links a student, a discipline, an absence type and a
' teaching-time slot to a date, with the start and end times held as text.
Namespace DALDTOs
    Public Class DTOFaltaApoio

        Public Property FK_Aluno As Int32
        Public Property FK_Disciplina As Int32
        Public Property FK_TipoFalta As Int32
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property Data As Date
        Public Property FK_TempoLetivo As Int32


    End Class
End Namespace
