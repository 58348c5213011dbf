' Carries one line of an IRS file as a plain data holder, with each of the 37 constructor
' arguments stored once and returned unchanged by its property. No property checks, rounds or
' derives anything. The constructor is called positionally, so the argument order alone decides
' which field a value ends up in. Besides the identity columns, the line holds year amounts,
' contribution amounts and three groups that each repeat the same five amounts. A read-only NIF
' alias and two public auto-properties sit beside the ordinary field-backed properties.
Namespace DALDTOs
    Public Class DTOLinhaFicheiroIRS
        ''' <summary>
        ''' These are the line's own key, the key of the IRS file it belongs to and the key of the
        ''' Pessoal record it describes. The class stores them as given and never checks that they
        ''' are positive or that the rows they name exist.
        ''' </summary>
        Private _PK_LinhaFicheiroIRS As Int32
        Private _FK_FicheiroIRS As Int32
        Private _FK_Pessoal As Int32
        ''' <summary>
        ''' Process number, name and NIF are held on the line as plain values. The NIF is a String,
        ''' so leading zeros are kept, and no length or check digit is tested here.
        ''' </summary>
        Private _Numero_Processo As Int32
        Private _Nome_Funcionario As String
        Private _NIF_Funcionario As String
        ''' <summary>
        ''' The value for earlier years and the number of years it covers are stored independently.
        ''' A nonzero value with a zero count, or the reverse, is accepted.
        ''' </summary>
        Private _AnosAnteriores_Valor As Double
        Private _AnosAnteriores_NumAnos As Int32
        ''' <summary>
        ''' These are year totals that are not derived from the three five-amount groups further
        ''' down. Keeping them consistent with those groups is left to whoever builds the line.
        ''' </summary>
        Private _Rendimentos_Ano As Double
        Private _Retencao_Ano As Double
        Private _Tributavel_IRSSuplementar As Double
        Private _Desconto_IRSSuplementar As Double
        ''' <summary>
        ''' Contribuicao_Final is not computed from the three contributions before it. For example,
        ''' CGA 10, ADSE 5 and SS 0 do not make it 15 unless the caller passes 15.
        ''' </summary>
        Private _Contribuicao_CGA As Double
        Private _Contribuicao_ADSE As Double
        Private _Contribuicao_SS As Double
        Private _Contribuicao_Final As Double
        Private _Quotizacao_Sindicatos As Double
        ''' <summary>
        ''' Tipo_Rendimento and Local_Rendimento are free text, with no list of allowed codes
        ''' enforced. Nothing is stored as Nothing.
        ''' </summary>
        Private _Tipo_Rendimento As String
        Private _Local_Rendimento As String
        ''' <summary>
        ''' This is the first of three groups (Sujeito, NaoSujeito, Isento), each with the same five
        ''' amounts in the same order: Rendimentos, IRS, Contribuicoes, Sindicatos, Sobretaxa. The
        ''' constructor takes the groups in that order as five adjacent Doubles each, so an argument
        ''' shifted by one still compiles and moves every later value into the wrong slot.
        ''' </summary>
        Private _Sujeito_Rendimentos As Double
        Private _Sujeito_IRS As Double
        Private _Sujeito_Contribuicoes As Double
        Private _Sujeito_Sindicatos As Double
        Private _Sujeito_Sobretaxa As Double
        ''' <summary>
        ''' The NaoSujeito group repeats the Sujeito group's five amounts in the same order.
        ''' </summary>
        Private _NaoSujeito_Rendimentos As Double
        Private _NaoSujeito_IRS As Double
        Private _NaoSujeito_Contribuicoes As Double
        Private _NaoSujeito_Sindicatos As Double
        Private _NaoSujeito_Sobretaxa As Double
        ''' <summary>
        ''' The Isento group is the third repeat of the same five amounts. Nothing here makes the
        ''' three groups add up to Rendimentos_Ano or Retencao_Ano.
        ''' </summary>
        Private _Isento_Rendimentos As Double
        Private _Isento_IRS As Double
        Private _Isento_Contribuicoes As Double
        Private _Isento_Sindicatos As Double
        Private _Isento_Sobretaxa As Double
        ''' <summary>
        ''' This flag is independent of _AlteracaoManual below, so a line can carry either flag,
        ''' both or neither.
        ''' </summary>
        Private _Registo_Manual As Boolean
        ''' <summary>
        ''' These public auto-properties have names starting with an underscore, and callers reach
        ''' them under exactly these names. Dropping the underscore breaks every caller. Unlike the
        ''' other values they are stored without a declared private field.
        ''' </summary>
        Public Property _ContribuicoesFacultativas As Double
        Public Property _AlteracaoManual As Boolean

        ''' <summary>
        ''' Every property from here down passes straight through to its own private field. Reading
        ''' right after writing returns the same value, and setting one never changes another. The
        ''' one exception is NIF, which reads the same field as NIF_Funcionario.
        ''' </summary>
        Public Property PK_LinhaFicheiroIRS() As Int32
            Get
                Return _PK_LinhaFicheiroIRS
            End Get
            Set(ByVal value As Int32)
                _PK_LinhaFicheiroIRS = value
            End Set
        End Property

        Public Property FK_FicheiroIRS() As Int32
            Get
                Return _FK_FicheiroIRS
            End Get
            Set(ByVal value As Int32)
                _FK_FicheiroIRS = value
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

        ''' <summary>
        ''' The process number is stored apart from FK_Pessoal, and the class doesn't require the
        ''' two to match the same Pessoal record.
        ''' </summary>
        Public Property Numero_Processo() As Int32
            Get
                Return _Numero_Processo
            End Get
            Set(ByVal value As Int32)
                _Numero_Processo = value
            End Set
        End Property

        Public Property Nome_Funcionario() As String
            Get
                Return _Nome_Funcionario
            End Get
            Set(ByVal value As String)
                _Nome_Funcionario = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this also changes what NIF returns, because both properties read
        ''' _NIF_Funcionario.
        ''' </summary>
        Public Property NIF_Funcionario() As String
            Get
                Return _NIF_Funcionario
            End Get
            Set(ByVal value As String)
                _NIF_Funcionario = value
            End Set
        End Property

        ''' <summary>The NIF under the short name the IRS checks read.</summary>
        Public ReadOnly Property NIF() As String
            Get
                ' NIF has no setter, so any change has to go through NIF_Funcionario.
                Return _NIF_Funcionario
            End Get
        End Property

        Public Property AnosAnteriores_Valor() As Double
            Get
                Return _AnosAnteriores_Valor
            End Get
            Set(ByVal value As Double)
                _AnosAnteriores_Valor = value
            End Set
        End Property

        ''' <summary>
        ''' This is an Int32 count, so a fractional number of years can't be held.
        ''' </summary>
        Public Property AnosAnteriores_NumAnos() As Int32
            Get
                Return _AnosAnteriores_NumAnos
            End Get
            Set(ByVal value As Int32)
                _AnosAnteriores_NumAnos = value
            End Set
        End Property

        Public Property Rendimentos_Ano() As Double
            Get
                Return _Rendimentos_Ano
            End Get
            Set(ByVal value As Double)
                _Rendimentos_Ano = value
            End Set
        End Property

        Public Property Retencao_Ano() As Double
            Get
                Return _Retencao_Ano
            End Get
            Set(ByVal value As Double)
                _Retencao_Ano = value
            End Set
        End Property

        Public Property Tributavel_IRSSuplementar() As Double
            Get
                Return _Tributavel_IRSSuplementar
            End Get
            Set(ByVal value As Double)
                _Tributavel_IRSSuplementar = value
            End Set
        End Property

        Public Property Desconto_IRSSuplementar() As Double
            Get
                Return _Desconto_IRSSuplementar
            End Get
            Set(ByVal value As Double)
                _Desconto_IRSSuplementar = value
            End Set
        End Property

        Public Property Contribuicao_CGA() As Double
            Get
                Return _Contribuicao_CGA
            End Get
            Set(ByVal value As Double)
                _Contribuicao_CGA = value
            End Set
        End Property

        Public Property Contribuicao_ADSE() As Double
            Get
                Return _Contribuicao_ADSE
            End Get
            Set(ByVal value As Double)
                _Contribuicao_ADSE = value
            End Set
        End Property

        Public Property Contribuicao_SS() As Double
            Get
                Return _Contribuicao_SS
            End Get
            Set(ByVal value As Double)
                _Contribuicao_SS = value
            End Set
        End Property

        ''' <summary>
        ''' This returns only the stored value, never a sum of Contribuicao_CGA, Contribuicao_ADSE
        ''' and Contribuicao_SS.
        ''' </summary>
        Public Property Contribuicao_Final() As Double
            Get
                Return _Contribuicao_Final
            End Get
            Set(ByVal value As Double)
                _Contribuicao_Final = value
            End Set
        End Property

        Public Property Quotizacao_Sindicatos() As Double
            Get
                Return _Quotizacao_Sindicatos
            End Get
            Set(ByVal value As Double)
                _Quotizacao_Sindicatos = value
            End Set
        End Property

        ''' <summary>
        ''' This returns Nothing when Nothing was passed to the constructor, so code that formats or
        ''' compares it must allow for that.
        ''' </summary>
        Public Property Tipo_Rendimento() As String
            Get
                Return _Tipo_Rendimento
            End Get
            Set(ByVal value As String)
                _Tipo_Rendimento = value
            End Set
        End Property

        Public Property Local_Rendimento() As String
            Get
                Return _Local_Rendimento
            End Get
            Set(ByVal value As String)
                _Local_Rendimento = value
            End Set
        End Property

        ''' <summary>
        ''' The three groups' properties follow the same five-amount order as their fields, which
        ''' helps when mapping them to columns one to one.
        ''' </summary>
        Public Property Sujeito_Rendimentos() As Double
            Get
                Return _Sujeito_Rendimentos
            End Get
            Set(ByVal value As Double)
                _Sujeito_Rendimentos = value
            End Set
        End Property

        Public Property Sujeito_IRS() As Double
            Get
                Return _Sujeito_IRS
            End Get
            Set(ByVal value As Double)
                _Sujeito_IRS = value
            End Set
        End Property

        Public Property Sujeito_Contribuicoes() As Double
            Get
                Return _Sujeito_Contribuicoes
            End Get
            Set(ByVal value As Double)
                _Sujeito_Contribuicoes = value
            End Set
        End Property

        Public Property Sujeito_Sindicatos() As Double
            Get
                Return _Sujeito_Sindicatos
            End Get
            Set(ByVal value As Double)
                _Sujeito_Sindicatos = value
            End Set
        End Property

        Public Property Sujeito_Sobretaxa() As Double
            Get
                Return _Sujeito_Sobretaxa
            End Get
            Set(ByVal value As Double)
                _Sujeito_Sobretaxa = value
            End Set
        End Property

        Public Property NaoSujeito_Rendimentos() As Double
            Get
                Return _NaoSujeito_Rendimentos
            End Get
            Set(ByVal value As Double)
                _NaoSujeito_Rendimentos = value
            End Set
        End Property

        Public Property NaoSujeito_IRS() As Double
            Get
                Return _NaoSujeito_IRS
            End Get
            Set(ByVal value As Double)
                _NaoSujeito_IRS = value
            End Set
        End Property

        Public Property NaoSujeito_Contribuicoes() As Double
            Get
                Return _NaoSujeito_Contribuicoes
            End Get
            Set(ByVal value As Double)
                _NaoSujeito_Contribuicoes = value
            End Set
        End Property

        Public Property NaoSujeito_Sindicatos() As Double
            Get
                Return _NaoSujeito_Sindicatos
            End Get
            Set(ByVal value As Double)
                _NaoSujeito_Sindicatos = value
            End Set
        End Property

        Public Property NaoSujeito_Sobretaxa() As Double
            Get
                Return _NaoSujeito_Sobretaxa
            End Get
            Set(ByVal value As Double)
                _NaoSujeito_Sobretaxa = value
            End Set
        End Property

        Public Property Isento_Rendimentos() As Double
            Get
                Return _Isento_Rendimentos
            End Get
            Set(ByVal value As Double)
                _Isento_Rendimentos = value
            End Set
        End Property

        Public Property Isento_IRS() As Double
            Get
                Return _Isento_IRS
            End Get
            Set(ByVal value As Double)
                _Isento_IRS = value
            End Set
        End Property

        Public Property Isento_Contribuicoes() As Double
            Get
                Return _Isento_Contribuicoes
            End Get
            Set(ByVal value As Double)
                _Isento_Contribuicoes = value
            End Set
        End Property

        Public Property Isento_Sindicatos() As Double
            Get
                Return _Isento_Sindicatos
            End Get
            Set(ByVal value As Double)
                _Isento_Sindicatos = value
            End Set
        End Property

        Public Property Isento_Sobretaxa() As Double
            Get
                Return _Isento_Sobretaxa
            End Get
            Set(ByVal value As Double)
                _Isento_Sobretaxa = value
            End Set
        End Property

        ''' <summary>
        ''' Registo_Manual has its own field, while _AlteracaoManual is a separate public
        ''' auto-property with no link between the two.
        ''' </summary>
        Public Property Registo_Manual() As Boolean
            Get
                Return _Registo_Manual
            End Get
            Set(ByVal value As Boolean)
                _Registo_Manual = value
            End Set
        End Property

        ''' <summary>
        ''' Construtor
        ''' </summary>
        ''' <param name="PKLinhaFicheiroIRS">PKLinhaFicheiroIRS</param>
        ''' <param name="FKFicheiroIRS">FKFicheiroIRS</param>
        ''' <param name="FKPessoal">FKPessoal</param>
        ''' <param name="NumeroProcesso">NumeroProcesso</param>
        ''' <param name="NomeFuncionario">NomeFuncionario</param>
        ''' <param name="NIFFuncionario">NIFFuncionario</param>
        ''' <param name="AnosAnterioresValor">AnosAnterioresValor</param>
        ''' <param name="AnosAnterioresNumAnos">AnosAnterioresNumAnos</param>
        ''' <param name="RendimentosAno">RendimentosAno</param>
        ''' <param name="RetencaoAno">RetencaoAno</param>
        ''' <param name="TributavelIRSSuplementar">TributavelIRSSuplementar</param>
        ''' <param name="DescontoIRSSuplementar">DescontoIRSSuplementar</param>
        ''' <param name="ContribuicaoCGA">ContribuicaoCGA</param>
        ''' <param name="ContribuicaoADSE">ContribuicaoADSE</param>
        ''' <param name="ContribuicaoSS">ContribuicaoSS</param>
        ''' <param name="ContribuicaoFinal">ContribuicaoFinal</param>
        ''' <param name="QuotizacaoSindicatos">QuotizacaoSindicatos</param>
        ''' <param name="TipoRendimento">TipoRendimento</param>
        ''' <param name="LocalRendimento">LocalRendimento</param>
        ''' <param name="SujeitoRendimentos">SujeitoRendimentos</param>
        ''' <param name="SujeitoIRS">SujeitoIRS</param>
        ''' <param name="SujeitoContribuicoes">SujeitoContribuicoes</param>
        ''' <param name="SujeitoSindicatos">SujeitoSindicatos</param>
        ''' <param name="SujeitoSobretaxa">SujeitoSobretaxa</param>
        ''' <param name="NaoSujeitoRendimentos">NaoSujeitoRendimentos</param>
        ''' <param name="NaoSujeitoIRS">NaoSujeitoIRS</param>
        ''' <param name="NaoSujeitoContribuicoes">NaoSujeitoContribuicoes</param>
        ''' <param name="NaoSujeitoSindicatos">NaoSujeitoSindicatos</param>
        ''' <param name="NaoSujeitoSobretaxa">NaoSujeitoSobretaxa</param>
        ''' <param name="IsentoRendimentos">IsentoRendimentos</param>
        ''' <param name="IsentoIRS">IsentoIRS</param>
        ''' <param name="IsentoContribuicoes">IsentoContribuicoes</param>
        ''' <param name="IsentoSindicatos">IsentoSindicatos</param>
        ''' <param name="IsentoSobretaxa">IsentoSobretaxa</param>
        ''' <param name="RegistoManual">RegistoManual</param>
        Public Sub New(ByVal PKLinhaFicheiroIRS As Int32, ByVal FKFicheiroIRS As Int32, ByVal FKPessoal As Int32, ByVal NumeroProcesso As Int32, ByVal NomeFuncionario As String, ByVal NIFFuncionario As String, ByVal AnosAnterioresValor As Double, ByVal AnosAnterioresNumAnos As Int32, ByVal RendimentosAno As Double, ByVal RetencaoAno As Double, ByVal TributavelIRSSuplementar As Double, ByVal DescontoIRSSuplementar As Double, ByVal ContribuicaoCGA As Double, ByVal ContribuicaoADSE As Double, ByVal ContribuicaoSS As Double, ByVal ContribuicaoFinal As Double, ByVal QuotizacaoSindicatos As Double, ByVal TipoRendimento As String, ByVal LocalRendimento As String, ByVal SujeitoRendimentos As Double, ByVal SujeitoIRS As Double, ByVal SujeitoContribuicoes As Double, ByVal SujeitoSindicatos As Double, ByVal SujeitoSobretaxa As Double, ByVal NaoSujeitoRendimentos As Double, ByVal NaoSujeitoIRS As Double, ByVal NaoSujeitoContribuicoes As Double, ByVal NaoSujeitoSindicatos As Double, ByVal NaoSujeitoSobretaxa As Double, ByVal IsentoRendimentos As Double, ByVal IsentoIRS As Double, ByVal IsentoContribuicoes As Double, ByVal IsentoSindicatos As Double, ByVal IsentoSobretaxa As Double, ByVal RegistoManual As Boolean, ByVal ContribuicoesFacultativas As Double, ByVal AlteracaoManual As Boolean)
            ' This is the only constructor, so VB supplies no parameterless one: every instance
            ' needs all 37 arguments, and anything that requires a default constructor can't
            ' create this type. Passing arguments by name (PKLinhaFicheiroIRS:=…) guards the long
            ' runs of same-typed Doubles against an order slip.
            _PK_LinhaFicheiroIRS = PKLinhaFicheiroIRS
            _FK_FicheiroIRS = FKFicheiroIRS
            _FK_Pessoal = FKPessoal
            _Numero_Processo = NumeroProcesso
            _Nome_Funcionario = NomeFuncionario
            ' The NIF is stored as passed, and NIF and NIF_Funcionario both return it unchanged.
            _NIF_Funcionario = NIFFuncionario
            _AnosAnteriores_Valor = AnosAnterioresValor
            _AnosAnteriores_NumAnos = AnosAnterioresNumAnos
            _Rendimentos_Ano = RendimentosAno
            _Retencao_Ano = RetencaoAno
            _Tributavel_IRSSuplementar = TributavelIRSSuplementar
            _Desconto_IRSSuplementar = DescontoIRSSuplementar
            _Contribuicao_CGA = ContribuicaoCGA
            _Contribuicao_ADSE = ContribuicaoADSE
            _Contribuicao_SS = ContribuicaoSS
            _Contribuicao_Final = ContribuicaoFinal
            _Quotizacao_Sindicatos = QuotizacaoSindicatos
            _Tipo_Rendimento = TipoRendimento
            _Local_Rendimento = LocalRendimento
            ' From here the three groups are assigned five values each, in the same order as the
            ' parameter list.
            _Sujeito_Rendimentos = SujeitoRendimentos
            _Sujeito_IRS = SujeitoIRS
            _Sujeito_Contribuicoes = SujeitoContribuicoes
            _Sujeito_Sindicatos = SujeitoSindicatos
            _Sujeito_Sobretaxa = SujeitoSobretaxa
            _NaoSujeito_Rendimentos = NaoSujeitoRendimentos
            _NaoSujeito_IRS = NaoSujeitoIRS
            _NaoSujeito_Contribuicoes = NaoSujeitoContribuicoes
            _NaoSujeito_Sindicatos = NaoSujeitoSindicatos
            _NaoSujeito_Sobretaxa = NaoSujeitoSobretaxa
            _Isento_Rendimentos = IsentoRendimentos
            _Isento_IRS = IsentoIRS
            _Isento_Contribuicoes = IsentoContribuicoes
            _Isento_Sindicatos = IsentoSindicatos
            _Isento_Sobretaxa = IsentoSobretaxa
            ' In the parameter list ContribuicoesFacultativas sits between the two flags, so the
            ' last three arguments are Boolean, Double, Boolean in that order.
            _Registo_Manual = RegistoManual
            ' This writes the public auto-property, so any caller that later assigns
            ' _ContribuicoesFacultativas replaces this value without a check.
            _ContribuicoesFacultativas = ContribuicoesFacultativas
            _AlteracaoManual = AlteracaoManual

        End Sub
    End Class
End Namespace
