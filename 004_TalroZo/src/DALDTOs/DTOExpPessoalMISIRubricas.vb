Namespace DALDTOs
''' <summary>
''' One academic degree of a person in the MISI staff export.
''' </summary>
Public Class DTOExpPessoalMISIHabilitacao

    Public Property Codigo_FormacaoAcademica As String
    Public Property Codigo_Curso As String
    Public Property Descricao_Curso As String
    Public Property Codigo_Universidade As String
    Public Property Descricao_Universidade As String
    Public Property Classificacao_Curso As String
    Public Property Data_Conclusao As String

End Class

''' <summary>
''' One rubric of a funds request in the MISI export: its classification, the activity, the funding
''' source and the amount.
''' </summary>
Public Class DTOExpPessoalMISIReqFundos

    Public Property Codigo_Rubrica As String
    Public Property Ano_Rubrica As String
    Public Property Mes_Rubrica As String
    Public Property Entidade_Rubrica As String
    Public Property Descricao_Rubrica As String
    Public Property Actividade As Integer
    Public Property Fonte_Financiamento As Integer
    Public Property Valor_Rubrica As Double

    Public Sub New(ByVal CodigoRubrica As String, ByVal AnoRubrica As String, ByVal MesRubrica As String, ByVal EntidadeRubrica As String, ByVal DescricaoRubrica As String, ByVal Actividade As Integer, ByVal FonteFinanciamento As Integer, ByVal ValorRubrica As Double)
        Me.Codigo_Rubrica = CodigoRubrica
        Me.Ano_Rubrica = AnoRubrica
        Me.Mes_Rubrica = MesRubrica
        Me.Entidade_Rubrica = EntidadeRubrica
        Me.Descricao_Rubrica = DescricaoRubrica
        Me.Actividade = Actividade
        Me.Fonte_Financiamento = FonteFinanciamento
        Me.Valor_Rubrica = ValorRubrica
    End Sub

End Class

''' <summary>
''' One pay rubric in the MISI export: economic classification, line and sub-line, amount and funding
''' source.
''' </summary>
Public Class DTOExpPessoalMISIVencimento

    Public Property PK_Vencimento As Integer
    Public Property Classif_Economica As String
    Public Property Classif_Alinea As String
    Public Property Classif_SubAlinea As String
    Public Property Valor_Rubrica As Double
    Public Property Fonte_Financiamento As String

    Public Sub New(ByVal PKVencimento As Integer, ByVal ClassifEconomica As String, ByVal ClassifAlinea As String, ByVal ClassifSubAlinea As String, ByVal ValorRubrica As Double, ByVal FonteFinanciamento As String)
        Me.PK_Vencimento = PKVencimento
        Me.Classif_Economica = ClassifEconomica
        Me.Classif_Alinea = ClassifAlinea
        Me.Classif_SubAlinea = ClassifSubAlinea
        Me.Valor_Rubrica = ValorRubrica
        Me.Fonte_Financiamento = FonteFinanciamento
    End Sub

End Class

End Namespace
