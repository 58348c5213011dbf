' Mutable record for one teacher in a class: the class key, the teacher's key and name, Sala and
' FCT hours for SetDez and JanJul, and total Sala and FCT hours. The totals are stored as passed
' to the constructor, not computed from the period hours. Changing a period property later
' therefore leaves its total unchanged. The properties perform no checks.
Namespace DALDTOs
Public Class DTOFSEAccoesFormadores

    Private _FK_Professor As Integer
    Private _Nome_Professor As String
    Private _HorasSala_SetDez As Double
    Private _HorasFCT_SetDez As Double
    Private _HorasSala_JanJul As Double
    Private _HorasFCT_JanJul As Double
    ''' <summary>
    ''' Example: HorasSala_SetDez 20 and HorasSala_JanJul 30 do not make this 50. The field holds
    ''' whatever the caller supplied, which may differ from that sum.
    ''' </summary>
    Private _TotalHoras_Sala As Double
    Private _TotalHoras_FCT As Double
    ''' <summary>
    ''' Class key. It is the constructor's first argument.
    ''' </summary>
    Private _Pk_Turma As Integer


    Public Property Pk_Turma As Integer
        Get
            Return _Pk_Turma
        End Get
        Set(value As Integer)
            _Pk_Turma = value
        End Set
    End Property
    Public Property FK_Professor As Integer
        Get
            Return _FK_Professor
        End Get
        Set(value As Integer)
            _FK_Professor = value
        End Set
    End Property
    Public Property Nome_Professor As String
        Get
            Return _Nome_Professor
        End Get
        Set(value As String)
            _Nome_Professor = value
        End Set
    End Property

    Public Property HorasSala_SetDez As Double
        Get
            Return _HorasSala_SetDez
        End Get
        Set(value As Double)
            _HorasSala_SetDez = value
        End Set
    End Property
    Public Property HorasFCT_SetDez As Double
        Get
            Return _HorasFCT_SetDez
        End Get
        Set(value As Double)
            _HorasFCT_SetDez = value
        End Set
    End Property
    Public Property HorasSala_JanJul As Double
        Get
            Return _HorasSala_JanJul
        End Get
        Set(value As Double)
            _HorasSala_JanJul = value
        End Set
    End Property
    Public Property HorasFCT_JanJul As Double
        Get
            Return _HorasFCT_JanJul
        End Get
        Set(value As Double)
            _HorasFCT_JanJul = value
        End Set
    End Property
    Public Property TotalHoras_Sala As Double
        Get
            Return _TotalHoras_Sala
        End Get
        Set(value As Double)
            _TotalHoras_Sala = value
        End Set
    End Property
    Public Property TotalHoras_FCT As Double
        Get
            Return _TotalHoras_FCT
        End Get
        Set(value As Double)
            _TotalHoras_FCT = value
        End Set
    End Property
    ''' <summary>
    ''' PkTurma is first in the parameter list but assigned last. The fields are independent, so the
    ''' assignment order has no effect. Positional callers must still match the parameter order,
    ''' since several adjacent Doubles would swap silently.
    ''' </summary>
    Public Sub New(PkTurma As Integer, FKProfessor As Integer, NomeProfessor As String, HorasSalaSetDez As Double, HorasFCTSetDez As Double, HorasSalaJanJul As Double, HorasFCTJanJul As Double, TotalHorasSala As Double, TotalHorasFCT As Double)
        _FK_Professor = FKProfessor
        _Nome_Professor = NomeProfessor
        _HorasSala_SetDez = HorasSalaSetDez
        _HorasFCT_SetDez = HorasFCTSetDez
        _HorasSala_JanJul = HorasSalaJanJul
        _HorasFCT_JanJul = HorasFCTJanJul
        _TotalHoras_Sala = TotalHorasSala
        _TotalHoras_FCT = TotalHorasFCT
        _Pk_Turma = PkTurma
    End Sub
End Class

End Namespace
