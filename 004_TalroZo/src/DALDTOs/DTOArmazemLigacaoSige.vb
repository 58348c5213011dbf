' Pairs a FK_ArmazemSase key and name with an IDArmazemSige id and name under one link key. The
' class only carries these values and checks none of them.
Namespace DALDTOs
Public Class DTOArmazemLigacaoSige
    ''' <summary>
    ''' Each property is a plain get/set over a private backing field, so a read returns exactly
    ''' what was last set or passed to the constructor.
    ''' </summary>
    Private _PK_LigacaoArmazemSige As Integer
    Public Property PK_LigacaoArmazemSige() As Integer
        Get
            Return _PK_LigacaoArmazemSige
        End Get
        Set(ByVal value As Integer)
            _PK_LigacaoArmazemSige = value
        End Set
    End Property

    Private _FK_ArmazemSase As Integer
    Public Property FK_ArmazemSase() As Integer
        Get
            Return _FK_ArmazemSase
        End Get
        Set(ByVal value As Integer)
            _FK_ArmazemSase = value
        End Set
    End Property

    Private _NomeArmazemSase As String
    Public Property NomeArmazemSase() As String
        Get
            Return _NomeArmazemSase
        End Get
        Set(ByVal value As String)
            _NomeArmazemSase = value
        End Set
    End Property

    Private _NomeArmazemSige As String
    Public Property NomeArmazemSige() As String
        Get
            Return _NomeArmazemSige
        End Get
        Set(ByVal value As String)
            _NomeArmazemSige = value
        End Set
    End Property

    Private _IDArmazemSige As Integer
    Public Property IDArmazemSige() As Integer
        Get
            Return _IDArmazemSige
        End Get
        Set(ByVal value As Integer)
            _IDArmazemSige = value
        End Set
    End Property


    Public Sub New(ByVal idLigacao As Integer, ByVal idArmazem As Integer, nomeSase As String, nomeSige As String, ByVal idSige As Integer)
        ' The constructor writes the backing fields directly, not the properties, so any logic
        ' later added to a setter will not run for values supplied here.
        _PK_LigacaoArmazemSige = idLigacao
        _FK_ArmazemSase = idArmazem
        _NomeArmazemSase = nomeSase
        _NomeArmazemSige = nomeSige
        _IDArmazemSige = idSige
    End Sub
End Class
End Namespace
