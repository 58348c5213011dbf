' Describes one row of a file: its links (FK_FicheiroSeguros, FK_Vencimento and FK_Pessoal), the
' beneficiary's identifying data, the reference period and kind of remuneration, day counts,
' amounts, and employee and entity rates. Values are stored as given, with no calculation between
' rates, amounts and days. There are two constructors: an empty one that leaves every value at its
' default, and a full one that fills seventeen values but leaves DiasDescontar, SinalDias,
' Desconto, IdTaxa, IdTemp and ValorEntidade at their defaults.
Namespace DALDTOs
Public Class DTOLinhaFicheiroSeguros
    Private _PK_LinhaFicheiroSeguros As Int32
    ''' <summary>
    ''' Nothing checks that FK_FicheiroSeguros matches PK_FicheiroSeguro of the DTOFicheiroSeguros
    ''' whose list holds this row, because the two are set separately.
    ''' </summary>
    Private _FK_FicheiroSeguros As Int32
    Private _FK_Vencimento As Int32
    Private _FK_Pessoal As Int32
    Private _Numero_Processo As Int32
    ''' <summary>
    ''' The field name _Nome_Beneficario differs from the property name Nome_Beneficiario, so a
    ''' search or binding by name must use the property spelling.
    ''' </summary>
    Private _Nome_Beneficario As String
    ''' <summary>
    ''' The birth date and AnoMes_Referencia are held as text with no parsing, so their format is
    ''' whatever the caller writes, and sorting them compares characters rather than dates.
    ''' </summary>
    Private _Data_Nascimento As String
    Private _Numero_SS As String
    Private _AnoMes_Referencia As String
    Private _Sigla_NaturezaRemun As String
    Private _Descricao_NaturezaRemun As String
    ''' <summary>
    ''' The sign is text kept apart from the amount, and nothing here applies it to
    ''' Remuneracao_Final, which keeps whatever sign it was given.
    ''' </summary>
    Private _Sinal_Remuneracao As String
    ''' <summary>
    ''' Numero_Dias is a Double and accepts fractions, while DiasDescontar is a whole number; the
    ''' two are independent, and neither is derived from the other.
    ''' </summary>
    Private _Numero_Dias As Double
    Private _Remuneracao_Final As Double
    ''' <summary>
    ''' Rates and the entity amount are not linked here, so setting Taxa_Entidade and
    ''' Remuneracao_Final leaves ValorEntidade at 0 until the caller assigns it.
    ''' </summary>
    Private _Taxa_Funcionario As Double
    Private _Taxa_Entidade As Double
    ''' <summary>
    ''' Registo_Manual defaults to False and is set only by the caller, and nothing else here
    ''' changes it.
    ''' </summary>
    Private _Registo_Manual As Boolean
    Private _DiasDescontar As Int32
    Private _SinalDias As String
    Private _Desconto As Double
    Private _IdTaxa As Int32
    Private _IdTemp As Int32
    Private _ValorEntidade As Double

    Public Property PK_LinhaFicheiroSeguros() As Int32
        Get
            Return _PK_LinhaFicheiroSeguros
        End Get
        Set(ByVal value As Int32)
            _PK_LinhaFicheiroSeguros = value
        End Set
    End Property

    Public Property FK_FicheiroSeguros() As Int32
        Get
            Return _FK_FicheiroSeguros
        End Get
        Set(ByVal value As Int32)
            _FK_FicheiroSeguros = value
        End Set
    End Property
    Public Property Remuneracao_Final() As Double
        Get
            Return _Remuneracao_Final
        End Get
        Set(ByVal value As Double)
            _Remuneracao_Final = value
        End Set
    End Property

    Public Property DiasDescontar() As Int32
        Get
            Return _DiasDescontar
        End Get
        Set(ByVal value As Int32)
            _DiasDescontar = value
        End Set
    End Property

    Public Property SinalDias() As String
        Get
            Return _SinalDias
        End Get
        Set(ByVal value As String)
            _SinalDias = value
        End Set
    End Property

    Public Property Desconto() As Double
        Get
            Return _Desconto
        End Get
        Set(ByVal value As Double)
            _Desconto = value
        End Set
    End Property
    Public Property IdTaxa() As Int32
        Get
            Return _IdTaxa
        End Get
        Set(ByVal value As Int32)
            _IdTaxa = value
        End Set
    End Property
    Public Property IdTemp() As Int32
        Get
            Return _IdTemp
        End Get
        Set(ByVal value As Int32)
            _IdTemp = value
        End Set
    End Property
    Public Property ValorEntidade() As Double
        Get
            Return _ValorEntidade
        End Get
        Set(ByVal value As Double)
            _ValorEntidade = value
        End Set
    End Property
    Public Property FK_Vencimento() As Int32
        Get
            Return _FK_Vencimento
        End Get
        Set(ByVal value As Int32)
            _FK_Vencimento = value
        End Set
    End Property

    Public Property FK_Pessoal() As Int32
        Get
            Return _FK_Pessoal
        End Get
        Set(ByVal value As Int32)
            _FK_Pessoal = value
        End Set
    End Property

    Public Property Numero_Processo() As Int32
        Get
            Return _Numero_Processo
        End Get
        Set(ByVal value As Int32)
            _Numero_Processo = value
        End Set
    End Property

    Public Property Nome_Beneficiario() As String
        Get
            Return _Nome_Beneficario
        End Get
        Set(ByVal value As String)
            _Nome_Beneficario = value
        End Set
    End Property

    Public Property Data_Nascimento() As String
        Get
            Return _Data_Nascimento
        End Get
        Set(ByVal value As String)
            _Data_Nascimento = value
        End Set
    End Property

    Public Property Numero_SS() As String
        Get
            Return _Numero_SS
        End Get
        Set(ByVal value As String)
            _Numero_SS = value
        End Set
    End Property

    Public Property AnoMes_Referencia() As String
        Get
            Return _AnoMes_Referencia
        End Get
        Set(ByVal value As String)
            _AnoMes_Referencia = value
        End Set
    End Property

    Public Property Sigla_NaturezaRemun() As String
        Get
            Return _Sigla_NaturezaRemun
        End Get
        Set(ByVal value As String)
            _Sigla_NaturezaRemun = value
        End Set
    End Property

    Public Property Descricao_NaturezaRemun() As String
        Get
            Return _Descricao_NaturezaRemun
        End Get
        Set(ByVal value As String)
            _Descricao_NaturezaRemun = value
        End Set
    End Property

    Public Property Sinal_Remuneracao() As String
        Get
            Return _Sinal_Remuneracao
        End Get
        Set(ByVal value As String)
            _Sinal_Remuneracao = value
        End Set
    End Property

    Public Property Numero_Dias() As Double
        Get
            Return _Numero_Dias
        End Get
        Set(ByVal value As Double)
            _Numero_Dias = value
        End Set
    End Property

    Public Property Taxa_Funcionario() As Double
        Get
            Return _Taxa_Funcionario
        End Get
        Set(ByVal value As Double)
            _Taxa_Funcionario = value
        End Set
    End Property

    Public Property Taxa_Entidade() As Double
        Get
            Return _Taxa_Entidade
        End Get
        Set(ByVal value As Double)
            _Taxa_Entidade = value
        End Set
    End Property

    Public Property Registo_Manual() As Boolean
        Get
            Return _Registo_Manual
        End Get
        Set(ByVal value As Boolean)
            _Registo_Manual = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every value at its type default (numbers 0, Registo_Manual False and text members
    ''' Nothing) for callers that fill properties one by one.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(PKLinhaFicheiroSeguros As Int32, FKFicheiroSeguros As Int32, FKVencimento As Int32, FKPessoal As Int32, NumeroProcesso As Int32, NomeBeneficario As String, DataNascimento As String, NumeroSS As String, AnoMesReferencia As String, SiglaNaturezaRemun As String, DescricaoNaturezaRemun As String, SinalRemuneracao As String, NumeroDias As Double, RemuneracaoFinal As Double, TaxaFuncionario As Double, TaxaEntidade As Double, RegistoManual As Boolean)

        ' Some values go through properties and others go straight to fields; the result is the
        ' same, because every setter here only stores its value.
        PK_LinhaFicheiroSeguros = PKLinhaFicheiroSeguros
        FK_FicheiroSeguros = FKFicheiroSeguros
        _FK_Vencimento = FKVencimento
        _FK_Pessoal = FKPessoal
        _Numero_Processo = NumeroProcesso
        _Nome_Beneficario = NomeBeneficario
        _Data_Nascimento = DataNascimento
        _Numero_SS = NumeroSS
        _AnoMes_Referencia = AnoMesReferencia
        _Sigla_NaturezaRemun = SiglaNaturezaRemun
        _Descricao_NaturezaRemun = DescricaoNaturezaRemun
        _Sinal_Remuneracao = SinalRemuneracao
        _Numero_Dias = NumeroDias
        Remuneracao_Final = RemuneracaoFinal
        _Taxa_Funcionario = TaxaFuncionario
        _Taxa_Entidade = TaxaEntidade
        _Registo_Manual = RegistoManual

    End Sub

End Class
End Namespace
