' Holds a key, a level key, an AnoLectivo integer and two independent flags, each in a backing
' field behind a plain get-and-set property with no checks. The constructor sets all five
' together.
Imports Microsoft.VisualBasic

Imports MilaLia.Core

Namespace DALDTOs
Public Class DtoConfiguracoesMetas
    Private _idConfiguracaoMetas As Integer

    Public Property IdConfiguracaoMetas() As Integer
        Get
            Return _idConfiguracaoMetas
        End Get
        Set(ByVal value As Integer)
            _idConfiguracaoMetas = Value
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
    ''' <summary>
    ''' AvaliaPorDescritor and AvaliaPorPercentagem are stored separately, and nothing stops both
    ''' from being True or both False. Readers must handle all four combinations.
    ''' </summary>
    Private _avaliaPorDescritor As Boolean

    Public Property AvaliaPorDescritor() As Boolean
        Get
            Return _avaliaPorDescritor
        End Get
        Set(ByVal value As Boolean)
            _avaliaPorDescritor = Value
        End Set
    End Property
    Private _avaliaPorPercentagem As Boolean

    Public Property AvaliaPorPercentagem() As Boolean
        Get
            Return _avaliaPorPercentagem
        End Get
        Set(ByVal value As Boolean)
            _avaliaPorPercentagem = Value
        End Set
    End Property

    ''' <summary>
    ''' The two Boolean arguments sit side by side before anoLectivo, so swapping them compiles and
    ''' flips which flag is set. The two leading Integer keys have the same risk.
    ''' </summary>
    Public Sub New(ByVal idConfiguracaoMetas As Integer, ByVal idNivel As Integer, ByVal avaliaPorDescritor As Boolean, ByVal avaliaPorPercentagem As Boolean, ByVal anoLectivo As Integer)
        _idConfiguracaoMetas = idConfiguracaoMetas
        _idNivel = idNivel
        _avaliaPorDescritor = avaliaPorDescritor
        _avaliaPorPercentagem = avaliaPorPercentagem
        _anoLectivo = anoLectivo


    End Sub

End Class

End Namespace
