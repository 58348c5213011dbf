Imports System.Globalization
Imports TalroZo.SIOEPrivateWebService

''' <summary>
''' Converte um <see cref="DadosSIOE"/> (modelo interno) num <see cref="FichaTrabalhador"/>
''' (contrato 1.2 SIOE).
''' 
''' Só lê o modelo interno e só cria o objeto SOAP: não acede à BD nem ao WebService.
''' </summary>
Public Class SIOEFichaConversor

    ''' <summary>Converte o modelo interno numa ficha SOAP 1.2.</summary>
    ''' <param name="dados">Modelo interno (vem do SIOEService.getDadosSIOE).</param>
    ''' <param name="ano">Ano de referência.</param>
    ''' <param name="mes">Mês de referência.</param>
    Public Shared Function Converte(dados As DadosSIOE, ano As Integer, mes As Integer) As SIOEFichaConvertida
        ' A fresh Conversao for each call keeps one worker's errors, warnings and conversions
        ' apart from another's; Resultado only holds the ficha once Converte has run.
        Dim c As New Conversao(dados, ano, mes)
        c.Converte()
        Return c.Resultado
    End Function

#Region "Auxiliares"

    'Normaliza um valor textual: espaços e vazio
    '------------------------------------------------------------------------------
    Private Shared Function Vazio(ByVal valor As String) As String
        ' Blank or whitespace-only text becomes Nothing, so optional SOAP fields are omitted
        ' rather than sent empty; anything else is trimmed, e.g. ' 123 ' gives '123'.
        Return If(String.IsNullOrWhiteSpace(valor), Nothing, valor.Trim())
    End Function

    'Converte um decimal textual (tolerante a vírgula/ponto, tal como vem do ERP)
    '------------------------------------------------------------------------------
    Private Shared Function Numero(valor As String) As Decimal?
        ' Blank input and input that none of the three attempts below can read both give Nothing,
        ' so callers such as Inteiro cannot tell a typo from an empty field.
        If String.IsNullOrWhiteSpace(valor) Then Return Nothing
        Dim v As Decimal
        ' The current culture is tried first and wins whenever it accepts the text. The
        ' invariant culture only sees strings the current one rejected. Group separators are
        ' not admitted; currency symbols and exponents are. Last, a grouped amount that also
        ' carries the current decimal mark, as "N2" writes 1234.5, is read in the current culture.
        If Decimal.TryParse(valor, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.CurrentCulture, v) Then Return v
        If Decimal.TryParse(valor, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, v) Then Return v
        ' Example: in a culture whose decimal mark is a comma and whose group mark is a point,
        ' '1.234,50' fails both attempts above because grouping is refused, then, holding a comma,
        ' is read here as 1234.50.
        If valor.Contains(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) AndAlso Decimal.TryParse(valor, NumberStyles.Any, CultureInfo.CurrentCulture, v) Then Return v
        Return Nothing
    End Function

    'Arredonda a 2 casas para o contrato decimalRemuneracao (fractionDigits=2)
    '------------------------------------------------------------------------------
    Private Shared Function Arredonda(valor As Decimal?) As Decimal?
        If Not valor.HasValue Then Return Nothing
        ' Rounds half away from zero, so 12.345 becomes 12.35 where banker's rounding would give
        ' 12.34; a missing value passes through as Nothing.
        Return Math.Round(valor.Value, 2, MidpointRounding.AwayFromZero)
    End Function
    Private Shared Function Arredonda(valor As Double?) As Decimal?
        If Not valor.HasValue Then Return Nothing
        ' The Double is turned into Decimal by CDec and then handed to the Decimal overload, so
        ' both overloads share one rounding rule.
        Return Arredonda(CDec(valor.Value))
    End Function

    'Converte os valores textuais "Sim/Não" em booleanos. Serve para campos 
    'simples.
    '------------------------------------------------------------------------------
    Private Shared Function SimNao(valor As String) As Boolean?
        ' Only the normalized forms SIM, NÃO and NAO are recognised; any other text yields
        ' Nothing, which leaves the optional boolean out of the ficha without a message.
        Select Case SIOETabelasReferencia.Normaliza(valor)
            Case "SIM" : Return True
            Case "NÃO", "NAO" : Return False
            Case Else : Return Nothing
        End Select
    End Function

    'Converte para data. Aceita dd/MM/yyyy ou MM/yyyy (datas com precisão
    'mensal, como a ultima alteração de posicionamento remuneratório).
    '------------------------------------------------------------------------------
    Private Shared Function Data(valor As String) As Date?
        If String.IsNullOrWhiteSpace(valor) Then Return Nothing
        Dim d As Date
        ' Parsing is exact: day and month need two digits, a month-only value becomes the first
        ' day of that month, and any other layout gives Nothing without a message.
        If Date.TryParseExact(valor.Trim(), {"dd/MM/yyyy", "MM/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Return Nothing
    End Function

#End Region

    ''' <summary>Estado da conversão de uma ficha.</summary>
    Private Class Conversao
        ''' <summary>
        ''' Resultado gathers the ficha with its errors, warnings and conversions. Converte builds
        ''' the ficha in a single initializer, so the sections run in order (identification, worker,
        ''' origin, exercise, pay) and their messages are appended in that order.
        ''' </summary>
        Public ReadOnly Resultado As New SIOEFichaConvertida
        Private ReadOnly d As DadosSIOE
        Private ReadOnly ano As Integer
        Private ReadOnly mes As Integer

        Public Sub New(dados As DadosSIOE, ano As Integer, mes As Integer)
            Me.d = dados
            Me.ano = ano
            Me.mes = mes
            ' The source model is attached to the result before any field is converted, so it is
            ' present even when the ficha ends up with errors.
            Resultado.Origem = dados
        End Sub

        ''' <summary>Faz a conversão do modelo interno para as partes FichaTrabalhador</summary>
        Public Sub Converte()
            '[2.1] Identificação, [2.2] Dados do trabalhador, [2.3] Entidade de origem,
            '[2.4] Entidade de exercício de funções, [2.5] Remunerações
            Me.Resultado.Ficha = New FichaTrabalhador With {
                .DataReferencia = d.Trabalhador.DataReferencia,
                .CodigoSIOE = Me.Obrigatorio("Código SIOE entidade pagadora", d.RemuneracoesHoras.EntidadePagadora1.CodigoSIOE),
                .DadosTrabalhador = Me.DadosTrabalhador(),
                .EntidadeOrigem = Me.EntidadeOrigem(),
                .ExercicioFuncoes = Me.ExercicioFuncoes(),
                .Remuneracoes = Me.Remuneracoes()
            }
        End Sub

        '[2.2] Dados do trabalhador
        '------------------------------------------------------------------------------
        Private Function DadosTrabalhador() As DadosTrabalhador

            Dim t = d.Trabalhador

            'NIF - no contrato 1.2 é um valor numérico inteiro
            Dim NIF As Integer
            ' Resultado.NIF is parsed as a whole number because the 1.2 contract has an integer
            ' NIF. When parsing fails, for letters or a value too large for Int32, an error is
            ' recorded and the NIF field keeps 0.
            If Not Integer.TryParse(Resultado.NIF, NIF) Then
                Erro(String.Format("NIF '{0}' não suportado pelo contrato 1.2 (campo inteiro; estrangeiro sem NIF português)", Resultado.NIF))
            End If

            'Nacionalidade - Tabela de países
            '----------------------------------------------------------------------------------------
            Dim nacionalidade = t.Dados.Nacionalidade?.Sigla
            ' The sigla itself is sent, not a translated code. It is only checked against the
            ' country table, and a blank sigla becomes Nothing in the field below.
            If Not SIOETabelasReferencia.ExisteCodigo(SIOETabela.Paises, nacionalidade) Then Erro(String.Format("Nacionalidade: '{0}' não existe na Tab. 04", nacionalidade))

            ' This is the same entry record that ExercicioFuncoes reads. A missing entry date or
            ' motive is therefore reported twice, once under each field name, and the motive
            ' appears twice in Conversoes.
            Dim ed = d.EntidadeExercicioFuncoes.EntradaEntidade

            ' Only the year and month of the birth date are sent, as yyyy-MM in the invariant
            ' culture. A missing date makes the null-conditional yield Nothing, which Obrigatorio
            ' reports as empty.
            Dim res As New DadosTrabalhador With {
                .NIF = NIF,
                .Nome = Obrigatorio("Nome", t.Dados.Nome),
                .Sexo = Tabela("Sexo", SIOETabela.Sexo, t.Dados.GetDescricaoSexo(), True),
                .Nacionalidade = If(String.IsNullOrWhiteSpace(nacionalidade), Nothing, nacionalidade),
                .DataNascimento = Obrigatorio("Data de nascimento", t.Dados.DataNascimento?.ToString("yyyy-MM", CultureInfo.InvariantCulture)),
                .TipoDocumentoIdentificacao = TipoDocumento(t.DocumentoIdentificacao),
                .NumeroDocumentoIdentificacao = Obrigatorio("Nº do documento", t.DocumentoIdentificacao.Numero),
                .DataEntrada = ObrigatorioValor("Data de entrada na entidade pagadora", ed.DataEntradaEntidadeExercicioFuncoes),
                .MotivoEntrada = Tabela("Motivo de entrada na entidade pagadora", SIOETabela.MotivoEntrada, ed.GetMotivoEntradaEntidadeExercicioFuncoes(), True),
                .Morada = Morada(),
                .HabilitacoesLiterarias = Habilitacao(),
                .ProtecaoSocial = ProtecaoSocial(),
                .Seniority = Seniority()
            }

            Return res
        End Function

        'Tipo de documento de identificação.
        'A tabela do tipo de documento de identificação não está publicada no contrato;
        'os tipos que não são Cartão de Cidadão seguem em texto e são reportados como aviso.
        '------------------------------------------------------------------------------
        Private Function TipoDocumento(documento As TrabalhadorModel.DocumentoIdentificacaoModel) As String
            ' The comparison is exact and case-sensitive, so any other spelling of the citizen
            ' card description takes the warning branch and is sent as its text.
            Dim tipo = documento.GetTipo()
            If tipo = "Cartão de Cidadão" Then Return "CC"

            Aviso(String.Format("Tipo de documento '{0}' enviado em texto: código por confirmar (não há tabela publicada)", tipo))
            Return tipo
        End Function

        'Morada - Todos esses elementos (distrito, municipio, freguesia) são obrigatórios 
        '------------------------------------------------------------------------------
        Private Function Morada() As DadosMorada

            Dim m = d.Trabalhador.Morada

            ' The lookups are chained: the distrito code found here narrows the município lookup,
            ' and the município code narrows the freguesia lookup. Each level receives whatever
            ' code the level above produced, Nothing included.
            Dim dist = Registo("Distrito", m.DistritoOuIlha, SIOETabelasReferencia.CodigoDistrito(m.DistritoOuIlha), "02.A", True)
            Dim mun = Registo("Município", m.Municipio, SIOETabelasReferencia.CodigoMunicipio(dist, m.Municipio), "02.B", True)
            ' The freguesia lookup also receives the reference date of the converted ano and mes.
            ' The hint about the Freguesias menu button is appended to the message only when the
            ' município was resolved.
            Dim fre = Registo("Freguesia", m.Freguesia, SIOETabelasReferencia.CodigoFreguesia(mun, m.Freguesia, SIOEService.GetDataReferencia(ano, mes)), "02.C", True, If(mun Is Nothing, "", " (definir a correspondência no botão Freguesias do menu SIOE)"))

            Return New DadosMorada With {
                .Distrito = dist,
                .Municipio = mun,
                .Freguesia = fre
            }
        End Function

        'Habilitações Literárias
        'Obrigatórios o elemento Grau e a Data de obtenção
        'Grupo de área temática é pedido a partir do grau 6
        '------------------------------------------------------------------------------
        Private Function Habilitacao() As HabilitacoesLiterarias
            'Entre as habilitações do trabalhador, a principal é a que tem o grau 
            'mais elevado e, à igualdade, a data de obtenção mais recente
            '----------------------------------------------------------------------------------------
            Dim principal = (From h In d.Trabalhador.HabilitacoesLiterarias
                             Select h,
                                 CodigoGrau = SIOETabelasReferencia.Codigo(SIOETabela.GrauHabilitacao, h.GetGrau()),
                                 Data = SIOEFichaConversor.Data(h.DataObtencao)
                            ).OrderByDescending(Function(x) Val(x.CodigoGrau)).
                            ThenByDescending(Function(x) x.Data).
                            FirstOrDefault()

            ' principal is the entry with the highest numeric grade code (Val of the looked-up
            ' code), and on a tie the latest parsed date; undated entries sort after dated ones.
            ' Grades coded 5 and 7 give the 7, and two entries coded 6 give the more recent one.
            ' Nothing appears only when the worker has no entries at all.
            If principal Is Nothing Then
                Erro("Habilitações literárias: sem registos")
                Return Nothing
            End If

            'Grau de habilitação
            '----------------------------------------------------------------------------------------
            Dim grau = Tabela("Grau de habilitação", SIOETabela.GrauHabilitacao, principal.h.GetGrau(), True)
            'Área temática de educação/formação
            '----------------------------------------------------------------------------------------
            Dim area As String = Nothing
            ' The thematic area is looked up only when the resolved grade code reads as 6 or more.
            ' It is optional, so an unknown area adds a warning and the field is left out.
            If Val(grau) >= 6 Then area = Tabela("Grupo área temática", SIOETabela.AreaEducacao, principal.h.GetDescricaoGrupo(), False)

            ' DataObtencao reuses the date parsed during ranking, so a date in an unsupported
            ' layout is reported as empty rather than invalid.
            Return New HabilitacoesLiterarias With {
                .GrauHabilitacao = grau,
                .GrupoAreaTematica = area,
                .DataObtencao = ObrigatorioValor("Data de obtenção da habilitação", principal.Data)
            }
        End Function

        'Protecao Social
        '------------------------------------------------------------------------------
        Private Function ProtecaoSocial() As ProtecaoSocial
            Dim Ordem = {"CGA", "SS"}
            ' Regimes are ranked CGA first, SS second and anything else after. OrderBy is stable,
            ' so among unranked regimes the original order wins; a worker with SS and CGA records
            ' gets the CGA one.
            Dim p = d.Trabalhador.ProtecaoSocial.OrderBy(Function(x) If(Array.IndexOf(Ordem, x.RegimeReformaProtecaoSocialAplicado) < 0, Ordem.Length, Array.IndexOf(Ordem, x.RegimeReformaProtecaoSocialAplicado))).FirstOrDefault

            If p Is Nothing Then
                Erro("Proteção social: sem registos")
                Return Nothing
            End If

            'Regime de Proteção Social
            '------------------------------------------------------------------------------
            Dim regime = Tabela("Regime de proteção social", SIOETabela.RegimeReforma, p.GetDescricaoRegimeReformaProtecaoSocialAplicado(), True)

            'A deficiência e o grau de incapacidade estão numa entidade própria
            '------------------------------------------------------------------------------
            Dim ipd = d.Trabalhador.IncapacidadePorMotivoDeficienciaOuDoencaCronica
            ' Only the exact value 'S' marks a person with a disability; any other value, blank
            ' included, counts as no.
            Dim pcd = ipd.PessoaComDeficiencia = "S"
            ' The beneficiary number is sent only when the regime code is '1' or '2', and the
            ' incapacity degree only when pcd is true; otherwise both stay Nothing.
            Dim res As New ProtecaoSocial With {
                .RegimeAplicado = regime,
                .NumeroIdentificacao = If(regime = "1" OrElse regime = "2", Vazio(p.NumeroBeneficiario), Nothing),
                .DeficienciaDoencaCronica = pcd,
                .GrauIncapacidade = If(Not pcd, CType(Nothing, Single?), CType(ipd.GrauIncapacidade, Single?))
            }
            Return res
        End Function


        'Seniority       
        '--------------------------------------------------------------------
        Private Function Seniority() As Seniority

            Dim a = d.Trabalhador.AntiguidadeTempoServico
            ' The block is omitted only when both years and update date are blank; months alone do
            ' not keep it. If either one is present, all three fields are sent, each possibly
            ' Nothing.
            If String.IsNullOrWhiteSpace(a.Anos) AndAlso
               String.IsNullOrWhiteSpace(a.DataAtualizacaoAntiguidadeAP) Then
                Return Nothing
            End If

            Return New Seniority With {
                .seniorityYears = Inteiro("Antiguidade na AP (anos)", a.Anos),
                .seniorityMonths = Inteiro("Antiguidade na AP (meses)", a.Meses),
                .seniorityDate = Data(a.DataAtualizacaoAntiguidadeAP)
            }
        End Function

        '[2.3] Dados da entidade de origem
        '------------------------------------------------------------------------------
        Private Function EntidadeOrigem() As EntidadeOrigem
            ' The start date of the origin situation goes through Data before ObrigatorioValor, so
            ' a date in an unsupported layout is reported as empty.
            Dim o = d.EntidadeOrigem
            ' The motive for changing the origin entity is converted, as optional, only when the
            ' previous origin has an end date; without that date a filled motive is ignored.
            Dim ao = o.AlteracaoEntidadeOrigem
            Dim co = o.CategoriaProfissional
            ' Career seniority below follows the same rule as Seniority: it is built only when the
            ' years or the update date is present, and fractional years or months are rounded with
            ' a warning.
            Dim ac = o.AntiguidadeCarreira

            'Código SIOE da entidade de origem
            '------------------------------------------------------------------------------
            Dim res As New SIOEPrivateWebService.EntidadeOrigem With {
                .CodigoSIOE = Obrigatorio("Código SIOE entidade de origem", o.DadosGerais.CodigoSIOEEntidadeOrigem),
                .MotivoAlteracao = If(ao.DataFimEntidadeOrigemAnterior.HasValue, Tabela("Motivo de alteração da entidade de origem", SIOETabela.MotivoAlteracaoOrigem, ao.GetMotivoAlteracaoEntidadeOrigem(), False), Nothing)
            }

            'Situação na entidade de origem
            '------------------------------------------------------------------------------------------------------------
            res.SituacaoEntidadeOrigem = New SituacaoEntidadeOrigem With {
                .DataInicioSituacao = ObrigatorioValor("Data de início da situação na origem", Data(o.SituacaoOrigem.DataInicioSituacao)),
                .SituacaoProfissao = Tabela("Situação na profissão", SIOETabela.SituacaoProfissao, o.SituacaoOrigem.SituacaoProfissao, True),
                .TipoContrato = Tabela("Tipo de contrato na origem", SIOETabela.ModalidadeVinculo, o.SituacaoOrigem.TipoContratoModalidadeVinculo, False)
            }

            'Categoria Profissional de Origem
            '---------------------------------------------------------------------------------------
            res.CategoriaProfissionalOrigem = CategoriaOrigem(co)

            'Antiguidade Carreira Origem
            '---------------------------------------------------------------------------------------
            res.AntiguidadeCarreiraOrigem = If(
                String.IsNullOrWhiteSpace(ac.Anos) AndAlso String.IsNullOrWhiteSpace(ac.DataAtualizacaoAntiguidade),
                Nothing,
                New AntiguidadeCarreiraOrigem With {
                    .Anos = Inteiro("Antiguidade na carreira (anos)", ac.Anos),
                    .Meses = Inteiro("Antiguidade na carreira (meses)", ac.Meses),
                    .DataAtualizacao = Data(ac.DataAtualizacaoAntiguidade)
                })

            Return res
        End Function

        '[2.4] Dados da entidade de exercício de funções
        '------------------------------------------------------------------------------
        Private Function ExercicioFuncoes() As ExercicioFuncoes
            ' The date and type of the change of situation are obtained for the converted ano and
            ' mes. The contract start date must parse with Data, or it is reported as empty.
            Dim e = d.EntidadeExercicioFuncoes
            Dim sp = e.SituacaoProfissional
            Dim co = e.CategoriaProfissional

            ' This warning is added on every conversion, whatever the data, and the IRCT
            ' applicability field is not filled here. The IRCT code itself is still converted
            ' below, as optional.
            Aviso("Aplicabilidade do IRCT não enviada: no contrato 1.2 é booleano e no PDF é código da Tab. 57")
            Return New ExercicioFuncoes With {
                .CodigoSIOE = Obrigatorio("Código SIOE entidade de exercício de funções", e.DadosGerais.CodigoSIOE),
                .CodigoSIOEUnidadeLocal = Obrigatorio("Código SIOE unidade local", e.DadosGerais.CodigoSIOEUnidadeLocal),
                .DataEntrada = ObrigatorioValor("Data de entrada na entidade de exercício de funções", e.EntradaEntidade.DataEntradaEntidadeExercicioFuncoes),
                .MotivoEntrada = Tabela("Motivo de entrada na entidade de exercício de funções", SIOETabela.MotivoEntrada, e.EntradaEntidade.GetMotivoEntradaEntidadeExercicioFuncoes(), True),
                .CodigoSIOEAnterior = Vazio(e.EntradaEntidade.CodigoSIOEEntidadeExercicioFuncoesAnterior),
                .DataMudancaSituacao = Data(e.MudancaSituacao.GetDataMudancaSituacao(ano, mes)),
                .TipoMudancaSituacao = Tabela("Tipo de mudança de situação", SIOETabela.MudancaSituacao, e.MudancaSituacao.GetTipoMudancaSituacao(ano, mes), False),
                .TipoContrato = Tabela("Tipo de contrato de exercício de funções", SIOETabela.ModalidadeVinculo, e.TipoVinculo.TipoContratoModalidadeVinculoExercicioFuncoes, False),
                .DataInicioContrato = ObrigatorioValor("Data início vínculo", Data(e.TipoVinculo.DataInicioVinculo)),
                .SituacaoProfissionalExercicioFuncoes = New SituacaoProfissionalExercicioFuncoes With {
                    .IRCT = Tabela("IRCT", SIOETabela.IRCT, sp.InstrumentoRegulamentacaoColetivaTrabalho, False),
                    .ProfissaoCPP = Tabela("Profissão (CPP)", SIOETabela.CPP, sp.ProfissaoCPP, True),
                    .remoteWorkRegime = Tabela("Regime de teletrabalho", SIOETabela.Teletrabalho, sp.RegimeTeletrabalho, True)
                },
                .CategoriaProfissionalExercicioFuncoes = CategoriaExercicio(co)
            }

        End Function

        'Categoria Profissional de Origem
        '--------------------------------------------------------------------
        Private Function CategoriaOrigem(c As EntidadeOrigemModel.CategoriaProfissionalModel) As CategoriaProfissionalOrigem

            ' The category block is left out only when both the cargo/carreira type and the start
            ' date are blank; a filled carreira or categoria alone does not keep it.
            If String.IsNullOrWhiteSpace(c.TipoCargoCarreira) AndAlso
               String.IsNullOrWhiteSpace(c.DataInicioCategoriaProfissional) Then
                Return Nothing
            End If

            ' Item1, Item2 and Item3 of the tuple are the type, carreira and categoria codes, in
            ' that order.
            Dim temp = Me.CodigosCargo("origem", c.TipoCargoCarreira, c.CargoCarreira, c.CategoriaProfissional)

            Return New CategoriaProfissionalOrigem With {
                .DataInicio = Data(c.DataInicioCategoriaProfissional),
                .Cargo = temp.Item1,
                .Carreira = temp.Item2,
                .Categoria = temp.Item3,
                .RemuneracaoBaseCategoria = c.GetValorRemuneracaoBaseCategoria()
            }

        End Function

        'Categoria Profissional de Exercício de Funções
        '--------------------------------------------------------------------
        Private Function CategoriaExercicio(c As EntidadeExercicioFuncoesModel.CategoriaProfissionalModel) As CategoriaProfissionalExercicioFuncoes

            ' Same rule as CategoriaOrigem, with the start date field named DataInicio; this block
            ' carries no base pay for the category.
            If String.IsNullOrWhiteSpace(c.TipoCargoCarreira) AndAlso
               String.IsNullOrWhiteSpace(c.DataInicio) Then
                Return Nothing
            End If

            Dim temp = Me.CodigosCargo("exercício de funções", c.TipoCargoCarreira, c.CargoCarreira, c.CategoriaProfissional)

            Return New CategoriaProfissionalExercicioFuncoes With {
                .DataInicio = Data(c.DataInicio),
                .Cargo = temp.Item1,
                .Carreira = temp.Item2,
                .Categoria = temp.Item3
            }

        End Function

        'Códigos SIOE de Cargo/Carreira/Categoria (tabelas 43.A / 43 / 43)
        '--------------------------------------------------------------------
        Private Function CodigosCargo(onde As String, tipo As String, carreira As String, categoria As String) As Tuple(Of String, String, String)

            ' Each lookup receives the code found one level up, which is Nothing when that level
            ' failed. All three are optional, so failures become warnings naming table 43.A or 43,
            ' and the fields are omitted.
            Dim t = Tabela($"Tipo de cargo/carreira ({onde})", SIOETabela.TipoCargoCarreira, tipo, False, "43.A")
            Dim c = Me.Registo($"Cargo/carreira ({onde})", carreira, SIOETabelasReferencia.CodigoCarreira(t, carreira), "43", False)
            Dim a = Me.Registo($"Categoria ({onde})", categoria, SIOETabelasReferencia.CodigoCategoria(c, categoria), "43", False)

            Return Tuple.Create(t, c, a)
        End Function

        '[2.5] Remunerações
        '--------------------------------------------------------------------
        Private Function Remuneracoes() As Remuneracoes

            Dim r = d.RemuneracoesHoras
            Dim posic = r.PosicionamentoRemuneratorio
            Dim regime = r.RegimeDuracaoTrabalho
            Dim rbase = r.RemuneracaoBase

            'Posicionamento remuneratório
            '--------------------------------------------------------------------
            Dim pr As PosicionamentoRemuneratorio = Nothing
            ' The positioning block is sent when at least one of the last-change date, the last
            ' evaluation year or the points-regime answer is present; the points count alone does
            ' not trigger it, and it is kept as an unrounded decimal.
            If posic.DataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio.HasValue OrElse
                Not String.IsNullOrWhiteSpace(posic.AnoUltimaAvaliacao) OrElse
                Not String.IsNullOrWhiteSpace(posic.AlteracaoPosicionamentoRemuneratorioDependeRegimeUtilizaPontos) Then

                pr = New PosicionamentoRemuneratorio With {
                    .DataUltimaAlteracaoRemuneracao = posic.DataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio,
                    .AnoUltimaAvaliacao = Inteiro("Ano da última avaliação", posic.AnoUltimaAvaliacao),
                    .RegimePontos = SimNao(posic.AlteracaoPosicionamentoRemuneratorioDependeRegimeUtilizaPontos),
                    .NumeroPontosAvaliacao = Numero(posic.NumeroPontosDesdeUltimaProgressaoPromocaoAvaliacaoAnoReferencia)
                }
            End If

            ' Weekly normal hours go through Inteiro and then ObrigatorioValor. A blank or
            ' unreadable value gives one 'vazio' error, and a fractional one is rounded with a
            ' warning.
            Dim res As New Remuneracoes With {
                .PosicionamentoRemuneratorio = pr,
                .RegimeDuracaoTrabalho = New RegimeDuracaoTrabalho With {
                    .Regime = Tabela("Regime de duração do trabalho", SIOETabela.RegimeDuracao, regime.RegimeDuracaoTrabalho, True),
                    .PeriodoNormalTrabalhoSemanal = ObrigatorioValor("Período normal de trabalho semanal", Inteiro("Período normal de trabalho semanal", regime.PeriodoNormalTrabalhoSemanal)),
                    .DuracaoTempoTrabalho = Tabela("Duração do tempo de trabalho", SIOETabela.DuracaoTempo, regime.DuracaoTempoTrabalho, True),
                    .OrganizacaoTempoTrabalho = Tabela("Organização do tempo de trabalho", SIOETabela.OrganizacaoTempo, regime.OrganizacaoTempoTrabalho, True)
                }
            }

            'Remuneração do mês de referência
            '--------------------------------------------------------------------
            Dim m As New RemuneracaoMesReferencia With {
                .NivelRemuneratorio = Vazio(rbase.NivelRemuneratorio),
                .Posicao = Vazio(rbase.Posicao),
                .Escalao = Vazio(rbase.Escalao),
                .Indice = Vazio(rbase.Indice),
                .RemuneracaoBaseDevida = ObrigatorioValor("Remuneração base devida", Arredonda(rbase.RemuneracaoBaseDevida)),
                .RemuneracaoBaseEfetivamentePaga = ObrigatorioValor("Remuneração base efetivamente paga", Arredonda(rbase.RemuneracaoBaseEfetivamentePaga)),
                .MotivosRemuneracaoInferior = If(rbase.MotivoRemuneracaPagaInferiorDevida.Any(),
                    (From x In rbase.MotivoRemuneracaPagaInferiorDevida
                     Select New MotivoRemuneracaoInferior With {
                        .Motivo = Tabela("Motivo da remuneração paga inferior à devida", SIOETabela.MotivoHorasNaoRemuneradas, x.Motivo, True)
                     }).ToArray(), Nothing),
                .NumeroHorasNormaisRemuneradas = HorasNormais(r.HorasMesReferencia.NumeroHorasNormaisRemuneradas, rbase.RemuneracaoBaseEfetivamentePaga),
                .NumeroHorasEfetivamenteTrabalhadas = Inteiro("Nº de horas efetivamente trabalhadas", r.HorasMesReferencia.NumeroHorasEfetivamenteTrabalhadas),
                .Suplementos = (From x In r.SuplementosOutrosAbonos
                                Select New Suplemento With {
                                    .TipoSuplemento = Tabela("Tipo de suplemento", SIOETabela.Suplementos, x.TipoSuplementoAbono, True),
                                    .CaracterRegular = SimNao(x.CaraterRegular),
                                    .Valor = Arredonda(Numero(x.ValorSuplementoAbono))
                                }).ToArray(),
                .RemuneracaoHorasSuplementares = Arredonda(Numero(r.TrabalhoSuplementar.RemuneracaoReferenteHorasSuplementares)),
                .NumeroHorasSuplementares = Inteiro("Nº de horas suplementares", r.TrabalhoSuplementar.NumeroHorasSuplementares)
            }
            ' In the block assigned here, the inferior-pay motives become Nothing when the list is
            ' empty, while Suplementos is always an array, possibly empty. Supplement values and
            ' overtime pay are rounded to 2 places, and an unreadable amount is left out without a
            ' message.
            res.RemuneracaoMesReferencia = m

            Return res
        End Function

#Region "Regras gerais de registo"

        ''' <summary>
        ''' Devolve o código da tabela para o valor indicado, registando a conversão;
        ''' se <paramref name="obrigatorio"/> gera um erro caso o valor seja vazio ou inválido,
        ''' senão um aviso para valores inválidos.
        ''' </summary>
        Private Function Tabela(campo As String, tab As SIOETabela, valor As String, obrigatorio As Boolean, Optional nomeTabela As String = Nothing) As String
            ' The table named in messages is nomeTabela when given, otherwise the enum's numeric
            ' value padded to two digits; a value of 7 shows as 'Tab. 07'. The code is looked up
            ' before Registo checks for blank input.
            Return Me.Registo(campo, valor, SIOETabelasReferencia.Codigo(tab, valor), If(nomeTabela, CType(tab, Integer).ToString("00")), obrigatorio)
        End Function

        ''' <summary>
        ''' Para campos "Nº de horas normais": vazio sem remuneração base paga significa 0.
        ''' </summary>
        Private Function HorasNormais(valor As String, rbp As Double?) As Integer?
            Dim horas = Me.Inteiro("Nº de horas normais remuneradas", valor)
            ' Hours are required only when base pay was actually paid. An empty or unreadable
            ' value with paid base pay Nothing or 0 gives 0 hours; with a paid amount of, say, 850
            ' it records an error and the field stays empty.
            If horas IsNot Nothing Then Return horas
            'Se o valor foi vazio e não tem remuneração base paga, serão 0 horas!
            If rbp.GetValueOrDefault() = 0 Then Return 0

            Me.Erro("Nº de horas normais remuneradas: vazio")
            Return Nothing
        End Function

        ''' <summary>
        ''' Adiciona um registo de conversão e, se <paramref name="obrigatorio"/>, gera um erro caso o valor seja vazio.
        ''' </summary>
        Private Function Registo(campo As String, valor As String, codigo As String, nomeTabela As String, obrigatorio As Boolean, Optional dica As String = "") As String

            ' A blank value is not added to Conversoes and returns Nothing. It is an error only
            ' when the field is mandatory; otherwise it passes without a message.
            If String.IsNullOrWhiteSpace(valor) Then
                If obrigatorio Then Me.Erro($"{campo}: vazio")
                Return Nothing
            End If
            ' Any non-blank value is recorded, even when no code was found, so Conversoes also
            ' lists failed lookups with a Nothing Codigo.
            Me.Resultado.Conversoes.Add(New SIOEConversaoCampo With {
                            .Campo = campo,
                            .Valor = valor,
                            .Codigo = codigo
                        })

            'Devolve o código correspondente para o valor indicado; em caso de valores
            'inválidos gravará a mensagem num aviso e, caso seja obrigatório, 
            'num erro.
            '--------------------------------------------------------------------
            If codigo Is Nothing Then
                ' dica follows the table name directly, so callers pass it with its own leading
                ' space. An optional field's message gains '(campo omitido)' because Nothing is
                ' returned and the field is not sent.
                Dim mensagem = $"{campo}: '{valor}' não existe na Tab. {nomeTabela}{dica}"
                If obrigatorio Then
                    Me.Erro(mensagem)
                Else
                    Me.Aviso($"{mensagem} (campo omitido)")
                End If
            End If

            Return codigo
        End Function

        ''' <summary>
        ''' Devolve o valor normalizado e gera um erro caso o valor seja vazio.
        ''' </summary>
        Private Function Obrigatorio(campo As String, valor As String) As String
            ' Unlike Registo, this keeps the trimmed text itself, does no table lookup and adds
            ' nothing to Conversoes.
            Dim v = Vazio(valor)
            If v Is Nothing Then Me.Erro($"{campo}: vazio")
            Return v
        End Function
        ''' <summary>
        ''' Devolve o valor e gera um erro caso o valor seja nulo.
        ''' </summary>
        Private Function ObrigatorioValor(Of T As Structure)(campo As String, valor As T?) As T?
            ' Works for any nullable structure (dates, integers, decimals). The value is returned
            ' unchanged, so after the error the caller still receives Nothing.
            If Not valor.HasValue Then Me.Erro($"{campo}: vazio")
            Return valor
        End Function


        ''' <summary>Inteiro para o contrato 1.2 (Nº de horas, anos/meses de antiguidade).</summary>
        Private Function Inteiro(campo As String, valor As String) As Integer?
            ' Blank and unreadable text both give Nothing without a message; callers that need the
            ' value wrap this call in ObrigatorioValor.
            Dim v = Numero(valor)
            If Not v.HasValue Then Return Nothing

            ' Rounds half away from zero: 37.5 gives 38 with a warning, 40.0 gives 40 with none. A
            ' value outside the Int32 range makes Convert.ToInt32 throw OverflowException.
            Dim i = Convert.ToInt32(Math.Round(v.Value, MidpointRounding.AwayFromZero))
            If CDec(i) <> v.Value Then
                Me.Aviso($"{campo}: valor decimal {v.Value} arredondado para {i} (contrato 1.2 é inteiro)")
            End If

            Return i
        End Function

        Private Sub Erro(mensagem As String)
            ' Messages are appended, not thrown, so one bad field does not stop the remaining
            ' fields from being converted.
            Me.Resultado.Erros.Add(mensagem)
        End Sub

        Private Sub Aviso(mensagem As String)
            Me.Resultado.Avisos.Add(mensagem)
        End Sub

#End Region

    End Class

End Class
