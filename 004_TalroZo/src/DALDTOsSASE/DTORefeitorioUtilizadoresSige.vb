' Carries one diner as plain fields behind pass-through properties, all filled by a single
' eleven-argument constructor. Nothing is validated or derived. Because no parameterless
' constructor exists, every instance must come through that constructor.
Namespace DALDTOsSASE
''' <summary>
''' One diner, pairing the Sige key and escalão with the Galmelio key and escalão for the same
''' person, plus whether a meal was served.
''' </summary>
Public Class DTORefeitorioUtilizadoresSige
    Private _PK_UtilizadorSige As String
    Private _PK_UtilizadorGalmelio As Integer
    Private _Numero_Processo As Integer
    Private _Nome_Utilizador As String
    Private _FK_EscalaoSige As String
    Private _Nome_EscalaoSige As String
    Private _FK_EscalaoGalmelio As Integer
    Private _Nome_EscalaoGalmelio As String
    Private _Refeicao_Servida As Boolean
    ''' <summary>
    ''' _FKNivelEnsino and _FKAno are public auto-properties despite their leading underscores. The
    ''' constructor assigns them through the property, and Visual Basic gives each its own hidden
    ''' backing field.
    ''' </summary>
    Public Property _FKNivelEnsino As Integer
    Public Property _FKAno As Integer
    ''' <summary>
    ''' NewProperty is the only property that reads or changes _PK_UtilizadorSige, the String key
    ''' passed as the constructor's first argument. There is no property named PK_UtilizadorSige, so
    ''' callers must use this name.
    ''' </summary>
    Public Property NewProperty() As String
        Get
            Return _PK_UtilizadorSige
        End Get
        Set(ByVal value As String)
            _PK_UtilizadorSige = value
        End Set
    End Property
    Public Property PK_UtilizadorGalmelio() As Integer
        Get
            Return _PK_UtilizadorGalmelio
        End Get
        Set(ByVal value As Integer)
            _PK_UtilizadorGalmelio = value
        End Set
    End Property
    Public Property Numero_Processo() As Integer
        Get
            Return _Numero_Processo
        End Get
        Set(ByVal value As Integer)
            _Numero_Processo = value
        End Set
    End Property
    Public Property Nome_Utilizador() As String
        Get
            Return _Nome_Utilizador
        End Get
        Set(ByVal value As String)
            _Nome_Utilizador = value
        End Set
    End Property
    Public Property FK_EscalaoSige() As String
        Get
            Return _FK_EscalaoSige
        End Get
        Set(ByVal value As String)
            _FK_EscalaoSige = value
        End Set
    End Property
    Public Property Nome_EscalaoSige() As String
        Get
            Return _Nome_EscalaoSige
        End Get
        Set(ByVal value As String)
            _Nome_EscalaoSige = value
        End Set
    End Property
    Public Property FK_EscalaoGalmelio() As Integer
        Get
            Return _FK_EscalaoGalmelio
        End Get
        Set(ByVal value As Integer)
            _FK_EscalaoGalmelio = value
        End Set
    End Property
    Public Property Nome_EscalaoGalmelio() As String
        Get
            Return _Nome_EscalaoGalmelio
        End Get
        Set(ByVal value As String)
            _Nome_EscalaoGalmelio = value
        End Set
    End Property
    Public Property Refeicao_Servida() As Boolean
        Get
            Return _Refeicao_Servida
        End Get
        Set(ByVal value As Boolean)
            _Refeicao_Servida = value
        End Set
    End Property

    ''' <summary>
    ''' RefeicaoServida comes ninth, followed by FKNivelEnsino and FKAno. Those last two are both
    ''' Integer, so passing them in swapped order compiles silently and stores each in the other's
    ''' property.
    ''' </summary>
    Public Sub New(ByVal PKUtilizadorSige As String, ByVal PKUtilizadorGalmelio As Integer, ByVal NumeroProcesso As Integer,
                   ByVal NomeUtilizador As String, ByVal FKEscalaoSige As String, ByVal NomeEscalaoSige As String, ByVal FKEscalaoGalmelio As Integer,
                   ByVal NomeEscalaoGalmelio As String, ByVal RefeicaoServida As Boolean, ByVal FKNivelEnsino As Integer, ByVal FKAno As Integer)
        _PK_UtilizadorSige = PKUtilizadorSige
        _PK_UtilizadorGalmelio = PKUtilizadorGalmelio
        _Numero_Processo = NumeroProcesso
        _Nome_Utilizador = NomeUtilizador
        _FK_EscalaoSige = FKEscalaoSige
        _Nome_EscalaoSige = NomeEscalaoSige
        _FK_EscalaoGalmelio = FKEscalaoGalmelio
        _Nome_EscalaoGalmelio = NomeEscalaoGalmelio
        _Refeicao_Servida = RefeicaoServida
        _FKNivelEnsino = FKNivelEnsino
        _FKAno = FKAno
    End Sub
End Class
End Namespace
