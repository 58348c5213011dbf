Imports InovarDal.QuestionariosCommonObjects
Imports InovarDal.DALIDENT
Imports SisoDb
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace MatriculaQuestionarios
Partial Public Class MatriculasDadosExtra_Service

#Region "Importação em folha excel"

    ''' <summary>
    ''' Builds one row per stored record of this questionnaire: four fixed student columns, then one
    ''' column per active, printable question, ordered by section order and then question order.
    ''' </summary>
    Public Shared Function QuestionarioToDatatableComRespostas(q As QQuestionario) As DataTable
        Dim utilService As New GLOBAL_.UtilService
        Dim dt As New DataTable

        'Cria as 4 colunas fixas do questionário
        dt.Columns.Add("Processo")
        dt.Columns.Add("Nome")
        dt.Columns.Add("Ano escolar")
        dt.Columns.Add("Turma")

        Dim l = (From s In q.Seccoes _
                From p In s.Perguntas _
                Where p.Ativo AndAlso p.DisponivelImpressoes _
                Select tipoResposta = p.TipoDeResposta, opcoes = p.OpcoesDeResposta, Titulo = q.Titulo, seccaoQuestionario = s.Nome, pergunta = p, ordemSeccao = s.Ordem, ordemPergunta = p.Ordem).OrderBy(Function(x) x.ordemSeccao).ThenBy(Function(x) x.ordemPergunta).ToList

        For Each r In l.OrderBy(Function(x) x.ordemSeccao).ThenBy(Function(x) x.ordemPergunta)
            ' Two questions with the same section name and text give the same column name, and
            ' DataTable rejects the second with a DuplicateNameException.
            dt.Columns.Add(New DataColumn(r.seccaoQuestionario & "-" & r.pergunta.Texto))
        Next


        Dim registos = GetRegistos(Function(x) x.IDQuestionario = q.ID)
        ' Students are looked up in bulk once, not per record.
        Dim dictstudent = EnsinoBasico.UtilService.DaIdentAlunos(registos.Select(Function(x) x.PK_Aluno))
        Dim dicTurmas = EnsinoBasico.TurmaService.GetTurmasDosAlunos(registos.Select(Function(x) x.PK_Aluno), q.AnoLetivo, q.NivelEnsino)

        For Each r In registos
            Dim values As New List(Of String)

            'ID DO PROCESSO
            values.Add(dictstudent(r.PK_Aluno).NumeroProcesso.ToString)

            'NOME DO ALUNO
            values.Add(dictstudent(r.PK_Aluno).Nome)

            'POPULA ANO E TURMA
            Dim anoEscolar As String = ""
            Dim nomeTurma As String = ""
            ' A student with no class for the questionnaire's year and level still gets a row,
            ' with blank year and class cells.
            If dicTurmas.ContainsKey(r.PK_Aluno) Then
                Dim tmp As DTOTurmas = dicTurmas(r.PK_Aluno)
                anoEscolar = tmp.AnoEscolar
                nomeTurma = tmp.NomeTurma

            End If


            values.Add(anoEscolar)
            values.Add(nomeTurma)

            ' The group join with DefaultIfEmpty yields one entry per exported question even when
            ' it has no answer, so each row has exactly as many values as there are columns. Keys
            ' are matched case-insensitively.
            Dim source = From p In l _
                        Group Join re In r.Respostas On p.pergunta.ID.ToUpper() Equals re.Key.ToUpper() _
                        Into Group _
                        From g In Group.DefaultIfEmpty _
                        Select Pergunta = p.seccaoQuestionario & "-" & p.pergunta.Texto, OrdemSeccao = p.ordemSeccao, OrdemPergunta = p.ordemPergunta, Respostas = If(g.Value IsNot Nothing, String.Join(",", g.Value.Select(Function(x) x.ValorText)), String.Empty)

            ' This must use the same ordering as the column loop, or answers land under the wrong
            ' question headers.
            For Each linha In source.OrderBy(Function(x) x.OrdemSeccao).ThenBy(Function(x) x.OrdemPergunta)
                values.Add(linha.Respostas)
            Next

            dt.Rows.Add(values.ToArray)
        Next

        Return dt

    End Function

#End Region

    ''' <summary>
    ''' Returns a list of available NivelEnsino for Dados extra
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNiveisEnsinoDisponiveis() As List(Of EnsinoBasico.NivelEnsino)
        Return {EnsinoBasico.NivelEnsino.Pre, EnsinoBasico.NivelEnsino.PriCiclo, EnsinoBasico.NivelEnsino.SegCiclo, EnsinoBasico.NivelEnsino.TerCiclo, EnsinoBasico.NivelEnsino.Secundario, EnsinoBasico.NivelEnsino.Profissional}.ToList
    End Function

    ''' <summary>
    ''' Returns if dados Extra functionality is available for the school AND the given NivelEnsino
    ''' </summary>
    ''' <param name="municipalizada">If the school is municipalizada = true</param>
    ''' <param name="nivel">The NivelEnsino to check</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UsaDadosExtra(municipalizada As Boolean, nivel As EnsinoBasico.NivelEnsino) As Boolean

        'Valida se o nivel de ensino dada esta' disponivel para dados extra
        If Not GetNiveisEnsinoDisponiveis.Any(Function(x) x = nivel) Then Return False


        'Devolve se a escola usa ou não
        Return municipalizada

    End Function

    ''' <summary>
    ''' Returns if dados Extra functionality is available for the school AND the given NivelEnsino
    ''' </summary>
    ''' <param name="nivel">The NivelEnsino to check</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UsaDadosExtra(nivel As EnsinoBasico.NivelEnsino) As Boolean

        'Valida se o nivel de ensino dada esta' disponivel para dados extra
        If Not GetNiveisEnsinoDisponiveis.Any(Function(x) x = nivel) Then Return False


        'Devolve se a escola usa ou não
        Return UsaDadosExtra()

    End Function

    ''' <summary>
    ''' Returns if the school is municipalizada (Dados extra feature is available)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UsaDadosExtra() As Boolean

        Dim escoService As New EscolaService
        Dim escola = escoService.TryGetDadosEscola(1)

        ' The feature is on only when the school record has a municipality code.
        If String.IsNullOrEmpty(escola.CodigoMunicipio) Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Saves the given registo, loading the associated id
    ''' </summary>
    ''' <param name="registo"></param>
    ''' <param name="pkAluno"></param>
    ''' <param name="anolectivo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Save(registo As MatriculaDadosExtra, pkAluno As Integer, anolectivo As Integer) As MatriculaDadosExtra

        'faz load do registo para saber o Id caso já exista
        Dim registoGuardado = GetRegisto(pkAluno, anolectivo)
        ' Copying the stored Id onto the record makes it target the existing document for this
        ' student and year.
        If registoGuardado IsNot Nothing Then registo.Id = registoGuardado.Id

        'Guardar
        Return Save(registo)

    End Function

    ''' <summary>
    ''' Saves the given registo
    ''' </summary>
    ''' <param name="registo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Save(registo As MatriculaDadosExtra) As MatriculaDadosExtra

        Dim IsNew As Boolean = registo.IsNew

        Using sess = DBSiso.GetSession

            If IsNew Then
                'Gera o id
                registo.Id = GetNextIdRegisto()

                'insere
                sess.Insert(registo)
            Else
                'update
                sess.Update(registo)
            End If

        End Using

        Return registo

    End Function

    ''' <summary>
    ''' Return registo with pkAluno and anoletivo. Returns nothing if not found
    ''' </summary>
    ''' <param name="pkAluno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRegisto(pkAluno As Integer, anoLectivo As Integer) As MatriculaDadosExtra


        ' If several records match, only the first is returned.
        Return GetRegistos(Function(x) x.PK_Aluno = pkAluno AndAlso x.AnoLetivo = anoLectivo).FirstOrDefault


    End Function

    ''' <summary>
    ''' Return registo DadosEE do aluno passado. 
    ''' Devolve registo vazio caso não exista.
    ''' </summary>
    ''' <param name="pkAluno"></param>
    ''' <param name="anoLectivo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRegistoDadosEE(pkAluno As Integer, anoLectivo As Integer) As MatriculaDadosEncEdu
        Using sess = DBSiso.GetSession

            Dim r As New MatriculaDadosEncEdu
            Dim dados = GetRegisto(pkAluno, anoLectivo)
            ' With no stored record, the caller gets an object with every field left unset, not
            ' empty strings.
            If dados Is Nothing Then Return r

            Dim cp = GetResposta(dados.Respostas, DefaultPerguntas.PerguntaEECodPostal.ID)
            Dim cpsede = GetResposta(dados.Respostas, DefaultPerguntas.PerguntaEECodPostalTrabalho.ID)
            Dim morada = GetResposta(dados.Respostas, DefaultPerguntas.PerguntaEEMorada.ID)
            Dim moradaTrabalho = GetResposta(dados.Respostas, DefaultPerguntas.PerguntaEEMoradaTrabalho.ID)


            ' A missing answer becomes an empty string, so these fields are never Nothing.
            r.CodPostal = If(cp Is Nothing, "", cp.ValorText)
            r.CodPostalTrabalho = If(cpsede Is Nothing, "", cpsede.ValorText)
            r.Morada = If(morada Is Nothing, "", morada.ValorText)
            r.MoradaTrabalho = If(moradaTrabalho Is Nothing, "", moradaTrabalho.ValorText)

            Return r

        End Using


    End Function

    Public Shared Function GetRegistoDadosEE(pksAlunos As List(Of Integer), anoLectivo As Integer) As Dictionary(Of Integer, MatriculaDadosEncEdu)
        Using sess = DBSiso.GetSession

            Dim registos = GetRegisto(pksAlunos, anoLectivo)
            Dim RD As New Dictionary(Of Integer, MatriculaDadosEncEdu)

            For Each dados In registos
                Dim r As New MatriculaDadosEncEdu

                ' Only students with a returned record get an entry, so callers should check
                ' ContainsKey before reading.
                If dados Is Nothing Then Continue For

                Dim cp = GetResposta(dados.Respostas, DefaultPerguntas.PerguntaEECodPostal.ID)
                Dim cpsede = GetResposta(dados.Respostas, DefaultPerguntas.PerguntaEECodPostalTrabalho.ID)
                Dim morada = GetResposta(dados.Respostas, DefaultPerguntas.PerguntaEEMorada.ID)
                Dim moradaTrabalho = GetResposta(dados.Respostas, DefaultPerguntas.PerguntaEEMoradaTrabalho.ID)


                r.CodPostal = If(cp Is Nothing, "", cp.ValorText)
                r.CodPostalTrabalho = If(cpsede Is Nothing, "", cpsede.ValorText)
                r.Morada = If(morada Is Nothing, "", morada.ValorText)
                r.MoradaTrabalho = If(moradaTrabalho Is Nothing, "", moradaTrabalho.ValorText)

                ' The indexer overwrites, so a later record for the same student replaces an
                ' earlier one.
                RD(dados.PK_Aluno) = r
            Next

            Return RD

        End Using


    End Function

    Public Shared Function GetRegistos(predicate As Func(Of MatriculaDadosExtra, Boolean)) As IEnumerable(Of MatriculaDadosExtra)

        Using sess = DBSiso.GetSession
            ' ToList runs the query while the session is still open. The predicate then filters
            ' the loaded documents in memory, so the result can be enumerated after the session
            ' closes.
            Return (From x In sess.Query(Of MatriculaDadosExtra).ToList() Where predicate(x) Select x)

        End Using

    End Function

    Public Shared Function GetNextIdRegisto() As Integer
        Using sess = DBSiso.GetSession
            Dim lista = (From x In sess.Query(Of MatriculaDadosExtra).ToList Select x).ToList

            'GARANTIR MAIOR QUE ZERO. SE LISTA VAZIA OU ERRO PARA PROCESSAMENTO MAX RETORNAR 1
            If lista Is Nothing Or lista.Count = 0 Then Return 1

            ' Next id is the largest stored id plus one, e.g. ids 3 and 7 give 8. With no records
            ' it is 1.
            Return lista.Max(Function(x) x.Id) + 1


        End Using

    End Function

    Private Shared Function GetResposta(Dados As Dictionary(Of String, List(Of QResposta)), id As String) As QResposta
        ' Returns a blank answer when the question has no entry. Otherwise it returns the answer
        ' whose ID equals the question id, or Nothing if none does.
        Dim r = (From re In Dados Where re.Key = id).FirstOrDefault
        If r.Key = Nothing Then Return New QResposta With {.ValorText = ""}


        Return (From re In r.Value Where re.ID = id).FirstOrDefault

    End Function
    Private Shared Function GetRespostas(Dados As Dictionary(Of String, List(Of QResposta)), id As String) As List(Of QResposta)
        Dim r = (From re In Dados Where re.Key = id).FirstOrDefault
        ' A question with no entry gives an empty list, not Nothing.
        If r.Key = Nothing Then Return New List(Of QResposta)

        Return r.Value

    End Function

    Public Shared Sub Eliminar(pkAluno As Integer, anoLectivo As Integer)

        'faz load do registo pelo pkAluno e pelo anoLectivo
        Dim l = GetRegisto(pkAluno, anoLectivo)
        ' Does nothing when the student has no record for that year.
        If l IsNot Nothing Then Eliminar(l.Id)

    End Sub

    Public Shared Sub Eliminar(idRegisto As Integer)

        Using sess = DBSiso.GetSession
            sess.DeleteById(Of MatriculaDadosExtra)(idRegisto)

        End Using

    End Sub

    Public Shared Function PerguntaJaRespondinda(idQuestionario As String, anoLectivo As Integer, idPergunta As String) As Boolean

        Using sess = DBSiso.GetSession
            ' True if any record of this questionnaire and year has an entry for the question.
            ' Here the key must match exactly, including case.
            Dim ListaRegistos = (From x In sess.Query(Of MatriculaDadosExtra).ToList()
                                 Where x.IDQuestionario = idQuestionario AndAlso x.AnoLetivo = anoLectivo AndAlso _
                                 x.Respostas.Any(Function(re) re.Key = idPergunta)).Any

            Return ListaRegistos

        End Using

    End Function

    Public Shared Function GetTextoRespostas(idPergunta As String, seccao As QQuestionarioRespostas, tipoResposta As QTipoDeResposta, Optional separador As String = ";") As String
        ' A question with no entry in the section gives an empty string.
        Return If(Not seccao.Respostas.ContainsKey(idPergunta), String.Empty, GetTextoRespostas(seccao.Respostas.Item(idPergunta), tipoResposta, separador))
    End Function

    Public Shared Function GetTextoRespostas(respostas As List(Of QResposta), tipoResposta As QTipoDeResposta, Optional separador As String = ";") As String
        Dim resultado = String.Empty

        ' Answers are sorted by value, and free text is appended after " - ". For example, "B" and
        ' "A" with free text "x" give "A - x;B".
        resultado = String.Join(separador, respostas.OrderBy(Function(x) x.ValorText).Select(Function(x) x.ValorText & If(String.IsNullOrEmpty(x.ValorTextoLivre), "", " - " & x.ValorTextoLivre)))

        Return resultado

    End Function

End Class
End Namespace
