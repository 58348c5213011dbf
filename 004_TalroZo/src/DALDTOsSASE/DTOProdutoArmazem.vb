' Ties a product to a warehouse within a school group, carrying the keys and display names of both
' plus an active flag. The constructor fills all six values in one call, and the properties expose
' them for reading and change.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOProdutoArmazem

    Private _PK_ProdutoArmazem As Integer
    ''' <summary>
    ''' Key of the school group. Nome_Escola carries a display name beside it and is not looked up
    ''' from this key here.
    ''' </summary>
    Private _FK_EscolaAgrupamento As Integer
    Private _Nome_Escola As String
    Private _FK_Armazem As Integer
    Private _Nome_Armazem As String
    ''' <summary>
    ''' Only a flag; an object with it set to False still carries all its data.
    ''' </summary>
    Private _ProdutoArmazem_Activo As Boolean

    Public Property PK_ProdutoArmazem() As Integer
        Get
            Return _PK_ProdutoArmazem
        End Get
        Set(ByVal value As Integer)
            _PK_ProdutoArmazem = value
        End Set
    End Property

    Public Property FK_EscolaAgrupamento() As Integer
        Get
            Return _FK_EscolaAgrupamento
        End Get
        Set(ByVal value As Integer)
            _FK_EscolaAgrupamento = value
        End Set
    End Property

    Public Property Nome_Escola() As String
        Get
            Return _Nome_Escola
        End Get
        Set(ByVal value As String)
            _Nome_Escola = value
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

    Public Property Nome_Armazem() As String
        Get
            Return _Nome_Armazem
        End Get
        Set(ByVal value As String)
            _Nome_Armazem = value
        End Set
    End Property

    Public Property ProdutoArmazem_Activo() As Boolean
        Get
            Return _ProdutoArmazem_Activo
        End Get
        Set(ByVal value As Boolean)
            _ProdutoArmazem_Activo = value
        End Set
    End Property


    ''' <summary>
    ''' The six arguments are taken in field order and stored without checks. Strings may be Nothing
    ''' or empty and are kept unchanged.
    ''' </summary>
    Public Sub New(ByVal PKProdutoArmazem As Integer, ByVal FKEscolaAgrupamento As Integer, ByVal NomeEscola As String, _
    ByVal FKArmazem As Integer, ByVal NomeArmazem As String, ByVal ProdutoArmazemActivo As Boolean)

        Me._PK_ProdutoArmazem = PKProdutoArmazem
        Me._FK_EscolaAgrupamento = FKEscolaAgrupamento
        Me._Nome_Escola = NomeEscola
        Me._FK_Armazem = FKArmazem
        Me._Nome_Armazem = NomeArmazem
        Me._ProdutoArmazem_Activo = ProdutoArmazemActivo

    End Sub

End Class
End Namespace
