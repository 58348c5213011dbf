' Holds one row of per-person hour data as public auto-properties filled by a single constructor:
' keys, a name, a date range, a total and twelve monthly values from _Setembro through _Agosto.
' With no parameterless constructor, every instance gets all twenty values at once, and the class
' neither checks nor computes anything.
Namespace DALDTOsPESSOAL
Public Class DTOPessoalReact
    Public Property _PKPessoalReact As Integer
    Public Property _FKPessoal As Integer
    Public Property _Docente As String
    Public Property _Processo As Integer
    Public Property _Nome As String
    Public Property _DataInicioRB As DateTime
    Public Property _DataFimRB As DateTime
    Public Property _TotalHoras As Double
    Public Property _Setembro As Double
    Public Property _Outubro As Double
    Public Property _Novembro As Double
    Public Property _Dezembro As Double
    Public Property _Janeiro As Double
    Public Property _Fevereiro As Double
    Public Property _Marco As Double
    Public Property _Abril As Double
    Public Property _Maio As Double
    Public Property _Junho As Double
    Public Property _Julho As Double
    Public Property _Agosto As Double
    ''' <summary>
    ''' Arguments follow this parameter order, where TotalHoras comes before the two dates, unlike
    ''' the property order above.
    ''' </summary>
    Public Sub New(PKPessoalReact As Integer, FKPessoal As Integer, Docente As String, Processo As Integer, Nome As String,
                   TotalHoras As Double, DataInicioRB As DateTime, DataFimRB As DateTime, Setembro As Double, Outubro As Double, Novembro As Double, Dezembro As Double, Janeiro As Double,
                   Fevereiro As Double, Marco As Double, Abril As Double, Maio As Double, Junho As Double, Julho As Double, Agosto As Double)

        _PKPessoalReact = PKPessoalReact
        _FKPessoal = FKPessoal
        _Docente = Docente
        _Processo = Processo
        _Nome = Nome
        _DataInicioRB = DataInicioRB
        _DataFimRB = DataFimRB
        ' _TotalHoras is stored as passed; nothing here checks it against the sum of the twelve
        ' monthly values.
        _TotalHoras = TotalHoras
        _Setembro = Setembro
        _Outubro = Outubro
        _Novembro = Novembro
        _Dezembro = Dezembro
        _Janeiro = Janeiro
        _Fevereiro = Fevereiro
        _Marco = Marco
        _Abril = Abril
        _Maio = Maio
        _Junho = Junho
        _Julho = Julho
        _Agosto = Agosto
    End Sub
End Class
End Namespace
