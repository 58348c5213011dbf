' Mutable row for one curricular offering's subject. It holds a name, a TP value string and five
' pairs of Double figures, each split into Normal and Desd variants: Aprovado, Profissional,
' SetDez, JanJul and Realizado. The constructor takes all thirteen values in field order. Each
' property reads and writes its own backing field without validation.
Namespace DALDTOs
Public Class DTOFSEAccoesCaracterizacao

    Private _FK_OfertaCurricular As Integer
    Private _Nome_Disciplina As String
    ''' <summary>
    ''' Kept as a string, unlike the figures below, so it is stored exactly as given and never
    ''' parsed.
    ''' </summary>
    Private _Valor_TP As String
    ''' <summary>
    ''' Double allows fractional figures. Each Normal field has a matching Desd field that is set
    ''' independently.
    ''' </summary>
    Private _Aprovado_Normal As Double
    Private _Aprovado_Desd As Double
    Private _Profissional_Normal As Double
    Private _Profissional_Desd As Double
    ''' <summary>
    ''' The SetDez and JanJul pairs are stored as passed. Nothing here sums them or checks them
    ''' against the Aprovado or Realizado pairs, so an inconsistent row is accepted.
    ''' </summary>
    Private _SetDez_Normal As Double
    Private _SetDez_Desd As Double
    Private _JanJul_Normal As Double
    Private _JanJul_Desd As Double

    ''' <summary>
    ''' The Realizado pair is supplied separately from the period pairs, not derived from them.
    ''' </summary>
    Private _Realizado_Normal As Double
    Private _Realizado_Desd As Double

    Public Property FK_OfertaCurricular As Integer
        Get
            Return _FK_OfertaCurricular
        End Get
        Set(value As Integer)
            _FK_OfertaCurricular = value
        End Set
    End Property
    Public Property Nome_Disciplina As String
        Get
            Return _Nome_Disciplina
        End Get
        Set(value As String)
            _Nome_Disciplina = value
        End Set
    End Property

    Public Property Valor_TP As String
        Get
            Return _Valor_TP
        End Get
        Set(value As String)
            _Valor_TP = value
        End Set
    End Property
    Public Property Aprovado_Normal As Double
        Get
            Return _Aprovado_Normal
        End Get
        Set(value As Double)
            _Aprovado_Normal = value
        End Set
    End Property

    Public Property Aprovado_Desd As Double
        Get
            Return _Aprovado_Desd
        End Get
        Set(value As Double)
            _Aprovado_Desd = value
        End Set
    End Property

    Public Property Profissional_Normal As Double
        Get
            Return _Profissional_Normal
        End Get
        Set(value As Double)
            _Profissional_Normal = value
        End Set
    End Property
    Public Property Profissional_Desd As Double
        Get
            Return _Profissional_Desd
        End Get
        Set(value As Double)
            _Profissional_Desd = value
        End Set
    End Property
    Public Property SetDez_Normal As Double
        Get
            Return _SetDez_Normal
        End Get
        Set(value As Double)
            _SetDez_Normal = value
        End Set
    End Property
    Public Property SetDez_Desd As Double
        Get
            Return _SetDez_Desd
        End Get
        Set(value As Double)
            _SetDez_Desd = value
        End Set
    End Property

    Public Property JanJul_Normal As Double
        Get
            Return _JanJul_Normal
        End Get
        Set(value As Double)
            _JanJul_Normal = value
        End Set
    End Property
    Public Property JanJul_Desd As Double
        Get
            Return _JanJul_Desd
        End Get
        Set(value As Double)
            _JanJul_Desd = value
        End Set
    End Property
    Public Property Realizado_Normal As Double
        Get
            Return _Realizado_Normal
        End Get
        Set(value As Double)
            _Realizado_Normal = value
        End Set
    End Property
    Public Property Realizado_Desd As Double
        Get
            ' _realizado_Desd differs from the field only in case. VB identifiers are
            ' case-insensitive, so this reads _Realizado_Desd.
            Return _realizado_Desd
        End Get
        Set(value As Double)
            _Realizado_Desd = value
        End Set
    End Property
    ''' <summary>
    ''' Parameters follow the field declaration order one to one. Positional callers must keep that
    ''' order, because the eleven adjacent Double parameters would accept a swapped pair without any
    ''' compile error.
    ''' </summary>
    Public Sub New(FKOfertaCurricular As Integer, NomeDisciplina As String, ValorTP As String, AprovadoNormal As Double, AprovadoDesd As Double, ProfissionalNormal As Double, ProfissionalDesd As Double, SetDezNormal As Double, SetDezDesd As Double, JanJulNormal As Double, JanJulDesd As Double, RealizadoNormal As Double, RealizadoDesd As Double)
        _FK_OfertaCurricular = FKOfertaCurricular
        _Nome_Disciplina = NomeDisciplina
        _Valor_TP = ValorTP
        _Aprovado_Normal = AprovadoNormal
        _Aprovado_Desd = AprovadoDesd
        _Profissional_Normal = ProfissionalNormal
        _Profissional_Desd = ProfissionalDesd
        _SetDez_Normal = SetDezNormal
        _SetDez_Desd = SetDezDesd
        _JanJul_Normal = JanJulNormal
        _JanJul_Desd = JanJulDesd
        _Realizado_Normal = RealizadoNormal
        _Realizado_Desd = RealizadoDesd
    End Sub
End Class

End Namespace
