Namespace Pessoal
''' <summary>
''' The payroll's data sets the repair tasks resolve (the school whose payroll they read): the staff payroll is
''' school 1, as the sibling repairs pass it (AuxiliosServiceNew: DaIDFicheiroIRS(1, ...)).
''' </summary>
Public Enum BenfResolverPasta
    Pessoal = 1
End Enum
End Namespace
