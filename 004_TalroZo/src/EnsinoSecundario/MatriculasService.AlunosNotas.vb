' Builds the grade and absence sheet for one class and subject, and answers two per-student
' questions about enrolments: whether a school year is being repeated, and which EscalaoAse value
' an enrolment holds. The sheet method runs one grouped query for the enrolment lines. It then
' loads every lookup it needs once, up front: situations, student identities, assessment items,
' exam registrations and per-period absence DTOs. After that it walks the query rows and joins
' them to these lookups in memory. The repeater check looks first at the student's own enrolments
' in earlier school years and then falls back to the school-path table in the identity database.
Imports System.Collections.Generic
Imports System.Linq
Imports InovarDal
Imports SubSonic
Imports TalroZo.DALDTOs
Imports i9.relatorios.consulta
Imports Faturacao.Services
Imports InovarDal.DALIDENT
Imports System.Data
Imports Faturacao.NotasDebito
Imports MilaLia.Core.Extensions.Extensions
Imports InovarDal.DALFaturacao
Imports TalroZo.GLOBAL_
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions.Extensions.Strings
Imports MilaLia.Core.Extensions.Extensions.Numerics
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Extensions.TimeSpans
Imports MilaLia.Core


Namespace EnsinoSecundario
Partial Public Class MatriculasService

  ''' <summary>
  ''' Returns one DTO per enrolment line that matches the class, subject and option group. Grades,
  ''' assessment descriptions, absences for three periods, exam marks and the effective situation
  ''' are merged into each DTO. The list follows the curricular order of the query.
  ''' </summary>
  Public Function DaListaAlunosTurmaDisciplinaParaNotas(pkTurma As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, pkGrupoOpcaoDisciplinar As Integer, datasLectivas As List(Of DateTime)) As List(Of DTOAlunosNotasFaltasDisciplinaSecundario)
    Dim retorno As New List(Of DTOAlunosNotasFaltasDisciplinaSecundario)


    ' Every selected column uses GroupBy, so the SQL groups by all of them and collapses identical
    ' rows produced by the joins. The appended HAVING filters can only use grouped columns. The
    ' left outer joins keep enrolment lines that have no grade records, so their grade columns
    ' come back null. Lines whose Fk_SituacaoMatricula is 5 are excluded.
    Dim sqlQuery As String = DALENSINOBASICO.DB.
                              Select(New SubSonic.Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "Fk_SituacaoMatricula", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatricula.TransitaAnoColumn, "TransitaAno", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatricula.Fk_MatriculaColumn, "Fk_Matricula", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatricula.Fk_OfertaTurnoColumn, AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "Fk_Disciplina", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(MatrizCurricular.OrdemColumn, AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "Fk_SituacaoDaMatricula", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, "Pk_Turma", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Matricula.DataMatriculaColumn, "DataMatricula", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Matricula.AlunoPIEFColumn, "PIEF", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Matricula.AlunoComNEEColumn, "NEE", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Fk_Alinea1PeriodoColumn, "Fk_Alinea1Periodo", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Fk_Alinea2PeriodoColumn, "Fk_Alinea2Periodo", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Fk_Alinea3PeriodoColumn, "Fk_Alinea3Periodo", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Nota1PColumn, "Avaliacao1Periodo", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Nota2PColumn, "Avaliacao2Periodo", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Nota3PColumn, "Avaliacao3Periodo", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Nota1PDescricaoColumn, "Avaliacao1PeriodoDescricao", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Nota2PDescricaoColumn, "Avaliacao2PeriodoDescricao", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Nota3PDescricaoColumn, "Avaliacao3PeriodoDescricao", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Nota1PPositivaColumn, "Avaliacao1PeriodoPositiva", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Nota2PPositivaColumn, "Avaliacao2PeriodoPositiva", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNota.Nota3PPositivaColumn, "Avaliacao3PeriodoPositiva", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(Curso.Fk_NivelEnsinoColumn, "Fk_NivelEnsino", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNotasSecundario.Nota_CifColumn, "CIF", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNotasSecundario.Nota_Ce_1_1Column, "Exame1F", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNotasSecundario.Nota_Ce_2Column, "Exame2F", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(LinhaMatriculaNotasSecundario.NotaCFColumn, "ClassificacaoFinal", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, "Fk_TurmaOfertaCurricular", AggregateFunction.GroupBy)
                                     ).
      From(LinhaMatricula.Schema).
      InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
      InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
      InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
      InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
      InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
      InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
      LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).
           LeftOuterJoin(LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn, LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn).
    BuildSqlStatement() & " HAVING " _
    & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma " _
    & "AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina " _
    & "AND " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = @pkGrupoOpcaoDisciplinar " _
    & "AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"

    ' A value of zero or less means every shift of the offer is included. The pkOfertaTurno
    ' parameter is still bound below in every case, so the SQL text and parameter list never fall
    ' out of step.
    If pkOfertaTurno > 0 Then
      sqlQuery &= " AND " & LinhaMatricula.Columns.Fk_OfertaTurno & " = @pkOfertaTurno"
    End If

    ' Ordering is only by the curricular order column, so rows with equal Ordem have no defined
    ' order among themselves.
    sqlQuery &= " ORDER BY " & MatrizCurricular.Columns.Ordem

    Dim utilServiceGlobal As New GLOBAL_.UtilService

    ' Parameters are bound by name and match the @ placeholders appended to the SQL text above.
    Dim dtDados = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery,
                                     SQL.Parameter(Of Integer)("pkTurma", pkTurma),
                                     SQL.Parameter(Of Integer)("pkDisciplina", pkDisciplina),
                                     SQL.Parameter(Of Integer)("pkGrupoOpcaoDisciplinar", pkGrupoOpcaoDisciplinar),
                                     SQL.Parameter(Of Integer)("pkOfertaTurno", pkOfertaTurno))

    dtDados.UnNullify()

    ' Situations from both the enrolment and the enrolment line go into one lookup, because the
    ' per-row logic below may pick either of them as the effective situation.
    Dim lstSituacoes = dtDados.Distinct(Of Integer)("Fk_SituacaoDaMatricula")
    lstSituacoes.AddRange(dtDados.Distinct(Of Integer)("Fk_SituacaoMatricula"))

    Dim hSituacoes = EnsinoBasico.UtilService.HashSituacao(lstSituacoes)
    Dim lstAlunos = dtDados.Distinct(Of Integer)("Fk_Aluno")
    ' One batched load of identity data for all distinct students, so the loop below reads hAlunos
    ' by student id instead of querying per row.
    Dim hAlunos = EnsinoBasico.UtilService.DaIdentAlunos(lstAlunos)

    Dim mService As New EnsinoBasico.TurmaServiceNovoLayout
    Dim hAnoCurricularTurma = mService.VerificaAnoTurmaPelaTurma(pkTurma)

    ' Loads exam registrations for students enrolled in this class and this subject. Only teaching
    ' levels present in dtDados are included, and only enrolments whose situation is 1 or 6. The
    ' aliases become the column names read in the loop.
    Dim dtExames = DALENSINOBASICO.DB.Select("DISTINCT " & RegistoExame.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                                            RegistoExame.Columns.NotaExame1Fase & " Fk_NotaExame",
                                            RegistoExame.Columns.AlunoExterno & " Externo",
                                            RegistoExame.Columns.NotaExame2Fase & " NotaExame2Fase").
      From(RegistoExame.Schema).
      InnerJoin(Matricula.Fk_AlunoColumn, RegistoExame.Fk_AlunoColumn).
      Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).
      And(RegistoExame.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
      And(RegistoExame.Columns.Fk_NivelEnsino).In(dtDados.Distinct("Fk_NivelEnsino")).
      And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
      ExecuteDataSet().Tables(0)


    ' The assessment item ids from all three periods are pooled, so a single lookup serves every
    ' period's description.
    Dim lstAlineas = dtDados.Distinct(Of Integer)("Fk_Alinea1Periodo")
    lstAlineas.AddRange(dtDados.Distinct(Of Integer)("Fk_Alinea2Periodo"))
    lstAlineas.AddRange(dtDados.Distinct(Of Integer)("Fk_Alinea3Periodo"))
    Dim hAlineas = EnsinoBasico.UtilService.HashAvaliacaoAlineas(lstAlineas)


    Dim pdasService As New EnsinoBasico.PDAsService


    ' Absence data is fetched once per period for the whole class. Each row then finds its own
    ' entry by enrolment and subject rather than issuing three queries per student.
    Dim lstPDas1Periodo = pdasService.DaPDAsEFaltasTurma(pkTurma, 1, False, False)
    Dim lstPDas2Periodo = pdasService.DaPDAsEFaltasTurma(pkTurma, 2, False, False)
    Dim lstPDas3Periodo = pdasService.DaPDAsEFaltasTurma(pkTurma, 3, False, False)

    For Each dr As DataRow In dtDados.Rows

      ' DataRow column lookup in .NET ignores case when only one column matches, so "FK_Matricula"
      ' reads the "Fk_Matricula" alias.
      Dim fkMatricula As Integer = dr.Try("FK_Matricula", 0)
      Dim fkDisciplina As Integer = dr.Try("FK_Disciplina", 0)

      Dim dtoPDAs1Periodo = lstPDas1Periodo.Find(Function(a As DTOPDAFaltasAluno) a.PkMatricula = fkMatricula AndAlso a.PkDisciplina = fkDisciplina)
      Dim dtoPDAs2Periodo = lstPDas2Periodo.Find(Function(a As DTOPDAFaltasAluno) a.PkMatricula = fkMatricula AndAlso a.PkDisciplina = fkDisciplina)
      Dim dtoPDAs3Periodo = lstPDas3Periodo.Find(Function(a As DTOPDAFaltasAluno) a.PkMatricula = fkMatricula AndAlso a.PkDisciplina = fkDisciplina)

      ' A missing match becomes a freshly constructed DTO, so the absence reads further down never
      ' dereference Nothing.
      If dtoPDAs1Periodo Is Nothing Then
        dtoPDAs1Periodo = New DTOPDAFaltasAluno
      End If

      If dtoPDAs2Periodo Is Nothing Then
        dtoPDAs2Periodo = New DTOPDAFaltasAluno
      End If

      If dtoPDAs3Periodo Is Nothing Then
        dtoPDAs3Periodo = New DTOPDAFaltasAluno
      End If

      Dim PkLinhaMatricula As Integer = dr.Try("Pk_LinhaMatricula", 0)
      Dim PkAluno As Integer = dr.Try("Fk_Aluno", 0)
      Dim PkAlinea1Periodo = dr.Try("Fk_Alinea1Periodo", 0)
      Dim PkAlinea2Periodo = dr.Try("Fk_Alinea2Periodo", 0)
      Dim PkAlinea3Periodo = dr.Try("Fk_Alinea3Periodo", 0)
      ' Exam and internal-score columns default to 0 when absent, while the final classification
      ' is read as text and defaults to an empty string.
      Dim CIF = dr.Try("CIF", 0)
      Dim Exame1F = dr.Try("Exame1F", 0)
      Dim Exame2F = dr.Try("Exame2F", 0)
      Dim ClassificacaoFinal = dr.Try(Of String)("ClassificacaoFinal", "")
      Dim Avaliacao1Periodo = dr.Try("Avaliacao1Periodo")
      Dim Avaliacao2Periodo = dr.Try("Avaliacao2Periodo")
      Dim Avaliacao3Periodo = dr.Try("Avaliacao3Periodo")

      Dim NotaExame As String = ""
      Dim NotaExame2Fase As String = ""
      Dim Externo As Boolean = False

      ' DataTable.Select filters the preloaded exam table in memory. Only the first matching row
      ' is used. With no match, both exam marks stay empty strings and Externo stays False.
      Dim dr2 = dtExames.Select("Fk_Aluno = " & PkAluno)
      If dr2.Count > 0 Then
        NotaExame = dr2(0).Try("Fk_NotaExame")
        NotaExame2Fase = dr2(0).Try("NotaExame2Fase")
        Externo = dr2(0).Try(Of Boolean)("Externo", False)
      End If

      ' hAlineas is keyed by assessment item id. The three keys come from the same rows that built
      ' the lookup.
      Dim Avaliacao1PeriodoDescricao = hAlineas(PkAlinea1Periodo).Valor
      Dim Avaliacao2PeriodoDescricao = hAlineas(PkAlinea2Periodo).Valor
      Dim Avaliacao3PeriodoDescricao = hAlineas(PkAlinea3Periodo).Valor


      ' Each period contributes two absence counts, read from that period's matched or newly
      ' constructed DTO.
      Dim PdasnaoJust1Periodo As Integer = dtoPDAs1Periodo.FaltasJustificadas
      Dim Pdasjust1Periodo As Integer = dtoPDAs1Periodo.FaltasInjustificadasEDisciplinares
      Dim PdasnaoJust2Periodo As Integer = dtoPDAs2Periodo.FaltasJustificadas
      Dim Pdasjust2Periodo As Integer = dtoPDAs2Periodo.FaltasInjustificadasEDisciplinares
      Dim PdasnaoJust3Periodo As Integer = dtoPDAs3Periodo.FaltasJustificadas
      Dim Pdasjust3Periodo As Integer = dtoPDAs3Periodo.FaltasInjustificadasEDisciplinares

      Dim dadosAluno As IdentAluno = hAlunos(PkAluno)

      ' The enrolment's situation is the starting point, and 1 is used when it is missing. A
      ' line-level situation that fails IsIn(1, 8) replaces it. For example, with an enrolment
      ' situation of 1 and a line situation of 10, the effective situation becomes 10. A line
      ' situation of 1 or 8 keeps the enrolment's value.
      Dim pkSituacao As Integer = dr.Try("Fk_SituacaoDaMatricula", 1)
      Dim pkSituacaoLinha As Integer = dr.Try(LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
      If Not (pkSituacaoLinha).IsIn(1, 8) Then
        pkSituacao = pkSituacaoLinha
      End If

      ' For situation 1 the shown date is the enrolment date; for any other situation it is the
      ' situation date. Either one falls back to 1 January 1900 when missing.
      Dim dataSituacao As DateTime = dr.Try("DataSituacao", New DateTime(1900, 1, 1))
      If pkSituacao = 1 Then
        dataSituacao = dr.Try("DataMatricula", New DateTime(1900, 1, 1))
      End If

      Dim dadosSituacao As SituacaoMatricula = hSituacoes(pkSituacao)
      ' Pk_Turma is the alias of Matricula.Fk_Turma, meaning the class the student is formally
      ' enrolled in. The HAVING filter instead matched the curricular offer's class.
      Dim pkTurmaMatricula As Integer = utilServiceGlobal.TryGetValue(dr("Pk_Turma"), 0)
      Dim NumOrdem As Integer = utilServiceGlobal.TryGetValue(dr("NumeroOrdem"), 0)

      ' The two classes differ when a student from another class attends this class's curricular
      ' offer. In that case the order number comes from the MatriculaSecundarioExtra record for
      ' this class and enrolment, if one exists. Otherwise the number from the student's own
      ' enrolment is kept.
      If Not pkTurma = pkTurmaMatricula Then

        Dim matSecExtra As MatriculaSecundarioExtra = DALENSINOBASICO.DB.
                      Select().
                      From(MatriculaSecundarioExtra.Schema).
                      Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).
                      And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(CInt(dr(Matricula.Columns.Pk_Matricula))).ExecuteSingle(Of MatriculaSecundarioExtra)()

        If matSecExtra IsNot Nothing Then NumOrdem = matSecExtra.Numeracao

      End If
      ' Argument order must match the DTO constructor. Only the third-period positive flag is
      ' passed, and it defaults to False.
      retorno.Add(New DTOAlunosNotasFaltasDisciplinaSecundario(dadosAluno.Pk_IdentAluno,
                                                               fkMatricula, NumOrdem, dadosAluno.NumeroProcesso, dadosAluno.Nome,
                                                               dataSituacao,
                                                               Avaliacao1Periodo,
                                                               PkAlinea1Periodo,
                                                               Avaliacao1PeriodoDescricao,
                                                               PdasnaoJust1Periodo,
                                                               Pdasjust1Periodo,
                                                               Avaliacao2Periodo,
                                                               PkAlinea2Periodo,
                                                               Avaliacao2PeriodoDescricao,
                                                               PdasnaoJust2Periodo,
                                                               Pdasjust2Periodo,
                                                               Avaliacao3Periodo,
                                                               PkAlinea3Periodo,
                                                               Avaliacao3PeriodoDescricao,
                                                               PdasnaoJust3Periodo,
                                                               Pdasjust3Periodo,
                                                               NotaExame,
                                                               pkSituacao,
                                                               dadosSituacao.Descricao,
                                                               dadosSituacao.Abreviatura,
                                                               dr.Try(Of Boolean)("Avaliacao3PeriodoPositiva", False), CIF, Exame1F, Exame2F, ClassificacaoFinal, Externo, NotaExame2Fase))

    Next

    Return retorno

  End Function


  ''' <summary>
  ''' Kept as a thin wrapper so existing callers reach the general check unchanged.
  ''' </summary>
  <Obsolete("A função VerificaSeAlunoERepetente já inclui as validações necessárias para turmas do Pré/1º ciclo")>
  Public Function VerificaSeAlunoERepetentePrimeiroCiclo(idAluno As Integer, anoEscolar As Integer, anoLectivoActual As Integer) As Boolean
    Return VerificaSeAlunoERepetente(idAluno, anoEscolar, anoLectivoActual)
  End Function

  ''' <summary>
  ''' Função genérica que verifica se é repetente no ano/nível escolar
  ''' Para o 1º Ciclo, como tem níveis distintos, devem ser verificados os anos escolares e om os níveis
  '''  em que foi matriculado
  ''' Para os restantes níveis usa apenas a verificação dos anos escolares
  ''' </summary>
  ''' <param name="idAluno"></param>
  ''' <param name="anoEscolar"></param>
  ''' <param name="anoLectivoActual"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function VerificaSeAlunoERepetente(idAluno As Integer, anoEscolar As Integer, anoLectivoActual As Integer) As Boolean

    ' The school year is compared directly against the level derived from each past enrolment.
    Dim nivel As Integer = anoEscolar

    ' Years below 4 always return False, so no query runs for them.
    If nivel < 4 Then
      Return False
    End If

    ' Loads every enrolment of the student in school years before the current one, together with
    ' the year of the class each enrolment belongs to.
    Dim dtMatriculas As DataTable = DALENSINOBASICO.DB.
    Select(Matricula.Columns.Pk_Matricula,
           Matricula.Columns.Fk_Nivel,
           Matricula.Columns.AlunoPIEF,
           Matricula.Columns.NivelPIEF,
           Turma.Columns.Fk_Ano).
    From(Matricula.Schema).
    InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
    Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
    And(Turma.Columns.AnoLectivo).IsLessThan(anoLectivoActual).
    ExecuteDataSet().Tables(0)


    ' Level per enrolment: a class year below 9 uses the enrolment's own Fk_Nivel, and a higher
    ' one uses the class year. A PIEF student's NivelPIEF then overrides that level, falling back
    ' to it when NivelPIEF is missing. For example, class year 5 with Fk_Nivel 4 gives 4, class
    ' year 10 gives 10, and a PIEF enrolment with NivelPIEF 6 gives 6. The query is deferred, so
    ' it runs at the HasItems call.
    Dim rows = (From r As DataRow In dtMatriculas.Rows
                Select New With {.r = r, .nivelTurmaAluno = If(r.Try(Turma.Columns.Fk_Ano, 0) < 9, r.Try(Matricula.Columns.Fk_Nivel, 0), r.Try(Turma.Columns.Fk_Ano, 0))}).
            Select(Function(a) New With {.a = a, .nivelReal = If(a.r.Try(Of Boolean)(Matricula.Columns.AlunoPIEF, False), a.r.Try(Matricula.Columns.NivelPIEF, a.nivelTurmaAluno), a.nivelTurmaAluno)}).
            Where(Function(a) a.nivelReal = nivel).Select(Function(a) a.a.r.Try(Matricula.Columns.Pk_Matricula, 0))

    If rows.HasItems Then  'Se tiver uma matricula com o valor do nível escolar a que se pretende verificar retorna true
      Return True
    End If

    ' When no earlier enrolment matches, the check falls back to the recorded school path, which
    ' can cover years not held as enrolments here.
    Return VerificaSeAlunoERepetente_NoPercurso(idAluno, nivel, anoLectivoActual)


  End Function

  ''' <summary>
  ''' Returns True when the identity database has at least one school-path entry for this student
  ''' and school year before the current school year.
  ''' </summary>
  Private Function VerificaSeAlunoERepetente_NoPercurso(idAluno As Integer, anoEscolar As Integer, anoLectivoActual As Integer) As Boolean

    ' This query targets DALIDENT rather than DALENSINOBASICO. The school year is compared as
    ' given, with none of the level derivation used above.
    Dim dtPercurso As DataTable = DALIDENT.DB.
                                  Select(PercursoEscolarAluno.Columns.Fk_Aluno & " AS Fk_Aluno", PercursoEscolarAluno.Columns.Fk_AnoEscolar & " AS Fk_Ano").
                                  From(PercursoEscolarAluno.Schema).
                                  Where(PercursoEscolarAluno.Columns.AnoLectivo).IsLessThan(anoLectivoActual).
                                  And(PercursoEscolarAluno.Columns.Fk_Aluno).IsEqualTo(idAluno).
                                  And(PercursoEscolarAluno.Columns.Fk_AnoEscolar).IsEqualTo(anoEscolar).
                                  ExecuteDataSet().Tables(0)

    If dtPercurso.Rows.Count > 0 Then 'Se tiver uma matricula com o valor do nível escolar a que se pretende verificar retorna true
      Return True
    End If

    Return False

  End Function


  ''' <summary>
  ''' Função que devolve o escalão ase do aluno em parâmetro relativo à turma passada em parâmetro.
  ''' </summary>
  ''' <param name="fkAluno">PK do aluno ao qual se quer retirar o dado do escalão ase</param>
  ''' <param name="fkturma">PK da turma da matrícula onde está o aluno</param>
  ''' <returns>Retorna o escalão ase do aluno</returns>
  ''' <remarks></remarks>
  Public Function DaEscalaoASEDoAluno(fkAluno As Integer, fkturma As Integer) As String
    ' Finds the student's enrolment in the given class by matching both class and student.
    Dim dbMatricula As Matricula = DALENSINOBASICO.DB.Select() _
               .From(Matricula.Schema) _
               .Where(Matricula.Columns.Fk_Turma) _
               .IsEqualTo(fkturma) _
               .And(Matricula.Columns.Fk_Aluno) _
               .IsEqualTo(fkAluno) _
               .ExecuteSingle(Of Matricula)()

    ' With no enrolment in that class the result is an empty string. Otherwise the stored
    ' EscalaoAse is returned as it is.
    If dbMatricula Is Nothing Then Return ""
    Return dbMatricula.EscalaoAse
  End Function
End Class
End Namespace
