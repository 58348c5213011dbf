' Records one carrier line of a transport pass for a month: the pass/type link and the carrier it
' belongs to, whether the pass was collected, whether it is requested for the following month, the
' pass value, a percentage and the amount to pay. The constructor supplies all ten values, and the
' properties can change them. Valor_APagar is stored as given rather than worked out from
' Valor_Passe and Percentagem_Passe, so code that changes either of those must update it too.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOPasseTransportadora

    Private _PK_PasseTransportadora As Integer
    ''' <summary>
    ''' Key of the pass/type link; DTOPasseTipoPasse holds objects of this type in its
    ''' TipoPasse_Transportadora list.
    ''' </summary>
    Private _FK_PasseTipoPasse As Integer
    Private _FK_Transportadora As Integer
    Private _Nome_Transportadora As String
    Private _Levantou_Passe As Boolean
    Private _Requisita_ProximoMes As Boolean
    Private _Valor_Passe As Double
    ''' <summary>
    ''' Nothing here fixes whether this is a fraction or a whole-number percentage; the code that
    ''' fills it decides the scale.
    ''' </summary>
    Private _Percentagem_Passe As Double
    Private _Valor_APagar As Double
    ''' <summary>
    ''' An Integer with no range check, so values outside 1 to 12 are accepted.
    ''' </summary>
    Private _Mes As Integer


    Public Property PK_PasseTransportadora() As Integer
        Get
            Return _PK_PasseTransportadora
        End Get
        Set(ByVal value As Integer)
            _PK_PasseTransportadora = value
        End Set
    End Property

    Public Property FK_PasseTipoPasse() As Integer
        Get
            Return _FK_PasseTipoPasse
        End Get
        Set(ByVal value As Integer)
            _FK_PasseTipoPasse = value
        End Set
    End Property

    Public Property FK_Transportadora() As Integer
        Get
            Return _FK_Transportadora
        End Get
        Set(ByVal value As Integer)
            _FK_Transportadora = value
        End Set
    End Property

    Public Property Nome_Transportadora() As String
        Get
            Return _Nome_Transportadora
        End Get
        Set(ByVal value As String)
            _Nome_Transportadora = value
        End Set
    End Property

    Public Property Levantou_Passe() As Boolean
        Get
            Return _Levantou_Passe
        End Get
        Set(ByVal value As Boolean)
            _Levantou_Passe = value
        End Set
    End Property

    Public Property Requisita_ProximoMes() As Boolean
        Get
            Return _Requisita_ProximoMes
        End Get
        Set(ByVal value As Boolean)
            _Requisita_ProximoMes = value
        End Set
    End Property

    Public Property Valor_Passe() As Double
        Get
            Return _Valor_Passe
        End Get
        Set(ByVal value As Double)
            _Valor_Passe = value
        End Set
    End Property

    Public Property Percentagem_Passe() As Double
        Get
            Return _Percentagem_Passe
        End Get
        Set(ByVal value As Double)
            _Percentagem_Passe = value
        End Set
    End Property

    Public Property Valor_APagar() As Double
        Get
            Return _Valor_APagar
        End Get
        Set(ByVal value As Double)
            _Valor_APagar = value
        End Set
    End Property

    Public Property Mes() As Integer
        Get
            Return _Mes
        End Get
        Set(ByVal value As Integer)
            _Mes = value
        End Set
    End Property

    ''' <summary>
    ''' The last parameter shares the name Mes with the property, and inside the constructor the
    ''' parameter wins. So Me._Mes = Mes copies the argument into the field.
    ''' </summary>
    Public Sub New(ByVal PKPasseTransportadora As Integer, ByVal FKPasseTipoPasse As Integer, ByVal FKTransportadora As Integer, ByVal NomeTransportadora As String,
                   ByVal LevantouPasse As Boolean, ByVal RequisitaProximoMes As Boolean, ByVal ValorPasse As Double, ByVal PercentagemPasse As Double, ByVal ValorAPagar As Double, ByVal Mes As Integer)

        Me._PK_PasseTransportadora = PKPasseTransportadora
        Me._FK_PasseTipoPasse = FKPasseTipoPasse
        Me._FK_Transportadora = FKTransportadora
        Me._Nome_Transportadora = NomeTransportadora
        Me._Levantou_Passe = LevantouPasse
        Me._Requisita_ProximoMes = RequisitaProximoMes
        Me._Valor_Passe = ValorPasse
        Me._Percentagem_Passe = PercentagemPasse
        Me._Valor_APagar = ValorAPagar
        Me._Mes = Mes

    End Sub
End Class
End Namespace
