' Groups one file header (key, year, month and a daily value) with its list of
' DTOLinhaFicheiroSeguros rows. A constructor with parameters is declared, so Visual Basic
' supplies no parameterless one, and every instance must be built with all five values.
Namespace DALDTOs
Public Class DTOFicheiroSeguros

    Private _PK_FicheiroSeguro As Int32
    Private _Ano_Ficheiro As Int32
    Private _Mes_Ficheiro As Int32
    Private __ValorDiarioSR As Double
    ''' <summary>
    ''' Holds the same list object the caller passes in rather than a copy, so rows the caller later
    ''' adds or removes also appear here; the value is Nothing if Nothing was passed.
    ''' </summary>
    Private _FicheiroSeguros_Valores As List(Of DTOLinhaFicheiroSeguros)

    Public Property PK_FicheiroSeguro() As Int32
        Get
            Return _PK_FicheiroSeguro
        End Get
        Set(ByVal value As Int32)
            _PK_FicheiroSeguro = value
        End Set
    End Property

    Public Property Ano_Ficheiro() As Int32
        Get
            Return _Ano_Ficheiro
        End Get
        Set(ByVal value As Int32)
            _Ano_Ficheiro = value
        End Set
    End Property

    ''' <summary>
    ''' No range check is made, so any integer, such as 13, is accepted as the month.
    ''' </summary>
    Public Property Mes_Ficheiro() As Int32
        Get
            Return _Mes_Ficheiro
        End Get
        Set(ByVal value As Int32)
            _Mes_Ficheiro = value
        End Set
    End Property

    Public Property _ValorDiarioSR() As Double
        Get
            Return __ValorDiarioSR
        End Get
        Set(ByVal value As Double)
            __ValorDiarioSR = value
        End Set
    End Property

    Public Property FicheiroSeguros_Valores() As List(Of DTOLinhaFicheiroSeguros)
        Get
            Return _FicheiroSeguros_Valores
        End Get
        Set(ByVal value As List(Of DTOLinhaFicheiroSeguros))
            _FicheiroSeguros_Valores = value
        End Set
    End Property

    Public Sub New(PKFicheiroSeguro As Int32, AnoFicheiro As Int32, MesFicheiro As Int32, ValorDiarioSR As Double, FicheiroSegurosValores As List(Of DTOLinhaFicheiroSeguros))

        PK_FicheiroSeguro = PKFicheiroSeguro
        Ano_Ficheiro = AnoFicheiro
        Mes_Ficheiro = MesFicheiro
        ' Because the field is spelled __ValorDiarioSR, this name resolves to the property, whose
        ' setter stores the value in that field.
        _ValorDiarioSR = ValorDiarioSR
        FicheiroSeguros_Valores = FicheiroSegurosValores

    End Sub

End Class
End Namespace
