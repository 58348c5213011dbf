' Reads and writes per-student proposed marks for one class and subject, kept through the V3
' assessment API under the fixed ACTIVIDADE identifier. Reading runs a SQL query that joins
' enrolments to their subject lines and offerings. For each result row it builds one entry per
' evaluation moment configured for the class, pairing the proposed mark with the mark held under a
' second fixed activity. Writing loads the existing proposal records once, then updates the
' matching record or creates one per input, and saves each. BuildDisciplinaFilter's JSON is the
' shared key that ties reads, writes and exports to the same records.
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.UtilService
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Avaliacoes
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports ServiceStack.Text
Imports ServiceStack

Namespace Mexico.Avaliacao
    Public Class Proposta
        Implements IProposta
        ''' <summary>
        ''' Every read filter, export and newly created record uses this identifier, so changing it
        ''' makes existing proposals invisible to this class.
        ''' </summary>
        Friend Const ACTIVIDADE As String = "2174BBB4-35F7-4A06-A99D-C896D936214A"

        ''' <summary>
        ''' Walks from the offering turn to its curricular offering and then to its matrix, to get
        ''' the class, subject, option group and turn number for the main overload.
        ''' </summary>
        Public Function GetPropostaDisciplina(ofertaTurnoId As Integer) As List(Of AlunoPropostas) Implements IProposta.GetPropostaDisciplina
            Dim ot As New DALENSINOBASICO.OfertaTurno(ofertaTurnoId)
            Dim oc As New DALENSINOBASICO.OfertaCurricular(ot.Fk_OfertaCurricular)
            Dim mc As New DALENSINOBASICO.MatrizCurricular(oc.Fk_MatrizCurricular)
            Return GetPropostaDisciplina(oc.Fk_Turma, mc.Fk_Disciplina, mc.Fk_GrupoOpcaoDisciplinar, ot.Numero)
        End Function

        ''' <summary>
        ''' DISTINCT applies to all seven selected columns, so one enrolment with several matching
        ''' subject lines whose situation or date differ yields several entries in the result.
        ''' </summary>
        Public Function GetPropostaDisciplina(turmaId As Integer, disciplinaId As Integer, grupoOpcaoId As Integer, turno As Integer) As List(Of AlunoPropostas) Implements IProposta.GetPropostaDisciplina
            Dim alunosPropostas As New List(Of AlunoPropostas)

            Dim SQL As String = DB.Select(
                "DISTINCT " & Matricula.Pk_MatriculaColumn.QualifiedName & " MatriculaId",
                Matricula.Fk_AlunoColumn.QualifiedName & " AlunoId",
                Matricula.NumeroOrdemTurmaColumn.QualifiedName & " Ordem",
                Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " SituacaoId",
                Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & " DataSituacao",
                LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " SituacaoDisciplinaId",
                LinhaMatricula.DataSituacaoColumn.QualifiedName & " DataSituacaoDisciplina").From(Matricula.Schema).
             InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                 InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                  InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                   BuildSqlStatement

            ' All four conditions must hold, and turno is compared with the turn's Numero, not
            ' with its key.
            SQL += " Where " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & turmaId & " And " & _
             MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & disciplinaId & " And " & _
             MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " = " & grupoOpcaoId & " And " & _
             OfertaTurno.NumeroColumn.QualifiedName & " = " & turno

            Using matriculas = MilaLia.Core.SQL.Q(BdItem.EnsinoBasico, SQL)
                Dim dadoExtraService = New DadosExtraTurmaService
                ' Reads pass an empty first argument to the API, whereas the write path passes
                ' BuildBySubSonic(user, ip, 50).
                Dim avaliacao As New V3.API("", AppItem.InovarAlunos)
                ' Each student's Propostas list gets one entry per interval, in this order, even
                ' where no record exists; with no intervals every list is empty.
                Dim moments = dadoExtraService.Get(Of DataStructRegular.ConfigTurmaAvaliacao)(turmaId).Intervalos
                ' Fetched once for the class and subject, then filtered in memory for each student
                ' and moment.
                Dim avaliacoes = avaliacao.ListarAvaliacoesDaTurmaEDisciplina(turmaId, BuildDisciplinaFilter(disciplinaId, grupoOpcaoId))

                'Limitar custos - Obter informação apenas uma vez
                Dim alunos = UtilService.DaIdentAlunos(DataTables.Distinct(matriculas, "AlunoId"))
                ' Enrolment and subject-line situation ids are merged into one lookup, so both
                ' abbreviations below come from the same dictionary.
                Dim situacoes = UtilService.HashSituacao(CType(DataTables.Distinct(matriculas, "SituacaoId"), IEnumerable(Of Integer)).
                    Concat(CType(DataTables.Distinct(matriculas, "SituacaoDisciplinaId"), IEnumerable(Of Integer))))

                'Obter informação das situaçôes
                For Each matricula As DataRow In matriculas.Rows
                    ' A missing AlunoId becomes 0; matching against assessments uses the id's
                    ' string form, so 1234 matches "1234".
                    Dim alunoId = DataRows.Try(matricula, "AlunoId", 0)
                    Dim propostas = New List(Of AlunoPropostas.PropostaMomento)
                    For Each moment In moments
                        Dim pavAv = avaliacoes.Where(Function(x) x.Momento = moment.GUID AndAlso x.Aluno = CStr(alunoId))
                        ' This second fixed activity supplies Nota; if several records match,
                        ' FirstOrDefault keeps the first.
                        Dim avaliacao_ = pavAv.FirstOrDefault(Function(x) x.Actividade = "C50B745C-093E-453A-9851-160E05972EBD")
                        Dim propostaAluno = pavAv.FirstOrDefault(Function(x) x.Actividade = ACTIVIDADE)
                        ' Without a record for the moment, the entry carries empty strings and 0
                        ' bounds rather than Nothing.
                        Dim notaAvaliacao = ""
                        Dim notaProposta = ""
                        Dim minimoBase100 = 0R
                        Dim maximoBase100 = 0R
                        If avaliacao_ IsNot Nothing Then
                            notaAvaliacao = avaliacao_.NotaValor
                        End If
                        If propostaAluno IsNot Nothing Then
                            notaProposta = propostaAluno.NotaValor
                            minimoBase100 = propostaAluno.MinimoBase100
                            maximoBase100 = propostaAluno.MaximoBase100
                        End If
                        propostas.Add(New AlunoPropostas.PropostaMomento() With {
                                    .GUIDMomento = moment.GUID,
                                    .NomeAbreviadoMomento = moment.NomeIntervaloReduzido,
                                    .NomeMomento = moment.NomeIntervalo,
                                    .Nota = notaAvaliacao,
                                    .OrdemMomento = moment.Ordem,
                                    .Proposta = notaProposta,
                                    .MinimoBase100 = minimoBase100,
                                    .MaximoBase100 = maximoBase100})
                    Next

                    ' A student missing from the identity lookup gets a new IdentAluno, so Nome
                    ' and NumeroProcesso take that object's default values.
                    Dim aluno = alunos.Try(alunoId, New DALIDENT.IdentAluno)
                    Dim idSituacao = DataRows.Try(matricula, "SituacaoId", 0)
                    Dim idSituacaoDisciplina = DataRows.Try(matricula, "SituacaoDisciplinaId", 0)
                    ' Zero or unknown situation ids fall back to a new SituacaoMatricula, whose
                    ' Abreviatura is then used.
                    Dim situacao = situacoes.Try(idSituacao, New DALMISI.SituacaoMatricula)
                    Dim situacaoDisciplina = situacoes.Try(idSituacaoDisciplina, New DALMISI.SituacaoMatricula)
                    Dim matriculaID = DataRows.Try(matricula, "MatriculaId", 0)
                    Dim ordem = DataRows.Try(matricula, "Ordem", 0)

                    ' Missing dates are replaced with 1 January 1900 rather than raising an error.
                    alunosPropostas.Add(New AlunoPropostas() With {
                                        .Aluno = aluno.Nome,
                                        .AlunoId = alunoId,
                                        .DataSituacao = DataRows.Try(Of Date)(matricula, "DataSituacao", New Date(1900, 1, 1)),
                                        .DataSituacaoDisciplina = DataRows.Try(Of Date)(matricula, "DataSituacaoDisciplina", New Date(1900, 1, 1)),
                                        .MatriculaId = matriculaID,
                                        .Ordem = ordem,
                                        .Processo = aluno.NumeroProcesso,
                                        .Propostas = propostas,
                                        .Situacao = situacao.Abreviatura,
                                        .SituacaoDisciplina = situacaoDisciplina.Abreviatura,
                                        .SituacaoDisciplinaId = idSituacaoDisciplina,
                                        .SituacaoId = idSituacao
                                         })
                Next
            End Using
            Return alunosPropostas
        End Function

        ''' <summary>
        ''' The JSON of an anonymous object holding both ids; for example, 12 and 0 give
        ''' {"disciplinaId":12,"grupoOpcaoId":0}. It is both the query filter and the Disciplina
        ''' value stored on new records, so it must stay byte-identical across calls.
        ''' </summary>
        Private Function BuildDisciplinaFilter(disciplinaId As Integer, grupoOpcaoId As Integer) As String
            Return New With {disciplinaId, grupoOpcaoId}.ToJson
        End Function

        ''' <summary>
        ''' Resolves the offering turn the same way as the read overload, but the turn number is
        ''' dropped: writes are keyed by class, subject and option group only.
        ''' </summary>
        Public Sub SetPropostasDisciplina(ofertaTurnoId As Integer, professorId As Integer, propostas As IEnumerable(Of PropostaAluno), user As String, ip As String) Implements IProposta.SetPropostasDisciplina
            Dim ot As New DALENSINOBASICO.OfertaTurno(ofertaTurnoId)
            Dim oc As New DALENSINOBASICO.OfertaCurricular(ot.Fk_OfertaCurricular)
            Dim mc As New DALENSINOBASICO.MatrizCurricular(oc.Fk_MatrizCurricular)
            SetPropostasDisciplina(oc.Fk_Turma, mc.Fk_Disciplina, mc.Fk_GrupoOpcaoDisciplinar, professorId, propostas, user, ip)
        End Sub
        Public Sub SetPropostasDisciplina(turmaId As Integer, disciplinaId As Integer, grupoOpcaoId As Integer, professorId As Integer, propostas As IEnumerable(Of PropostaAluno), user As String, ip As String) Implements IProposta.SetPropostasDisciplina
            ' The write API is built with the caller's user and ip through BuildBySubSonic, unlike
            ' the read and export calls.
            Dim avaliacao As New V3.API(BuildBySubSonic(user, ip, 50), AppItem.InovarAlunos)
            ' Only proposal-activity records are loaded, once before the loop; avaliacoes is not
            ' reloaded, so a repeated entry for an unsaved student and moment builds another new
            ' Avaliacao rather than reusing the first.
            Dim avaliacoes = avaliacao.ListarAvaliacoesDaTurmaEDisciplinaEActividade(turmaId, BuildDisciplinaFilter(disciplinaId, grupoOpcaoId), ACTIVIDADE)
            ' Supplies the year and school year stamped on newly created records.
            Dim turma = New DALENSINOBASICO.Turma(turmaId)
            For Each proposta In propostas
                Dim m_avaliacao = avaliacoes.FirstOrDefault(Function(x) x.Momento = proposta.GUIDMomento AndAlso x.Aluno = CStr(proposta.AlunoId))
                If m_avaliacao Is Nothing Then
                    ' professorId is set only here, so updating an existing record keeps its
                    ' original Professor.
                    m_avaliacao = New V3.Avaliacao With {.Actividade = ACTIVIDADE, _
                                           .Aluno = proposta.AlunoId,
                                           .Ano = turma.Fk_Ano,
                                           .AnoLectivo = turma.AnoLectivo,
                                           .Disciplina = BuildDisciplinaFilter(disciplinaId, grupoOpcaoId),
                                           .Momento = proposta.GUIDMomento,
                                           .Professor = professorId,
                                           .Turma = turmaId,
                                           .AplicacaoOrigem = AppItem.InovarAlunos
                                           }

                End If
                ' Both new and existing records are overwritten from the input; the integer bounds
                ' widen into the record, and the Proposta text becomes both NotaDescricao and
                ' NotaValor.
                m_avaliacao.MaximoBase100 = proposta.MaximoBase100
                m_avaliacao.MinimoBase100 = proposta.MinimoBase100
                m_avaliacao.NotaDescricao = proposta.Proposta
                m_avaliacao.NotaValor = proposta.Proposta
                ' Each record is saved by its own call; this method opens no transaction, so
                ' records saved before a failure stay saved.
                avaliacao.GravarAvaliacao(m_avaliacao)
            Next
        End Sub
        ''' <summary>
        ''' Each export overload filters on ACTIVIDADE, so it returns only proposal records; this
        ''' one covers one class, subject and moment.
        ''' </summary>
        Friend Function ExportPropostas(turmaId As Integer, disciplinaId As Integer, grupoOpcaoId As Integer, momentoGuid As String) As IEnumerable(Of V3.Avaliacao)
            Dim avaliacao As New V3.API("", AppItem.InovarAlunos)
            Return avaliacao.ListarAvaliacoesDaTurmaDisciplinaMomentoActividade(turmaId, BuildDisciplinaFilter(disciplinaId, grupoOpcaoId), momentoGuid, ACTIVIDADE)
        End Function
        ''' <summary>
        ''' Narrows to one student in one class and moment, across all subjects.
        ''' </summary>
        Friend Function ExportPropostas(alunoId As Integer, turmaId As Integer, momentoGuid As String) As IEnumerable(Of V3.Avaliacao)
            Dim avaliacao As New V3.API("", AppItem.InovarAlunos)
            Return avaliacao.ListarAvaliacoesDoAlunoTurmaMomentoActividade(alunoId, turmaId, momentoGuid, ACTIVIDADE)
        End Function
        ''' <summary>
        ''' Returns proposals for every student and subject of the class in one moment.
        ''' </summary>
        Friend Function ExportPropostas(turmaId As Integer, momentoGuid As String) As IEnumerable(Of V3.Avaliacao)
            Dim avaliacao As New V3.API("", AppItem.InovarAlunos)
            Return avaliacao.ListarAvaliacoesDaTurmaMomentoActividade(turmaId, momentoGuid, ACTIVIDADE)
        End Function


        ''' <summary>
        ''' Read result: one instance per query row, with enrolment and subject-line situations
        ''' resolved to abbreviations.
        ''' </summary>
        Public Class AlunoPropostas
            Public Property MatriculaId As Integer
            Public Property AlunoId As Integer
            Public Property Aluno As String
            Public Property Ordem As Integer
            Public Property Processo As Integer
            Public Property SituacaoId As Integer
            Public Property Situacao As String
            Public Property DataSituacao As Date
            Public Property SituacaoDisciplinaId As Integer
            Public Property SituacaoDisciplina As String
            Public Property DataSituacaoDisciplina As Date
            Public Property Propostas As List(Of PropostaMomento)
            ''' <summary>
            ''' One per configured moment; Nota comes from the second fixed activity, while Proposta
            ''' and both bounds come only from the ACTIVIDADE record.
            ''' </summary>
            Public Class PropostaMomento
                Public Property Proposta As String
                Public Property Nota As String
                Public Property MinimoBase100 As Double
                Public Property MaximoBase100 As Double
                Public Property GUIDMomento As String
                Public Property OrdemMomento As Integer
                Public Property NomeMomento As String
                Public Property NomeAbreviadoMomento As String
            End Class

        End Class
        ''' <summary>
        ''' Write input; the bounds are Integer here but Double on the read side, so fractional
        ''' bounds read back cannot be sent back unchanged.
        ''' </summary>
        Public Class PropostaAluno
            Public Property AlunoId As Integer
            Public Property Proposta As String
            Public Property MinimoBase100 As Integer
            Public Property MaximoBase100 As Integer
            Public Property GUIDMomento As String
        End Class
    End Class

End Namespace
