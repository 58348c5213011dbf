Namespace DALDTOs
''' <summary>
''' The holiday and Christmas subsidies (SFN) of a payslip: holiday pay, the two subsidies, and the
''' holidays already paid.
''' </summary>
Public Class DTOVencSFN

    Public Property PK_VencimentoSubFeriasNatal As Integer
    Public Property FK_Vencimento As Integer
    Public Property Total_F As Double
    Public Property Total_RF As Double
    Public Property Total_RN As Double
    Public Property _FeriasJAPagas As Double

End Class

''' <summary>
''' The allowance for cash handling (abono para falhas) of a payslip.
''' </summary>
Public Class DTOVencAbonoFalhas

    Public Property PK_VencimentoAbonoFalhas As Integer
    Public Property FK_Vencimento As Integer
    Public Property Numero_Dias As Double
    Public Property Valor_Abono As Double

End Class

''' <summary>
''' The pay owed on leaving (holidays and subsidies due) of a payslip.
''' </summary>
Public Class DTOVencCessacaoFuncoes

    Public Property PK_VencimentoCessacaoFuncoes As Integer
    Public Property FK_Vencimento As Integer
    Public Property Valor_Total As Double

End Class

''' <summary>
''' A work accident of a payslip and its absences.
''' </summary>
Public Class DTOVencAcidenteTrabalho

    Public Property PK_VencimentoAcidente As Integer
    Public Property FK_Vencimento As Integer
    Public Property Valor_Total As Double
    Public Property _ListaFaltas As List(Of DTOVencimentoFaltasDescontar)

End Class

''' <summary>
''' A simple allowance of a payslip (study grant, family benefits, other pensions, prizes, other
''' allowances, residence, shift, representation, ...): its value for the year and earlier years.
''' </summary>
Public Class DTOVencAbonoSimples

    Public Property PK_VencimentoAbono As Integer
    Public Property FK_Vencimento As Integer
    Public Property Valor_Abono As Double
    Public Property Retroactivo_Ano As Double
    Public Property Retroactivo_AnosAnteriores As Double

End Class

End Namespace
