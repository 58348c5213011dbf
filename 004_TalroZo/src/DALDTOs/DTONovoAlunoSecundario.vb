' Carries the values for registering a new secondary student: PK_NovoAluno, NProcesso, Fk_Aluno,
' document fields, Nome, DataNascimento, the Distrito, Concelho and Freguesia codes, PKCurso,
' AnoAnterior, Transita and several discipline strings. Each value sits in a private backing field
' behind a public read-write property. The single constructor fills all 22 fields at once, and
' because it is the only one, the class cannot be created without arguments. Nothing is validated
' or normalised: strings may be Nothing or empty and integers may be zero, exactly as the caller
' supplied them.
Namespace DALDTOs

    Public Class DTONovoAlunoSecundario
        Private _PK_NovoAluno As Integer
        Public Property PK_NovoAluno() As Integer

            Get
                Return _PK_NovoAluno
            End Get
            Set(ByVal value As Integer)
                _PK_NovoAluno = value
            End Set
        End Property

        Private _NProcesso As Integer
        Public Property NProcesso() As Integer

            Get
                Return _NProcesso
            End Get
            Set(ByVal value As Integer)
                _NProcesso = value
            End Set
        End Property

        ''' <summary>
        ''' Filled by the constructor from its third parameter, which is named Fk_Ano, so the value
        ''' intended for Fk_Aluno must be passed in that position.
        ''' </summary>
        Private _Fk_Aluno As Integer
        Public Property Fk_Aluno() As Integer

            Get
                Return _Fk_Aluno
            End Get
            Set(ByVal value As Integer)
                _Fk_Aluno = value
            End Set
        End Property


        Private _DocID As String
        Public Property DocID() As String
            Get
                Return _DocID
            End Get
            Set(ByVal value As String)
                _DocID = value
            End Set
        End Property

        Private _Nome As String
        Public Property Nome() As String
            Get
                Return _Nome
            End Get
            Set(ByVal value As String)
                _Nome = value
            End Set
        End Property

        Private _AnoAnterior As Integer
        Public Property AnoAnterior() As Integer
            Get
                Return _AnoAnterior
            End Get
            Set(ByVal value As Integer)
                _AnoAnterior = value
            End Set
        End Property


        Private _PKCurso As Integer
        Public Property PKCurso() As Integer
            Get
                Return _PKCurso
            End Get
            Set(ByVal value As Integer)
                _PKCurso = value
            End Set
        End Property


        Private _Transita As Boolean
        Public Property Transita() As Boolean
            Get
                Return _Transita
            End Get
            Set(ByVal value As Boolean)
                _Transita = value
            End Set
        End Property

        Private _LE As String
        Public Property LE() As String
            Get
                Return _LE
            End Get
            Set(ByVal value As String)
                _LE = value
            End Set
        End Property

        ''' <summary>
        ''' Disc1, Disc2 and Disc3 are three independent string slots rather than a list, so a
        ''' fourth entry would need a new field, a new property and a new constructor parameter.
        ''' </summary>
        Private _Disc1 As String
        Public Property Disc1() As String
            Get
                Return _Disc1
            End Get
            Set(ByVal value As String)
                _Disc1 = value
            End Set
        End Property

        Private _Disc2 As String
        Public Property Disc2() As String
            Get
                Return _Disc2
            End Get
            Set(ByVal value As String)
                _Disc2 = value
            End Set
        End Property

        Private _Disc3 As String
        Public Property Disc3() As String
            Get
                Return _Disc3
            End Get
            Set(ByVal value As String)
                _Disc3 = value
            End Set
        End Property

        Private _RM As Boolean
        Public Property RM() As Boolean
            Get
                Return _RM
            End Get
            Set(ByVal value As Boolean)
                _RM = value
            End Set
        End Property

        ''' <summary>
        ''' RMDesc is a separate string stored beside RM, and nothing here ties the two together, so
        ''' RMDesc can hold text while RM is False.
        ''' </summary>
        Private _RMDesc As String
        Public Property RMDesc() As String
            Get
                Return _RMDesc
            End Get
            Set(ByVal value As String)
                _RMDesc = value
            End Set
        End Property


        ''' <summary>
        ''' Distrito, Concelho and Freguesia are stored as three separate integers, and this class
        ''' does not check that the three codes are consistent with one another.
        ''' </summary>
        Private _Distrito As Integer
        Public Property Distrito() As Integer
            Get
                Return _Distrito
            End Get
            Set(ByVal value As Integer)
                _Distrito = value
            End Set
        End Property

        Private _Concelho As Integer
        Public Property Concelho() As Integer
            Get
                Return _Concelho
            End Get
            Set(ByVal value As Integer)
                _Concelho = value
            End Set
        End Property

        Private _Freguesia As Integer
        Public Property Freguesia() As Integer
            Get
                Return _Freguesia
            End Get
            Set(ByVal value As Integer)
                _Freguesia = value
            End Set
        End Property

        ''' <summary>
        ''' DataNascimento is a non-nullable Date, so an unknown birth date can only appear as
        ''' Date's default value, never as Nothing.
        ''' </summary>
        Private _DataNascimento As Date
        Public Property DataNascimento() As Date
            Get
                Return _DataNascimento
            End Get
            Set(ByVal value As Date)
                _DataNascimento = value
            End Set
        End Property

        Private _TipoDocID As Integer
        Public Property TipoDocID() As Integer
            Get
                Return _TipoDocID
            End Get
            Set(ByVal value As Integer)
                _TipoDocID = value
            End Set
        End Property


        Private _SexoFeminino As Boolean
        Public Property SexoFeminino() As Boolean
            Get
                Return _SexoFeminino
            End Get
            Set(ByVal value As Boolean)
                _SexoFeminino = value
            End Set
        End Property

        Private _AnoLectivo As Integer
        Public Property AnoLectivo() As Integer
            Get
                Return _AnoLectivo
            End Get
            Set(ByVal value As Integer)
                _AnoLectivo = value
            End Set
        End Property

        Private _RegistoManual As Boolean
        Public Property RegistoManual() As Boolean
            Get
                Return _RegistoManual
            End Get
            Set(ByVal value As Boolean)
                _RegistoManual = value
            End Set
        End Property

        ''' <summary>
        ''' Parameter order differs from declaration order at one point: Transita comes before
        ''' PKCurso, although the fields declare PKCurso first. A call passing (..., AnoAnterior,
        ''' True, 7, ...) therefore sets Transita to True and PKCurso to 7.
        ''' </summary>
        Public Sub New(ByVal PK_NovoAluno As Integer,
                       ByVal NProcesso As Integer,
                       ByVal Fk_Ano As Integer,
                       ByVal DocID As String,
                       ByVal Nome As String,
                       ByVal AnoAnterior As Integer,
                       ByVal Transita As Boolean,
                       ByVal PKCurso As Integer,
                       ByVal LE As String,
                       ByVal Disc1 As String,
                       ByVal Disc2 As String,
                       ByVal Disc3 As String,
                       ByVal RM As Boolean,
                       ByVal RMDesc As String,
                       ByVal Distrito As Integer,
                       ByVal Concelho As Integer,
                       ByVal Freguesia As Integer,
                       ByVal DataNascimento As Date,
                       ByVal TipoDocID As Integer,
                       ByVal SexoFeminino As Boolean,
                       ByVal AnoLectivo As Integer,
                       ByVal RegistoManual As Boolean)

            ' Assigns to the backing fields because each parameter shares its property's name
            ' apart from case, and Visual Basic would resolve the bare name to the parameter
            ' rather than the property.
            _PK_NovoAluno = PK_NovoAluno
            _NProcesso = NProcesso
            ' This is the one assignment where the parameter name, Fk_Ano, differs from the field
            ' it fills.
            _Fk_Aluno = Fk_Ano
            _DocID = DocID
            _Nome = Nome
            _AnoAnterior = AnoAnterior
            _Transita = Transita
            _PKCurso = PKCurso
            _LE = LE
            _Disc1 = Disc1
            _Disc2 = Disc2
            _Disc3 = Disc3
            _RM = RM
            _RMDesc = RMDesc
            _Distrito = Distrito
            _Concelho = Concelho
            _Freguesia = Freguesia
            _DataNascimento = DataNascimento
            _TipoDocID = TipoDocID
            _SexoFeminino = SexoFeminino
            _AnoLectivo = AnoLectivo
            _RegistoManual = RegistoManual
        End Sub
    End Class
End Namespace
