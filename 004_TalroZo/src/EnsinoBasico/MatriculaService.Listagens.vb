' Holds the read-only queries and checks of MatriculaService over enrolments (Matricula), their
' per-discipline lines (LinhaMatricula) and the chain LinhaMatricula → OfertaTurno →
' OfertaCurricular → MatrizCurricular that ties each line to a class, discipline and option group.
' Most methods are independent: each builds one SubSonic query or loads one entity by key, then
' maps the result to a DTO, a list of keys or a Boolean. Two methods change data: the upsert guard
' writes a log entry when it rejects, and GravarSituacoesDisciplinas saves situation changes. No
' state is shared between calls, so they can run in any order.
Imports galnevex.endpoint.api
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Reporting
Imports SubSonic

Namespace EnsinoBasico
Partial Class MatriculaService
    ''' <summary>
    ''' Returns one row per enrolment line that belongs to the given class, discipline and option
    ''' group. The DTO echoes the three input keys rather than reading them back from the query.
    ''' </summary>
    Public Function ListarAlunosMatriculadosNaDisciplina(pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer, pkTurma As Integer) As IEnumerable(Of MatriculaDTO.MatriculaNaDisciplina)
        Dim items As New List(Of MatriculaDTO.MatriculaNaDisciplina)
        ' SubSonic builds only the SELECT and joins. The WHERE clause is appended as text with
        ' named parameters, so the aliases given here must match the names read later through
        ' dr.Try.
        Using tAlunosMatriculadosOmais As DataTable = SQL.Q(BdItem.Inovar,
                         DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " PK_Matricula",
                                                   InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " FK_Aluno",
                                                   InovarDal.DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma & " Ordem",
                                                   LinhaMatricula.Columns.Pk_LinhaMatricula & " PK_LinhaMatricula",
                                                   InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " FK_SituacaoMatricula",
                                                   InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " FK_Nivel",
                                                   InovarDal.DALENSINOBASICO.Matricula.Columns.Cei & " CEI") _
                             .From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
                             .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                             .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                             .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                             .BuildSqlStatement & " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma " & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina " & " AND " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar ",
                         SQL.Parameter("pkTurma", pkTurma),
                         SQL.Parameter("pkDisciplina", pkDisciplina),
                         SQL.Parameter("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar))
            ' Student identities and situations are fetched once per distinct key, not once per
            ' row. For example, 30 rows from 28 students give 28 lookups in one dictionary.
            Dim dAluno As Dictionary(Of Integer, IdentAluno) = New UtilService().DaIdentAlunos(tAlunosMatriculadosOmais.Distinct("FK_Aluno"))
            Dim dSituacao As Dictionary(Of Integer, SituacaoMatricula) = New UtilService().HashSituacao(tAlunosMatriculadosOmais.Distinct("FK_SituacaoMatricula"))

            For Each dr As DataRow In tAlunosMatriculadosOmais.Rows
                ' The student is read with the dictionary indexer, so a FK_Aluno that
                ' DaIdentAlunos did not return raises an exception. A missing situation instead
                ' falls back to an empty SituacaoMatricula.
                Dim aluno As IdentAluno = dAluno(dr.Try("FK_Aluno", 0))
                Dim situacao As SituacaoMatricula = dSituacao.Try(dr.Try("FK_SituacaoMatricula", 0), New SituacaoMatricula)
                items.Add(New MatriculaDTO.MatriculaNaDisciplina() With {
                          .PK_Matricula = dr.Try("PK_Matricula", 0),
                          .Aluno = aluno.Nome,
                          .FK_Aluno = aluno.Pk_IdentAluno,
                          .Ordem = dr.Try("Ordem", 0),
                          .Processo = aluno.NumeroProcesso,
                          .FK_Disciplina = pkDisciplina,
                          .FK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar,
                          .FK_Turma = pkTurma,
                          .FK_LinhaMatricula = dr.Try("PK_LinhaMatricula", 0),
                          .FK_SituacaoMatricula = situacao.Pk_SituacaoMatricula,
                          .SituacaoMatricula = situacao.Abreviatura,
                          .IsCEI = dr.Try("Cei", False),
                          .FK_Nivel = dr.Try("FK_Nivel", 0)
                          })
            Next
        End Using
        Return items
    End Function

    ''' <summary>
    ''' Resolves a single enrolment line into its discipline, student, curriculum and shift keys,
    ''' and flags whether the discipline is a practical one.
    ''' </summary>
    Public Function ListarDisciplinaEAluno(pkLinhaMatricula As Integer) As MatriculaDTO.MatriculaEDisciplina
        ' The left join on CorrespondenciaTipoDisciplinasSecundario keeps lines that have no type
        ' mapping. In that case PK_TipoDisciplina comes back null and is read with 0 as the
        ' fallback.
        Using tDadosDisc As DataTable = _
           DALENSINOBASICO.DB.Select(Disciplina.Columns.NomeExtenso & " Disciplina", _
                       InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " PK_Aluno", _
                       Disciplina.Columns.Pk_Disciplina & " PK_Disciplina", _
                       MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " PK_GrupoOpcaoDisciplinar", _
                       InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " PK_Matricula", _
                       MatrizCurricular.Columns.Pk_MatrizCurricular & " PK_MatrizCurricular", _
                       OfertaCurricular.Columns.Pk_OfertaCurricular & " PK_OfertaCurricular", _
                       OfertaTurno.Columns.Pk_OfertaTurno & " PK_OfertaTurno", _
                       CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " PK_TipoDisciplina", _
                       OfertaTurno.Columns.Numero & " Turno", _
                       MatrizCurricular.Columns.SubCategoria & " SubCategoria", _
                       MatrizCurricular.Columns.Categoria & " Categoria", _
                       InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " PK_Ano") _
                           .From(Disciplina.Schema) _
                           .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                           .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                           .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                           .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                           .InnerJoin(InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                           .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                           .Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(pkLinhaMatricula).ExecuteDataSet().Tables(0)
            ' An unknown line key gives an empty DTO, not Nothing. If the left join yields several
            ' rows, only the first one is used.
            If tDadosDisc.Rows.Count = 0 Then Return New MatriculaDTO.MatriculaEDisciplina
            Dim dr As DataRow = tDadosDisc.Rows(0)

            Dim medResult As New MatriculaDTO.MatriculaEDisciplina
            medResult.Disciplina = dr.Try("Disciplina")
            medResult.PK_Aluno = dr.Try("PK_Aluno", 0)
            medResult.PK_Disciplina = dr.Try("PK_Disciplina", 0)
            medResult.PK_GrupoOpcaoDisciplinar = dr.Try("PK_GrupoOpcaoDisciplinar", 0)
            medResult.PK_Matricula = dr.Try("PK_Matricula", 0)
            medResult.PK_MatrizCurricular = dr.Try("PK_MatrizCurricular", 0)
            medResult.PK_OfertaCurricular = dr.Try("PK_OfertaCurricular", 0)
            medResult.PK_OfertaTurno = dr.Try("PK_OfertaTurno", 0)
            medResult.PK_TipoDisciplina = dr.Try("PK_TipoDisciplina", 0)
            medResult.Turno = dr.Try("Turno", 0)
            medResult.PK_Ano = dr.Try("PK_Ano", 0)
            ' The flag is true when the subcategory text is exactly "Prática simulada" or the
            ' category is one of the two internship texts. Any other spelling gives false.
            medResult.DisciplinaPratica = dr.Try("SubCategoria") = "Prática simulada" OrElse dr.Try("Categoria").IsIn("Estágio Formativo (CRE)", "Estágio Formativo (UFCD)")
            Return medResult

        End Using
    End Function

    ''' <summary>
    ''' Loads the whole Matricula entity by key just to read its Cei flag.
    ''' </summary>
    Public Function AlunoCEI(idMatric As Integer) As Boolean

        Return New InovarDal.DALENSINOBASICO.Matricula(idMatric).Cei

    End Function

    ''' <summary>
    ''' Returns True when an upsert must be rejected. That happens when the new situation is one of
    ''' codes 1, 6, 8 or 9, and another enrolment of the same student in the same class already has
    ''' one of those codes.
    ''' </summary>
    Public Function VerificaSeMatriculaJaExisteAntesUpsert(
            pkMatricula As Integer,
            pkAluno As Integer,
            pkTurma As Integer,
            pkSituacaoMatricula As Integer) As Boolean


        Dim logser As New LogService("", "")

        ' The query leaves out the enrolment being saved (Pk_Matricula not equal), so a record is
        ' never counted as a duplicate of itself.
        Using tExistentes As DataTable = DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " FK_Situacao") _
                                             .From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
                                             .Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsNotEqualTo(pkMatricula).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0)
            If tExistentes.Rows.Count = 0 Then Return False
            Dim situacoesQueSobrepoecom As Integer() = {1, 6, 8, 9}
            Dim fksExistentes As List(Of Integer) = tExistentes.Distinct("FK_Situacao")

            ' Only the incoming situation decides whether overlap matters. With situation 5 the
            ' result is False even if conflicting rows exist.
            If Not situacoesQueSobrepoecom.Contains(pkSituacaoMatricula) Then Return False

            ' Example: saving situation 1 while another row for the same student and class has
            ' situation 6 gives an intersection of {6}, so the rejection is logged and True is
            ' returned. If the other rows only have situation 5, the result is False.
            If situacoesQueSobrepoecom.Intersect(fksExistentes).Count > 0 Then
                ' The log attaches every enrolment of that student in that class, including the
                ' one being saved, as context for the rejection.
                logser.SetLog("3FAC3FC6-ADF3-45E7-95A9-38D1A4D716E1", "Upsert com PK_Matricula '{0}', FK_Aluno '{1}', FK_Turma '{2}' e FK_SituacaoDaMatricula '{3}' rejeitado.".FormatWith(pkMatricula, pkAluno, pkTurma, pkSituacaoMatricula), DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
                                             .Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0))
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' Reads only the student key through a scalar query instead of loading the full entity.
    ''' </summary>
    Public Function DaIDAlunoDaMatricula(pkMatricula As Integer) As Integer
        Return DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(InovarDal.DALENSINOBASICO.Matricula.Schema).Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula).ExecuteScalar(Of Integer)
    End Function

    Public Function VerificaSeEncEdcRepresentanteDosPais(pkMatricula As Integer) As Boolean
        Return New InovarDal.DALENSINOBASICO.Matricula(pkMatricula).RepresentanteDosPais
    End Function

    Public Function DaDadosMatricula(pkMatricula As Integer) As InovarDal.DALENSINOBASICO.Matricula
        Return New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
    End Function
    ''' <summary>
    ''' Two entity loads by key: first the enrolment line, then its OfertaTurno, whose Numero is the
    ''' shift number.
    ''' </summary>
    Public Function DaNumeroTurno(pkLinhaMatricula As Integer) As Integer

        Dim oRelAlunoTurma As New InovarDal.DALENSINOBASICO.LinhaMatricula(pkLinhaMatricula)
        Dim oTurno As New InovarDal.DALENSINOBASICO.OfertaTurno(oRelAlunoTurma.Fk_OfertaTurno)

        Return oTurno.Numero

    End Function


    ''' <summary>
    ''' Decides whether a student visible on a grade sheet should stay listed given the start date
    ''' of a single period. Students with pief False always appear.
    ''' </summary>
    Friend Function VerificaSeAlunoPIEFDeveAparecerNaPauta(pief As Boolean, dataConclusao As Date, dataInicioPeriodo As Date) As Boolean
        If pief = False Then Return True

        ' Se não estiver concluído, aparece
        If dataConclusao.Date = New Date(1900, 1, 1).Date Then Return True

        ' Se concluído a partir do início do período, aparece
        If dataConclusao.Date >= dataInicioPeriodo Then Return True

        ' Caso contrário, não aparece
        Return False

    End Function
    ''' <summary>
    ''' Overload that works by period number. Only periods 2 and 3 can hide a student, and only when
    ''' the completion date falls before that period's start. Any other period number keeps the
    ''' student listed.
    ''' </summary>
    Friend Function VerificaSeAlunoPIEFDeveAparecerNaPauta(pief As Boolean, dataConclusao As Date, periodo As Integer, inicio2p As Date, inicio3p As Date) As Boolean
        If pief = False Then Return True

        ' Se não estiver concluído, aparece
        If dataConclusao.Date = New Date(1900, 1, 1).Date Then Return True

        ' Example: a student who finished before the start of period 3 is hidden in period 3 but
        ' still shown in period 2, if the completion date is on or after inicio2p.
        Select Case periodo
            Case 2
                If dataConclusao.Date < inicio2p Then Return False
            Case 3
                If dataConclusao.Date < inicio3p Then Return False
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Loads every line of the shift into a SubSonic collection, then projects their keys. The
    ''' projection is lazy, but the rows are already in memory.
    ''' </summary>
    Public Function ListaLinhasMatriculasDaOfertaTurno(pkOfertaTurno As Integer) As IEnumerable(Of Integer)


        Return (New LinhaMatriculaCollection).Where(LinhaMatricula.Columns.Fk_OfertaTurno, pkOfertaTurno).Load().Select(Function(x) x.Pk_LinhaMatricula)

    End Function


    ''' <summary>
    ''' Treats the cycle as finished when the student's path has a row for the level's final year
    ''' marked Transita = True.
    ''' </summary>
    Public Function VerificarSeAlunoTerminouCiclo(pkAluno As Integer, pkNivelEnsino As Integer) As Boolean

        Dim res As Boolean
        Dim utilService As New UtilService
        Dim currServ As New CurriculosServiceNovoLayout
        Dim collOfAnosDoNivel As New NomeAnoEscolarCollection
        collOfAnosDoNivel.Where(NomeAnoEscolar.Columns.Fk_NivelEnsino, pkNivelEnsino).Load()

        ' This guard matters: Max over an empty collection would throw.
        If (collOfAnosDoNivel.Count = 0) Then Return False

        Using anosFrequentadosPeloAluno As DataTable = currServ.DaAnosLectivosDeCadaAnoDoPercursoDoNivel(pkAluno, pkNivelEnsino, True)
            ' The final year is taken as the highest NomeAnoEscolar key of the level. That key is
            ' concatenated into a DataTable.Select filter over the rows that
            ' CurriculosServiceNovoLayout returns.
            Dim drsTransita() As DataRow = anosFrequentadosPeloAluno.Select("Fk_Ano = " & (From nomeAno As NomeAnoEscolar In collOfAnosDoNivel Select nomeAno.Pk_NomeAnoEscolar).Max & " AND Transita = True")
            res = (drsTransita.Length > 0)
        End Using

        Return res

    End Function


    ''' <summary>
    ''' Combines two sources: the PAF grade comes from the Habilitacao returned by ECTService, and
    ''' the project and its date come from the MatriculaAlunoPAF row keyed by the enrolment.
    ''' </summary>
    Public Function ListarNotaEProjectoPAF(pkMatricula As Integer) As DTONotaProjectoPAF
        ' Busca a Nota que está no PECG
        Dim vPECG As Habilitacao = ECTService.GetHabilitacao(pkMatricula)

        ' Busca o projecto e Data do Projecto
        Dim vMAP As New MatriculaAlunoPAF(MatriculaAlunoPAF.Columns.Fk_Matricula, pkMatricula)

        Return New DTONotaProjectoPAF With {.Data = vMAP.DataNota, .Nota = vPECG.Paf, .Projecto = vMAP.Projecto}
    End Function


    ''' <summary>
    ''' For the vocational track, all three DTO fields come from HabilitacaoVocacional. Projecto is
    ''' selected as a constant empty string so that ExecuteTypedList can fill that property.
    ''' </summary>
    Public Function ListarNotaEProjectoPAFVoc(fkAluno As Integer, fkCurso As Integer) As DTONotaProjectoPAF
        Dim habilitacaoVocacional = DALIDENT.DB.Select(InovarDal.DALIDENT.HabilitacaoVocacional.Columns.DataConclusao & " Data",
                                                InovarDal.DALIDENT.HabilitacaoVocacional.Columns.Paf & " Nota",
                                                "'' AS Projecto").From(InovarDal.DALIDENT.HabilitacaoVocacional.Schema).Where(InovarDal.DALIDENT.HabilitacaoVocacional.Columns.Fk_Aluno).IsEqualTo(fkAluno) _
                                                                  .And(InovarDal.DALIDENT.HabilitacaoVocacional.Columns.Fk_Curso).IsEqualTo(fkCurso).ExecuteTypedList(Of DTONotaProjectoPAF)
        ' With no matching row the caller gets a DTO with grade 0 and an empty project, not
        ' Nothing. With several rows, the first one returned is used.
        If (IsNothing(habilitacaoVocacional) OrElse habilitacaoVocacional.Any = False) Then
            Return New DTONotaProjectoPAF With {.Data = Nothing, .Nota = 0, .Projecto = ""}
        Else
            Return habilitacaoVocacional.FirstOrDefault
        End If
    End Function

    ''' <summary>
    ''' TOP 1 combined with a descending sort on DataMatricula picks the class of the enrolment made
    ''' last within that school year.
    ''' </summary>
    Public Function ListarUltimoIDTurmaQueOAlunoFrequentouNoAnoLectivo(pkAluno As Integer, anoLectivo As Integer) As Integer
        Using tTurmasFrequentadas As DataTable = _
            DALENSINOBASICO.DB.Select("TOP 1 " & Turma.Columns.Pk_Turma) _
            .From(Turma.Schema) _
            .InnerJoin(InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).OrderDesc(InovarDal.DALENSINOBASICO.Matricula.Columns.DataMatricula).ExecuteDataSet.Tables(0)
            Return tTurmasFrequentadas.FirstCell(Of Integer)(0)
        End Using
    End Function


    ''' <summary>
    ''' Converts a process number into the student key through AlunoService, then lists that
    ''' student's classes.
    ''' </summary>
    Public Function ListarTurmasDoProcesso(processo As Integer) As List(Of Integer)
        Return ListarTurmasDoAluno((New AlunoService).GetPKAluno(processo))
    End Function


    Public Function ListarTurmasDoAluno(pkAluno As Integer) As List(Of Integer)
        ' For an Integer, comparing with Nothing means comparing with 0, so key 0 returns an empty
        ' list without querying.
        If pkAluno = Nothing Then Return New List(Of Integer)
        ' Enrolments without a class are excluded by the IsNotNull filter. A student enrolled
        ' twice in the same class gets that class key twice.
        Return (DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma) _
                       .From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
                       .Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsNotNull _
                       .ExecuteDataSet.Tables(0)).ColumnAsList(Of Integer)()
    End Function


    ''' <summary>
    ''' Same as ListarTurmasDoAluno, restricted through the Turma join to a single school year. A
    ''' year of 0 is treated as missing.
    ''' </summary>
    Public Function ListarTurmasDoAlunoNoAnoLectivo(pkAluno As Integer, anoLectivo As Integer) As List(Of Integer)
        If pkAluno = Nothing Then Return New List(Of Integer)
        If anoLectivo = Nothing Then Return New List(Of Integer)

        Return (DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma) _
                       .From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
                       .InnerJoin(Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                       .Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsNotNull _
                       .ExecuteDataSet.Tables(0)).ColumnAsList(Of Integer)()
    End Function

    ''' <summary>
    ''' True if the enrolment has at least one line in any of the given curricula whose line
    ''' situation is 1, 6, 8, 2 or 7.
    ''' </summary>
    Public Function VerificarSeMatriculaFrequentaAlgumaDasMatrizesCurriculares(pkMatricula As Integer, pksMatrizCurricular As IEnumerable(Of Integer)) As Boolean
        If pkMatricula = Nothing Then Return False
        ' An empty list of curricula returns False before querying. Count enumerates the sequence
        ' once here, and it is enumerated again when the IN clause is built.
        If pksMatrizCurricular.Count = 0 Then Return False
        Using tResultados As DataTable = _
            DALENSINOBASICO.DB.Select(LinhaMatricula.Columns.Fk_Matricula).From(LinhaMatricula.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(OfertaCurricular.Columns.Fk_MatrizCurricular).In(pksMatrizCurricular).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 6, 8, 2, 7) _
            .ExecuteDataSet.Tables(0)
            Return tResultados.Rows.Count > 0
        End Using

    End Function

    ''' <summary>
    ''' For each discipline entry, finds the enrolment line for the matricula, discipline and option
    ''' group. It logs the line as it was before the change, then sets situation 1 or 5 and saves
    ''' with the user and IP for auditing.
    ''' </summary>
    Public Sub GravarSituacoesDisciplinas(matriculaId As Integer, situacoes As IEnumerable(Of MatriculadoDisciplina), user As String, ip As String)
        Dim log As New LogService(user, ip)
        For Each situacao As MatriculadoDisciplina In situacoes
            Dim pkLinhaMatricula As Integer = DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(matriculaId, situacao.DisciplinaId, situacao.GrupoOpcaoDisciplinarId)
            Dim linha As New LinhaMatricula(pkLinhaMatricula)
            If linha.IsNew Then
            Else
                ' The log is written before the fields change, so it records the earlier
                ' situation.
                log.SetLog(Of LinhaMatricula)("7065AE71-354F-4FC4-B0F0-822BCBD41896", linha)
                If situacao.Matricular Then
                    ' Re-enrolling clears the situation date. Cancelling with situation 5 stamps
                    ' it with the current local time.
                    linha.Fk_SituacaoMatricula = 1
                    linha.DataSituacaoHasValue = False
                Else
                    linha.Fk_SituacaoMatricula = 5
                    linha.DataSituacao = Now
                End If
                linha.Save(UtilService.BuildBySubSonic(user, ip, 50))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts distinct school years, not enrolments, with level 1, 2, 3 or 4. Grouping on
    ''' AnoLectivo makes two classes in the same year count once, so enrolments in two classes of
    ''' one year plus one in another year give 2.
    ''' </summary>
    Public Function GetNumeroAnosNoPre(alunoId As Integer) As Integer
        Using tMatriculas As DataTable = _
            DALENSINOBASICO.DB.Select(Turma.AnoLectivoColumn.Group("")) _
            .From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
            .InnerJoin(Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
            .Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(alunoId).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel).In(1, 2, 3, 4) _
            .ExecuteDataSet.Tables(0)

            Return tMatriculas.Rows.Count
        End Using
    End Function

    ''' <summary>
    ''' Counts the enrolment's active lines (situation 1) whose curriculum discipline is 12, 25 or
    ''' 26. Any such line makes the result True.
    ''' </summary>
    Public Function VerificarMatriculaTemMoral(matriculaId As Integer) As Boolean
        Dim countMoral As Integer = _
            DALENSINOBASICO.DB.Select(MatrizCurricular.Fk_DisciplinaColumn.Count("")) _
            .From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(MatrizCurricular.Columns.Fk_Disciplina).In(12, 25, 26) _
            .And(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(matriculaId) _
            .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1) _
            .ExecuteScalar(Of Integer)
        Return countMoral > 0
    End Function

End Class
End Namespace
