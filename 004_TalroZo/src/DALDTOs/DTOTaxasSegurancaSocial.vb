' Holds one social security rate row. The parameter names cross the property names: ValorTaxa goes
' into Valor, and Valor1 and Valor2 go into Valor1Taxa and Valor2Taxa, so match arguments by the
' assignments.
Namespace DALDTOs
Public Class DTOTaxasSegurancaSocial
    Public Property PK_TaxaSegurancaSocial As Integer
    Public Property Valor As Double
    Public Property Valor1Taxa As Double
    Public Property Valor2Taxa As Double
    Public Property Descricao As String

    Sub New(PKTaxaSegurancaSocial As Integer,
               ValorTaxa As Double,
               Valor1 As Double,
               Valor2 As Double,
               DescricaoTaxa As String)
        Me._PK_TaxaSegurancaSocial = PKTaxaSegurancaSocial
        Me._Valor = ValorTaxa
        Me._Valor1Taxa = Valor1
        Me._Valor2Taxa = Valor2
        Me._Descricao = DescricaoTaxa
    End Sub
End Class
End Namespace
