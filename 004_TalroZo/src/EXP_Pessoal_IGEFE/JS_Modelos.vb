' The IGeFE staff files' JSON model (FichPessoal, FichVencimento, FichAssiduidade, FichTempoServico, FichCessacaoFuncoes):
' the member names are the JSON names; the ones the callers read are theirs, the rest follow the neighbour O* classes' style.
Namespace EXP_Pessoal_IGEFE

''' <summary>The personal file (FichPessoal.json).</summary>
Public Class JS_Pessoal
    ''' <summary>
    ''' dt_ext and sw_ver are plain strings, so the model fixes no date or version format. Whatever
    ''' text the caller builds is what the object holds. The same three header properties repeat on
    ''' each root class of this namespace, so each file carries its own copy.
    ''' </summary>
    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    ''' <summary>
    ''' The people are not held on the root itself but one level down, inside OPessoas.o_pessoa, so
    ''' a reader must go through this wrapper to reach the list.
    ''' </summary>
    Public Property o_pessoas As OPessoas

    ''' <summary>
    ''' The parameterless constructor leaves every String and object property as Nothing, so an
    ''' instance can be made empty and filled one property at a time.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The arguments are stored in declaration order exactly as given. Nothing is checked, trimmed
    ''' or defaulted, so a Nothing argument stays Nothing.
    ''' </summary>
    Public Sub New(dtext_ As String, swver_ As String, uo_ As String, opessoas_ As OPessoas)
        Me.dt_ext = dtext_
        Me.sw_ver = swver_
        Me.uo = uo_
        Me.o_pessoas = opessoas_
    End Sub
End Class

''' <summary>The people of the personal file.</summary>
Public Class OPessoas
    ''' <summary>
    ''' The list is held by reference, so items a caller adds to its own list after building this
    ''' object also appear here.
    ''' </summary>
    Public Property o_pessoa As List(Of OPessoa)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The list passed in is stored itself, not copied; any later change to it through another
    ''' reference shows in this object.
    ''' </summary>
    Public Sub New(opessoa_ As List(Of OPessoa))
        Me.o_pessoa = opessoa_
    End Sub
End Class

''' <summary>One person of the personal file, in the order GetFicheiroPessoalIgefe builds it.</summary>
Public Class OPessoa
    ''' <summary>
    ''' vl_num_pessoa is a String, so comparisons are textual. For example, "007" and "7" are
    ''' different values here, although both would be 7 as an Integer.
    ''' </summary>
    Public Property vl_num_pessoa As String
    Public Property dt_nascimento As String
    Public Property lov_estado_civil As String
    Public Property lov_sexo As String
    Public Property lov_pais_nacionalidade As String
    Public Property lov_distrito_naturalidade As String
    Public Property lov_concelho_naturalidade As String
    Public Property lov_freguesia_naturalidade As String
    Public Property tx_observacoes As String
    ''' <summary>
    ''' The full name and the first and last names are three independent strings. Nothing derives
    ''' one from the others or keeps them consistent when one changes.
    ''' </summary>
    Public Property tx_nome_completo As String
    Public Property tx_primeiro_nome As String
    Public Property tx_ultimo_nome As String
    Public Property fg_subrog_coloc_prof As String
    Public Property o_entidades As OEntidades
    Public Property o_fiscal As OFiscal
    Public Property o_documentos_identificacao As ODocumentosIdentificacao
    Public Property o_moradas As OMoradas
    Public Property o_contactos As OContactos
    Public Property o_pessoas_relacionadas As OPessoasRelacionadas
    Public Property o_prestacoes_familiares As OPrestacoesFamiliares
    Public Property o_contas_bancarias As OContasBancarias
    Public Property o_seguros As OSeguros
    Public Property o_sindicatos As OSindicatos
    Public Property o_habilitacoes As OHabilitacoes
    Public Property o_accoes_formacao As OAccoesFormacao
    Public Property o_estagios As OEstagios
    Public Property o_contrato As OContrato
    Public Property o_avaliacoes As OAvaliacoes
    Public Property o_aulas_observadas As OAulasObservadas
    Public Property o_colocacao As OColocacao
    Public Property o_recup_tempo As ORecupTempo
    Public Property o_carreiras As o_carreiras
    Public Property o_filiacao As o_filiacao
    ''' <summary>
    ''' Unlike the other collections of this class, this list is held directly rather than inside a
    ''' wrapper class, as OMoradas wraps o_morada. It therefore sits one level shallower than its
    ''' neighbours.
    ''' </summary>
    Public Property o_reg_criminais As List(Of o_reg_criminais)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' All 34 values are positional, and many neighbours share the type String. Swapping two of
    ''' them, such as the first and last name, still compiles and silently stores each in the
    ''' other's property. Named arguments in the form txprimeironome_:= make the mapping visible at
    ''' the call.
    ''' </summary>
    Public Sub New(vlnumpessoa_ As String, dtnascimento_ As String, lovestadocivil_ As String, lovsexo_ As String, lovpaisnacionalidade_ As String, lovdistritonaturalidade_ As String, lovconcelhonaturalidade_ As String, lovfreguesianaturalidade_ As String, txobservacoes_ As String, txnomecompleto_ As String, txprimeironome_ As String, txultimonome_ As String, fgsubrogcolocprof_ As String, oentidades_ As OEntidades, ofiscal_ As OFiscal, odocumentosidentificacao_ As ODocumentosIdentificacao, omoradas_ As OMoradas, ocontactos_ As OContactos, opessoasrelacionadas_ As OPessoasRelacionadas, oprestacoesfamiliares_ As OPrestacoesFamiliares, ocontasbancarias_ As OContasBancarias, oseguros_ As OSeguros, osindicatos_ As OSindicatos, ohabilitacoes_ As OHabilitacoes, oaccoesformacao_ As OAccoesFormacao, oestagios_ As OEstagios, ocontrato_ As OContrato, oavaliacoes_ As OAvaliacoes, oaulasobservadas_ As OAulasObservadas, ocolocacao_ As OColocacao, orecuptempo_ As ORecupTempo, ocarreiras_ As o_carreiras, ofiliacao_ As o_filiacao, oregcriminais_ As List(Of o_reg_criminais))
        Me.vl_num_pessoa = vlnumpessoa_
        Me.dt_nascimento = dtnascimento_
        Me.lov_estado_civil = lovestadocivil_
        Me.lov_sexo = lovsexo_
        Me.lov_pais_nacionalidade = lovpaisnacionalidade_
        Me.lov_distrito_naturalidade = lovdistritonaturalidade_
        Me.lov_concelho_naturalidade = lovconcelhonaturalidade_
        Me.lov_freguesia_naturalidade = lovfreguesianaturalidade_
        Me.tx_observacoes = txobservacoes_
        Me.tx_nome_completo = txnomecompleto_
        Me.tx_primeiro_nome = txprimeironome_
        Me.tx_ultimo_nome = txultimonome_
        Me.fg_subrog_coloc_prof = fgsubrogcolocprof_
        Me.o_entidades = oentidades_
        Me.o_fiscal = ofiscal_
        Me.o_documentos_identificacao = odocumentosidentificacao_
        Me.o_moradas = omoradas_
        Me.o_contactos = ocontactos_
        Me.o_pessoas_relacionadas = opessoasrelacionadas_
        Me.o_prestacoes_familiares = oprestacoesfamiliares_
        Me.o_contas_bancarias = ocontasbancarias_
        Me.o_seguros = oseguros_
        Me.o_sindicatos = osindicatos_
        Me.o_habilitacoes = ohabilitacoes_
        Me.o_accoes_formacao = oaccoesformacao_
        Me.o_estagios = oestagios_
        Me.o_contrato = ocontrato_
        Me.o_avaliacoes = oavaliacoes_
        Me.o_aulas_observadas = oaulasobservadas_
        Me.o_colocacao = ocolocacao_
        Me.o_recup_tempo = orecuptempo_
        Me.o_carreiras = ocarreiras_
        Me.o_filiacao = ofiliacao_
        Me.o_reg_criminais = oregcriminais_
    End Sub
End Class

''' <summary>The person's social-protection numbers: Social Security, CGA, ADSE and the health-system beneficiary.</summary>
Public Class OEntidades
    ''' <summary>
    ''' fg_isento_ss also exists on OContrato. The two are separate properties and nothing here
    ''' keeps them equal.
    ''' </summary>
    Public Property fg_isento_ss As String
    Public Property vl_num_ss As String
    Public Property vl_num_cga As String
    Public Property vl_num_adse As String
    Public Property vl_num_benef_sist_saude As String
    ''' <summary>
    ''' Like the numbers above it, this is free text; the class applies no length or format rule.
    ''' </summary>
    Public Property tx_desc_tit_vcnt_dir_matricula As String

    Public Sub New()
    End Sub

    Public Sub New(fgisentoss_ As String, vlnumss_ As String, vlnumcga_ As String, vlnumadse_ As String, vlnumbenefsistsaude_ As String, txdesctitvcntdirmatricula_ As String)
        Me.fg_isento_ss = fgisentoss_
        Me.vl_num_ss = vlnumss_
        Me.vl_num_cga = vlnumcga_
        Me.vl_num_adse = vlnumadse_
        Me.vl_num_benef_sist_saude = vlnumbenefsistsaude_
        Me.tx_desc_tit_vcnt_dir_matricula = txdesctitvcntdirmatricula_
    End Sub
End Class

''' <summary>The person's IRS situation.</summary>
Public Class OFiscal
    ''' <summary>
    ''' The three counts are Integers, so an instance made with the empty constructor reports 0 for
    ''' each rather than Nothing.
    ''' </summary>
    Public Property vl_num_titulares As Integer
    Public Property vl_num_dependentes As Integer
    Public Property vl_num_dependentes_deficientes As Integer
    Public Property fg_deficiente As String
    Public Property fg_conjuge_deficiente As String
    Public Property lov_tipo_rendimento As String
    ''' <summary>
    ''' Both rates are Doubles and are stored exactly as passed. The model does no scaling or
    ''' rounding, so the caller decides the unit the value is expressed in.
    ''' </summary>
    Public Property vl_taxa_irs As Double
    Public Property vl_taxa_irs_vencimento As Double
    Public Property fg_aguarda_aposentacao As String

    Public Sub New()
    End Sub

    Public Sub New(vlnumtitulares_ As Integer, vlnumdependentes_ As Integer, vlnumdependentesdeficientes_ As Integer, fgdeficiente_ As String, fgconjugedeficiente_ As String, lovtiporendimento_ As String, vltaxairs_ As Double, vltaxairsvencimento_ As Double, fgaguardaaposentacao_ As String)
        Me.vl_num_titulares = vlnumtitulares_
        Me.vl_num_dependentes = vlnumdependentes_
        Me.vl_num_dependentes_deficientes = vlnumdependentesdeficientes_
        Me.fg_deficiente = fgdeficiente_
        Me.fg_conjuge_deficiente = fgconjugedeficiente_
        Me.lov_tipo_rendimento = lovtiporendimento_
        Me.vl_taxa_irs = vltaxairs_
        Me.vl_taxa_irs_vencimento = vltaxairsvencimento_
        Me.fg_aguarda_aposentacao = fgaguardaaposentacao_
    End Sub
End Class

''' <summary>An identity document.</summary>
Public Class ODocumentoIdentificacao
    ''' <summary>
    ''' Every field of the document is a String, including both dates, so an expired or malformed
    ''' validity date is held without complaint.
    ''' </summary>
    Public Property lov_tipo_documento As String
    Public Property tx_num_documento As String
    Public Property dt_emissao As String
    Public Property dt_validade As String

    Public Sub New()
    End Sub

    Public Sub New(lovtipodocumento_ As String, txnumdocumento_ As String, dtemissao_ As String, dtvalidade_ As String)
        Me.lov_tipo_documento = lovtipodocumento_
        Me.tx_num_documento = txnumdocumento_
        Me.dt_emissao = dtemissao_
        Me.dt_validade = dtvalidade_
    End Sub
End Class

''' <summary>The person's identity documents.</summary>
Public Class ODocumentosIdentificacao
    ''' <summary>
    ''' The wrapper holds the documents in a list, so a person can carry any number of them, none
    ''' included.
    ''' </summary>
    Public Property o_documento_identificacao As List(Of ODocumentoIdentificacao)

    Public Sub New()
    End Sub

    Public Sub New(odocumentoidentificacao_ As List(Of ODocumentoIdentificacao))
        Me.o_documento_identificacao = odocumentoidentificacao_
    End Sub
End Class

''' <summary>An address.</summary>
Public Class OMorada
    ''' <summary>
    ''' The postal code is a String, so leading zeros and separators survive. For example, "0001"
    ''' stays "0001", where an Integer would hold 1.
    ''' </summary>
    Public Property tx_morada As String
    Public Property vl_cod_postal As String
    Public Property tx_localidade As String
    ''' <summary>
    ''' The four place fields are independent strings; nothing checks that the given subdivisions
    ''' belong to the given country.
    ''' </summary>
    Public Property lov_pais As String
    Public Property lov_distrito As String
    Public Property lov_concelho As String
    Public Property lov_freguesia As String

    Public Sub New()
    End Sub

    Public Sub New(txmorada_ As String, vlcodpostal_ As String, txlocalidade_ As String, lovpais_ As String, lovdistrito_ As String, lovconcelho_ As String, lovfreguesia_ As String)
        Me.tx_morada = txmorada_
        Me.vl_cod_postal = vlcodpostal_
        Me.tx_localidade = txlocalidade_
        Me.lov_pais = lovpais_
        Me.lov_distrito = lovdistrito_
        Me.lov_concelho = lovconcelho_
        Me.lov_freguesia = lovfreguesia_
    End Sub
End Class

''' <summary>The person's addresses.</summary>
Public Class OMoradas
    Public Property o_morada As List(Of OMorada)

    Public Sub New()
    End Sub

    Public Sub New(omorada_ As List(Of OMorada))
        Me.o_morada = omorada_
    End Sub
End Class

''' <summary>A contact: its kind (TELEFONE, TELEMOVEL, EMAIL) and value.</summary>
Public Class OContacto
    ''' <summary>
    ''' The contact kind is a free String. The values named in the summary are not enforced, so any
    ''' text is accepted.
    ''' </summary>
    Public Property lov_tipo_contacto As String
    Public Property tx_contacto As String
    ''' <summary>
    ''' fg_institucional is a String, not a Boolean, so the caller chooses the text written for it.
    ''' </summary>
    Public Property fg_institucional As String

    Public Sub New()
    End Sub

    Public Sub New(lovtipocontacto_ As String, txcontacto_ As String, fginstitucional_ As String)
        Me.lov_tipo_contacto = lovtipocontacto_
        Me.tx_contacto = txcontacto_
        Me.fg_institucional = fginstitucional_
    End Sub
End Class

''' <summary>The person's contacts.</summary>
Public Class OContactos
    Public Property o_contacto As List(Of OContacto)

    Public Sub New()
    End Sub

    Public Sub New(ocontacto_ As List(Of OContacto))
        Me.o_contacto = ocontacto_
    End Sub
End Class

''' <summary>A dependant of the person.</summary>
Public Class OPessoaRelacionada
    ''' <summary>
    ''' Each dependant is a separate object with its own birth date and tax number as strings; the
    ''' parent's data is not referenced from here.
    ''' </summary>
    Public Property tx_nome As String
    Public Property dt_nascimento As String
    Public Property lov_parentesco As String
    ''' <summary>
    ''' The tax number is text, so leading zeros are kept as typed.
    ''' </summary>
    Public Property vl_nif As String
    Public Property fg_deficiente As String

    Public Sub New()
    End Sub

    Public Sub New(txnome_ As String, dtnascimento_ As String, lovparentesco_ As String, vlnif_ As String, fgdeficiente_ As String)
        Me.tx_nome = txnome_
        Me.dt_nascimento = dtnascimento_
        Me.lov_parentesco = lovparentesco_
        Me.vl_nif = vlnif_
        Me.fg_deficiente = fgdeficiente_
    End Sub
End Class

''' <summary>The person's dependants.</summary>
Public Class OPessoasRelacionadas
    Public Property o_pessoa_relacionada As List(Of OPessoaRelacionada)

    Public Sub New()
    End Sub

    Public Sub New(opessoarelacionada_ As List(Of OPessoaRelacionada))
        Me.o_pessoa_relacionada = opessoarelacionada_
    End Sub
End Class

''' <summary>A family benefit paid to the person.</summary>
Public Class OPrestacaoFamiliar
    Public Property lov_prestacao As String
    ''' <summary>
    ''' vl_valor is a Double, a binary floating-point type, so decimal amounts may not be exact. For
    ''' example, 0.1 + 0.2 gives 0.30000000000000004, so totals built from these values may need
    ''' rounding before comparison.
    ''' </summary>
    Public Property vl_valor As Double
    Public Property dt_inicio As String
    Public Property dt_fim As String

    Public Sub New()
    End Sub

    Public Sub New(lovprestacao_ As String, vlvalor_ As Double, dtinicio_ As String, dtfim_ As String)
        Me.lov_prestacao = lovprestacao_
        Me.vl_valor = vlvalor_
        Me.dt_inicio = dtinicio_
        Me.dt_fim = dtfim_
    End Sub
End Class

''' <summary>The person's family benefits.</summary>
Public Class OPrestacoesFamiliares
    Public Property o_prestacao_familiar As List(Of OPrestacaoFamiliar)

    Public Sub New()
    End Sub

    Public Sub New(oprestacaofamiliar_ As List(Of OPrestacaoFamiliar))
        Me.o_prestacao_familiar = oprestacaofamiliar_
    End Sub
End Class

''' <summary>A bank account.</summary>
Public Class OContaBancaria
    ''' <summary>
    ''' IBAN and BIC are plain strings with no check digit or length test here.
    ''' </summary>
    Public Property tx_iban As String
    Public Property tx_bic As String

    Public Sub New()
    End Sub

    Public Sub New(txiban_ As String, txbic_ As String)
        Me.tx_iban = txiban_
        Me.tx_bic = txbic_
    End Sub
End Class

''' <summary>The person's bank accounts.</summary>
Public Class OContasBancarias
    Public Property o_conta_bancaria As List(Of OContaBancaria)

    Public Sub New()
    End Sub

    Public Sub New(ocontabancaria_ As List(Of OContaBancaria))
        Me.o_conta_bancaria = ocontabancaria_
    End Sub
End Class

''' <summary>An insurance the person's pay deducts.</summary>
Public Class OSeguro
    ''' <summary>
    ''' Policy and member numbers in the insurance and union classes are strings, so their exact
    ''' characters are kept.
    ''' </summary>
    Public Property tx_seguro As String
    Public Property vl_num_apolice As String

    Public Sub New()
    End Sub

    Public Sub New(txseguro_ As String, vlnumapolice_ As String)
        Me.tx_seguro = txseguro_
        Me.vl_num_apolice = vlnumapolice_
    End Sub
End Class

''' <summary>The person's insurances.</summary>
Public Class OSeguros
    Public Property o_seguro As List(Of OSeguro)

    Public Sub New()
    End Sub

    Public Sub New(oseguro_ As List(Of OSeguro))
        Me.o_seguro = oseguro_
    End Sub
End Class

''' <summary>A union the person's pay deducts for.</summary>
Public Class OSindicato
    Public Property tx_sindicato As String
    Public Property vl_num_socio As String

    Public Sub New()
    End Sub

    Public Sub New(txsindicato_ As String, vlnumsocio_ As String)
        Me.tx_sindicato = txsindicato_
        Me.vl_num_socio = vlnumsocio_
    End Sub
End Class

''' <summary>The person's unions.</summary>
Public Class OSindicatos
    Public Property o_sindicato As List(Of OSindicato)

    Public Sub New()
    End Sub

    Public Sub New(osindicato_ As List(Of OSindicato))
        Me.o_sindicato = osindicato_
    End Sub
End Class

''' <summary>The person's contract: link, category, index and pay, dates and the month's allowances and deductions.</summary>
Public Class OContrato
    ''' <summary>
    ''' lov_vinculo and lov_categoria are free strings; the model holds whatever code the caller
    ''' sets.
    ''' </summary>
    Public Property lov_vinculo As String
    Public Property lov_categoria As String
    ''' <summary>
    ''' vl_indice and vl_escalao are Strings, unlike the Double pay fields below, so a caller turns
    ''' numbers into text before storing them here.
    ''' </summary>
    Public Property vl_indice As String
    Public Property vl_escalao As String
    ''' <summary>
    ''' The base pay and vl_indice_100 are independent Doubles; neither is computed from the index
    ''' or step stored beside them.
    ''' </summary>
    Public Property vl_remuneracao_base As Double
    Public Property vl_indice_100 As Double
    Public Property dt_inicio_contrato As String
    Public Property dt_fim_contrato As String
    Public Property dt_ingresso_carreira As String
    Public Property dt_entrada_quadro As String
    Public Property dt_entrada_escola As String
    ''' <summary>
    ''' Here the weekly hours are a Double, while OReciboVencimento holds vl_horario_semanal as an
    ''' Integer. The payslip can therefore carry only whole hours where the contract can carry
    ''' fractions.
    ''' </summary>
    Public Property vl_horario_semanal As Double
    Public Property fg_isento_ss As String
    Public Property fg_estagiario As String
    ''' <summary>
    ''' Year and month are Integers that default to 0, and nothing limits the month to 1–12.
    ''' </summary>
    Public Property vl_ano As Integer
    Public Property vl_mes As Integer
    ''' <summary>
    ''' This uo and nif_entidade belong to the contract and are separate from the root uo of
    ''' JS_Pessoal; nothing keeps them the same.
    ''' </summary>
    Public Property uo As String
    Public Property nif_entidade As String
    Public Property o_abonos_descontos_ajcusto As OAbonosDescontosAjcusto

    Public Sub New()
    End Sub

    Public Sub New(lovvinculo_ As String, lovcategoria_ As String, vlindice_ As String, vlescalao_ As String, vlremuneracaobase_ As Double, vlindice100_ As Double, dtiniciocontrato_ As String, dtfimcontrato_ As String, dtingressocarreira_ As String, dtentradaquadro_ As String, dtentradaescola_ As String, vlhorariosemanal_ As Double, fgisentoss_ As String, fgestagiario_ As String, vlano_ As Integer, vlmes_ As Integer, uo_ As String, nifentidade_ As String, oabonosdescontosajcusto_ As OAbonosDescontosAjcusto)
        Me.lov_vinculo = lovvinculo_
        Me.lov_categoria = lovcategoria_
        Me.vl_indice = vlindice_
        Me.vl_escalao = vlescalao_
        Me.vl_remuneracao_base = vlremuneracaobase_
        Me.vl_indice_100 = vlindice100_
        Me.dt_inicio_contrato = dtiniciocontrato_
        Me.dt_fim_contrato = dtfimcontrato_
        Me.dt_ingresso_carreira = dtingressocarreira_
        Me.dt_entrada_quadro = dtentradaquadro_
        Me.dt_entrada_escola = dtentradaescola_
        Me.vl_horario_semanal = vlhorariosemanal_
        Me.fg_isento_ss = fgisentoss_
        Me.fg_estagiario = fgestagiario_
        Me.vl_ano = vlano_
        Me.vl_mes = vlmes_
        Me.uo = uo_
        Me.nif_entidade = nifentidade_
        Me.o_abonos_descontos_ajcusto = oabonosdescontosajcusto_
    End Sub
End Class

''' <summary>A post the person holds in the school year.</summary>
Public Class OCargo
    Public Property tx_cargo As String
    Public Property dt_inicio As String
    Public Property dt_fim As String
    ''' <summary>
    ''' The hours of reduction are an Integer, so fractions of an hour cannot be held.
    ''' </summary>
    Public Property vl_horas_reducao As Integer

    Public Sub New()
    End Sub

    Public Sub New(txcargo_ As String, dtinicio_ As String, dtfim_ As String, vlhorasreducao_ As Integer)
        Me.tx_cargo = txcargo_
        Me.dt_inicio = dtinicio_
        Me.dt_fim = dtfim_
        Me.vl_horas_reducao = vlhorasreducao_
    End Sub
End Class

''' <summary>The person's placement: school, recruitment group, appointment, substitution and posts.</summary>
Public Class OColocacao
    ''' <summary>
    ''' Each placement carries its own uo, which can differ from the root's uo.
    ''' </summary>
    Public Property uo As String
    Public Property lov_grupo_recrutamento As String
    Public Property lov_provimento As String
    Public Property fg_substituicao As String
    Public Property dt_inicio As String
    Public Property dt_fim As String
    ''' <summary>
    ''' The posts are held directly as a list, without a wrapper class. An empty-constructed
    ''' placement has Nothing here, not an empty list.
    ''' </summary>
    Public Property o_cargos As List(Of OCargo)

    Public Sub New()
    End Sub

    Public Sub New(uo_ As String, lovgruporecrutamento_ As String, lovprovimento_ As String, fgsubstituicao_ As String, dtinicio_ As String, dtfim_ As String, ocargos_ As List(Of OCargo))
        Me.uo = uo_
        Me.lov_grupo_recrutamento = lovgruporecrutamento_
        Me.lov_provimento = lovprovimento_
        Me.fg_substituicao = fgsubstituicao_
        Me.dt_inicio = dtinicio_
        Me.dt_fim = dtfim_
        Me.o_cargos = ocargos_
    End Sub
End Class

''' <summary>The service time recovered after the freeze (days of each phase, DL 74 and the progression steps).</summary>
Public Class ORecupTempo
    ''' <summary>
    ''' All day counts are Integers that default to 0, so an unset count and a real zero look the
    ''' same.
    ''' </summary>
    Public Property vl_dias_1p As Integer
    Public Property vl_dias_2p As Integer
    Public Property vl_dias_trans As Integer
    Public Property vl_dias_art74 As Integer
    ''' <summary>
    ''' This is the only String among the Integer counts of this class.
    ''' </summary>
    Public Property fg_beneficia_dl74 As String
    Public Property vl_dias_reman_conc_reposicao As Integer
    Public Property vl_dias_lista_prog As Integer
    Public Property vl_dias_nao_util_descong As Integer

    Public Sub New()
    End Sub

    Public Sub New(vldias1p_ As Integer, vldias2p_ As Integer, vldiastrans_ As Integer, vldiasart74_ As Integer, fgbeneficiadl74_ As String, vldiasremanconcreposicao_ As Integer, vldiaslistaprog_ As Integer, vldiasnaoutildescong_ As Integer)
        Me.vl_dias_1p = vldias1p_
        Me.vl_dias_2p = vldias2p_
        Me.vl_dias_trans = vldiastrans_
        Me.vl_dias_art74 = vldiasart74_
        Me.fg_beneficia_dl74 = fgbeneficiadl74_
        Me.vl_dias_reman_conc_reposicao = vldiasremanconcreposicao_
        Me.vl_dias_lista_prog = vldiaslistaprog_
        Me.vl_dias_nao_util_descong = vldiasnaoutildescong_
    End Sub
End Class

''' <summary>A step of the teacher's career.</summary>
Public Class o_carreira
    ''' <summary>
    ''' The step and index are Strings, while vl_dias_escalao is an Integer count.
    ''' </summary>
    Public Property vl_escalao As String
    Public Property dt_escalao As String
    Public Property vl_indice As String
    Public Property vl_dias_escalao As Integer
    Public Property uo As String

    Public Sub New()
    End Sub

    Public Sub New(vlescalao_ As String, dtescalao_ As String, vlindice_ As String, vldiasescalao_ As Integer, uo_ As String)
        Me.vl_escalao = vlescalao_
        Me.dt_escalao = dtescalao_
        Me.vl_indice = vlindice_
        Me.vl_dias_escalao = vldiasescalao_
        Me.uo = uo_
    End Sub
End Class

''' <summary>The teacher's career steps and next progression.</summary>
Public Class o_carreiras
    Public Property o_carreira As List(Of o_carreira)
    ''' <summary>
    ''' The next progression date is a String beside the list, not a computed value, so it is not
    ''' updated when steps are added.
    ''' </summary>
    Public Property dt_proxima_progressao As String

    Public Sub New()
    End Sub

    Public Sub New(ocarreira_ As List(Of o_carreira), dtproximaprogressao_ As String)
        Me.o_carreira = ocarreira_
        Me.dt_proxima_progressao = dtproximaprogressao_
    End Sub
End Class

''' <summary>The person's parents.</summary>
Public Class o_filiacao
    ''' <summary>
    ''' The two parents are two plain strings; the class imposes no order or rule between them.
    ''' </summary>
    Public Property tx_filiacao_1 As String
    Public Property tx_filiacao_2 As String

    Public Sub New()
    End Sub

    Public Sub New(txfiliacao1_ As String, txfiliacao2_ As String)
        Me.tx_filiacao_1 = txfiliacao1_
        Me.tx_filiacao_2 = txfiliacao2_
    End Sub
End Class

''' <summary>A criminal-record certificate.</summary>
Public Class o_reg_criminais
    ''' <summary>
    ''' Although its name is plural, each instance holds one certificate; OPessoa keeps many of them
    ''' in a List.
    ''' </summary>
    Public Property tx_descricao As String
    Public Property dt_emissao As String
    Public Property dt_validade As String

    Public Sub New()
    End Sub

    Public Sub New(txdescricao_ As String, dtemissao_ As String, dtvalidade_ As String)
        Me.tx_descricao = txdescricao_
        Me.dt_emissao = dtemissao_
        Me.dt_validade = dtvalidade_
    End Sub
End Class

''' <summary>The absence file (FichAssiduidade.json).</summary>
Public Class JS_Ausencia
    ''' <summary>
    ''' The absence file repeats the same three header strings as the other root classes, each set
    ''' on its own.
    ''' </summary>
    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    Public Property o_ausencias As OAusencias

    Public Sub New()
    End Sub

    Public Sub New(dtext_ As String, swver_ As String, uo_ As String, oausencias_ As OAusencias)
        Me.dt_ext = dtext_
        Me.sw_ver = swver_
        Me.uo = uo_
        Me.o_ausencias = oausencias_
    End Sub
End Class

''' <summary>The absences of the period.</summary>
Public Class OAusencias
    ''' <summary>
    ''' The absences of all people share one flat list; each entry names its person through
    ''' vl_num_pessoa.
    ''' </summary>
    Public Property o_ausencia As List(Of OAusencia)

    Public Sub New()
    End Sub

    Public Sub New(oausencia_ As List(Of OAusencia))
        Me.o_ausencia = oausencia_
    End Sub
End Class

''' <summary>One day of absence.</summary>
Public Class OAusencia
    ''' <summary>
    ''' vl_num_pessoa is text, so it matches another String only when the two are equal character
    ''' for character.
    ''' </summary>
    Public Property vl_num_pessoa As String
    Public Property lov_cod_ausencia As String
    ''' <summary>
    ''' Each entry carries a single date, so an absence spanning several days takes one object per
    ''' day.
    ''' </summary>
    Public Property dt_ausencia As String
    ''' <summary>
    ''' The flags of this class are Strings, so the caller chooses their text.
    ''' </summary>
    Public Property fg_subsidio_doenca As String
    Public Property tx_motivo As String
    Public Property fg_componente_letiva As String
    Public Property tx_cedula_medico As String
    Public Property tx_clinica_medico As String

    Public Sub New()
    End Sub

    Public Sub New(vlnumpessoa_ As String, lovcodausencia_ As String, dtausencia_ As String, fgsubsidiodoenca_ As String, txmotivo_ As String, fgcomponenteletiva_ As String, txcedulamedico_ As String, txclinicamedico_ As String)
        Me.vl_num_pessoa = vlnumpessoa_
        Me.lov_cod_ausencia = lovcodausencia_
        Me.dt_ausencia = dtausencia_
        Me.fg_subsidio_doenca = fgsubsidiodoenca_
        Me.tx_motivo = txmotivo_
        Me.fg_componente_letiva = fgcomponenteletiva_
        Me.tx_cedula_medico = txcedulamedico_
        Me.tx_clinica_medico = txclinicamedico_
    End Sub
End Class

''' <summary>The payslip file (FichVencimento.json).</summary>
Public Class JS_ReciboVencimento
    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    Public Property o_recibos_vencimento As ORecibosVencimento

    Public Sub New()
    End Sub

    Public Sub New(dtext_ As String, swver_ As String, uo_ As String, orecibosvencimento_ As ORecibosVencimento)
        Me.dt_ext = dtext_
        Me.sw_ver = swver_
        Me.uo = uo_
        Me.o_recibos_vencimento = orecibosvencimento_
    End Sub
End Class

''' <summary>The month's payslips.</summary>
Public Class ORecibosVencimento
    Public Property o_recibo_vencimento As List(Of OReciboVencimento)

    Public Sub New()
    End Sub

    Public Sub New(orecibovencimento_ As List(Of OReciboVencimento))
        Me.o_recibo_vencimento = orecibovencimento_
    End Sub
End Class

''' <summary>One payslip, in the order GetFicheiroVencimentosIgefe builds it.</summary>
Public Class OReciboVencimento
    ''' <summary>
    ''' The payslip's year, month and number are Integers that default to 0.
    ''' </summary>
    Public Property vl_ano As Integer
    Public Property vl_mes As Integer
    Public Property vl_num_recibo As Integer
    Public Property vl_num_pessoa As String
    Public Property tx_nome As String
    Public Property lov_func_prof As String
    Public Property vl_indice As String
    Public Property lov_actividade As String
    Public Property lov_vinculo As String
    Public Property lov_categoria As String
    Public Property lov_grupo_recrutamento As String
    Public Property lov_tabela_irs As String
    ''' <summary>
    ''' The IRS counts are Integers, while vl_taxa_irs and vl_perc_irs are two separate Doubles;
    ''' neither is derived from the other.
    ''' </summary>
    Public Property vl_num_titulares As Integer
    Public Property vl_taxa_irs As Double
    Public Property vl_perc_irs As Double
    Public Property vl_num_dependentes As Integer
    Public Property vl_num_dependentes_deficientes As Integer
    Public Property fg_deficiente As String
    Public Property fg_retroativo As String
    Public Property fg_sit_profissional As String
    Public Property fg_ispe As String
    Public Property fg_irct As String
    Public Property tx_regime As String
    ''' <summary>
    ''' Both schedules and the three hour counts are Integers, so only whole hours can be stored on
    ''' the payslip.
    ''' </summary>
    Public Property vl_horario_completo As Integer
    Public Property vl_horario_semanal As Integer
    Public Property vl_horas_ff111 As Integer
    Public Property vl_horas_ff123 As Integer
    Public Property vl_horas_ff242 As Integer
    ''' <summary>
    ''' The totals and per-column amounts are stored, not computed from o_linhas_recibo. For
    ''' example, lines worth 100.5 and 50 leave vl_total_abonos at 0 unless the caller sets 150.5.
    ''' </summary>
    Public Property vl_remuneracao_base As Double
    Public Property vl_remuneracao_base_retro As Double
    Public Property vl_perc_reducao As Double
    Public Property vl_total_abonos As Double
    Public Property vl_total_descontos As Double
    Public Property vl_abonos_ff111 As Double
    Public Property vl_abonos_ff123 As Double
    Public Property vl_abonos_ff242 As Double
    Public Property tx_observacoes As String
    Public Property o_linhas_recibo As OLinhasRecibo

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The 38 arguments are positional, and many adjacent ones are Doubles or Strings. Swapping two
    ''' of the same type still compiles and stores each value in the other's property.
    ''' </summary>
    Public Sub New(vlano_ As Integer, vlmes_ As Integer, vlnumrecibo_ As Integer, vlnumpessoa_ As String, txnome_ As String, lovfuncprof_ As String, vlindice_ As String, lovactividade_ As String, lovvinculo_ As String, lovcategoria_ As String, lovgruporecrutamento_ As String, lovtabelairs_ As String, vlnumtitulares_ As Integer, vltaxairs_ As Double, vlpercirs_ As Double, vlnumdependentes_ As Integer, vlnumdependentesdeficientes_ As Integer, fgdeficiente_ As String, fgretroativo_ As String, fgsitprofissional_ As String, fgispe_ As String, fgirct_ As String, txregime_ As String, vlhorariocompleto_ As Integer, vlhorariosemanal_ As Integer, vlhorasff111_ As Integer, vlhorasff123_ As Integer, vlhorasff242_ As Integer, vlremuneracaobase_ As Double, vlremuneracaobaseretro_ As Double, vlpercreducao_ As Double, vltotalabonos_ As Double, vltotaldescontos_ As Double, vlabonosff111_ As Double, vlabonosff123_ As Double, vlabonosff242_ As Double, txobservacoes_ As String, olinhasrecibo_ As OLinhasRecibo)
        Me.vl_ano = vlano_
        Me.vl_mes = vlmes_
        Me.vl_num_recibo = vlnumrecibo_
        Me.vl_num_pessoa = vlnumpessoa_
        Me.tx_nome = txnome_
        Me.lov_func_prof = lovfuncprof_
        Me.vl_indice = vlindice_
        Me.lov_actividade = lovactividade_
        Me.lov_vinculo = lovvinculo_
        Me.lov_categoria = lovcategoria_
        Me.lov_grupo_recrutamento = lovgruporecrutamento_
        Me.lov_tabela_irs = lovtabelairs_
        Me.vl_num_titulares = vlnumtitulares_
        Me.vl_taxa_irs = vltaxairs_
        Me.vl_perc_irs = vlpercirs_
        Me.vl_num_dependentes = vlnumdependentes_
        Me.vl_num_dependentes_deficientes = vlnumdependentesdeficientes_
        Me.fg_deficiente = fgdeficiente_
        Me.fg_retroativo = fgretroativo_
        Me.fg_sit_profissional = fgsitprofissional_
        Me.fg_ispe = fgispe_
        Me.fg_irct = fgirct_
        Me.tx_regime = txregime_
        Me.vl_horario_completo = vlhorariocompleto_
        Me.vl_horario_semanal = vlhorariosemanal_
        Me.vl_horas_ff111 = vlhorasff111_
        Me.vl_horas_ff123 = vlhorasff123_
        Me.vl_horas_ff242 = vlhorasff242_
        Me.vl_remuneracao_base = vlremuneracaobase_
        Me.vl_remuneracao_base_retro = vlremuneracaobaseretro_
        Me.vl_perc_reducao = vlpercreducao_
        Me.vl_total_abonos = vltotalabonos_
        Me.vl_total_descontos = vltotaldescontos_
        Me.vl_abonos_ff111 = vlabonosff111_
        Me.vl_abonos_ff123 = vlabonosff123_
        Me.vl_abonos_ff242 = vlabonosff242_
        Me.tx_observacoes = txobservacoes_
        Me.o_linhas_recibo = olinhasrecibo_
    End Sub
End Class

''' <summary>One line of a payslip: an allowance (A) or a deduction (D).</summary>
Public Class OLinhaRecibo
    ''' <summary>
    ''' The line type is a String; the A and D of the summary are not enforced, so any text is
    ''' accepted.
    ''' </summary>
    Public Property tp_linha As String
    Public Property lov_codigo As String
    Public Property tx_descricao As String
    ''' <summary>
    ''' The amount and rate are Doubles stored as given, with no rounding.
    ''' </summary>
    Public Property vl_valor As Double
    Public Property vl_taxa As Double
    Public Property fg_retroativo As String
    ''' <summary>
    ''' The reference year and month are Integers that default to 0 when unset; nothing ties them to
    ''' the payslip's own vl_ano and vl_mes.
    ''' </summary>
    Public Property vl_ano_ref As Integer
    Public Property vl_mes_ref As Integer

    Public Sub New()
    End Sub

    Public Sub New(tplinha_ As String, lovcodigo_ As String, txdescricao_ As String, vlvalor_ As Double, vltaxa_ As Double, fgretroativo_ As String, vlanoref_ As Integer, vlmesref_ As Integer)
        Me.tp_linha = tplinha_
        Me.lov_codigo = lovcodigo_
        Me.tx_descricao = txdescricao_
        Me.vl_valor = vlvalor_
        Me.vl_taxa = vltaxa_
        Me.fg_retroativo = fgretroativo_
        Me.vl_ano_ref = vlanoref_
        Me.vl_mes_ref = vlmesref_
    End Sub
End Class

''' <summary>The lines of a payslip.</summary>
Public Class OLinhasRecibo
    Public Property o_linha_recibo As List(Of OLinhaRecibo)

    Public Sub New()
    End Sub

    Public Sub New(olinharecibo_ As List(Of OLinhaRecibo))
        Me.o_linha_recibo = olinharecibo_
    End Sub
End Class

''' <summary>The service-time file (FichTempoServico.json).</summary>
Public Class JS_TempoServico
    ''' <summary>
    ''' The service-time file carries the same three header strings as the other root classes.
    ''' </summary>
    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    Public Property o_tempos_servico As OTemposServico

    Public Sub New()
    End Sub

    Public Sub New(dtext_ As String, swver_ As String, uo_ As String, otemposservico_ As OTemposServico)
        Me.dt_ext = dtext_
        Me.sw_ver = swver_
        Me.uo = uo_
        Me.o_tempos_servico = otemposservico_
    End Sub
End Class

''' <summary>The service periods.</summary>
Public Class OTemposServico
    ''' <summary>
    ''' The periods of every person share one list; each entry names its person and its own uo.
    ''' </summary>
    Public Property o_tempo_servico As List(Of OTempoServico)

    Public Sub New()
    End Sub

    Public Sub New(otemposervico_ As List(Of OTempoServico))
        Me.o_tempo_servico = otemposervico_
    End Sub
End Class

''' <summary>One service period, in the order GetFicheiroTempoServicoIgefe builds it.</summary>
Public Class OTempoServico
    Public Property vl_num_pessoa As String
    Public Property uo As String
    Public Property lov_func_prof As String
    ''' <summary>
    ''' The year and period number are Integers, so an entry built with the empty constructor has
    ''' year 0 and period 0.
    ''' </summary>
    Public Property vl_ano_vigencia As Integer
    Public Property vl_num_periodo As Integer
    Public Property dt_inicio As String
    Public Property dt_fim As String
    ''' <summary>
    ''' The antiguidade through faltas counts are Integers, so fractions are dropped by the type
    ''' itself.
    ''' </summary>
    Public Property vl_antiguidade As Integer
    Public Property vl_aposentacao As Integer
    Public Property vl_progressao As Integer
    Public Property vl_servico_prestado As Integer
    Public Property vl_ferias_concedidas As Integer
    Public Property vl_ferias_gozadas As Integer
    Public Property vl_faltas_disciplinares As Integer
    Public Property vl_faltas_justificadas As Integer
    Public Property vl_faltas_injustificadas As Integer
    Public Property tx_observacoes As String
    Public Property lov_grupo_recrutamento As String
    ''' <summary>
    ''' vl_horario_integrado is the only Double in this class, so it can hold fractions of hours
    ''' that the Integer counts above cannot.
    ''' </summary>
    Public Property vl_horario_integrado As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The 19 arguments follow declaration order; nine adjacent Integer counts can be swapped
    ''' without any compile error.
    ''' </summary>
    Public Sub New(vlnumpessoa_ As String, uo_ As String, lovfuncprof_ As String, vlanovigencia_ As Integer, vlnumperiodo_ As Integer, dtinicio_ As String, dtfim_ As String, vlantiguidade_ As Integer, vlaposentacao_ As Integer, vlprogressao_ As Integer, vlservicoprestado_ As Integer, vlferiasconcedidas_ As Integer, vlferiasgozadas_ As Integer, vlfaltasdisciplinares_ As Integer, vlfaltasjustificadas_ As Integer, vlfaltasinjustificadas_ As Integer, txobservacoes_ As String, lovgruporecrutamento_ As String, vlhorariointegrado_ As Double)
        Me.vl_num_pessoa = vlnumpessoa_
        Me.uo = uo_
        Me.lov_func_prof = lovfuncprof_
        Me.vl_ano_vigencia = vlanovigencia_
        Me.vl_num_periodo = vlnumperiodo_
        Me.dt_inicio = dtinicio_
        Me.dt_fim = dtfim_
        Me.vl_antiguidade = vlantiguidade_
        Me.vl_aposentacao = vlaposentacao_
        Me.vl_progressao = vlprogressao_
        Me.vl_servico_prestado = vlservicoprestado_
        Me.vl_ferias_concedidas = vlferiasconcedidas_
        Me.vl_ferias_gozadas = vlferiasgozadas_
        Me.vl_faltas_disciplinares = vlfaltasdisciplinares_
        Me.vl_faltas_justificadas = vlfaltasjustificadas_
        Me.vl_faltas_injustificadas = vlfaltasinjustificadas_
        Me.tx_observacoes = txobservacoes_
        Me.lov_grupo_recrutamento = lovgruporecrutamento_
        Me.vl_horario_integrado = vlhorariointegrado_
    End Sub
End Class

''' <summary>The termination file (FichCessacaoFuncoes.json).</summary>
Public Class JS_Cessacao
    ''' <summary>
    ''' Besides the shared header, the termination file carries nif_entidade on its root. Its people
    ''' are held directly in a list rather than in a wrapper class as in the other files.
    ''' </summary>
    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    Public Property nif_entidade As String
    ''' <summary>
    ''' With the empty constructor pessoas is Nothing, not an empty list, so a caller must create
    ''' the list before adding to it.
    ''' </summary>
    Public Property pessoas As List(Of Pessoa)

    Public Sub New()
    End Sub

    Public Sub New(dtext_ As String, swver_ As String, uo_ As String, nifentidade_ As String, pessoas_ As List(Of Pessoa))
        Me.dt_ext = dtext_
        Me.sw_ver = swver_
        Me.uo = uo_
        Me.nif_entidade = nifentidade_
        Me.pessoas = pessoas_
    End Sub
End Class

''' <summary>One termination: the person's tax number, the date and the code of its reason.</summary>
Public Class Pessoa
    ''' <summary>
    ''' The person's tax number, the date and the reason code are all Strings, so leading zeros and
    ''' any format the caller chooses are kept.
    ''' </summary>
    Public Property nif_pessoa As String
    Public Property dt_cessacao As String
    Public Property cod_motivo As String

    Public Sub New()
    End Sub

    Public Sub New(nifpessoa_ As String, dtcessacao_ As String, codmotivo_ As String)
        Me.nif_pessoa = nifpessoa_
        Me.dt_cessacao = dtcessacao_
        Me.cod_motivo = codmotivo_
    End Sub
End Class

End Namespace
