' Holds five integers in explicit backing fields, and each property simply returns and stores its
' field. The constructor writes the fields directly, which has the same effect as the setters
' because no setter does more than assign. Nothing limits the two maximum counts, so zero or
' negative values are kept as given.
Imports MilaLia.Core

Namespace DALDTOs
Public Class DTOLinhaConfiguracoesSumarios

    ''' <summary>
    ''' Each field is read and written only through its matching property or the constructor.
    ''' </summary>
    Private _PK_LinhaConfiguracaoSumario As Integer
    Private _FK_Configuracoes As Integer
    Private _FK_NivelDeEnsino As Integer
    Private _NumeroMaximoDeDias As Integer
    Private _NumeroMaximoDeMinutos As Integer

    Public Property PK_LinhaConfiguracaoSumario() As Integer
        Get
            Return _PK_LinhaConfiguracaoSumario
        End Get
        Set(ByVal value As Integer)
            _PK_LinhaConfiguracaoSumario = value
        End Set
    End Property

    Public Property FK_Configuracoes() As Integer
        Get
            Return _FK_Configuracoes
        End Get
        Set(ByVal value As Integer)
            _FK_Configuracoes = value
        End Set
    End Property

    Public Property FK_NivelDeEnsino() As Integer
        Get
            Return _FK_NivelDeEnsino
        End Get
        Set(ByVal value As Integer)
            _FK_NivelDeEnsino = value
        End Set
    End Property

    Public Property NumeroMaximoDeDias() As Integer
        Get
            Return _NumeroMaximoDeDias
        End Get
        Set(ByVal value As Integer)
            _NumeroMaximoDeDias = value
        End Set
    End Property
    Public Property NumeroMaximoDeMinutos() As Integer
        Get
            Return _NumeroMaximoDeMinutos
        End Get
        Set(ByVal value As Integer)
            _NumeroMaximoDeMinutos = value
        End Set
    End Property

    ''' <summary>
    ''' All five parameters are Integer, so swapping numeroMaximoDeDias and numeroMaximoDeMinutos
    ''' compiles without warning and stores each in the other's property. Keep this order.
    ''' </summary>
    Public Sub New(pkLinhaConfiguracaoSumario As Integer, fkConfiguracoes As Integer, fkNivelDeEnsino As Integer, numeroMaximoDeDias As Integer, numeroMaximoDeMinutos As Integer)

        Me._PK_LinhaConfiguracaoSumario = pkLinhaConfiguracaoSumario
        Me._FK_Configuracoes = fkConfiguracoes
        Me._FK_NivelDeEnsino = fkNivelDeEnsino
        Me._NumeroMaximoDeDias = numeroMaximoDeDias
        Me._NumeroMaximoDeMinutos = numeroMaximoDeMinutos


    End Sub

End Class

End Namespace
