Namespace DALDTOs
    ''' <summary>
    ''' A teacher given to one shift of a subject offer, and whether the assignment is active.
    ''' </summary>
    Public Class DTOProfessoresDaDisciplina
        Public Property FK_Professor As Integer
        Public Property FK_OfertaTurno As Integer
        Public Property Activo As Boolean

        Public Sub New(ByVal FKProfessor As Integer, ByVal FKOfertaTurno As Integer, ByVal ProfessorActivo As Boolean)
            FK_Professor = FKProfessor
            FK_OfertaTurno = FKOfertaTurno
            Activo = ProfessorActivo
        End Sub
    End Class
End Namespace
