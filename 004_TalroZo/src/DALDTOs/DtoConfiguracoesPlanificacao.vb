' Holds a configuration key, a level key and one flag, each behind a plain get-and-set property,
' with the constructor filling all three.
Imports Microsoft.VisualBasic

Namespace DALDTOs
Public Class DtoConfiguracoesPlanificacao
    Private _idConfigPlanificacao As Integer

    Public Property IdConfigPlanificacao() As Integer
        Get
            Return _idConfigPlanificacao
        End Get
        Set(ByVal value As Integer)
            _idConfigPlanificacao = Value
        End Set
    End Property
    Private _idNivelEnsino As Integer

    Public Property IdNivelEnsino() As Integer
        Get
            Return _idNivelEnsino
        End Get
        Set(ByVal value As Integer)
            _idNivelEnsino = Value
        End Set
    End Property
    Private _planificaPorDiaETempo As Boolean

    Public Property PlanificaPorDiaETempo() As Boolean
        Get
            Return _planificaPorDiaETempo
        End Get
        Set(ByVal value As Boolean)
            _planificaPorDiaETempo = Value
        End Set
    End Property


    ''' <summary>
    ''' idNivelDeEnsino feeds IdNivelEnsino. The two Integer keys come first, so swapping them
    ''' compiles and stores each in the other's property.
    ''' </summary>
    Public Sub New(ByVal idConfigPlanificacao As Integer, ByVal idNivelDeEnsino As Integer, ByVal planificaPorDiaETempo As Boolean)
        _idConfigPlanificacao = idConfigPlanificacao
        _idNivelEnsino = idNivelDeEnsino
        _planificaPorDiaETempo = planificaPorDiaETempo

    End Sub

End Class

End Namespace
