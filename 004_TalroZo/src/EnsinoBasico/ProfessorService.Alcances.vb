Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' A teacher's assignment to a shift of a subject (OfertaProfessor) with the days it runs, active or not,
        ''' as ListarAlcanceActividadesLectivasDocente reads it.
        ''' </summary>
        Public Class AlcanceActividadeLectivaDocente
            Public Property PK_Disciplina As Integer
            Public Property PK_GrupoOpcaoDisciplinar As Integer
            Public Property PK_OfertaTurno As Integer
            Public Property PK_OfertaProfessor As Integer
            Public Property Inicio As Date
            Public Property Termo As Date
            Public Property Activo As Boolean
        End Class

        ''' <summary>A summary of the teacher whose times hold a given moment, with the shift it is of.</summary>
        Public Class SumarioDoMomento
            Public Property SumarioId As Integer
            Public Property OfertaTurnoId As Integer
        End Class

    End Class
End Namespace
