' Holds three integer keys: a link row's own key plus the school-or-grouping and teaching-level
' keys it joins. There is no parameterless constructor, so an instance always starts with all
' three keys supplied.
Namespace DALDTOs
Public Class DTONivelEnsinoComTemposLectivos

    Private _PK_EscolasAgrupamentoNivelEnsino As Integer
    Private _FK_EscolaAgrupamento As Integer
    Private _FK_NivelEnsino As Integer

    Public Property PK_EscolasAgrupamentoNivelEnsino() As Integer
        Get
            Return _PK_EscolasAgrupamentoNivelEnsino
        End Get
        Set(ByVal Value As Integer)
            _PK_EscolasAgrupamentoNivelEnsino = Value
        End Set
    End Property

    Public Property FK_EscolaAgrupamento() As Integer
        Get
            Return _FK_EscolaAgrupamento
        End Get
        Set(ByVal Value As Integer)
            _FK_EscolaAgrupamento = Value
        End Set
    End Property

    Public Property FK_NivelEnsino() As Integer
        Get
            Return _FK_NivelEnsino
        End Get
        Set(ByVal Value As Integer)
            _FK_NivelEnsino = Value
        End Set

    End Property

    ''' <summary>
    ''' The argument order is link key, then school-or-grouping key, then level key. All three are
    ''' Integer, so a swapped order compiles without any warning.
    ''' </summary>
    Public Sub New(pkEscolasAgrupamentoNivelEnsino As Integer, fkEscolaAgrupamento As Integer, fkNivelEnsino As Integer)
        _PK_EscolasAgrupamentoNivelEnsino = pkEscolasAgrupamentoNivelEnsino
        _FK_EscolaAgrupamento = fkEscolaAgrupamento
        _FK_NivelEnsino = fkNivelEnsino
    End Sub

End Class

End Namespace
