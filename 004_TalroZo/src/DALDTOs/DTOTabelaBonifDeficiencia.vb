' Holds one row of a bonus table: a key, a lower and an upper bound, a text for the value and the
' bonus amount. The constructor stores the values as given and does not check the two bounds
' against each other.
Namespace DALDTOs
Public Class DTOTabelaBonifDeficiencia
    Public Property PK_TabelaBonifDef As Integer
    Public Property Limite_Inferior As Double
    Public Property Limite_Superior As Double
    Public Property Descricao_Valor As String
    Public Property Valor_Bonificacao As Double
    Sub New(PKTabelaBonifDef As Integer,
               LimiteInferior As Double,
               LimiteSuperior As Double,
               DescricaoValor As String,
               ValorBonificacao As Double)
        Me._PK_TabelaBonifDef = PKTabelaBonifDef
        Me._Limite_Inferior = LimiteInferior
        Me._Limite_Superior = LimiteSuperior
        Me._Descricao_Valor = DescricaoValor
        Me._Valor_Bonificacao = ValorBonificacao
    End Sub
End Class
End Namespace
