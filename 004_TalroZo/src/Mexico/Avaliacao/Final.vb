' Reads and writes final grades for a class and discipline, kept as evaluation records in the
' MilaLia evaluations API and tagged with one fixed activity identifier. Reading joins enrollment
' rows from the database with the class's configured evaluation intervals and the API's records,
' giving one result per enrollment row with one grade slot per interval. Writing and the three
' import routines first fetch the existing records in scope, then update a match or create a new
' record, and save each one through the API. Overloads taking a shift offering id first resolve
' class, discipline, option group and shift number through three chained entity loads. The
' discipline is identified to the API by a JSON string from BuildDisciplinaFilter, so reads and
' writes match only while that shape stays the same.
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports ServiceStack.Text
Imports ServiceStack

Namespace Mexico.Avaliacao
Public Class Final
    Implements IFinal


    ''' <summary>
    ''' Every query here filters on this activity identifier and every new record is stamped with
    ''' it, so changing it would hide grades saved earlier.
    ''' </summary>
    Friend Const ACTIVIDADE = "C50B745C-093E-453A-9851-160E05972EBD"


    ''' <summary>
    ''' Each constructor loads its row by key and supplies the foreign key for the next load, so the
    ''' three loads must run in this order.
    ''' </summary>
    Public Function GetNotasDisciplina(ofertaTurnoId As Integer) As System.Collections.Generic.List(Of AlunoNotas) Implements IFinal.GetNotasDisciplina

        Dim ofertaTurno As New InovarDal.DALENSINOBASICO.OfertaTurno(ofertaTurnoId)
        Dim ofertaCurricular As New InovarDal.DALENSINOBASICO.OfertaCurricular(ofertaTurno.Fk_OfertaCurricular)
        Dim matrizCurricular As New InovarDal.DALENSINOBASICO.MatrizCurricular(ofertaCurricular.Fk_MatrizCurricular)

        Return GetNotasDisciplina(ofertaCurricular.Fk_Turma, matrizCurricular.Fk_Disciplina, matrizCurricular.Fk_GrupoOpcaoDisciplinar, ofertaTurno.Numero)

    End Function

    Public Function GetNotasDisciplina(turmaId As Integer, disciplinaId As Integer, grupoOpcaoId As Integer, turno As Integer) As System.Collections.Generic.List(Of AlunoNotas) Implements IFinal.GetNotasDisciplina
        Dim retorno = New List(Of AlunoNotas)
        Dim bd As MilaLia.Core.[Shared].BdItem = MilaLia.Core.[Shared].BdItem.MySchool

        ' One row per distinct combination of enrollment and discipline-line columns. A student
        ' can therefore appear more than once if several matching lines differ in situation or
        ' date. The WHERE clause is added as text after BuildSqlStatement, with the integer
        ' arguments concatenated in. The column aliases are the names the loop reads with row.Try.
        Dim dt = SQL.Q(bd,
              InovarDal.DALENSINOBASICO.DB.[Select]("DISTINCT " & InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " MatriculaId",
                    InovarDal.DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " AlunoId",
                    InovarDal.DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn.QualifiedName & " Ordem",
                    InovarDal.DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " SituacaoId",
                    InovarDal.DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & " DataSituacao",
                    InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " SituacaoDisciplinaId",
                    InovarDal.DALENSINOBASICO.LinhaMatricula.DataSituacaoColumn.QualifiedName & " DataSituacaoDisciplina") _
                .From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
                .InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                .InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                .BuildSqlStatement() &
              " WHERE " & InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & turmaId &
                " AND " & InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & disciplinaId &
                " AND " & InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " = " & grupoOpcaoId &
                " AND " & InovarDal.DALENSINOBASICO.OfertaTurno.NumeroColumn.QualifiedName & " = " & turno
            )

        ' The table is disposed only after the loop below has read every row.
        Using dt

            Dim dadosExtra As New DadosExtraTurmaService
            Dim api As New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.[Shared].AppItem.MySchool)
            ' The class's configured intervals decide the grade slots. Each student row gets one
            ' NotaMomento per interval, in interval order, even where no grade exists.
            Dim intervalos = dadosExtra.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(turmaId).Intervalos
            ' All records for the class, discipline filter and activity are fetched in one call
            ' and then matched in memory for each student and moment.
            Dim momentos = api.ListarAvaliacoesDaTurmaEDisciplinaEActividade(turmaId, BuildDisciplinaFilter(disciplinaId, grupoOpcaoId), ACTIVIDADE)

            ' Student identities and situation records are loaded in bulk from the distinct ids,
            ' so the loop only does keyed lookups.
            Dim alunoIds = UtilService.DaIdentAlunos(dt.Distinct("AlunoId"))


            ' Enrollment-level and discipline-level situation ids are merged into one lookup
            ' because both are resolved to the same SituacaoMatricula type.
            Dim situacoes = UtilService.HashSituacao(dt.Distinct("SituacaoId").Concat(dt.Distinct("SituacaoDisciplinaId")))

            For Each row As DataRow In dt.Rows
                Dim alunoId = row.Try("AlunoId", 0)
                Dim ocurrenciaMomentos = New List(Of AlunoNotas.NotaMomento)
                For Each momento In intervalos

                    ' The API holds the student as text, so the numeric id is converted before
                    ' comparing; for example alunoId 123 matches Aluno "123". With no match, the
                    ' slot keeps an empty grade and zero bounds.
                    Dim avaliacao = momentos.FirstOrDefault(Function(x) x.Momento = momento.GUID AndAlso x.Aluno = CStr(alunoId))
                    Dim nota = ""
                    Dim aver As Double = 0
                    Dim averB As Double = 0
                    If Not avaliacao Is Nothing Then
                        nota = avaliacao.NotaValor
                        aver = avaliacao.MinimoBase100
                        averB = avaliacao.MaximoBase100
                    End If

                    ocurrenciaMomentos.Add(New AlunoNotas.NotaMomento() With {
                                            .GUIDMomento = momento.GUID,
                                            .NomeAbreviadoMomento = momento.NomeIntervaloReduzido,
                                            .NomeMomento = momento.NomeIntervalo,
                                            .Nota = nota,
                                            .OrdemMomento = momento.Ordem,
                                            .MinimoBase100 = aver,
                                            .MaximoBase100 = averB
    }
        )

                Next

                ' A student missing from the identity lookup gets a new empty IdentAluno in its
                ' place, so the name and process number come from that object.
                Dim aluno = alunoIds.Try(alunoId, New InovarDal.DALIDENT.IdentAluno)

                Dim idSituacao = row.Try("SituacaoId", 0)
                Dim idDisciplinaSituacao = row.Try("SituacaoDisciplinaId", 0)

                ' Each situation id is looked up on its own, so an enrollment can show different
                ' enrollment and discipline abbreviations.
                Dim situacao = situacoes.Try(idSituacao, New InovarDal.DALMISI.SituacaoMatricula())
                Dim situacaoDisciplina = situacoes.Try(idDisciplinaSituacao, New InovarDal.DALMISI.SituacaoMatricula())


                Dim matriculaId = row.Try("MatriculaId", 0)
                Dim Ordem = row.Try("Ordem", 0)
                retorno.Add(New AlunoNotas With {
                            .Aluno = aluno.Nome,
                            .AlunoId = alunoId,
                            .MatriculaId = matriculaId,
                            .Ordem = Ordem,
                .Notas = ocurrenciaMomentos,
                .DataSituacao = row.Try("DataSituacao", New DateTime(1900, 1, 1)),
                .DataSituacaoDisciplina = row.Try("DataSituacaoDisciplina", New DateTime(1900, 1, 1)),
                .Processo = aluno.NumeroProcesso,
                .Situacao = situacao.Abreviatura,
                .SituacaoDisciplina = situacaoDisciplina.Abreviatura,
                .SituacaoDisciplinaId = idDisciplinaSituacao,
                .SituacaoId = idSituacao
                            })
            Next
        End Using


        Return retorno
    End Function

    ''' <summary>
    ''' Serializes an anonymous object with the properties disciplinaId and grupoOpcaoId; for
    ''' example 7 and 2 give {"disciplinaId":7,"grupoOpcaoId":2}. The same string is the read filter
    ''' and the Disciplina value stored on new records, so both must serialize identically to match.
    ''' </summary>
    Private Function BuildDisciplinaFilter(disciplinaId As Integer, grupoOpcaoId As Integer) As String
        Return (New With {disciplinaId, grupoOpcaoId}).ToJson()
    End Function

    ''' <summary>
    ''' Resolves the shift offering the same way as the read overload, but the shift number is
    ''' dropped because the write overload has no turno parameter.
    ''' </summary>
    Public Sub SetNotasDisciplina(ofertaTurnoId As Integer, professorId As Integer, notas As System.Collections.Generic.IEnumerable(Of NotaAluno), user As String, ip As String) Implements IFinal.SetNotasDisciplina
        Dim ofertaTurno As New InovarDal.DALENSINOBASICO.OfertaTurno(ofertaTurnoId)
        Dim ofertaCurricular As New InovarDal.DALENSINOBASICO.OfertaCurricular(ofertaTurno.Fk_OfertaCurricular)
        Dim matrizCurricular As New InovarDal.DALENSINOBASICO.MatrizCurricular(ofertaCurricular.Fk_MatrizCurricular)
        SetNotasDisciplina(ofertaCurricular.Fk_Turma, matrizCurricular.Fk_Disciplina, matrizCurricular.Fk_GrupoOpcaoDisciplinar, professorId, notas, user, ip)
    End Sub

    Public Sub SetNotasDisciplina(turmaId As Integer, disciplinaId As Integer, grupoOpcaoId As Integer, professorId As Integer, notas As System.Collections.Generic.IEnumerable(Of NotaAluno), user As String, ip As String) Implements IFinal.SetNotasDisciplina
        ' Unlike the read path, the API here is built with a value derived from the caller's user
        ' and ip.
        Dim api As New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 50), MilaLia.Core.[Shared].AppItem.MySchool)

        ' Existing records are fetched once so each incoming grade is matched in memory rather
        ' than by a separate API call.
        Dim momentos = api.ListarAvaliacoesDaTurmaEDisciplinaEActividade(turmaId, BuildDisciplinaFilter(disciplinaId, grupoOpcaoId), ACTIVIDADE)
        Dim currentTurma As New InovarDal.DALENSINOBASICO.Turma(turmaId)
        For Each nota As NotaAluno In notas
            ' Matches on moment GUID and the student id as text, as in the read path; an unmatched
            ' grade gets a new record.
            Dim av = momentos.FirstOrDefault(Function(x) x.Momento = nota.GUIDMomento AndAlso x.Aluno = CStr(nota.AlunoId))

            If av Is Nothing Then
                ' The new record takes its year and school year from the class loaded once before
                ' the loop, and the discipline string from the same filter used for lookups.
                av = New MilaLia.Avaliacoes.V3.Avaliacao() With {
                    .Actividade = ACTIVIDADE,
                    .Aluno = nota.AlunoId,
                    .Ano = currentTurma.Fk_Ano,
                    .AnoLectivo = currentTurma.AnoLectivo,
                    .Disciplina = BuildDisciplinaFilter(disciplinaId, grupoOpcaoId),
                    .Momento = nota.GUIDMomento,
                    .Professor = professorId,
                    .Turma = turmaId,
                    .AplicacaoOrigem = MilaLia.Core.[Shared].AppItem.MySchool
                }
            End If
            ' The bounds arrive as Integer and widen to Double. Both the description and the value
            ' receive the same grade text.
            av.MaximoBase100 = nota.MaximoBase100
            av.MinimoBase100 = nota.MinimoBase100
            av.NotaDescricao = nota.Nota
            av.NotaValor = nota.Nota
            api.GravarAvaliacao(av)
        Next


    End Sub

    ''' <summary>
    ''' The proposals and the existing records are both limited to one class, discipline and moment,
    ''' so a student id is enough to pair them.
    ''' </summary>
    Public Sub ImportPropostas(turmaId As Integer, disciplinaId As Integer, grupoOpcaoId As Integer, momentoGuid As String, user As String, ip As String)

        Dim proposta As New Proposta
        Dim propostas = proposta.ExportPropostas(turmaId, disciplinaId, grupoOpcaoId, momentoGuid)

        Dim api As New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 50), MilaLia.Core.[Shared].AppItem.MySchool)
        Dim existetes = api.ListarAvaliacoesDaTurmaDisciplinaMomentoActividade(turmaId, BuildDisciplinaFilter(disciplinaId, grupoOpcaoId), momentoGuid, ACTIVIDADE)

        For Each row As MilaLia.Avaliacoes.V3.Avaliacao In propostas
            Dim avaliacao = existetes.FirstOrDefault(Function(x) x.Aluno = row.Aluno)

            If avaliacao Is Nothing Then
                ' With no existing record, the proposal object itself is reused: Id is reset to 0
                ' and the activity replaced, while its student, discipline and moment carry over.
                avaliacao = row
                avaliacao.Id = 0
                avaliacao.Actividade = ACTIVIDADE
            End If

            ' When the record is the proposal itself, these assignments copy the values onto the
            ' same object and change nothing.
            avaliacao.MaximoBase100 = row.MaximoBase100
            avaliacao.MinimoBase100 = row.MinimoBase100
            avaliacao.NotaDescricao = row.NotaDescricao
            avaliacao.NotaValor = row.NotaValor
            api.GravarAvaliacao(avaliacao)
        Next

    End Sub

    ''' <summary>
    ''' Covers one student's disciplines in one class and moment, so existing records are paired
    ''' with proposals by their Disciplina string.
    ''' </summary>
    Public Sub ImportPropostas(alunoId As Integer, turmaId As Integer, momentoGuid As String, user As String, ip As String)

        Dim proposta As New Proposta
        Dim propostas = proposta.ExportPropostas(alunoId, turmaId, momentoGuid)

        Dim api As New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 50), MilaLia.Core.[Shared].AppItem.MySchool)
        Dim existetes = api.ListarAvaliacoesDoAlunoTurmaMomentoActividade(alunoId, turmaId, momentoGuid, ACTIVIDADE)

        For Each row As MilaLia.Avaliacoes.V3.Avaliacao In propostas
            Dim avaliacao = existetes.FirstOrDefault(Function(x) x.Disciplina = row.Disciplina)

            If avaliacao Is Nothing Then
                avaliacao = row
                avaliacao.Id = 0
                avaliacao.Actividade = ACTIVIDADE
            End If

            avaliacao.MaximoBase100 = row.MaximoBase100
            avaliacao.MinimoBase100 = row.MinimoBase100
            avaliacao.NotaDescricao = row.NotaDescricao
            avaliacao.NotaValor = row.NotaValor
            api.GravarAvaliacao(avaliacao)
        Next
    End Sub

    ''' <summary>
    ''' Covers every student and discipline in a class for one moment, so pairing needs both the
    ''' student and the discipline to match.
    ''' </summary>
    Public Sub ImportPropostas(turmaId As Integer, momentoGuid As String, user As String, ip As String)

        Dim proposta As New Proposta
        Dim propostas = proposta.ExportPropostas(turmaId, momentoGuid)

        Dim api As New MilaLia.Avaliacoes.V3.API(UtilService.BuildBySubSonic(user, ip, 50), MilaLia.Core.[Shared].AppItem.MySchool)
        Dim existetes = api.ListarAvaliacoesDaTurmaMomentoActividade(turmaId, momentoGuid, ACTIVIDADE)

        For Each row As MilaLia.Avaliacoes.V3.Avaliacao In propostas
            Dim avaliacao = existetes.FirstOrDefault(Function(x) x.Aluno = row.Aluno AndAlso x.Disciplina = row.Disciplina)

            If avaliacao Is Nothing Then
                avaliacao = row
                avaliacao.Id = 0
                avaliacao.Actividade = ACTIVIDADE
            End If

            avaliacao.MaximoBase100 = row.MaximoBase100
            avaliacao.MinimoBase100 = row.MinimoBase100
            avaliacao.NotaDescricao = row.NotaDescricao
            avaliacao.NotaValor = row.NotaValor
            api.GravarAvaliacao(avaliacao)
        Next
    End Sub

    ''' <summary>
    ''' One entry per enrollment row from the read query, holding identity, both situation levels
    ''' and the grade slots for each configured interval.
    ''' </summary>
    Public Class AlunoNotas
        Public Property MatriculaId As Integer
        Public Property AlunoId As Integer
        Public Property Aluno As String
        Public Property Ordem As Integer
        Public Property Processo As Integer
        Public Property SituacaoId As Integer
        Public Property Situacao As String
        Public Property DataSituacao As DateTime
        Public Property SituacaoDisciplinaId As Integer
        Public Property SituacaoDisciplina As String
        Public Property DataSituacaoDisciplina As DateTime
        Public Property Notas As List(Of NotaMomento)

        ''' <summary>
        ''' Nota is an empty string and both bounds are zero when the student has no record for that
        ''' moment.
        ''' </summary>
        Public Class NotaMomento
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
    ''' Input for SetNotasDisciplina, one per student and moment. Unlike the read model, its bounds
    ''' are Integer.
    ''' </summary>
    Public Class NotaAluno
        Public Property AlunoId As Integer
        Public Property Nota As String
        Public Property MinimoBase100 As Integer
        Public Property MaximoBase100 As Integer
        Public Property GUIDMomento As String
    End Class

End Class
End Namespace
