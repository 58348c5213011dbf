' Builds the monthly SIOE staff records for one school, one DadosSIOE per row that GetDT returns
' for the given year and month. The months to query are the reference month plus any extra months
' that UtilVencimentosService reports for it, and the same is done for the previous month. From
' the query's distinct staff, payment and nationality ids, each lookup dictionary is built once
' before the row loop, so rows only do dictionary reads with default objects as fallback.
' School-level SIOE codes and the parish names are also resolved once and shared by every row.
' Rows whose CodigoME is 39, 40 or 41 skip most career and pay fields, which keep their empty
' defaults.
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Partial Public Class SIOEService

#Region "GetDados"

    ''' <summary>
    ''' Returns an empty list when GetDT yields no rows. Otherwise it returns one record per row,
    ''' passed through Distinct, which relies on the equality that DadosSIOE itself defines.
    ''' </summary>
    Public Shared Function GetDados(ano As Integer, mes As Integer, idEscola As Integer) As List(Of DadosSIOE)
        Dim lista As New List(Of DadosSIOE)

        ' Holds month numbers only, with no year. Extra months are appended without removing
        ' duplicates, so mes can appear twice if the extra-months lookup also returns it.
        Dim meses As New List(Of Integer) From {mes}
        ' adicionar meses em que foi feito um unset de uma data de entrada posterior
        Dim unsets = (New Pessoal.UtilVencimentosService()) _
                            .DaListaMesesAdicionaisDoMes(idEscola, mes, ano) _
                            .Keys _
                            .ToList()
        If unsets IsNot Nothing AndAlso unsets.Any Then
            meses.AddRange(unsets)
        End If

        ' nos meses anteriores
        Dim mesAnterior As Date = New Date(ano, mes, 1).AddMonths(-1)
        ' AddMonths(-1) crosses year boundaries. For ano 2024 and mes 1, mesAnterior is
        ' 01/12/2023, so the list starts with 12 and the extra-months lookup uses year 2023. Only
        ' the month numbers reach GetDT.
        Dim mesesAnteriores As New List(Of Integer) From {mesAnterior.Month}
        ' adicionar meses em que foi feito um unset de uma data de entrada posterior
        Dim unsetsAnteriores = (New Pessoal.UtilVencimentosService()) _
                            .DaListaMesesAdicionaisDoMes(idEscola, mesAnterior.Month, mesAnterior.Year) _
                            .Keys _
                            .ToList()
        If unsetsAnteriores IsNot Nothing AndAlso unsetsAnteriores.Any Then
            mesesAnteriores.AddRange(unsetsAnteriores)
        End If

        ' Every later field is read from the columns of this table, so a column renamed in GetDT
        ' silently falls back to the Try defaults below.
        Dim dt = GetDT(ano, mes, meses, mesesAnteriores)
        If dt.Rows.Count = 0 Then
            Return lista
        End If

        Dim keysPk = dt.Distinct("Pk_Pessoal")
        Dim keysVencimentos = dt.Distinct("PK_Vencimento")
        ' These distinct keys feed the batch lookups below. The filter that follows keeps payment
        ' ids whose due and paid base pay differ after Arredonda to 2 places, with a missing
        ' amount counted as 0. It skips retroactive-entry rows and id 0.
        Dim keysNacionalidades = dt.Distinct("Nacionalidade")
        ' vencimentos em que a remuneração paga difere da remuneração devida
        Dim keysVencimentosRemuneracaoDiferente = dt.AsEnumerable() _
                            .Where(Function(r) Not r.Try(Of Boolean?)("IsRetroativoEntrada", Nothing).GetValueOrDefault(False)) _
                            .Where(Function(r) GLOBAL_.UtilService.Arredonda(r.Try(Of Double?)("RemuneracaoBaseDevida", Nothing).GetValueOrDefault(0), 2) <> GLOBAL_.UtilService.Arredonda(r.Try(Of Double?)("RemuneracaoBaseEfetivamentePaga", Nothing).GetValueOrDefault(0), 2)) _
                            .Select(Function(r) r.Try("PK_Vencimento", 0)) _
                            .Where(Function(id) id <> 0) _
                            .Distinct() _
                            .ToList()

        ' Each of these dictionaries is keyed by Pk_Pessoal, except the remuneration-difference
        ' one, which is built from the payment ids above, and the nationality one, which is keyed
        ' by nationality id.
        Dim hashHabilitacoesAcademicas = GetHashHabilitacoesAcademicas(keysPk, ano, mes)
        Dim hashProtecaoSocial = GetHashProtecaoSocial(keysPk, ano, mes)
        Dim hashAntiguidadeTempoServico = GetHashAntiguidadeTempoServico(keysPk, ano, mes)
        Dim hashAlteracaoEntidadeOrigem = GetHashAlteracaoEntidadeOrigem(keysPk, ano, mes)
        Dim hashUltimaDataAvaliacao = GetHashUltimaDataAvaliacao(keysPk, ano, mes)
        ' Supplements and overtime receive the whole meses list, extra months included. The other
        ' lookups only receive ano and mes.
        Dim hashSuplementosOutrosAbonos = GetHashSuplementosOutrosAbonos(keysPk, ano, meses, idEscola)
        Dim hashTrabalhoSuplementar = GetHashTrabalhoSuplementar(keysPk, ano, meses)
        Dim hashMotivoRemuneracaoPagaInferiorDevida = GetHashMotivoRemuneracaoPagaInferiorDevida(keysVencimentosRemuneracaoDiferente)
        Dim hashRemuneracaoBase = GetHashRemuneracaoBase(keysPk)
        Dim hashNacionalidade = GetHashNacionalidade(keysNacionalidades)

        ' Códigos SIOE da Sede e da Unidade Local
        Dim servicoDadosEscola As New Pessoal.DadosEscolaService
        ' Maps a MISI school code to that school's NIF, as used for the ceding school further
        ' down.
        Dim escolas As Dictionary(Of String, String) = TalroZo.ApiService.GetAllEscolas()
        Dim nifEscola = GetNIFEscolaSIOE(idEscola, servicoDadosEscola, escolas)
        Dim codigoSIOESede = servicoDadosEscola.GetCodigoSIOE(idEscola)
        ' The locally stored SIOE code wins. The headquarters code is fetched from SIOEApiService
        ' by NIF only when the local one is blank or "0".
        If String.IsNullOrWhiteSpace(codigoSIOESede) OrElse codigoSIOESede = "0" Then
            codigoSIOESede = SIOEApiService.GetCodigoSIOESede(nifEscola)
        End If
        Dim codigoSIOEUnidadeLocal = SIOEApiService.GetCodigoSIOEUnidadeLocal(nifEscola)

        ' hash das freguesias
        Dim freguesias = SIOEFreguesiasService.GetAll()
        ' Grouping by IdFreguesia before ToDictionary prevents a duplicate-key exception. When two
        ' entries share an id, the one that comes last in GetAll order supplies the name.
        Dim listHashFreguesias = (From f In freguesias
                                  Group By f.IdFreguesia
                                  Into g = Group
                                  ).ToDictionary(Function(x) x.IdFreguesia, Function(x) x.g.Last.Freguesia)

        ' Output follows rows, not people, so a Pk_Pessoal that appears in several rows produces
        ' several records that read the same dictionary entries.
        For Each row As DataRow In dt.Rows
            Dim dados As New DadosSIOE()
            Dim pk = row.Try("Pk_Pessoal", 0)
            dados.IdPessoal = pk
            Dim nifTrabalhador = row.Try("NIF", "")

            ' Only the string "S" marks a teacher. "N", a blank value or a missing column all give
            ' False.
            Dim isDocente As Boolean = row.Try("IsDocente", "N") = "S"
            Dim pkVencimento As Integer = row.Try("PK_Vencimento", 0)
            Dim indice As Integer = row.Try("Indice", 0)

            Dim IsRetroativoEntrada As Boolean = row.Try(Of Boolean?)("IsRetroativoEntrada", Nothing).GetValueOrDefault()
            Dim idFreguesia As Integer = row.Try("IdFreguesia", 0)

            Dim idNacionalidade As Integer = row.Try("Nacionalidade", 0)
            ' Each lookup falls back to a freshly built default object, so the method calls below
            ' never meet a missing key.
            Dim nacionalidadeTrabalhador = If(hashNacionalidade.ContainsKey(idNacionalidade), hashNacionalidade(idNacionalidade), New Nacionalidade())
            Dim antiguidade = If(hashAntiguidadeTempoServico.ContainsKey(pk), hashAntiguidadeTempoServico(pk), New AntiguidadeHelper())
            Dim alteracaoEntidadeOrigem = If(hashAlteracaoEntidadeOrigem.ContainsKey(pk), hashAlteracaoEntidadeOrigem(pk), New AlteracaoEntidadeOrigemHelper())
            Dim ultimaDataAvaliacao = If(hashUltimaDataAvaliacao.ContainsKey(pk), hashUltimaDataAvaliacao(pk), New AnoUltimaAvaliacaoHelper())
            Dim suplementosOutrosSubsidios = If(hashSuplementosOutrosAbonos.ContainsKey(pk), hashSuplementosOutrosAbonos(pk), New SuplementosOutrosAbonosHelper())
            ' Guarantees at least one supplement line: with none found, a meal-subsidy line with
            ' value 0 is added for the worker's NIF and nationality code.
            If suplementosOutrosSubsidios.Linhas.Count = 0 Then
                suplementosOutrosSubsidios.AddSuplementoOutrosAbonos(0, nifTrabalhador, nacionalidadeTrabalhador.Sigla, SuplementosOutrosAbonosHelper.SubsidioRefeicao, 0)
            End If
            Dim trabalhoSuplementar = If(hashTrabalhoSuplementar.ContainsKey(pk), hashTrabalhoSuplementar(pk), New TrabalhoSuplementarHelper())
            Dim motivoRemuneracaPagaInferiorDevida = If(hashMotivoRemuneracaoPagaInferiorDevida.ContainsKey(pk), hashMotivoRemuneracaoPagaInferiorDevida(pk), New MotivoRemuneracaPagaInferiorDevidaHelper())
            ' With no stored base-pay history, Empty builds one from isDocente and the row's
            ' Indice. That lets GetRemuneracaoBaseAtual below always have a source.
            Dim helperRemuneracaoBase = If(hashRemuneracaoBase.ContainsKey(pk), hashRemuneracaoBase(pk), New RemuneracaoBaseHelper().Empty(isDocente, indice))
            ' The current base-pay line supplies level, position, step and index for the output.
            ' Its DataAlteracao is also used for the last promotion date and for the date of a
            ' change in situation.
            Dim remuneracaoBaseAtual = helperRemuneracaoBase.GetRemuneracaoBaseAtual(isDocente, indice)

            Dim IdVinculo = row.Try("CodigoME", CType(Nothing, Integer?))
            ' A missing CodigoME becomes 0 through GetValueOrDefault, so it is not treated as
            ' montepio.
            Dim isMontepio = IdVinculo.GetValueOrDefault().IsIn(39, 40, 41)

            ' The values declared below are the defaults for montepio rows. The career block that
            ' follows fills them only for the other rows.
            Dim SituacaoProfissao = If(isMontepio, "Outra Situação", "Trabalhador por Conta de Outrem")
            Dim AnosAntiguidade = ""
            Dim MesesAntiguidade As String = ""
            Dim DataAtualizacaoAntiguidade As String = ""
            Dim TipoContratoModalidadeVinculo As String = ""
            Dim CargoCarreiraHelper = New CargoHelper.Cargo()
            Dim RemuneracaoBaseCategoria As Double? = Nothing
            Dim RemuneracaoBaseDevida As Double? = row.Try(Of Double?)("RemuneracaoBaseDevida", Nothing)
            Dim InstrumentoRegulamentacaoColetivaTrabalho = ""
            Dim AplicabilidadeInstrumentoRegulamentacaoColetivaTrabalho = ""
            Dim ProfissaoCPP = ""
            Dim DataAlteracaoPosicionamentoRemuneratorio As Date? = Nothing
            Dim AnoUltimaAvaliacao = ""
            Dim AlteracaoPosicionamentoRemuneratorioDependeRegimeUtilizaPontos = ""
            Dim HorarioSemanal = row.Try(Of Double?)("HorarioSemanal", Nothing)
            Dim HorarioCompleto = row.Try(Of Double?)("HorarioCompleto", Nothing)
            Dim DescontaCGA = row.Try(Of Boolean?)("DescontaCGA", Nothing).GetValueOrDefault()
            ' The day counts accumulate. With 2 days at zero percent, 3 at ninety and 20 at one
            ' hundred, DiasNoventaPerc is 5 and DiasCemPerc is 25. Only DiasCemPerc is used later,
            ' for hours actually worked.
            Dim DiasZeroPerc As Double = row.Try(Of Double?)("DiasZeroPerc", Nothing).GetValueOrDefault(0)
            Dim DiasNoventaPerc As Double = DiasZeroPerc + row.Try(Of Double?)("DiasNoventaPerc", Nothing).GetValueOrDefault(0)
            Dim DiasCemPerc As Double = DiasNoventaPerc + row.Try(Of Double?)("DiasCemPerc", Nothing).GetValueOrDefault(0)
            Dim CodigoMotivoAlteracaoEntidadeOrigem As String = row.Try("CodigoGrupo", "")
            ' Computed for every row, montepio included. It feeds both the entry into the
            ' exercising entity and DataInicioVinculo.
            Dim DataEntradaEntidadeExercicioFuncoes As Date? = alteracaoEntidadeOrigem.GetDataEntradaEscola(row.Try(Of Date?)("DataEntradaEscola", Nothing), ano, mes)

            Dim DataInicioVinculo = ""
            Dim DataInicioSituacao = ""
            Dim DataInicioCategoriaProfissional = ""
            Dim DataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio As Date? = Nothing


            'L.11 - Caso o código do vínculo seja assinalado com 39, 40 ou 41 os campos de A.2- L.31 a L.33, L.36 a L.42, L.44 L.47 e L.76 a 80 ficam sem valores;
            If Not isMontepio Then

                ' L.21 - A.1- Situações envolventes da atividade profissional
                ' L.21.1 - Fica assinalado de acordo com o que está associado ao código do grupo de vínculos. Caso esteja associado 39, 40 ou 41, este campo assinalado com “Outra Situação”;
                ' L.21.2 - Bloqueado para edição de acordo com o código do grupo de vínculos.
                ' L.21.3 - Desbloqueado para edição, no primeiro preenchimento, sempre que a informação seja anterior à data de entrada na 1ª/2ª entidade de exercício.
                ' L.26.5 - Antiguidade na carreira e no mesmo posicionamento
                Dim dadosSiss = antiguidade.GetAnosMesesAntiguidade(ano, mes, isDocente)
                ' Seniority years and months are kept as strings and reused for both the worker's
                ' public-service seniority and career seniority.
                AnosAntiguidade = dadosSiss.Anos
                MesesAntiguidade = dadosSiss.Meses
                ' L.26.6 - Data da Atualização da antiguidade 
                DataAtualizacaoAntiguidade = antiguidade.GetDataAtualizacaoAntiguidade(ano, mes)

                ' A missing CodVinculo is read as 0. Only codes 4 and 11 (fixed term) and 10
                ' (indefinite term) set a contract type; any other code leaves it empty.
                Select Case row.Try(Of Integer?)("CodVinculo", 0)
                    Case 4, 11
                        TipoContratoModalidadeVinculo = "LTFP - Contrato de Trabalho em Funções Públicas a termo resolutivo certo"
                    Case 10
                        TipoContratoModalidadeVinculo = "LTFP - Contrato de Trabalho em Funções Públicas por tempo indeterminado"
                End Select

                ' A.2 - Entidade de origem
                Dim helperCargo As New CargoHelper(row.Try("IdCargo", 0), CodigoMotivoAlteracaoEntidadeOrigem, isDocente, IdVinculo)
                ' The cargo comes from IdCargo, the group code, the teacher flag and CodigoME. The
                ' same helper also yields the CPP profession further down.
                CargoCarreiraHelper = helperCargo.GetCargo()
                ' L.33 Remuneração base devida do mês de referência 
                RemuneracaoBaseCategoria = RemuneracaoBaseDevida
                ' Caso seja Correção de dados anteriores, usar "RemuneracaoBaseDevidaRetroativo" no lugar de "RemuneracaoBaseDevida" na Remuneração Base Devida - Mês Referência			
                If IsRetroativoEntrada Then
                    ' RemuneracaoBaseCategoria has already taken the regular due amount, so only
                    ' the due pay for the reference month switches to the retroactive column.
                    ' Swapping the order of these two steps would change the category value.
                    RemuneracaoBaseDevida = row.Try(Of Double?)("RemuneracaoBaseDevidaRetroativo", Nothing)
                End If

                ' The result is a string, which is later parsed with the dd/MM/yyyy pattern for
                ' the promotion date and the evaluation year.
                DataInicioSituacao = alteracaoEntidadeOrigem.GetDataInicioSituacao(row.Try(Of Date?)("DataEntradaEscola", Nothing), row.Try(Of Date?)("DataIngressoCarreira", Nothing), ano, mes)

                ' L.44 - Data de Início na categoria profissional: Data de entrada da pessoa na carreira e categoria profissional atuais2
                DataInicioVinculo = ToDataCompletaStr(DataEntradaEntidadeExercicioFuncoes)
                ' L.45 - Data de Início na Categoria Profissional Atual: Data de entrada da pessoa na carreira e categoria profissional atuais2
                DataInicioCategoriaProfissional = DataInicioVinculo
                ' L.55 - Deve ser preenchido de acordo com o que está definido na Entidade de Origem do trabalhador. Não é editável
                ' L.55.1 - Caso o trabalhador esteja de "Licença Parental Inicial “, o campo deve ficar preenchido de acordo com a informação associada aos seguintes códigos do grupo de vínculos: 12, 13, 14, 15, 16, 17, 18 ou 19;
                ' L.55.2 - O campo deve ficar bloqueado para edição e sem informação nas licenças de: maternidade, parentalidade, adoção, interrupção clínica de gravidez, faltas, luto, looutos abonos, FUR, outras ausencias, e exercício de outras funções fora do mapa de pessoal.
                If isDocente Then
                    ' The collective agreement depends only on the teacher flag: career agreement
                    ' for teachers, public-employer agreement for everyone else.
                    InstrumentoRegulamentacaoColetivaTrabalho = "LTFP - ACT Acordo Coletivo de Carreira"
                Else
                    InstrumentoRegulamentacaoColetivaTrabalho = "LTFP - ACT Acordo Coletivo de Empregador Público"
                End If
                ' L.56 - Por defeito vem preenchido com “Sem Aplicabilidade”
                AplicabilidadeInstrumentoRegulamentacaoColetivaTrabalho = "Sem aplicabilidade"
                ' Profissão prevista na Classificação Portuguesa de Ocupações	
                ProfissaoCPP = helperCargo.GetProfissaoCPP()

                ' 	L.76 - Dados de campanhas eleitorais, eleitos para órgãos executivos das autarquias locais e dirigentes de instituições concessionárias de serviço público
                ' L.80 - Data da última promoção/alteração de posicionamento remuneratório
                Dim dataFinalMesReferencia = New Date(ano, mes, Date.DaysInMonth(ano, mes))
                ' Keeps base-pay lines changed up to the last day of the reference month. For
                ' October 2014 the cutoff is 31/10/2014, so in the table below 28/07/2014 and
                ' 01/09/2014 qualify and 01/08/2015 does not.
                Dim remuneracoesAntesDataEntrada = helperRemuneracaoBase.Linhas.Where(Function(x) x.DataAlteracao <= dataFinalMesReferencia).ToList()
                ' Nos casos em que tenha sido lançado um dado anterior à data de entrada ou data de entrada da 1ª/2ª entidade de exercício, considera-se o maior dado diferente ou superior das datas de lançamento. 
                ' Exemplo: trabalhador que entrou na escola a 01/01/2014. Entre 01/01/2014 e 27/07/2014 permanece sempre com o nível remuneratório de P12.
                ' As dadas de lançamento de remuneração base foram as que constam na figura abaixo. Neste caso, o dado “Data da última promoção/alteração de posicionamento remuneratório” deve constar 01/09/2014

                '.___________________________________.
                '| Data Alteração   |   Remuneração  |
                '|                  |     Base		 |
                '|------------------.----------------|
                '|   28/07/2014     |     P 12	     |
                '|------------------|----------------|
                '|   01/09/2014     |     P 14       |
                '|------------------|----------------|
                '|   01/08/2015     |     P16        |
                '|___________________________________|

                If remuneracoesAntesDataEntrada.Count > 1 Then
                    ' With more than one qualifying line, the current line's date is used if it is
                    ' set and falls within the cutoff. Otherwise the latest qualifying date is
                    ' used. In the October 2014 example both routes give 01/09/2014.
                    DataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio = If(remuneracaoBaseAtual.DataAlteracao.HasValue AndAlso remuneracaoBaseAtual.DataAlteracao.Value.Date <= dataFinalMesReferencia, remuneracaoBaseAtual.DataAlteracao, remuneracoesAntesDataEntrada.Max(Function(x) x.DataAlteracao))
                Else
                    ' With zero or one qualifying line, the start date of the situation is used
                    ' instead. It is parsed as dd/MM/yyyy, and a blank value gives Nothing.
                    DataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio = If(Not String.IsNullOrWhiteSpace(DataInicioSituacao), GLOBAL_.UtilService.CDateMinhaNullable(DataInicioSituacao, "dd/MM/yyyy"), CType(Nothing, Date?))
                End If

                ' L.81 - Ano da última avaliação 	
                AnoUltimaAvaliacao = ultimaDataAvaliacao.GetAnoUltimaAvaliacao()
                ' With no stored evaluation, the year of the situation start is used. "15/03/2019"
                ' gives "2019", and a value that cannot be parsed leaves the year blank.
                If String.IsNullOrWhiteSpace(AnoUltimaAvaliacao) AndAlso Not String.IsNullOrWhiteSpace(DataInicioSituacao) Then
                    Dim dataSituacao = GLOBAL_.UtilService.CDateMinhaNullable(DataInicioSituacao, "dd/MM/yyyy")
                    If dataSituacao.HasValue Then
                        AnoUltimaAvaliacao = dataSituacao.Value.Year.ToString()
                    End If
                End If

                ' L.82 - Alteração de posicionamento remuneratório depende de regime de utiliza/não utiliza pontos	
                AlteracaoPosicionamentoRemuneratorioDependeRegimeUtilizaPontos = If(isDocente, "Não", "Sim")

            End If

            ' Retroactive-entry rows never read the paid amount here, so the adjustment below
            ' cannot apply to them.
            Dim RemuneracaoBaseEfetivamentePaga As Double? = Nothing
            If Not IsRetroativoEntrada Then
                RemuneracaoBaseEfetivamentePaga = row.Try(Of Double?)("RemuneracaoBaseEfetivamentePaga", Nothing)
                Dim dataEntradaEscola = alteracaoEntidadeOrigem.EscolaAtual?.DataInicio
                ' Replaces the due pay with the paid pay when both exist and differ after
                ' rounding, and the current school began in the reference month on a day other
                ' than the 1st. An entry on 15 March with 1600 due and 800 paid reports 800 due.
                If RemuneracaoBaseDevida.HasValue AndAlso
                    RemuneracaoBaseEfetivamentePaga.HasValue AndAlso
                    GLOBAL_.UtilService.Arredonda(RemuneracaoBaseDevida.Value, 2) <> GLOBAL_.UtilService.Arredonda(RemuneracaoBaseEfetivamentePaga.Value, 2) AndAlso
                    dataEntradaEscola.HasValue AndAlso dataEntradaEscola.Value.Year = ano AndAlso dataEntradaEscola.Value.Month = mes AndAlso dataEntradaEscola.Value.Day <> 1 Then
                    RemuneracaoBaseDevida = RemuneracaoBaseEfetivamentePaga
                End If
            End If
            ' Negative due pay is clamped to 0. A Nothing value compares as Nothing, which the If
            ' treats as False, so it stays Nothing.
            If RemuneracaoBaseDevida < 0 Then
                RemuneracaoBaseDevida = 0
            End If
            ' Paid pay is 0 for retroactive rows and otherwise read from the column again.
            ' GarantirMotivo gets this value and the final due pay, so it must run after all the
            ' adjustments above.
            Dim L38 As Double? = If(IsRetroativoEntrada, 0, row.Try(Of Double?)("RemuneracaoBaseEfetivamentePaga", Nothing))
            motivoRemuneracaPagaInferiorDevida.GarantirMotivo(nifTrabalhador, nacionalidadeTrabalhador.Sigla, L38, RemuneracaoBaseDevida)

#Region "Entidade Cedente"
            ' The ceding entity is the school's own headquarters code when the current and
            ' previous placements name the same school. Otherwise it comes from the previous
            ' school's MISI code through its NIF. A blank code, "0" or an unknown code leaves it
            ' empty.
            Dim codigoSIOEEntidadeCedente As String = ""
            If alteracaoEntidadeOrigem.EscolaAtual?.Escola = alteracaoEntidadeOrigem.EscolaAnterior?.Escola Then
                codigoSIOEEntidadeCedente = codigoSIOESede
            Else
                Dim codigoMISIEscolaCedente = alteracaoEntidadeOrigem.EscolaAnterior?.CodigoMISI
                If Not String.IsNullOrWhiteSpace(codigoMISIEscolaCedente) AndAlso codigoMISIEscolaCedente <> "0" AndAlso escolas.ContainsKey(codigoMISIEscolaCedente) Then
                    Dim NIFEcola As String = escolas(codigoMISIEscolaCedente)
                    codigoSIOEEntidadeCedente = SIOEApiService.GetCodigoSIOESede(NIFEcola)
                End If
            End If
#End Region

            ' freguesia do trabalhador
            Dim IdVinculo2 As Integer? = row.Try(Of Integer?)("IdVinculo", Nothing)
            ' The current and previous month's vinculo ids are compared when the
            ' change-of-situation date is built. A date is set only when both exist and differ.
            Dim IdVinculoMesAnterior2 As Integer? = row.Try(Of Integer?)("IdVinculoMesAnterior", Nothing)
            Dim Freguesia As String = row.Try("Freguesia", "")
            ' A non-blank name from the parish dictionary replaces the row's own Freguesia column.
            ' A missing or blank entry keeps the column value.
            Dim freguesia2 As String = listHashFreguesias.Try(idFreguesia, CType(Nothing, String))
            If Not String.IsNullOrWhiteSpace(freguesia2) Then
                Freguesia = freguesia2
            End If

            ' The identification number is cut to its first 8 characters with Left, so
            ' "123456789ZZ1" becomes "12345678". Missing qualifications or social protection
            ' entries become empty lists.
            dados.Trabalhador = New TrabalhadorModel() With {.DataReferencia = GetDataReferenciaStr(ano, mes),
                    .Dados = New TrabalhadorModel.DadosModel() With {.NIF = nifTrabalhador, .Nome = row.Try("Nome", ""), .Sexo = row.Try("Sexo", ""), .DataNascimento = row.Try(Of Date?)("DataNascimento", Nothing), .Nacionalidade = nacionalidadeTrabalhador},
                    .DocumentoIdentificacao = New TrabalhadorModel.DocumentoIdentificacaoModel With {.Id = row.Try("FK_TipoIdentificacao", 0), .Numero = Left(row.Try("Numero", ""), 8)},
                    .Morada = New TrabalhadorModel.MoradaModel() With {.DistritoOuIlha = row.Try("DistritoOuIlha", ""), .Municipio = row.Try("Municipio", ""), .Freguesia = Freguesia},
                    .HabilitacoesLiterarias = If(hashHabilitacoesAcademicas.ContainsKey(pk), hashHabilitacoesAcademicas(pk), New List(Of TrabalhadorModel.HabilitacoesLiterariasModel)),
                    .ProtecaoSocial = If(hashProtecaoSocial.ContainsKey(pk), hashProtecaoSocial(pk), New List(Of TrabalhadorModel.ProtecaoSocialModel)),
                    .IncapacidadePorMotivoDeficienciaOuDoencaCronica = New TrabalhadorModel.IncapacidadePorMotivoDeficienciaOuDoencaCronicaModel() With {.PessoaComDeficiencia = row.Try("DeclaranteDeficiente", ""), .GrauIncapacidade = row.Try(Of Integer?)("GrauIncapacidade", Nothing)},
                    .AntiguidadeTempoServico = New TrabalhadorModel.AntiguidadeTempoServicoModel() With {.Anos = AnosAntiguidade, .Meses = MesesAntiguidade, .DataAtualizacaoAntiguidadeAP = DataAtualizacaoAntiguidade}
                }

            ' Note the pairing: the origin situation's start date takes DataInicioVinculo, while
            ' the origin category's start date takes DataInicioSituacao. Changing either variable
            ' affects both sections.
            dados.EntidadeOrigem = New EntidadeOrigemModel() With {
                    .DadosGerais = New EntidadeOrigemModel.DadosGeraisModel() With {.CodigoSIOEEntidadeOrigem = codigoSIOESede},
                    .AlteracaoEntidadeOrigem = New EntidadeOrigemModel.AlteracaoEntidadeOrigemModel() With {.DataFimEntidadeOrigemAnterior = alteracaoEntidadeOrigem.GetDataFimEntidadeOrigemAnterior(ano, mes), .IdMotivoAlteracaoEntidadeOrigem = row.Try("IdMotivoAlteracaoEntidadeOrigem", 0)},
                    .SituacaoOrigem = New EntidadeOrigemModel.SituacaoOrigemModel() With {.DataInicioSituacao = DataInicioVinculo, .SituacaoProfissao = SituacaoProfissao, .TipoContratoModalidadeVinculo = TipoContratoModalidadeVinculo},
                    .CategoriaProfissional = New EntidadeOrigemModel.CategoriaProfissionalModel() With {.DataInicioCategoriaProfissional = DataInicioSituacao, .TipoCargoCarreira = CargoCarreiraHelper.TipoCargoCarreira, .CargoCarreira = CargoCarreiraHelper.CargoCarreira, .CategoriaProfissional = CargoCarreiraHelper.CategoriaProfissional, .RemuneracaoTransitoria = row.Try(Of Double?)("RemuneracaoTransitoria", Nothing), .RemuneracaoBaseCategoria = RemuneracaoBaseCategoria, .CodigoME = IdVinculo},
                    .AntiguidadeCarreira = New EntidadeOrigemModel.AntiguidadeCarreiraModel() With {.Anos = AnosAntiguidade, .Meses = MesesAntiguidade, .DataAtualizacaoAntiguidade = DataAtualizacaoAntiguidade}
                }

            ' The same headquarters code serves as both the origin code and the exercising-entity
            ' code. The previous exercising entity's SIOE code is always empty.
            dados.EntidadeExercicioFuncoes = New EntidadeExercicioFuncoesModel() With {
                    .DadosGerais = New EntidadeExercicioFuncoesModel.DadosGeraisModel() With {.CodigoSIOE = codigoSIOESede, .CodigoSIOEUnidadeLocal = codigoSIOEUnidadeLocal},
                    .EntradaEntidade = New EntidadeExercicioFuncoesModel.EntradaEntidadeModel() With {.DataEntradaEntidadeExercicioFuncoes = DataEntradaEntidadeExercicioFuncoes, .IdMotivoEntradaEntidadeExercicioFuncoes = row.Try("IdMotivoEntradaEntidadeExercicioFuncoes", 0), .CodigoSIOEEntidadeExercicioFuncoesAnterior = ""},
                    .MudancaSituacao = New EntidadeExercicioFuncoesModel.MudancaSituacaoModel() With {.DataMudancaSituacao = If(IdVinculoMesAnterior2.HasValue AndAlso IdVinculo2.HasValue AndAlso IdVinculo2.Value <> IdVinculoMesAnterior2.Value, remuneracaoBaseAtual.DataAlteracao, CType(Nothing, Date?)), .IdTipoMudancaSituacao = row.Try("IdTipoMudancaSituacao", 0), .IsRetroativoEntrada = IsRetroativoEntrada},
                    .TipoVinculo = New EntidadeExercicioFuncoesModel.TipoVinculoModel() With {.DataInicioVinculo = DataInicioVinculo, .TipoContratoModalidadeVinculoExercicioFuncoes = TipoContratoModalidadeVinculo},
                    .SituacaoProfissional = New EntidadeExercicioFuncoesModel.SituacaoProfissionalModel() With {.InstrumentoRegulamentacaoColetivaTrabalho = InstrumentoRegulamentacaoColetivaTrabalho, .AplicabilidadeInstrumentoRegulamentacaoColetivaTrabalho = AplicabilidadeInstrumentoRegulamentacaoColetivaTrabalho, .ProfissaoCPP = ProfissaoCPP, .RegimeTeletrabalho = "Não"},
                    .CategoriaProfissional = New EntidadeExercicioFuncoesModel.CategoriaProfissionalModel() With {.DataInicio = DataInicioSituacao, .TipoCargoCarreira = CargoCarreiraHelper.TipoCargoCarreira, .CargoCarreira = CargoCarreiraHelper.CargoCarreira, .CategoriaProfissional = CargoCarreiraHelper.CategoriaProfissional}
                }

            ' EntidadePagadora2 reads its start date and entry motive back from
            ' dados.EntidadeExercicioFuncoes, so that section must be assigned before this one.
            ' Points are fixed at "0", and the hour counts receive the final due and paid amounts.
            dados.RemuneracoesHoras = New RemuneracoesHorasModel With {
             .EntidadePagadora1 = New RemuneracoesHorasModel.EntidadePagadora1Model With {.CodigoSIOE = codigoSIOESede},
             .PosicionamentoRemuneratorio = New RemuneracoesHorasModel.PosicionamentoRemuneratorioModel With {.DataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio = DataUltimaPromocaoAlteracaoPosicionamentoRemuneratorio, .AnoUltimaAvaliacao = AnoUltimaAvaliacao, .AlteracaoPosicionamentoRemuneratorioDependeRegimeUtilizaPontos = AlteracaoPosicionamentoRemuneratorioDependeRegimeUtilizaPontos, .NumeroPontosDesdeUltimaProgressaoPromocaoAvaliacaoAnoReferencia = "0"},
             .RegimeDuracaoTrabalho = New RemuneracoesHorasModel.RegimeDuracaoTrabalhoModel() With {.RegimeDuracaoTrabalho = alteracaoEntidadeOrigem.GetRegimeDuracaoTrabalho(HorarioSemanal, HorarioCompleto), .PeriodoNormalTrabalhoSemanal = alteracaoEntidadeOrigem.GetPeriodoNormalTrabalhoSemanal(HorarioSemanal, HorarioCompleto), .DuracaoTempoTrabalho = alteracaoEntidadeOrigem.GetDuracaoTempoTrabalho(), .OrganizacaoTempoTrabalho = alteracaoEntidadeOrigem.GetOrganizacaoTempoTrabalho()},
             .RemuneracaoBase = New RemuneracoesHorasModel.RemuneracaoBaseModel() With {
                    .NivelRemuneratorio = remuneracaoBaseAtual.GetNivelRemuneratorio(isDocente),
                    .Posicao = remuneracaoBaseAtual.GetPosicaoRemuneratoria(isDocente),
                    .Escalao = remuneracaoBaseAtual.GetEscalao(isDocente, row.Try("IdVinculo", 0)),
                    .Indice = remuneracaoBaseAtual.GetIndice(isDocente),
                    .RemuneracaoBaseDevida = RemuneracaoBaseDevida,
                    .RemuneracaoBaseEfetivamentePaga = L38,
                    .MotivoRemuneracaPagaInferiorDevida = motivoRemuneracaPagaInferiorDevida.Linhas()
                    },
             .HorasMesReferencia = New RemuneracoesHorasModel.HorasMesReferenciaModel() With {.NumeroHorasNormaisRemuneradas = alteracaoEntidadeOrigem.GetNumeroHorasNormaisRemuneradas(HorarioSemanal, HorarioCompleto, RemuneracaoBaseDevida, L38),
             .NumeroHorasEfetivamenteTrabalhadas = alteracaoEntidadeOrigem.GetNumeroHorasEfetivamenteTrabalhadas(HorarioSemanal, HorarioCompleto, RemuneracaoBaseDevida, L38, trabalhoSuplementar.NumeroHorasExtraordinarias.GetValueOrDefault(0), DescontaCGA, DiasCemPerc)},
             .TrabalhoSuplementar = New RemuneracoesHorasModel.TrabalhoSuplementarModel() With {.RemuneracaoReferenteHorasSuplementares = trabalhoSuplementar.GetRemuneracoesHorasExtraordinarias(), .NumeroHorasSuplementares = trabalhoSuplementar.GetNumeroHorasExtraordinarias()},
             .SuplementosOutrosAbonos = suplementosOutrosSubsidios.Linhas(),
             .EntidadePagadora2 = New RemuneracoesHorasModel.EntidadePagadora2Model() With {.EntidadePagadoraAnterior = codigoSIOEEntidadeCedente, .DataInicio = dados.EntidadeExercicioFuncoes?.EntradaEntidade?.GetDataEntradaEntidadeExercicioFuncoes(), .MotivoEntradaEntidade = dados.EntidadeExercicioFuncoes?.EntradaEntidade?.GetMotivoEntradaEntidadeExercicioFuncoes()}
            }

            ' Each record is added only once all four sections have been built from the same row.
            lista.Add(dados)
        Next

        ' Duplicates are removed only as far as DadosSIOE's equality recognises them. Otherwise
        ' every row yields one record.
        Return lista.Distinct().ToList()
    End Function

#End Region

End Class
