' Reads and writes a student's records across several data layers. It saves a student's attached
' documents. It builds a one-row summary table and a header DTO for a student in a given school
' year. It also loads and saves the CEF 2nd and 3rd cycle qualifications with their per-subject
' grades. Loading matches each stored grade against the course curriculum to fill in its category.
' Saving writes the qualification header first, so its key exists before the grade rows point to
' it; then it saves the grades, writes a log and deletes grade rows that are no longer sent.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports SubSonic
Imports System.Data.SqlClient
Imports InovarDal.DALIMAGENS
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALPROFISSIONAL
Imports TalroZo.DALDTOs
Imports InovarDal.DALAVALIACOES
Imports InovarDal.DALRECORRENTE
Imports InovarDal.DALEFA
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.AvaliacoesService
Imports TalroZo.EnsinoBasico.MatriculasService
Imports TalroZo.EnsinoBasico.TurmasService
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace GLOBAL_
Partial Public Class AlunoService
    ''' <summary>
    ''' Loads the row for IDDocumento, overwrites its fields and saves it, returning the row's key.
    ''' The publication fields change only when updatePublicar is True. A Nothing file leaves the
    ''' stored bytes as they were, so metadata can be updated without resending the file.
    ''' </summary>
    Private Function GravaDocumentoAluno(IDDocumento As Integer, IDAluno As Integer, Data As DateTime, Entidade As String, Assunto As String, NomeFicheiro As String, Documento As Byte(), updatePublicar As Boolean, publicar As Boolean, publicarAte As Date?, dadosPessoais As Boolean, DisponivelMunicipio As Boolean, UtilizadorLOG As String) As Integer
        Dim DocumentoAluno As New DALIMAGENS.DocumentosAluno(IDDocumento)

        DocumentoAluno.Fk_Aluno = IDAluno
        DocumentoAluno.DataDocumento = Data
        DocumentoAluno.Entidade = Entidade
        DocumentoAluno.Assunto = Assunto
        DocumentoAluno.NomeFicheiro = NomeFicheiro
        DocumentoAluno.DadosPessoais = dadosPessoais

        ' With updatePublicar False, Publicar and PublicarAte keep whatever the loaded row already
        ' held.
        If updatePublicar Then
            DocumentoAluno.Publicar = publicar
            If publicarAte.HasValue Then
                DocumentoAluno.PublicarAte = publicarAte.Value
            End If
            ' The HasValue flag follows the nullable argument, so passing Nothing marks the stored
            ' date as absent instead of leaving an old date in place.
            DocumentoAluno.PublicarAteHasValue = publicarAte.HasValue
        End If

        If Documento IsNot Nothing Then
            DocumentoAluno.Documento = Documento
        End If

        DocumentoAluno.DisponivelMunicipio = DisponivelMunicipio

        ' The audit user string is cut to at most 50 characters before saving.
        DocumentoAluno.Save(Left(UtilizadorLOG, 50))

        ' Read after Save, so a newly inserted row returns its newly assigned key.
        Return DocumentoAluno.Pk_DocumentoAluno
    End Function

    ''' <summary>
    ''' Upserts by the pair (student, file name). If the student already has a document with that
    ''' file name, the first matching row is overwritten; otherwise the key stays 0. The existing
    ''' personal-data flag is carried over, and the publication settings are never touched.
    ''' </summary>
    Public Function GravaDocumentoAlunoSubstituindoPeloNomeDoFicheiro(ByVal pkAluno As Integer, ByVal data As Date, ByVal entidade As String, ByVal assunto As String,
                                                                        ByVal nomeFicheiro As String, ByVal ficheiro As Byte(), ByVal user As String, ByVal ip As String, DisponivelMunicipio As Boolean) As Integer

        Using dt = DALIMAGENS.DB.Select(DALIMAGENS.DocumentosAluno.Columns.Pk_DocumentoAluno, DALIMAGENS.DocumentosAluno.Columns.DadosPessoais).
            From(DALIMAGENS.DocumentosAluno.Schema).
            Where(DALIMAGENS.DocumentosAluno.Columns.Fk_Aluno).IsEqualTo(pkAluno).
            And(DALIMAGENS.DocumentosAluno.Columns.NomeFicheiro).IsEqualTo(nomeFicheiro).ExecuteDataSet().Tables(0)


            ' Stays 0 when no document with this name exists for the student.
            Dim Pk_Doc As Integer = 0
            Dim dadosPessoais As Boolean = False

            If dt.Rows.Count > 0 Then
                ' Try returns the given default when the column is missing or null, so a bad row
                ' falls back to 0 or False.
                Pk_Doc = dt.Rows(0).Try(DALIMAGENS.DocumentosAluno.Columns.Pk_DocumentoAluno, 0)
                dadosPessoais = dt.Rows(0).Try(Of Boolean)(DALIMAGENS.DocumentosAluno.Columns.DadosPessoais, False)
            End If

            ' updatePublicar is False here, so the False and Nothing passed for publicar and
            ' publicarAte are ignored by GravaDocumentoAluno.
            Return GravaDocumentoAluno(
                Pk_Doc,
                pkAluno,
                data,
                entidade,
                assunto,
                nomeFicheiro,
                ficheiro,
                False,
                False,
                Nothing,
                dadosPessoais,
                DisponivelMunicipio,
                EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
        End Using
    End Function

    ''' <summary>
    ''' Builds a table with exactly one row for the student: name, process number, year plus class
    ''' text, situation text and situation abbreviation. The three text columns stay empty when no
    ''' enrolment is found for the year.
    ''' </summary>
    Public Function DaDadosIrmaoAluno(ByVal pkAluno As Integer, ByVal anoLectivo As Int32, ByVal ignoraCursoLivre As Boolean) As DataTable
        Dim dt = New DataTable()
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Processo", GetType(Integer))
        dt.Columns.Add("Turma", GetType(String))
        dt.Columns.Add("Situacao", GetType(String))
        dt.Columns.Add("SituacaoSigla", GetType(String))
        ' Accepting changes after defining columns leaves the table in an unmodified state before
        ' the row is added.
        dt.AcceptChanges()

        Dim aluno As New DALIDENT.IdentAluno(pkAluno)
        ' This may return Nothing when the student has no enrolment in anoLectivo; the blanks
        ' declared below are then used.
        Dim matriculaTurmaDto = New EnsinoBasico.MatriculasNovoLayoutService().DaMatriculaETurma(pkAluno, anoLectivo, ignoraCursoLivre)

        Dim turmaAnoSituacao As String = ""
        Dim situacao As String = ""
        Dim sigla As String = ""

        If matriculaTurmaDto IsNot Nothing Then
            Dim anoEscolar As New DALIDENT.NomeAnoEscolar(matriculaTurmaDto.Fk_Ano)
            ' Strips the literal "ano" (case-sensitive) from the short year name and appends the
            ' class. For example, "7ano" with class "B" gives "7 B".
            turmaAnoSituacao = anoEscolar.NomeAbreviadoParaTurma.Replace("ano", "") & " " & matriculaTurmaDto.TurmaDesignacao

            ' Only for level ids 3, 4 or 5 is the course checked for the articulated artistic
            ' type. If it matches, the year text is replaced by the converted grade name.
            If matriculaTurmaDto.Fk_NivelEnsino.IsIn({3, 4, 5}) Then
                Dim pkCurso = EnsinoBasico.CurriculosService.GetCodigoInternoCursoDaTurma(matriculaTurmaDto.Pk_Turma)
                Dim IsArtistico = CursoArtisticoHelper.EArtisticoArticulado(pkCurso)

                If IsArtistico Then
                    turmaAnoSituacao = CursoArtisticoHelper.ConverteAnosGrau(anoEscolar.Designacao) & " " & matriculaTurmaDto.TurmaDesignacao
                End If
            End If

            ' The situation text and abbreviation are filled only for situation ids 2, 3, 4 and
            ' 11; any other situation leaves both blank.
            If matriculaTurmaDto.Fk_SituacaoDaMatricula.IsIn({2, 3, 4, 11}) Then
                situacao = "(" & matriculaTurmaDto.SituacaoMatriculaDescricao & " - " & matriculaTurmaDto.DataSituacaoMatricula & ")"

                sigla = "(" & matriculaTurmaDto.SituacaoMatricula & ")"
            End If
        End If

        ' Values are given in column order: Nome, Processo, Turma, Situacao, SituacaoSigla.
        dt.Rows.Add(aluno.Nome, aluno.NumeroProcesso, turmaAnoSituacao, situacao, sigla)

        dt.AcceptChanges()

        Return dt
    End Function

    ''' <summary>
    ''' Returns an empty DTO when pkAluno is 0 or the search yields no student. Otherwise it fills
    ''' name, process number, class/situation text and whether a photo exists. The school-year date
    ''' limits are fetched before the zero check.
    ''' </summary>
    Public Function DaDadosAlunoParaCabecalho(ByVal pkAluno As Integer, ByVal anoLectivo As Int32) As DTOAlunoCabecalho
        Dim alunoDTO = New DTOAlunoCabecalho()
        Dim Service As New EnsinoBasico.AnoLectivoService
        Dim AnoLectivoDatas = Service.DaDatasLimitesDoAnoLectivo(anoLectivo, 0)

        If pkAluno = 0 Then
            Return alunoDTO
        End If

        ' Reuses the student-search builder with a one-element id list, limited to the school
        ' year's start and end dates and to the subsystems enabled in SubSistema.
        Dim listaAlunosProcura = FillListaAlunosProcura({pkAluno}.ToList(), 1, "", anoLectivo,
                                                        False, AnoLectivoDatas.Inicio, AnoLectivoDatas.Termo,
                                                        SubSistema.TemEfa(), SubSistema.TemProfissional(False), SubSistema.TemRecorrente(),
                                                        False, False)

        If listaAlunosProcura Is Nothing OrElse Not listaAlunosProcura.Any() Then
            Return alunoDTO
        End If

        Dim aluno = listaAlunosProcura.FirstOrDefault()

        If aluno IsNot Nothing Then
            Dim Util As New UtilService

            ' TryGetValue supplies "" or 0 when the search result leaves a field empty.
            alunoDTO.Nome = Util.TryGetValue(aluno.Nome, "")
            alunoDTO.Processo = Util.TryGetValue(aluno.Processo, 0)
            alunoDTO.TurmaSituacao = Util.TryGetValue(aluno.Turma, "")
            ' The photo flag comes from a separate service, queried by the student key rather than
            ' the search result.
            alunoDTO.TemFoto = New BriteRix.DAL.AlunoService().VerificaAlunoTemFoto(pkAluno)
        End If

        Return alunoDTO
    End Function

    ''' <summary>
    ''' Loads the student's 2nd cycle CEF header by Fk_Aluno and its grade rows ordered by Ordem.
    ''' Each grade is mapped to a DTO and given the curriculum category of its subject.
    ''' </summary>
    Public Function DaHabilitacoesAluno2CicloCEF(ByVal pkAluno As Integer, ByVal ocultaNotasVazias As Boolean) As DTOHabilitacoes2CicloCEF
        Dim listaNotasDTO As New List(Of DTOHabilitacoes2CicloNotasCEF)
        Dim util As New UtilService
        Dim oHab2Ciclo As New DALIDENT.Habilitacoes2CicloCEF(DALIDENT.Habilitacoes2CicloCEF.Columns.Fk_Aluno, pkAluno)
        Dim collNotas = (New DALIDENT.Habilitacoes2CicloNotasCEFCollection).
                                          Where(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.Fk_Habilitacoes2CicloCEF, oHab2Ciclo.Pk_Habilitacoes2CicloCEF).
                                          OrderByAsc(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.Ordem).
                                          Load()

        Dim dtDisciplinas As DataTable = Nothing
        ' The curriculum lookup runs only when the header has a course; without one, every
        ' category stays "".
        If oHab2Ciclo.Fk_Curso > 0 Then
            dtDisciplinas = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " NomeExtenso",
                                    DALENSINOBASICO.MatrizCurricular.Columns.Categoria & " Categoria").
                                    From(DALENSINOBASICO.MatrizCurricular.Schema).
                                    InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                                    Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(oHab2Ciclo.Fk_Curso).
                                    ExecuteDataSet().Tables(0)
        End If

        For Each Disc In collNotas

            Dim nota5 = util.TryGetValue(Disc.Nota5Ano, "")
            Dim nota6 = util.TryGetValue(Disc.Nota6Ano, "")

            ' A subject is skipped only when both grades are blank or "0". For example, ("0", "")
            ' is skipped, but ("0", "3") is kept.
            If ocultaNotasVazias Then
                If (nota5 = "" OrElse nota5 = "0") _
                    AndAlso (nota6 = "" OrElse nota6 = "0") Then
                    Continue For
                End If
            End If

            Dim rows As DataRow() = Nothing
            If dtDisciplinas IsNot Nothing Then
                ' Matches a curriculum row by subject id or by full subject name. Single quotes
                ' are doubled for the DataTable filter syntax, so a name like O'Neil becomes
                ' O''Neil. The first match supplies the category.
                rows = dtDisciplinas.Select("Pk_Disciplina = " & Disc.Fk_Disciplina & " OR NomeExtenso = '" & Replace(Disc.NomeDisciplina, "'", "''") & "'")
            End If

            Dim categoria As String = ""
            If rows IsNot Nothing AndAlso rows.Length > 0 Then
                categoria = rows(0)("Categoria")
            End If

            listaNotasDTO.Add(
                New DTOHabilitacoes2CicloNotasCEF(Disc.Pk_Habilitacoes2CicloNotasCEF,
                                                  oHab2Ciclo.Pk_Habilitacoes2CicloCEF,
                                                  Disc.Fk_Disciplina,
                                                  Disc.NomeDisciplina,
                                                  nota5,
                                                  nota6,
                                                  categoria))
        Next

        ' Dates are turned into short date strings in the current culture.
        Return New DTOHabilitacoes2CicloCEF(
            oHab2Ciclo.Pk_Habilitacoes2CicloCEF,
            pkAluno,
            oHab2Ciclo.Fk_Curso,
            oHab2Ciclo.NomeCurso,
            listaNotasDTO,
            oHab2Ciclo.Ect,
            oHab2Ciclo.Paf,
            oHab2Ciclo.DataConclusao.ToShortDateString,
            oHab2Ciclo.DataDiploma.ToShortDateString,
            oHab2Ciclo.MediaSociocultural,
            oHab2Ciclo.MediaCientifica,
            oHab2Ciclo.MediaTecnologica)
    End Function

    ''' <summary>
    ''' Same flow as the 2nd cycle version, but with 8th and 9th year grades, an exam grade per
    ''' subject, and the diploma, certificate and book/page fields of the header.
    ''' </summary>
    Public Function DaHabilitacoesAluno3CicloCEF(ByVal pkAluno As Integer, ByVal ocultaNotasVazias As Boolean) As DTOHabilitacoes3CicloCEF
        Dim listaNotasDTO As New List(Of DTOHabilitacoes3CicloNotasCEF)
        Dim util As New UtilService
        Dim oHab3Ciclo As New DALIDENT.Habilitacoes3CicloCEF(DALIDENT.Habilitacoes3CicloCEF.Columns.Fk_Aluno, pkAluno)
        Dim collNotas = (New DALIDENT.Habilitacoes3CicloNotasCEFCollection).
                                          Where(DALIDENT.Habilitacoes3CicloNotasCEF.Columns.Fk_Habilitacoes3CicloCEF, oHab3Ciclo.Pk_Habilitacoes3CicloCEF).
                                          OrderByAsc(DALIDENT.Habilitacoes3CicloNotasCEF.Columns.Ordem).
                                          Load()

        Dim dtDisciplinas As DataTable = Nothing
        If oHab3Ciclo.Fk_Curso > 0 Then
            dtDisciplinas = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " NomeExtenso",
                                    DALENSINOBASICO.MatrizCurricular.Columns.Categoria & " Categoria").
                                    From(DALENSINOBASICO.MatrizCurricular.Schema).
                                    InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                                    Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(oHab3Ciclo.Fk_Curso).
                                    ExecuteDataSet().Tables(0)
        End If

        For Each Disc In collNotas

            Dim nota8 = util.TryGetValue(Disc.Nota8Ano, "")
            Dim nota9 = util.TryGetValue(Disc.Nota9Ano, "")

            ' The same skip rule applies: both yearly grades must be blank or "0".
            If ocultaNotasVazias Then
                If (nota8 = "" OrElse nota8 = "0") _
                    AndAlso (nota9 = "" OrElse nota9 = "0") Then
                    Continue For
                End If
            End If

            Dim rows As DataRow() = Nothing
            If dtDisciplinas IsNot Nothing Then
                rows = dtDisciplinas.Select("Pk_Disciplina = " & Disc.Fk_Disciplina & " OR NomeExtenso = '" & Replace(Disc.NomeDisciplina, "'", "''") & "'")
            End If

            Dim categoria As String = ""
            If rows IsNot Nothing AndAlso rows.Length > 0 Then
                categoria = rows(0)("Categoria")
            End If

            listaNotasDTO.Add(New DTOHabilitacoes3CicloNotasCEF(Disc.Pk_Habilitacoes3CicloNotasCEF, oHab3Ciclo.Pk_Habilitacoes3CicloCEF, Disc.Fk_Disciplina, Disc.NomeDisciplina, nota8, nota9, categoria, Disc.NotaExame))
        Next

        Return New DTOHabilitacoes3CicloCEF(oHab3Ciclo.Pk_Habilitacoes3CicloCEF, pkAluno, oHab3Ciclo.Fk_Curso, oHab3Ciclo.NomeCurso,
                                            oHab3Ciclo.Ect, oHab3Ciclo.Paf, oHab3Ciclo.DataConclusao.ToShortDateString, oHab3Ciclo.DataDiploma.ToShortDateString,
                                            listaNotasDTO, oHab3Ciclo.MediaSociocultural, oHab3Ciclo.MediaCientifica, oHab3Ciclo.MediaTecnologica, oHab3Ciclo.Livro, oHab3Ciclo.Folha,
                                            oHab3Ciclo.NumeroDocumentoDiploma, oHab3Ciclo.CodigoDocumentoDiploma, oHab3Ciclo.PasseJovemDiploma,
                                            oHab3Ciclo.NumeroDocumentoCertificado, oHab3Ciclo.CodigoDocumentoCertificado, oHab3Ciclo.PasseJovemCertificado,
                                            oHab3Ciclo.AreaExperienciasDesenvolvidasPIT, oHab3Ciclo.LinkDiploma, oHab3Ciclo.LinkCertificado, oHab3Ciclo.CertificadoDiplomaDL54)
    End Function

    ''' <summary>
    ''' Saves a 2nd cycle CEF qualification and its grades as a manual record. The header is saved
    ''' first so its key exists for the grade rows. The grades are then saved in list order and
    ''' logged. Finally, stored grades of this header that are absent from the list are deleted.
    ''' </summary>
    Public Sub GravaHabilitacoesAluno2CicloCEF(ByVal hab As DTOHabilitacoes2CicloCEF, ByVal user As String, ByVal ip As String)
        Dim oHab2Ciclo As New DALIDENT.Habilitacoes2CicloCEF(hab.PK_Habilitacao2CicloCEF)

        ' A date that does not parse is not written; its HasValue flag is cleared so the stored
        ' date becomes absent. A valid date keeps only its date part.
        If IsDate(hab.DataDiploma) Then
            oHab2Ciclo.DataDiploma = UtilService.CDateMinha(hab.DataDiploma).Date
        Else
            oHab2Ciclo.DataDiplomaHasValue = False
        End If

        If IsDate(hab.DataConclusao) Then
            oHab2Ciclo.DataConclusao = UtilService.CDateMinha(hab.DataConclusao).Date
        Else
            oHab2Ciclo.DataConclusaoHasValue = False
        End If

        oHab2Ciclo.Ect = hab.ECT
        oHab2Ciclo.Paf = hab.PAF

        oHab2Ciclo.Fk_Aluno = hab.FK_Aluno
        oHab2Ciclo.Fk_Curso = hab.FK_Curso
        oHab2Ciclo.NomeCurso = hab.NomeCurso

        oHab2Ciclo.MediaCientifica = hab.MediaCientifica
        oHab2Ciclo.MediaSociocultural = hab.MediaSociocultural
        oHab2Ciclo.MediaTecnologica = hab.MediaTecnologica

        oHab2Ciclo.RegistoManual = True

        oHab2Ciclo.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))


        Dim collNotas = New DALIDENT.Habilitacoes2CicloNotasCEFCollection
        ' The currently stored grades of this header are loaded so that incoming new grades can be
        ' matched to existing rows.
        Dim collNotasBase = (New DALIDENT.Habilitacoes2CicloNotasCEFCollection).
                                          Where(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.Fk_Habilitacoes2CicloCEF, oHab2Ciclo.Pk_Habilitacoes2CicloCEF).
                                          Load()

        For Each Nota In hab.Lista_Notas

            ' Loads the row for the DTO's key; a key with no row yields a new object.
            Dim oNota As New DALIDENT.Habilitacoes2CicloNotasCEF(Nota.PK_Habilitacao2CicloNotaCEF)

            Dim fkDisciplina = Nota.FK_Disciplina
            Dim nomeDisciplina = Nota.Nome_Disciplina

            Dim discColl = collNotasBase.Where(Function(x) x.Fk_Disciplina = fkDisciplina OrElse x.NomeDisciplina = nomeDisciplina)

            ' A new grade whose subject id or name matches a stored row reuses that row. This
            ' keeps the stored row's key, so the delete step below does not remove it and no
            ' duplicate is inserted.
            If oNota.IsNew AndAlso discColl.Count > 0 Then
                oNota = discColl.First
            End If

            oNota.Fk_Habilitacoes2CicloCEF = oHab2Ciclo.Pk_Habilitacoes2CicloCEF
            oNota.Fk_Disciplina = Nota.FK_Disciplina
            oNota.NomeDisciplina = Nota.Nome_Disciplina
            oNota.Nota5Ano = Nota.Nota5_Ano
            oNota.Nota6Ano = Nota.Nota6_Ano
            oNota.RegistoManual = True

            ' Ordem is renumbered 1..n following the order of hab.Lista_Notas. For example, three
            ' grades get 1, 2 and 3, whatever their earlier order was.
            oNota.Ordem = collNotas.Count + 1
            collNotas.Add(oNota)
        Next

        ' All rows are saved together, so newly inserted grades get their keys before the log and
        ' the delete use them.
        collNotas.SaveAll(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))


        ' Logging runs after both saves, so it sees the final header and grade keys.
        HabilitacoesLogService.GravaLog2CicloCEF(oHab2Ciclo, collNotas, user, ip)


        Dim sqc As SubSonic.Constraint
        ' Deletes this header's grade rows whose key is not among the ones just saved, which
        ' removes subjects dropped from the list. It must run after SaveAll; otherwise keys of
        ' newly inserted rows would be missing from the NotIn list.
        sqc = DALIDENT.DB.Delete().From(DALIDENT.Habilitacoes2CicloNotasCEF.Schema).
            Where(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.Fk_Habilitacoes2CicloCEF).IsEqualTo(oHab2Ciclo.Pk_Habilitacoes2CicloCEF).
            And(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.Pk_Habilitacoes2CicloNotasCEF)


        sqc.NotIn(collNotas.Select(Function(x) x.Pk_Habilitacoes2CicloNotasCEF)).Execute()

    End Sub

End Class
End Namespace
