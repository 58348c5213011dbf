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
            ' HorariosService reads the same row under the timetable's column names.
            Public ReadOnly Property Fk_Disciplina As Integer
                Get
                    Return PK_Disciplina
                End Get
            End Property
            Public ReadOnly Property Fk_GrupoOpcaoDisciplinar As Integer
                Get
                    Return PK_GrupoOpcaoDisciplinar
                End Get
            End Property
            Public ReadOnly Property Fk_OfertaTurno As Integer
                Get
                    Return PK_OfertaTurno
                End Get
            End Property
            Public ReadOnly Property DataInicio As Date
                Get
                    Return Inicio
                End Get
            End Property
            Public ReadOnly Property DataTermo As Date
                Get
                    Return Termo
                End Get
            End Property
        End Class

        ''' <summary>A summary of the teacher whose times hold a given moment, with the shift it is of.</summary>
        Public Class SumarioDoMomento
            Public Property SumarioId As Integer
            Public Property OfertaTurnoId As Integer
        End Class

    End Class
End Namespace
