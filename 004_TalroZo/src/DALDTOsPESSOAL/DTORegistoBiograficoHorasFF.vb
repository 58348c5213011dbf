' Holds one staff member's service-time record: keys, name, the Docente flag, index and base pay.
' For each of the FF111, FF123 and FF242 groups it also holds an hour count and a VencBase amount,
' plus a _HorarioCompleto figure. The single constructor fills every property as passed.
Namespace DALDTOsPESSOAL
Public Class DTORegistoBiograficoHorasFF



    Public Property _PKPessoalTempoServico As Integer
    Public Property _FKPessoal As Integer
    Public Property _NumeroProcesso As Integer
    Public Property _Nome As String
    Public Property _Docente As Boolean
    Public Property _Indice As Integer
    Public Property _VencimentoBase As Double
    ''' <summary>
    ''' The three FF groups share the same Horas and VencBase pairing. Hours are Integers and
    ''' amounts are Doubles, so fractional hours cannot be held.
    ''' </summary>
    Public Property _FF111Horas As Integer
    Public Property _FF111VencBase As Double
    Public Property _FF123Horas As Integer
    Public Property _FF123VencBase As Double
    Public Property _FF242Horas As Integer
    Public Property _FF242VencBase As Double
    Public Property _HorarioCompleto As Integer

    ''' <summary>
    ''' Fourteen parameters map to the properties in declaration order. Adjacent ones often share
    ''' the Integer or Double type, so a swapped argument compiles without error.
    ''' </summary>
    Public Sub New(PKPessoalTempoServico As Integer, FKPessoal As Integer, NumeroProcesso As Integer, Nome As String, Docente As Boolean, Indice As Integer, VencimentoBase As Double, FF111Horas As Integer,
                   FF111VencBase As Double, FF123Horas As Integer, FF123VencBase As Double, FF242Horas As Integer, FF242VencBase As Double, HorarioCompleto As Integer)

        _PKPessoalTempoServico = PKPessoalTempoServico
        _FKPessoal = FKPessoal
        _NumeroProcesso = NumeroProcesso
        _Nome = Nome
        _Docente = Docente
        _Indice = Indice
        _VencimentoBase = VencimentoBase
        _FF111Horas = FF111Horas
        _FF111VencBase = FF111VencBase
        _FF123Horas = FF123Horas
        _FF123VencBase = FF123VencBase
        _FF242Horas = FF242Horas
        _FF242VencBase = FF242VencBase
        _HorarioCompleto = HorarioCompleto


    End Sub

End Class
End Namespace
