' Holds one line of a goods balance sheet: a key, a line type and name, figures for the previous
' and current quarter, a total value, sales outputs, losses and damage, final stock, two date
' stamps kept as text, and the list of acquired-product entries behind the line. The constructor
' sets these values once, and the properties can then read or replace them. Nothing is computed or
' validated here, so any relation between the quantities is up to the code that fills the object.
' PrecoUnitario and FkBalanco are not constructor parameters and must be set separately
' afterwards.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations
Imports System.Collections.Generic
Imports TalroZo.DALDTOsSASE
Imports MilaLia

Namespace DALDTOsSASE
Public Class DTOLinhaBalancoMercadorias

    ''' <summary>
    ''' Backing fields for the constructor-set properties; each property below only reads or writes
    ''' its own field.
    ''' </summary>
    Private _PK_LinhaBalanco As Integer
    Private _Tipo_Linha As Integer
    Private _Nome_Linha As String
    Private _Trimestre_Anterior As Double
    Private _Trimestre_Actual As Double
    Private _Valor_Total As Double
    Private _Saidas_Vendas As Double
    Private _Perdas_Danos As Double
    Private _Existencia_Final As Double
    ''' <summary>
    ''' Both dates are plain strings, so no date format or ordering is checked here. A caller that
    ''' compares them has to parse them first.
    ''' </summary>
    Private _Data_Criacao As String
    Private _Data_Modificacao As String


    ''' <summary>
    ''' The constructor does not assign this, so it reads 0 until a caller sets it.
    ''' </summary>
    Public property PrecoUnitario As Double

    ''' <summary>
    ''' Also left out of the constructor, so it stays 0 until it is set.
    ''' </summary>
    Public property FkBalanco As Integer

    ''' <summary>
    ''' Holds whatever list reference the constructor receives, including Nothing. The list is
    ''' shared with the caller rather than copied, so an item added on either side is seen by both.
    ''' </summary>
    Public property listaentradas as List(Of DTOEntradaProdutoAdquirido)

    Public Property PK_LinhaBalanco() As Integer
        Get
            Return _PK_LinhaBalanco
        End Get
        Set(ByVal value As Integer)
            _PK_LinhaBalanco = value
        End Set
    End Property

    Public Property Tipo_Linha() As Integer
        Get
            Return _Tipo_Linha
        End Get
        Set(ByVal value As Integer)
            _Tipo_Linha = value
        End Set
    End Property

    Public Property Nome_Linha() As String
        Get
            Return _Nome_Linha
        End Get
        Set(ByVal value As String)
            _Nome_Linha = value
        End Set
    End Property

    Public Property Trimestre_Anterior() As Double
        Get
            Return _Trimestre_Anterior
        End Get
        Set(ByVal value As Double)
            _Trimestre_Anterior = value
        End Set
    End Property

    Public Property Trimestre_Actual() As Double
        Get
            Return _Trimestre_Actual
        End Get
        Set(ByVal value As Double)
            _Trimestre_Actual = value
        End Set
    End Property

    Public Property Valor_Total() As Double
        Get
            Return _Valor_Total
        End Get
        Set(ByVal value As Double)
            _Valor_Total = value
        End Set
    End Property

    Public Property Saidas_Vendas() As Double
        Get
            Return _Saidas_Vendas
        End Get
        Set(ByVal value As Double)
            _Saidas_Vendas = value
        End Set
    End Property

    Public Property Perdas_Danos() As Double
        Get
            Return _Perdas_Danos
        End Get
        Set(ByVal value As Double)
            _Perdas_Danos = value
        End Set
    End Property

    Public Property Existencia_Final() As Double
        Get
            Return _Existencia_Final
        End Get
        Set(ByVal value As Double)
            _Existencia_Final = value
        End Set
    End Property

    Public Property Data_Criacao() As String
        Get
            Return _Data_Criacao
        End Get
        Set(ByVal value As String)
            _Data_Criacao = value
        End Set
    End Property

    Public Property Data_Modificacao() As String
        Get
            Return _Data_Modificacao
        End Get
        Set(ByVal value As String)
            _Data_Modificacao = value
        End Set
    End Property


    ''' <summary>
    ''' The parameters map one to one, in the same order, onto the backing fields, and the last one
    ''' fills listaentradas. Positional callers must keep this order: six Double quantities sit side
    ''' by side, and swapping two of them still compiles.
    ''' </summary>
    Public Sub New(ByVal PKLinhaBalanco As Integer, ByVal TipoLinha As Integer, ByVal NomeLinha As String, ByVal TrimestreAnterior As Double, _
    ByVal TrimestreActual As Double, ByVal ValorTotal As Double, ByVal SaidasVendas As Double, ByVal PerdasDanos As Double, ByVal ExistenciaFinal As Double, _
    ByVal DataCriacao As String, ByVal DataModificacao As String,ByVal lentradas as List(Of DTOEntradaProdutoAdquirido))

        Me._PK_LinhaBalanco = PKLinhaBalanco
        Me._Tipo_Linha = TipoLinha
        Me._Nome_Linha = NomeLinha
        Me._Trimestre_Anterior = TrimestreAnterior
        Me._Trimestre_Actual = TrimestreActual
        Me._Valor_Total = ValorTotal
        Me._Saidas_Vendas = SaidasVendas
        Me._Perdas_Danos = PerdasDanos
        Me._Existencia_Final = ExistenciaFinal
        Me._Data_Criacao = DataCriacao
        Me._Data_Modificacao = DataModificacao

        Me.listaentradas = lentradas
    End Sub

End Class
End Namespace
