' Carries six values: a Disciplina key, its NomeExtenso, a GrupoOpcaoDisciplinar key, an
' OfertaTurno key, a LinhaMatricula key and a module flag. The constructor copies its six
' arguments into underscore-prefixed private fields, and each public property reads and writes its
' field directly with no checks.
Namespace DALDTOs
    Public Class DTODisciplinaAlunoProfij
        Private _Pk_Disciplina As Integer
        Private _NomeExtenso As String
        Private _Fk_GrupoOpcaoDisciplinar As Integer
        Private _Pk_OfertaTurno As Integer
        Private _Pk_LinhaMatricula As Integer
        Private _EModulo As Boolean

        ''' <summary>
        ''' The flag arrives through the constructor's isModulo parameter but is exposed as EModulo.
        ''' Both names refer to the same field.
        ''' </summary>
        Public Property EModulo() As Boolean
            Get
                Return _EModulo
            End Get
            Set(ByVal Value As Boolean)
                _EModulo = Value
            End Set
        End Property

        ''' <summary>
        ''' Parameters are positional, and four of them are Integer keys. Passing pkOfertaTurno and
        ''' pkLinhaMatricula in swapped order therefore compiles and stores each value in the
        ''' other's property.
        ''' </summary>
        Public Sub New(ByVal pkDisciplina As Integer, ByVal nomeExtenso As String, ByVal fkGrupoOpcaoDisciplinar As Integer,
                       ByVal pkOfertaTurno As Integer, ByVal pkLinhaMatricula As Integer, ByVal isModulo As Boolean)

            _Pk_Disciplina = pkDisciplina
            _NomeExtenso = nomeExtenso
            _Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            _Pk_OfertaTurno = pkOfertaTurno
            _Pk_LinhaMatricula = pkLinhaMatricula
            _EModulo = isModulo

        End Sub

        Public Property Pk_Disciplina() As Integer
            Get
                Return _Pk_Disciplina
            End Get
            Set(ByVal Value As Integer)
                _Pk_Disciplina = Value
            End Set
        End Property

        Public Property NomeExtenso() As String
            Get
                Return _NomeExtenso
            End Get
            Set(ByVal Value As String)
                _NomeExtenso = Value
            End Set
        End Property

        Public Property Fk_GrupoOpcaoDisciplinar() As Integer
            Get
                Return _Fk_GrupoOpcaoDisciplinar
            End Get
            Set(ByVal Value As Integer)
                _Fk_GrupoOpcaoDisciplinar = Value
            End Set
        End Property

        Public Property Pk_OfertaTurno() As Integer
            Get
                Return _Pk_OfertaTurno
            End Get
            Set(ByVal Value As Integer)
                _Pk_OfertaTurno = Value
            End Set
        End Property

        Public Property Pk_LinhaMatricula() As Integer
            Get
                Return _Pk_LinhaMatricula
            End Get
            Set(ByVal Value As Integer)
                _Pk_LinhaMatricula = Value
            End Set
        End Property
    End Class
End Namespace
