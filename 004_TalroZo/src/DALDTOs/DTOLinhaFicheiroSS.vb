' Carries one line of an SS file. Twenty-two constructor arguments fill the private fields, and
' seven public auto-properties that the constructor leaves alone are set afterwards for each line.
' Properties pass straight through with no validation, rounding or computed totals, and PKPessoal
' is a read-only view of FK_Pessoal. Dates and year-month values are kept as strings, so nothing
' here parses or checks them.
Namespace DALDTOs
    Public Class DTOLinhaFicheiroSS
        ''' <summary>
        ''' These are the line's key plus the keys of its SS file, its Vencimento row and the
        ''' Pessoal record. They are stored as given, with no check that they are positive or that
        ''' those rows exist.
        ''' </summary>
        Private _PK_LinhaFicheiroSS As Int32
        Private _FK_FicheiroSS As Int32
        Private _FK_Vencimento As Int32
        Private _FK_Pessoal As Int32
        Private _Numero_Processo As Int32
        ''' <summary>
        ''' The field is spelled _Nome_Beneficario, but the public property is Nome_Beneficiario.
        ''' Code that binds or reflects by name must use the property's spelling.
        ''' </summary>
        Private _Nome_Beneficario As String
        ''' <summary>
        ''' Data_Nascimento and AnoMes_Referencia are Strings, so no date parsing or range check
        ''' happens here. Whatever text or Nothing the caller passes is stored as is.
        ''' </summary>
        Private _Data_Nascimento As String
        Private _Numero_SS As String
        Private _AnoMes_Referencia As String
        ''' <summary>
        ''' Sigla_NaturezaRemun and Descricao_NaturezaRemun are stored separately, and the class
        ''' doesn't keep them consistent with each other.
        ''' </summary>
        Private _Sigla_NaturezaRemun As String
        Private _Descricao_NaturezaRemun As String
        ''' <summary>
        ''' The sign is its own text field. It is not applied to any Remuneracao amount, and those
        ''' hold whatever sign the caller gives.
        ''' </summary>
        Private _Sinal_Remuneracao As String
        ''' <summary>
        ''' Numero_Dias is a Double, so a part day can be stored.
        ''' </summary>
        Private _Numero_Dias As Double
        Private _Fonte_Financiamento As String
        ''' <summary>
        ''' Remuneracao_Final is not computed from Remuneracao_111, Remuneracao_123 or
        ''' Remuneracao_242. All four are independent stored values.
        ''' </summary>
        Private _Remuneracao_111 As Double
        Private _Remuneracao_123 As Double
        Private _Remuneracao_242 As Double
        Private _Remuneracao_Final As Double
        ''' <summary>
        ''' Both rates are stored as given, and neither is applied to any amount inside the class.
        ''' </summary>
        Private _Taxa_Funcionario As Double
        Private _Taxa_Entidade As Double
        Private _Registo_Manual As Boolean
        ''' <summary>
        ''' This public auto-property has a leading underscore and is reached under exactly that
        ''' name. It is the last constructor argument.
        ''' </summary>
        Public Property _AlteracaoManual As Boolean
        ' The file's reading per line (the same rules wherever the file is made): its receipt number,
        ' the month it covers ("yyyyMM"), its kind of record (TR_TP_Sigla) and the coverage checks.
        Public Property Numero_Recibo As String
        Public Property AnoMes_Abrangencia As String
        Public Property TR_TP_Sigla As String
        ''' <summary>
        ''' None of the seven properties from Numero_Recibo down to AbrangenciaCooperante is a
        ''' constructor argument. Each new instance therefore starts with Nothing strings and False
        ''' flags until the caller sets them.
        ''' </summary>
        Public Property FaltaAbranger As Boolean
        Public Property Sucesso As Boolean
        Public Property AbrangenciaFecho As Boolean
        Public Property AbrangenciaCooperante As Boolean

        ''' <summary>
        ''' This reads through the FK_Pessoal property, so it always returns the same value, and it
        ''' has no setter of its own.
        ''' </summary>
        Public ReadOnly Property PKPessoal As Integer
            Get
                Return FK_Pessoal
            End Get
        End Property

        ''' <summary>
        ''' Each remaining property passes straight through to its own field.
        ''' </summary>
        Public Property PK_LinhaFicheiroSS() As Int32
            Get
                Return _PK_LinhaFicheiroSS
            End Get
            Set(ByVal value As Int32)
                _PK_LinhaFicheiroSS = value
            End Set
        End Property

        Public Property FK_FicheiroSS() As Int32
            Get
                Return _FK_FicheiroSS
            End Get
            Set(ByVal value As Int32)
                _FK_FicheiroSS = value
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

        Public Property Fonte_Financiamento() As String
            Get
                Return _Fonte_Financiamento
            End Get
            Set(ByVal value As String)
                _Fonte_Financiamento = value
            End Set
        End Property

        Public Property Remuneracao_111() As Double
            Get
                Return _Remuneracao_111
            End Get
            Set(ByVal value As Double)
                _Remuneracao_111 = value
            End Set
        End Property

        ''' <summary>
        ''' The properties are declared in the order 111, 242, 123, but the constructor takes 111,
        ''' 123, 242. Follow the parameter list, not this order, when calling it.
        ''' </summary>
        Public Property Remuneracao_242() As Double
            Get
                Return _Remuneracao_242
            End Get
            Set(ByVal value As Double)
                _Remuneracao_242 = value
            End Set
        End Property

        Public Property Remuneracao_123() As Double
            Get
                Return _Remuneracao_123
            End Get
            Set(ByVal value As Double)
                _Remuneracao_123 = value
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
        ''' Construtor da classe
        ''' </summary>
        ''' <param name="PKLinhaFicheiroSS">PKLinhaFicheiroSS</param>
        ''' <param name="FKFicheiroSS">FKFicheiroSS</param>
        ''' <param name="FKVencimento">FKVencimento</param>
        ''' <param name="FKPessoal">FKPessoal</param>
        ''' <param name="NumeroProcesso">NumeroProcesso</param>
        ''' <param name="NomeBeneficario">NomeBeneficario</param>
        ''' <param name="DataNascimento">DataNascimento</param>
        ''' <param name="NumeroSS">NumeroSS</param>
        ''' <param name="AnoMesReferencia">AnoMesReferencia</param>
        ''' <param name="SiglaNaturezaRemun">SiglaNaturezaRemun</param>
        ''' <param name="DescricaoNaturezaRemun">DescricaoNaturezaRemun</param>
        ''' <param name="SinalRemuneracao">SinalRemuneracao</param>
        ''' <param name="NumeroDias">NumeroDias</param>
        ''' <param name="FonteFinanciamento">FonteFinanciamento</param>
        ''' <param name="Remuneracao111">Remuneracao111</param>
        ''' <param name="Remuneracao123">Remuneracao123</param>
        ''' <param name="Remuneracao242">Remuneracao242</param>
        ''' <param name="RemuneracaoFinal">RemuneracaoFinal</param>
        ''' <param name="TaxaFuncionario">TaxaFuncionario</param>
        ''' <param name="TaxaEntidade">TaxaEntidade</param>
        ''' <param name="RegistoManual">RegistoManual</param>
        ''' <param name="AlteracaoManual">AlteracaoManual</param>
        Public Sub New(ByVal PKLinhaFicheiroSS As Int32, ByVal FKFicheiroSS As Int32, ByVal FKVencimento As Int32, ByVal FKPessoal As Int32, ByVal NumeroProcesso As Int32, ByVal NomeBeneficario As String, ByVal DataNascimento As String, ByVal NumeroSS As String, ByVal AnoMesReferencia As String, ByVal SiglaNaturezaRemun As String, ByVal DescricaoNaturezaRemun As String, ByVal SinalRemuneracao As String, ByVal NumeroDias As Double, ByVal FonteFinanciamento As String, ByVal Remuneracao111 As Double, ByVal Remuneracao123 As Double, ByVal Remuneracao242 As Double, ByVal RemuneracaoFinal As Double, ByVal TaxaFuncionario As Double, ByVal TaxaEntidade As Double, ByVal RegistoManual As Boolean, ByVal AlteracaoManual As Boolean)
            ' This is the only constructor, so there is no parameterless one. The four adjacent
            ' Remuneracao Doubles and the two Taxa Doubles can be swapped without a compile error,
            ' which passing them by name prevents.
            _PK_LinhaFicheiroSS = PKLinhaFicheiroSS
            _FK_FicheiroSS = FKFicheiroSS
            _FK_Vencimento = FKVencimento
            _FK_Pessoal = FKPessoal
            _Numero_Processo = NumeroProcesso
            ' The parameter NomeBeneficario ends up behind the Nome_Beneficiario property.
            _Nome_Beneficario = NomeBeneficario
            _Data_Nascimento = DataNascimento
            _Numero_SS = NumeroSS
            _AnoMes_Referencia = AnoMesReferencia
            _Sigla_NaturezaRemun = SiglaNaturezaRemun
            _Descricao_NaturezaRemun = DescricaoNaturezaRemun
            _Sinal_Remuneracao = SinalRemuneracao
            _Numero_Dias = NumeroDias
            _Fonte_Financiamento = FonteFinanciamento
            _Remuneracao_111 = Remuneracao111
            _Remuneracao_123 = Remuneracao123
            _Remuneracao_242 = Remuneracao242
            _Remuneracao_Final = RemuneracaoFinal
            _Taxa_Funcionario = TaxaFuncionario
            _Taxa_Entidade = TaxaEntidade
            _Registo_Manual = RegistoManual
            ' After this the seven auto-properties from Numero_Recibo on are still at their
            ' defaults.
            _AlteracaoManual = AlteracaoManual

        End Sub
    End Class
End Namespace
