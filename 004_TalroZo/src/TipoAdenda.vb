''' <summary>
''' The kind of a lesson summary's addendum (S_SumarioAdenda.Tipo): 1 homework, any other a work plan.
''' </summary>
Public Enum TipoAdenda
    TrabalhoDeCasa = 1
    PlanoDeTrabalho = 2
End Enum
