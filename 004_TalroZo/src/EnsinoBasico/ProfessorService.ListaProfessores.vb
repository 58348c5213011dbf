Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' Every teacher of the school, active and deleted, ordered by name within each: the staff record's check for
        ''' an existing teacher by tax number must see deleted ones too, so that no second teacher is created.
        ''' </summary>
        Public Function DaListaProfessores(ByVal pkEscola As Integer) As List(Of DTOProfessores)
            Return DaListaProfessores(pkEscola, True).Concat(DaListaProfessores(pkEscola, False)).ToList()
        End Function

        ''' <summary>The teacher's full name, as ProfessorServiceNovoLayout gives it.</summary>
        Public Function DaNomeProfessor(ByVal pkProfessor As Integer) As String
            Return New ProfessorServiceNovoLayout().DaNomeProfessor(pkProfessor)
        End Function

    End Class
End Namespace
