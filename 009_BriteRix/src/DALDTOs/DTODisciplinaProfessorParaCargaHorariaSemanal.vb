Namespace DALDTOs
    ''' <summary>
    ''' A subject (shift) a teacher gives in a class and its weekly load; read from a query by column name.
    ''' </summary>
    Public Class DTODisciplinaProfessorParaCargaHorariaSemanal

        Public Property FK_Turma As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_OfertaTurno As Integer
        Public Property CargaHoraria As Double
        Public Property FK_Professor As Integer
        Public Property Turno As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer

        Public Sub New()
        End Sub

    End Class
End Namespace
