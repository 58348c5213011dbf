Imports MilaLia.E360WsProxy

''' <summary>
''' Converte e valida as fichas do SIOE.
''' </summary>
Public Class SIOEFichaValidador

    ''' <summary>
    ''' SituacaoProfissao value that switches on the contract, career and pay checks below. It
    ''' is compared as text, so "01" or " 1" does not match.
    ''' </summary>
    Private Const TrabalhadorContaOutrem As String = "1"
    ''' <summary>
    ''' Shared upper limit for normal, worked and overtime hours. 999 itself passes and only
    ''' larger values are errors.
    ''' </summary>
    Private Const HorasMaximas As Integer = 999

    ''' <summary>
    ''' Tipos de contrato (tabela 09) para os quais o termo de contrato não é de preenchimento obrigatório:
    ''' contrato sem termo, comissão de serviço, requisição, destacamento.
    ''' </summary>
    Private Shared ReadOnly ContratosSemTermo As String() = {"2", "5", "9", "10"}

    ''' <summary>
    ''' Converte uma lista de dados do NDJSON para fichas do SIOE e valida cada uma delas.
    ''' Para além da validação individual, verifica fichas repetidas no mesmo envio (mesmo NIF).
    ''' </summary>
    ''' <param name="dados">Lista de dados provenientes do NDJSON.</param>
    ''' <param name="ano">Ano de referência.</param>
    ''' <param name="mes">Mês de referência (1-12).</param>
    ''' <returns>Lista de fichas convertidas, com os erros de validação associados a cada ficha.</returns>
    Public Shared Function ConverteEValida(dados As List(Of DadosSIOE), ano As Integer, mes As Integer) As List(Of SIOEFichaConvertida)
        ' ToList runs the conversion and validation of every record first, so the duplicate
        ' check below adds its errors after each record's own errors.
        Dim fichas As List(Of SIOEFichaConvertida) = dados.[Select](Function(d)
                                                                        Dim c As SIOEFichaConvertida = SIOEFichaConversor.Converte(d, ano, mes)
                                                                        Valida(c, ano, mes)
                                                                        Return c
                                                                    End Function).
                                                           ToList()

        'Fichas repetidas no mesmo envio (o SIOE recusa-as)
        For Each g In fichas.Where(Function(f) f.Ficha.DadosTrabalhador.NIF > 0).
                             GroupBy(Function(f) f.NIF).
                             Where(Function(grp) grp.Count() > 1)

            ' Records with NIF 0 or less are left out, so missing numbers are not reported as
            ' duplicates. Example: three records sharing a NIF each get "NIF repetido em 3
            ' fichas (Pk 10, 11, 12)".
            Dim msg As String = $"NIF repetido em {g.Count()} fichas (Pk {String.Join(", ", g.Select(Function(f) f.IdPessoal))})"

            ' Every record in the group gets the message, including the first one.
            For Each f In g
                f.Erros.Add(msg)
            Next
        Next

        Return fichas
    End Function

    ''' <summary>
    ''' Verifica se os dados do trabalhador são válidos.
    ''' </summary>
    ''' <see cref="https://www.sioe.dgert.gov.pt/publico-consultarAvisosErros.action#filtroAvisosErros"/>
    Public Shared Sub Valida(c As SIOEFichaConvertida, ano As Integer, mes As Integer)
        ' Errors are only appended to c.Erros. Errors already in the list are kept, so calling
        ' this twice on the same record adds them twice.
        Dim f As SIOEPrivateWebService.FichaTrabalhador = c.Ficha
        Dim erros As List(Of String) = c.Erros

        Dim d As DateTime = SIOEService.GetDataReferencia(ano, mes)

        Dim dt = f.DadosTrabalhador

        'Nome: 3 a 100 caracteres, só letras, números e espaços
        If Not String.IsNullOrWhiteSpace(dt.Nome) Then
            ' An empty or whitespace-only name is not reported here. The pattern accepts
            ' letters of any script, decimal digits and plain spaces, so hyphens, apostrophes
            ' and tabs fail.
            If dt.Nome.Length < 3 OrElse dt.Nome.Length > 100 OrElse
               Not Text.RegularExpressions.Regex.IsMatch(dt.Nome, "^[\p{L}\p{Nd} ]+$") Then

                erros.Add($"Nome '{dt.Nome}': 3 a 100 caracteres, só letras, números e espaços")
            End If
        End If

        'Data de nascimento: 14 a 99 anos (à data de referência)
        Dim dataNascimento As DateTime? = c.Origem.Trabalhador.Dados.DataNascimento

        If dataNascimento.HasValue Then
            ' Age uses only year and month, and the day is ignored. Example: born 20 June 2010
            ' with a reference date in June 2024 gives 2024 - 2010 - 0 = 14. In May 2024 it
            ' gives 13.
            Dim idade As Integer = d.Year - dataNascimento.Value.Year - If(d.Month < dataNascimento.Value.Month, 1, 0)
            If idade < 14 OrElse idade > 99 Then
                erros.Add($"Data de nascimento: idade {idade} à data de referência fora de 14 a 99")
            End If

            ' Only checked when a birth date is known.
            If dt.DataEntrada.HasValue AndAlso dt.DataEntrada.Value < dataNascimento.Value Then
                erros.Add("Data de entrada anterior à data de nascimento")
            End If
        End If

        'Nacionalidade portuguesa obriga a documento CC
        If dt.Nacionalidade = "PT" AndAlso dt.TipoDocumentoIdentificacao <> "CC" Then
            erros.Add("Nacionalidade portuguesa obriga a documento CC")
        End If

        'Nº do CC: 8 dígitos
        If dt.TipoDocumentoIdentificacao = "CC" AndAlso 
           Not System.Text.RegularExpressions.Regex.IsMatch(If(dt.NumeroDocumentoIdentificacao, ""), "^\d{8}$") Then

            ' A null number is tested as "", so it fails the 8-digit rule.
            erros.Add($"Nº do CC '{dt.NumeroDocumentoIdentificacao}': tem de ter 8 dígitos")
        End If

        'Proteção social obrigatória (origem: Trabalhador.Dados.ProtecaoSocial)
        Dim ps = dt.ProtecaoSocial

        ' Without ProtecaoSocial none of these checks run, and the missing data is not itself
        ' reported.
        If ps IsNot Nothing Then
            'Nº de identificação CGA/SS obrigatório se se regista proteção social
            If (ps.RegimeAplicado = "1" OrElse ps.RegimeAplicado = "2") AndAlso
               String.IsNullOrWhiteSpace(ps.NumeroIdentificacao) Then

                erros.Add("Proteção social: nº de identificação CGA/SS em falta")
            End If

            'Grau de incapacidade obrigatório entre 1 e 100 para pessoa com deficiência ou doença crónica
            If ps.DeficienciaDoencaCronica.GetValueOrDefault() AndAlso
               (Not ps.GrauIncapacidade.HasValue OrElse ps.GrauIncapacidade.Value < 1 OrElse
                ps.GrauIncapacidade.Value > 100) Then

                ' A null DeficienciaDoencaCronica counts as No.
                erros.Add("Grau de incapacidade: obrigatório (1 a 100) para pessoa com deficiência ou doença crónica")
            End If
        End If

        'Dados do contrato / remuneração (origem)
        Dim so = f.EntidadeOrigem?.SituacaoEntidadeOrigem
        ' If so is Nothing, the comparison is Nothing = "1", which is False. So whenever
        ' contaOutrem is True, so is not Nothing, and the later so. and f.EntidadeOrigem
        ' accesses rely on that.
        Dim contaOutrem = so?.SituacaoProfissao = TrabalhadorContaOutrem
        ' A null TipoContrato is not in the list, so it counts as not "sem termo".
        Dim contratoSemTermo = ContratosSemTermo.Contains(so?.TipoContrato)

        'Tipo de contrato é obrigatório para trabalhador por conta de outrem
        If contaOutrem AndAlso String.IsNullOrWhiteSpace(so.TipoContrato) Then
            erros.Add("Tipo de contrato na origem: obrigatório para trabalhador por conta de outrem")
        End If

        'Remuneração base da categoria obrigatória para contrato sem termo
        If contaOutrem AndAlso contratoSemTermo Then
            ' EntidadeOrigem cannot be Nothing here because contaOutrem is True.
            Dim cpo = f.EntidadeOrigem.CategoriaProfissionalOrigem

            If cpo Is Nothing OrElse Not cpo.RemuneracaoBaseCategoria.HasValue Then
                erros.Add("Remuneração base da categoria (origem): obrigatória para contrato sem termo")
            End If
        End If

        'Dados do exercício de funções
        Dim ef = f.ExercicioFuncoes

        'Tipo de contrato de exercício obrigatório para trabalhador por conta de outrem
        If contaOutrem AndAlso String.IsNullOrWhiteSpace(ef.TipoContrato) Then
            erros.Add("Tipo de contrato de exercício de funções: obrigatório para trabalhador por conta de outrem")
        End If

        'Cargo / carreira obrigatórios para trabalhador por conta de outrem
        Dim cpef = ef.CategoriaProfissionalExercicioFuncoes

        If contaOutrem AndAlso
        (cpef Is Nothing OrElse String.IsNullOrWhiteSpace(cpef.Cargo) OrElse
         String.IsNullOrWhiteSpace(cpef.Carreira)) Then

            'Tipo de cargo/carreira e cargo/carreira de exercício de funções: são obrigatórios para os trabalhadores por conta de outrem
            erros.Add("Tipo de cargo/carreira e cargo/carreira de exercício de funções: obrigatórios para trabalhador por conta de outrem (ver avisos)")
        End If

        'Posicionamento remuneratório (Remuneracoes) obrigatório para contrato sem termo
        Dim pr = f.Remuneracoes.PosicionamentoRemuneratorio

        ' Same condition as the base category pay check above. A null RegimePontos fails here
        ' but counts as No in the next check.
        If contaOutrem AndAlso contratoSemTermo Then
            If pr Is Nothing Then
                erros.Add("Posicionamento remuneratório: obrigatório para contrato sem termo")
            Else
                If Not pr.DataUltimaAlteracaoRemuneracao.HasValue Then
                    erros.Add("Data da última alteração do posicionamento remuneratório: obrigatória para contrato sem termo")
                End If

                If Not pr.RegimePontos.HasValue Then
                    erros.Add("Regime de pontos (Sim/Não): obrigatório para contrato sem termo")
                End If
            End If
        End If

        'Ano da última avaliação obrigatório no regime de pontos
        If pr IsNot Nothing AndAlso pr.RegimePontos.GetValueOrDefault() AndAlso
        Not pr.AnoUltimaAvaliacao.HasValue Then

            ' Runs for any contract type whenever the pay position exists.
            erros.Add("Ano da última avaliação: obrigatório no regime de pontos")
        End If

        'Remuneração de base e valor do suplemento do mês de referência (RBd/RBp nunca negativos)
        Dim rm = f.Remuneracoes.RemuneracaoMesReferencia

        ' Missing values count as 0. A missing RBd with RBp 100 fails the RBp > RBd check,
        ' while both missing pass.
        Dim rbd As Decimal = rm.RemuneracaoBaseDevida.GetValueOrDefault()
        Dim rbp As Decimal = rm.RemuneracaoBaseEfetivamentePaga.GetValueOrDefault()

        If rbd < 0 OrElse rbp < 0 Then
            erros.Add("Remuneração base: valores negativos")
        End If

        'RBp não pode ser superior à RBd
        If rbp > rbd Then
            erros.Add($"RBp ({rbp}) superior à RBd ({rbd})")
        End If

        ' A null array counts as no reasons given.
        Dim numMotivos As Integer = If(rm.MotivosRemuneracaoInferior?.Length, 0)

        'Motivo da remuneração paga inferior à devida: obrigatório quando RBp < RBd; no máximo 3 motivos
        If rbp < rbd AndAlso numMotivos = 0 Then
            erros.Add("Motivo da remuneração paga inferior à devida: obrigatório quando RBp < RBd")
        End If

        ' The limit of 3 applies even when RBp equals RBd.
        If numMotivos > 3 Then
            erros.Add($"Motivo da remuneração paga inferior à devida: no máximo 3 motivos ({numMotivos})")
        End If

        'Ou Nível/Posição ou Escalão/Índice (é facultativo)
        Dim temNivelPosicao = Not String.IsNullOrWhiteSpace(rm.NivelRemuneratorio) OrElse
                            Not String.IsNullOrWhiteSpace(rm.Posicao)
        Dim temEscalaoIndice = Not String.IsNullOrWhiteSpace(rm.Escalao) OrElse
                               Not String.IsNullOrWhiteSpace(rm.Indice)

        ' One field of a pair is enough to count that pair as filled. Having neither pair
        ' filled is allowed.
        If temNivelPosicao AndAlso temEscalaoIndice Then
            erros.Add("Só pode ser preenchido o par Nível/Posição ou o par Escalão/Índice")
        End If

        'Nº de horas normais remuneradas deve ser > 0, quando Remuneração de Base Efetivamente Paga > 0
        'Nº de horas normais remuneradas deve ser 0, quando Remuneração de Base Efetivamente Paga = 0
        If rm.NumeroHorasNormaisRemuneradas.HasValue Then
            ' Only checked when the hours are present. Missing hours pass even when RBp > 0.
            If rbp > 0 AndAlso rm.NumeroHorasNormaisRemuneradas <= 0 Then
                erros.Add("Nº de horas normais remuneradas: tem de ser > 0 quando RBp > 0")
            End If

            If rbp = 0 AndAlso rm.NumeroHorasNormaisRemuneradas <> 0 Then
                erros.Add("Nº de horas normais remuneradas: tem de ser 0 quando RBp = 0")
            End If

            'Nº de horas normais remuneradas tem um limite máximo
            If rm.NumeroHorasNormaisRemuneradas > HorasMaximas Then
                erros.Add($"Nº de horas normais remuneradas: máximo {HorasMaximas}")
            End If
        End If

        'Nº de horas efetivamente trabalhadas tem um limite máximo
        If rm.NumeroHorasEfetivamenteTrabalhadas > HorasMaximas Then
            ' Missing hours make the comparison Nothing, which is treated as False, so they
            ' pass.
            erros.Add($"Nº de horas efetivamente trabalhadas: máximo {HorasMaximas}")
        End If

        'Valor do suplemento (subsídio de refeição) é de preenchimento obrigatório; pelo menos um registo
        If rm.Suplementos Is Nothing OrElse rm.Suplementos.Length = 0 Then
            ' A null array and an empty array are both errors.
            erros.Add("Suplementos: pelo menos um registo (subsídio de refeição a 0)")
        ElseIf rm.Suplementos.Any(Function(s) Not s.Valor.HasValue OrElse s.Valor.Value < 0 OrElse
                                               Not s.CaracterRegular.HasValue) Then
            erros.Add("Valor do suplemento: obrigatório e >= 0, com carácter regular Sim/Não")
        End If

        'Horas suplementares: Remuneração e Nº de horas: ambos vazios ou ambos > 0, nunca só um deles
        Dim rhs As Decimal = rm.RemuneracaoHorasSuplementares.GetValueOrDefault()
        Dim nhs As Integer = rm.NumeroHorasSuplementares.GetValueOrDefault()

        ' Example: remuneration 50 with 0 or missing hours is an error. Both 0 or missing
        ' passes. Negative values count as not > 0.
        If (rhs > 0) <> (nhs > 0) Then
            erros.Add("Horas suplementares: remuneração e nº de horas têm de ser ambos > 0 ou ambos vazios")
        End If

        ' Missing overtime hours count as 0.
        If nhs > HorasMaximas Then
            erros.Add($"Nº de horas suplementares: máximo {HorasMaximas}")
        End If
    End Sub

End Class
