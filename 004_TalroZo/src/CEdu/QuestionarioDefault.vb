' Builds, entirely in code, the default form definition: one CEdu_Formulario holding seven ordered
' questionnaires, each made of sections whose questions carry fixed string IDs, answer types,
' answer options and the user profiles allowed to edit them. GetQuestionarioDefault is the entry
' point; it calls one public builder per questionnaire, and each builder creates its sections and
' delegates to a private function that returns that section's questions. Each section built here
' passes its own name and order down, and its questions take Ordem as section order plus their
' position. The shared Perfis lists and GetOpcoesFromTexto are the common pieces reused
' throughout, and each call returns a fresh object graph carrying the same IDs.
Imports InovarDal.QuestionariosCommonObjects
Namespace CEdu
Partial Public Class QuestionarioDefault
    ''' <summary>
    ''' Parsed into a Guid for the form's ID and also assigned, as the raw string, to the ID of each
    ''' of the seven questionnaires built here, so the form and all its questionnaires share one
    ''' identifier. A value that is not a valid GUID string would make New Guid throw in
    ''' GetQuestionarioDefault.
    ''' </summary>
    Public Const UIDDEFAULT As String = "fd89a958-a0f1-4d8b-bc5e-87270fcf1f6a"
    ''' <summary>
    ''' Profile lists handed to questions as PerfisAutorizadosEdicao. They are Shared and mutable,
    ''' and the builders never make their own copies, so adding or removing an entry at runtime
    ''' changes what every question built afterwards receives.
    ''' </summary>
    Friend Shared PerfisOrientador As New List(Of QTipoUtilizador) From {QTipoUtilizador.Orientador}
    Friend Shared PerfisDT As New List(Of QTipoUtilizador) From {QTipoUtilizador.DiretorTurma}
    Friend Shared PerfisEquipa As New List(Of QTipoUtilizador) From {QTipoUtilizador.EquipaGestao}
    Friend Shared PerfisAcompanhante As New List(Of QTipoUtilizador) From {QTipoUtilizador.Acompanhante}
    ''' <summary>
    ''' Lets either the class director or the management team edit; only the student-opinion section
    ''' of the reflection questionnaire uses it.
    ''' </summary>
    Friend Shared PerfisDTEquipa As New List(Of QTipoUtilizador) From {QTipoUtilizador.DiretorTurma, QTipoUtilizador.EquipaGestao}
    ''' <summary>
    ''' Pairs Orientador with Encaminhado; only the teacher/direction incident-report question uses
    ''' it, making that the one question in the whole form the Encaminhado profile can edit.
    ''' </summary>
    Friend Shared PerfisOrientadorEncaminhador As New List(Of QTipoUtilizador) From {QTipoUtilizador.Orientador, QTipoUtilizador.Encaminhado}

    ''' <summary>
    ''' Assembles the form by calling the seven questionnaire builders with orders 1 to 7 and their
    ''' titles; the numbers passed here become each questionnaire's Ordem.
    ''' </summary>
    Public Shared Function GetQuestionarioDefault() As CEdu_Formulario
        ' A new form object is created on every call, so apart from the shared Perfis lists,
        ' changes a caller makes to the result do not reach later calls.
        Dim nvo As New CEdu_Formulario
        ' New Guid throws FormatException for a string that is not in GUID format, so the constant
        ' must keep that format.
        nvo.ID = New Guid(UIDDEFAULT)


        ' Questionarios is created here before AddRange, whereas the builders call AddRange on
        ' Seccoes without creating it.
        nvo.Questionarios = New List(Of QQuestionario)
        ' The array literal fixes both the list order and the ordem argument by hand; inserting a
        ' questionnaire means renumbering the ones after it, because nothing derives ordem from
        ' position.
        nvo.Questionarios.AddRange({QuestionarioMotivoChegada(1, "Motivo"),
                                    QuestionarioDiagnostico(2, "Diagnóstico"),
                                    QuestionarioAcompanhamentoProposta(3, "Acompanhamento proposto"),
                                    QuestionarioAcompanhamento(4, "Acompanhamento"),
                                    QuestionarioAcompanhamentoRegistos(5, "Acompanhamento/Registos"),
                                    QuestionarioReflexao(6, "Reflexão"),
                                    QuestionarioFinal(7, "Final")}.ToList())

        Return nvo
    End Function

    ''' <summary>
    ''' Builds the arrival questionnaire with five sections numbered 1 to 5: behaviour type, the two
    ''' incident accounts, the assigned task and the class director's notes. It is created active.
    ''' </summary>
    Public Shared Function QuestionarioMotivoChegada(ordem As Integer, titulo As String) As QQuestionario
        ' The questionnaire ID is the form-wide UIDDEFAULT string, so within this form the seven
        ' questionnaires differ only in Ordem, Titulo, Ativo and their sections, not in ID.
        Dim quest As New QQuestionario With {
            .ID = QuestionarioDefault.UIDDEFAULT,
            .Ordem = ordem,
            .Titulo = titulo,
            .Ativo = True
        }

        ' Seccoes is used without being created here, so QQuestionario must initialise it or
        ' AddRange raises NullReferenceException. Inside each initializer .Nome and .Ordem read
        ' the section being built; VB assigns initializer members in written order, so they must
        ' stay before .Perguntas or the question builder would receive Nothing and 0.
        quest.Seccoes.AddRange({
                                   New QSeccao With {
                                               .Nome = "Tipo de comportamento",
                                               .Ordem = 1,
                                               .Perguntas = Chegada_PerguntasComportamento(.Nome, .Ordem)
                               },
                           New QSeccao With {
                                           .Nome = "Participação detalhada da ocorrência pelo professor/Direção",
                                           .Ordem = 2,
                                           .Perguntas = Chegada_PerguntasParticipacaoDetalhada(.Nome, .Ordem)
                           },
                           New QSeccao With {
                                           .Nome = "Participação detalhada da ocorrência pelo aluno",
                                           .Ordem = 3,
                                           .Perguntas = Chegada_PerguntasParticipacaoDetalhadaAluno(.Nome, .Ordem)
                           },
                           New QSeccao With {
                                           .Nome = "Tarefa proposta",
                                           .Ordem = 4,
                                           .Perguntas = Chegada_PerguntasTarefa(.Nome, .Ordem)
                           },
                            New QSeccao With {
                                           .Nome = "Observações (a preencher pelo diretor de turma)",
                                           .Ordem = 5,
                                           .Perguntas = Chegada_PerguntasObs(.Nome, .Ordem)
                           }
                           }.ToList)

        Return quest
    End Function

    ''' <summary>
    ''' Returns the two behaviour-classification questions, both multi-select with a catch-all
    ''' option and editable only by Orientador. With ordemSeccao = 1 they receive Ordem 2 and 3.
    ''' </summary>
    Private Shared Function Chegada_PerguntasComportamento(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        ' Option IDs and order numbers both run 1 to 11; only the final catch-all option is built
        ' with the extra True argument.
        Dim OpcoesMP = {
                        New QOpcaoResposta("1", "A - Atos que comprometam o funcionamento de toda a escola", 1),
                        New QOpcaoResposta("2", "B - Vandalismo", 2),
                        New QOpcaoResposta("3", "C - Agressão verbal", 3),
                        New QOpcaoResposta("4", "D - Qualquer tipo de discriminação", 4),
                        New QOpcaoResposta("5", "E - Assédio sexual", 5),
                        New QOpcaoResposta("6", "F - Violência física", 6),
                        New QOpcaoResposta("7", "G - Coação física e/ou psicológica (""bullying"")", 7),
                        New QOpcaoResposta("8", "H - Roubo ou desvio de objetos/equipamentos", 8),
                        New QOpcaoResposta("9", "I - Uso ou porte de armas", 9),
                        New QOpcaoResposta("10", "J - Atividades ilegais", 10),
                        New QOpcaoResposta("11", "K - Outra situações (que devem ser comunicadas à Direção)", True, 11)
            }.ToList()

        ' Option IDs and orders run 1 to 8; the letter prefixes are plain label text, and the ID
        ' comes from the first constructor argument alone.
        Dim OpcoesP = {New QOpcaoResposta("1", "A - Desrespeito ou insubordinação", 1),
                       New QOpcaoResposta("2", "B - Permanência em locais da escola proibidos para alunos", 2),
                       New QOpcaoResposta("3", "C - Fumar, consumir substâncias ilícitas ou ingerir bebidas alcoólicas", 3),
                       New QOpcaoResposta("4", "D - Uso de linguagem verbal e não verbal imprópria", 4),
                       New QOpcaoResposta("5", "E - Falsificar documentos/assinaturas", 5),
                       New QOpcaoResposta("6", "F - Apropriação indevida de bens", 6),
                       New QOpcaoResposta("7", "G - Uso indevido de objetos/equipamentos", 7),
                       New QOpcaoResposta("8", "K - Outra situações (que devem ser comunicadas à equipa de gestão do CEdu)", True, 8)
           }.ToList()

        ' The question IDs are fixed literals, so every call produces questions with the same
        ' identifiers; a new question needs its own distinct ID rather than a copy of a
        ' neighbour's.
        Return {New QPergunta() With {
                    .ID = "7d1cbe30-4ae0-417b-8d86-1712a0a666d3",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Comportamento MP (muito perturbador):",
                    .OpcoesDeResposta = OpcoesMP,
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "6daa6ffe-3be1-4fa4-88b7-59ee0737533e",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Comportamento P (perturbador):",
                    .OpcoesDeResposta = OpcoesP,
                    .Ordem = ordemSeccao + 2,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                }
            }.ToList()

    End Function
    ''' <summary>
    ''' Single free-text question with an empty Texto, so the section name is the only wording
    ''' attached to it here; with section order 2 it gets Ordem 3.
    ''' </summary>
    Private Shared Function Chegada_PerguntasParticipacaoDetalhada(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        Return {New QPergunta() With {
                    .ID = "3e7129dc-0230-4548-91b1-e79bdd57060f",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "",
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientadorEncaminhador
                }
            }.ToList()

    End Function

    ''' <summary>
    ''' Same shape as the previous builder, one untitled free-text question, but editable by
    ''' Orientador alone; called for section 3 it gets Ordem 4.
    ''' </summary>
    Private Shared Function Chegada_PerguntasParticipacaoDetalhadaAluno(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        Return {New QPergunta() With {
                    .ID = "96aaf657-b8e8-47d1-85c7-191d210ba3cb",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "",
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
            }
            }.ToList()

    End Function
    ''' <summary>
    ''' Returns three questions, a free-text task description followed by two multi-select attitude
    ''' questions, which get Ordem 5, 6 and 7 when called for section 4.
    ''' </summary>
    Private Shared Function Chegada_PerguntasTarefa(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        ' Both option lists end with an 'Outros' option built with the extra True argument, the
        ' same pattern as the other lists paired with ListaMultipla_Multipla_Outros.
        Dim OpcoesColaboracao = {New QOpcaoResposta("1", "Revolta", 1),
                       New QOpcaoResposta("2", "Passividade", 2),
                       New QOpcaoResposta("3", "Outros", True, 3)
                    }.ToList()

        Dim OpcoesApetencia = {New QOpcaoResposta("1", "Reconhecimento da sua importância", 1),
                       New QOpcaoResposta("2", "Desconhecimento dos conteúdos", 2),
                       New QOpcaoResposta("3", "Outros", True, 3)
                    }.ToList()

        ' The description question has no options; each attitude question takes one of the two
        ' lists above.
        Return {New QPergunta() With {
                    .ID = "9453a297-b03a-48b5-92fa-67e2f0da4e54",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Descrição da tarefa:",
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "3a690cd5-a3dd-4e1b-8d81-f227e5fdb8db",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Atitude do aluno na realização da tarefa, a nível emocional:",
                    .OpcoesDeResposta = OpcoesColaboracao,
                    .Ordem = ordemSeccao + 2,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "291ea79e-2e98-49fe-949a-d8679871275b",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Atitude do aluno na realização da tarefa, sobre o conteúdo da tarefa:",
                    .OpcoesDeResposta = OpcoesApetencia,
                    .Ordem = ordemSeccao + 3,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                }
                }.ToList()

    End Function

    ''' <summary>
    ''' Class-director notes: one untitled free-text question, the only one in the arrival
    ''' questionnaire editable by PerfisDT; with section order 5 it gets Ordem 6.
    ''' </summary>
    Private Shared Function Chegada_PerguntasObs(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)

        Return {New QPergunta() With {
                    .ID = "65ea7bbd-db63-46f2-9de0-d28a52226647",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "",
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
                    }
                }.ToList()

    End Function

    ''' <summary>
    ''' Builds the diagnosis questionnaire, a single section holding the whole student interview;
    ''' like the arrival questionnaire it is created active.
    ''' </summary>
    Public Shared Function QuestionarioDiagnostico(ordem As Integer, titulo As String) As QQuestionario
        Dim quest As New QQuestionario With {
            .ID = QuestionarioDefault.UIDDEFAULT,
            .Ordem = ordem,
            .Titulo = titulo,
            .Ativo = True
        }

        ' With only one section, Add is used instead of AddRange; the section's Ordem is 1, so its
        ' questions are numbered 2 to 13.
        quest.Seccoes.Add(New QSeccao With {
                                .Nome = "Diagnóstico/Entrevista aluno",
                                .Ordem = 1,
                                .Perguntas = Diagnostico_PerguntasEntrevistaAluno(.Nome, .Ordem)
                        })
        Return quest
    End Function

    ''' <summary>
    ''' Returns twelve questions in a fixed sequence: five mandatory yes/no questions, some followed
    ''' by optional free-text or list follow-ups, then the two cause lists and a free-text
    ''' conclusion, all editable only by Orientador.
    ''' </summary>
    Private Shared Function Diagnostico_PerguntasEntrevistaAluno(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        ' Motivos1 feeds the 'Se não' follow-up of question 3; Motivos2 and Motivos3 feed
        ' questions 6.1 and 6.2.
        Dim Motivos1 = {
                        New QOpcaoResposta("1", "não se perceciona como o autor dos factos", 1),
                        New QOpcaoResposta("2", "perceciona-se como o autor dos factos mas não lhes atribui valor", 2),
                        New QOpcaoResposta("3", "já é uma situação que lhe é habitual em contexto de sala de aula", 3),
                        New QOpcaoResposta("4", "já é uma situação habitual naquela disciplina", 4),
                        New QOpcaoResposta("5", "atribui a causa a terceiros", 5),
                        New QOpcaoResposta("6", "outras", True)
            }.ToList()

        Dim Motivos2 = {New QOpcaoResposta("1", "Conflito com os colegas", 1),
                       New QOpcaoResposta("2", "Conflito com o professor", 2),
                       New QOpcaoResposta("3", "Desinteresse pela disciplina", 3),
                       New QOpcaoResposta("4", "Desinteresse pela Escola/Curso", 4),
                       New QOpcaoResposta("5", "Desconhecimento dos conteúdos lecionados", 5),
                       New QOpcaoResposta("6", "Obrigatoriedade imposta para frequentar a Escola", 6),
                       New QOpcaoResposta("7", "Outra", True, 7)
                    }.ToList()

        Dim Motivos3 = {New QOpcaoResposta("1", "Problemas familiares", 1),
                       New QOpcaoResposta("2", "Problemas pessoais", 2),
                       New QOpcaoResposta("3", "Imaturidade", 3),
                       New QOpcaoResposta("4", "Outra", True, 4)
                    }.ToList()

        ' The yes/no options come from GetOpcoesFromTexto, so 'Sim' gets option ID '1' and 'Não'
        ' ID '2' in every such question; swapping the strings would swap those IDs.
        ' IncluirSeparador is set only on questions 1, 2 and the 'Se não' follow-up. The 'Se
        ' sim'/'Se não' follow-ups are separate optional questions, and these builders set no
        ' property tying them to the answer they refer to; only their text and adjacent Ordem
        ' relate them.
        Return {New QPergunta() With {
                    .ID = "87381610-22ee-4518-a432-ce24aeb593f0",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = True,
                    .Texto = "1 - O aluno demonstrou consciência do acontecimento que deu origem ao seu encaminhamento para o CEdu - Assume a responsabilidade:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Sim", "Não"}.ToList()),
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .IncluirSeparador = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "52aaaccc-fa8c-4770-93d0-eb201faf6abf",
                    .Seccao = nomeSeccao,
                    .Texto = "2 - O aluno reconhece a justeza da medida adotada:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Sim", "Não"}.ToList()),
                    .RespostaObrigatoria = True,
                    .Ordem = ordemSeccao + 2,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .IncluirSeparador = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "84f2ab6b-97bb-4921-8d2e-8d38aa62ae5d",
                    .Seccao = nomeSeccao,
                    .Texto = "3 - O aluno mostra-se emocionalmente afetado:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Sim", "Não"}.ToList()),
                    .RespostaObrigatoria = True,
                    .Ordem = ordemSeccao + 3,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "d3586e90-3078-42e4-9a81-05fbb1e21f85",
                    .Seccao = nomeSeccao,
                    .Texto = "Se sim:",
                    .RespostaObrigatoria = False,
                    .Ordem = ordemSeccao + 4,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "64401fbe-4f0c-4ce4-bc66-8641b3b6e67b",
                    .Seccao = nomeSeccao,
                    .Texto = "Se não:",
                    .RespostaObrigatoria = False,
                    .OpcoesDeResposta = Motivos1,
                    .Ordem = ordemSeccao + 5,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_TextoLivre_Unica,
                    .Ativo = True,
                    .IncluirSeparador = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "763d9666-7604-47d5-9aaf-cd1732d3dd6d",
                    .Seccao = nomeSeccao,
                    .Texto = "4 - O aluno identifica o impacto do seu comportamento no grupo turma:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Sim", "Não"}.ToList()),
                    .RespostaObrigatoria = True,
                    .Ordem = ordemSeccao + 6,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "0cb40e20-5345-4da8-a124-ea246dbd3c26",
                    .Seccao = nomeSeccao,
                    .Texto = "Se sim, que tipo de impacto?",
                    .RespostaObrigatoria = False,
                    .Ordem = ordemSeccao + 7,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "72990699-23e4-4a83-8c30-c9f4c00401c1",
                    .Seccao = nomeSeccao,
                    .Texto = "5 - O aluno identifica as condições necessárias para melhorar o comportamento:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Sim", "Não"}.ToList()),
                    .RespostaObrigatoria = True,
                    .Ordem = ordemSeccao + 8,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "acc9d657-eac9-4694-9210-1ed6a82ddb0a",
                    .Seccao = nomeSeccao,
                    .Texto = "Se sim, quais?",
                    .RespostaObrigatoria = False,
                    .Ordem = ordemSeccao + 9,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "fbde8cae-9af0-48a8-b2ac-4c615b882e2c",
                    .Seccao = nomeSeccao,
                    .Texto = "6.1 - Causas/Características escolares do comportamento que levou ao encaminhamento para o CEdu:",
                    .RespostaObrigatoria = False,
                    .OpcoesDeResposta = Motivos2,
                    .Ordem = ordemSeccao + 10,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "fb38e04e-a3f0-4618-9b1f-07e01dabc9a1",
                    .Seccao = nomeSeccao,
                    .Texto = "6.2 - Causas/Características pessoais do comportamento que levou ao encaminhamento para o CEdu:",
                    .RespostaObrigatoria = False,
                    .OpcoesDeResposta = Motivos3,
                    .Ordem = ordemSeccao + 11,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                },
                New QPergunta() With {
                    .ID = "7202f599-0a4f-4057-8362-0513d1345a02",
                    .Seccao = nomeSeccao,
                    .Texto = "7 - Conclusão do diagnóstico através da observação efetuada anteriormente:",
                    .RespostaObrigatoria = False,
                    .Ordem = ordemSeccao + 12,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisOrientador
                }
            }.ToList()

    End Function


    ''' <summary>
    ''' Builds the proposed-follow-up questionnaire: four sections numbered 1 to 4 created here,
    ''' then a fifth section obtained from PerguntaEditarEquipaGestao.GetSeccao.
    ''' </summary>
    Public Shared Function QuestionarioAcompanhamentoProposta(ordem As Integer, titulo As String) As QQuestionario
        ' Ativo is False here and in every builder after this one, so of the seven questionnaires
        ' only the first two start active.
        Dim quest As New QQuestionario With {
            .ID = QuestionarioDefault.UIDDEFAULT,
            .Ordem = ordem,
            .Titulo = titulo,
            .Ativo = False
        }

        ' The first three sections receive PerfisOrientador through the perfis parameter, while
        ' the class-director opinion section fixes PerfisDT inside its own builder.
        quest.Seccoes.AddRange({
                                   New QSeccao With {
                                           .Nome = "Proposta de Orientação | Acompanhamento pelo Professor Orientador",
                                           .Ordem = 1,
                                           .Perguntas = Acompanhamento_PerguntasProposta(.Nome, .Ordem, PerfisOrientador)
                           },
                              New QSeccao With {
                                           .Nome = "Proposta de horário de acompanhamento",
                                           .Ordem = 2,
                                           .Perguntas = Acompanhamento_PerguntasPropostaHorario(.Nome, .Ordem, PerfisOrientador)
                           },
                           New QSeccao With {
                                   .Nome = "Proposta de medidas",
                                   .Ordem = 3,
                                   .Perguntas = Acompanhamento_PerguntasPropostaMedidas(.Nome, .Ordem, PerfisOrientador)
                           },
                              New QSeccao With {
                                   .Nome = "Opinião do(a) respetivo(a) Diretor(a) de Turma",
                                   .Ordem = 4,
                                   .Perguntas = Acompanhamento_PerguntasPropostaDT(.Nome, .Ordem)
                           }
                           }.ToList)

        ' Added after the AddRange, so it always follows the four proposal sections in list order;
        ' its name, order and questions come entirely from GetSeccao.
        quest.Seccoes.Add(PerguntaEditarEquipaGestao.GetSeccao())

        Return quest
    End Function

    ''' <summary>
    ''' Returns a 'needs follow-up' yes/no question, a multi-select of follow-up types and a
    ''' free-text justification, all editable by whatever perfis list the caller passes. With
    ''' section order 1 they get Ordem 2, 3 and 4.
    ''' </summary>
    Private Shared Function Acompanhamento_PerguntasProposta(nomeSeccao As String, ordemSeccao As Integer, perfis As List(Of QTipoUtilizador)) As List(Of QPergunta)
        ' Nine options, IDs and orders 1 to 9, identical in content to the list in
        ' Acompanhamento_PerguntasDecisaoFinal; each builder has its own copy, so editing one does
        ' not change the other.
        Dim tipoAcompanhamento = {
                        New QOpcaoResposta("1", "APA (Apoio Pedagógico Acrescido)", 1),
                        New QOpcaoResposta("2", "Centro de Estudo", 2),
                        New QOpcaoResposta("3", "Biblioteca", 3),
                        New QOpcaoResposta("4", "SPO (Serviços de Psicologia e Orientação)", 4),
                        New QOpcaoResposta("5", "Mediação", 5),
                        New QOpcaoResposta("6", "Tutoria", 6),
                        New QOpcaoResposta("7", "RPmelhor", 7),
                        New QOpcaoResposta("8", "RP+", 8),
                        New QOpcaoResposta("9", "Outras", True, 9)
            }.ToList()

        ' A string array is passed directly; GetOpcoesFromTexto takes any IEnumerable(Of String),
        ' so this and the ToList form used elsewhere yield the same options.
        Return {New QPergunta() With {
                    .ID = "599f94f3-8464-433b-92cf-9d0094df22f2",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = True,
                    .Texto = "Necessita acompanhamento",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Sim", "Não"}),
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = perfis
                },
            New QPergunta() With {
                .ID = "2af20cff-2a1c-4eb4-b89b-2129636f028f",
                .Seccao = nomeSeccao,
                .RespostaObrigatoria = False,
                .Texto = "Se sim, que tipo de acompanhamento:",
                .OpcoesDeResposta = tipoAcompanhamento,
                .Ordem = ordemSeccao + 2,
                .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                .Ativo = True,
                .PerfisAutorizadosEdicao = perfis
            },
            New QPergunta() With {
                .ID = "1505ccdd-ce5d-4a6c-b0f3-4ed86ff9a791",
                .Seccao = nomeSeccao,
                .RespostaObrigatoria = False,
                .Texto = "Justificação",
                .Ordem = ordemSeccao + 3,
                .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                .Ativo = True,
                .PerfisAutorizadosEdicao = perfis
            }
        }.ToList()


    End Function

    ''' <summary>
    ''' One untitled free-text question for the proposed schedule; with section order 2 it gets
    ''' Ordem 3.
    ''' </summary>
    Private Shared Function Acompanhamento_PerguntasPropostaHorario(nomeSeccao As String, ordemSeccao As Integer, perfis As List(Of QTipoUtilizador)) As List(Of QPergunta)
        Return {New QPergunta() With {
                    .ID = "f913ed7a-02e9-4cc1-b065-fbe14e9ef1b7",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "",
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = perfis
                }
            }.ToList()

    End Function

    ''' <summary>
    ''' Two free-text fields, sanctioning then corrective measures, which get Ordem 4 and 5 when
    ''' called for section 3.
    ''' </summary>
    Private Shared Function Acompanhamento_PerguntasPropostaMedidas(nomeSeccao As String, ordemSeccao As Integer, perfis As List(Of QTipoUtilizador)) As List(Of QPergunta)
        Return {New QPergunta() With {
                    .ID = "a683b011-e19e-4351-83b0-51cda1ce3c92",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Disciplinares sancionatórias (indicar também o n.º de despacho da direção):",
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = perfis
            },
            New QPergunta() With {
                .ID = "41626985-1e53-4f07-ac54-32497d40ad2b",
                .Seccao = nomeSeccao,
                .RespostaObrigatoria = False,
                .Texto = "Disciplinares corretivas:",
                .Ordem = ordemSeccao + 2,
                .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                .Ativo = True,
                .PerfisAutorizadosEdicao = perfis
            }
        }.ToList()

    End Function

    ''' <summary>
    ''' Class-director opinion: a Concordo/Discordo choice whose options get IDs '1' and '2', then
    ''' an untitled free-text question, both editable only by PerfisDT. The Radio_SimNao_Outros type
    ''' is reused here with these labels instead of Sim/Não.
    ''' </summary>
    Private Shared Function Acompanhamento_PerguntasPropostaDT(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)

        Return {New QPergunta() With {
                    .ID = "a4c2d452-aaaa-4153-b201-fd2112cdcc97",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Concordo", "Discordo"}),
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
            },
            New QPergunta() With {
                .ID = "9df4595e-06eb-4501-a3c6-16389d1ecb9c",
                .Seccao = nomeSeccao,
                .RespostaObrigatoria = False,
                .Texto = "",
                .Ordem = ordemSeccao + 2,
                .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                .Ativo = True,
                .PerfisAutorizadosEdicao = PerfisDT
            }
        }.ToList()

    End Function

    ''' <summary>
    ''' Builds the follow-up decision questionnaire. Its two sections are numbered 5 and 6 rather
    ''' than starting at 1, so their questions get Ordem 6 to 8 and 7; a section from
    ''' PerguntaEditarAcompanhantes.GetSeccao is appended after them.
    ''' </summary>
    Public Shared Function QuestionarioAcompanhamento(ordem As Integer, titulo As String) As QQuestionario
        Dim quest As New QQuestionario With {
            .ID = QuestionarioDefault.UIDDEFAULT,
            .Ordem = ordem,
            .Titulo = titulo,
            .Ativo = False
        }

        quest.Seccoes.AddRange({
                                   New QSeccao With {
                                           .Nome = "Decisão final da intervenção pela equipa de gestão do CEdu",
                                           .Ordem = 5,
                                           .Perguntas = Acompanhamento_PerguntasDecisaoFinal(.Nome, .Ordem)
                                    },
                              New QSeccao With {
                                           .Nome = "Objetivos da intervenção",
                                           .Ordem = 6,
                                           .Perguntas = Acompanhamento_PerguntasObjetivos(.Nome, .Ordem)
                                       }
                               }.ToList)

        quest.Seccoes.Add(PerguntaEditarAcompanhantes.GetSeccao())

        Return quest
    End Function

    ''' <summary>
    ''' Builds the same three questions as Acompanhamento_PerguntasProposta, needs follow-up, type
    ''' of follow-up and justification, but with their own IDs and editable only by PerfisEquipa, so
    ''' answers here are kept apart from the proposal's.
    ''' </summary>
    Private Shared Function Acompanhamento_PerguntasDecisaoFinal(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        Dim tipoAcompanhamento = {
                        New QOpcaoResposta("1", "APA (Apoio Pedagógico Acrescido)", 1),
                        New QOpcaoResposta("2", "Centro de Estudo", 2),
                        New QOpcaoResposta("3", "Biblioteca", 3),
                        New QOpcaoResposta("4", "SPO (Serviços de Psicologia e Orientação)", 4),
                        New QOpcaoResposta("5", "Mediação", 5),
                        New QOpcaoResposta("6", "Tutoria", 6),
                        New QOpcaoResposta("7", "RPmelhor", 7),
                        New QOpcaoResposta("8", "RP+", 8),
                        New QOpcaoResposta("9", "Outras", True, 9)
            }.ToList()

        ' Only the yes/no question is mandatory; the type list and justification stay optional
        ' whatever the answer, as nothing in this definition makes them conditional.
        Return {New QPergunta() With {
                    .ID = "522658d4-10bf-43f6-9d71-7a7befc6c04c",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = True,
                    .Texto = "Necessita acompanhamento",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Sim", "Não"}),
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisEquipa
            },
            New QPergunta() With {
                .ID = "8010726a-30d6-4071-bf42-475113526838",
                .Seccao = nomeSeccao,
                .RespostaObrigatoria = False,
                .Texto = "Se sim, que tipo de acompanhamento:",
                .OpcoesDeResposta = tipoAcompanhamento,
                .Ordem = ordemSeccao + 2,
                .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                .Ativo = True,
                .PerfisAutorizadosEdicao = PerfisEquipa
            },
            New QPergunta() With {
                .ID = "e5a536ef-fa89-4c84-b8f8-2a85b28c223d",
                .Seccao = nomeSeccao,
                .RespostaObrigatoria = False,
                .Texto = "Justificação:",
                .Ordem = ordemSeccao + 3,
                .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                .Ativo = True,
                .PerfisAutorizadosEdicao = PerfisEquipa
            }
        }.ToList()

    End Function

    ''' <summary>
    ''' Objectives: one untitled free-text question for PerfisEquipa; with section order 6 it gets
    ''' Ordem 7.
    ''' </summary>
    Private Shared Function Acompanhamento_PerguntasObjetivos(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        Return {New QPergunta() With {
                    .ID = "9c0c17c3-d624-497f-95a2-c8c0042ccaae",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "",
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisEquipa
                }
            }.ToList()

    End Function

    ''' <summary>
    ''' Builds the records questionnaire with a single section numbered 7.
    ''' </summary>
    Public Shared Function QuestionarioAcompanhamentoRegistos(ordem As Integer, titulo As String) As QQuestionario
        Dim quest As New QQuestionario With {
            .ID = QuestionarioDefault.UIDDEFAULT,
            .Ordem = ordem,
            .Titulo = titulo,
            .Ativo = False
        }

        quest.Seccoes.AddRange({
                                   New QSeccao With {
                                           .Nome = "Registos sobre a intervenção (pelos professores envolvidos)",
                                           .Ordem = 7,
                                           .Perguntas = Acompanhamento_PerguntasRegistos(.Nome, .Ordem)
                                    }
                                   }.ToList)

        Return quest
    End Function

    ''' <summary>
    ''' Returns one table-type question editable by PerfisAcompanhante, the only question in this
    ''' form with the Tabela_UmRegistoPorUtilizador type or with RegistosDistintosPorUtilizador set;
    ''' with section order 7 it gets Ordem 8.
    ''' </summary>
    Private Shared Function Acompanhamento_PerguntasRegistos(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)

        Return {New QPergunta() With {
                    .ID = "6ca7701f-2baa-412d-a3b7-57f997ef0371",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "",
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Tabela_UmRegistoPorUtilizador,
                    .RegistosDistintosPorUtilizador = True,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisAcompanhante
                }
            }.ToList()

    End Function

    ''' <summary>
    ''' Builds the reflection questionnaire with opinion sections for the student (1), the guardian
    ''' (2) and the class director (3). The array goes to AddRange without ToList, which works
    ''' because AddRange accepts any IEnumerable.
    ''' </summary>
    Public Shared Function QuestionarioReflexao(ordem As Integer, titulo As String) As QQuestionario
        Dim quest As New QQuestionario With {
            .ID = QuestionarioDefault.UIDDEFAULT,
            .Ordem = ordem,
            .Titulo = titulo,
            .Ativo = False
        }

        quest.Seccoes.AddRange({
                                   New QSeccao With {
                                               .Nome = "1 - Parecer do aluno sobre a intervenção realizada:",
                                               .Ordem = 1,
                                               .Perguntas = Reflexao_PerguntasParecerAluno(.Nome, .Ordem)
                                    },
                                    New QSeccao With {
                                               .Nome = "2 - Parecer do Encarregado de Educação sobre a intervenção realizada:",
                                               .Ordem = 2,
                                               .Perguntas = Reflexao_PerguntasParecerEE(.Nome, .Ordem)
                                       },
                               New QSeccao With {
                                               .Nome = "3 - Parecer do Diretor de Turma:",
                                               .Ordem = 3,
                                               .Perguntas = Reflexao_PerguntasParecerDT(.Nome, .Ordem)
                                       }})

        Return quest
    End Function

    ''' <summary>
    ''' Guardian-opinion questions, all editable only by PerfisDT: a multi-select for the guardian
    ''' not attending or declining, observations, then items 2.1 to 2.4. The list is stored and
    ''' adjusted before returning, unlike the other builders that return directly.
    ''' </summary>
    Private Shared Function Reflexao_PerguntasParecerEE(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        Dim lista = {New QPergunta() With {
                    .ID = "19778b7c-a5b4-4ef1-a163-999c539ef4d7",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"O Encarregado de Educação não compareceu", "O Encarregado de Educação não quis emitir parecer"}.ToList()),
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
                },
                New QPergunta() With {
                    .ID = "ac42faeb-7e2e-4a9f-887c-806b60e0ae2f",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Observações:",
                    .Ordem = ordemSeccao + 2,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT,
                    .IncluirSeparador = True
                },
                New QPergunta() With {
                    .ID = "5b1f7c2e-8a43-4d9e-b6f0-2c7d91e4a358",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "2.1 - A intervenção foi:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Positiva", "Indiferente", "Negativa"}.ToList()),
                    .Ordem = ordemSeccao + 3,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
                },
                New QPergunta() With {
                    .ID = "2e4de9e6-7f63-485a-b2a9-6db182b53813",
                    .Seccao = nomeSeccao,
                    .Texto = "2.2 - Em termos de comportamento:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Individual", "De integração na turma", "Outro"}.ToList()),
                    .RespostaObrigatoria = False,
                    .Ordem = ordemSeccao + 4,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_TextoLivre_Unica,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
                },
                New QPergunta() With {
                    .ID = "4ebd1ee5-e804-45d3-9fce-2657d741cf8f",
                    .Seccao = nomeSeccao,
                    .Texto = "2.3 - Em termos de melhoria de aproveitamento:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Pela progressão nas classificações obtidas", "Não", "Outro"}.ToList()),
                    .RespostaObrigatoria = False,
                    .Ordem = ordemSeccao + 5,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_TextoLivre_Unica,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
                },
                New QPergunta() With {
                    .ID = "8082d785-49c4-403e-acf9-6050764f9438",
                    .Seccao = nomeSeccao,
                    .Texto = "2.4 - Observações:",
                    .RespostaObrigatoria = False,
                    .Ordem = ordemSeccao + 6,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
                }
            }.ToList()
        ' Forces a separator on the last question, 2.4 - Observações; the second question already
        ' sets one in its initializer. Last would throw on an empty list, but the array above
        ' always holds six questions.
        lista.Last.IncluirSeparador = True
        Return lista

    End Function

    ''' <summary>
    ''' Student-opinion items 1.1 to 1.4, editable by the class director or the management team; 1.2
    ''' and 1.3 are mandatory, 1.1 and 1.4 are not.
    ''' </summary>
    Private Shared Function Reflexao_PerguntasParecerAluno(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        ' The Positiva/Indiferente/Negativa labels get IDs '1' to '3' from GetOpcoesFromTexto,
        ' used with the Radio_SimNao_Outros type despite having three choices.
        Return {New QPergunta() With {
                    .ID = "d66b6f9c-b25e-49b6-83bd-7004db331752",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "1.1 - A intervenção foi:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Positiva", "Indiferente", "Negativa"}.ToList()),
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDTEquipa
                },
                New QPergunta() With {
                    .ID = "d05e3084-58a6-4d6a-91ee-1a65ec2b8f9e",
                    .Seccao = nomeSeccao,
                    .Texto = "1.2 - Em termos de comportamento:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Individual", "De integração na turma", "Outro"}.ToList()),
                    .RespostaObrigatoria = True,
                    .Ordem = ordemSeccao + 2,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_TextoLivre_Unica,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDTEquipa
                },
                New QPergunta() With {
                    .ID = "b484fe8f-0f80-4c62-a41c-b65284441524",
                    .Seccao = nomeSeccao,
                    .Texto = "1.3 - Em termos de melhoria de aproveitamento:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Pela progressão nas classificações obtidas", "Não", "Outro"}.ToList()),
                    .RespostaObrigatoria = True,
                    .Ordem = ordemSeccao + 3,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_TextoLivre_Unica,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDTEquipa
                },
                New QPergunta() With {
                    .ID = "e8762b3e-ba72-4858-9b9a-466300fbb869",
                    .Seccao = nomeSeccao,
                    .Texto = "1.4 - Observações:",
                    .RespostaObrigatoria = False,
                    .Ordem = ordemSeccao + 4,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDTEquipa
                }
            }.ToList()

    End Function

    ''' <summary>
    ''' Class-director items 3.1 to 3.3, editable only by PerfisDT; the two list questions are
    ''' mandatory and the observations are optional. With section order 3 they get Ordem 4, 5 and 6.
    ''' </summary>
    Private Shared Function Reflexao_PerguntasParecerDT(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)

        Return {
                New QPergunta() With {
                    .ID = "e8e11555-a89e-42e3-b2b6-9e4ba9f30792",
                    .Seccao = nomeSeccao,
                    .Texto = "3.1 - Em termos de comportamento:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Individual", "De integração na turma", "Outro"}.ToList()),
                    .RespostaObrigatoria = True,
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_TextoLivre_Unica,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
                },
                New QPergunta() With {
                    .ID = "17f802b8-97bb-46b3-a097-8614fdeebdd3",
                    .Seccao = nomeSeccao,
                    .Texto = "3.2 - Em termos de melhoria de aproveitamento:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Pela progressão nas classificações obtidas", "Não", "Outro"}.ToList()),
                    .RespostaObrigatoria = True,
                    .Ordem = ordemSeccao + 2,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_TextoLivre_Unica,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
                },
                New QPergunta() With {
                    .ID = "012bc5dd-a2e5-4d26-8a38-97e6ee11d99a",
                    .Seccao = nomeSeccao,
                    .Texto = "3.3 - Observações:",
                    .RespostaObrigatoria = False,
                    .Ordem = ordemSeccao + 3,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisDT
                }
            }.ToList()

    End Function

    ''' <summary>
    ''' Builds the final evaluation questionnaire with one section for the management team's
    ''' assessment.
    ''' </summary>
    Public Shared Function QuestionarioFinal(ordem As Integer, titulo As String) As QQuestionario
        Dim quest As New QQuestionario With {
            .ID = QuestionarioDefault.UIDDEFAULT,
            .Ordem = ordem,
            .Titulo = titulo,
            .Ativo = False
        }

        quest.Seccoes.AddRange({
                                   New QSeccao With {
                                           .Nome = "Avaliação final da equipa de gestão do CEdu",
                                           .Ordem = 1,
                                           .Perguntas = Reflexao_PerguntasReflexaoFinal(.Nome, .Ordem)
                                    }
                                   })

        Return quest
    End Function


    ''' <summary>
    ''' Returns a yes/no success question, two follow-ups for the Sim and Não cases, and free-text
    ''' reasons, all editable by PerfisEquipa and none mandatory.
    ''' </summary>
    Private Shared Function Reflexao_PerguntasReflexaoFinal(nomeSeccao As String, ordemSeccao As Integer) As List(Of QPergunta)
        ' Each follow-up has a one-element option list, so its only option gets ID '1'; separators
        ' are set on the success question and the Sim follow-up only.
        Return {New QPergunta() With {
                    .ID = "abe9912e-f6bb-45bb-92b4-5b2e7824fa00",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Sucesso do DAR no CEdu:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Sim", "Não"}.ToList()),
                    .Ordem = ordemSeccao + 1,
                    .TipoDeResposta = QTipoDeResposta.Radio_SimNao_Outros,
                    .IncluirSeparador = True,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisEquipa
                },
                New QPergunta() With {
                    .ID = "31e0e3d0-86ee-40ac-8911-e5907408cbdb",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Se escolheu Sim:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Dependente de acompanhamento futuro a definir"}.ToList()),
                    .Ordem = ordemSeccao + 2,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                    .IncluirSeparador = True,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisEquipa
                },
                New QPergunta() With {
                    .ID = "37b514a0-f0ac-4a84-acea-fdd78c544a2c",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Se escolheu Não:",
                    .OpcoesDeResposta = GetOpcoesFromTexto({"Encaminhamento para a Direção"}.ToList()),
                    .Ordem = ordemSeccao + 3,
                    .TipoDeResposta = QTipoDeResposta.ListaMultipla_Multipla_Outros,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisEquipa
                },
                New QPergunta() With {
                    .ID = "83feaac6-d006-4c25-a99a-aecc1206081e",
                    .Seccao = nomeSeccao,
                    .RespostaObrigatoria = False,
                    .Texto = "Motivos:",
                    .Ordem = ordemSeccao + 4,
                    .TipoDeResposta = QTipoDeResposta.Texto_LivreSimples,
                    .Ativo = True,
                    .PerfisAutorizadosEdicao = PerfisEquipa
                }
            }.ToList()

    End Function

    ''' <summary>
    ''' Turns plain labels into answer options numbered by position: each ID is the 1-based index as
    ''' a string, so 'Positiva', 'Indiferente', 'Negativa' give '1', '2', '3'. An empty sequence
    ''' returns an empty list, and duplicate labels still get distinct IDs. The two-argument
    ''' constructor is used, so no order value is passed.
    ''' </summary>
    Public Shared Function GetOpcoesFromTexto(opcoes As IEnumerable(Of String)) As List(Of QOpcaoResposta)
        Dim lista As New List(Of QOpcaoResposta)
        ' Starts at 0 and is incremented before use, so the first ID is '1'.
        Dim id As Integer = 0
        For Each opc In opcoes
            id += 1
            Dim IDstr = id.ToString
            ' Options are added in enumeration order, so position and ID agree: the option at
            ' index i has ID i + 1.
            lista.Add(New QOpcaoResposta(IDstr, opc))
        Next
        Return lista
    End Function

End Class
End Namespace
