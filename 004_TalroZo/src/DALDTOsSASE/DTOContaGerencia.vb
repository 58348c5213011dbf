' Represents one line of an account statement: a category name, a description, an amount, a flag
' marking it as a debit, an internal code, and two lists holding the movements and charges behind
' that line. The lists hold DTOMovimentoShort and DTOEncargoShort items. Nothing here totals them
' or checks them against Valor, so the caller must keep the amount and the detail in step.
Namespace DALDTOsSASE
Public Class DTOContaGerencia

    Private _NomeCategoria As String
    Private _Descriminacao As String
    ''' <summary>
    ''' The amount and its direction are stored apart; no code here ties the sign of Valor to
    ''' Debito.
    ''' </summary>
    Private _Valor As Double
    Private _Debito As Boolean

    ''' <summary>
    ''' Both lists are stored by reference and returned as is. A caller that adds to the list it got
    ''' from the getter changes this object too, and a Nothing passed in stays Nothing.
    ''' </summary>
    Private _Lmovimentos As List(Of DTOMovimentoShort)
    Private _LEncargos As List(Of DTOEncargoShort)


    Private _CodigoInterno As String

    Public Property NomeCategoria() As String
        Get
            Return _NomeCategoria
        End Get
        Set(ByVal value As String)
            _NomeCategoria = value
        End Set
    End Property

    Public Property Descriminacao() As String
        Get
            Return _Descriminacao
        End Get
        Set(ByVal value As String)
            _Descriminacao = value
        End Set
    End Property

    Public Property Valor() As Double
        Get
            Return _Valor
        End Get
        Set(ByVal value As Double)
            _Valor = value
        End Set
    End Property

    Public Property Debito() As Boolean
        Get
            Return _Debito
        End Get
        Set(ByVal value As Boolean)
            _Debito = value
        End Set
    End Property

    Public Property Lmovimentos() As List(Of DTOMovimentoShort)
        Get
            Return _Lmovimentos
        End Get
        Set(ByVal value As List(Of DTOMovimentoShort))
            _Lmovimentos = value
        End Set
    End Property

    Public Property LEncargos() As List(Of DTOEncargoShort)
        Get
            Return _LEncargos
        End Get
        Set(ByVal value As List(Of DTOEncargoShort))
            _LEncargos = value
        End Set
    End Property
    Public Property CodigoInterno() As String
        Get
            Return _CodigoInterno
        End Get
        Set(ByVal value As String)
            _CodigoInterno = value
        End Set
    End Property


    ''' <summary>
    ''' codinterno is the last argument but ends up in CodigoInterno; lmovimentos and lencargos are
    ''' stored as given, without copying.
    ''' </summary>
    Public Sub New(ByVal nomeCategoria As String, ByVal descriminacao As String, ByVal valor As Double, _
                   ByVal debito As Boolean, ByVal lmovimentos As List(Of DTOMovimentoShort), ByVal lencargos As List(Of DTOEncargoShort), ByVal codinterno As String)
        _NomeCategoria = nomeCategoria
        _Descriminacao = descriminacao
        _Valor = valor
        _Debito = debito

        _Lmovimentos = lmovimentos
        _LEncargos = lencargos


        _CodigoInterno = codinterno
    End Sub

End Class
End Namespace
