' Carries one joint-lesson assignment: the row key, the professor, class and subject keys, the
' class and subject names and a group text. Properties are plain read-write wrappers over private
' fields that the only constructor fills, with no checks or derived values. The names travel
' alongside the keys, so callers need no further lookup to display them.
Namespace DALDTOs

    Public Class DTOAulasConjuntas
        ''' <summary>
        ''' Row key; nothing here keeps it distinct from other instances.
        ''' </summary>
        Private _PK_ProfessorAulasConjuntas As Integer
        Public Property PK_ProfessorAulasConjuntas() As Integer
            Get
                Return _PK_ProfessorAulasConjuntas
            End Get
            Set(ByVal value As Integer)
                _PK_ProfessorAulasConjuntas = value
            End Set
        End Property

        Private _FK_Professor As Integer
        Public Property FK_Professor() As Integer
            Get
                Return _FK_Professor
            End Get
            Set(ByVal value As Integer)
                _FK_Professor = value
            End Set
        End Property

        Private _FK_Turma As Integer
        Public Property FK_Turma() As Integer
            Get
                Return _FK_Turma
            End Get
            Set(ByVal value As Integer)
                _FK_Turma = value
            End Set
        End Property

        Private _Nome_Turma As String
        Public Property Nome_Turma() As String
            Get
                Return _Nome_Turma
            End Get
            Set(ByVal value As String)
                _Nome_Turma = value
            End Set
        End Property

        Private _FK_Disciplina As Integer
        Public Property FK_Disciplina() As Integer
            Get
                Return _FK_Disciplina
            End Get
            Set(ByVal value As Integer)
                _FK_Disciplina = value
            End Set
        End Property

        Private _Nome_Disciplina As String
        Public Property Nome_Disciplina() As String
            Get
                Return _Nome_Disciplina
            End Get
            Set(ByVal value As String)
                _Nome_Disciplina = value
            End Set
        End Property

        ''' <summary>
        ''' Group of the class, stored as free text; no format is enforced and Nothing is accepted.
        ''' </summary>
        Private _Grupo_Turma As String
        Public Property Grupo_Turma() As String
            Get
                Return _Grupo_Turma
            End Get
            Set(ByVal value As String)
                _Grupo_Turma = value
            End Set
        End Property

        ''' <summary>
        ''' Seven values in declaration order; any of the four integer keys, or any of the three
        ''' strings, can be swapped with another of the same type without a compile error, so
        ''' callers must keep the positional order.
        ''' </summary>
        Public Sub New(ByVal PKProfessorAulasConjuntas As Integer, ByVal FKProfessor As Integer, ByVal FKTurma As Integer, ByVal NomeTurma As String, ByVal FKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal GrupoTurma As String)
            _PK_ProfessorAulasConjuntas = PKProfessorAulasConjuntas
            _FK_Professor = FKProfessor
            _FK_Turma = FKTurma
            _Nome_Turma = NomeTurma
            _FK_Disciplina = FKDisciplina
            _Nome_Disciplina = NomeDisciplina
            _Grupo_Turma = GrupoTurma
        End Sub

    End Class

End Namespace
