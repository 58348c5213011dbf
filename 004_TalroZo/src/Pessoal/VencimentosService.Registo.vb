Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports MilaLia.Core
Imports Newtonsoft.Json

Namespace Pessoal
Partial Public Class VencimentosService


#Region "Vencimento"


   ''' <summary>
   ''' Saves one monthly salary record with its parts, abonos, descontos, absences and a change-log
   ''' row, and returns the record's key. If DadosVenc.PK_Vencimento is 0 and a record already
   ''' exists for the same school, person, year, month and funding source, that record's key is
   ''' returned and nothing is written.
   ''' </summary>
   Private Function GravaVencimento(IDEscola As Integer, Utilizador As String, DTOV As DALDTOs.DTOVencimento, LogUtilizadorIP As String, EscolaMultiM As Boolean, Angola As Boolean, NIFEscola As String) As Integer

      'Gravar na DAL_BDNet as tabelas envolvidas no guardar o vencimento dos Docentes 


      Dim _Valor_Retroactivo As Double = 0, _TaxaIRSParaRetroactivo As Double = 0, _TaxaIRSVencimento As Double = 0, _TaxaEfetivaMensalIRS As Double = 0

      ' Each part below may be Nothing and is then skipped. DadosVenc, DTOVencAbono and
      ' DTOVencDesconto are used without a check, so they must always be set.
      Dim DadosVenc As DALDTOs.DTOVencimentosDadosFunc = DTOV.Vencimentos_DadosFunc
      Dim DTOVencAbono As List(Of DALDTOs.DTOVencimentoAbono) = DTOV.Vencimentos_Abonos
      Dim DTOVencDesconto As List(Of DALDTOs.DTOVencimentoDesconto) = DTOV.Vencimentos_Descontos
      Dim DTOVencRubricaPrincipal As DALDTOs.DTOVencRubricaPrincipal = DTOV.Vencimento_RubricaPrincipal
      Dim DTOVencSubRefeicao As DALDTOs.DTOVencSubsidioRefeicao = DTOV.Vencimento_SubRefeicao
      Dim DTOVencSFN As DALDTOs.DTOVencSFN = DTOV.Vencimento_SFN
      Dim DTOVencDoenca As DALDTOs.DTOVencDoenca = DTOV.Vencimento_Doenca
      Dim DTOVencSubsidioFamiliar As DALDTOs.DTOVencSubsidioFamiliar = DTOV.Vencimento_SubFamiliar
      Dim DTOVencHorasExtraordinarias As DALDTOs.DTOVencHoraExtraordinaria = DTOV.Vencimento_HorasExtra
      Dim DTOVencAbonoFalhas As DALDTOs.DTOVencAbonoFalhas = DTOV.Vencimento_AbonoFalhas
      Dim DTOVencTrabalhoNoct As DALDTOs.DTOVencTrabalhoNocturno = DTOV.Vencimento_TrabalhoNoct
      Dim DTOVencCessacaoFunc As DALDTOs.DTOVencCessacaoFuncoes = DTOV.Vencimento_CessacaoFunc
      Dim DTOVencOutrosAbonos As DALDTOs.DTOVencAbonoSimples = DTOV.Vencimento_OutrosAbonos
      Dim DTOVencBolsaEstudo As DALDTOs.DTOVencAbonoSimples = DTOV.Vencimento_BolsaEstudo
      Dim DTOVencPrestacoesFamiliares As DALDTOs.DTOVencAbonoSimples = DTOV.Vencimento_PrestFamiliares
      Dim DTOVencOutrasPensoes As DALDTOs.DTOVencAbonoSimples = DTOV.Vencimento_OutrasPensoes
      Dim DTOVencPremioDesempenho As DALDTOs.DTOVencAbonoSimples = DTOV.Vencimento_PremioDesemp
      Dim DTOVencGratificacao As DALDTOs.DTOVencGratificacaoSuplemento = DTOV.Vencimento_Gratificacao
      Dim DTOVencSuplemento As DALDTOs.DTOVencGratificacaoSuplemento = DTOV.Vencimento_Suplemento
      Dim DTOVencParentalidade As DALDTOs.DTOVencParentalidade = DTOV.Vencimento_Parentalidade
      Dim DTOVencAcidenteTrabalho As DALDTOs.DTOVencAcidenteTrabalho = DTOV.Vencimento_Acidentes
      Dim DTOVencSubsidioDesemp As DALDTOs.DTOVencAbonoSimples = DTOV._VencimentoSubDesemprego
      Dim DTOVencAjudaCusto As DALDTOs.DTOVencAbonoSimples = DTOV._VencimentoAjudasCusto
      Dim DTOVencAjudaCustoExames As DALDTOs.DTOVencAbonoSimples = DTOV._VencimentoAjudasCustoExames

      Dim DTOVencSubResidencia As DTOVencAbonoSimples = DTOV._VencimentoSubResidencia
      Dim DTOVencSubTurno As DTOVencAbonoSimples = DTOV._VencimentoSubTurno
      Dim DTOVencSubIsencaoHor As DTOVencAbonoSimples = DTOV._VencimentoSubIsencaoHor
      Dim DTOVencSubRepresentacao As DTOVencAbonoSimples = DTOV._VencimentoSubRepresentacao
      Dim DTOVencOrgaoSocial As DTOVencAbonoSimples = DTOV._VencimentoOrgaoSocial
      Dim DTOVencColaboracaoTecnica As DTOVencAbonoSimples = DTOV._VencimentoColaboracaoTecnica
      Dim DTOVencApoioExtraord As DTOVencGratificacaoSuplemento = DTOV._VencimentoApoioExtraord
      Dim DTOVencAcrescRemun As DTOVencGratificacaoSuplemento = DTOV._VencimentoAcrescRemun
      Dim DTOVencAbonoGenericos As Dictionary(Of String, DTOVencAbonoGenerico) = DTOV._VencimentoAbonosGenericos
      Dim DTOVencBolsaEstagio As DALDTOs.DTOVencAbonoSimples = DTOV._VencimentoBolsaEstagio
      Dim DTOVencAcrescRemunProf As DTOVencGratificacaoSuplemento = DTOV._VencAcrescRemunProfOrient

      Dim VecPessoal As New VencimentosServiceNew

      'Se não existir projecto de vencimento em curso
      If DadosVenc.PK_Vencimento = 0 Then
         'Vê se já existe um vencimento
         Dim Util As New UtilVencimentosService
         Dim Vencimento As Integer = Util.DaPKVencimento(IDEscola, DTOV.FK_Pessoal, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, DadosVenc.Fonte_Financiamento)
         ' This early return also skips the change log, so a second "new" save for the same month
         ' never creates a duplicate record.
         If Vencimento <> 0 Then Return Vencimento
      End If

      'Insere/Actualiza o Vencimento
      Dim Venc As New DALPESSOAL.Vencimento(DadosVenc.PK_Vencimento)
      ' The change-log row is written before Venc is overwritten, so the "Anterior" fields still
      ' hold the stored values.
      If Venc.IsNew = False Then
         'Cria registo de alterações ao vencimento
         Dim RegAltVenc As New DALPESSOAL.VencimentosAlteraco(0)
         RegAltVenc.Fk_Vencimento = DadosVenc.PK_Vencimento
         RegAltVenc.Fk_Pessoal = DTOV.FK_Pessoal
         RegAltVenc.Ano = DTOV.Ano_Vencimento
         RegAltVenc.Mes = DTOV.Mes_Vencimento
         RegAltVenc.VencimentoBaseAnterior = Venc.VencimentoBase
         RegAltVenc.VencimentoHorarioAnterior = Venc.VencimentoHorario
         RegAltVenc.TotalAbonosAnterior = Venc.TotalAbonos
         RegAltVenc.TotalDescontosAnterior = Venc.TotalDescontos
         RegAltVenc.TotalReceberAnterior = Venc.TotalReceber
         RegAltVenc.ObservacoesAnterior = Venc.Observacoes
         RegAltVenc.VencimentoBaseActual = DadosVenc.Vencimentos_Base
         RegAltVenc.VencimentoHorarioActual = DadosVenc.Vencimento_Horario
         RegAltVenc.TotalAbonosActual = DadosVenc.Total_Abonos
         RegAltVenc.TotalDescontosActual = DadosVenc.Total_Descontos
         RegAltVenc.TotalReceberActual = DadosVenc.Total_Receber
         RegAltVenc.ObservacoesActual = DadosVenc.Observacoes_Vencimento
         RegAltVenc.GravouSemRecalcularDesc = DadosVenc._GravouSemRecalDescontos
         RegAltVenc.Save(Utilizador)
      Else
         ' On insert the record has no key yet, so the log row is written with Fk_Vencimento 0 and
         ' zeroed "Anterior" values.
         Dim RegAltVenc As New DALPESSOAL.VencimentosAlteraco(0)
         RegAltVenc.Fk_Vencimento = 0
         RegAltVenc.Fk_Pessoal = DTOV.FK_Pessoal
         RegAltVenc.Ano = DTOV.Ano_Vencimento
         RegAltVenc.Mes = DTOV.Mes_Vencimento
         RegAltVenc.VencimentoBaseAnterior = 0
         RegAltVenc.VencimentoHorarioAnterior = 0
         RegAltVenc.TotalAbonosAnterior = 0
         RegAltVenc.TotalDescontosAnterior = 0
         RegAltVenc.TotalReceberAnterior = 0
         RegAltVenc.ObservacoesAnterior = ""
         RegAltVenc.VencimentoBaseActual = DadosVenc.Vencimentos_Base
         RegAltVenc.VencimentoHorarioActual = DadosVenc.Vencimento_Horario
         RegAltVenc.TotalAbonosActual = DadosVenc.Total_Abonos
         RegAltVenc.TotalDescontosActual = DadosVenc.Total_Descontos
         RegAltVenc.TotalReceberActual = DadosVenc.Total_Receber
         RegAltVenc.ObservacoesActual = DadosVenc.Observacoes_Vencimento
         RegAltVenc.GravouSemRecalcularDesc = DadosVenc._GravouSemRecalDescontos
         RegAltVenc.Save(Utilizador)

         ' ProcessoDocente is set only when the record is created, from Pessoal.Docente = "S".
         ' Later saves keep the stored value.
         Dim PessoalX As New DALPESSOAL.Pessoal(DTOV.FK_Pessoal)
         Venc.ProcessoDocente = (PessoalX.Docente = "S")
      End If
      Venc.Fk_Escola = IDEscola
      Venc.Fk_Pessoal = DTOV.FK_Pessoal
      Venc.Ano = DTOV.Ano_Vencimento
      Venc.Mes = DTOV.Mes_Vencimento
      Venc.Nome = DadosVenc.Nome_Pessoal
      Venc.Fk_Vinculo = DadosVenc.FK_Vinculo
      Venc.Vinculo = DadosVenc.Nome_Vinculo
      ' The index is stored as text.
      Venc.Indice = CStr(DadosVenc.Indice_Vencimento)
      Venc.Actividade = DadosVenc.Actividade_Vencimentos
      Venc.HorarioSemanal = DadosVenc.Horario_Semanal
      Venc.HorarioCompleto = DadosVenc.Horario_Completo
      Venc.VencimentoBase = DadosVenc.Vencimentos_Base
      Venc.VencimentoHorario = DadosVenc.Vencimento_Horario
      Venc.TotalAbonos = DadosVenc.Total_Abonos
      Venc.TotalDescontos = DadosVenc.Total_Descontos
      Venc.TotalReceber = DadosVenc.Total_Receber
      Venc.Observacoes = DadosVenc.Observacoes_Vencimento
      Venc.TipoProcessamento = DadosVenc.Tipo_Processamento
      Venc.FonteFinanciamento = DadosVenc.Fonte_Financiamento
      Venc.TaxaReducaoSalarial = DadosVenc.Taxa_ReducaoSalarial
      Venc.TaxaEntidadeSS = DadosVenc.TaxaEntidade_SS
      Venc.TaxaEntidadeCGA = DadosVenc.TaxaEntidade_CGA
      Venc.SitFiscal_EstadoCivil = DadosVenc._SitFiscalEstadocivil
      Venc.SitFiscal_Titulares = DadosVenc._SitFiscalTitulares
      Venc.SitFiscal_Dependentes = DadosVenc._SitFiscalDependentes
      Venc.TipoReducaoTaxaIRS = DadosVenc._TipoReducaoTaxaIRS
      Venc.TipoReducaoTaxaIRSValor = DadosVenc._TipoReducaoTaxaIRSValor
      Venc.CategoriaProfissionalVenc = DadosVenc._CategoriaProfissional
      Venc.GravouSemRecalcularDesc = DadosVenc._GravouSemRecalDescontos
      Venc.TipoProcessamentoAngola = DadosVenc._TipoProcessamentoAngola
      ' This first save must come before the part savers, because they all need
      ' Venc.Pk_Vencimento, which a new record only has after saving.
      Venc.Save(Utilizador)

      'Insere/Actualiza os abonos da Rubrica Principal do Vencimento
      If DTOVencRubricaPrincipal IsNot Nothing Then
         GravaVencimento_RubricaPrincipal(Venc.Pk_Vencimento, DTOVencRubricaPrincipal, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Subsídio de Refeição
      If DTOVencSubRefeicao IsNot Nothing Then
         GravaVencimento_SubsidioRefeicao(Venc.Pk_Vencimento, DTOVencSubRefeicao, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Subsídio de FÉRIAS E NATAL
      If DTOVencSFN IsNot Nothing Then
         GravaVencimento_SubsidioFeriasNatal(Venc.Pk_Vencimento, DTOVencSFN, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Doenças
      If DTOVencDoenca IsNot Nothing Then
         GravaVencimento_Doenca(Venc.Pk_Vencimento, DTOVencDoenca, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Subsídio de FAMÍLIA
      If DTOVencSubsidioFamiliar IsNot Nothing Then
         GravaVencimento_SubsidioFamilia(Venc.Pk_Vencimento, DTOVencSubsidioFamiliar, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Horas Extraordinárias
      If DTOVencHorasExtraordinarias IsNot Nothing Then
         ' Overtime is the only part that also receives the person's key.
         GravaVencimento_HorasExtras(Venc.Pk_Vencimento, DTOV.FK_Pessoal, DTOVencHorasExtraordinarias, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Subsídio de Falhas
      If DTOVencAbonoFalhas IsNot Nothing Then
         GravaVencimento_AbonoFalhas(Venc.Pk_Vencimento, DTOVencAbonoFalhas, LogUtilizadorIP)
      End If


      'Insere/Actualiza os abonos relativos a Subsidio Nocturno
      If DTOVencTrabalhoNoct IsNot Nothing Then
         GravaVencimento_TrabalhoNocturno(Venc.Pk_Vencimento, DTOVencTrabalhoNoct, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Cessação de Funções
      If DTOVencCessacaoFunc IsNot Nothing Then
         GravaVencimento_CessacaoFuncoes(Venc.Pk_Vencimento, DTOVencCessacaoFunc, LogUtilizadorIP)
      End If

      'Valida se existe um abono de suplemento no vencimento, para validar o subsídio de risco de um Docente
      Dim TemSuplemento As Boolean = False
      ' Counts only D450 abonos with a non-zero value. The flag is read from the incoming list,
      ' not from the stored rows, and passed to the Outros Abonos saver.
      TemSuplemento = (From abo As DTOVencimentoAbono In DTOVencAbono Where abo.Valor_Abono <> 0 And abo.Codigo_Abono = "D450").Count > 0

      'Insere/Actualiza os abonos relativos a Outros Abonos
      If DTOVencOutrosAbonos IsNot Nothing Then
         GravaVencimento_OutrosAbonos(Venc.Pk_Vencimento, DTOVencOutrosAbonos, TemSuplemento, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Bolsas de Estudo
      If DTOVencBolsaEstudo IsNot Nothing Then
         ' The last argument tells the shared routine which kind of bolsa it is saving: False here
         ' for Bolsa de Estudo, True for Bolsa de Estágio further down.
         GravaVencimento_BolsaEstudo(Venc.Pk_Vencimento, DTOVencBolsaEstudo, LogUtilizadorIP, False)
      End If

      'Insere/Actualiza os abonos relativos a Prestações Familiares
      If DTOVencPrestacoesFamiliares IsNot Nothing Then
         GravaVencimento_PrestacoesFamiliares(Venc.Pk_Vencimento, DTOVencPrestacoesFamiliares, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Outras Pensões
      If DTOVencOutrasPensoes IsNot Nothing Then
         GravaVencimento_OutrasPensoes(Venc.Pk_Vencimento, DTOVencOutrasPensoes, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos ao Prémio de Desempenho
      If DTOVencPremioDesempenho IsNot Nothing Then
         GravaVencimento_PremioDesempenho(Venc.Pk_Vencimento, DTOVencPremioDesempenho, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Gratificações
      If DTOVencGratificacao IsNot Nothing Then
         GravaVencimento_Gratificacoes(Venc.Pk_Vencimento, DTOVencGratificacao, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Suplementos
      If DTOVencSuplemento IsNot Nothing Then
         GravaVencimento_Suplementos(Venc.Pk_Vencimento, DTOVencSuplemento, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Parentalidade
      If DTOVencParentalidade IsNot Nothing Then
         GravaVencimento_Parentalidade(Venc.Pk_Vencimento, DTOVencParentalidade, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a AcidenteTrabalho
      If DTOVencAcidenteTrabalho IsNot Nothing Then
         GravaVencimento_AcidentesServico(Venc.Pk_Vencimento, DTOVencAcidenteTrabalho, LogUtilizadorIP)
      End If


      'Insere/Actualiza os abonos relativos a Subsídio de Desemprego
      If DTOVencSubsidioDesemp IsNot Nothing Then
         GravaVencimento_SubsidioDesemprego(Venc.Pk_Vencimento, DTOVencSubsidioDesemp, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Ajudas Custo
      If DTOVencAjudaCusto IsNot Nothing Then
         GravaVencimento_AjudasCusto(Venc.Pk_Vencimento, DTOVencAjudaCusto, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Ajudas Custo Exames
      If DTOVencAjudaCustoExames IsNot Nothing Then
         GravaVencimento_AjudasCustoExames(Venc.Pk_Vencimento, DTOVencAjudaCustoExames, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Sub Residencia
      If DTOVencSubResidencia IsNot Nothing Then
         VecPessoal.GravaVencimento_SubResidencia(Venc.Pk_Vencimento, DTOVencSubResidencia, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Sub Turno
      If DTOVencSubTurno IsNot Nothing Then
         VecPessoal.GravaVencimento_SubTurno(Venc.Pk_Vencimento, DTOVencSubTurno, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Sub Isencao Horario
      If DTOVencSubIsencaoHor IsNot Nothing Then
         VecPessoal.GravaVencimento_SubIsencaoHorario(Venc.Pk_Vencimento, DTOVencSubIsencaoHor, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Sub Representação
      If DTOVencSubRepresentacao IsNot Nothing Then
         VecPessoal.GravaVencimento_SubRepresentacao(Venc.Pk_Vencimento, DTOVencSubRepresentacao, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos aaOrgaos Sociais
      If DTOVencOrgaoSocial IsNot Nothing Then
         VecPessoal.GravaVencimento_OrgaosSociais(Venc.Pk_Vencimento, DTOVencOrgaoSocial, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Colaboração Técnica
      If DTOVencColaboracaoTecnica IsNot Nothing Then
         VecPessoal.GravaVencimento_ColaboracaoTecnica(Venc.Pk_Vencimento, DTOVencColaboracaoTecnica, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Apoio eXtraordinário
      If DTOVencApoioExtraord IsNot Nothing Then
         ' Apoio extraordinário, Acréscimo de Remuneração and the Professor Orientador supplement
         ' all use the same routine as Suplementos.
         GravaVencimento_Suplementos(Venc.Pk_Vencimento, DTOVencApoioExtraord, LogUtilizadorIP)
      End If

      'Insere/Actualiza os abonos relativos a Acréscimo de Remuneração (SIADAP +)
      If DTOVencAcrescRemun IsNot Nothing Then
         GravaVencimento_Suplementos(Venc.Pk_Vencimento, DTOVencAcrescRemun, LogUtilizadorIP)
      End If

      ' One save per dictionary entry. Only the value is passed; the key is used only to look the
      ' entry up.
      If DTOVencAbonoGenericos IsNot Nothing Then
         Dim VecPessoalNovo As New VencimentosServiceNew2
         For Each Chave As String In DTOVencAbonoGenericos.Keys
            VecPessoalNovo.GravaVencimento_AbonoGenerico(Venc.Pk_Vencimento, DTOVencAbonoGenericos.Item(Chave), LogUtilizadorIP)
         Next
      End If

      'Insere/Actualiza os abonos relativos a Bolsa de Estágio
      If DTOVencBolsaEstagio IsNot Nothing Then
         GravaVencimento_BolsaEstudo(Venc.Pk_Vencimento, DTOVencBolsaEstagio, LogUtilizadorIP, True)
      End If

      'Insere/Actualiza os abonos relativos a Acréscimo de Remuneração do Professor Orientador
      If DTOVencAcrescRemunProf IsNot Nothing Then
         GravaVencimento_Suplementos(Venc.Pk_Vencimento, DTOVencAcrescRemunProf, LogUtilizadorIP)
      End If


      'Apaga os abonos que não foram usados!!!!!!!!!!
      ApagaAbonosQueNaoSaoUSados(DTOVencAbono, Venc.Pk_Vencimento)

      'Atualiza os Valores dos Abonos
      For Each Abono As DTOVencimentoAbono In DTOVencAbono
         'se tiver abono, nao retroactivo insere na variável _Valor_Retroactivo
         If Abono.Abono_Retroactivo = False Then
            ' Only non-retroactive abonos of type OutroAbono or PrestacaoFamiaMonetizacao add to
            ' the retroactive base. For example, 50 and 30 give 80, stored later as
            ' ValorAbonosParaRetroactivo rounded to 2 places.
            If Abono.Tipo_Abono = DTOVencimentoAbono.eTipoAbono.OutroAbono Or Abono.Tipo_Abono = DTOVencimentoAbono.eTipoAbono.PrestacaoFamiaMonetizacao Then
               _Valor_Retroactivo = _Valor_Retroactivo + Abono.Valor_Abono
            End If
         End If

         'Criar a nova instância da classe dos VencimentosAbono
         Dim vabono As New DALPESSOAL.VencimentosAbono(Abono.PK_VencimentoAbonos)
         ' Each abono row is loaded by its own key and re-pointed at this record, so rows from the
         ' DTO are updated rather than added again.
         vabono.Fk_Vencimento = Venc.Pk_Vencimento
         vabono.Fk_Abono = Abono.FK_Abono
         vabono.ValorAntesReducaoSalarial = Abono.Valor_AntesReducaoSalarial
         vabono.Valor = Abono.Valor_Abono
         vabono.ValorAbon_MultiMoeda = Abono._ValorMultiMoeda
         vabono.Save(LogUtilizadorIP)
      Next

      'Apaga os descontos que não foram usados!!!!!!!!!!
      ApagaDescontosQueNaoSaoUSados(DTOVencDesconto, Venc.Pk_Vencimento)

      ' Each typed desconto first saves its detail table when its detail object is present. The
      ' generic VencimentosDesconto row is saved for every entry, with or without detail.
      For Each Desconto As DTOVencimentoDesconto In DTOVencDesconto
         'Insere/Actualiza os descontos de ADSE (Obtido pelo Objeto DTO_DescADSE dentro da DTO DTOVencDesconto)
         If Desconto.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.ADSE Or Desconto.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.ADSE_AP Then
            If Desconto.DTO_DescADSE IsNot Nothing Then
               GravaDesconto_ADSE(Desconto.DTO_DescADSE, Venc.Pk_Vencimento, Desconto.Valor_Desconto, LogUtilizadorIP)
            End If
         End If

         'Insere/Actualiza os descontos de IRS (Obtido pelo Objeto DTO_DescIRS dentro da DTO DTOVencDesconto)
         If Desconto.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.IRS Then
            ' If the list holds more than one IRS desconto, the last one's rates are kept. If it
            ' holds none, the three rates stay 0.
            _TaxaIRSParaRetroactivo = Desconto.TaxaIRS_Retroactivo
            _TaxaIRSVencimento = Desconto.TaxaIRS_Vencimento
            _TaxaEfetivaMensalIRS = Desconto._TaxaIRSEfetivaMensal
            If Desconto.DTO_DescIRS IsNot Nothing Then
               GravaDesconto_IRS(Desconto.DTO_DescIRS, Venc.Pk_Vencimento, LogUtilizadorIP)
            End If
         End If

         'Insere/Actualiza os descontos de IRS Suplementar (Obtido pelo Objeto DTO_DescIRS dentro da DTO DTOVencDesconto)
         If Desconto.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.IRS_Suplementar Then
            If Desconto.DTO_DescIRSSuplementar IsNot Nothing Then
               GravaDesconto_IRSSuplementar(Desconto.DTO_DescIRSSuplementar, Venc.Pk_Vencimento, LogUtilizadorIP)
            End If
         End If

         'Insere/Actualiza os descontos de CGA (Obtido pelo Objeto DTO_DescCGA dentro da DTO DTOVencDesconto)
         If Desconto.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.CGA Then
            If Desconto.DTO_DescCGA IsNot Nothing Then
               GravaDesconto_CGA(Desconto.DTO_DescCGA, Venc.Pk_Vencimento, Desconto.Valor_Desconto, LogUtilizadorIP)
            End If
         End If

         'Insere/Actualiza os descontos de Segurança Social (Obtido pelo Objeto DTO_DescSS dentro da DTO DTOVencDesconto)
         If Desconto.Tipo_Desconto = DTOVencimentoDesconto.eTipoDesconto.SeguracaSocial Then
            If Desconto.DTO_DescSS IsNot Nothing Then
               GravaDesconto_SS(Desconto.DTO_DescSS, Venc.Pk_Vencimento, Desconto.Valor_Desconto, LogUtilizadorIP)
            End If
         End If

         'Cria a nova instância da classe dos VencimentosDesconto
         Dim vdesc As New DALPESSOAL.VencimentosDesconto(Desconto.PK_DescontoVencimento)
         vdesc.Fk_Vencimento = Venc.Pk_Vencimento
         vdesc.Fk_Desconto = Desconto.FK_Desconto
         vdesc.Valor = Desconto.Valor_Desconto
         vdesc.ValorDesc_MultiMoeda = Desconto._ValorDescontoMultiMoeda
         vdesc.ObsVencDesconto = Desconto._ObservacoesVencDesconto
         vdesc.Fk_PessoalDesconto = Desconto._FKPessoalDesconto
         vdesc.ValorIncidenciaDoDesconto = Desconto._ValorIncidenciaDesconto
         vdesc.ValorDescontoDaEntidade = Desconto._ValorDescontoDaEntidade
         vdesc.Taxa_Pt = Desconto._TaxaPT
         vdesc.IncidenciaVB_Pt = Desconto._IncidenciaVBPT
         vdesc.DescontoVB_Pt = Desconto._DescontoVBPT
         vdesc.DescontoEntidadeVB_Pt = Desconto._EntidadeVBPT
         vdesc.Save(LogUtilizadorIP)
      Next

      'Ultimos dados
      Venc.ValorAbonosParaRetroactivo = UtilService.Arredonda(_Valor_Retroactivo, 2)
      ' IRS rates are kept to 4 decimal places, so 0.123456 is stored as 0.1235. This second save
      ' of Venc stores values that are only known after the desconto loop.
      Venc.TaxaIRSParaRetroactivo = UtilService.Arredonda(_TaxaIRSParaRetroactivo, 4)
      Venc.TaxaIRSVencimento = UtilService.Arredonda(_TaxaIRSVencimento, 4)
      Venc.TaxaEfetivaMensalIRS = UtilService.Arredonda(_TaxaEfetivaMensalIRS, 4)
      Venc.Save(LogUtilizadorIP)

      'Se tem os 2 vencimentos (Regime Geral e Regime Convergente) no IRS Suplementar ver as retenções 
      If DadosVenc.PK_Vencimento = 0 Then CheckDescontosIRS2Vencimentos(IDEscola, DTOV.FK_Pessoal, DTOV.Ano_Vencimento, DTOV.Mes_Vencimento, DTOV, LogUtilizadorIP, EscolaMultiM, NIFEscola)

      'As Faltas foram sempre gravados separadamente.
      Dim FaltasS As New UtilVencimentosFaltasService

      ' Absences are saved after the abonos and descontos, using the record's final key.
      FaltasS.ActualizaRegistoFaltaVencimento(DTOV, Venc.Pk_Vencimento, LogUtilizadorIP)

      ' The sickness note is added only when the record is being created. Later edits keep
      ' whatever remarks the user sends.
      If DadosVenc.PK_Vencimento = 0 Then
         Dim ValorProtestopDoenca As Double = 0
         ' Amount not paid for sick days: the 0% days plus the difference between the full and
         ' final values of the 90% days. For example, 40 + (100 − 90) = 50, which gives the note
         ' "Doença 50€".
         If DTOVencDoenca IsNot Nothing Then ValorProtestopDoenca = System.Math.Round(DTOVencDoenca.ValorDias_ZeroPerc + (DTOVencDoenca.ValorDias_90Perc - DTOVencDoenca.ValorFinalDias_90Perc), 2)

         Dim TextoProtesto As String = DadosVenc.Observacoes_Vencimento

         If ValorProtestopDoenca <> 0 Then
            If Trim(TextoProtesto) = "" Then
               ' The amount is turned into text with the current culture, so the decimal separator
               ' depends on the server's settings.
               TextoProtesto = "Doença " & ValorProtestopDoenca & "€"
            Else
               ' When remarks already exist, the note is appended after "; " and in brackets.
               TextoProtesto = TextoProtesto & "; (Doença " & ValorProtestopDoenca & "€)"
            End If
         End If

         ' Only the Observacoes column is updated, with parameters. The in-memory Venc object
         ' keeps the remarks it had before.
         If Trim(TextoProtesto) <> "" Then
            DadosVenc.Observacoes_Vencimento = TextoProtesto
            Dim UTIL2 As New UtilService
            Dim qry As String = "UPDATE " & DALPESSOAL.Tables.Vencimento
            qry += " SET " & DALPESSOAL.Vencimento.Columns.Observacoes & " = @Texto"
            qry += " WHERE (" & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " = @Pk_Vencimento)"
            SQL.X(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, qry, SQL.Parameter("Texto", TextoProtesto), SQL.Parameter("Pk_Vencimento", Venc.Pk_Vencimento))
         End If
      End If

      Return Venc.Pk_Vencimento

   End Function

   ''' <summary>
   ''' Builds the month's salary from stored data, adds income from other funding sources, applies
   ''' any pay cut, recalculates the descontos and saves the result. Nothing happens if the month
   ''' already has a record.
   ''' </summary>
   Public Sub SaveVencimentoAutomatico(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal PessoalDocente As Boolean, ByVal AnoVenc As Integer, ByVal MesVenc As Integer, ByVal FF As Integer, ByVal AtividadePorDefeito As Integer, ByVal EscolaEscolaContinente As Boolean, ByVal TipoProcessamento As String, Utilizador As String, ByVal LogUtilizadorIP As String, EscolaMultiM As Boolean, Angola As Boolean, NIFEscola As String, CaboVerde As Boolean, Optional TaxaReducaoFF111 As Double = 0)

      'Recebe alguns dados necessários para o calculo do vencimento automático
      'adiciona ao vencimento os abonos relativos aos outros rendimentos de outras FF
      'faz o calculo da redução e aplica ao vencimento
      'calcula os descontos
      'cria o vencimento
      Dim _PessoalServ As New PessoalService

      Dim Vencimento As DTOVencimento = DaVencimentoFuncionario(IDEscola, PKPessoal, AnoVenc, MesVenc, FF, AtividadePorDefeito, -1, EscolaEscolaContinente, TipoProcessamento, 0, LogUtilizadorIP, EscolaMultiM, -1, Angola, 0, NIFEscola, CaboVerde)

      ' A non-zero key means a record already exists for this month, and automatic processing must
      ' not overwrite it.
      If Vencimento.Vencimentos_DadosFunc.PK_Vencimento <> 0 Then Exit Sub

      Dim TrocaFF As Double = GetValorOutrosRendimentosParaOutrasFF(IDEscola, PKPessoal, PessoalDocente, Vencimento.Vencimentos_DadosFunc.Fonte_Financiamento, Vencimento.Vencimentos_DadosFunc.Horario_FF111, Vencimento.Vencimentos_DadosFunc.Horario_FF123, Vencimento.Vencimentos_DadosFunc.Horario_FF242, AnoVenc, MesVenc, EscolaEscolaContinente, AtividadePorDefeito, Vencimento.Vencimentos_DadosFunc.Vencimentos_Base, LogUtilizadorIP, Vencimento.Vencimentos_DadosFunc.Vencimento_Horario, Vencimento.Vencimentos_DadosFunc.PK_Vencimento, EscolaMultiM, Angola, NIFEscola, CaboVerde)

      ' Income from other funding sources is set before the cut is worked out, so the cut rate
      ' takes it into account.
      Vencimento.Vencimento_RubricaPrincipal.Rendimentos_OutraEscola = TrocaFF

      'Validação de Pessoa com Descontos da SS até 2003
      Dim DataAuxValidacaoSS As String = ""
      ' Months above 12 are additional processing months. They are mapped to their normal month
      ' before the date is built, because a date cannot have a month above 12. For example, month
      ' 3 of 2012 gives "01-03-2012".
      If MesVenc <= 12 Then
         DataAuxValidacaoSS = "01-" & If(MesVenc < 10, "0", "") & MesVenc & "-" & AnoVenc
      Else
         Dim MesNormalProc As Integer = UtilVencimentosService.GetMesNormalDoMesAdicional(MesVenc)
         DataAuxValidacaoSS = "01-" & If(MesNormalProc < 10, "0", "") & MesNormalProc & "-" & AnoVenc
      End If
      Dim PessoaComDescontosSSAte2003 As Boolean = _PessoalServ.VerificaPessoaTemDescontoSS(PKPessoal, DataAuxValidacaoSS)

      ' Before 2011 no cut is worked out, and the record is saved with a rate of 0.
      If AnoVenc >= 2011 Then
         'Após 2011, a taxa de redução seja da subsidio de natal seja rubrica principal pode ser calculado em cada etapa do calculo do vencimento...
         'apesar deste calculo estar diferente da versão VB6 inicial o resultado será o mesmo.
         'Durante uma etapa, desta, a rubrica principal é aplicada e é feito o calculo da redução de acordo com os abonos inseridos no vencimento
         'Dado serem necessários dados relativos às tabelas de vencimentos e descontos são feitas todas as verificações e calculos nesta etapa

         Dim TaxaRed As Double = 0
         ' A non-zero rate passed in by the caller takes priority over the rate worked out from
         ' the abonos.
         If TaxaReducaoFF111 <> 0.0 Then
            TaxaRed = TaxaReducaoFF111
         Else
            TaxaRed = DaTaxaReducaoVencimento(AnoVenc, MesVenc, Vencimento.Vencimentos_Abonos, Vencimento.Vencimento_RubricaPrincipal, Vencimento.Vencimento_SFN, Vencimento.Vencimento_Doenca, Vencimento.Vencimento_CessacaoFunc, True)
         End If
         Dim VarSFN As Double = DaTaxaReducaoVencimentoSFN(AnoVenc, MesVenc, Vencimento.Vencimentos_Abonos, Vencimento.Vencimento_SFN)

         ' Taxa_ReducaoSalarial stores one rate only: the general cut when it is non-zero,
         ' otherwise the SFN cut. Both rates still go to AplicaTaxaReducaoSalarial.
         If TaxaRed <> 0 Or VarSFN <> 0.0 Then
            If TaxaRed <> 0 Then
               Vencimento.Vencimentos_DadosFunc.Taxa_ReducaoSalarial = TaxaRed
            Else
               Vencimento.Vencimentos_DadosFunc.Taxa_ReducaoSalarial = VarSFN
            End If

            'Aplica Redução Salarial aos Abonos - Apenas Rubrica Principal e Subsídio de Refeição
            AplicaTaxaReducaoSalarial(AnoVenc, PessoaComDescontosSSAte2003, Vencimento, TaxaRed, VarSFN, PessoalDocente)

            'Separa o quadro abonos/descontos
            Vencimento = ActualizaDescontos(IDEscola, PKPessoal, AnoVenc, MesVenc, Vencimento.Vencimentos_DadosFunc.Horario_Completo, Vencimento.Vencimentos_DadosFunc.Vencimento_Horario, 0, Vencimento.Vencimentos_Descontos, Vencimento, False, LogUtilizadorIP, PessoalDocente, EscolaMultiM, 0)

            'Actualiza Observações do Vencimentos
            If VarSFN <> 0.0 Then
               ' Rates are shown as percentages rounded to 5 decimal places, so 0.035 appears as
               ' 3.5%. The SFN line is written before the general line, and each new line goes
               ' below the existing remarks.
               If Trim(Vencimento.Vencimentos_DadosFunc.Observacoes_Vencimento) = "" Then
                  Vencimento.Vencimentos_DadosFunc.Observacoes_Vencimento = "Aplicada taxa de redução salarial (SFN) de " & UtilService.Arredonda(VarSFN * 100, 5) & "%"
               Else
                  Vencimento.Vencimentos_DadosFunc.Observacoes_Vencimento += vbNewLine & "Aplicada taxa de redução salarial (SFN) de " & UtilService.Arredonda(VarSFN * 100, 5) & "%"
               End If
            End If
            If TaxaRed <> 0 Then
               If Trim(Vencimento.Vencimentos_DadosFunc.Observacoes_Vencimento) = "" Then
                  Vencimento.Vencimentos_DadosFunc.Observacoes_Vencimento = "Aplicada taxa de redução salarial de " & UtilService.Arredonda(TaxaRed * 100, 5) & "%"
               Else
                  Vencimento.Vencimentos_DadosFunc.Observacoes_Vencimento += vbNewLine & "Aplicada taxa de redução salarial de " & UtilService.Arredonda(TaxaRed * 100, 5) & "%"
               End If
            End If
         End If

         ' Ponto 4 - Etapa 4
         SaveVencimento(IDEscola, Utilizador, PessoalDocente, EscolaEscolaContinente, Vencimento, True, LogUtilizadorIP, EscolaMultiM, Angola, NIFEscola, CaboVerde, TaxaRed)
      Else
         ' Ponto 4 - Etapa 4
         SaveVencimento(IDEscola, Utilizador, PessoalDocente, EscolaEscolaContinente, Vencimento, True, LogUtilizadorIP, EscolaMultiM, Angola, NIFEscola, CaboVerde, 0)
      End If

   End Sub


#End Region


End Class
End Namespace
