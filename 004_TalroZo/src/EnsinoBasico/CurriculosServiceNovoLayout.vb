' Provides the data operations behind the curriculum screens: reading and saving subjects, the
' per-student additions to a curriculum, course names and dates, and lists of school levels with
' their years or courses. Reads use the DB and SQL query builders and map rows to DTOs. Writes
' load an entity by its key, copy the DTO fields onto it and call Save, or add many entities to a
' collection and persist them together with one BatchSave. The school-year lists rely on
' TurmaServiceNovoLayout.VerificaNivel to classify each level, and the parameterless-flag overload
' of DaListaAnosNivelEnsino feeds every level that is kept through the single-level overload.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Model

Namespace EnsinoBasico
    Partial Public Class CurriculosServiceNovoLayout

        ''' <summary>
        ''' Updates the weekly load of existing curriculum distributions, keyed by the
        ''' distribution's primary key. Keys that load as a new entity (IsNew) have no stored row
        ''' and are skipped rather than created, so unknown ids are silently ignored.
        ''' </summary>
        Public Sub GravaCargaHorariaCurriculos(lista As Dictionary(Of Integer, Double))
            Dim collection As New DALENSINOBASICO.DistribuicaoCurricularCollection

            For Each idDistribuicaoCurricular As Integer In lista.Keys
                Dim dc As New DALENSINOBASICO.DistribuicaoCurricular(idDistribuicaoCurricular)
                If dc.IsNew Then
                Else
                    dc.CargaHoraria = lista(idDistribuicaoCurricular)
                    collection.Add(dc)
                End If
            Next

            ' All the changed rows are persisted in one batch; an empty or all-unknown dictionary
            ' leaves the collection empty.
            collection.BatchSave()
        End Sub

        ''' <summary>
        ''' Lists each student with an exam record in the given school, levels and school year,
        ''' together with the external-student flag.
        ''' </summary>
        Public Function DaListaExames2_3Ciclo(pksNivelEnsino As List(Of Integer), pkEscola As Integer, anoLectivo As Integer) As List(Of DTOExames2_3CicloNovoLayout)
            Dim lista As New List(Of DTOExames2_3CicloNovoLayout)

            ' DISTINCT covers both columns, so a student whose records differ in AlunoExterno
            ' appears once per value.
            Using dt = DB.Select(New String() {"DISTINCT " & RegistoExame.Columns.Fk_Aluno & " Fk_Aluno", RegistoExame.Columns.AlunoExterno & " Externo"}) _
                                .From(RegistoExame.Schema) _
                                .Where(RegistoExame.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                                .And(RegistoExame.Columns.Fk_NivelEnsino).In(pksNivelEnsino) _
                                .And(RegistoExame.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                .ExecuteDataSet().Tables(0)


                ' Student identities are fetched in one call for the distinct ids and then looked
                ' up per row by Fk_Aluno, with 0 used when the column cannot be read.
                Dim alunos = UtilService.DaIdentAlunos(DataTables.Distinct(dt, "Fk_Aluno"))
                For Each r As DataRow In dt.Rows
                    Dim a = alunos(r.Try("Fk_Aluno", 0))
                    lista.Add(New DTOExames2_3CicloNovoLayout(a.Pk_IdentAluno, a.Nome, a.NumeroProcesso, r.Try(Of Boolean)("Externo", False)))
                Next
            End Using

            Return lista
        End Function

        ''' <summary>
        ''' Returns the subject with the given key, or an empty DTO with key 0, blank names and
        ''' Oficial False when no row matches, so callers never receive Nothing.
        ''' </summary>
        Public Function DaDisciplina(idDisciplina As Integer) As DTODisciplinas
            Dim d = DB.Select().From(Disciplina.Schema) _
                              .Where(Disciplina.Columns.Pk_Disciplina).IsEqualTo(idDisciplina).ExecuteSingle(Of DTODisciplinas)()

            If d Is Nothing Then
                d = New DTODisciplinas
                d.NewDTO(0, "", "", "", False)
            End If

            Return d
        End Function

        ''' <summary>
        ''' Creates or updates a subject from the DTO and returns its key, which after Save is the
        ''' generated one when the DTO carried a key with no stored row.
        ''' </summary>
        Public Function GravaDisciplina(disciplina As DTODisciplinas) As Integer
            Dim d As New Disciplina(disciplina.Pk_Disciplina)
            d.NomeExtenso = disciplina.NomeExtenso
            d.NomeReduzido = disciplina.NomeReduzido
            d.Sigla = disciplina.Sigla
            d.Oficial = disciplina.Oficial

            d.Save()

            Return d.Pk_Disciplina
        End Function

        ''' <summary>
        ''' Returns True when some other subject, one whose key differs from idDisciplina, already
        ''' uses this full name; the row being edited is excluded so that saving it unchanged is not
        ''' reported as a clash.
        ''' </summary>
        Public Function VerificaNomeExtensoDisciplina(idDisciplina As Integer, nomeExtenso As String) As Boolean
            Dim ds = DB.Select(Disciplina.Columns.NomeExtenso) _
                        .From(Disciplina.Schema) _
                        .Where(Disciplina.Columns.Pk_Disciplina).IsNotEqualTo(idDisciplina) _
                        .And(Disciplina.Columns.NomeExtenso).IsEqualTo(nomeExtenso) _
                        .ExecuteDataSet()

            Return ds.Tables(0).Rows.Count <> 0
        End Function

        ''' <summary>
        ''' Maps every evaluation type to its designation; assignment by key means a repeated key
        ''' keeps the last designation read.
        ''' </summary>
        Public Function DaListaTiposAvaliacao() As Dictionary(Of Integer, String)
            Dim lista As New Dictionary(Of Integer, String)

            Dim dc = DALMISI.DB.Select() _
                               .From(DALMISI.TipoAvaliacao.Schema) _
                               .ExecuteAsCollection(Of DALMISI.TipoAvaliacaoCollection)()

            For Each ta In dc
                lista(ta.Pk_TipoAvaliacao) = ta.Designacao
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Saves one subject added to a student's curriculum with its enrolment status fixed and
        ''' all three terms' grades reset to empty and not positive, so any grades already stored
        ''' under that key are cleared. Returns the record's key.
        ''' </summary>
        Public Function GravaDisciplinaAdicaoCurriculoAluno(pkAdicaoCurriculoAluno As Integer, idDisciplina As Integer, _
                                                            idTipoAvaliacao As Integer, idMatricula As Integer) As Integer
            Dim adicaoCurriculoAluno As New DALENSINOBASICO.AdicaoCurriculoAluno(pkAdicaoCurriculoAluno)
            adicaoCurriculoAluno.Fk_Matricula = idMatricula
            adicaoCurriculoAluno.Fk_TipoAvaliacao = idTipoAvaliacao
            adicaoCurriculoAluno.Fk_Disciplina = idDisciplina
            adicaoCurriculoAluno.Fk_SituacaoMatricula = 1 ''aprovado tem id=1
            adicaoCurriculoAluno.Nota1P = "" '' nota 1º Periodo em abreviatura 
            adicaoCurriculoAluno.Nota1PDescricao = "" '' nota 1º Periodo em descrição 
            adicaoCurriculoAluno.Nota1PPositiva = False '' nota 1P, true - positiva no 1period
            adicaoCurriculoAluno.Nota2P = ""
            adicaoCurriculoAluno.Nota2PDescricao = ""
            adicaoCurriculoAluno.Nota2PPositiva = False
            adicaoCurriculoAluno.Nota3P = ""
            adicaoCurriculoAluno.Nota3PDescricao = ""
            adicaoCurriculoAluno.Nota3PPositiva = False
            adicaoCurriculoAluno.Save()

            Return adicaoCurriculoAluno.Pk_AdicaoCurriculoAluno
        End Function

        ''' <summary>
        ''' Saves a batch of curriculum additions copying subject, evaluation type, status and the
        ''' three terms' grades from each DTO; absences and lesson counts are not touched here.
        ''' </summary>
        Public Sub GravaDisciplinasAdicaoCurriculoAluno(lista As List(Of DTODisciplinaAdicaoCurriculoAluno))
            Dim col As New DALENSINOBASICO.AdicaoCurriculoAlunoCollection

            For Each d In lista
                Dim adicaoCurriculoAluno As New DALENSINOBASICO.AdicaoCurriculoAluno(d.Pk_AdicaoCurriculoAluno)
                adicaoCurriculoAluno.Fk_Matricula = d.Fk_Matricula
                adicaoCurriculoAluno.Fk_TipoAvaliacao = d.Fk_TipoAvaliacao
                adicaoCurriculoAluno.Fk_Disciplina = d.Fk_Disciplina
                adicaoCurriculoAluno.Fk_SituacaoMatricula = d.Fk_SituacaoMatricula
                adicaoCurriculoAluno.Nota1P = d.Nota1P
                adicaoCurriculoAluno.Nota1PDescricao = d.Nota1PDescricao
                adicaoCurriculoAluno.Nota1PPositiva = d.Nota1Positiva
                adicaoCurriculoAluno.Nota2P = d.Nota2P
                adicaoCurriculoAluno.Nota2PDescricao = d.Nota2PDescricao
                adicaoCurriculoAluno.Nota2PPositiva = d.Nota2Positiva
                adicaoCurriculoAluno.Nota3P = d.Nota3P
                adicaoCurriculoAluno.Nota3PDescricao = d.Nota3PDescricao
                adicaoCurriculoAluno.Nota3PPositiva = d.Nota3Positiva
                col.Add(adicaoCurriculoAluno)
            Next

            col.BatchSave()
        End Sub

        Public Sub ApagaAdicaoCurriculoAluno(id As Integer)
            AdicaoCurriculoAluno.Delete(id)
        End Sub

        ''' <summary>
        ''' Single-record form of GravaListaAdicaoCurriculoAluno, wrapping the enrolment in a
        ''' one-element array so both paths share the same mapping.
        ''' </summary>
        Public Sub GravaAdicaoCurriculoAluno(matricula As DTOMatriculaAluno, periodo As Integer, idTurma As Integer)
            GravaListaAdicaoCurriculoAluno({matricula}, periodo, idTurma)
        End Sub

        ''' <summary>
        ''' Saves every curriculum addition in the sequence with status, subject, evaluation type,
        ''' grades, clauses, absences and lesson counts for each of the three terms, then persists
        ''' them with one BatchSave.
        ''' </summary>
        Public Sub GravaListaAdicaoCurriculoAluno(matriculas As IEnumerable(Of DTOMatriculaAluno), periodo As Integer, idTurma As Integer)
            Dim col As New AdicaoCurriculoAlunoCollection
            For Each matricula In matriculas
                Dim adicaoCurriculoAluno As New DALENSINOBASICO.AdicaoCurriculoAluno(matricula.PK_AdicaoCurriculoAluno)
                adicaoCurriculoAluno.Fk_SituacaoMatricula = matricula.FK_Situacao
                adicaoCurriculoAluno.Fk_Disciplina = matricula.FK_Disciplina
                adicaoCurriculoAluno.Fk_Matricula = matricula.FK_Matricula
                adicaoCurriculoAluno.Fk_TipoAvaliacao = matricula.FK_TipoAvaliacao
                ' Ordem is reset to 0 on every save, whatever value the record held before.
                adicaoCurriculoAluno.Ordem = 0

                ' DataSituacao is kept only when it parses as a date, and its time part is
                ' dropped; otherwise the field is marked as having no value instead of keeping an
                ' old date.
                If IsDate(matricula.DataSituacao) Then
                    adicaoCurriculoAluno.DataSituacao = CDate(matricula.DataSituacao).Date
                Else
                    adicaoCurriculoAluno.DataSituacaoHasValue = False
                End If

                adicaoCurriculoAluno.Nota1P = matricula.Nota1P_Abreviatura
                adicaoCurriculoAluno.Nota1PDescricao = matricula.Nota1P_Descricao
                adicaoCurriculoAluno.Nota1PPositiva = matricula.NotaPositiva1P
                adicaoCurriculoAluno.Fk_Alinea1Periodo = matricula.FK_Alinea1P
                adicaoCurriculoAluno.FaltasJustificadas1Periodo = matricula.FaltasJust1Periodo
                adicaoCurriculoAluno.FaltasInjustificadas1Periodo = matricula.FaltasInj1Periodo
                adicaoCurriculoAluno.AulasAssistidas1P = matricula.AulasAssistidas1P
                adicaoCurriculoAluno.AulasDadas1P = matricula.AulasDadas1P
                adicaoCurriculoAluno.AulasPrevistas1P = matricula.AulasPrevistas1P

                adicaoCurriculoAluno.Nota2P = matricula.Nota2P_Abreviatura
                adicaoCurriculoAluno.Nota2PDescricao = matricula.Nota2P_Descricao
                adicaoCurriculoAluno.Nota2PPositiva = matricula.NotaPositiva2P
                adicaoCurriculoAluno.Fk_Alinea2Periodo = matricula.FK_Alinea2P
                adicaoCurriculoAluno.FaltasJustificadas2Periodo = matricula.FaltasJust2Periodo
                adicaoCurriculoAluno.FaltasInjustificadas2Periodo = matricula.FaltasInj2Periodo
                adicaoCurriculoAluno.AulasAssistidas2P = matricula.AulasAssistidas2P
                adicaoCurriculoAluno.AulasDadas2P = matricula.AulasDadas2P
                adicaoCurriculoAluno.AulasPrevistas2P = matricula.AulasPrevistas2P

                adicaoCurriculoAluno.Nota3P = matricula.Nota3P_Abreviatura
                adicaoCurriculoAluno.Nota3PDescricao = matricula.Nota3P_Descricao
                adicaoCurriculoAluno.Nota3PPositiva = matricula.NotaPositiva3P
                adicaoCurriculoAluno.Fk_Alinea3Periodo = matricula.FK_Alinea3P
                adicaoCurriculoAluno.FaltasJustificadas3Periodo = matricula.FaltasJust3Periodo
                adicaoCurriculoAluno.FaltasInjustificadas3Periodo = matricula.FaltasInj3Periodo
                adicaoCurriculoAluno.AulasAssistidas3P = matricula.AulasAssistidas3P
                adicaoCurriculoAluno.AulasDadas3P = matricula.AulasDadas3P
                adicaoCurriculoAluno.AulasPrevistas3P = matricula.AulasPrevistas3P
                col.Add(adicaoCurriculoAluno)
            Next
            col.BatchSave()

        End Sub

        ''' <summary>
        ''' Gives the school-year name of a class by loading the class and then the year row whose
        ''' key equals the class's Fk_Ano.
        ''' </summary>
        Public Function DaNomeAnoEscolar(idTurma As Integer) As String
            Dim t As New Turma(idTurma)
            Dim na As New DALIDENT.NomeAnoEscolar(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, t.Fk_Ano)
            Return na.Designacao
        End Function

        ''' <summary>
        ''' Same lookup as DaNomeAnoEscolar when the year key is already known.
        ''' </summary>
        Public Function DaNomeAnoEscolarByIDAno(idAno As Integer) As String
            Dim na As New DALIDENT.NomeAnoEscolar(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, idAno)
            Return na.Designacao
        End Function

        ''' <summary>
        ''' True when the enrolment has at least one curriculum addition row; only the key column is
        ''' read since just the row count matters.
        ''' </summary>
        Public Function VerificaSeAlunoTemEnsinoArticulado(idMatricula As Integer) As Boolean
            Dim ds = DB.Select(AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno) _
                        .From(AdicaoCurriculoAluno.Schema) _
                        .Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                        .ExecuteDataSet()

            Return ds.Tables(0).Rows.Count <> 0
        End Function

        ''' <summary>
        ''' A curriculum addition may be deleted only while none of its three term grades holds a
        ''' value: each grade must be Nothing, blank after trimming, or the text "0". For example
        ''' grades "", " 0 " and Nothing allow deletion, while "3" in any term returns False at
        ''' once.
        ''' </summary>
        Public Function VerificaSePodeApagarDisciplinaDoAluno(pkAdicaoCurriculoAluno As Integer) As Boolean
            Dim adicaoCurriculoAluno As New DALENSINOBASICO.AdicaoCurriculoAluno(pkAdicaoCurriculoAluno)
            If adicaoCurriculoAluno.Nota1P IsNot Nothing Then
                If Not adicaoCurriculoAluno.Nota1P.Trim.IsIn("", "0") Then Return False
            End If

            If adicaoCurriculoAluno.Nota2P IsNot Nothing Then
                If Not adicaoCurriculoAluno.Nota2P.Trim.IsIn("", "0") Then Return False
            End If

            If adicaoCurriculoAluno.Nota3P IsNot Nothing Then
                If Not adicaoCurriculoAluno.Nota3P.Trim.IsIn("", "0") Then Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Builds, in level order, the levels that have at least one course in the school valid for
        ''' the given year, each with its courses.
        ''' </summary>
        Public Function DaListaNivelEnsinoComOfertaDaEscola(pkEscola As Integer, anoLectivo As Integer, acores As Boolean) As List(Of DTONiveisEnsinoECursos)
            Dim res As New List(Of DTONiveisEnsinoECursos)

            Dim nivelEnsino = (From n In (New DALMISI.NivelEnsinoCollection).Load() Order By n.Ordem)

            ' The IN list holds every level key, and the year filter keeps courses that started at
            ' or before anoLectivo and either have AnoLectivoFim 0, read as open-ended, or end at
            ' or after it. Only when acores is False are the courses restricted to CursoOficial =
            ' 0.
            Dim cursos = SQL.Q(BdItem.MilaLia, DB.Select().From(Curso.Schema).BuildSqlStatement() & _
                 " WHERE " & Curso.Columns.Fk_NivelEnsino & " IN " & GLOBAL_.UtilService.BuildIN((From n In nivelEnsino Select n.Pk_NivelEnsino), "") & _
                 " AND " & Curso.Columns.Fk_Escola & " = @pkEscola " & _
                 If(acores, "", " AND " & Curso.Columns.CursoOficial & " = 0 ") & _
                 "AND " & Curso.Columns.AnoLectivoInicio & " <= @anoLectivo " & _
                 " AND (" & Curso.Columns.AnoLectivoFim & " = 0 OR " & Curso.Columns.AnoLectivoFim & " >= @anoLectivo )", _
                 SQL.Parameter("pkEscola", pkEscola), SQL.Parameter("anoLectivo", anoLectivo)).ToTypedList(Of DTOCursos)()

            For Each niveis In nivelEnsino
                Dim pkNivelEnsino = niveis.Pk_NivelEnsino
                Dim cs = (From cx In cursos Where cx.Fk_NivelEnsino = pkNivelEnsino).ToList()
                ' Levels with no matching course are left out of the result rather than returned
                ' with an empty list.
                If cs.Count = 0 Then Continue For

                ' Courses with CursoOficial set reach this point only when acores is true, because
                ' otherwise the query keeps only CursoOficial = 0.
                cs.RemoveAll(Function(r) r.CursoOficial AndAlso acores = False) 'removar OFICIAIS e ficar só os IVARES

                res.Add(New DTONiveisEnsinoECursos(niveis.Pk_NivelEnsino, niveis.Designacao, niveis.Abreviatura, niveis.Tipo, niveis.Ordem, cs.ToList))
            Next

            Return res
        End Function

        ''' <summary>
        ''' Collects the school years of every level except those the flags rule out. A level is
        ''' dropped when any flag that is true for it is in exclude, when it is Profij, and then,
        ''' depending on acores, when it is CEF, or when it is Oportunidade or Cidadania.
        ''' </summary>
        Public Function DaListaAnosNivelEnsino(acores As Boolean, Optional exclude As NivelEnsino() = Nothing) As List(Of DTONomeAnoEscolar)
            Dim res As New List(Of DTONomeAnoEscolar)

            Dim turmasServiceNovoLayout As New TurmaServiceNovoLayout
            Using dt = DALMISI.DB.Select(DALMISI.NivelEnsino.Columns.Pk_NivelEnsino & " PK").From(DALMISI.NivelEnsino.Schema).ExecuteDataSet().Tables(0)
                For Each r As DataRow In dt.Rows
                    Dim pkNivelEnsino As Integer = CInt(r("PK"))
                    Dim verificaNivel = turmasServiceNovoLayout.VerificaNivel(pkNivelEnsino)

                    ' Se o nível de ensino for exluido, passa para o próximo
                    Dim ies = (From kv In verificaNivel Where kv.Value Select kv.Key)
                    If exclude IsNot Nothing AndAlso ies.Intersect(exclude).Count > 0 Then Continue For

                    If verificaNivel(NivelEnsino.Profij) Then Continue For
                    If acores Then
                        If verificaNivel(NivelEnsino.CEF) Then Continue For
                    Else
                        If verificaNivel(NivelEnsino.Oportunidade) Then Continue For
                        If verificaNivel(NivelEnsino.Cidadania) Then Continue For
                    End If

                    ' The two-integer call resolves to the overload with codcursoInterno, which
                    ' passes ignorarPRE_P6 as True, so the year with key 4 is always left out
                    ' here.
                    res.AddRange(DaListaAnosNivelEnsino(pkNivelEnsino, 0))
                Next
            End Using

            Return res
        End Function

        ''' <summary>
        ''' Convenience overload that always leaves out the year with key 4.
        ''' </summary>
        Public Function DaListaAnosNivelEnsino(idNivelEnsino As Integer, Optional codcursoInterno As Integer = 0) As List(Of DTONomeAnoEscolar)
            Return DaListaAnosNivelEnsino(idNivelEnsino, True, codcursoInterno)
        End Function

        ''' <summary>
        ''' Returns the years of one level ordered by OrdemNoNivel, each with an uppercased display
        ''' name whose form depends on the level type and the course.
        ''' </summary>
        Public Function DaListaAnosNivelEnsino(idNivelEnsino As Integer, ignorarPRE_P6 As Boolean, Optional codcursoInterno As Integer = 0) As List(Of DTONomeAnoEscolar)
            Dim lista As New List(Of DTONomeAnoEscolar)

            Dim anos = DALIDENT.DB.Select().From(DALIDENT.NomeAnoEscolar.Schema).Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivelEnsino). _
                                   OrderAsc(DALIDENT.NomeAnoEscolar.Columns.OrdemNoNivel). _
                                   ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)()

            Dim nivel = (New TurmaServiceNovoLayout).VerificaNivel(idNivelEnsino)

            Dim anosF = anos.ToList()

            If ignorarPRE_P6 Then
                anosF = (From m In anos Where m.Pk_NomeAnoEscolar <> 4).ToList 'tem de vir sem o PRE-P6
            End If

            For Each ano In anosF
                Dim des = ano.NomeAbreviadoParaTurma

                ' For these levels the full designation is shown and a plain number gets the year
                ' suffix, so a designation "5" becomes "5º ANO" after the uppercasing below.
                If nivel(NivelEnsino.CEF) OrElse nivel(NivelEnsino.Creche) OrElse nivel(NivelEnsino.Pre) OrElse nivel(NivelEnsino.PriCiclo) Then
                    des = ano.Designacao
                    If IsNumeric(des) Then des &= "º ano"
                Else
                    ' For an articulated artistic course the grade is counted from the fifth year
                    ' of the level: OrdemNoNivel 5 gives "1º GRAU" and 9 gives "5º GRAU". Other
                    ' levels keep NomeAbreviadoParaTurma.
                    If CursoArtisticoHelper.EArtisticoArticulado(codcursoInterno) Then
                        'projeto artistico foi parte do 2ciclo. o prog nao tem horario
                        des = (ano.OrdemNoNivel - 4).ToString & "º Grau"
                    Else

                        If nivel(NivelEnsino.Profissional) Then des &= ""
                    End If

                End If

                ' The unmodified NomeAbreviadoParaTurma is passed along as well, so callers still
                ' have the short class name next to the display text.
                lista.Add(New DTONomeAnoEscolar(ano.Pk_NomeAnoEscolar, des.ToUpper(), ano.OrdemNoNivel, ano.Fk_NivelEnsino, ano.NomeAbreviadoParaTurma))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Updates a course's name, director, director edit permission and start and end years in
        ''' one save. The entity returned by UpdateNomeCurso replaces the loaded one, and the
        ''' remaining fields are set on it before saving.
        ''' </summary>
        Public Sub UpdateCurso(pkCurso As Integer, nome As String, pkDirector As Integer, diretorDeCursoPodeEditarCurso As Boolean, anoInicio As Integer, anoTermo As Integer)
            Dim c As New Curso(pkCurso)
            c = UpdateNomeCurso(c, nome)
            c.Fk_ProfessorDirectorCurso = pkDirector
            c.DiretorDeCursoPodeEditarCurso = diretorDeCursoPodeEditarCurso
            c.AnoLectivoInicio = anoInicio
            c.AnoLectivoFim = anoTermo
            c.Save()
        End Sub

        ''' <summary>
        ''' Changes only the course name, going through the same UpdateNomeCurso step as UpdateCurso
        ''' before saving.
        ''' </summary>
        Public Sub AlteraNomeCurso(pkCurso As Integer, nome As String)
            Dim c As New Curso(pkCurso)
            c = UpdateNomeCurso(c, nome)
            c.Save()
        End Sub

    End Class
End Namespace
