Namespace DALDTOs.ProvasEquivFreq
    Partial Public Class DTORegistoProvaDisciplinaAluno

        ''' <summary>FK_Disciplina under the name the exam sheets read.</summary>
        Public ReadOnly Property PK_Disciplina As Integer
            Get
                Return FK_Disciplina
            End Get
        End Property

        ''' <summary>The exam's code (CodigoDisciplina), as the exam sheets compare it with the enrolment line's MEGA parameter.</summary>
        Public ReadOnly Property CodAC As Integer
            Get
                Return CodigoDisciplina
            End Get
        End Property

        ' No file shows what makes a registration's class "open": it is read as a registration made through a class (its
        ' FK_Turma set), an external student's having none; the exam sheets leave off students with no such registration
        ''' <summary>The registration was made through a class (InscricaoProvasEquivFreq.FK_Turma set).</summary>
        Public Property TurmaAberta As Boolean

    End Class
End Namespace
