Namespace DALDTOsSASE
''' <summary>
''' A charge (commitment) of the social services' economic year as its services pass it on: requisition,
''' RDF, supplier, totals, the cash-sheet movement that paid it, invoice, payment, sector, commitment,
''' economic classification, payment authorisation, off-budget flag and the charge it reverses. Dates are
''' dd-mm-yyyy texts ("" or "--" when unset). The constructor takes its values by position.
''' </summary>
Public Class DTOEncargo

    ''' <summary>
    ''' The constructor takes its values by position: callers must pass thirty-nine arguments in
    ''' this order. Many neighbours share a type, such as numeroRequisicao and numeroRDF (Integer)
    ''' or the date texts dataRequisicao and dataRDF, so swapping two of them still compiles and
    ''' files each value under the other's property.
    ''' </summary>
    Public Sub New(ByVal pkEncargo As Integer, ByVal numeroRequisicao As Integer, ByVal codigoRequisicao As String, ByVal numeroRDF As Integer, ByVal codigoRDF As String,
                   ByVal dataRequisicao As String, ByVal dataRDF As String, ByVal fkFornecedor As Integer, ByVal nomeFornecedor As String,
                   ByVal valorTotalSemIva As Double, ByVal valorTotalIva As Double, ByVal valorTotalComIva As Double, ByVal fkFolhaCofreMovimento As Integer,
                   ByVal numDoc As Integer, ByVal dataFatura As String, ByVal numeroFatura As String, ByVal fkTipoPagamento As Integer, ByVal dataPagamento As String,
                   ByVal listaDocumentos As String, ByVal fkSetor As Integer, ByVal setor As String, ByVal numeroCompromisso As Integer, ByVal dataCompromisso As String,
                   ByVal documentos As List(Of DTODocumentosEncargo), ByVal fkClEconomica As Integer, ByVal clEconomica As String, ByVal ff As String,
                   ByVal atividade As String, ByVal numAutorizacao As Integer, ByVal dataAutorizacaoPag As String, ByVal observacoes As String,
                   ByVal fkRubricaColuna6 As Integer, ByVal extraOrcamental As Boolean, ByVal fkFolio As Integer, ByVal fkEncargoEstornado As Integer,
                   ByVal numExtraO As Integer, ByVal valorTotalSemIvaInicial As Double, ByVal valorTotalIvaInicial As Double, ByVal valorTotalComIvaInicial As Double)
        ' The properties set here use underscore names, so each differs from its camel-case
        ' parameter and the assignment reaches the property.
        PK_Encargo = pkEncargo
        Numero_Requisicao = numeroRequisicao
        Codigo_Requisicao = codigoRequisicao
        Numero_RDF = numeroRDF
        Codigo_RDF = codigoRDF
        Data_Requisicao = dataRequisicao
        Data_RDF = dataRDF
        FK_Fornecedor = fkFornecedor
        Nome_Fornecedor = nomeFornecedor
        ' The three totals are stored as passed. Nothing here checks that without-VAT plus VAT
        ' equals with-VAT, so 100, 23 and 124 would be kept as they are.
        Valor_TotalSemIva = valorTotalSemIva
        Valor_TotalIva = valorTotalIva
        Valor_TotalComIva = valorTotalComIva
        ' This is an Integer key of the cash-sheet movement that paid the charge. This type does
        ' not load the movement itself.
        FK_FolhaCofreMovimento = fkFolhaCofreMovimento
        NumDoc = numDoc
        Data_Fatura = dataFatura
        Numero_Fatura = numeroFatura
        FK_TipoPagamento = fkTipoPagamento
        Data_Pagamento = dataPagamento
        Lista_Documentos = listaDocumentos
        FK_Setor = fkSetor
        Setor = setor
        NumeroCompromisso = numeroCompromisso
        DataCompromisso = dataCompromisso
        Documentos = documentos
        FK_ClEconomica = fkClEconomica
        ClEconomica = clEconomica
        Ff = ff
        Atividade = atividade
        NumAutorizacao = numAutorizacao
        Data_AutorizacaoPag = dataAutorizacaoPag
        Observacoes = observacoes
        FK_RubricaColuna6 = fkRubricaColuna6
        ExtraOrcamental = extraOrcamental
        FK_Folio = fkFolio
        ' This is the one property with a leading underscore, so code that reads the reversed
        ' charge's key must use exactly _FKEncargoEstornado.
        _FKEncargoEstornado = fkEncargoEstornado
        NumExtraO = numExtraO
        ValorTotalSemIvaInicial = valorTotalSemIvaInicial
        ValorTotalIvaInicial = valorTotalIvaInicial
        ValorTotalComIvaInicial = valorTotalComIvaInicial
    End Sub

    Property PK_Encargo As Integer
    Property Numero_Requisicao As Integer
    Property Codigo_Requisicao As String
    Property Numero_RDF As Integer
    Property Codigo_RDF As String
    ''' <summary>
    ''' The dates are texts, so comparing them as strings does not follow time. "02-01-2020" sorts
    ''' before "15-12-2019" because '0' is less than '1', even though it is the later date.
    ''' </summary>
    Property Data_Requisicao As String
    Property Data_RDF As String
    Property FK_Fornecedor As Integer
    Property Nome_Fornecedor As String
    ''' <summary>
    ''' The totals are Double, so sums of them can carry binary rounding, such as 0.1 + 0.2 not
    ''' being exactly 0.3. Round before comparing two totals for equality.
    ''' </summary>
    Property Valor_TotalSemIva As Double
    Property Valor_TotalIva As Double
    Property Valor_TotalComIva As Double
    Property FK_FolhaCofreMovimento As Integer
    Property NumDoc As Integer
    Property Data_Fatura As String
    Property Numero_Fatura As String
    Property FK_TipoPagamento As Integer
    Property Data_Pagamento As String
    ''' <summary>The attachments' list as text ("..." when there is none).</summary>
    Property Lista_Documentos As String
    Property FK_Setor As Integer
    Property Setor As String
    Property NumeroCompromisso As Integer
    Property DataCompromisso As String
    ''' <summary>
    ''' The list is held by reference, so adding to it through the caller's variable or through this
    ''' property changes the same list.
    ''' </summary>
    Property Documentos As List(Of DTODocumentosEncargo)
    Property FK_ClEconomica As Integer
    Property ClEconomica As String
    Property Ff As String
    Property Atividade As String
    Property NumAutorizacao As Integer
    Property Data_AutorizacaoPag As String
    Property Observacoes As String
    Property FK_RubricaColuna6 As Integer
    ''' <summary>
    ''' As a Boolean auto-property, this is False unless set.
    ''' </summary>
    Property ExtraOrcamental As Boolean
    Property FK_Folio As Integer
    ''' <summary>The charge this one reverses (0 when none).</summary>
    Property _FKEncargoEstornado As Integer
    Property NumExtraO As Integer
    ''' <summary>
    ''' These three mirror Valor_TotalSemIva, Valor_TotalIva and Valor_TotalComIva as separate
    ''' values. Changing the current totals does not touch these.
    ''' </summary>
    Property ValorTotalSemIvaInicial As Double
    Property ValorTotalIvaInicial As Double
    Property ValorTotalComIvaInicial As Double

End Class

''' <summary>
''' A document of a charge (its list is carried by DTOEncargo.Documentos); no caller reads its fields.
''' </summary>
Public Class DTODocumentosEncargo
End Class
End Namespace
