' Answers chat questions about school data by matching keywords in the request message and
' building a ChatResponse with text, chart data, table rows and follow-up suggestions from the
' WareHouse object. ProcessarPergunta lowercases the message, tests keyword groups in a fixed
' order and hands off to one Responder method per topic; the first matching group wins. Each
' responder reads the shared _wh fields and uses the shared helpers to pick a school period and
' format percentages. ObterContexto builds a summary for the frontend, and the generic reply
' reuses it.
Imports DW
Imports DW.Chat
Imports DW.Entities

''' <summary>
''' Serviço de chat que responde a perguntas sobre o DataWarehouse usando
''' lógica determinística sobre o objecto WareHouse, sem API externa LLM.
''' Devolve respostas com texto, dados de gráficos e tabelas.
''' </summary>
Public Class DataWareHouseChatService

    ''' <summary>
    ''' Source of every figure in every reply; none of the responder methods check it for Nothing,
    ''' only ObterContexto does.
    ''' </summary>
    Private ReadOnly _wh As WareHouse
    ''' <summary>
    ''' Holds the user's message, which ProcessarPergunta reads.
    ''' </summary>
    Private ReadOnly _request As ChatRequest

    ''' <summary>
    ''' Both values are kept for the life of the instance, so one service instance answers one
    ''' request.
    ''' </summary>
    Public Sub New(wh As WareHouse, request As ChatRequest)
        _wh = wh
        _request = request
    End Sub

#Region " API Pública "

    ''' <summary>
    ''' Processa a pergunta do utilizador e devolve uma resposta estruturada.
    ''' </summary>
    Public Function ProcessarPergunta() As ChatResponse
        ' Lowercasing lets the lowercase keywords below match any capitalisation; accents are
        ' kept, so the keyword lists spell both accented and unaccented forms.
        Dim pergunta = _request.Mensagem.ToLowerInvariant().Trim()

        ' The order of these tests sets precedence: "Exportar médias por turma em Excel" goes to
        ' export, not averages, and "Quantos alunos têm negativas no 1.º período?" goes to
        ' negatives before the "quantos"/"aluno" group is reached.
        Try
            ' Pedidos de exportação
            If ContémPalavras(pergunta, "export", "relatorio", "relatório", "excel", "pdf", "descarreg") Then
                Return ResponderExportacao(pergunta)
            End If

            ' Pedidos de gráfico explícito
            If ContémPalavras(pergunta, "grafico", "gráfico", "chart", "visual") Then
                Return ResponderGrafico(pergunta)
            End If

            ' Pedidos de tabela explícito
            If ContémPalavras(pergunta, "tabela", "lista", "listar", "mostrar todos") Then
                Return ResponderTabela(pergunta)
            End If

            ' Perguntas sobre negativas
            If ContémPalavras(pergunta, "negativ", "reprov") Then
                Return ResponderNegativas(pergunta)
            End If

            ' Perguntas sobre médias / aproveitamento
            If ContémPalavras(pergunta, "media", "média", "aproveitamento") Then
                Return ResponderMedias(pergunta)
            End If

            ' Perguntas sobre faltas
            If ContémPalavras(pergunta, "falta", "ausência", "ausencia", "absentismo") Then
                Return ResponderFaltas(pergunta)
            End If

            ' Perguntas sobre alunos / totais
            If ContémPalavras(pergunta, "aluno", "alunos", "quantos", "total") Then
                Return ResponderTotais(pergunta)
            End If

            ' Perguntas sobre turmas
            If ContémPalavras(pergunta, "turma", "turmas", "classe") Then
                Return ResponderTurmas(pergunta)
            End If

            ' Perguntas sobre disciplinas
            If ContémPalavras(pergunta, "disciplina", "disciplinas", "cadeira") Then
                Return ResponderDisciplinas(pergunta)
            End If

            ' Resposta genérica com sugestões
            Return ResponderGenerica(pergunta)
        Catch ex As Exception
            ' Any exception raised while building a reply becomes an error response carrying the
            ' exception message, instead of propagating to the caller.
            Return New ChatResponse With {
                .Tipo = ChatResponseType.Erro,
                .Erro = "Ocorreu um erro ao processar a sua pergunta: " & ex.Message
            }
        End Try
    End Function

    ''' <summary>
    ''' Devolve um resumo do contexto disponível para o frontend.
    ''' </summary>
    Public Function ObterContexto() As ChatContexto
        Dim contexto As New ChatContexto()

        If _wh Is Nothing Then Return contexto

        contexto.AnoLetivo = If(_wh.Year IsNot Nothing, _wh.Year.Year, 0)
        ' Counts distinct student IDs among students with a Matricula, so an ID listed twice is
        ' counted once; the topic replies use the raw Students count instead.
        contexto.TotalAlunos = If(_wh.Students IsNot Nothing, _wh.Students.Where(Function(s) s IsNot Nothing AndAlso s.Matricula IsNot Nothing).Select(Function(s) s.ID).Distinct().Count(), 0)
        contexto.TotalTurmas = If(_wh.Turmas IsNot Nothing, _wh.Turmas.Count, 0)

        Dim disciplinas = _wh.GetDisciplinesRegular()
        ' A Nothing result from the warehouse gives an empty list rather than failing the whole
        ' context.
        contexto.Disciplinas = If(disciplinas Is Nothing, New List(Of String), disciplinas.Select(Function(x) x.Nome).ToList)

        Dim classes = _wh.GetClasses()
        contexto.Turmas = If(classes Is Nothing, New List(Of String), classes.Select(Function(x) x.Nome).ToList())

        ' The period list is fixed and does not depend on the warehouse data.
        contexto.PeriodosDisponiveis = New List(Of String) From {"1.º Período", "2.º Período", "3.º Período"}

        Return contexto
    End Function

#End Region

#Region " Respostas por Tema "

    ''' <summary>
    ''' Period comes from the wording (default first period); the total counts every entry in
    ''' Students, and the "without" figure is the remainder. Example: 120 students with 30 flagged
    ''' gives 30 (25.0%) and 90 (75.0%).
    ''' </summary>
    Private Function ResponderNegativas(pergunta As String) As ChatResponse
        Dim periodo = DetectarPeriodo(pergunta)
        Dim alunosComNeg = _wh.Students.Where(Function(s) s.ComNegativas(periodo)).ToList()
        Dim totalAlunos = _wh.Students.Count
        Dim totalComNeg = alunosComNeg.Count
        Dim totalSemNeg = totalAlunos - totalComNeg

        Dim response As New ChatResponse With {.Tipo = ChatResponseType.Grafico}
        response.TextoResposta = $"No {NomePeriodo(periodo)}, de {totalAlunos} alunos avaliados, " &
                                 $"{totalComNeg} ({Pct(totalComNeg, totalAlunos)}%) têm pelo menos uma negativa e " &
                                 $"{totalSemNeg} ({Pct(totalSemNeg, totalAlunos)}%) não têm negativas."

        ' Gráfico circular
        response.DadosGrafico = New ChatGrafico With {
            .Titulo = $"Alunos com/sem negativas – {NomePeriodo(periodo)}",
            .TipoGrafico = ChatGraficoTipo.Donut,
            .Labels = New List(Of String) From {"Com negativas", "Sem negativas"}
        }
        ' One dataset whose two values line up by index with the two labels above.
        response.DadosGrafico.Datasets.Add(New ChatGraficoDataset With {
            .Nome = "Alunos",
            .Dados = New List(Of Double) From {totalComNeg, totalSemNeg},
            .Cor = "#E74C3C"
        })

        response.Sugestoes = New List(Of String) From {
            $"Quais as disciplinas com mais negativas?",
            $"Mostrar tabela de alunos com negativas por turma",
            "Exportar lista de alunos com negativas"
        }

        Return response
    End Function

    ''' <summary>
    ''' Only students with at least one rate for the period and a positive average enter the mean.
    ''' Example: averages 12, 14 and 0 give (12 + 14) / 2 = 13.00. DefaultIfEmpty(0) keeps Average
    ''' from throwing when no student qualifies, so the reply then reads 0.00.
    ''' </summary>
    Private Function ResponderMedias(pergunta As String) As ChatResponse
        Dim periodo = DetectarPeriodo(pergunta)
        Dim mediaGeral = _wh.Students.Where(Function(s) s.RatesToDoubleArray(periodo, True).Any()) _
                           .Select(Function(s) s.MediaAluno(periodo)) _
                           .Where(Function(m) m > 0) _
                           .DefaultIfEmpty(0).Average()

        Dim response As New ChatResponse With {.Tipo = ChatResponseType.Grafico}
        response.TextoResposta = $"A média geral do agrupamento no {NomePeriodo(periodo)} é {mediaGeral:0.00} valores."

        ' Médias por turma (primeiras 10)
        Dim classes = _wh.GetClasses().Take(10).ToList()
        Dim labelsList As New List(Of String)
        Dim valuesList As New List(Of Double)
        ' Each chart bar repeats the overall rule for the students whose Matricula points at that
        ' class; a class with no qualifying students shows 0.
        For Each c In classes
            Dim studentsInClass = _wh.Students.Where(Function(s) s.Matricula IsNot Nothing AndAlso s.Matricula.IDClasse = c.ID)
            Dim avg = studentsInClass.Where(Function(s) s.RatesToDoubleArray(periodo, True).Any()) _
                        .Select(Function(s) s.MediaAluno(periodo)) _
                        .Where(Function(m) m > 0) _
                        .DefaultIfEmpty(0).Average()
            labelsList.Add(c.Nome)
            ' Chart values are rounded to two decimals, matching the 0.00 format used in the text.
            valuesList.Add(Math.Round(avg, 2))
        Next

        response.DadosGrafico = New ChatGrafico With {
            .Titulo = $"Médias por Turma – {NomePeriodo(periodo)}",
            .TipoGrafico = ChatGraficoTipo.Barra,
            .Labels = labelsList
        }
        response.DadosGrafico.Datasets.Add(New ChatGraficoDataset With {
            .Nome = "Média",
            .Dados = valuesList,
            .Cor = "#3498DB"
        })

        response.Sugestoes = New List(Of String) From {
            "Qual a turma com melhor média?",
            $"Média por disciplina",
            "Exportar médias por turma em Excel"
        }

        Return response
    End Function

    ''' <summary>
    ''' Unjustified and justified absences are counted separately by passing a one-element type
    ''' array to ContaFaltas, filtered by the names of the regular disciplines and the warehouse
    ''' year.
    ''' </summary>
    Private Function ResponderFaltas(pergunta As String) As ChatResponse
        Dim periodo = DetectarPeriodo(pergunta)
        Dim totalFaltas = 0
        Dim totalJustificadas = 0

        Dim absencetypes = New AbsenceTypeEnum() {AbsenceTypeEnum.Injustificada}
        Dim absenceJusttypes = New AbsenceTypeEnum() {AbsenceTypeEnum.Justificada}
        Dim currentYear = _wh.Year
        Dim disciplines = _wh.GetDisciplinesRegular().Select(Function(d) d.Nome).ToArray()

        ' Overall totals run over every student, including those without a Matricula, so they can
        ' exceed the sum of the per-class bars.
        For Each s In _wh.Students
            totalFaltas += s.ContaFaltas(periodo, absencetypes, disciplines, currentYear, False)
            totalJustificadas += s.ContaFaltas(periodo, absenceJusttypes, disciplines, currentYear, False)
        Next

        Dim response As New ChatResponse With {.Tipo = ChatResponseType.Grafico}
        response.TextoResposta = $"No {NomePeriodo(periodo)} o total de faltas injustificadas foi de {totalFaltas} e justificadas {totalJustificadas}."

        ' Distribuição por turma
        Dim classes = _wh.GetClasses().Take(10).ToList()
        Dim labelsList As New List(Of String)
        Dim injustList As New List(Of Double)
        Dim justifList As New List(Of Double)
        For Each c In classes
            ' ToList fixes the class roster once, since it is walked twice below, once per absence
            ' type.
            Dim studentsInClass = _wh.Students.Where(Function(s) s.Matricula IsNot Nothing AndAlso s.Matricula.IDClasse = c.ID).ToList()
            Dim injust = 0
            For Each s In studentsInClass
                injust += s.ContaFaltas(periodo, absencetypes, disciplines, currentYear, False)
            Next
            Dim just = 0
            For Each s In studentsInClass
                just += s.ContaFaltas(periodo, absenceJusttypes, disciplines, currentYear, False)
            Next
            ' The three lists grow together, so index i in each dataset refers to label i.
            labelsList.Add(c.Nome)
            injustList.Add(injust)
            justifList.Add(just)
        Next

        response.DadosGrafico = New ChatGrafico With {
            .Titulo = "Faltas por Turma",
            .TipoGrafico = ChatGraficoTipo.Barra,
            .Labels = labelsList
        }
        response.DadosGrafico.Datasets.Add(New ChatGraficoDataset With {
            .Nome = "Injustificadas",
            .Dados = injustList,
            .Cor = "#E74C3C"
        })
        response.DadosGrafico.Datasets.Add(New ChatGraficoDataset With {
            .Nome = "Justificadas",
            .Dados = justifList,
            .Cor = "#F39C12"
        })

        response.Sugestoes = New List(Of String) From {
            "Turmas com mais faltas injustificadas",
            "Exportar relatorio de faltas"
        }

        Return response
    End Function

    ''' <summary>
    ''' Counts only the two listed genders; a student with any other Sexo value stays in the total
    ''' but in neither slice, so the two percentages can add up to less than 100.
    ''' </summary>
    Private Function ResponderTotais(pergunta As String) As ChatResponse
        Dim total = _wh.Students.Count
        Dim masc = _wh.Students.Where(Function(s) s.Sexo = GenderEnum.Masculino).Count
        Dim fem = _wh.Students.Where(Function(s) s.Sexo = GenderEnum.Feminino).Count

        Dim response As New ChatResponse With {.Tipo = ChatResponseType.Grafico}
        response.TextoResposta = $"O agrupamento tem {total} alunos matriculados: " &
                                 $"{masc} rapazes ({Pct(masc, total)}%) e " &
                                 $"{fem} raparigas ({Pct(fem, total)}%)."

        response.DadosGrafico = New ChatGrafico With {
            .Titulo = "Distribuição por Género",
            .TipoGrafico = ChatGraficoTipo.Pie,
            .Labels = New List(Of String) From {"Rapazes", "Raparigas"}
        }
        response.DadosGrafico.Datasets.Add(New ChatGraficoDataset With {
            .Nome = "Alunos",
            .Dados = New List(Of Double) From {masc, fem},
            .Cor = "#3498DB"
        })

        response.Sugestoes = New List(Of String) From {
            "Total por turma",
            "Total por ano de escolaridade",
            "Exportar listagem geral"
        }

        Return response
    End Function

    Private Function ResponderTurmas(pergunta As String) As ChatResponse
        Dim turmas = _wh.GetClasses()
        Dim response As New ChatResponse With {.Tipo = ChatResponseType.Tabela}
        ' Unlike ResponderMedias and ResponderFaltas, this table lists every class, not only the
        ' first ten.
        response.TextoResposta = $"O agrupamento tem {turmas.Count} turmas."

        Dim tabela As New ChatTabela With {
            .Titulo = "Turmas do Agrupamento",
            .Colunas = New List(Of ChatTabelaColuna) From {
                New ChatTabelaColuna With {.Nome = "Turma", .Chave = "turma"},
                New ChatTabelaColuna With {.Nome = "Ano", .Chave = "ano"},
                New ChatTabelaColuna With {.Nome = "Nº Alunos", .Chave = "alunos", .Alinhamento = "right"},
                New ChatTabelaColuna With {.Nome = "Escola", .Chave = "escola"}
            }
        }

        For Each t In turmas
            Dim qtdAlunos = _wh.Students.Where(Function(s) s.Matricula IsNot Nothing AndAlso s.Matricula.IDClasse = t.ID).Count
            ' Each row's dictionary keys must equal the column Chave values above, or the frontend
            ' cannot place the cell.
            tabela.Linhas.Add(New Dictionary(Of String, String) From {
                {"turma", t.Nome},
                {"ano", t.Level.NomeReduzido},
                {"alunos", qtdAlunos.ToString()},
                {"escola", t.Escola}
            })
        Next
        ' TotalLinhas equals the number of rows added, because one row is added per class.
        tabela.TotalLinhas = turmas.Count
        response.DadosTabela = tabela

        response.Sugestoes = New List(Of String) From {
            "Média por turma",
            "Faltas por turma",
            "Exportar lista de turmas"
        }

        Return response
    End Function

    Private Function ResponderDisciplinas(pergunta As String) As ChatResponse
        Dim disciplinas = _wh.GetDisciplinesRegular()
        ' Typed as multi-element, but only text and a table are filled in, and no suggestions are
        ' set.
        Dim response As New ChatResponse With {.Tipo = ChatResponseType.MultiElemento}
        response.TextoResposta = $"Existem {disciplinas.Count} disciplinas no agrupamento."

        Dim tabela As New ChatTabela With {
            .Titulo = "Disciplinas",
            .Colunas = New List(Of ChatTabelaColuna) From {
                New ChatTabelaColuna With {.Nome = "Disciplina", .Chave = "nome"},
                New ChatTabelaColuna With {.Nome = "Sigla", .Chave = "sigla"}
            }
        }

        For Each d In disciplinas
            tabela.Linhas.Add(New Dictionary(Of String, String) From {
                {"nome", d.Nome},
                {"sigla", d.Sigla}
            })
        Next
        tabela.TotalLinhas = disciplinas.Count
        response.DadosTabela = tabela

        Return response
    End Function

    ''' <summary>
    ''' Produces no file; it only replies with guidance text and example export phrases, whatever
    ''' the wording.
    ''' </summary>
    Private Function ResponderExportacao(pergunta As String) As ChatResponse
        Return New ChatResponse With {
            .Tipo = ChatResponseType.Texto,
            .TextoResposta = "Para exportar um relatório, especifique o tipo: médias, faltas, negativas, turmas. Ex: 'Exportar médias por turma em Excel'",
            .Sugestoes = New List(Of String) From {
                "Exportar médias por turma em Excel",
                "Exportar lista de alunos com negativas",
                "Exportar relatório de faltas"
            }
        }
    End Function

    ''' <summary>
    ''' A chart request with no more specific topic always gets the negatives chart, with the period
    ''' still read from the wording.
    ''' </summary>
    Private Function ResponderGrafico(pergunta As String) As ChatResponse
        ' Por defeito gráfico de negativas
        Return ResponderNegativas(pergunta)
    End Function

    Private Function ResponderTabela(pergunta As String) As ChatResponse
        ' Por defeito tabela de turmas
        Return ResponderTurmas(pergunta)
    End Function

    ''' <summary>
    ''' Reuses ObterContexto, so a missing Year shows as 0; for a Year value N the school year reads
    ''' N/N+1.
    ''' </summary>
    Private Function ResponderGenerica(pergunta As String) As ChatResponse
        Dim contexto = ObterContexto()
        Dim response As New ChatResponse With {.Tipo = ChatResponseType.Texto}
        response.TextoResposta = "Posso ajudá-lo com informações do DataWarehouse do agrupamento " &
                                 $"(ano letivo {contexto.AnoLetivo}/{contexto.AnoLetivo + 1}, {contexto.TotalAlunos} alunos, {contexto.TotalTurmas} turmas). " &
                                 "O que pretende saber?"
        response.Sugestoes = New List(Of String) From {
            "Quantos alunos tem o agrupamento?",
            "Quantos alunos têm negativas no 1.º período?",
            "Qual a média geral no 2.º período?",
            "Mostrar faltas por turma",
            "Exportar médias em Excel"
        }
        Return response
    End Function

#End Region

#Region " Auxiliares "

    ''' <summary>
    ''' Plain substring test, so "aluno" also matches "alunos" and a keyword inside a longer word
    ''' counts as a hit; it is case-sensitive, which is why callers pass the lowercased message.
    ''' </summary>
    Private Shared Function ContémPalavras(texto As String, ParamArray palavras As String()) As Boolean
        Return palavras.Any(Function(p) texto.Contains(p))
    End Function

    ''' <summary>
    ''' The second period is tested first, so a message naming both the second and the third period
    ''' resolves to the second; text naming neither falls back to the first period.
    ''' </summary>
    Private Shared Function DetectarPeriodo(pergunta As String) As PeriodsEnum
        If ContémPalavras(pergunta, "2.º", "2º", "2o", "segundo") Then Return PeriodsEnum.P2
        If ContémPalavras(pergunta, "3.º", "3º", "3o", "terceiro") Then Return PeriodsEnum.P3
        Return PeriodsEnum.P1
    End Function

    ''' <summary>
    ''' Any value other than P2 or P3 is labelled as the first period, matching the default in
    ''' DetectarPeriodo.
    ''' </summary>
    Private Shared Function NomePeriodo(p As PeriodsEnum) As String
        Select Case p
            Case PeriodsEnum.P2 : Return "2.º Período"
            Case PeriodsEnum.P3 : Return "3.º Período"
            Case Else : Return "1.º Período"
        End Select
    End Function

    ''' <summary>
    ''' A zero total returns "0" to avoid dividing by zero; otherwise the result has one decimal,
    ''' e.g. 1 of 3 gives 33.333, shown as "33.3".
    ''' </summary>
    Private Shared Function Pct(valor As Integer, total As Integer) As String
        If total = 0 Then Return "0"
        Return Math.Round(valor * 100.0 / total, 1).ToString("0.0")
    End Function

#End Region

End Class
