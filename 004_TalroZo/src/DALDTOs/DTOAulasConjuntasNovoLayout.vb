' Carries a joint-lesson record keyed by a group: the group key, the professor, class and subject
' keys with their names, the group text and a professor offer key. As in the other transfer
' objects, the single constructor copies in every value, and simple properties read or replace
' them, with no validation or computed members.
Namespace DALDTOs

    Public Class DTOAulasConjuntasNovoLayout
        ''' <summary>
        ''' Key of the group record, in place of the per-row key that DTOAulasConjuntas has; code
        ''' moving data between the two types must map this key, and Grupo to Grupo_Turma, by hand.
        ''' </summary>
        Private _PK_GrupoAulasConjuntas As Integer
        Public Property PK_GrupoAulasConjuntas() As Integer
            Get
                Return _PK_GrupoAulasConjuntas
            End Get
            Set(ByVal value As Integer)
                _PK_GrupoAulasConjuntas = value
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
        ''' Group as free text, with no format checked.
        ''' </summary>
        Private _Grupo As String
        Public Property Grupo() As String
            Get
                Return _Grupo
            End Get
            Set(ByVal value As String)
                _Grupo = value
            End Set
        End Property

        ''' <summary>
        ''' Professor offer key, a link that DTOAulasConjuntas lacks; its casing differs from the
        ''' FK_ fields, which matters to code that binds columns to properties by exact name.
        ''' </summary>
        Private _Fk_OfertaProfessor As Integer
        Public Property Fk_OfertaProfessor() As Integer
            Get
                Return _Fk_OfertaProfessor
            End Get
            Set(ByVal value As Integer)
                _Fk_OfertaProfessor = value
            End Set
        End Property


        ''' <summary>
        ''' The offer key is the last argument, after the group text; inside the constructor the
        ''' name Grupo refers to the parameter, not the property, so the assignment below copies the
        ''' argument into the field.
        ''' </summary>
        Public Sub New(ByVal PKGrupoAulasConjuntas As Integer, ByVal FKProfessor As Integer, ByVal FKTurma As Integer, ByVal NomeTurma As String, ByVal FKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal Grupo As String, ByVal FkOfertaProfessor As Integer)
            _PK_GrupoAulasConjuntas = PKGrupoAulasConjuntas
            _FK_Professor = FKProfessor
            _FK_Turma = FKTurma
            _Nome_Turma = NomeTurma
            _FK_Disciplina = FKDisciplina
            _Nome_Disciplina = NomeDisciplina
            _Grupo = Grupo
            _Fk_OfertaProfessor = FkOfertaProfessor
        End Sub
    End Class

End Namespace
