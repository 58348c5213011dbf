Namespace DALDTOs
''' <summary>
''' The pay sheets of one month and funding source, with their descriptions (one per bond or employer
''' contribution) and each description's rubrics.
''' </summary>
Public Class DTOFolhaVencimentos

    ''' <summary>
    ''' Year, month and funding source identify this set of sheets. Folha_Unica is only a stored
    ''' flag; nothing in the class ties it to how many descriptions the list holds.
    ''' </summary>
    Public Property PK_FolhaVencimentos As Integer
    Public Property Ano_Folha As Integer
    Public Property Mes_Folha As Integer
    Public Property Fonte_Financiamento As Integer
    Public Property Folha_Unica As Boolean
    ''' <summary>
    ''' The constructor stores the caller's list object itself, not a copy, so items the caller adds
    ''' or removes later show up here as well.
    ''' </summary>
    Public Property FolhaVenc_Descricao As List(Of DTOFolhaVencimentosDescricao)

    ''' <summary>
    ''' The arguments are positional and are copied into writable properties without checks. A
    ''' Nothing list therefore stays Nothing.
    ''' </summary>
    Public Sub New(ByVal PKFolhaVencimentos As Integer, ByVal AnoFolha As Integer, ByVal MesFolha As Integer, ByVal FonteFinanciamento As Integer, ByVal FolhaUnica As Boolean, ByVal FolhaVencDescricao As List(Of DTOFolhaVencimentosDescricao))
        Me.PK_FolhaVencimentos = PKFolhaVencimentos
        Me.Ano_Folha = AnoFolha
        Me.Mes_Folha = MesFolha
        Me.Fonte_Financiamento = FonteFinanciamento
        Me.Folha_Unica = FolhaUnica
        Me.FolhaVenc_Descricao = FolhaVencDescricao
    End Sub

End Class

''' <summary>
''' One pay sheet: the bond it covers (or the employer's ADSE, CGA or SS part), its number, value,
''' payment date and rubrics.
''' </summary>
Public Class DTOFolhaVencimentosDescricao

    Public Property PK_FolhaVencDescricao As Integer
    Public Property FK_Vinculo As Integer
    Public Property Descricao_Folha As String
    ''' <summary>
    ''' Three independent Booleans mark the employer's ADSE, CGA or SS part. Each is stored as
    ''' given, with no check against the others or against FK_Vinculo.
    ''' </summary>
    Public Property EntidadePatronal_ADSE As Boolean
    Public Property EntidadePatronal_CGA As Boolean
    Public Property EntidadePatronal_SS As Boolean
    Public Property Numero_Folha As Integer
    Public Property Valor_Folha As Double
    ''' <summary>
    ''' This is kept as text rather than Date, so its format is whatever the caller supplies.
    ''' Sorting or comparing it works on characters, not on dates.
    ''' </summary>
    Public Property Data_Pagamento As String
    Public Property FolhaVencDescr_Rubricas As List(Of DTOFolhaVencDescrRubricas)
    ''' <summary>
    ''' Starts from the optional last constructor argument, which is False when the caller leaves it
    ''' out.
    ''' </summary>
    Public Property _RegistoCriado As Boolean

    ''' <summary>
    ''' The first ten arguments are required and RegistoCriado is optional, so a call that stops
    ''' after FolhaVencRubricas gets _RegistoCriado = False.
    ''' </summary>
    Public Sub New(ByVal PKFolhaVencDescricao As Integer, ByVal FKVinculo As Integer, ByVal DescricaoFolha As String, ByVal EntidadePatronalADSE As Boolean, ByVal EntidadePatronalCGA As Boolean, ByVal EntidadePatronalSS As Boolean, ByVal NumeroFolha As Integer, ByVal ValorFolha As Double, ByVal DataPagamento As String, ByVal FolhaVencRubricas As List(Of DTOFolhaVencDescrRubricas), Optional ByVal RegistoCriado As Boolean = False)
        Me.PK_FolhaVencDescricao = PKFolhaVencDescricao
        Me.FK_Vinculo = FKVinculo
        Me.Descricao_Folha = DescricaoFolha
        Me.EntidadePatronal_ADSE = EntidadePatronalADSE
        Me.EntidadePatronal_CGA = EntidadePatronalCGA
        Me.EntidadePatronal_SS = EntidadePatronalSS
        Me.Numero_Folha = NumeroFolha
        Me.Valor_Folha = ValorFolha
        Me.Data_Pagamento = DataPagamento
        Me.FolhaVencDescr_Rubricas = FolhaVencRubricas
        Me._RegistoCriado = RegistoCriado
    End Sub

End Class

''' <summary>
''' One rubric of a pay sheet, its value split by activity code (190, 191, 192, 197, 198, 199, 957, 519).
''' </summary>
Public Class DTOFolhaVencDescrRubricas

    Public Property PK_FolhaVencDescrRubricas As Integer
    Public Property FK_Rubrica As Integer
    Public Property Classificacao_Economica As String
    Public Property Descricao_Rubrica As String
    Public Property Sigla_Rubrica As String
    Public Property Rubrica_Docente As Boolean
    Public Property Rubrica_Retroactivo As Boolean
    ''' <summary>
    ''' Each activity code has its own Double. The constructor stores Valor_Total exactly as passed
    ''' and does not add up the activity values. For example, 100 in Activ190 and 50 in Activ191
    ''' leave Valor_Total at whatever the caller passed, not 150.
    ''' </summary>
    Public Property Activ190_Valor As Double
    Public Property Activ191_Valor As Double
    Public Property Activ192_Valor As Double
    Public Property Activ197_Valor As Double
    Public Property Activ198_Valor As Double
    Public Property Activ199_Valor As Double
    Public Property Activ957_Valor As Double
    Public Property Valor_Total As Double
    Public Property Activ519_Valor As Double

    ''' <summary>
    ''' ActivAnnounce519Valor comes last, after ValorTotal, unlike the other activity values. That
    ''' makes nine Double arguments in a row, where a misplaced one compiles without error. The
    ''' parameter DesignacaoRubrica fills Descricao_Rubrica.
    ''' </summary>
    Public Sub New(ByVal PKFolhaVencDescrRubricas As Integer, ByVal FKRubrica As Integer, ByVal ClassificacaoEconomica As String, ByVal DesignacaoRubrica As String, ByVal SiglaRubrica As String, ByVal RubricaDocente As Boolean, ByVal RubricaRetroactivo As Boolean, ByVal Activ190Valor As Double, ByVal Activ191Valor As Double, ByVal Activ192Valor As Double, ByVal Activ197Valor As Double, ByVal Activ198Valor As Double, ByVal Activ199Valor As Double, ByVal Activ957Valor As Double, ByVal ValorTotal As Double, ByVal Activ519Valor As Double)
        Me.PK_FolhaVencDescrRubricas = PKFolhaVencDescrRubricas
        Me.FK_Rubrica = FKRubrica
        Me.Classificacao_Economica = ClassificacaoEconomica
        Me.Descricao_Rubrica = DesignacaoRubrica
        Me.Sigla_Rubrica = SiglaRubrica
        Me.Rubrica_Docente = RubricaDocente
        Me.Rubrica_Retroactivo = RubricaRetroactivo
        Me.Activ190_Valor = Activ190Valor
        Me.Activ191_Valor = Activ191Valor
        Me.Activ192_Valor = Activ192Valor
        Me.Activ197_Valor = Activ197Valor
        Me.Activ198_Valor = Activ198Valor
        Me.Activ199_Valor = Activ199Valor
        Me.Activ957_Valor = Activ957Valor
        Me.Valor_Total = ValorTotal
        Me.Activ519_Valor = Activ519Valor
    End Sub

End Class

''' <summary>
''' An unpaid pay sheet with the deductions it carries.
''' </summary>
Partial Public Class DTOFolhaVencimentosDescontos

    ''' <summary>
    ''' This holds the same key that the read-only FK_FolhaVencimentosDescricao, in the other part
    ''' of the class, returns.
    ''' </summary>
    Public Property PK_FolhaVencDescricao As Integer
    Public Property Mes_Folha As Integer
    Public Property Descricao_Folha As String
    Public Property Numero_Folha As Integer
    ''' <summary>
    ''' Valor_Folha, Valor_Descontos and Valor_Liquido are three stored Doubles, and none is
    ''' computed from the others or from Descontos_Folha. A sheet of 1000 with 200 in deductions
    ''' shows 800 net only if the caller passed 800.
    ''' </summary>
    Public Property Valor_Folha As Double
    Public Property Valor_Descontos As Double
    Public Property Valor_Liquido As Double
    Public Property Data_Pagamento As String
    Public Property Descontos_Folha As List(Of DTODescontos)

    ''' <summary>
    ''' There are nine positional arguments. FK_Vinculo, declared in the other part of the class, is
    ''' not among them, so it stays at the Integer default of 0 until something sets it.
    ''' </summary>
    Public Sub New(ByVal PKFolhaVencDescricao As Integer, ByVal MesFolha As Integer, ByVal DescricaoFolha As String, ByVal NumeroFolha As Integer, ByVal ValorFolha As Double, ByVal ValorDescontos As Double, ByVal ValorLiquido As Double, ByVal DataPagamento As String, ByVal DescontosFolha As List(Of DTODescontos))
        Me.PK_FolhaVencDescricao = PKFolhaVencDescricao
        Me.Mes_Folha = MesFolha
        Me.Descricao_Folha = DescricaoFolha
        Me.Numero_Folha = NumeroFolha
        Me.Valor_Folha = ValorFolha
        Me.Valor_Descontos = ValorDescontos
        Me.Valor_Liquido = ValorLiquido
        Me.Data_Pagamento = DataPagamento
        Me.Descontos_Folha = DescontosFolha
    End Sub

End Class

End Namespace
