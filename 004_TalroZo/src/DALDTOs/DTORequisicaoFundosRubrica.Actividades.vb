Namespace DALDTOs
''' <summary>A requested rubric's values by activity (the same eight activities as the pay sheets' rubrics).</summary>
Partial Public Class DTORequisicaoFundosRubrica

    Public Property Valor_Activ190 As Double
    Public Property Valor_Activ191 As Double
    Public Property Valor_Activ192 As Double
    Public Property Valor_Activ197 As Double
    Public Property Valor_Activ198 As Double
    Public Property Valor_Activ199 As Double
    Public Property Valor_Activ957 As Double
    Public Property Valor_Activ519 As Double

End Class
End Namespace
