' Describes a course offered across three years: its name, a label for each year, the course key,
' one class key per year, and optional class names. The eight-argument constructor sets the keys
' and labels. The eleven-argument one chains to it and then adds the three class names, so those
' names stay Nothing when the shorter form is used. The year number is part of each member's name
' rather than an index into a collection, so the shape is fixed at three years.
Namespace DALDTOs
    Public Class DTOCursosOferecidos

        Private _Nome As String
        Private _Ano1Texto As String
        Private _Ano2Texto As String
        Private _Ano3Texto As String

        Private _FK_Curso As Int32

        ''' <summary>
        ''' Class keys line up with the year labels by suffix: PK_Turma1 belongs with Ano1Texto, and
        ''' so on up to 3.
        ''' </summary>
        Private _PK_Turma1 As Int32
        Private _PK_Turma2 As Int32
        Private _PK_Turma3 As Int32

        Public Property Nome() As String
            Get
                Return _Nome
            End Get
            Set(ByVal Value As String)
                _Nome = Value
            End Set
        End Property
        Public Property Ano1Texto() As String
            Get
                Return _Ano1Texto
            End Get
            Set(ByVal Value As String)
                _Ano1Texto = Value
            End Set
        End Property
        Public Property Ano2Texto() As String
            Get
                Return _Ano2Texto
            End Get
            Set(ByVal Value As String)
                _Ano2Texto = Value
            End Set
        End Property
        Public Property Ano3Texto() As String
            Get
                Return _Ano3Texto
            End Get
            Set(ByVal Value As String)
                _Ano3Texto = Value
            End Set
        End Property


        Public Property FK_Curso() As Int32
            Get
                Return _FK_Curso
            End Get
            Set(ByVal Value As Int32)
                _FK_Curso = Value
            End Set
        End Property


        Public Property PK_Turma1() As Int32
            Get
                Return _PK_Turma1
            End Get
            Set(ByVal Value As Int32)
                _PK_Turma1 = Value
            End Set
        End Property
        Public Property PK_Turma2() As Int32
            Get
                Return _PK_Turma2
            End Get
            Set(ByVal Value As Int32)
                _PK_Turma2 = Value
            End Set
        End Property
        Public Property PK_Turma3() As Int32
            Get
                Return _PK_Turma3
            End Get
            Set(ByVal Value As Int32)
                _PK_Turma3 = Value
            End Set
        End Property


        Public Sub New(ByVal NomeCurso As String, ByVal Ano1Curso As String, ByVal Ano2Curso As String, ByVal Ano3Curso As String, ByVal FKCurso As Int32, ByVal PKTurma1Ano As Int32, ByVal PKTurma2Ano As Int32, ByVal PKTurma3Ano As Int32)

            _Nome = NomeCurso
            _Ano1Texto = Ano1Curso
            _Ano2Texto = Ano2Curso
            _Ano3Texto = Ano3Curso

            _FK_Curso = FKCurso

            _PK_Turma1 = PKTurma1Ano
            _PK_Turma2 = PKTurma2Ano
            _PK_Turma3 = PKTurma3Ano

        End Sub


        ''' <summary>
        ''' Only the longer constructor assigns these names; objects built any other way leave them
        ''' unset.
        ''' </summary>
        Public Property Turma1 As String
        Public Property Turma2 As String
        Public Property Turma3 As String

        ''' <summary>The course with the name of each year's class beside its key.</summary>
        Public Sub New(ByVal NomeCurso As String, ByVal Ano1Curso As String, ByVal Ano2Curso As String, ByVal Ano3Curso As String, ByVal FKCurso As Int32,
                       ByVal PKTurma1Ano As Int32, ByVal NomeTurma1Ano As String, ByVal PKTurma2Ano As Int32, ByVal NomeTurma2Ano As String, ByVal PKTurma3Ano As Int32, ByVal NomeTurma3Ano As String)
            ' Chains first so keys and labels are set before the names. The longer form pairs each
            ' key with its name, for example PKTurma1Ano then NomeTurma1Ano, while the shorter one
            ' takes all three keys together.
            Me.New(NomeCurso, Ano1Curso, Ano2Curso, Ano3Curso, FKCurso, PKTurma1Ano, PKTurma2Ano, PKTurma3Ano)
            Turma1 = NomeTurma1Ano
            Turma2 = NomeTurma2Ano
            Turma3 = NomeTurma3Ano
        End Sub

    End Class
End Namespace
