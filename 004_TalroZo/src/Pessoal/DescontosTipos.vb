Namespace Pessoal
''' <summary>The deductions the payroll treats as its base kinds (their Desconto.TipoDesconto).</summary>
Public Enum Descontos_Tipos_Base
    ADSE = 3
    CGA = 4
    IRS = 5
    SegurancaSocial = 12
End Enum

''' <summary>The payroll's special deduction kinds (the supplementary IRS's code, 555, as DTOVencimentoDesconto gives it).</summary>
Public Enum Descontos_Tipos_Especiais
    IRSS = 555
End Enum

''' <summary>The kinds of a payslip's deductions the payment slips single out (a garnishment is 9, as DTOVencimentoDesconto gives it).</summary>
Public Enum TIPO_DESCONTO_VENCIMENTO
    PENHORA = 9
End Enum

''' <summary>The orders of the declaration of deductions; the first (0) keeps every bond, by process number.</summary>
Public Enum SortOrderDeclaracaoDescontos
    NumProc_Asc = 0
End Enum
End Namespace
