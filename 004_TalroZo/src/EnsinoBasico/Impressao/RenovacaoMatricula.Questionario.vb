Imports InovarDal.QuestionariosCommonObjects
Imports Relatorios.Alunos
Imports MilaLia.Core.Shared

Namespace EnsinoBasico.Impressao
    Partial Public Class RenovacaoMatricula

        ' The form's fields that each choice of the questionnaire's field visibility shows.
        Private Shared ReadOnly CamposDoFormulario As New Dictionary(Of CamposRenovacao, String()) From {
            {CamposRenovacao.MostraNome, {"NomeAluno"}},
            {CamposRenovacao.MostraNascido, {"DataNascimento"}},
            {CamposRenovacao.MostraNumDoc, {"NumBI"}},
            {CamposRenovacao.MostraDataValidade, {"DataValidade"}},
            {CamposRenovacao.MostraNISS, {"NISS"}},
            {CamposRenovacao.MostraNIF, {"NIF"}},
            {CamposRenovacao.MostraFreguesiaResidencia, {"Naturalidade"}},
            {CamposRenovacao.MostraNomePai, {"NomePai"}},
            {CamposRenovacao.MostraNomeMae, {"NomeMae"}},
            {CamposRenovacao.MostraMorada, {"ResidenciaAluno"}},
            {CamposRenovacao.MostraCodPostal, {"CodigoPostal"}},
            {CamposRenovacao.MostraTelefone, {"TelefoneAluno", "TelemovelAluno"}},
            {CamposRenovacao.MostraEmail, {"Email"}},
            {CamposRenovacao.MostraEE, {"NomeEE"}},
            {CamposRenovacao.MostraParentesco, {"Parentesco"}},
            {CamposRenovacao.MostraMoradaEE, {"MoradaEE"}},
            {CamposRenovacao.MostraEmailEE, {"EmailEE"}},
            {CamposRenovacao.MostraNIFEE, {"NifEE"}},
            {CamposRenovacao.MostraTelefone1, {"TelefoneEE"}},
            {CamposRenovacao.MostraSNSEE, {"SNSEE"}},
            {CamposRenovacao.MostraNISSEE, {"NISSEE"}},
            {CamposRenovacao.MostraTipoDocumentoIdentificacaoEE, {"TipoDocumentoIdentificacaoEE"}},
            {CamposRenovacao.MostraNumeroDocumentoIdentificacaoEE, {"NumeroDocumentoIdentificacaoEE"}},
            {CamposRenovacao.MostraDataNascimentoEE, {"DataNascimentoEE"}},
            {CamposRenovacao.MostraMoradaAluno, {"ResidenciaAlunoAct"}},
            {CamposRenovacao.MostraTelefone2, {"TelefoneAtualizacaoDadosAluno", "TelemovelAtualizacaoDadosAluno"}},
            {CamposRenovacao.MostraNumDocAluno, {"NumBIAct"}},
            {CamposRenovacao.MostraValidadeAluno, {"DataValidadeAct"}},
            {CamposRenovacao.MostraEmailAluno, {"EmailAlunoAct"}},
            {CamposRenovacao.MostraEMR, {"NomeOutraConfissao"}},
            {CamposRenovacao.MostraTransferencia, {"NomeEscola1", "NomeEscola2", "NomeEscola3", "NomeEscola4", "NomeEscola5"}},
            {CamposRenovacao.MostraAutorizacaoSaidaEscolaLivre, {"Livre"}},
            {CamposRenovacao.MostraAutorizacaoSaidaEscolaUltimoTempo, {"UltimoTempo"}},
            {CamposRenovacao.MostraAutorizacaoSaidaEscolaHoraAlmoco, {"HoraAlmoco", "HoraAlmocoSegunda", "HoraAlmocoTerca", "HoraAlmocoQuarta", "HoraAlmocoQuinta", "HoraAlmocoSexta", "HoraAlmocoSabado"}},
            {CamposRenovacao.MostraAutorizacaoSaidaEscolaFuros, {"Furos"}},
            {CamposRenovacao.MostraAutorizacaoSaidaEscolaIntervalos, {"Intervalos"}},
            {CamposRenovacao.MostraAutorizacaoSaidaEscolaAcompanhado, {"Acompanhado"}},
            {CamposRenovacao.MostraOfertaEscola, {"OfertaEscola1"}},
            {CamposRenovacao.MostraOpcaoCursoEDisciplinas, {"Curso10Ano1", "LinguaEstrangeira10Ano", "Disciplina1", "Disciplina2", "Disciplina3"}},
            {CamposRenovacao.MostraTabelaDeDisciplinas, {"ObservacoesDisSec"}}
        }

        ''' <summary>
        ''' Hides the fields the questionnaire does not show (VisibilidadeDeCampos False): their values are cleared
        ''' from the form's data, so that SetVisibilidade hides their boxes; the subjects' table is emptied with its
        ''' field and the foreign-language choices unticked with theirs.
        ''' </summary>
        Private Sub EscondeCampos(quest As QRenovacao, relatorio As EBBM00)
            ' Nothing happens unless the report's DataSource is an EBBM00.Formula, so SetFormula
            ' has to have run first.
            Dim formula = TryCast(relatorio.DataSource, EBBM00.Formula)
            If formula Is Nothing OrElse quest Is Nothing OrElse quest.VisibilidadeDeCampos Is Nothing Then Exit Sub
            ' Only the fields marked as not shown are acted on. A key missing from
            ' CamposDoFormulario still reaches the Select Case; MostraOpcaoLEII is handled only
            ' there.
            For Each kv In quest.VisibilidadeDeCampos.Where(Function(x) Not x.Value)
                Dim campos As String() = Nothing
                If CamposDoFormulario.TryGetValue(kv.Key, campos) Then
                    For Each nome In campos
                        ' Properties are found by name through reflection. A name that no longer
                        ' exists, a read-only property or a non-String one is skipped silently, so
                        ' renaming a Formula property without changing the dictionary stops that
                        ' field from being hidden.
                        Dim p = GetType(EBBM00.Formula).GetProperty(nome)
                        If p IsNot Nothing AndAlso p.CanWrite AndAlso p.PropertyType Is GetType(String) Then p.SetValue(formula, Nothing)
                    Next
                End If
                Select Case kv.Key
                    Case CamposRenovacao.MostraTabelaDeDisciplinas
                        ' The subjects' table is emptied together with its observations field, so
                        ' no leftover rows print under a hidden field.
                        formula.DisciplinasDesejadasSecundario.Clear()
                    Case CamposRenovacao.MostraOpcaoLEII
                        ' The three foreign-language ticks have no text fields to clear, so they
                        ' are unticked here instead.
                        formula.Frances = False
                        formula.Espanhol = False
                        formula.Alemao = False
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Keeps, in each section, only the questions the prints show (active and available for prints), as the
        ''' questionnaires' listings keep them.
        ''' </summary>
        Private Sub ClearSeccao(seccoes As List(Of QSeccao))
            For Each s In seccoes
                ' The sections' lists are replaced rather than copied, so the questionnaire object
                ' keeps only the printable questions for any later use in the same print.
                s.Perguntas = s.Perguntas.Where(Function(p) p.Ativo AndAlso p.DisponivelImpressoes).ToList()
            Next
        End Sub

        ''' <summary>The sections' questions, blank, in a part of the form (its own page when paginaSeparada).</summary>
        Private Sub AddSubReportQuestionario(seccoes As List(Of QSeccao), paginaSeparada As Boolean, relatorio As EBBM00, parte As EBBM00.Formula.ReportEnum)
            ' Passing Nothing for the answers makes every question come out with no answers and
            ' with PreencherRespostas set to False.
            relatorio.AddQuestionario(parte, Perguntas(seccoes, Nothing), paginaSeparada)
        End Sub

        ''' <summary>The sections' questions with the student's answers, in a part of the form.</summary>
        Private Sub AddSubReportQuestionarioComRespostas(seccoes As List(Of QSeccao), paginaSeparada As Boolean, relatorio As EBBM00, parte As EBBM00.Formula.ReportEnum, resposta As QRenovacaoResponse)
            ' The same builder is used with the answers given, so PreencherRespostas is True even
            ' for questions that have no answer.
            relatorio.AddQuestionario(parte, Perguntas(seccoes, resposta), paginaSeparada)
        End Sub

        ''' <summary>The questions by section and question order, as EB209f lists them (answers filled when given).</summary>
        Private Shared Function Perguntas(seccoes As List(Of QSeccao), resposta As QQuestionarioRespostas) As List(Of Relatorios.Alunos.SubQuestionarios_Perguntas.Formula)
            Dim res As New List(Of Relatorios.Alunos.SubQuestionarios_Perguntas.Formula)
            ' Sections are taken in their order, and questions in their order inside each section.
            For Each s In seccoes.OrderBy(Function(x) x.Ordem)
                For Each p In s.Perguntas.OrderBy(Function(x) x.Ordem)
                    Dim respostas As List(Of QResposta) = Nothing
                    ' Answers are looked up by the question's ID; a question without answers, or a
                    ' response with no answers at all, gets an empty list.
                    If resposta IsNot Nothing AndAlso resposta.Respostas IsNot Nothing Then resposta.Respostas.TryGetValue(p.ID, respostas)
                    ' The sort key is the section's order times 1000 plus the question's order, so
                    ' section 3, question 12 gives 3012; the sections stay grouped only while
                    ' question orders stay below 1000.
                    res.Add(New Relatorios.Alunos.SubQuestionarios_Perguntas.Formula With {
                        .SeccaoPergunta = s.Nome,
                        .Ordem = s.Ordem * 1000 + p.Ordem,
                        .Pergunta = p.Texto,
                        .TipoResposta = CInt(p.TipoDeResposta),
                        .OpcoesResposta = If(p.OpcoesDeResposta, New List(Of QOpcaoResposta)).Select(Function(o) New Relatorios.Alunos.SubQuestionarios_Perguntas.OpcaoResposta With {.Opcao = o.Valor, .AceitaTextoLivre = o.AceitaTextoLivre}).ToList(),
                        .Respostas = If(respostas, New List(Of QResposta)).Select(Function(r) New Relatorios.Alunos.SubQuestionarios_Perguntas.Resposta With {.ValorTexto = r.ValorText, .ValorTextoLivre = r.ValorTextoLivre}).ToList(),
                        .PreencherRespostas = resposta IsNot Nothing})
                Next
            Next
            Return res
        End Function

        ''' <summary>The forms in the content type the print options ask for.</summary>
        Private Function Export(book As Telerik.Reporting.ReportBook, data As RenovacaoMatricula.Input) As Byte()
            ' The content type is taken from the print options and handed to the overload-free
            ' module call.
            Return TalroZoExtensions.Export(book, data.ContentType)
        End Function

        ''' <summary>The forms in that content type (the class's Export hides the module's, so both are here).</summary>
        Private Function Export(book As Telerik.Reporting.ReportBook, format As DownloadContentType) As Byte()
            ' This overload takes the content type directly, for callers that don't have the input
            ' at hand.
            Return TalroZoExtensions.Export(book, format)
        End Function

    End Class
End Namespace
