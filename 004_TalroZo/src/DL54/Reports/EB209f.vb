' Builds one EB209_RTP_PEI_PIT report of kind RTP, PEI or PIT for a single process. The public
' GetReport loads the full process, checks it has a Sinalizacao and the requested kind, and then a
' per-kind helper fetches the matching questionnaire. The helper passes that questionnaire and the
' process's answers for that kind to the private GetReport. The private GetReport gathers student,
' class, guardian, coordinator and director data and turns questions and answers into Formula
' rows. It then fills the report through SetToReport. Missing input at any stage yields Nothing
' rather than an exception.
Imports MilaLia.Core.Extensions
Imports Relatorios.Alunos.SubQuestionarios_Perguntas
Imports InovarDal.QuestionariosCommonObjects
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports DL54Service = TalroZo.DL54.DL54_Service
Imports DL54Service_PorAplicacao = TalroZo.DL54.DL54_Service_PorAplicacao
Imports RTPService = TalroZo.DL54.DL54_QuestionarioService
Imports EquipaEMAEIService = TalroZo.DL54.DL54_EquipaEMAEIService
Imports TalroZo.DALDTOs
Imports TalroZo.DL54
Imports Relatorios.Alunos.SubDL54_Responsaveis
Imports UtilService = TalroZo.GLOBAL_.UtilService
Imports MatriculaService = TalroZo.GLOBAL_.MatriculaService
Imports AlunoService = TalroZo.GLOBAL_.AlunoService
Imports TurmaService = TalroZo.GLOBAL_.TurmaService
Imports EscolaService = TalroZo.GLOBAL_.EscolaService

Namespace DL54.Reports
Public Class EB209f


    ''' <summary>
    ''' Caller-supplied settings: AnoLetivo is used numerically for the age reference date, while
    ''' AnoLetivoTexto is what the report shows.
    ''' </summary>
    Public Class MyData
        Public Property Tipo As Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        ''' <summary>
        ''' Numeracao do relatório gerado
        ''' </summary>
        Public Property IDRelatorio As String
        Public Property NomeDiretor As String

        Public Sub New(tipo As Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio, idRelatorio As String, anoLetivo As Integer, anoLetivoTexto As String, nomeDiretor As String)
            Me.Tipo = tipo
            Me.AnoLetivo = anoLetivo
            Me.AnoLetivoTexto = anoLetivoTexto
            Me.IDRelatorio = idRelatorio
            Me.NomeDiretor = nomeDiretor
        End Sub

    End Class

    ''' <summary>
    ''' Returns Nothing for a non-positive id, a missing process or Sinalizacao, or a Tipo the
    ''' process lacks (TemRTP, TemPEI or TemPIT is false), so callers must handle Nothing.
    ''' </summary>
    Public Shared Function GetReport(conf As MyData, idProcesso As Integer) As Relatorios.Alunos.EB209_RTP_PEI_PIT
        If idProcesso <= 0 Then
            Return Nothing
        End If
        Dim processo = DL54Service.GetProcessoCompletoById(idProcesso)

        If processo Is Nothing OrElse processo.Sinalizacao Is Nothing Then
            Return Nothing
        End If
        Dim rpt As Relatorios.Alunos.EB209_RTP_PEI_PIT = Nothing

        ' At most one branch runs; a Tipo matching none of them leaves rpt as Nothing.
        If conf.Tipo = Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio.RTP AndAlso processo.TemRTP Then
            rpt = GetReportRPT(conf, processo)
        ElseIf conf.Tipo = Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio.PEI AndAlso processo.TemPEI Then
            rpt = GetReportPEI(conf, processo)
        ElseIf conf.Tipo = Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio.PIT AndAlso processo.TemPIT Then
            rpt = GetReportPIT(conf, processo)
        End If

        Return rpt
    End Function

    Private Shared Function GetReportRPT(conf As MyData, processo As DL54_ProcessoCompleto) As Relatorios.Alunos.EB209_RTP_PEI_PIT
        Dim q = RTPService.GetQuestionarioRTP(processo)
        Return GetReport(conf, Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio.RTP, processo, q, processo.RTP)
    End Function
    Private Shared Function GetReportPEI(conf As MyData, processo As DL54_ProcessoCompleto) As Relatorios.Alunos.EB209_RTP_PEI_PIT
        Dim q = RTPService.GetQuestionarioPEI(processo)
        Return GetReport(conf, Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio.PEI, processo, q, processo.PEI)
    End Function
    Private Shared Function GetReportPIT(conf As MyData, processo As DL54_ProcessoCompleto) As Relatorios.Alunos.EB209_RTP_PEI_PIT
        ' Unlike RTP and PEI, the PIT questionnaire is requested with an extra True argument.
        Dim q = RTPService.GetQuestionarioPIT(processo, True)
        Return GetReport(conf, Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio.PIT, processo, q, processo.PIT)
    End Function

    Private Shared Function GetReport(conf As MyData, tipo As Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio, processo As DL54_ProcessoCompleto, q As QQuestionario, resps As DL54_QuestionarioRespostas) As Relatorios.Alunos.EB209_RTP_PEI_PIT
        ' resps is the answer set for the chosen kind; if the process has none, no report is
        ' produced.
        If processo Is Nothing OrElse processo.Sinalizacao Is Nothing OrElse resps Is Nothing Then Return Nothing

        Dim helperAluno As New AlunoService

        Dim dados As Relatorios.Alunos.EB209_RTP_PEI_PIT.Dados
        Dim encEdu As DTOEncEducacao
        ' 17319
        Dim questionario = GetDadosPerguntasRespostas(q, resps) ' Agora na forma de Fórmulas, para poder ser exportado também para WORD

        ' Continuação 17319
        Dim aluno = helperAluno.DaNomeEDataNascimentoAluno(processo.Sinalizacao.IdAluno)
        ' The class is looked up by student and by the process's own school year, and its
        ' DadosTurma then supplies the application and class id for the director and guardian
        ' lookups.
        Dim turmaAluno = DL54Service_PorAplicacao.GetTurmaAluno(processo.Sinalizacao.IdAluno, processo.Sinalizacao.AnoLetivo)
        Dim nomeCoordenadorIMP = TurmaService.GetNomeDirectorTurma(turmaAluno.DadosTurma.Aplicacao, turmaAluno.DadosTurma.IdTurma)
        encEdu = (New MatriculaService).DaDadosEncarregadoEducacaoPelaMatricula(turmaAluno.IdMatricula, turmaAluno.DadosTurma.Aplicacao)

        With New UtilService
            dados = New Relatorios.Alunos.EB209_RTP_PEI_PIT.Dados
            dados.IDRelatorio = conf.IDRelatorio ' 13435

            dados.AnoLetivo = conf.AnoLetivoTexto
            ' The homologation date is set only when present; otherwise that field stays at its
            ' default.
            If processo.Homologacao.HasValue Then dados.DataHomologacao = processo.Homologacao.Value.To_ddmmyyyy_ZeroPadded

            dados.NomeCoordenadorIMP = nomeCoordenadorIMP
            ' The same configured director name fills both the director and the president fields.
            dados.NomeDiretor = conf.NomeDiretor : dados.NomePresidenteCP = conf.NomeDiretor
            ' The EMAEI coordinator is chosen by the date of the answers; answers without a date
            ' leave NomeEMAEI unset.
            If resps.Data.HasValue Then
                dados.NomeEMAEI = EquipaEMAEIService.GetNomeCoordenadorEMAEI(resps.Data.Value)
            End If

            ' Dados do Aluno
            dados.NomeTurma = turmaAluno.DadosTurma.NomeTurmaComAno
            dados.NivelEducacaoEnsino = turmaAluno.NivelEnsino : dados.AnoEscolaridade = turmaAluno.AnoAluno

            ' aluno is a pair whose Item1 is the name and whose Item2 is a nullable birth date.
            dados.Nome = aluno.Item1
            dados.Escola = (New EscolaService).GetNomeEscolaPeloPK(turmaAluno.IdEscola)
            dados.NomeEE = encEdu.Nome

            Dim dataNasc = aluno.Item2
            If dataNasc.HasValue Then
                dados.DataDeNascimento = dataNasc.Value.To_ddmmyyyy_ZeroPadded
                ' Age is measured against 1 September of the configured year; for example,
                ' AnoLetivo 2023 gives a reference date of 2023-09-01.
                dados.Idade = .CalculaIdade(dataNasc.Value.Date, New Date(conf.AnoLetivo, 9, 1))
            End If
            ' Actualziacao 17319
            dados.Questionario = questionario

            ' PIT reports list ResponsaveisPIT, while RTP and PEI list
            ' ResponsaveisImplementacaoMedidas, each mapped to a Responsavel of member name and
            ' discipline.
            If tipo = Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio.PIT Then
                dados.ResponsaveisPIT = processo.ResponsaveisPIT.Select(Function(r) New Responsavel(r.NomeElemento, r.NomeDisciplina)).ToList
            Else
                dados.ResponsaveisMedidas = processo.ResponsaveisImplementacaoMedidas.Select(Function(r) New Responsavel(r.NomeElemento, r.NomeDisciplina)).ToList
            End If
        End With

        ' The report is constructed for the kind first, and then the filled data is pushed into
        ' it.
        Dim rpt As New Relatorios.Alunos.EB209_RTP_PEI_PIT(tipo)
        rpt.SetToReport(dados)

        Return rpt
    End Function


    ' Actualizacao 17319
    Private Shared Function GetDadosPerguntasRespostas(q As QQuestionario, r As QQuestionarioRespostas) As List(Of Relatorios.Alunos.SubQuestionarios_Perguntas.Formula)
        ' Flattens every question of every section, keeping its section name and order values.
        ' ordem joins the questionnaire, section and question orders as text and parses the
        ' result, with 0 passed as the fallback. For example, orders 1, 2 and 13 give "1213",
        ' which becomes 1213.
        Dim dadosPerguntas = (From s In q.Seccoes
                              From p In s.Perguntas
                              Select seccaoQuestionario = q.Titulo,
                                     seccaoPergunata = s.Nome,
                                     pergunta = p,
                                     ordem = New UtilService().CInteger(q.Ordem.ToString & s.Ordem.ToString & p.Ordem.ToString, 0),
                                     ordemSeccao = s.Ordem,
                                     ordemPergunta = p.Ordem,
                                     opcoes = p.OpcoesDeResposta,
                                     tipoResposta = CInt(p.TipoDeResposta),
                                     mostraTextoPergunta = p.MostrarTextoImpressoes)

        ' The inner join keeps only questions that have an answer entry keyed by their ID and
        ' drops answers with no matching question. Rows are sorted by section order and then
        ' question order, not by the combined ordem. Question text is blanked when
        ' MostrarTextoImpressoes is false.
        Dim formulas = (From s In r.Respostas
                        Join p In dadosPerguntas On s.Key Equals p.pergunta.ID
                        Order By p.ordemSeccao, p.ordemPergunta
                        Select New Relatorios.Alunos.SubQuestionarios_Perguntas.Formula() With
                         {.SeccaoPergunta = p.seccaoPergunata,
                          .Pergunta = If(p.mostraTextoPergunta, p.pergunta.Texto, ""),
                          .Respostas = GetRespostas(s.Value),
                          .Ordem = p.ordem,
                          .OpcoesResposta = GetOpcoesResposta(p.opcoes),
                          .TipoResposta = p.tipoResposta,
                          .PreencherRespostas = True}).ToList

        Return formulas
    End Function

    Private Shared Function GetRespostas(resps As List(Of QResposta)) As List(Of Relatorios.Alunos.SubQuestionarios_Perguntas.Resposta)
        ' Returns an empty list instead of Nothing, so every Formula has a Respostas list.
        If resps.HasItems = False Then Return New List(Of Relatorios.Alunos.SubQuestionarios_Perguntas.Resposta)

        ' Each answer keeps both its chosen value text and its free text.
        Return (From s In resps Select New Relatorios.Alunos.SubQuestionarios_Perguntas.Resposta() With {.ValorTexto = s.ValorText, .ValorTextoLivre = s.ValorTextoLivre}).ToList
    End Function

    Private Shared Function GetOpcoesResposta(opcoes As List(Of QOpcaoResposta)) As List(Of Relatorios.Alunos.SubQuestionarios_Perguntas.OpcaoResposta)
        ' An empty option list also yields an empty list rather than Nothing.
        If opcoes.HasItems = False Then
            Return New List(Of Relatorios.Alunos.SubQuestionarios_Perguntas.OpcaoResposta)
        End If

        ' Each option carries its value and whether it accepts free text.
        Return (From o In opcoes Select New Relatorios.Alunos.SubQuestionarios_Perguntas.OpcaoResposta() With {.Opcao = o.Valor, .AceitaTextoLivre = o.AceitaTextoLivre}).ToList
    End Function


End Class

End Namespace
