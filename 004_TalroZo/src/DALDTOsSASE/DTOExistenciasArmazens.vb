' Describes the stock of one final product held in one warehouse, linked by
' FK_ExistenciaFinalProduto and FK_Armazem, with quantity, unit price, total and the warehouse
' name. Values are stored exactly as passed to the constructor.
Imports InovarDAL.II_ExistenciasArmazens

Namespace DALDTOsSASE
Public Class DTOExistenciasArmazens

    Private _PK_ExistenciaArmazem As Integer
    Private _FK_ExistenciaFinalProduto As Integer
    Private _QuantidadeExistente As Double
    Private _PrecoUnitario As Double
    Private _Total As Double
    Private _FK_Armazem As Integer
    ''' <summary>
    ''' Public auto-property despite the underscore prefix, so callers read and write it as
    ''' _NomeArmazem.
    ''' </summary>
    Public Property _NomeArmazem As String

    Public Property PK_ExistenciaArmazem() As Integer
        Get
            Return _PK_ExistenciaArmazem
        End Get

        Set(ByVal value As Integer)
            _PK_ExistenciaArmazem = value
        End Set
    End Property

    Public Property FK_ExistenciaFinalProduto() As Integer
        Get
            Return _FK_ExistenciaFinalProduto
        End Get

        Set(ByVal value As Integer)
            _FK_ExistenciaFinalProduto = value
        End Set
    End Property

    Public Property QuantidadeExistente() As Double
        Get
            Return _QuantidadeExistente
        End Get

        Set(ByVal value As Double)
            _QuantidadeExistente = value
        End Set
    End Property

    Public Property PrecoUnitario() As Double
        Get
            Return _PrecoUnitario
        End Get

        Set(ByVal value As Double)
            _PrecoUnitario = value
        End Set
    End Property   
  
    ''' <summary>
    ''' Not computed from PrecoUnitario and QuantidadeExistente; it holds whatever the caller
    ''' supplied.
    ''' </summary>
    Public Property Total() As Double
        Get
            Return _Total
        End Get

        Set(ByVal value As Double)
            _Total = value
        End Set
    End Property


    Public Property FK_Armazem() As Integer
        Get
            Return _FK_Armazem
        End Get

        Set(ByVal value As Integer)
            _FK_Armazem = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter order differs from field order: the warehouse id comes third, then price, quantity
    ''' and total. For example New(1, 2, 3, 0.5, 10, 4, "A") gives FK_Armazem 3, PrecoUnitario 0.5,
    ''' QuantidadeExistente 10 and Total 4, even though 0.5 × 10 is 5, because no product is
    ''' checked.
    ''' </summary>
    Public Sub New(ByVal IDExistenciaArmazem As Integer, ByVal IDExistenciaFinalProduto As Integer, ByVal IDArmazem As Integer, ByVal PrecoUnidade As Double, ByVal Quantidade As Double, ByVal TotalUnidades As Double, ByVal NomeArmazem As String)
        Me._PK_ExistenciaArmazem = IDExistenciaArmazem
        Me._FK_ExistenciaFinalProduto = IDExistenciaFinalProduto
        Me._Total = TotalUnidades
        Me._PrecoUnitario = PrecoUnidade
        Me._QuantidadeExistente = Quantidade
        Me._FK_Armazem = IDArmazem
        Me._NomeArmazem = NomeArmazem
    End Sub

End Class
End Namespace
