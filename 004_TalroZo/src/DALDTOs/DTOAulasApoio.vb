' Holds one row about a professor's support lessons: its own key, the keys of the curricular
' offer, professor, subject and class, the subject's display name, start and end dates and the
' class year. The single constructor sets every field, and each field has a read-write property,
' so the object can be built from a data row in one call and adjusted later. The dates and the
' class year are kept as text. No parsing or validation happens here, and whatever text the source
' supplies is returned unchanged.
Namespace DALDTOs

    Public Class DTOAulasApoio

        ''' <summary>
        ''' Primary key of the row; the class does not check that it is positive or unique.
        ''' </summary>
        Private _PK_ProfessorAulasApoio As Integer
        Public Property PK_ProfessorAulasApoio() As Integer
            Get
                Return _PK_ProfessorAulasApoio
            End Get
            Set(ByVal value As Integer)
                _PK_ProfessorAulasApoio = value
            End Set
        End Property

        Private _FK_OfertaCurricular As Integer
        Public Property FK_OfertaCurricular() As Integer
            Get
                Return _FK_OfertaCurricular
            End Get
            Set(ByVal value As Integer)
                _FK_OfertaCurricular = value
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

        Private _FK_Turma As Integer
        Public Property FK_Turma() As Integer
            Get
                Return _FK_Turma
            End Get
            Set(ByVal value As Integer)
                _FK_Turma = value
            End Set
        End Property

        ''' <summary>
        ''' Start and end dates are held as strings, so comparing or sorting them compares text, not
        ''' calendar dates.
        ''' </summary>
        Private _Data_Inicio As String
        Public Property Data_Inicio() As String
            Get
                Return _Data_Inicio
            End Get
            Set(ByVal value As String)
                _Data_Inicio = value
            End Set
        End Property

        Private _Data_Fim As String
        Public Property Data_Fim() As String
            Get
                Return _Data_Fim
            End Get
            Set(ByVal value As String)
                _Data_Fim = value
            End Set
        End Property

        ''' <summary>
        ''' The class year is also text, not a number.
        ''' </summary>
        Private _Ano_Turma As String
        Public Property Ano_Turma() As String
            Get
                Return _Ano_Turma
            End Get
            Set(ByVal value As String)
                _Ano_Turma = value
            End Set
        End Property

        ''' <summary>
        ''' Parameters arrive in the same order as the properties are declared; swapping two of the
        ''' integer keys still compiles, because they share a type.
        ''' </summary>
        Public Sub New(ByVal PKProfessorAulasApoio As Integer, ByVal FKOfertaCurricular As Integer, ByVal FKProfessor As Integer, ByVal FKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal FKTurma As Integer, ByVal DataInicio As String, ByVal DataFim As String, ByVal AnoTurma As String)
            _PK_ProfessorAulasApoio = PKProfessorAulasApoio
            _FK_OfertaCurricular = FKOfertaCurricular
            _FK_Professor = FKProfessor
            _FK_Disciplina = FKDisciplina
            _Nome_Disciplina = NomeDisciplina
            _FK_Turma = FKTurma
            _Data_Inicio = DataInicio
            _Data_Fim = DataFim
            _Ano_Turma = AnoTurma
        End Sub


    End Class

End Namespace
