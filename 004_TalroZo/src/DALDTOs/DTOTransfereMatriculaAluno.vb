' Holds a student's name and the keys of the enrolment, year, level and class they currently
' belong to. Each property passes straight through to a private backing field.
Namespace DALDTOs

    Public Class DTOTransfereMatriculaAluno

        ''' <summary>
        ''' The backing fields are read and written only through the matching properties and the
        ''' constructor.
        ''' </summary>
        Private _FK_Aluno As Integer
        Private _FK_MatriculaActual As Integer
        Private _FK_AnoTurmaActual As Integer
        Private _FK_NivelTurmaActual As Integer
        Private _FK_TurmaActual As Integer
        Private _Aluno As String

        Public Property FK_Aluno() As Integer
            Get
                Return _FK_Aluno
            End Get
            Set(ByVal value As Integer)
                _FK_Aluno = value
            End Set
        End Property

        Public Property FK_MatriculaActual() As Integer
            Get
                Return _FK_MatriculaActual
            End Get
            Set(ByVal value As Integer)
                _FK_MatriculaActual = value
            End Set
        End Property

        Public Property FK_AnoTurmaActual() As Integer
            Get
                Return _FK_AnoTurmaActual
            End Get
            Set(ByVal value As Integer)
                _FK_AnoTurmaActual = value
            End Set
        End Property

        Public Property FK_NivelTurmaActual() As Integer
            Get
                Return _FK_NivelTurmaActual
            End Get
            Set(ByVal value As Integer)
                _FK_NivelTurmaActual = value
            End Set
        End Property

        Public Property FK_TurmaActual() As Integer
            Get
                Return _FK_TurmaActual
            End Get
            Set(ByVal value As Integer)
                _FK_TurmaActual = value
            End Set
        End Property

        Public Property Aluno() As String
            Get
                Return _Aluno
            End Get
            Set(ByVal value As String)
                _Aluno = value
            End Set
        End Property

        ''' <summary>
        ''' Writes the fields directly without validation, so zero keys or a Nothing name are stored
        ''' exactly as passed.
        ''' </summary>
        Public Sub New(FKAluno As Integer, FKMatriculaActual As Integer, FKAnoTurmaActual As Integer, FKNivelTurmaActual As Integer, FKTurmaActual As Integer, NomeAluno As String)
            _FK_Aluno = FKAluno
            _FK_MatriculaActual = FKMatriculaActual
            _FK_AnoTurmaActual = FKAnoTurmaActual
            _FK_NivelTurmaActual = FKNivelTurmaActual
            _FK_TurmaActual = FKTurmaActual
            _Aluno = NomeAluno
        End Sub

    End Class

End Namespace
