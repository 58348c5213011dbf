' Two carriers for a teaching level with the same five fields: key, designation, abbreviation,
' type and order. The second also holds a list of DTOCursos. Only the first has a parameterless
' constructor, so the level-with-courses object can only be created with all six values.
Namespace DALDTOs
''' <summary>
''' DTO que transporta os dados dos Niveis de Ensino da base de dados
''' </summary>
Public Class DTONiveisEnsino

    Private _PK_NivelEnsino As Integer
    Private _Designacao As String
    Private _Abreviatura As String
    Private _Tipo As String
    ''' <summary>
    ''' Ordem is stored as an integer. No sorting happens here, so any ordering by it happens
    ''' wherever these objects are consumed.
    ''' </summary>
    Private _Ordem As Integer

    Public Property PK_NivelEnsino As Integer
        Get
            Return _PK_NivelEnsino
        End Get
        Set(ByVal Value As Integer)
            _PK_NivelEnsino = Value
        End Set
    End Property

    Public Property Designacao As String
        Get
            Return _Designacao
        End Get
        Set(ByVal Value As String)
            _Designacao = Value
        End Set
    End Property

    Public Property Abreviatura As String
        Get
            Return _Abreviatura
        End Get
        Set(ByVal Value As String)
            _Abreviatura = Value
        End Set
    End Property

    Public Property Tipo As String
        Get
            Return _Tipo
        End Get
        Set(ByVal Value As String)
            _Tipo = Value
        End Set
    End Property

    Public Property Ordem() As Integer
        Get
            Return _Ordem

        End Get
        Set(value As Integer)
            _Ordem = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter names differ from the properties: NomeNivel fills Designacao, AbrevNivel fills
    ''' Abreviatura, and TipoNivel fills Tipo.
    ''' </summary>
    Public Sub New(PKNivelEnsino As Integer, NomeNivel As String, AbrevNivel As String, TipoNivel As String, OrdemNivel As Integer)
        _PK_NivelEnsino = PKNivelEnsino
        _Designacao = NomeNivel
        _Abreviatura = AbrevNivel
        _Tipo = TipoNivel
        _Ordem = OrdemNivel
    End Sub

    ''' <summary>
    ''' Leaves the integers at 0 and the strings at Nothing, for filling through the setters.
    ''' </summary>
    Public Sub New()
    End Sub
End Class

''' <summary>
''' DTO que transporta os dados dos Niveis de Ensino da base de dados
''' </summary>
Public Class DTONiveisEnsinoECursos

    ''' <summary>
    ''' These five fields mirror DTONiveisEnsino one for one, but the two classes share no base
    ''' type, so a field added to one is not added to the other.
    ''' </summary>
    Private _PK_NivelEnsino As Integer
    Private _Designacao As String
    Private _Abreviatura As String
    Private _Tipo As String
    Private _Ordem As Integer
    ''' <summary>
    ''' Holds whatever list reference the constructor or setter receives. Since List is a reference
    ''' type, changes the caller makes to that list afterwards show here too, and Nothing stays
    ''' Nothing.
    ''' </summary>
    Private _ListaCursos As List(Of DTOCursos)

    Public Property PK_NivelEnsino As Integer
        Get
            Return _PK_NivelEnsino
        End Get
        Set(ByVal Value As Integer)
            _PK_NivelEnsino = Value
        End Set
    End Property

    Public Property Designacao As String
        Get
            Return _Designacao
        End Get
        Set(ByVal Value As String)
            _Designacao = Value
        End Set
    End Property

    Public Property Abreviatura As String
        Get
            Return _Abreviatura
        End Get
        Set(ByVal Value As String)
            _Abreviatura = Value
        End Set
    End Property

    Public Property Tipo As String
        Get
            Return _Tipo
        End Get
        Set(ByVal Value As String)
            _Tipo = Value
        End Set
    End Property

    Public Property Ordem As Integer
        Get
            Return _Ordem
        End Get
        Set(value As Integer)
            _Ordem = value
        End Set
    End Property

    Public Property ListaCursos() As List(Of DTOCursos)
        Get
            Return _ListaCursos

        End Get
        Set(value As List(Of DTOCursos))
            _ListaCursos = value
        End Set
    End Property

    ''' <summary>
    ''' The first five arguments match DTONiveisEnsino's constructor, and the course list comes
    ''' last.
    ''' </summary>
    Public Sub New(PKNivelEnsino As Integer, NomeNivel As String, AbrevNivel As String, TipoNivel As String, OrdemNivel As Integer, listaCursos As List(Of DTOCursos))
        _PK_NivelEnsino = PKNivelEnsino
        _Designacao = NomeNivel
        _Abreviatura = AbrevNivel
        _Tipo = TipoNivel
        _Ordem = OrdemNivel
        _ListaCursos = listaCursos
    End Sub

End Class
End Namespace
