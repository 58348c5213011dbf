Namespace DALDTOs
    Partial Public Class DTOGrupoAulasConjuntas

        ''' <summary>The shift offer and the class subject offer of the lesson (ProfessorWebServise.Check_ProfessorTemAulasConjuntas).</summary>
        Public Property FK_OfertaTurno As Integer
        Public Property PK_OfertaCurricular As Integer

    End Class
End Namespace
