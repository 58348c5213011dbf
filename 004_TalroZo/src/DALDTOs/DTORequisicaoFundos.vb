Namespace DALDTOs
''' <summary>
''' A funds request of a month and funding source, with its rubrics.
''' </summary>
Public Class DTORequisicaoFundos

    Public Property PK_RequisicaoFundos As Integer
    Public Property Fonte_Financiamento As Integer
    Public Property Numero_Requisicao As String
    Public Property Observacoes_Requisicao As String
    Public Property ReqFundos_Rubricas As List(Of DTORequisicaoFundosRubrica)

End Class

''' <summary>
''' One rubric of a funds request and its value.
''' </summary>
Partial Public Class DTORequisicaoFundosRubrica

    Public Property PK_RequisicaoFundosRubrica As Integer
    Public Property FK_Rubrica As Integer
    Public Property Valor_Rubrica As Double

End Class

''' <summary>
''' A plan of how a month's funds are spent, by rubric.
''' </summary>
Public Class DTOPlanoAplicacaoVerbas

    Public Property PK_PlanoAplicacaoVerbas As Integer
    Public Property Fonte_Financiamento As Integer
    Public Property AplicacaoVerbas_Rubricas As List(Of DTORequisicaoFundosRubrica)

End Class

End Namespace
