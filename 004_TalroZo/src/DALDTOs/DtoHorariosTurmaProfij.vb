' Carries the values of one class and discipline row: an active flag, class and discipline keys,
' short and long names, option group, number, offer and curricular matrix keys, a sigla, and
' module keys with an EModulo flag. The constructor copies its fourteen arguments into backing
' fields. Every property just reads or writes one of those fields, with no derived values or
' checks.
Namespace DALDTOs
Public Class DtoHorariosTurmaProfij

    ''' <summary>
    ''' Arguments are positional and many are Integer. Swapping, for example, pk_OfertaTurno and
    ''' pk_MatrizCurricular still compiles and stores the keys in the wrong properties.
    ''' </summary>
    Sub New(activa As Boolean, fK_Turma As Integer, fK_Disciplina As Integer, nomeReduzido As String, nomeExtenso As String, fK_GrupoOpcaoDisciplinar As Integer,
            numero As Integer, pk_OfertaTurno As Integer, pk_MatrizCurricular As Integer, sigla As String, fk_Modulo As Integer, pk_OfertaTurnoModulo As Integer,
            pk_MatrizModular As Integer, eModulo As Boolean)
        _Activa = activa
        _FK_Turma = fK_Turma
        _FK_Disciplina = fK_Disciplina
        _NomeReduzido = nomeReduzido
        _NomeExtenso = nomeExtenso
        _FK_GrupoOpcaoDisciplinar = fK_GrupoOpcaoDisciplinar
        _Numero = numero
        _Pk_OfertaTurno = pk_OfertaTurno
        _Pk_MatrizCurricular = pk_MatrizCurricular
        _Sigla = sigla
        _Fk_Modulo = fk_Modulo
        _Pk_OfertaTurnoModulo = pk_OfertaTurnoModulo
        _Pk_MatrizModular = pk_MatrizModular
        _EModulo = eModulo
    End Sub

    Private _Activa As Boolean
    ''' <summary>
    ''' Stored as given; nothing in this class filters or acts on this flag.
    ''' </summary>
    Public Property Activa() As Boolean
        Get
            Return _Activa
        End Get
        Set(ByVal value As Boolean)
            _Activa = value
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

    Private _FK_Disciplina As Integer
    Public Property FK_Disciplina() As Integer
        Get
            Return _FK_Disciplina
        End Get
        Set(ByVal value As Integer)
            _FK_Disciplina = value
        End Set
    End Property

    Private _NomeReduzido As String
    Public Property NomeReduzido() As String
        Get
            Return _NomeReduzido
        End Get
        Set(ByVal value As String)
            _NomeReduzido = value
        End Set
    End Property

    Private _NomeExtenso As String
    Public Property NomeExtenso() As String
        Get
            Return _NomeExtenso
        End Get
        Set(ByVal value As String)
            _NomeExtenso = value
        End Set
    End Property

    Private _FK_GrupoOpcaoDisciplinar As Integer
    Public Property FK_GrupoOpcaoDisciplinar() As Integer
        Get
            Return _FK_GrupoOpcaoDisciplinar
        End Get
        Set(ByVal value As Integer)
            _FK_GrupoOpcaoDisciplinar = value
        End Set
    End Property

    Private _Numero As Integer
    Public Property Numero() As Integer
        Get
            Return _Numero
        End Get
        Set(ByVal value As Integer)
            _Numero = value
        End Set
    End Property

    Private _Pk_OfertaTurno As Integer
    Public Property Pk_OfertaTurno() As Integer
        Get
            Return _Pk_OfertaTurno
        End Get
        Set(ByVal value As Integer)
            _Pk_OfertaTurno = value
        End Set
    End Property

    Private _Pk_MatrizCurricular As Integer
    Public Property Pk_MatrizCurricular() As Integer
        Get
            Return _Pk_MatrizCurricular
        End Get
        Set(ByVal value As Integer)
            _Pk_MatrizCurricular = value
        End Set
    End Property

    Private _Sigla As String
    ''' <summary>
    ''' Sigla is independent of NomeReduzido and NomeExtenso, and none of the three is derived from
    ''' another.
    ''' </summary>
    Public Property Sigla() As String
        Get
            Return _Sigla
        End Get
        Set(ByVal value As String)
            _Sigla = value
        End Set
    End Property

    Private _Fk_Modulo As Integer
    ''' <summary>
    ''' Nothing here ties EModulo to Fk_Modulo, Pk_OfertaTurnoModulo or Pk_MatrizModular. Each is
    ''' stored exactly as the caller passes it, so consumers decide which keys apply.
    ''' </summary>
    Public Property Fk_Modulo() As Integer
        Get
            Return _Fk_Modulo
        End Get
        Set(ByVal value As Integer)
            _Fk_Modulo = value
        End Set
    End Property

    Private _Pk_OfertaTurnoModulo As Integer
    Public Property Pk_OfertaTurnoModulo() As Integer
        Get
            Return _Pk_OfertaTurnoModulo
        End Get
        Set(ByVal value As Integer)
            _Pk_OfertaTurnoModulo = value
        End Set
    End Property

    Private _Pk_MatrizModular As Integer
    Public Property Pk_MatrizModular() As Integer
        Get
            Return _Pk_MatrizModular
        End Get
        Set(ByVal value As Integer)
            _Pk_MatrizModular = value
        End Set
    End Property

    Private _EModulo As Boolean
    ''' <summary>
    ''' Every setter is public, so any holder of the object can change EModulo later without the
    ''' module keys changing with it.
    ''' </summary>
    Public Property EModulo() As Boolean
        Get
            Return _EModulo
        End Get
        Set(ByVal value As Boolean)
            _EModulo = value
        End Set
    End Property
End Class
End Namespace
