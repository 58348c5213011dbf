' Carries eight values: a Disciplina key, NomeExtenso, NomeReduzido, Sigla, a
' GrupoOpcaoDisciplinar key, an OfertaCurricular key, an OfertaTurno key and a module flag. The
' constructor stores each argument in an underscore-prefixed private field. Every public property
' is a direct get/set over its field with no validation or conversion.
Namespace DALDTOs
    Public Class DTODisciplinaModulo
        Private _Pk_Disciplina As Integer
        Private _NomeExtenso As String
        Private _NomeReduzido As String
        Private _Sigla As String
        Private _Fk_GrupoOpcaoDisciplinar As Integer
        Private _Pk_OfertaCurricular As Integer
        Private _FK_OfertaTurno As Integer
        Private _EModulo As Boolean

        ''' <summary>
        ''' The value passed as isModulo is what EModulo returns, since both names reach the same
        ''' field.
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
        ''' Four Integer and three String parameters sit in fixed positions. Swapping
        ''' fkOfertaCurricular and fkOfertaTurno, or nomeReduzido and sigla, compiles without error
        ''' and stores each value in the wrong property.
        ''' </summary>
        Public Sub New(ByVal pkDisciplina As Integer, ByVal nomeExtenso As String, ByVal nomeReduzido As String, ByVal sigla As String, ByVal fkGrupoOpcaoDisciplinar As Integer, ByVal fkOfertaCurricular As Integer, ByVal fkOfertaTurno As Integer, ByVal isModulo As Boolean)

            _Pk_Disciplina = pkDisciplina
            _NomeExtenso = nomeExtenso
            _NomeReduzido = nomeReduzido
            _Sigla = sigla
            _Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            ' The argument named fkOfertaCurricular is stored in _Pk_OfertaCurricular, so
            ' Pk_OfertaCurricular returns exactly the value passed under the fk name.
            _Pk_OfertaCurricular = fkOfertaCurricular
            _FK_OfertaTurno = fkOfertaTurno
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

        Public Property NomeReduzido() As String
            Get
                Return _NomeReduzido
            End Get
            Set(ByVal Value As String)
                _NomeReduzido = Value
            End Set
        End Property

        Public Property Sigla() As String
            Get
                Return _Sigla
            End Get
            Set(ByVal Value As String)
                _Sigla = Value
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

        Public Property Pk_OfertaCurricular() As Integer
            Get
                Return _Pk_OfertaCurricular
            End Get
            Set(ByVal Value As Integer)
                _Pk_OfertaCurricular = Value
            End Set
        End Property

        ''' <summary>
        ''' This holds the key given as fkOfertaTurno. Nothing in the class ties it to
        ''' Pk_OfertaCurricular or checks that the two agree.
        ''' </summary>
        Public Property FK_OfertaTurno() As Integer
            Get
                Return _FK_OfertaTurno
            End Get
            Set(ByVal Value As Integer)
                _FK_OfertaTurno = Value
            End Set
        End Property
    End Class
End Namespace
