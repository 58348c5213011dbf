' Holds one row of a family subsidy table: a key, a bracket name, lower and upper bounds, and
' three amounts named for the Ate12, Entre12e36 and Maior12 month ranges. The constructor takes
' all seven values and stores them unchecked.
Namespace DALDTOs
Public Class DTOTabelaSubsidioFamiliar
    Public Property PK_TabelaSubFamiliar As Integer
    Public Property Nome_Escalao As String
    Public Property Limite_Inferior As Double
    Public Property Limite_Superior As Double
    Public Property Ate12_Meses As Double
    Public Property Maior12_Meses As Double

    ''' <summary>
    ''' This property is declared apart from the other amounts and passed last to the constructor,
    ''' so the argument order does not follow the month ranges.
    ''' </summary>
    Public Property _Entre12e36Meses As Double
    Sub New(PKTabelaSubFamiliar As Integer,
               NomeEscalao As String,
               LimiteInferior As Double,
               LimiteSuperior As Double,
               Ate12Meses As Double,
               Maior12Meses As Double,
               Entre12e36Meses As Double)

        Me._PK_TabelaSubFamiliar = PKTabelaSubFamiliar
        Me._Nome_Escalao = NomeEscalao
        Me._Limite_Inferior = LimiteInferior
        Me._Limite_Superior = LimiteSuperior
        Me._Ate12_Meses = Ate12Meses
        Me._Maior12_Meses = Maior12Meses
        Me._Entre12e36Meses = Entre12e36Meses
    End Sub
End Class
End Namespace
