' Holds one row of an IRS table: a type and description, a lower and an upper bound, one amount
' per dependant column, and marginal-rate, deduction-parcel and effective-monthly-rate figures.
' The constructor copies all nineteen arguments in declaration order. Nothing here picks a row or
' applies its values, and the bounds are not checked against each other.
Namespace DALDTOs
Public Class DTOTabelaIRS
    Public Property PK_TabelaIRS As Integer
    Public Property Tipo_IRS As String
    Public Property Descricao_IRS As String
    Public Property Limite_Inferior As Double
    Public Property Limite_Superior As Double
    ''' <summary>
    ''' These are six separate columns, Dependente_Zero through Dependente_Cinco, with no indexed
    ''' access. A caller must pick the column by property name.
    ''' </summary>
    Public Property Dependente_Zero As Double
    Public Property Dependente_Um As Double
    Public Property Dependente_Dois As Double
    Public Property Dependente_Tres As Double
    Public Property Dependente_Quatro As Double
    Public Property Dependente_Cinco As Double

    ''' <summary>
    ''' These names begin with an underscore, so the constructor's Me._ assignments for them reach
    ''' the properties themselves. _ParcelaAbaterComFormula is stored next to _ParcelaAbater and the
    ''' three X values, and nothing here chooses between them.
    ''' </summary>
    Public Property _TxMarginalMaxima As Double
    Public Property _ParcelaAbater As Double
    Public Property _ParcelaAbaterComFormula As Boolean
    Public Property _ParcelaAbaterX1 As Double
    Public Property _ParcelaAbaterX2 As Double
    Public Property _ParcelaAbaterX3 As Double
    Public Property _ParcelaAdicionalAbaterDep As Double
    Public Property _TaxaEfetivaMensal As Double

    ''' <summary>
    ''' There are nineteen positional parameters, fifteen of them Double, so a swapped argument
    ''' compiles and quietly moves a value into the wrong column.
    ''' </summary>
    Sub New(PKTabelaIRS As Integer,
               TipoIRS As String,
               DescricaoIRS As String,
               LimiteInferior As Double,
               LimiteSuperior As Double,
               DependenteZero As Double,
               DependenteUm As Double,
               DependenteDois As Double,
               DependenteTres As Double,
               DependenteQuatro As Double,
               DependenteCinco As Double,
               TxMarginalMaxima As Double,
               ParcelaAbater As Double,
               ParcelaAbaterComFormula As Boolean,
               ParcelaAbaterX1 As Double,
               ParcelaAbaterX2 As Double,
               ParcelaAbaterX3 As Double,
               ParcelaAdicionalAbaterDep As Double,
               TaxaEfetivaMensal As Double)

        Me._PK_TabelaIRS = PKTabelaIRS
        Me._Tipo_IRS = TipoIRS
        Me._Descricao_IRS = DescricaoIRS
        Me._Limite_Inferior = LimiteInferior
        Me._Limite_Superior = LimiteSuperior
        Me._Dependente_Zero = DependenteZero
        Me._Dependente_Um = DependenteUm
        Me._Dependente_Dois = DependenteDois
        Me._Dependente_Tres = DependenteTres
        Me._Dependente_Quatro = DependenteQuatro
        Me._Dependente_Cinco = DependenteCinco
        Me._TxMarginalMaxima = TxMarginalMaxima
        Me._ParcelaAbater = ParcelaAbater
        Me._ParcelaAbaterComFormula = ParcelaAbaterComFormula
        Me._ParcelaAbaterX1 = ParcelaAbaterX1
        Me._ParcelaAbaterX2 = ParcelaAbaterX2
        Me._ParcelaAbaterX3 = ParcelaAbaterX3
        Me._ParcelaAdicionalAbaterDep = ParcelaAdicionalAbaterDep
        Me._TaxaEfetivaMensal = TaxaEfetivaMensal
    End Sub
End Class
End Namespace
