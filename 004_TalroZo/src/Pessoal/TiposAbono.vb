Namespace Pessoal
''' <summary>The kinds of allowance (TabelaRubricas.TipoAbono) the payslip prints single out.</summary>
Public Enum TiposAbono
    ''' <summary>The allowance the IRS note goes with: 21, the kind Angola's payslip checks for the same note.</summary>
    IRS = 21
End Enum
End Namespace
