' Describes an entry location for transport: its key, its name, the parish it belongs to by key
' and by name, and an active flag. The constructor takes all five values in that order, and the
' properties expose them for reading and change. The parish name is carried beside the parish key,
' so this class does not keep the two in step.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOLocalEntradaTransporte


    Private _PK_LocalEntrada As Integer
    Private _Nome_LocalEntrada As String
    Private _FK_Freguesia As Integer
    Private _Nome_Freguesia As String
    ''' <summary>
    ''' Only a stored flag; nothing here filters out inactive locations.
    ''' </summary>
    Private _Local_Activo As Boolean

    Public Property PK_LocalEntrada() As Integer
        Get
            Return _PK_LocalEntrada
        End Get
        Set(ByVal value As Integer)
            _PK_LocalEntrada = value
        End Set
    End Property

    Public Property Nome_LocalEntrada() As String
        Get
            Return _Nome_LocalEntrada
        End Get
        Set(ByVal value As String)
            _Nome_LocalEntrada = value
        End Set
    End Property

    Public Property FK_Freguesia() As Integer
        Get
            Return _FK_Freguesia
        End Get
        Set(ByVal value As Integer)
            _FK_Freguesia = value
        End Set
    End Property

    Public Property Nome_Freguesia() As String
        Get
            Return _Nome_Freguesia
        End Get
        Set(ByVal value As String)
            _Nome_Freguesia = value
        End Set
    End Property

    Public Property Local_Activo() As Boolean
        Get
            Return _Local_Activo
        End Get
        Set(ByVal value As Boolean)
            _Local_Activo = value
        End Set
    End Property

    ''' <summary>
    ''' The five arguments go straight into the backing fields without checks, so an empty name or a
    ''' zero parish key is kept as given.
    ''' </summary>
    Public Sub New(ByVal PKLocalEntrada As Integer, ByVal NomeLocalEntrada As String, ByVal FKFreguesia As Integer, _
                    ByVal NomeFreguesia As String, ByVal LocalActivo As Boolean)

        Me._PK_LocalEntrada = PKLocalEntrada
        Me._Nome_LocalEntrada = NomeLocalEntrada
        Me._FK_Freguesia = FKFreguesia
        Me._Nome_Freguesia = NomeFreguesia
        Me._Local_Activo = LocalActivo

    End Sub
End Class
End Namespace
