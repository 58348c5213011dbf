' Links a pass to a pass type, carrying the description of the type, the pass number and the
' per-carrier entries for that pair. Each DTOPasseTransportadora in the list has an
' FK_PasseTipoPasse field for this link, but nothing here checks that the keys match. The
' constructor fills every field, and the properties read or replace them.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOPasseTipoPasse

    Private _PK_PasseTipoPasse As Integer
    Private _FK_Passe As Integer
    Private _FK_TipoPasse As Integer
    Private _Descricao_TipoPasse As String
    ''' <summary>
    ''' A string, so leading zeros or letters in the number are kept exactly as given.
    ''' </summary>
    Private _Numero_Passe As String
    ''' <summary>
    ''' Stores the caller's list reference as is, possibly Nothing. A change made through either
    ''' reference shows up in both.
    ''' </summary>
    Private _TipoPasse_Transportadora As List(Of DTOPasseTransportadora)

    Public Property PK_PasseTipoPasse() As Integer
        Get
            Return _PK_PasseTipoPasse
        End Get
        Set(ByVal value As Integer)
            _PK_PasseTipoPasse = value
        End Set
    End Property

    Public Property FK_Passe() As Integer
        Get
            Return _FK_Passe
        End Get
        Set(ByVal value As Integer)
            _FK_Passe = value
        End Set
    End Property

    Public Property FK_TipoPasse() As Integer
        Get
            Return _FK_TipoPasse
        End Get
        Set(ByVal value As Integer)
            _FK_TipoPasse = value
        End Set
    End Property

    Public Property Descricao_TipoPasse() As String
        Get
            Return _Descricao_TipoPasse
        End Get
        Set(ByVal value As String)
            _Descricao_TipoPasse = value
        End Set
    End Property

    Public Property Numero_Passe() As String
        Get
            Return _Numero_Passe
        End Get
        Set(ByVal value As String)
            _Numero_Passe = value
        End Set
    End Property

    Public Property TipoPasse_Transportadora() As List(Of DTOPasseTransportadora)
        Get
            Return _TipoPasse_Transportadora
        End Get
        Set(ByVal value As List(Of DTOPasseTransportadora))
            _TipoPasse_Transportadora = value
        End Set
    End Property

    ''' <summary>
    ''' The argument order follows the field order. The carrier list comes last and is not copied.
    ''' </summary>
    Public Sub New(ByVal PKPasseTipoPasse As Integer, ByVal FKPasse As Integer, ByVal FKTipoPasse As Integer, ByVal DescricaoTipoPasse As String, ByVal NumeroPasse As String, _
                    ByVal TipoPasseTransportadora As List(Of DTOPasseTransportadora))

        Me._PK_PasseTipoPasse = PKPasseTipoPasse
        Me._FK_Passe = FKPasse
        Me._FK_TipoPasse = FKTipoPasse
        Me._Descricao_TipoPasse = DescricaoTipoPasse
        Me._Numero_Passe = NumeroPasse
        Me._TipoPasse_Transportadora = TipoPasseTransportadora

    End Sub
End Class
End Namespace
