' Holds a key, a level key, an AnoLectivo integer and three flags, each in a backing field that a
' plain property returns and stores. The three flags are independent: no member ties them
' together, so any mix of True and False is kept as given.
Imports Microsoft.VisualBasic

Imports MilaLia.Core

Namespace DALDTOs
Public Class DtoConfiguracoesMonitorizacao
    ''' <summary>
    ''' Backs IdConfiguracaoMonitorizacao and is filled from the constructor's idConfiguracaoObs
    ''' argument.
    ''' </summary>
    Private _idConfiguracaoMonitoricao As Integer

    Public Property IdConfiguracaoMonitorizacao() As Integer
        Get
            Return _idConfiguracaoMonitoricao
        End Get
        Set(ByVal value As Integer)
            _idConfiguracaoMonitoricao = Value
        End Set
    End Property
    Private _idNivel As Integer

    Public Property IdNivel() As Integer
        Get
            Return _idNivel
        End Get
        Set(ByVal value As Integer)
            _idNivel = Value
        End Set
    End Property

    Private _anoLectivo As Integer

    Public Property AnoLectivo() As Integer
        Get
            Return _anoLectivo
        End Get
        Set(ByVal value As Integer)
            _anoLectivo = value
        End Set
    End Property

    Private _obsPorDescritor As Boolean

    Public Property ObsPorDescritor() As Boolean
        Get
            Return _obsPorDescritor
        End Get
        Set(ByVal value As Boolean)
            _obsPorDescritor = Value
        End Set
    End Property


    ''' <summary>
    ''' Like ObsPorDescritor and ObsPorConteudo, this flag is changed only by its setter or the
    ''' constructor.
    ''' </summary>
    Private _obsPorDominio As Boolean

    Public Property ObsPorDominio() As Boolean
        Get
            Return _obsPorDominio
        End Get
        Set(ByVal value As Boolean)
            _obsPorDominio = Value
        End Set
    End Property

    Private _obsPorConteudo As Boolean

    Public Property ObsPorConteudo() As Boolean
        Get
            Return _obsPorConteudo
        End Get
        Set(ByVal value As Boolean)
            _obsPorConteudo = Value
        End Set
    End Property

    ''' <summary>
    ''' anoLectivo sits between obsPorDescritor and obsPorDominio, and the assignments run in a
    ''' different order from the parameters. Only the names link each argument to its field, so
    ''' callers must follow this signature exactly.
    ''' </summary>
    Public Sub New(ByVal idConfiguracaoObs As Integer, ByVal idNivel As Integer, ByVal obsPorDescritor As Boolean, ByVal anoLectivo As Integer, ByVal obsPorDominio As Boolean, ByVal obsPorConteudo As Boolean)
        _idConfiguracaoMonitoricao = idConfiguracaoObs
        _idNivel = idNivel
        _obsPorDescritor = obsPorDescritor
        _obsPorConteudo = obsPorConteudo
        _obsPorDominio = obsPorDominio
        _anoLectivo = anoLectivo
    End Sub

End Class

End Namespace
