Namespace DALDTOs
''' <summary>
''' One deduction line of a payslip, with the detail of the deductions that have one (IRS, supplementary
''' IRS, ADSE, Social Security, CGA).
''' </summary>
Public Class DTOVencimentoDesconto

    Public Property PK_DescontoVencimento As Integer
    Public Property FK_Vencimento As Integer
    Public Property FK_Desconto As Integer
    Public Property Nome_Desconto As String
    Public Property Descricao_Desconto As String
    ''' <summary>
    ''' Tipo_Desconto is an Integer rather than eTipoDesconto, so it holds any kind number,
    ''' including ones the enum below does not name.
    ''' </summary>
    Public Property Tipo_Desconto As Integer
    Public Property Valor_Desconto As Double
    Public Property TaxaIRS_Retroactivo As Double
    Public Property TaxaIRS_Vencimento As Double
    Public Property _TaxaIRSEfetivaMensal As Double
    ''' <summary>
    ''' IRS and supplementary IRS detail are single objects, while ADSE, SS and CGA detail are
    ''' lists. After the parameterless constructor all five are Nothing until set, so code reading
    ''' them must check first.
    ''' </summary>
    Public Property DTO_DescADSE As List(Of DTOVencimentoDescontoADSE)
    Public Property DTO_DescIRS As DTOVencimentoDescontoIRS
    Public Property DTO_DescIRSSuplementar As DTOVencimentoDescIRSSuplementar
    Public Property DTO_DescSS As List(Of DTOVencimentoDescontoSS)
    Public Property DTO_DescCGA As List(Of DTOVencimentoDescontoCGA)
    Public Property _ValorDescontoMultiMoeda As Double
    Public Property _ObservacoesVencDesconto As String
    Public Property _FKPessoalDesconto As Integer
    Public Property _ValorIncidenciaDesconto As Double
    Public Property _ValorDescontoDaEntidade As Double
    Public Property _TaxaPT As Double
    Public Property _IncidenciaVBPT As Double
    Public Property _DescontoVBPT As Double
    Public Property _EntidadeVBPT As Double

    ''' <summary>
    ''' The deduction kinds (Descontos.TipoDesconto) that have their own detail or rules.
    ''' </summary>
    Public Enum eTipoDesconto
        ''' <summary>
        ''' These are fixed numbers matched against stored kind values, so renumbering one would
        ''' break that match. IRS_Suplementar at 555 sits well outside the run of 3 to 33 used by
        ''' the others.
        ''' </summary>
        ADSE = 3
        CGA = 4
        IRS = 5
        Penhora = 9
        SeguracaSocial = 12
        ADSE_AP = 33
        IRS_Suplementar = 555
    End Enum

    ''' <summary>
    ''' Leaves every Double at 0 and every String, list and detail object at Nothing, so callers
    ''' using it set the fields they need afterwards.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies the 24 arguments into the like-named properties in declaration order, with no checks.
    ''' The five detail arguments are kept by reference, so later changes to the caller's lists or
    ''' objects show through this DTO.
    ''' </summary>
    Public Sub New(ByVal PKDescontoVencimento As Integer, ByVal FKVencimento As Integer, ByVal FKDesconto As Integer, ByVal NomeDesconto As String, ByVal DescricaoDesconto As String, ByVal TipoDesconto As Integer, ByVal ValorDesconto As Double, ByVal TaxaIRSRetroactivo As Double, ByVal TaxaIRSVencimento As Double, ByVal TaxaIRSEfetivaMensal As Double, ByVal DTODescADSE As List(Of DTOVencimentoDescontoADSE), ByVal DTODescIRS As DTOVencimentoDescontoIRS, ByVal DTODescIRSSuplementar As DTOVencimentoDescIRSSuplementar, ByVal DTODescSS As List(Of DTOVencimentoDescontoSS), ByVal DTODescCGA As List(Of DTOVencimentoDescontoCGA), ByVal ValorDescontoMultiMoeda As Double, ByVal ObservacoesVencDesconto As String, ByVal FKPessoalDesconto As Integer, ByVal ValorIncidenciaDesconto As Double, ByVal ValorDescontoDaEntidade As Double, ByVal TaxaPT As Double, ByVal IncidenciaVBPT As Double, ByVal DescontoVBPT As Double, ByVal EntidadeVBPT As Double)
        Me.PK_DescontoVencimento = PKDescontoVencimento
        Me.FK_Vencimento = FKVencimento
        Me.FK_Desconto = FKDesconto
        Me.Nome_Desconto = NomeDesconto
        Me.Descricao_Desconto = DescricaoDesconto
        Me.Tipo_Desconto = TipoDesconto
        Me.Valor_Desconto = ValorDesconto
        Me.TaxaIRS_Retroactivo = TaxaIRSRetroactivo
        Me.TaxaIRS_Vencimento = TaxaIRSVencimento
        Me._TaxaIRSEfetivaMensal = TaxaIRSEfetivaMensal
        Me.DTO_DescADSE = DTODescADSE
        Me.DTO_DescIRS = DTODescIRS
        Me.DTO_DescIRSSuplementar = DTODescIRSSuplementar
        Me.DTO_DescSS = DTODescSS
        Me.DTO_DescCGA = DTODescCGA
        Me._ValorDescontoMultiMoeda = ValorDescontoMultiMoeda
        Me._ObservacoesVencDesconto = ObservacoesVencDesconto
        Me._FKPessoalDesconto = FKPessoalDesconto
        Me._ValorIncidenciaDesconto = ValorIncidenciaDesconto
        Me._ValorDescontoDaEntidade = ValorDescontoDaEntidade
        Me._TaxaPT = TaxaPT
        Me._IncidenciaVBPT = IncidenciaVBPT
        Me._DescontoVBPT = DescontoVBPT
        Me._EntidadeVBPT = EntidadeVBPT
    End Sub

End Class

End Namespace
