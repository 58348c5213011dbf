Namespace DALDTOsPESSOAL
''' <summary>
''' One line of the INSS (Angolan social security) file: the person, days, pay, the event and the rates
''' and amounts of both parts.
''' </summary>
Public Class DTOLinhaFicheiroINSS

    ''' <summary>
    ''' _FKFicheiroINSS links the line to its file and _FKVencimento links it to a payslip.
    ''' _FKPessoal and _NumeroProcesso identify the person.
    ''' </summary>
    Public Property _PKLinhaFicheiroINSS As Integer
    Public Property _FKFicheiroINSS As Integer
    Public Property _FKVencimento As Integer
    Public Property _FKPessoal As Integer
    Public Property _NumeroProcesso As Integer
    Public Property _NomeBeneficiario As String
    Public Property _NumeroINSS As String
    ''' <summary>
    ''' _NumeroDias is a Double, so fractional day counts are kept as given.
    ''' </summary>
    Public Property _NumeroDias As Double
    Public Property _ValorRemuneracao As Double
    Public Property _ValorComissaoBonus As Double
    Public Property _ValorSubFerias As Double
    ''' <summary>
    ''' _TipoEvento holds the event code and _DescricaoTipoEvento holds its text. _DataEvento is a
    ''' string kept in whatever format the caller supplies, not a Date.
    ''' </summary>
    Public Property _TipoEvento As String
    Public Property _DescricaoTipoEvento As String
    Public Property _DataEvento As String
    Public Property _Observacoes As String
    Public Property _RegistoManual As Boolean
    Public Property _CategoriaProfissional As String
    ''' <summary>
    ''' The two rates and the two deduction amounts are stored separately, and nothing here
    ''' recomputes an amount from its rate or pay. A caller that changes _TaxaFuncionario or
    ''' _TaxaEntidade must also update the matching _ValorDesconto value.
    ''' </summary>
    Public Property _TaxaFuncionario As Double
    Public Property _TaxaEntidade As Double
    Public Property _ValorDescontoFuncionario As Double
    Public Property _ValorDescontoEntidade As Double

    ''' <summary>
    ''' The constructor takes twenty-one positional arguments in declaration order. Many of them are
    ''' Double or String values in runs, so the compiler does not catch a misplaced argument.
    ''' </summary>
    Public Sub New(ByVal PKLinhaFicheiroINSS As Integer, ByVal FKFicheiroINSS As Integer, ByVal FKVencimento As Integer, ByVal FKPessoal As Integer, ByVal NumeroProcesso As Integer, ByVal NomeBeneficiario As String, ByVal NumeroINSS As String, ByVal NumeroDias As Double, ByVal ValorRemuneracao As Double, ByVal ValorComissaoBonus As Double, ByVal ValorSubFerias As Double, ByVal TipoEvento As String, ByVal DescricaoTipoEvento As String, ByVal DataEvento As String, ByVal Observacoes As String, ByVal RegistoManual As Boolean, ByVal CategoriaProfissional As String, ByVal TaxaFuncionario As Double, ByVal TaxaEntidade As Double, ByVal ValorDescontoFuncionario As Double, ByVal ValorDescontoEntidade As Double)
        Me._PKLinhaFicheiroINSS = PKLinhaFicheiroINSS
        Me._FKFicheiroINSS = FKFicheiroINSS
        Me._FKVencimento = FKVencimento
        Me._FKPessoal = FKPessoal
        Me._NumeroProcesso = NumeroProcesso
        Me._NomeBeneficiario = NomeBeneficiario
        Me._NumeroINSS = NumeroINSS
        Me._NumeroDias = NumeroDias
        Me._ValorRemuneracao = ValorRemuneracao
        Me._ValorComissaoBonus = ValorComissaoBonus
        Me._ValorSubFerias = ValorSubFerias
        Me._TipoEvento = TipoEvento
        Me._DescricaoTipoEvento = DescricaoTipoEvento
        Me._DataEvento = DataEvento
        Me._Observacoes = Observacoes
        Me._RegistoManual = RegistoManual
        Me._CategoriaProfissional = CategoriaProfissional
        Me._TaxaFuncionario = TaxaFuncionario
        Me._TaxaEntidade = TaxaEntidade
        Me._ValorDescontoFuncionario = ValorDescontoFuncionario
        Me._ValorDescontoEntidade = ValorDescontoEntidade
    End Sub

End Class

End Namespace
