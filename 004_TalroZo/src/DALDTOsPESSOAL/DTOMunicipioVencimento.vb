Namespace DALDTOsPESSOAL

    ''' <summary>
    ''' One staff member's month for the municipality payroll files: the personal and IRS data of the
    ''' staff file, with the member's absences, overtime, night work, family allowance and deductions
    ''' (Nothing when there are none).
    ''' </summary>
    Public Class DTOMunicipioVencimento
        Public Property _Nif As Integer
        Public Property _Processo As String
        Public Property _NomeFuncionario As String
        Public Property _CategoriaProfissional As String
        Public Property _Vinculo As String
        Public Property _Iban As String
        Public Property _BicSwift As String
        Public Property _VencimentoBase As Double
        Public Property _HorarioSemanal As Double
        Public Property _EstadoCivil As String
        Public Property _NumTitularesIRS As Integer
        Public Property _NumDependentesIRS As Integer
        Public Property _DeclaranteDefecienteIRS As Boolean
        Public Property _TaxaFixaIRS As Double
        Public Property _IsentoIRS As Boolean
        Public Property _NumDiasSubsidioRefeicao As Integer
        Public Property _NumDiasAbonoFalhas As Integer
        Public Property _NumeroFuncMunicipio As String
        Public Property _Faltas As List(Of DTOMunicipioFaltas)
        Public Property _HorasExtra As List(Of DTOMunicipioHorasExtra)
        Public Property _TrabalhoNoturno As List(Of DTOMunicipioTrabalhoNoturno)
        Public Property _SubsidioFamiliar As DTOMunicipioSubsidioFamiliar
        Public Property _Descontos As List(Of DTOMunicipioDescontos)
    End Class

End Namespace
