' Imports electronic enrolment records (matrículas) taken from a portal and matches them against
' students already in the database. Derived classes supply the database lookups, course and class
' resolution, reporting and the actual import. Valida pairs each DTO in ldto with an existing
' student, sends document-based matches to a coherence check, and fills the shared _dados table
' with one row per enrolment. Valida also sets the Matricular flag that Import and
' ObterEGravarFotos filter on. Import copies keys back from the rows the user chose into the DTOs
' and records updates and unknown students, and GetDadosParaRelatorio reports on those records.
Imports ICSharpCode.SharpZipLib.Core
Imports InovarDal
Imports TalroZo.API.PortalMatriculas
Imports TalroZo.API.PortalMatriculas.Models
Imports TalroZo.Base
Imports TalroZo.EnsinoBasico
Imports TalroZo.Importacao.MatriculaElectronica.DTO
Imports Aluno = TalroZo.Importacao.MatriculaElectronica.DTO.Aluno
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared

Namespace Importacao.MatriculaElectronica.Api
    Public MustInherit Class MatriculasBaseAPI
        Inherits MatriculasBaseBase

        ''' <summary>
        ''' Returns the student matched by a SQL WHERE condition. Valida treats PK_Aluno = 0 as no
        ''' match and PK_Matricula &gt; 0 as an enrolment that already exists in the school year.
        ''' </summary>
        Public MustOverride Function DaDadosAlunoParaImportacaoMatriculasElectronicas(ByVal condicao As String, ByVal anoLectivo As Integer, anoCurricular123 As Boolean) As Aluno
        Public MustOverride Function DaDadosAlunosPossiveis(ByVal condicao As String, ByVal anoLectivo As Integer) As List(Of Aluno)
        ''' <summary>
        ''' Resolves a portal course name against the list from DaCursosInovar, returning a display
        ''' name and a key that are stored in each _dados row.
        ''' </summary>
        Public MustOverride Function DaDadosCurso(nomeCurso As String, cursos As List(Of DTOCurso)) As Tuple(Of String, Int32)
        Public MustOverride Function AtualizaDadosIdentificacaoMaisEncEdu(ByVal rs() As System.Data.DataRow, ByVal alteraAbonoeASE As Boolean) As AtualizarDadosResult
        Public MustOverride Function Report(ByVal pksMatriculas As IEnumerable(Of Int32)) As Dictionary(Of String, List(Of String))
        Public MustOverride Function DaCursosInovar() As List(Of DTOCurso)
        Public MustOverride Function DaTurmasInovar(ByVal idsAno As List(Of Integer), ByVal anoLetivo As Integer) As Dictionary(Of Integer, String)
        ''' <summary>
        ''' Called for every row Valida adds, so its result fills the class key column for both
        ''' existing and new enrolments.
        ''' </summary>
        Public MustOverride Function DaPkTurma(dados As DTO.Aluno) As Integer
        Public MustOverride Sub Importar(ByVal rs() As System.Data.DataRow, ByVal alteraAbonoeASE As Boolean)

        ''' <summary>
        ''' Init hands the school-year, user and school context to the base class. ldto becomes the
        ''' list that Valida, Import and ObterEGravarFotos all iterate, and Valida reports an error
        ''' when it is Nothing.
        ''' </summary>
        Sub New(ByVal ldtoMatriculas As List(Of DTO.Matricula), ByVal anoLetivo As Integer, pkAnoLetivo As Integer, ByVal user As String, ByVal ip As String, ByVal escolaID As Integer, ByVal ano As Integer, ByVal userId As Integer)

            MyBase.Init(anoLetivo, pkAnoLetivo, user, ip, escolaID, ano, userId)

            Me.ldto = ldtoMatriculas

        End Sub

        ''' <summary>
        ''' Holds what the first pass of Valida found for one portal enrolment. It stores the WHERE
        ''' clause that matched, which is written into the row, and whether the match came from a
        ''' document search, which decides if it goes to coherence validation.
        ''' </summary>
        Private Class AlunoEncontrado
            Public Property Dto As DTO.Matricula
            Public Property Dados As Aluno
            Public Property Where As String
            Public Property PorDocumento As Boolean
        End Class

        ''' <summary>
        ''' Validar dados de matrículas
        ''' </summary>
        Public Function Valida(ByVal refresh As Boolean, anoCurricular123 As Boolean) As Avisos

            ' Works in two passes. The first looks up each enrolment and collects matches. After a
            ' batch coherence check on the document matches, the second pass writes one row per
            ' match into _dados. Errors and the Avisa flag are collected in the returned Avisos.
            Dim avisos = New Avisos()
            ' With no list, the method returns a single error and leaves _dados as it was.
            If ldto Is Nothing Then

                avisos.Erros.Add("Sem dados a importar.")
                avisos.Avisa = True
                Valida = avisos
                Exit Function

            End If

            ' AcceptChanges after Clear leaves the table empty with no pending changes, so
            ' repeated calls start from a blank table.
            _dados.Clear()
            _dados.AcceptChanges()

            Dim anosSemTurmaDestino As New List(Of String)


            ' Loaded once and reused for every DaDadosCurso call in the second pass.
            Dim cursos As List(Of DTOCurso) = DaCursosInovar()

            Dim alunosEncontrados As New List(Of AlunoEncontrado)

            For Each dtoMatricula In ldto

                ' The first search uses the tax number and identity document. An empty condition
                ' skips the lookup, and the new Aluno is then checked by the name-based fallback
                ' below.
                Dim pesquisaAluno As String = GetSQLPesquisaAlunoDocumentos(dtoMatricula.Aluno_NIF.ToString(), dtoMatricula.Aluno_Doc)
                Dim dadosAluno As New Aluno

                If Not String.IsNullOrEmpty(pesquisaAluno) Then

                    dadosAluno = DaDadosAlunoParaImportacaoMatriculasElectronicas(pesquisaAluno, AnoLetivo, anoCurricular123)

                End If

                ' Captured before the fallback, so PorDocumento is true only for matches found by
                ' document.
                Dim pesquisaPorNumeroDocumento = dadosAluno.PK_Aluno > 0

                Dim nome As String = dtoMatricula.Aluno_NomeProprio

                If dadosAluno.PK_Aluno = 0 Then

                    ' Fallback search by name, sex and birth date. The name is uppercased after
                    ' ReplaceMany with "%" and the quote and space characters, then used in a LIKE
                    ' against the trimmed, uppercased stored name. The sex and date have quotes
                    ' doubled, and the date is parsed with CONVERT style 105 (dd-mm-yyyy).
                    pesquisaAluno = "WHERE UPPER(LTRIM(RTRIM(" & DALIDENT.IdentAluno.Columns.Nome & "))) LIKE '" & nome.ReplaceMany("%", New String() {"'", " "}).ToUpper() & "'" &
                    " AND " & DALIDENT.IdentAluno.Columns.Sexo & " = '" & Replace(dtoMatricula.Aluno_Sexo, "'", "''") & "'" &
                    " AND " & DALIDENT.IdentAluno.Columns.Nascimento & " = CONVERT(DATETIME, '" & Replace(dtoMatricula.Aluno_DataNascimento, "'", "''") & "', 105)"

                    dadosAluno = DaDadosAlunoParaImportacaoMatriculasElectronicas(pesquisaAluno, AnoLetivo, anoCurricular123)

                End If


                ' With refresh on, students already enrolled in the year are dropped entirely:
                ' they get no row in _dados and their Matricular flag is left unchanged.
                If (dadosAluno.PK_Matricula > 0 AndAlso refresh) Then
                Else

                    alunosEncontrados.Add(New AlunoEncontrado With {.Dto = dtoMatricula, .Dados = dadosAluno, .Where = pesquisaAluno, .PorDocumento = pesquisaPorNumeroDocumento})

                End If

            Next

            ' Only document matches are checked for coherence. Each request is keyed by
            ' Aluno_ID_Matricula_Str, which is also the key the returned blocks are looked up by.
            Dim pedidos As List(Of ValidacaoCoerenciaAlunoImportacao.Pedido) =
                (From x In alunosEncontrados
                 Where x.PorDocumento
                 Select New ValidacaoCoerenciaAlunoImportacao.Pedido() With
                      {
                          .Chave = x.Dto.Aluno_ID_Matricula_Str,
                          .PkAluno = x.Dados.PK_Aluno,
                          .NomePortal = x.Dto.Aluno_NomeProprio,
                          .DataNascimentoPortal = x.Dto.Aluno_DataNascimento,
                          .AnoEscolaridadePortal = x.Dto.AnoEscolaridadePortal,
                          .Identificacao = MatriculasBaseBase.GetDescricaoPesquisaAlunoDocumentos(x.Dto.Aluno_NIF.ToString(), x.Dto.Aluno_Doc),
                          .Processo = x.Dados.Processo
                      }
                 ).ToList()

            Dim bloqueios As Dictionary(Of String, ValidacaoCoerenciaAlunoImportacao.Bloqueio)

            ' If the batch check throws, the message becomes an error. Every request with a
            ' non-empty key also gets a block carrying that message and ErroValidacao, so those
            ' enrolments get non-empty MotivosBloqueio below.
            Try

                bloqueios = ValidacaoCoerenciaAlunoImportacao.Valida(pedidos, FkAno, AnoLetivo)

            Catch ex As Exception
                avisos.Erros.Add("Não foi possível validar os dados dos alunos com os processos existentes: " & ex.Message)

                bloqueios = New Dictionary(Of String, ValidacaoCoerenciaAlunoImportacao.Bloqueio)

                'Bloquear todos os resultados
                For Each p In pedidos.Where(Function(x) Not String.IsNullOrEmpty(x.Chave))

                    bloqueios(p.Chave) = New ValidacaoCoerenciaAlunoImportacao.Bloqueio With
                    {
                        .Cabecalho = ValidacaoCoerenciaAlunoImportacao.DaCabecalho(p),
                        .Motivos = New List(Of String) From {"Erro ao validar: " & ex.Message},
                        .ErroValidacao = True
                    }

                Next

            End Try

            ' Second pass: turns each match into a positional row, whose values must follow the
            ' column order of _dados.
            For Each par In alunosEncontrados

                Dim dtoMatricula = par.Dto
                Dim dadosAluno = par.Dados
                Dim pesquisaAluno = par.Where

                Dim chaveAlunoImportacao = dtoMatricula.Aluno_ID_Matricula_Str
                Dim doc = dtoMatricula.Aluno_Doc
                Dim nome = dtoMatricula.Aluno_NomeProprio

                ' Avisa is raised as soon as any matched student has Processo 0.
                If Not avisos.Avisa AndAlso dadosAluno.Processo = 0 Then avisos.Avisa = True

                Dim resultCurso = DaDadosCurso(nomeCurso:=dtoMatricula.NomeCurso, cursos:=cursos)

                Dim nomeCurso = resultCurso.Item1
                Dim pkCurso = resultCurso.Item2

                ' Every enrolment reaching this pass is flagged, including those already enrolled
                ' in the year.
                dtoMatricula.Matricular = True

                Dim bloqueio As ValidacaoCoerenciaAlunoImportacao.Bloqueio = Nothing
                'if we have a blocking item, copy relevant data
                If String.IsNullOrEmpty(chaveAlunoImportacao) OrElse Not bloqueios.TryGetValue(chaveAlunoImportacao, bloqueio) Then bloqueio = Nothing

                dtoMatricula.MotivosBloqueio = If(bloqueio?.Motivos, New List(Of String)())

                dtoMatricula.CabecalhoBloqueio = If(bloqueio IsNot Nothing, bloqueio.Cabecalho, "")

                'bloqueio base
                Dim estaBloqueado = dtoMatricula.Bloqueado
                ' Bloqueado is read only after the block motives and header have been stored on
                ' the DTO, and the block text is built only when it is true.
                Dim textoBloqueio = If(estaBloqueado, ValidacaoCoerenciaAlunoImportacao.TextoBloqueio(bloqueio), "")

                ' Existing enrolment in the year: the row takes its school from the student
                ' record, has 0 and True in the status columns, is not preselected, and carries
                ' the real PK_Matricula.
                If (dadosAluno.PK_Matricula > 0) Then
                    'Há matricula no Ano Letivo então já está marcado para importação

                    _dados.Rows.Add(dadosAluno.Processo, doc, nome, dadosAluno.Escola, dadosAluno.CodEscola, 0, True, chaveAlunoImportacao,
                                    pkCurso, nomeCurso, dadosAluno.Turma, False, dadosAluno.PK_Matricula,
                                    dadosAluno.PK_Aluno, pesquisaAluno, DaPkTurma(dadosAluno), estaBloqueado, textoBloqueio)

                    ' Skips the new-enrolment row below, so each match produces exactly one row.
                    Continue For

                End If

                Try

                    Dim _nomeEscola As String = dtoMatricula.NomeEscola
                    Dim _codEscola As String = dtoMatricula.CodEscola

                    ' New enrolment: the school comes from the portal, and the row has 1 and False
                    ' in the status columns. It is preselected only when a student was found and
                    ' no block applies. PK_Matricula 0 is what Import later reads as a new
                    ' enrolment.
                    _dados.Rows.Add(dadosAluno.Processo, doc, nome, dtoMatricula.NomeEscola, dtoMatricula.CodEscola, 1,
                                    False,
                                    chaveAlunoImportacao, pkCurso, nomeCurso, dadosAluno.Turma, dadosAluno.PK_Aluno > 0 AndAlso Not estaBloqueado, 0,
                                    dadosAluno.PK_Aluno, pesquisaAluno, DaPkTurma(dadosAluno), estaBloqueado, textoBloqueio)

                Catch ex As Exception
                    ' A failing row add is recorded under the student's name, and the loop goes on
                    ' with the next enrolment.
                    avisos.Erros.Add(String.Format("{0}{1}{2}", nome, vbCrLf, ex.Message))
                End Try

            Next

            ' Commits the added rows so the table handed to the caller has no pending changes.
            _dados.AcceptChanges()
            Valida = avisos

        End Function

        ''' <summary>
        ''' Matches each flagged DTO to the rows passed in through the "ID" column, which equals
        ''' Aluno_ID_Matricula_Str. An unmatched DTO loses its flag and its name goes to
        ''' unknownStudents. A matched DTO takes its keys, process number and school code from the
        ''' first matching row. Both lists are reset on every call.
        ''' </summary>
        Protected Sub Import(ByVal rs() As DataRow)

            Dim importedRecordsCount As Integer = 0
            Me.updatedIdentities = New List(Of Integer)
            Me.unknownStudents = New List(Of String)
            Dim importedRecords As New List(Of String)
            For Each m In ldto.Where(Function(x) x.Matricular)

                Dim chaveAlunoImportar As String = m.Aluno_ID_Matricula_Str
                Dim chaveAlunoImportarFunc = Function(x As DataRow) CStr(x("ID")) = chaveAlunoImportar

                ' Where is lazy, so Count and each later index re-run the filter over rs. When
                ' several rows share an ID, only the first is used.
                Dim foundRows = rs.Where(chaveAlunoImportarFunc)
                Dim found = foundRows.Count
                If (found = 0) Then
                    unknownStudents.Add(m.Aluno_NomeProprio)
                    m.Matricular = False
                Else
                    importedRecordsCount += 1

                    m.Aluno_PK_Matricula = UtilService.CInteger(CStr(foundRows(0)("PK_Matricula")))
                    ' A row without a usable PK_Turma value yields 0 instead of failing.
                    m.Pk_Turma = MilaLia.Core.Extensions.Data.DataRows.Try(foundRows(0), "PK_Turma", 0)

                    ' PK_Matricula 0 marks a new enrolment. Only existing ones are added to
                    ' updatedIdentities, which GetDadosParaRelatorio reports as updates.
                    Dim isNew As Boolean = m.Aluno_PK_Matricula = 0

                    If Not isNew Then
                        updatedIdentities.Add(m.Aluno_PK_Matricula)
                    End If

                    m.Aluno_PK_Aluno = UtilService.CInteger(CStr(foundRows(0)("PK_Aluno")))
                    m.Aluno_Processo = UtilService.CInteger(CStr(foundRows(0)("Processo")))
                    m.Aluno_Cod_Escola = CStr(foundRows(0)("CodEscola"))

                End If

            Next

        End Sub

        ''' <summary>
        ''' Downloads the portal photo of each flagged enrolment, adjusts it and stores it against
        ''' Aluno_PK_Aluno. Failures are collected by student name and returned as one not-valid
        ''' result, while the loop carries on.
        ''' </summary>
        Public Function ObterEGravarFotos(ByVal progressReport As MilaLia.Core.Shared.ProgressReporter) As ValidationResult

            If ldto Is Nothing OrElse Not ldto.Any() Then

                Return ValidationResult.NotValidResult("Não existem dados a importar.")

            End If

            Dim matriculasSelecionadas = ldto.Where(Function(x) x.Matricular)
            ' Where never returns Nothing, so the Any check is what rejects an empty selection.
            If matriculasSelecionadas Is Nothing OrElse Not matriculasSelecionadas.Any() Then

                Return ValidationResult.NotValidResult("Não existem alunos selecionados a importar.")

            End If

            ' A missing reporter is replaced by a default one, so the progress calls below need no
            ' checks.
            If progressReport Is Nothing Then progressReport = New MilaLia.Core.Shared.ProgressReporter()

            progressReport.ReportProgress(1, String.Format("A processar dados de {0} alunos. Por favor aguarde...", matriculasSelecionadas.Count()))

            Dim errosFoto As New List(Of String)
            Dim _alunoService = New AlunoService()

            Dim totalRegistos = matriculasSelecionadas.Count()

            Dim registosTratados As Integer = 0
            For Each matricula In matriculasSelecionadas

                registosTratados += 1

                ' Progress is reported before the skip checks, so every flagged enrolment advances
                ' the count. For example, with three selected and the second lacking a URL, the
                ' reports are still 1/3, 2/3 and 3/3.
                progressReport.ReportProgress(registosTratados, totalRegistos, String.Format("A processar {0} registos de {1}", registosTratados, totalRegistos))

                If String.IsNullOrWhiteSpace(matricula.Aluno_UrlFoto) Then Continue For

                Dim portalClient = New Client()
                Dim getFotoResult = portalClient.GetFoto(matricula.Aluno_UrlFoto)

                ' A failed download or an empty photo is skipped without any error entry.
                If Not getFotoResult.IsValid OrElse String.IsNullOrWhiteSpace(getFotoResult.ResultObject.Photo) Then Continue For

                Dim adjustPhotoResult = ServiceBase.AjustarFoto(getFotoResult.ResultObject.Photo)
                ' An adjustment that fails without a message is not recorded and falls through to
                ' the Try, where the length check prevents saving.
                If Not adjustPhotoResult.IsValid AndAlso Not String.IsNullOrWhiteSpace(adjustPhotoResult.Message) Then

                    ' Each entry begins with a newline, so the final comma-joined list puts every
                    ' name on its own line.
                    errosFoto.Add(vbNewLine & String.Format("{0} - {1}", matricula.Aluno_NomeProprio, adjustPhotoResult.Message))
                    Continue For

                End If

                Try

                    ' For DTOs matched in Import, Aluno_PK_Aluno is the PK_Aluno of the row chosen
                    ' there.
                    If adjustPhotoResult.ResultObject IsNot Nothing AndAlso adjustPhotoResult.ResultObject.Length > 0 Then _alunoService.GravaFoto(matricula.Aluno_PK_Aluno, adjustPhotoResult.ResultObject, userId, user, IP)

                Catch

                    ' Any exception while saving is reduced to a generic message for that student.
                    errosFoto.Add(String.Format("{0} - {1}", matricula.Aluno_NomeProprio, "Não foi possível importar a foto."))

                End Try

                adjustPhotoResult = Nothing

            Next

            If errosFoto.Any() Then

                Return ValidationResult.NotValidResult("As fotografias dos seguintes alunos não serão importadas: " & vbNewLine & String.Join(", ", errosFoto.ToList()) & ".")

            End If

            Return ValidationResult.ValidResult()
        End Function

        ''' <summary>
        ''' In update mode, only the given update result is reported. Otherwise, created identities,
        ''' the updatedIdentities and unknownStudents lists filled by Import are reported, so Import
        ''' must run first.
        ''' </summary>
        Public Function GetDadosParaRelatorio(atualizacao As Boolean, Optional resAtualizacao As AtualizarDadosResult = Nothing) As List(Of String)

            If atualizacao Then

                Return GetDadosParaRelatorioAtualizacao(resAtualizacao)

            End If

            Return GetDadosParaRelatorioImportacao(Report(DaIdentidadesCriadas()), Report(updatedIdentities), unknownStudents)

        End Function

        ''' <summary>
        ''' A fixed list of modalities. Pre-school uses the empty code, which ListarAnos tests for
        ''' with an empty string.
        ''' </summary>
        Public Shared Function ListarModalidades() As List(Of ModalidadeParaImportacao)

            Dim ldto = New List(Of ModalidadeParaImportacao)
            ldto.Add(New ModalidadeParaImportacao With {.Modalidade = "", .Descricao = "Pré-escolar"})
            ldto.Add(New ModalidadeParaImportacao With {.Modalidade = "EBG", .Descricao = "Ensino Básico Geral"})
            ldto.Add(New ModalidadeParaImportacao With {.Modalidade = "CCH", .Descricao = "Ensino Secundário"})
            ldto.Add(New ModalidadeParaImportacao With {.Modalidade = "CEF", .Descricao = "Cursos de Educação e Formação"})
            ldto.Add(New ModalidadeParaImportacao With {.Modalidade = "PIEF", .Descricao = "Programa Integrado de Educação e Formação"})
            ldto.Add(New ModalidadeParaImportacao With {.Modalidade = "CP", .Descricao = "Cursos Profissionais"})
            ldto.Add(New ModalidadeParaImportacao With {.Modalidade = "EAE", .Descricao = "Ensino Artístico Especializado"})

            Return ldto

        End Function

        ''' <summary>
        ''' Builds the selectable years for one modality code, and an unknown code yields an empty
        ''' list. EAE matches both the basic and the secondary checks, so it gets twelve entries:
        ''' years 1 to 9 and then 10 to 12.
        ''' </summary>
        Public Shared Function ListarAnos(ByVal modalidadeSelecionada As String) As List(Of AnosParaImportacao)

            Dim ldto = New List(Of AnosParaImportacao)

            ' Suffix appended to the secondary, CEF and PIEF descriptions.
            Dim txt = " - apenas identificações"

            If (modalidadeSelecionada = "") Then
                ldto.Add(New AnosParaImportacao(1, "", "", 1, "Pré-escolar"))
            End If

            If (Lists.IsIn(modalidadeSelecionada, New String() {"EBG", "EAE"})) Then
                ldto.Add(New AnosParaImportacao(2, modalidadeSelecionada, "1", 5, "1º ano"))
                ldto.Add(New AnosParaImportacao(2, modalidadeSelecionada, "2", 6, "2º ano"))
                ldto.Add(New AnosParaImportacao(2, modalidadeSelecionada, "3", 7, "3º ano"))
                ldto.Add(New AnosParaImportacao(2, modalidadeSelecionada, "4", 8, "4º ano"))
                ldto.Add(New AnosParaImportacao(2, modalidadeSelecionada, "5", 9, "5º ano"))
                ldto.Add(New AnosParaImportacao(2, modalidadeSelecionada, "6", 10, "6º ano"))
                ldto.Add(New AnosParaImportacao(2, modalidadeSelecionada, "7", 11, "7º ano"))
                ldto.Add(New AnosParaImportacao(2, modalidadeSelecionada, "8", 12, "8º ano"))
                ldto.Add(New AnosParaImportacao(2, modalidadeSelecionada, "9", 13, "9º ano"))
            End If

            If (Lists.IsIn(modalidadeSelecionada, New String() {"CCH", "EAE"})) Then
                ldto.Add(New AnosParaImportacao(3, modalidadeSelecionada, "10", 14, "10º ano" & txt))
                ldto.Add(New AnosParaImportacao(3, modalidadeSelecionada, "11", 15, "11º ano" & txt))
                ldto.Add(New AnosParaImportacao(3, modalidadeSelecionada, "12", 16, "12º ano" & txt))
            End If

            If (modalidadeSelecionada = "CEF") Then
                ldto.Add(New AnosParaImportacao(2, "CEF", "T1", 999, "Tipo 1" & txt))
                ldto.Add(New AnosParaImportacao(2, "CEF", "T2", 999, "Tipo 2" & txt))
                ldto.Add(New AnosParaImportacao(2, "CEF", "T3", 999, "Tipo 3" & txt))
                ldto.Add(New AnosParaImportacao(3, "CEF", "T4", 999, "Tipo 4" & txt))
                ldto.Add(New AnosParaImportacao(3, "CEF", "T5", 999, "Tipo 5" & txt))
                ldto.Add(New AnosParaImportacao(3, "CEF", "T6", 999, "Tipo 6" & txt))
                ldto.Add(New AnosParaImportacao(3, "CEF", "T7", 999, "Tipo 7" & txt))
            End If

            If (modalidadeSelecionada = "PIEF") Then
                ldto.Add(New AnosParaImportacao(2, "PIEF", "", 998, "PIEF" & txt))
            End If

            ' Professional-course years appear only when SubSistema.TemProfissional(False) is
            ' true; otherwise the CP list stays empty.
            If (modalidadeSelecionada = "CP" AndAlso SubSistema.TemProfissional(False)) Then
                ldto.Add(New AnosParaImportacao(3, "CP", "N1", 17, "1º ano"))
                ldto.Add(New AnosParaImportacao(3, "CP", "N2", 17, "2º ano"))
                ldto.Add(New AnosParaImportacao(3, "CP", "N3", 17, "3º ano"))
            End If

            Return ldto

        End Function

    End Class
End Namespace
