' Builds a spreadsheet-style export of questionnaire answers, and stores, looks up and deletes
' per-process questionnaire records through OrmLite connections from DBFactory. The export takes a
' QQuestionario and turns its active, printable questions into columns in section-then-question
' order. It then loads the answer records for that questionnaire and writes one row per record,
' starting with the pupil's process number, name, school year and class. Save, GetIdRegisto,
' GetRegistos and Eliminar each open and close their own connection. The GetTextoRespostas family
' turns a question's answer list into text.
Imports SubSonic
Imports InovarDal.IdentDataConnection
Imports InovarDal.IdentOrmModel
Imports ServiceStack.OrmLite
Imports InovarDal.QuestionariosCommonObjects
Imports System.Linq.Expressions
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace DL54

    Public Class QuestionarioRespostas_Service


        ''' <summary>
        ''' Returns a DataTable with the columns Processo, Nome, Ano escolar and Turma, then one
        ''' column per selected question. Each question cell holds the record's answer values joined
        ''' by commas, or an empty string when the record has no entry for that question.
        ''' </summary>
        Public Shared Function QuestionarioToDatatableComRespostas(q As QQuestionario) As System.Data.DataTable
            Dim UtilService As New TalroZo.GLOBAL_.UtilService
            Dim Tabela As New System.Data.DataTable


            ' A question becomes a column only if it is both Ativo and DisponivelImpressoes.
            ' Sorting by section order and then question order fixes the column sequence that
            ' every row must follow.
            Dim OrdemPerguntas = (From s In q.Seccoes
                                  From p In s.Perguntas
                                  Where p.Ativo AndAlso p.DisponivelImpressoes
                                  Select New With {p.TipoDeResposta, p.OpcoesDeResposta, q.Titulo, .seccaoQuestionario = s.Nome, .pergunta = p, .ordemSeccao = s.Ordem, .ordemPergunta = p.Ordem}).OrderBy(Function(x) x.ordemSeccao).ThenBy(Function(x) x.ordemPergunta).ToList

            Tabela.Columns.Add("Processo")
            Tabela.Columns.Add("Nome")
            Tabela.Columns.Add("Ano escolar")
            Tabela.Columns.Add("Turma")

            For Each item In OrdemPerguntas.OrderBy(Function(x) x.ordemSeccao).ThenBy(Function(x) x.ordemPergunta)
                ' Column names are "section-question text". DataTable rejects duplicate column
                ' names, so a repeated name gets a number appended.
                Dim nomeColuna = item.seccaoQuestionario & "-" & item.pergunta.Texto
                ' Example: if "Geral-Idade" occurs three times, the columns become "Geral-Idade",
                ' "Geral-Idade (2)" and "Geral-Idade (3)". The counter starts again at 2 for each
                ' question.
                Dim nomeUnico = nomeColuna
                Dim n = 2
                While Tabela.Columns.Contains(nomeUnico)
                    nomeUnico = nomeColuna & " (" & n & ")"
                    n += 1
                End While
                Dim col As New System.Data.DataColumn(nomeUnico)
                Tabela.Columns.Add(col)
            Next


            'aqui iria buscar a informacao em base de dados
            Dim respostas = GetRegistos(Function(x) x.IDQuestionario = q.ID)
            ' Pupils and classes are fetched once for all respondents' IdAluno values, not once
            ' per row.
            Dim alunos = EnsinoBasico.UtilService.DaIdentAlunos(respostas.Select(Function(x) x.IdAluno))

            'Para as turmas
            Dim turmas = TurmaService.GetTurmasDosAlunos(respostas.Select(Function(x) x.IdAluno), q.AnoLetivo, q.NivelEnsino)

            For Each registo In respostas
                ' Answers are matched to OrdemPerguntas by question ID with both sides
                ' upper-cased, so key case does not matter. The left join keeps a slot for each
                ' unanswered question. Sorting by the same keys as the columns keeps each value
                ' under its own header.
                Dim Linha As New List(Of String)

                'Percorre os dados por ordem (p/ seccao, por pergunta)
                Dim RespostasOrdenadas = (From p In OrdemPerguntas
                                          Group Join re In CType(registo, QQuestionarioRespostas).Respostas On p.pergunta.ID.ToUpper Equals re.Key.ToUpper Into Group
                                          From g In Group.DefaultIfEmpty
                                          Select New With {.Pergunta = p.seccaoQuestionario & "-" & p.pergunta.Texto,
                                                           .OrdemSeccao = p.ordemSeccao,
                                                           .OrdemPergunta = p.ordemPergunta,
                                                           .Respostas = If(g.Value Is Nothing, String.Empty, String.Join(",", g.Value.Select(Function(x) x.ValorText)))}).OrderBy(Function(x) x.OrdemSeccao).ThenBy(Function(x) x.OrdemPergunta).ToList

                'informacao adicional do formulario
                Dim datarow As GalmelioDal.DALIDENT.IdentAluno = alunos(registo.IdAluno)

                ' School year and class stay empty when turmas has no entry for the pupil in the
                ' questionnaire's school year and level.
                Dim sAnoEscolar = ""
                Dim sTurma = ""

                If turmas.ContainsKey(registo.IdAluno) Then
                    Dim _turma = turmas(registo.IdAluno)
                    sAnoEscolar = _turma.AnoEscolar
                    sTurma = _turma.NomeTurma
                End If

                ' The order here must match the four fixed columns added at the top.
                Linha.AddRange(New String() {datarow.NumeroProcesso.ToString, _
                                             datarow.Nome, _
                                             sAnoEscolar, _
                                             sTurma})


                RespostasOrdenadas.ForEach(Sub(x) Linha.Add(x.Respostas))

                ' The array holds four fixed values plus one per question, which equals the column
                ' count.
                Tabela.Rows.Add(Linha.ToArray)
            Next


            Return Tabela
        End Function

        ''' <summary>
        ''' Guarda ou insere um resgito de questionario na, na base de dados
        ''' <example>
        '''  Campos do parametro 'registo' obrigatorios: Conteudo, IDQUestionario, IdProcesso, Tipo
        ''' </example>
        '''</summary>
        Public Shared Function Save(registo As DL54_QuestionarioRespostas, idProcesso As Integer, tipo As DL54_TipoQuestionario) As DL54_QuestionarioRespostas
            ' Copies the Id of an existing record with the same process and type onto the caller's
            ' record before saving it.
            Dim idRegisto = GetIdRegisto(idProcesso, tipo)

            If (idRegisto.HasValue) Then
                registo.Id = idRegisto.Value
            End If

            Return Save(registo)
        End Function

        Public Shared Function Save(registo As DL54_QuestionarioRespostas) As DL54_QuestionarioRespostas
            ' IsNew is read once, before any write, and decides between insert and update.
            Dim IsNew = registo.IsNew

            Using db = DBFactory.OpenDbConnection()

                If (IsNew) Then
                    db.Insert(registo)
                    ' The database-generated key is copied back, so the returned record carries
                    ' its new Id.
                    registo.Id = CInt(db.GetLastInsertId)

                Else

                    db.Update(registo)

                End If

            End Using

            Return registo
        End Function

        Public Shared Function GetIdRegisto(idProcesso As Integer, tipo As DL54_TipoQuestionario) As Nullable(Of Integer)
            Dim IdRegisto As Nullable(Of Integer)
            Using db = DBFactory.OpenDbConnection()

                ' Selects only the Id column of a matching row. Callers test HasValue to tell
                ' whether a record exists for that process and type.
                IdRegisto = db.GetScalar(Of DL54_QuestionarioRespostas, Nullable(Of Integer))(Function(x) x.Id, Function(x) x.IdProcesso = idProcesso AndAlso x.Tipo = tipo)

            End Using

            Return IdRegisto
        End Function

        Public Shared Function GetRegisto(idProcesso As Integer, tipo As DL54_TipoQuestionario) As DL54_QuestionarioRespostas
            ' Wraps the single type in a one-item list and returns the first match, or Nothing
            ' when there is none.
            Return GetRegistos(idProcesso, New DL54_TipoQuestionario() {tipo}.ToList).FirstOrDefault
        End Function

        Public Shared Function GetRegistos(idProcesso As Integer, tipos As List(Of DL54_TipoQuestionario)) As IEnumerable(Of DL54_QuestionarioRespostas)
            ' The enum values are converted to Integers so they can be compared with the stored
            ' Tipo inside the query expression.
            Dim idsTipos = tipos.Select(Function(t) CInt(t)).ToList()
            Return GetRegistos(Function(x) x.IdProcesso = idProcesso AndAlso idsTipos.Contains(x.Tipo))
        End Function

        Public Shared Function GetRegistos(ByVal predicate As Expression(Of Func(Of DL54_QuestionarioRespostas, Boolean))) As IEnumerable(Of DL54_QuestionarioRespostas)
            Dim Rows As IEnumerable(Of DL54_QuestionarioRespostas)

            Using db = DBFactory.OpenDbConnection()
                ' OrmLite's Where returns a filled list, so the rows stay usable after the
                ' connection is disposed.
                Rows = db.Where(predicate)
            End Using

            Return Rows
        End Function

#Region " Funcoes para questionarios "

        ''' <summary>
        ''' When the key is absent, returns a new QResposta whose ValorText is an empty string.
        ''' Otherwise returns the first answer in that key's list whose ID equals the key.
        ''' </summary>
        Private Shared Function GetResposta(Dados As Dictionary(Of String, List(Of QResposta)), id As String) As QResposta
            Dim Resposta = Dados.FirstOrDefault(Function(x) x.Key = id)

            If (Resposta.Key = Nothing) Then
                Dim novaResposta = New QResposta
                novaResposta.ValorText = ""
                Return novaResposta
            End If

            Return Resposta.Value.FirstOrDefault(Function(x) x.ID = id)
        End Function
        ''' <summary>
        ''' Returns an empty list for an absent key, otherwise the stored list instance itself.
        ''' </summary>
        Private Shared Function GetRespostas(Dados As Dictionary(Of String, List(Of QResposta)), id As String) As List(Of QResposta)
            Dim Resposta = Dados.FirstOrDefault(Function(x) x.Key = id)

            If (Resposta.Key = Nothing) Then
                Return New List(Of QResposta)
            End If

            Return Resposta.Value
        End Function



#End Region


#Region " Eliminar "

        ''' <summary>
        ''' Deletes by process and type: it looks up the record's Id first and does nothing when
        ''' none exists.
        ''' </summary>
        Private Shared Sub Eliminar(idProcesso As Integer, tipo As DL54_TipoQuestionario)
            Dim idRegisto = GetIdRegisto(idProcesso, tipo)

            If (idRegisto.HasValue) Then
                Eliminar(idRegisto.Value)
            End If
        End Sub

        Public Shared Sub Eliminar(idRegisto As Integer)
            Using db = DBFactory.OpenDbConnection()
                db.DeleteById(Of DL54_QuestionarioRespostas)(idRegisto)
            End Using
        End Sub

#End Region

        ''' <summary>
        ''' Returns an empty list when the section holds no entry for the question ID.
        ''' </summary>
        Public Shared Function GetTextoRespostas(idPergunta As String, seccao As QQuestionarioRespostas, tipoResposta As QTipoDeResposta) As List(Of String)
            If (Not seccao.Respostas.ContainsKey(idPergunta)) Then
                Return New List(Of String)
            End If

            Dim respostasSeccao = seccao.Respostas(idPergunta)
            Return GetTextoRespostas(respostasSeccao, tipoResposta)
        End Function

        Public Shared Function GetTextoRespostas(respostas As List(Of QResposta), tipoResposta As QTipoDeResposta) As List(Of String)
            ' Answers are sorted by ValorText, and free text is appended when present. For
            ' example, ValorText "Outro" with ValorTextoLivre "Natação" gives "Outro - Natação".
            Return respostas.OrderBy(Function(x) x.ValorText).Select(Function(x) x.ValorText & If(String.IsNullOrEmpty(x.ValorTextoLivre), "", " - " & x.ValorTextoLivre)).ToList()
        End Function

        Public Shared Function GetTextoRespostasToString(idPergunta As String, seccao As QQuestionarioRespostas, tipoResposta As QTipoDeResposta, Optional separador As String = ";") As String
            If (Not seccao.Respostas.ContainsKey(idPergunta)) Then
                Return String.Empty
            End If

            Dim respostasSeccao = seccao.Respostas(idPergunta)
            Return GetTextoRespostasToString(respostasSeccao, tipoResposta, separador)
        End Function

        ''' <summary>
        ''' Joins the formatted answers with the separator, ";" by default. An empty answer list
        ''' gives an empty string.
        ''' </summary>
        Public Shared Function GetTextoRespostasToString(respostas As List(Of QResposta), tipoResposta As QTipoDeResposta, Optional separador As String = ";") As String
            Dim resp = GetTextoRespostas(respostas, tipoResposta)
            Return String.Join(separador, resp)
        End Function

    End Class

End Namespace
