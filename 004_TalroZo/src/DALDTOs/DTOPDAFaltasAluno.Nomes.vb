Namespace DALDTOs
    Partial Public Class DTOPDAFaltasAluno

        ''' <summary>PK_Matricula under the name the secondary services read.</summary>
        Public ReadOnly Property PkMatricula As Integer
            Get
                Return PK_Matricula
            End Get
        End Property

        ''' <summary>PK_Disciplina under the name the secondary services read.</summary>
        Public ReadOnly Property PkDisciplina As Integer
            Get
                Return PK_Disciplina
            End Get
        End Property

    End Class
End Namespace
