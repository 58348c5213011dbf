' Groups identity fields, a month held in two forms, a day count and two time sums as independent
' read-write properties. Objects are built through the default constructor and filled member by
' member. No property validates or derives another, so the data's consistency depends entirely on
' the code that fills it.
Namespace DALDTOs
Public Class DTOMapasFaltasIndividualAcumulado
    Private _IdFuncionario As Integer
    Private _NomeFuncionario As String
    Private _NumProc As Integer
    Private _Descr As String
    ''' <summary>
    ''' Mes is text and NumMes a number, and nothing ties them together. A caller can set Mes
    ''' without NumMes, which then stays at 0, or set the two to values that disagree.
    ''' </summary>
    Private _Mes As String
    Private _NumMes As Integer
    ''' <summary>
    ''' Dias takes whole numbers only, while SomaTempo and SomaTempoNoct are Double. Fractional
    ''' amounts can therefore be held only in the two sums, and an unset Dias reads 0.
    ''' </summary>
    Private _Dias As Integer
    Private _SomaTempo As Double
    Private _SomaTempoNoct As Double

    Public Property IdFuncionario As Integer
        Get
            Return _IdFuncionario
        End Get
        Set(value As Integer)
            _IdFuncionario = value
        End Set
    End Property

    Public Property NomeFuncionario As String
        Get
            Return _NomeFuncionario
        End Get
        Set(value As String)
            _NomeFuncionario = value
        End Set
    End Property

    Public Property NumProc As Integer
        Get
            Return _NumProc
        End Get
        Set(value As Integer)
            _NumProc = value
        End Set
    End Property

    Public Property Descr As String
        Get
            Return _Descr
        End Get
        Set(value As String)
            _Descr = value
        End Set
    End Property

    Public Property Mes As String
        Get
            Return _Mes
        End Get
        Set(value As String)
            _Mes = value
        End Set
    End Property

    Public Property NumMes As Integer
        Get
            Return _NumMes
        End Get
        Set(value As Integer)
            _NumMes = value
        End Set
    End Property

    Public Property Dias As Integer
        Get
            Return _Dias
        End Get
        Set(value As Integer)
            _Dias = value
        End Set
    End Property

    Public Property SomaTempo As Double
        Get
            Return _SomaTempo
        End Get
        Set(value As Double)
            _SomaTempo = value
        End Set
    End Property

    Public Property SomaTempoNoct As Double
        Get
            Return _SomaTempoNoct
        End Get
        Set(value As Double)
            _SomaTempoNoct = value
        End Set
    End Property
End Class
End Namespace
