' Defines five independent data-holder classes that only store the values given to their
' constructors in public read-write properties. They have no logic, validation or shared state.
' Each record carries its own key plus the same _FKPessoal and _Nif pair, so entries of different
' kinds can be grouped by those two values. Every property can also be changed after construction,
' because the setters are public.
Namespace DALDTOsPESSOAL

    ''' <summary>
    ''' The only constructor takes all nine values, so there is no parameterless way to build an
    ''' instance.
    ''' </summary>
    Public Class DTOMunicipioDescontos
        Public Property _PKMunicipioDesconto As Integer
        Public Property _FKPessoal As Integer
        Public Property _Nif As Integer
        Public Property _FKDesconto As Integer
        Public Property _SiglaDesconto As String
        Public Property _DescricaoDesconto As String
        Public Property _NumBeneficiario As String
        ''' <summary>
        ''' _PercentagemValor is text while _ValorAplicar is a Double, so callers must parse or
        ''' format the first themselves before any arithmetic with the second.
        ''' </summary>
        Public Property _PercentagemValor As String
        Public Property _ValorAplicar As Double

        ''' <summary>
        ''' Parameters are copied in declaration order with no checks, so Nothing strings and
        ''' negative amounts are stored as given.
        ''' </summary>
        Public Sub New(ByVal PKMunicipioDesconto As Integer, ByVal FKPessoal As Integer, ByVal Nif As Integer, ByVal FKDesconto As Integer, ByVal SiglaDesconto As String, ByVal DescricaoDesconto As String, ByVal NumBeneficiario As String, ByVal PercentagemValor As String, ByVal ValorAplicar As Double)
            _PKMunicipioDesconto = PKMunicipioDesconto
            _FKPessoal = FKPessoal
            _Nif = Nif
            _FKDesconto = FKDesconto
            _SiglaDesconto = SiglaDesconto
            _DescricaoDesconto = DescricaoDesconto
            _NumBeneficiario = NumBeneficiario
            _PercentagemValor = PercentagemValor
            _ValorAplicar = ValorAplicar
        End Sub
    End Class

    Public Class DTOMunicipioFaltas

        Public Property _PKMunicipioFalta As Integer
        Public Property _FKPessoal As Integer
        Public Property _Nif As Integer
        Public Property _FKFaltaFuncionario As Integer
        Public Property _DescricaoFalta As String
        ''' <summary>
        ''' The date is a Date, while the length of the absence is split into whole _Dias and
        ''' fractional _Horas; both are kept and neither is derived from the other.
        ''' </summary>
        Public Property _DataFalta As Date
        Public Property _Dias As Integer
        Public Property _Horas As Double

        ''' <summary>
        ''' Nothing here ties _Dias to _Horas: passing 2 and 3.5 stores both exactly as given.
        ''' </summary>
        Public Sub New(ByVal PKMunicipioFalta As Integer, ByVal FKPessoal As Integer, ByVal Nif As Integer, ByVal FKFaltaFuncionario As Integer, ByVal DescricaoFalta As String, ByVal DataFalta As Date, ByVal Dias As Integer, ByVal Horas As Double)
            _PKMunicipioFalta = PKMunicipioFalta
            _FKPessoal = FKPessoal
            _Nif = Nif
            _FKFaltaFuncionario = FKFaltaFuncionario
            _DescricaoFalta = DescricaoFalta
            _DataFalta = DataFalta
            _Dias = Dias
            _Horas = Horas
        End Sub
    End Class

    Public Class DTOMunicipioHorasExtra

        Public Property _PKMunicipioHorasExtra As Integer
        Public Property _FKPessoal As Integer
        Public Property _Nif As Integer
        ''' <summary>
        ''' _Data here is a Date, unlike the text _Data in DTOMunicipioTrabalhoNoturno.
        ''' </summary>
        Public Property _Data As Date
        Public Property _Horas As Double

        Public Sub New(ByVal PKMunicipioHorasExtra As Integer, ByVal FKPessoal As Integer, ByVal Nif As Integer, ByVal Data As Date, ByVal Horas As Double)
            _PKMunicipioHorasExtra = PKMunicipioHorasExtra
            _FKPessoal = FKPessoal
            _Nif = Nif
            _Data = Data
            _Horas = Horas
        End Sub

    End Class

    Public Class DTOMunicipioSubsidioFamiliar
        Public Property _PKMunicipioSubFamiliar As Integer
        Public Property _FKPessoal As Integer
        Public Property _Nif As Integer
        ''' <summary>
        ''' The three child counts cover age bands in months, and _NumFilhosDeficientes is a
        ''' separate count.
        ''' </summary>
        Public Property _EscalaoAbono As String
        Public Property _Gravidez As Boolean
        Public Property _NumFilhosMenor12Meses As Integer
        Public Property _NumFilhos12Meses36Meses As Integer
        Public Property _NumFilhosMaior36Meses As Integer
        Public Property _NumFilhosDeficientes As Integer
        Public Property _RegimeMonoparental As Boolean

        ''' <summary>
        ''' The constructor does not check that the counts are non-negative or that they agree with
        ''' each other.
        ''' </summary>
        Public Sub New(ByVal PKMunicipioSubFamiliar As Integer, ByVal FKPessoal As Integer, ByVal Nif As Integer, ByVal EscalaoAbono As String, ByVal Gravidez As Boolean, ByVal NumFilhosMenor12Meses As Integer, ByVal NumFilhos12Meses36Meses As Integer, ByVal NumFilhosMaior36Meses As Integer, ByVal NumFilhosDeficientes As Integer, ByVal RegimeMonoparental As Boolean)
            _PKMunicipioSubFamiliar = PKMunicipioSubFamiliar
            _FKPessoal = FKPessoal
            _Nif = Nif
            _EscalaoAbono = EscalaoAbono
            _Gravidez = Gravidez
            _NumFilhosMenor12Meses = NumFilhosMenor12Meses
            _NumFilhos12Meses36Meses = NumFilhos12Meses36Meses
            _NumFilhosMaior36Meses = NumFilhosMaior36Meses
            _NumFilhosDeficientes = NumFilhosDeficientes
            _RegimeMonoparental = RegimeMonoparental
        End Sub
    End Class

    Public Class DTOMunicipioTrabalhoNoturno
        Public Property _PKMunicipioTrabNot As Integer
        Public Property _FKPessoal As Integer
        Public Property _Nif As Integer
        ''' <summary>
        ''' Because _Data is a String, any text is accepted, and sorting or comparing entries
        ''' compares characters, not dates.
        ''' </summary>
        Public Property _Data As String
        Public Property _Horas As Double

        ''' <summary>
        ''' Like the other constructors, this one copies its five arguments straight into the
        ''' matching properties.
        ''' </summary>
        Public Sub New(ByVal PKMunicipioTrabNot As Integer, ByVal FKPessoal As Integer, ByVal Nif As Integer, ByVal Data As String, ByVal Horas As Double)
            _PKMunicipioTrabNot = PKMunicipioTrabNot
            _FKPessoal = FKPessoal
            _Nif = Nif
            _Data = Data
            _Horas = Horas
        End Sub

    End Class

End Namespace
