' Carries one balance line by economic classification: key, classification code with Alinea and
' SubAlinea parts, description and three amounts, stored as given by the eight-argument
' constructor.
Namespace DALDTOs

    Public Class DTOExpPessoalMISIBalancete

#Region "Propriedades"

        Public Property PK_ClassifEconomica() As Integer

        Public Property Classif_Economica() As String

        Public Property Classif_Alinea() As String

        Public Property Classif_SubAlinea() As String

        Public Property Classif_Descricao() As String

        ''' <summary>
        ''' The three Double amounts are independent and none is derived here. For example, 100, 60
        ''' and 80 are stored exactly as passed, with no check that they agree.
        ''' </summary>
        Public Property Requisitado_Acumulado() As Double

        Public Property Liquidados_Acumulados() As Double

        Public Property Liquidar_Mes() As Double

#End Region

#Region "Construtor"

        Public Sub New(ByVal PKClassifEconomica As Integer, ByVal ClassifEconomica As String, ByVal ClassifAlinea As String, _
                       ByVal ClassifSubAlinea As String, ByVal ClassifDescricao As String, ByVal RequisitadoAcumulado As Double, _
                       ByVal LiquidadosAcumulados As Double, ByVal LiquidarMes As Double)

            PK_ClassifEconomica = PKClassifEconomica
            Classif_Economica = ClassifEconomica
            Classif_Alinea = ClassifAlinea
            Classif_SubAlinea = ClassifSubAlinea
            Classif_Descricao = ClassifDescricao
            Requisitado_Acumulado = RequisitadoAcumulado
            Liquidados_Acumulados = LiquidadosAcumulados
            Liquidar_Mes = LiquidarMes

        End Sub

#End Region

    End Class

End Namespace
