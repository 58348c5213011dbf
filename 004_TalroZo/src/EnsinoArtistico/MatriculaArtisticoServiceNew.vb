' Creates and edits student enrolments (Matricula) and their per-discipline lines (LinhaMatricula)
' for a school year, and offers lookups used around that work: enrolment lines, classes, school
' lists, exam grades and secondary course-history records. GuardaMatriculaArtistico and
' GuardaMatriculaBasico are the two write paths. Each first looks for the student's enrolment in
' the year. It inserts a new enrolment with default values when none exists, or edits the found
' one in place, and then adds, changes or deletes lines. A line points at a Pk_OfertaTurno found
' through the class's curricular offer, and input situation 100 is stored as situation 1 plus a
' LinhaCompCurricular row linking the line to that year's class.
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports TalroZo.DALDTOs
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoSecundario
Imports TalroZo.EnsinoSecundario.FaltasService
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections


Namespace EnsinoArtistico
Public Class MatriculaArtisticoServiceNew


    ''' <summary>
    ''' Saves an artistic enrolment for a student and school year from a list of disciplines. Each
    ''' discipline carries a situation and a class for the 10th-, 11th- and 12th-year fields. A
    ''' situation of 0 means the discipline is not taken in that year: a new enrolment skips it, and
    ''' an existing enrolment has its matching line deleted. Disciplines missing from listaDados
    ''' keep their stored lines untouched, so the list acts as a set of edits rather than a full
    ''' replacement of the enrolment's lines.
    ''' </summary>
    Public Sub GuardaMatriculaArtistico(listaDados As List(Of DTODisciplinasParaMatricular), _
                                        turmaPrincipal As DALDTOs.DTOTurmas, aluno As DALIDENT.IdentAluno, _
                                        anoLectivo As Integer, user As String, ip As String, _
                                        FK_Instrumento As Integer, _
                                        Optional codEscolaRegular As Integer = 0, Optional codAnoRegular As Integer = 0, _
                                        Optional TipoEnsino As Integer = 0, Optional turmaRegular As String = "")
        'verifica se o aluno já está matriculado
        Dim dt As DataTable = DALENSINOBASICO.DB.Select() _
                              .From(DALENSINOBASICO.Matricula.Schema) _
                              .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                              .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno) _
                              .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                              .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsNotEqualTo(108) _
                              .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).NotIn(7, 3) _
                              .ExecuteDataSet().Tables(0)

        ' Loads the student's course-history rows with Activo other than 0. Only the first of them
        ' drives the course handling just below. The lines written later do not depend on this
        ' history.
        Dim historico As DALIDENT.HabilitacoesSecundarioCollection = DALIDENT.DB.Select() _
                                                                        .From(DALIDENT.HabilitacoesSecundario.Schema) _
                                                                        .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno) _
                                                                        .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                                                                        .ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)()

        If historico.Count > 0 Then
            ' The internal course code is read from the first active history row only. Any other
            ' active rows the student has are ignored by this check.
            Dim codInterno As Integer = historico.First().CodigoInternoCurso
            ' When that code is 486 or 487, the course of the main class is resolved. The official
            ' course with the same internal code is found and handed, together with the history
            ' row, to EncerramentoService.TrataCursoGenericosArtistico before any enrolment or
            ' line is written.
            If {486, 487}.Contains(codInterno) Then
                ' primeiro arranjamos Madonno (curso generico fica antigo!)
                Dim cursoTurma As DTOCursoTurma = (New EnsinoBasico.CurriculosService).DaCursoDaTurma(turmaPrincipal.PK_Turma)
                ' Without a sort, the official course is the first one that carries the class
                ' course's internal code. LINQ First throws InvalidOperationException when no
                ' official course has that code, which stops the whole save before anything is
                ' written.
                Dim cursoMadonna As DALENSINOBASICO.Curso = DALENSINOBASICO.DB.Select() _
                                                                    .From(DALENSINOBASICO.Curso.Schema) _
                                                                    .Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(cursoTurma.CodigoInterno) _
                                                                    .And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0) _
                                                                    .ExecuteAsCollection(Of DALENSINOBASICO.CursoCollection)().First()

                'ir dar Madonna
                Dim encServ As New EnsinoSecundario.EncerramentoService()
                ' Runs before any enrolment or line is saved, so a failure inside it leaves the
                ' enrolment tables as they were.
                encServ.TrataCursoGenericosArtistico(historico.First(), cursoMadonna)
            End If
        End If

        ' Builds one audit string from the user and ip and passes it to every Save call made
        ' directly in this method.
        Dim ticks As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)


        ' MatriculaServiceNew supplies DaOfertaTurnoDaDisciplinaTurma. It maps a class,
        ' discipline, option group, type and turn number to the Pk_OfertaTurno that a line must
        ' point at. A result of 0 means no such offer exists, and the line for that year is then
        ' not written.
        Dim ServMat As New EnsinoSecundario.MatriculaServiceNew()

        Dim matriculaAluno As Matricula
        ' dt holds the student's enrolment in this school year. Classes with Fk_Ano 108 are
        ' ignored, and so are enrolments in situation 7 or 3. An empty table means a new enrolment
        ' is inserted; otherwise the first row found is the one edited.
        If dt.Rows.Count = 0 Then
            ' Most flags of a new enrolment start False, with counts at 0 and texts empty.
            ' ExportaAlunoMISI is the exception and starts True. Fk_Nivel and Fk_AnoNaTurma both
            ' take the main class's FK_Ano, the situation is Matriculado, and the date is today
            ' with no time part.
            matriculaAluno = New Matricula()
            matriculaAluno.Fk_Aluno = aluno.Pk_IdentAluno
            matriculaAluno.Fk_Turma = turmaPrincipal.PK_Turma
            matriculaAluno.NumeroOrdemTurma = 0
            matriculaAluno.Fk_EncarregadoEducacao = 0
            matriculaAluno.Observacoes = ""
            matriculaAluno.AutorizaSairLivre = False
            matriculaAluno.AutorizaSairAlmoco = False
            matriculaAluno.AutorizaSairTempo = False
            matriculaAluno.TrabalhadorEstudante = False
            matriculaAluno.EscalaoAse = ""
            matriculaAluno.UsaTransporte = False
            matriculaAluno.Zona = 0
            matriculaAluno.TemComputador = False
            matriculaAluno.TemInternet = False
            matriculaAluno.HorasApoio = 0
            matriculaAluno.AbandonouApoio = False
            matriculaAluno.ActividadeOrientacao = False
            matriculaAluno.HorasActividade = 0
            matriculaAluno.Fk_Nivel = turmaPrincipal.FK_Ano
            matriculaAluno.AlunoComNEE = False
            matriculaAluno.Fk_AnoNaTurma = turmaPrincipal.FK_Ano
            matriculaAluno.HorasSPO = 0
            matriculaAluno.NaoSujeitoAvaliacao = False
            matriculaAluno.Fk_MotivoNaoSujeitoAvaliacao = 0
            matriculaAluno.RepresentanteDosPais = False
            matriculaAluno.Fk_SituacaoDaMatricula = DALENSINOBASICO.SituacaoMatricula.Matriculado
            matriculaAluno.DataMatricula = Now.Date
            matriculaAluno.AlunoPIEF = False
            matriculaAluno.TransitaExtenso = ""
            matriculaAluno.Fk_TipoContratoME = 0
            matriculaAluno.ExportaAlunoMISI = True
            matriculaAluno.Fk_Instrumento = FK_Instrumento

            'Ensino Artístico - Origem (Regular)
            matriculaAluno.Fk_EscolaRegular = codEscolaRegular
            matriculaAluno.Fk_AnoRegular = codAnoRegular
            matriculaAluno.TurmaRegular = turmaRegular
            matriculaAluno.Fk_TipoEnsino = TipoEnsino
            ' This Save gives the enrolment its Pk_Matricula. Every line below uses that key as
            ' Fk_Matricula, so the lines can only be built after this call.
            matriculaAluno.Save(ticks)


            ' The three year fields of each discipline follow the same steps. A non-zero situation
            ' looks up the offer turn in that year's class with turn number 0. When an offer
            ' exists, a line is inserted with Grau 6 for the 10th-year field, 7 for the 11th or 8
            ' for the 12th.
            For Each disc As DTODisciplinasParaMatricular In listaDados
                If disc.Fk_Situacao10Ano <> 0 Then
                    Dim pkOfertaTurno10Ano As Integer = ServMat.DaOfertaTurnoDaDisciplinaTurma(disc.Fk_Turma10Ano, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, disc.Fk_TipoDisciplina, 0)
                    If pkOfertaTurno10Ano <> 0 Then
                        Dim linhaMatricula10 As New LinhaMatricula()
                        linhaMatricula10.Fk_Matricula = matriculaAluno.Pk_Matricula
                        linhaMatricula10.Fk_OfertaTurno = pkOfertaTurno10Ano
                        linhaMatricula10.Grau = 6
                        ' Situation 100 is not stored as such: the line gets situation 1, and
                        ' after it is saved a LinhaCompCurricular row links it to the 10th-year
                        ' class. For example, Fk_Situacao10Ano 100 with Fk_Turma10Ano 55 gives a
                        ' line in situation 1 plus a LinhaCompCurricular with Fk_Turma 55.
                        ' Fk_Situacao10Ano 2 gives a line in situation 2 and no extra row.
                        If disc.Fk_Situacao10Ano = 100 Then
                            linhaMatricula10.Fk_SituacaoMatricula = 1
                        Else
                            linhaMatricula10.Fk_SituacaoMatricula = disc.Fk_Situacao10Ano
                        End If
                        linhaMatricula10.TransitaAno = False
                        linhaMatricula10.Save(ticks)

                        ' The LinhaCompCurricular needs Pk_LinhaMatricula. It is therefore built
                        ' only after linhaMatricula10.Save has assigned that key.
                        If disc.Fk_Situacao10Ano = 100 Then 'situacao curricular
                            Dim lcc As New LinhaCompCurricular()
                            lcc.Fk_LinhaMatricula = linhaMatricula10.Pk_LinhaMatricula
                            lcc.Fk_Turma = disc.Fk_Turma10Ano
                            lcc.Save(ticks)
                        End If
                    End If
                End If

                ' Applies the same steps as the 10th-year field, using the 11th-year class and
                ' Grau 7.
                If disc.Fk_Situacao11Ano <> 0 Then
                    Dim pkOfertaTurno11Ano As Integer = ServMat.DaOfertaTurnoDaDisciplinaTurma(disc.Fk_Turma11Ano, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, disc.Fk_TipoDisciplina, 0)
                    If pkOfertaTurno11Ano <> 0 Then
                        Dim linhaMatricula11 As New LinhaMatricula()
                        linhaMatricula11.Fk_Matricula = matriculaAluno.Pk_Matricula
                        linhaMatricula11.Fk_OfertaTurno = pkOfertaTurno11Ano
                        linhaMatricula11.Grau = 7
                        If disc.Fk_Situacao11Ano = 100 Then
                            linhaMatricula11.Fk_SituacaoMatricula = 1
                        Else
                            linhaMatricula11.Fk_SituacaoMatricula = disc.Fk_Situacao11Ano
                        End If
                        linhaMatricula11.TransitaAno = False
                        linhaMatricula11.Save(ticks)

                        If disc.Fk_Situacao11Ano = 100 Then 'situacao curricular
                            Dim lcc As New LinhaCompCurricular()
                            lcc.Fk_LinhaMatricula = linhaMatricula11.Pk_LinhaMatricula
                            lcc.Fk_Turma = disc.Fk_Turma11Ano
                            lcc.Save(ticks)
                        End If
                    End If
                End If

                ' Applies the same steps again, using the 12th-year class and Grau 8.
                If disc.Fk_Situacao12Ano <> 0 Then
                    Dim pkOfertaTurno12Ano As Integer = ServMat.DaOfertaTurnoDaDisciplinaTurma(disc.Fk_Turma12Ano, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, disc.Fk_TipoDisciplina, 0)
                    If pkOfertaTurno12Ano <> 0 Then
                        Dim linhaMatricula12 As New LinhaMatricula()
                        linhaMatricula12.Fk_Matricula = matriculaAluno.Pk_Matricula
                        linhaMatricula12.Fk_OfertaTurno = pkOfertaTurno12Ano
                        linhaMatricula12.Grau = 8
                        If disc.Fk_Situacao12Ano = 100 Then
                            linhaMatricula12.Fk_SituacaoMatricula = 1
                        Else
                            linhaMatricula12.Fk_SituacaoMatricula = disc.Fk_Situacao12Ano
                        End If
                        linhaMatricula12.TransitaAno = False
                        linhaMatricula12.Save(ticks)

                        If disc.Fk_Situacao12Ano = 100 Then 'situacao curricular
                            Dim lcc As New LinhaCompCurricular()
                            lcc.Fk_LinhaMatricula = linhaMatricula12.Pk_LinhaMatricula
                            lcc.Fk_Turma = disc.Fk_Turma12Ano
                            lcc.Save(ticks)
                        End If
                    End If
                End If
            Next

            'recolher o encarregado de educação
            RecuperaEncEduMatricula(matriculaAluno.Pk_Matricula, matriculaAluno.Fk_Aluno, anoLectivo - 1)
            ' Just above, the guardian is copied from the enrolment of the year before (anoLectivo
            ' - 1). FaltasService.RecuperaDadosMatricula then runs for the student and this year.
            ' Both steps happen only when a new enrolment is created; editing an existing
            ' enrolment skips them.
            Dim faltaServ As New EnsinoSecundario.FaltasService()
            faltaServ.RecuperaDadosMatricula(aluno.Pk_IdentAluno, anoLectivo, user, ip)

        Else
            ' Only the first enrolment found is edited. Item returns an Object, which is converted
            ' implicitly to Integer.
            Dim pk_matricula As Integer = dt.Rows(0).Item(DALENSINOBASICO.Matricula.Columns.Pk_Matricula)
            ' Loads the stored enrolment as a record, so the fields set below are written onto the
            ' existing row instead of creating a new one.
            matriculaAluno = New Matricula(pk_matricula)

            'Altera as opçoes de Instrumento / Escola e Turma regular / Estado do ensino
            matriculaAluno.Fk_Instrumento = FK_Instrumento
            matriculaAluno.Fk_EscolaRegular = codEscolaRegular
            matriculaAluno.Fk_AnoRegular = codAnoRegular
            matriculaAluno.TurmaRegular = turmaRegular
            matriculaAluno.Fk_TipoEnsino = TipoEnsino

            ' When the main class changes, the old class key is kept for an extra-numbering
            ' record. The student's MatriculaSecundarioExtra rows are scanned. If one of them
            ' already sits in the new class, the order number is reset in memory, and the previous
            ' number is saved as an extra row in the old class. The new Fk_Turma and order number
            ' reach the database only at the Save that follows the block.
            If turmaPrincipal.PK_Turma <> matriculaAluno.Fk_Turma Then
                'guarda a turma antiga
                Dim pkTurmaAntiga As Integer = matriculaAluno.Fk_Turma

                'altera a turma
                matriculaAluno.Fk_Turma = turmaPrincipal.PK_Turma

                'extras
                Dim listExtras As MatriculaSecundarioExtraCollection = (New MatriculaSecundarioExtraCollection).Where(MatriculaSecundarioExtra.Columns.Fk_Matricula, matriculaAluno.Pk_Matricula).Load

                ' Captures the order number in the old class before the loop can reset it.
                Dim numBilhetedaOutraTurma As Integer = matriculaAluno.NumeroOrdemTurma
                For Each extra As MatriculaSecundarioExtra In listExtras
                    ' The Fk_Matricula test repeats the filter the collection was loaded with, so
                    ' only the Fk_Turma test selects rows. Example: a student has number 12 in
                    ' class 40 and moves to class 41, where an extra row already exists.
                    ' NumeroOrdemTurma becomes 0, and a new extra row is saved with class 40 and
                    ' Numeracao 12.
                    If extra.Fk_Matricula = matriculaAluno.Pk_Matricula And extra.Fk_Turma = turmaPrincipal.PK_Turma Then
                        matriculaAluno.NumeroOrdemTurma = 0 'coloco qq valor porque nao posso deixar numero duplicado na msm turma - guarda o valor na memoria
                        Dim nExtra As New MatriculaSecundarioExtra()
                        nExtra.Fk_Turma = pkTurmaAntiga
                        nExtra.Fk_Matricula = matriculaAluno.Pk_Matricula
                        nExtra.Numeracao = numBilhetedaOutraTurma
                        nExtra.Save(ticks)
                    End If
                Next

            End If

            ' This Save runs whether or not the class changed, so the instrument, regular-school
            ' and regime fields are updated every time an existing enrolment is edited.
            matriculaAluno.Save(ticks)

            ' Loads the enrolment's current lines with their class year, offer turn, discipline,
            ' option group, type and turn number. The loop below reads columns by position: 0 is
            ' Pk_LinhaMatricula, 2 is Pk_OfertaTurno and 6 is Numero. The column order in this
            ' Select must therefore stay as it is. The left join keeps lines whose curricular
            ' matrix has no type correspondence; their type is null.
            Dim dtLinhasMatricula As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, _
                                                                                       DALENSINOBASICO.Turma.Columns.Fk_Ano, _
                                                                                       DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno, _
                                                                                       DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, _
                                                                                       DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                                                                       DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, _
                                                                                       DALENSINOBASICO.OfertaTurno.Columns.Numero _
                                                                                   ) _
                                                                  .From(DALENSINOBASICO.Matricula.Schema) _
                                                                  .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                                                  .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                                                  .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                                                  .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
                                                                  .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                                                  .LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                                  .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(matriculaAluno.Pk_Matricula) _
                                                                  .ExecuteDataSet.Tables(0)

            ' Each requested discipline is matched against the current lines. The match decides
            ' whether a line is added, changed or deleted for each of the three years.
            For Each disc As DTODisciplinasParaMatricular In listaDados
                'primeiro, ver se o registo deve ser adicionado ou apenas alterado:
                Dim linhaMat() As DataRow
                ' Without a type, matching uses discipline and option group. With a type, the type
                ' is tried as well, falling back to discipline and group when nothing matches, so
                ' lines stored with a null or different type are still found. Example: discipline
                ' 9, group 25 and type 4, against a stored line of type 2, finds nothing with the
                ' first filter and matches with the second.
                If disc.Fk_TipoDisciplina = 0 Then
                    ' The filter is a DataTable.Select expression built by joining the column
                    ' names with the integer values of the discipline.
                    linhaMat = dtLinhasMatricula.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & disc.PK_Disciplina & " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & disc.Fk_GrupoOpcaoDisciplinar)
                Else
                    linhaMat = dtLinhasMatricula.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & disc.PK_Disciplina & " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & disc.Fk_GrupoOpcaoDisciplinar & " AND " & DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = " & disc.Fk_TipoDisciplina)
                    If linhaMat.Length = 0 Then
                        linhaMat = dtLinhasMatricula.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & disc.PK_Disciplina & " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " = " & disc.Fk_GrupoOpcaoDisciplinar)
                    End If
                End If

                ' The matches are split by class year. Fk_Ano 14 pairs with the 10th-year field,
                ' 15 with the 11th and 16 with the 12th. Rows whose Fk_Ano is null count as 0 and
                ' fall into none of the splits. Only the first row of each split is used below.
                Dim l11 As DataRow() = (From linha In linhaMat
                                        Where DataRows.Try(linha, DALENSINOBASICO.Turma.Columns.Fk_Ano, 0) = 14).ToArray
                Dim l12 As DataRow() = (From linha In linhaMat
                                        Where DataRows.Try(linha, DALENSINOBASICO.Turma.Columns.Fk_Ano, 0) = 15).ToArray
                Dim l13 As DataRow() = (From linha In linhaMat
                                        Where DataRows.Try(linha, DALENSINOBASICO.Turma.Columns.Fk_Ano, 0) = 16).ToArray

                ' When the 10th-year situation is not 0, the offer turn is first looked up in the
                ' requested class for turn number 0, meaning any turn.
                If disc.Fk_Situacao10Ano <> 0 Then
                    Dim pkOfertaTurno10Ano As Integer = ServMat.DaOfertaTurnoDaDisciplinaTurma(disc.Fk_Turma10Ano, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, disc.Fk_TipoDisciplina, 0)
                    If l11.Length > 0 Then
                        ' Reads by position the old offer turn, the line key and the turn number,
                        ' all from the first stored line of class year 14.
                        Dim oftAntiga As Integer = l11(0).Item(2)
                        Dim pk_LinhaMatriculaNova As Integer = l11(0).Item(0)
                        Dim tipoTurno As Integer = l11(0).Item(6)
                        ' When the stored line sits in a turn numbered above 1, the lookup is
                        ' repeated for that same turn number, so the student keeps the turn when
                        ' the class changes. Example: a stored Numero of 2 queries again with
                        ' turno 2. A stored Numero of 1 or 0 keeps the turn-0 result.
                        If tipoTurno > 1 Then
                            'determinar o pk_oferta_turno antes do IF
                            pkOfertaTurno10Ano = ServMat.DaOfertaTurnoDaDisciplinaTurma(disc.Fk_Turma10Ano, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, disc.Fk_TipoDisciplina, tipoTurno)
                        End If
                        ' Loads the existing line by key, so only the fields set below change.
                        Dim linhaMat10 As New LinhaMatricula(pk_LinhaMatriculaNova)


                        ' VB's And evaluates both sides. The line moves to the new offer turn only
                        ' when one was found and it differs from the stored turn. Grau is not
                        ' written on this path, so the stored Grau stays.
                        If pkOfertaTurno10Ano <> 0 And pkOfertaTurno10Ano <> oftAntiga Then   'alterar antiga
                            linhaMat10.Fk_OfertaTurno = pkOfertaTurno10Ano
                            If disc.Fk_Situacao10Ano = 100 Then
                                linhaMat10.Fk_SituacaoMatricula = 1
                            Else
                                linhaMat10.Fk_SituacaoMatricula = disc.Fk_Situacao10Ano
                            End If
                            linhaMat10.Save(ticks)

                            If disc.Fk_Situacao10Ano = 100 Then 'situacao curricular
                                ' The constructor keyed by Fk_LinhaMatricula picks up the line's
                                ' LinhaCompCurricular when one exists, so saving updates its class
                                ' instead of adding a second row. The key is assigned again so
                                ' that a record which did not exist is also linked.
                                Dim lcc10 As New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, linhaMat10.Pk_LinhaMatricula)
                                lcc10.Fk_LinhaMatricula = linhaMat10.Pk_LinhaMatricula
                                lcc10.Fk_Turma = disc.Fk_Turma10Ano
                                lcc10.Save(ticks)
                            End If
                        Else 'não altera a oferta e nada foi mudando
                            ' When the offer turn is unchanged, or none was found, only the
                            ' situation is rewritten. Situation 100 again becomes 1 and gets a
                            ' linked LinhaCompCurricular.
                            If disc.Fk_Situacao10Ano = 100 Then 'situacao curricular
                                linhaMat10.Fk_SituacaoMatricula = 1
                            Else
                                linhaMat10.Fk_SituacaoMatricula = disc.Fk_Situacao10Ano
                            End If
                            linhaMat10.Save(ticks)
                            If disc.Fk_Situacao10Ano = 100 Then 'situacao curricular
                                Dim lcc10 As New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, linhaMat10.Pk_LinhaMatricula)
                                lcc10.Fk_LinhaMatricula = linhaMat10.Pk_LinhaMatricula
                                lcc10.Fk_Turma = disc.Fk_Turma10Ano
                                lcc10.Save(ticks)
                            End If
                        End If
                    Else 'nao tem registo anterior
                        ' With no stored line for class year 14, a line is inserted as for a new
                        ' enrolment, with Grau 6, provided an offer turn exists.
                        If pkOfertaTurno10Ano <> 0 Then
                            Dim linhaMatricula10 As New LinhaMatricula()
                            linhaMatricula10.Fk_Matricula = matriculaAluno.Pk_Matricula
                            linhaMatricula10.Fk_OfertaTurno = pkOfertaTurno10Ano
                            linhaMatricula10.Grau = 6
                            If disc.Fk_Situacao10Ano = 100 Then
                                linhaMatricula10.Fk_SituacaoMatricula = 1
                            Else
                                linhaMatricula10.Fk_SituacaoMatricula = disc.Fk_Situacao10Ano
                            End If
                            linhaMatricula10.TransitaAno = False
                            linhaMatricula10.Save(ticks)

                            If disc.Fk_Situacao10Ano = 100 Then 'situacao curricular
                                Dim lcc10 As New LinhaCompCurricular()
                                lcc10.Fk_LinhaMatricula = linhaMatricula10.Pk_LinhaMatricula
                                lcc10.Fk_Turma = disc.Fk_Turma10Ano
                                lcc10.Save(ticks)
                            End If
                        End If
                    End If
                Else 'graus = 0
                    ' A situation of 0 with a stored line for class year 14 removes that line.
                    ' GuardaFaltasENotasQuandoApagaMatricula receives the line's key first, while
                    ' the line still exists, and the delete follows.
                    If l11.Length > 0 Then
                        GuardaFaltasENotasQuandoApagaMatricula(New List(Of Integer)({DataRows.Try(l11(0), DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0)}), anoLectivo, aluno.Pk_IdentAluno, turmaPrincipal.NomeTurma, turmaPrincipal.FK_Ano, user, ip)
                        ActiveRecord(Of LinhaMatricula).Delete(l11(0).Item(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula)) 'grau = 0, portanto: apagar
                    End If
                End If

                ' Handles the 11th-year field against the stored line of class year 15, using Grau
                ' 7. Unlike the 10th-year branch, a stored line also gets Grau 7 written when the
                ' situation is 100.
                If disc.Fk_Situacao11Ano <> 0 Then
                    Dim pkOfertaTurno11Ano As Integer = ServMat.DaOfertaTurnoDaDisciplinaTurma(disc.Fk_Turma11Ano, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, disc.Fk_TipoDisciplina, 0)
                    If l12.Length > 0 Then
                        Dim oftAntiga As Integer = l12(0).Item(2)
                        Dim tipoTurno As Integer = l12(0).Item(6)
                        If tipoTurno > 1 Then
                            'determinar o pk_oferta_turno antes do IF
                            pkOfertaTurno11Ano = ServMat.DaOfertaTurnoDaDisciplinaTurma(disc.Fk_Turma11Ano, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, disc.Fk_TipoDisciplina, tipoTurno)
                        End If
                        ' The line key is read by position from column 0 of the first
                        ' class-year-15 match.
                        Dim pk_LinhaMatriculaNova As Integer = l12(0).Item(0)
                        Dim linhaMat11 As New LinhaMatricula(pk_LinhaMatriculaNova)
                        ' Both conditions are evaluated. The offer turn is replaced only when a
                        ' new non-zero turn differs from the stored one.
                        If pkOfertaTurno11Ano <> 0 And pkOfertaTurno11Ano <> oftAntiga Then   'alterar antiga
                            linhaMat11.Fk_OfertaTurno = pkOfertaTurno11Ano
                            If disc.Fk_Situacao11Ano = 100 Then
                                linhaMat11.Fk_SituacaoMatricula = 1
                                linhaMat11.Grau = 7
                            Else
                                linhaMat11.Fk_SituacaoMatricula = disc.Fk_Situacao11Ano
                            End If
                            linhaMat11.Save(ticks)

                            If disc.Fk_Situacao11Ano = 100 Then 'situacao curricular
                                Dim lcc11 As New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, linhaMat11.Pk_LinhaMatricula)
                                lcc11.Fk_LinhaMatricula = linhaMat11.Pk_LinhaMatricula
                                lcc11.Fk_Turma = disc.Fk_Turma11Ano
                                lcc11.Save(ticks)
                            End If
                        Else 'na altera o pk ofert turno, se já tinha
                            If disc.Fk_Situacao11Ano = 100 Then 'situacao curricular
                                linhaMat11.Fk_SituacaoMatricula = 1
                                linhaMat11.Grau = 7
                            Else
                                linhaMat11.Fk_SituacaoMatricula = disc.Fk_Situacao11Ano
                            End If
                            linhaMat11.Save(ticks)
                            If disc.Fk_Situacao11Ano = 100 Then 'situacao curricular
                                Dim lcc11 As New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, linhaMat11.Pk_LinhaMatricula)
                                lcc11.Fk_LinhaMatricula = linhaMat11.Pk_LinhaMatricula
                                lcc11.Fk_Turma = disc.Fk_Turma11Ano
                                lcc11.Save(ticks)
                            End If
                        End If
                    Else
                        ' With no stored line for class year 15, a new line is inserted with Grau
                        ' 7 when an offer turn exists.
                        If pkOfertaTurno11Ano <> 0 Then
                            Dim linhaMatricula11 As New LinhaMatricula()
                            linhaMatricula11.Fk_Matricula = matriculaAluno.Pk_Matricula
                            linhaMatricula11.Fk_OfertaTurno = pkOfertaTurno11Ano
                            linhaMatricula11.Grau = 7
                            If disc.Fk_Situacao11Ano = 100 Then
                                linhaMatricula11.Fk_SituacaoMatricula = 1
                            Else
                                linhaMatricula11.Fk_SituacaoMatricula = disc.Fk_Situacao11Ano
                            End If
                            linhaMatricula11.TransitaAno = False
                            linhaMatricula11.Save(ticks)

                            If disc.Fk_Situacao11Ano = 100 Then 'situacao curricular
                                Dim lcc11 As New LinhaCompCurricular()
                                lcc11.Fk_LinhaMatricula = linhaMatricula11.Pk_LinhaMatricula
                                lcc11.Fk_Turma = disc.Fk_Turma11Ano
                                lcc11.Save(ticks)
                            End If
                        End If
                    End If
                Else
                    ' Situation 0 for the 11th year removes the stored class-year-15 line, after
                    ' GuardaFaltasENotasQuandoApagaMatricula is called with its key.
                    If l12.Length > 0 Then
                        GuardaFaltasENotasQuandoApagaMatricula(New List(Of Integer)({DataRows.Try(l12(0), DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0)}), anoLectivo, aluno.Pk_IdentAluno, turmaPrincipal.NomeTurma, turmaPrincipal.FK_Ano, user, ip)
                        ActiveRecord(Of LinhaMatricula).Delete(l12(0).Item(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula)) 'grau = 0, portanto: apagar
                    End If
                End If

                ' Handles the 12th-year field against the stored line of class year 16, using Grau
                ' 8 and the same steps as the 11th-year field.
                If disc.Fk_Situacao12Ano <> 0 Then
                    Dim pkOfertaTurno12Ano As Integer = ServMat.DaOfertaTurnoDaDisciplinaTurma(disc.Fk_Turma12Ano, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, disc.Fk_TipoDisciplina, 0)
                    If l13.Length > 0 Then
                        Dim oftAntiga As Integer = l13(0).Item(2)
                        Dim tipoTurno As Integer = l13(0).Item(6)
                        'determinar o pk_oferta_turno antes do IF
                        If tipoTurno > 1 Then
                            pkOfertaTurno12Ano = ServMat.DaOfertaTurnoDaDisciplinaTurma(disc.Fk_Turma12Ano, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, disc.Fk_TipoDisciplina, tipoTurno)
                        End If
                        ' The line key is read by position from column 0 of the first
                        ' class-year-16 match.
                        Dim pk_LinhaMatriculaNova As Integer = l13(0).Item(0)
                        Dim linhaMat12 As New LinhaMatricula(pk_LinhaMatriculaNova)
                        If pkOfertaTurno12Ano <> 0 And oftAntiga <> pkOfertaTurno12Ano Then   'alterar antiga
                            linhaMat12.Fk_OfertaTurno = pkOfertaTurno12Ano
                            If disc.Fk_Situacao12Ano = 100 Then
                                linhaMat12.Fk_SituacaoMatricula = 1
                                linhaMat12.Grau = 8
                            Else
                                linhaMat12.Fk_SituacaoMatricula = disc.Fk_Situacao12Ano
                            End If
                            linhaMat12.Save(ticks)

                            If disc.Fk_Situacao12Ano = 100 Then 'situacao curricular
                                Dim lcc12 As New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, linhaMat12.Pk_LinhaMatricula)
                                lcc12.Fk_LinhaMatricula = linhaMat12.Pk_LinhaMatricula
                                lcc12.Fk_Turma = disc.Fk_Turma12Ano
                                lcc12.Save(ticks)
                            End If
                        Else
                            If disc.Fk_Situacao12Ano = 100 Then 'situacao curricular
                                linhaMat12.Fk_SituacaoMatricula = 1
                                linhaMat12.Grau = 8
                            Else
                                linhaMat12.Fk_SituacaoMatricula = disc.Fk_Situacao12Ano
                            End If
                            linhaMat12.Save(ticks)
                            If disc.Fk_Situacao12Ano = 100 Then 'situacao curricular
                                Dim lcc12 As New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, linhaMat12.Pk_LinhaMatricula)
                                lcc12.Fk_LinhaMatricula = linhaMat12.Pk_LinhaMatricula
                                lcc12.Fk_Turma = disc.Fk_Turma12Ano
                                lcc12.Save(ticks)
                            End If
                        End If
                    Else
                        ' With no stored line for class year 16, a new line is inserted with Grau
                        ' 8 when an offer turn exists.
                        If pkOfertaTurno12Ano <> 0 Then
                            Dim linhaMatricula12 As New LinhaMatricula()
                            linhaMatricula12.Fk_Matricula = matriculaAluno.Pk_Matricula
                            linhaMatricula12.Fk_OfertaTurno = pkOfertaTurno12Ano
                            linhaMatricula12.Grau = 8
                            If disc.Fk_Situacao12Ano = 100 Then
                                linhaMatricula12.Fk_SituacaoMatricula = 1
                            Else
                                linhaMatricula12.Fk_SituacaoMatricula = disc.Fk_Situacao12Ano
                            End If
                            linhaMatricula12.TransitaAno = False
                            linhaMatricula12.Save(ticks)

                            If disc.Fk_Situacao12Ano = 100 Then 'situacao curricular
                                Dim lcc12 As New LinhaCompCurricular()
                                lcc12.Fk_LinhaMatricula = linhaMatricula12.Pk_LinhaMatricula
                                lcc12.Fk_Turma = disc.Fk_Turma12Ano
                                lcc12.Save(ticks)
                            End If
                        End If
                    End If
                Else
                    ' Situation 0 for the 12th year removes the stored class-year-16 line, after
                    ' GuardaFaltasENotasQuandoApagaMatricula is called with its key.
                    If l13.Length > 0 Then
                        GuardaFaltasENotasQuandoApagaMatricula(New List(Of Integer)({DataRows.Try(l13(0), DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, 0)}), anoLectivo, aluno.Pk_IdentAluno, turmaPrincipal.NomeTurma, turmaPrincipal.FK_Ano, user, ip)
                        ActiveRecord(Of LinhaMatricula).Delete(l13(0).Item(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula)) 'grau = 0, portanto: apagar
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the instrument lines of one student in one class. These are distinct pairs of Grau
    ''' and discipline short name, aliased Grau and Instrumento, across the enrolment's lines,
    ''' limited to discipline keys 974 to 1000 inclusive. No situation filter applies to the
    ''' enrolment or to its lines.
    ''' </summary>
    Public Function DaLinhaInstrumento(fk_aluno As Integer, fk_turma As Integer) As DataTable
        Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.LinhaMatricula.Columns.Grau & " Grau", DALENSINOBASICO.Disciplina.Columns.NomeReduzido & " Instrumento") _
        .From(DALENSINOBASICO.Matricula.Schema) _
        .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
        .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
        .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
        .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
        .Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(fk_turma) _
        .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(fk_aluno) _
        .And(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).IsGreaterThanOrEqualTo(974) _
        .And(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).IsLessThanOrEqualTo(1000) _
        .ExecuteDataSet().Tables(0)

        Return dt
    End Function

    ''' <summary>
    ''' Returns the curricular offers of a class with their discipline, matrix order, option group,
    ''' maximum absences and weekly load. Every column is aliased to a fixed name, so callers can
    ''' bind by those names. No sort is applied.
    ''' </summary>
    Public Function DaDisciplinasBasicoDaTurma(pkTurma As Integer) As DataTable
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " AS Pk_OfertaCurricular", DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina", DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS NomeExtenso", DALENSINOBASICO.Disciplina.Columns.NomeReduzido & " AS NomeReduzido", DALENSINOBASICO.MatrizCurricular.Columns.Ordem & " AS Ordem", DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " AS Pk_MatrizCurricular", DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS Fk_GrupoOpcaoDisciplinar", DALENSINOBASICO.OfertaCurricular.Columns.MaximoFaltas & " MaximoFaltas", DALENSINOBASICO.OfertaCurricular.Columns.CargaHorariaSemanal & " AS CargaHorariaSemanal") _
               .From(DALENSINOBASICO.OfertaCurricular.Schema) _
               .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
               .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
               .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
               .ExecuteDataSet().Tables(0)

        Return dt
    End Function


    ''' <summary>
    ''' Returns the lines of the student's enrolment in a year, ignoring situation 7, as line key,
    ''' discipline and Grau. When there are several enrolments, only the first one found is used.
    ''' </summary>
    Public Function DaInformacaoMatricula(aluno As DALIDENT.IdentAluno, anoLectivo As Integer) As DataTable
        Dim dt As DataTable = DALENSINOBASICO.DB.Select() _
                                .From(DALENSINOBASICO.Matricula.Schema) _
                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno) _
                                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                                .ExecuteDataSet().Tables(0)

        ' Without an enrolment, an empty table with the same three column names is returned.
        ' Callers can then bind or look up columns without telling the two cases apart.
        If dt.Rows.Count > 0 Then
            Dim idMatricula As Integer = dt.Rows(0).Item(DALENSINOBASICO.Matricula.Columns.Pk_Matricula)
            Dim matriculaAluno As New Matricula(idMatricula)

            Dim dtLinhas As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, _
                                                                            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, _
                                                                            DALENSINOBASICO.LinhaMatricula.Columns.Grau) _
                                         .From(DALENSINOBASICO.Matricula.Schema) _
                                         .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                         .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                         .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                         .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(matriculaAluno.Pk_Matricula).ExecuteDataSet().Tables(0)


            Return dtLinhas

        Else
            ' retornamos datatable com mesmas colunas...
            Dim temp As New DataTable()
            temp.Columns.Add(LinhaMatricula.Pk_LinhaMatriculaColumn.ColumnName)
            temp.Columns.Add(MatrizCurricular.Fk_DisciplinaColumn.ColumnName)
            temp.Columns.Add(LinhaMatricula.GrauColumn.ColumnName)
            Return temp
        End If
    End Function

    ''' <summary>
    ''' Returns the student's lines in situation 1 for one class, reached through the class of the
    ''' curricular offer rather than the enrolment's own class. Lines in another class's offer are
    ''' therefore found too, across any school year. The WHERE clause is appended to the SQL that
    ''' SubSonic built and is filled through named parameters. The statement runs through SQL.Q with
    ''' the basic-teaching provider.
    ''' </summary>
    Public Function DaInformacaoDisciplinasAlunoTurma(aluno As DALIDENT.IdentAluno, pkTurma As Integer) As DataTable

        Dim sqlTexto As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, _
                                                                            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, _
                                                                            DALENSINOBASICO.LinhaMatricula.Columns.Grau) _
                                         .From(DALENSINOBASICO.Matricula.Schema) _
                                         .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                         .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                         .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                         .BuildSqlStatement() & " WHERE " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " = @Pk_IdentAluno AND " & _
                            DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & _
                            DALENSINOBASICO.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & "=1"


        Return SQL.Q(SubsonicProviderHelpers.Basico, sqlTexto, SQL.Parameter(Of Integer)("Pk_IdentAluno", aluno.Pk_IdentAluno), SQL.Parameter(Of Integer)("pkTurma", pkTurma))

    End Function

    ''' <summary>
    ''' Works like DaInformacaoMatricula but keeps only lines in situation Matriculado. Without an
    ''' enrolment it returns a table with no columns, so a caller must check Rows.Count before
    ''' reading any column.
    ''' </summary>
    Public Function DaInformacaoMatriculaDisciplinas(aluno As DALIDENT.IdentAluno, anoLectivo As Integer) As DataTable
        Dim dt As DataTable = DALENSINOBASICO.DB.Select() _
                                .From(DALENSINOBASICO.Matricula.Schema) _
                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno) _
                                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                                .ExecuteDataSet().Tables(0)

        If dt.Rows.Count > 0 Then
            Dim idMatricula As Integer = dt.Rows(0).Item(DALENSINOBASICO.Matricula.Columns.Pk_Matricula)
            Dim matriculaAluno As New Matricula(idMatricula)

            'buscar linhas da matrtícula com uma Oferta_turno, do mesmo ano lectivo,
            'busca com SubSonic
            Dim dtLinhas As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, _
                                                                             DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, _
                                                                             DALENSINOBASICO.LinhaMatricula.Columns.Grau) _
                                         .From(DALENSINOBASICO.Matricula.Schema) _
                                         .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                         .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                         .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                         .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(matriculaAluno.Pk_Matricula) _
                                         .And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(DALENSINOBASICO.SituacaoMatricula.Matriculado) _
                                         .ExecuteDataSet().Tables(0)
            Return dtLinhas
        Else
            Return New DataTable
        End If
    End Function

    ''' <summary>
    ''' Returns the key of the student's first enrolment in the year outside situation 7, or 0 when
    ''' there is none.
    ''' </summary>
    Public Function DaPK_MAtricula(aluno As DALIDENT.IdentAluno, anoLectivo As Integer) As Integer
        Dim PK_Matricula As Integer = 0
        Dim dt As DataTable = DALENSINOBASICO.DB.Select() _
                                .From(DALENSINOBASICO.Matricula.Schema) _
                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno) _
                                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                                .ExecuteDataSet().Tables(0)

        If dt.Rows.Count > 0 Then
            PK_Matricula = dt.Rows(0).Item(DALENSINOBASICO.Matricula.Columns.Pk_Matricula)
        End If

        Return PK_Matricula
    End Function

    ''' <summary>
    ''' Returns the enrolment key for one student, school year and class outside situation 7, read
    ''' with ExecuteScalar from a distinct selection.
    ''' </summary>
    Public Function DaIdMatricula(idAluno As Integer, anoLectivo As Integer, fk_turma As Integer) As Integer
        Dim id As Integer = DALENSINOBASICO.DB.Select("distinct " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula) _
                                .From(DALENSINOBASICO.Matricula.Schema) _
                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                                .And(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(fk_turma) _
                                .ExecuteScalar(Of Integer)()

        Return id
    End Function

    ''' <summary>
    ''' Builds the combo source of school years for a class's teaching level and a course. Both
    ''' columns are strings, so the year keys are stored as text.
    ''' </summary>
    Public Function DaAnosLivel(pk_turma As Integer, fk_curso As Integer) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("IDAno", GetType(String))
        dt.Columns.Add("Designacao", GetType(String))
        dt.AcceptChanges()

        ' Placeholder row "<Ano>" with id "0", inserted ahead of the real years.
        dt.Rows.Add("0", "<Ano>")

        Dim pk_nivelEnsino As Integer = (New EnsinoBasico.CurriculosService).DaIDNivelEnsinoPelaTurma(pk_turma)

        ' The teaching level comes from the class, and the years from that level and the course,
        ' each added as PK_NomeAnoEscolar and Designacao.
        Dim listaAnosEscolares As List(Of DTONomeAnoEscolar) = (New EnsinoBasico.CurriculosServiceNovoLayout()).DaListaAnosNivelEnsino(pk_nivelEnsino, fk_curso)
        For Each x As DTONomeAnoEscolar In listaAnosEscolares
            dt.Rows.Add(x.PK_NomeAnoEscolar, x.Designacao)
        Next
        dt.AcceptChanges()

        Return dt

    End Function

    Public Function DaPK_Curso(pk_turma As Integer) As Integer

    End Function

    ''' <summary>
    ''' Pre-marks the student's chosen options as enrolled for the class's year in a list used for
    ''' consultation. Options come from GestaoTurmas10anoService.GetOpcoesEscolhaPorAluno and are
    ''' matched by discipline, group and type. Class year 14, 15 or 16 decides whether the 10th-,
    ''' 11th- or 12th-year columns are set. Rows that already hold a grade for that year stay
    ''' untouched. The list is changed in place and returned.
    ''' </summary>
    Private Function AtribuiSituacaoConsulta(lDisciplinas As List(Of DTOInformacaoMatricula), idAluno As Integer, _
     anoLectivo As Integer, idTurma As Integer, nomeTurma As String) As List(Of DTOInformacaoMatricula)

        Dim g As New EnsinoBasico.GestaoTurmas10anoService
        Dim lTipoDisciplina As List(Of DTODisciplinasSecundarioSimples) = g.GetOpcoesEscolhaPorAluno(idAluno, anoLectivo)

        Dim nEspJaMatric As Integer = 0
        Dim nShakespJaMatric As Integer = 0

        Dim idAno As Integer = 0

        ' The class year is read only when options exist. With no options the loop does not run
        ' and idAno stays 0.
        If lTipoDisciplina.Any Then idAno = (New EnsinoBasico.TurmaService).DaIDAnoPeloIDTurma(idTurma)

        For Each d As DTODisciplinasSecundarioSimples In lTipoDisciplina

            ' The counters stop suggestions after two matches of type 4 and after two of types 5
            ' or 6. A match counts even when it is then skipped for already having a grade.
            ' Example: with three type-4 options all present in the list, the first two are
            ' counted, marked or not, and the third is skipped before any lookup.
            If d.Fk_TipoDisciplina = 4 And nEspJaMatric = 2 Then      'Apenas se sugere 2 disciplinas artisticas
                Continue For
            End If

            If {5, 6}.Contains(d.Fk_TipoDisciplina) And nShakespJaMatric = 2 Then   ' Apenas se sugerem 2 disciplinas de shakespeare
                Continue For
            End If

            ' Find returns the first row with the same discipline, group and type, or Nothing, in
            ' which case the option is neither counted nor marked.
            Dim cand As DTOInformacaoMatricula = lDisciplinas.Find(Function(x) x.Fk_Disciplina = d.Pk_Disciplina And x.Fk_GrupoOpcaoDisciplinar = d.Fk_GrupoOpcaoDisciplinar And x.Fk_TipoDisciplina = d.Fk_TipoDisciplina)

            If cand IsNot Nothing Then
                If d.Fk_TipoDisciplina = 4 Then nEspJaMatric += 1
                If {5, 6}.Contains(d.Fk_TipoDisciplina) Then nShakespJaMatric += 1
                'adicionar as opções que ainda não foram lançadas
                Select Case idAno
                    ' Class year 14 writes the 10th-year columns: situation 1, shown as "X", in
                    ' the given class. Years 15 and 16 do the same for their columns, and any
                    ' other year leaves the row unchanged.
                    Case 14
                        If cand.Nota10 <> "" Then
                            Continue For
                        End If
                        cand.ID_Sit10Ano = 1
                        cand.Txt_Sit10Ano = "X"
                        cand.NomeTurma10Ano = nomeTurma
                        cand.ID_Turma10Ano = idTurma

                    Case 15
                        If cand.Nota11 <> "" Then
                            Continue For
                        End If
                        cand.ID_Sit11Ano = 1
                        cand.Txt_Sit11Ano = "X"
                        cand.NomeTurma11Ano = nomeTurma
                        cand.ID_Turma11Ano = idTurma

                    Case 16
                        If cand.Nota12 <> "" Then
                            Continue For
                        End If
                        cand.ID_Sit12Ano = 1
                        cand.Txt_Sit12Ano = "X"
                        cand.NomeTurma12Ano = nomeTurma
                        cand.ID_Turma12Ano = idTurma
                End Select

            End If
        Next

        Return lDisciplinas
    End Function


    ''' <summary>
    ''' Marks the foreign language carried from the 9th year as taken in the 10th year. The first
    ''' pair from HabilitacaoService.Get_LEIeLEII9oAno is read as LEI and the second as LEII. The
    ''' LEI discipline in group 25, with type 2 and no 10th-year grade, is tried first. The LEII
    ''' discipline in group 26 is tried only when that fails. At most one row is marked, and an
    ''' empty result returns the list untouched.
    ''' </summary>
    Private Function AtribuiSituacaoLE9Ano(lDisciplinas As List(Of DTOInformacaoMatricula), idAluno As Integer, idTurma As Integer, nomeTurma As String) As List(Of DTOInformacaoMatricula)

        Dim h As New EnsinoBasico.HabilitacaoService
        Dim lt As List(Of KeyValuePair(Of Integer, String)) = h.Get_LEIeLEII9oAno(idAluno)

        If lt.Count = 0 Then
            Return lDisciplinas
        Else
            Dim idDiscLEI As Integer = lt(0).Key
            Dim idDiscLEII As Integer = lt(1).Key

            Dim cand As DTOInformacaoMatricula = lDisciplinas.Find(Function(x) x.Fk_Disciplina = idDiscLEI And x.Fk_TipoDisciplina = 2 And x.Fk_GrupoOpcaoDisciplinar = 25 And x.Nota10 = "")

            If cand IsNot Nothing Then
                cand.ID_Sit10Ano = 1
                cand.Txt_Sit10Ano = "X"
                cand.NomeTurma10Ano = nomeTurma
                cand.ID_Turma10Ano = idTurma
                Return lDisciplinas
            Else

                cand = lDisciplinas.Find(Function(x) x.Fk_Disciplina = idDiscLEII And x.Fk_TipoDisciplina = 2 And x.Fk_GrupoOpcaoDisciplinar = 26 And x.Nota10 = "")

                If cand IsNot Nothing Then
                    cand.ID_Sit10Ano = 1
                    cand.Txt_Sit10Ano = "X"
                    cand.NomeTurma10Ano = nomeTurma
                    cand.ID_Turma10Ano = idTurma
                    Return lDisciplinas
                Else
                    Return lDisciplinas
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Reports where and how a student is enrolled in one discipline and option group for a class
    ''' year and school year, ignoring enrolments in situation 7. The result holds four strings:
    ''' class key, class name, situation id and situation code.
    ''' </summary>
    Public Function DaTurmaDaMatriculaDisciplina(idDisciplina As Integer, idAluno As Integer, idAno As Integer, idGrp As Integer, idTipo As Integer, anoLectivo As Integer) As List(Of String)
        Dim query As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, _
                                                        DALENSINOBASICO.Turma.Columns.Designacao, _
                                                        DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, _
                                                        DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula) _
                                .From(DALENSINOBASICO.Turma.Schema) _
                                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                                .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                                .LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                                .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrp) _
                                .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(idAno) _
                                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7)

        ' The type filter is added only for a non-zero type. Because it tests a column of the
        ' left-joined table, only matrices with a correspondence of that type match.
        If idTipo <> 0 Then
            query.And(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(idTipo)
        End If

        Dim dt As DataTable = query.ExecuteDataSet().Tables(0)

        Dim listaTurma As New List(Of String)

        ' With no matching line, all four entries are empty strings.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            listaTurma.AddRange({"", "", "", ""}) 'idTurma, nomeTurma, idSit, txtSit
            Return listaTurma
        End If

        ' When there are several matches, only the first row is reported.
        listaTurma.Add(dt.Rows(0)(0)) 'idTurma
        listaTurma.Add(dt.Rows(0)(1)) 'nomeTurma

        Dim idLinha As Integer = dt.Rows(0)(3)
        ' Loaded by the line key. Pk_LinhaCompCurricular stays 0 when the line has no
        ' LinhaCompCurricular, and that decides between "X" and "CC".
        Dim linha As New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, idLinha)

        ' Situation codes map to short labels. Code 1 gives "X", or "100" with "CC" for a line
        ' that has a LinhaCompCurricular. Codes 2 to 4 give "AM", "TR" and "EF", 8 gives "M" and 9
        ' gives "AS". Code 0 and any other value give "--". Example: situation 1 with a
        ' LinhaCompCurricular returns class key, class name, "100" and "CC".
        Select Case CInt(dt.Rows(0)(2))
            Case 1
                'verificar se a disciplina é aprovada, etc
                If linha.Pk_LinhaCompCurricular = 0 Then
                    listaTurma.Add(dt.Rows(0)(2))
                    listaTurma.Add("X")
                Else 'é curricular
                    listaTurma.Add(100)
                    listaTurma.Add("CC")
                End If
            Case 2
                listaTurma.Add(dt.Rows(0)(2))
                listaTurma.Add("AM")
            Case 3
                listaTurma.Add(dt.Rows(0)(2))
                listaTurma.Add("TR")
            Case 4
                listaTurma.Add(dt.Rows(0)(2))
                listaTurma.Add("EF")
            Case 8
                listaTurma.Add(dt.Rows(0)(2))
                listaTurma.Add("M")
            Case 0
                listaTurma.Add(dt.Rows(0)(2))
                listaTurma.Add("--")
            Case 9
                listaTurma.Add(dt.Rows(0)(2))
                listaTurma.Add("AS")

            Case Else
                listaTurma.Add(dt.Rows(0)(2))
                listaTurma.Add("--")
        End Select

        Return listaTurma
    End Function

    ''' <summary>
    ''' Looks up one school by code in one table of Cod_Escola and Nome. It combines the matching
    ''' open Escolas_Misi entry (name not containing "jardim", Encerrado 0, Freguesia other than
    ''' 990100) with any grouping and any private school that has the same code. The grouping and
    ''' private queries alias their columns to those two names, which lets the rows line up.
    ''' </summary>
    Public Function DaEscolaMisi(codEscola As Integer) As DataTable
        Dim sqlEscolas As SqlQuery = DALMISI.DB.Select(DALMISI.Escolas_Misi.Columns.Cod_Escola, DALMISI.Escolas_Misi.Columns.Nome) _
                            .From(DALMISI.Escolas_Misi.Schema) _
                            .Where(DALMISI.Escolas_Misi.Columns.Nome) _
                            .NotLike("%jardim%") _
                            .And(DALMISI.Escolas_Misi.Columns.Encerrado).IsEqualTo(0) _
                            .And(DALMISI.Escolas_Misi.Columns.Freguesia).IsNotEqualTo(990100) _
                            .And(DALMISI.Escolas_Misi.Columns.Cod_Escola).IsEqualTo(codEscola)
        Dim dt As DataTable = sqlEscolas.ExecuteDataSet().Tables(0)

        'ler tabela de agrupamentos
        Dim sqlAg As SqlQuery = DALMISI.DB.Select(DALMISI.Agrupamentos_Misi.Columns.Cod_Agrupamento & " Cod_Escola", DALMISI.Agrupamentos_Misi.Columns.Nome_Agrupamento & " Nome") _
                            .From(DALMISI.Agrupamentos_Misi.Schema) _
                            .Where(DALMISI.Agrupamentos_Misi.Columns.Cod_Agrupamento) _
                            .IsEqualTo(codEscola)
        Dim dtAg As DataTable = sqlAg.ExecuteDataSet().Tables(0)

        'ler tabela de privados
        Dim sqlPriv As SqlQuery = DALMISI.DB.Select(DALMISI.EscolasPrivado_Misi.Columns.Codigo & " Cod_Escola", DALMISI.EscolasPrivado_Misi.Columns.Designacao & " Nome") _
                            .From(DALMISI.EscolasPrivado_Misi.Schema) _
                            .Where(DALMISI.EscolasPrivado_Misi.Columns.Codigo) _
                            .IsEqualTo(codEscola)
        Dim dtPriv As DataTable = sqlPriv.ExecuteDataSet().Tables(0)

        'juntar às do ensino básico e secundário
        dt.Merge(dtAg, False)

        'juntar as escolas privadas
        If dtPriv.Rows.Count > 0 Then
            ' Private rows are copied in by position rather than merged, with the code passed
            ' through CInt before it is stored.
            For Each r As DataRow In dtPriv.Rows
                Dim newRow As DataRow = dt.NewRow
                newRow(0) = CInt(r.Item(0))
                newRow(1) = r.Item(1)
                dt.Rows.Add(newRow)
            Next
        End If

        Return dt

    End Function

    ''' <summary>
    ''' Builds the full school list for pickers, optionally narrowed by text contained in the name.
    ''' Schools, groupings and private schools are read, joined and sorted by name. When combo is
    ''' True, the result is headed by a row holding 0 and a placeholder text. Example: texto "abc"
    ''' filters all three sources with LIKE '%abc%' and gives the placeholder "&lt;Escola com abc no
    ''' nome &gt;".
    ''' </summary>
    Public Function DaEscolasMisi(Optional texto As String = "", Optional combo As Boolean = True) As DataTable
        Dim cmb As String = "<Escola>"
        If Not String.IsNullOrEmpty(texto) Then
            cmb = "<Escola com " & texto & " no nome >"
        End If

        Dim sqlEscolas As SqlQuery = DALMISI.DB.Select(DALMISI.Escolas_Misi.Columns.Cod_Escola, DALMISI.Escolas_Misi.Columns.Nome) _
                                .From(DALMISI.Escolas_Misi.Schema) _
                                .Where(DALMISI.Escolas_Misi.Columns.Nome) _
                                .NotLike("%jardim%") _
                                .And(DALMISI.Escolas_Misi.Columns.Encerrado).IsEqualTo(0) _
                                .And(DALMISI.Escolas_Misi.Columns.Freguesia).IsNotEqualTo(990100)
        ' The text goes into the LIKE pattern as given, so any % or _ it contains acts as a
        ' wildcard.
        If Not String.IsNullOrEmpty(texto) Then
            sqlEscolas.And(DALMISI.Escolas_Misi.Columns.Nome).Like("%" & texto & "%")
        End If
        Dim dt As DataTable = sqlEscolas.ExecuteDataSet().Tables(0)

        'ler tabela de agrupamentos
        Dim sqlAg As SqlQuery = DALMISI.DB.Select(DALMISI.Agrupamentos_Misi.Columns.Cod_Agrupamento & " Cod_Escola", DALMISI.Agrupamentos_Misi.Columns.Nome_Agrupamento & " Nome") _
                            .From(DALMISI.Agrupamentos_Misi.Schema)
        If Not String.IsNullOrEmpty(texto) Then
            sqlAg.Where(DALMISI.Agrupamentos_Misi.Columns.Nome_Agrupamento).Like("%" & texto & "%")
        End If
        Dim dtAg As DataTable = sqlAg.ExecuteDataSet().Tables(0)

        'ler tabela de privados
        Dim sqlPriv As SqlQuery = DALMISI.DB.Select(DALMISI.EscolasPrivado_Misi.Columns.Codigo & " Cod_Escola", DALMISI.EscolasPrivado_Misi.Columns.Designacao & " Nome") _
                            .From(DALMISI.EscolasPrivado_Misi.Schema)
        If Not String.IsNullOrEmpty(texto) Then
            sqlPriv.Where(DALMISI.EscolasPrivado_Misi.Columns.Designacao).Like("%" & texto & "%")
        End If
        Dim dtPriv As DataTable = sqlPriv.ExecuteDataSet().Tables(0)

        'juntar às do ensino básico e secundário
        dt.Merge(dtAg, False)

        'juntar as escolas privadas
        If dtPriv.Rows.Count > 0 Then
            For Each r As DataRow In dtPriv.Rows
                Dim newRow As DataRow = dt.NewRow
                newRow(0) = CInt(r.Item(0))
                newRow(1) = r.Item(1)
                dt.Rows.Add(newRow)
            Next
        End If

        'ordenar pèlo nome
        Dim dv As DataView = New DataView(dt)
        ' Sorting through a DataView and ToTable produces a new table ordered by name. The
        ' placeholder is inserted afterwards, so it stays first.
        dv.Sort = " nome ASC"
        dt = dv.ToTable

        ' InsertAt position 0 puts the placeholder ahead of the sorted rows.
        If combo Then
            'criar linha do combo
            Dim ln As DataRow = dt.NewRow
            ln(0) = 0
            ln(1) = cmb
            dt.Rows.InsertAt(ln, 0)
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Returns the same list, without the placeholder, as DTOEscolas objects carrying only the code
    ''' and name. The other constructor fields get empty or zero values.
    ''' </summary>
    Public Function DaEscolasMisiDto() As List(Of DTOEscolas)
        Dim dt = DaEscolasMisi("", False)
        Dim li = New List(Of DTOEscolas)
        For Each r As DataRow In dt.Rows
            Dim e = New DTOEscolas(CInt(r(0)), "", 0, CStr(r(1)), "", "", 0)

            li.Add(e)
        Next

        Return li
    End Function

    ''' <summary>
    ''' Builds a code-to-name map over the list without the placeholder, with codes as string keys.
    ''' Blank codes are skipped. When a code appears in more than one source, the first row in name
    ''' order wins.
    ''' </summary>
    Public Function DaHashEscolasMisi() As Dictionary(Of String, String)

        Dim escolaMisi As New Dictionary(Of String, String)

        Dim dtEscolas As DataTable = DaEscolasMisi("", False)
        If dtEscolas.Rows.Count <= 0 Then
            Return escolaMisi
        End If

        For Each r As DataRow In dtEscolas.Rows
            Dim cod As String = DataRows.Try(Of String)(r, "Cod_Escola", "")
            If String.IsNullOrWhiteSpace(cod) Then Continue For
            If Not escolaMisi.ContainsKey(cod) Then
                escolaMisi.Add(cod, r.Item("nome").ToString())
            End If
        Next

        Return escolaMisi
    End Function

    Public Function DaTipoMatricula() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("id", GetType(Integer))
        dt.Columns.Add("TipoEnsino", GetType(String))
        dt.Rows.Add(0, "<Regime>")
        dt.Rows.Add(1, "Articulado")
        dt.Rows.Add(2, "Supletivo")
        dt.Rows.Add(3, "Regime livre")
        Return dt
    End Function


    ''' <summary>
    ''' Saves a basic-level artistic enrolment from a list of disciplines to keep, each with its
    ''' Grau, and a list of disciplines to remove. A null student returns at once. Unlike
    ''' GuardaMatriculaArtistico, only situation 7 is skipped when looking for the year's enrolment,
    ''' and disciplines are matched by discipline key alone, without group or type.
    ''' </summary>
    Public Sub GuardaMatriculaBasico(listaDisciplinas As List(Of DTODisciplinasParaMatricularArtisticoBasico), listaDisciplinasRemover As List(Of DTODisciplinasParaMatricularArtisticoBasico),
                                 turmaPrincipal As DALDTOs.DTOTurmas, aluno As DALIDENT.IdentAluno, _
                                 anoLectivo As Integer, user As String, ip As String, codEscolaRegular As Integer, codAnoRegular As Integer, TipoEnsino As Integer, turmaRegular As String,
                                 Optional FK_Instrumento As Integer = 0, Optional varMisi As Boolean = True, Optional varAlunoComNEE As Boolean = False)


        If aluno Is Nothing Then Return

        '1º - guardar ou atualisar unicamente a matrícula
        Dim dt As DataTable = DALENSINOBASICO.DB.Select() _
                             .From(DALENSINOBASICO.Matricula.Schema) _
                             .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                             .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno) _
                             .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                             .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsNotEqualTo(108) _
                             .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                             .ExecuteDataSet().Tables(0)

        Dim ticks As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)

        ' A new enrolment takes the same defaults as in GuardaMatriculaArtistico, except
        ' AlunoComNEE and ExportaAlunoMISI, which come from the optional arguments with defaults
        ' False and True.
        If dt.Rows.Count = 0 Then
            Dim matriculaAluno As New Matricula
            matriculaAluno.Fk_Aluno = aluno.Pk_IdentAluno
            matriculaAluno.Fk_Turma = turmaPrincipal.PK_Turma
            matriculaAluno.NumeroOrdemTurma = 0
            matriculaAluno.Fk_EncarregadoEducacao = 0
            matriculaAluno.Observacoes = ""
            matriculaAluno.AutorizaSairLivre = False
            matriculaAluno.AutorizaSairAlmoco = False
            matriculaAluno.AutorizaSairTempo = False
            matriculaAluno.TrabalhadorEstudante = False
            matriculaAluno.EscalaoAse = ""
            matriculaAluno.UsaTransporte = False
            matriculaAluno.Zona = 0
            matriculaAluno.TemComputador = False
            matriculaAluno.TemInternet = False
            matriculaAluno.HorasApoio = 0
            matriculaAluno.AbandonouApoio = False
            matriculaAluno.ActividadeOrientacao = False
            matriculaAluno.HorasActividade = 0
            matriculaAluno.Fk_Nivel = turmaPrincipal.FK_Ano
            matriculaAluno.AlunoComNEE = varAlunoComNEE
            matriculaAluno.Fk_AnoNaTurma = turmaPrincipal.FK_Ano
            matriculaAluno.HorasSPO = 0
            matriculaAluno.NaoSujeitoAvaliacao = False
            matriculaAluno.Fk_MotivoNaoSujeitoAvaliacao = 0
            matriculaAluno.RepresentanteDosPais = False
            matriculaAluno.Fk_SituacaoDaMatricula = DALENSINOBASICO.SituacaoMatricula.Matriculado
            matriculaAluno.DataMatricula = Now.Date
            matriculaAluno.AlunoPIEF = False
            matriculaAluno.TransitaExtenso = ""
            matriculaAluno.Fk_TipoContratoME = 0
            matriculaAluno.ExportaAlunoMISI = varMisi
            matriculaAluno.Fk_TipoEnsino = TipoEnsino
            matriculaAluno.Fk_EscolaRegular = codEscolaRegular
            matriculaAluno.Fk_AnoRegular = codAnoRegular
            matriculaAluno.TurmaRegular = turmaRegular
            matriculaAluno.Fk_Instrumento = FK_Instrumento
            ' This Save gives Pk_Matricula to the lines added next. AdicionarDisciplinaBasico
            ' skips any discipline that has no offer turn in the main class.
            matriculaAluno.Save(ticks)

            Dim cont As Integer = 0
            For Each disc As DTODisciplinasParaMatricularArtisticoBasico In listaDisciplinas
                AdicionarDisciplinaBasico(turmaPrincipal.PK_Turma, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, matriculaAluno.Pk_Matricula, disc.Grau, user, ip)
                cont = cont + 1
            Next


            If listaDisciplinas.Count <> cont Then
                Dim m As String = ""
            End If

            'recolher o encarregado de educação
            RecuperaEncEduMatricula(matriculaAluno.Pk_Matricula, matriculaAluno.Fk_Aluno, anoLectivo - 1)
        Else
            'altera matrícula
            Dim pk_matricula As Integer = dt.Rows(0).Item(DALENSINOBASICO.Matricula.Columns.Pk_Matricula)
            ' Editing rewrites only the regime, regular school, regular year, regular class and
            ' instrument. AlunoComNEE, ExportaAlunoMISI and the enrolment's class stay as stored,
            ' even when turmaPrincipal differs.
            Dim matriculaAluno As New Matricula(pk_matricula)
            matriculaAluno.Fk_TipoEnsino = TipoEnsino
            matriculaAluno.Fk_EscolaRegular = codEscolaRegular
            matriculaAluno.Fk_AnoRegular = codAnoRegular
            matriculaAluno.TurmaRegular = turmaRegular
            matriculaAluno.Fk_Instrumento = FK_Instrumento
            matriculaAluno.Save(ticks)

            'buscar linhas da matrtícula com uma Oferta_turno, do mesmo ano lectivo,
            'busca com SubSonic
            Dim dtLinhasMatricula As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, _
                                                                            DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina) _
                                                 .From(DALENSINOBASICO.Matricula.Schema) _
                                                 .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                                 .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                                 .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                                 .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                                 .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(matriculaAluno.Pk_Matricula).ExecuteDataSet().Tables(0)

            ' For each discipline to keep, a stored line only gets its Grau updated, and a missing
            ' one is added in the main class. Then the first stored line of each discipline to
            ' remove is deleted. Example: keeping A with Grau 3 and B with Grau 2, and removing C,
            ' against stored lines A and C: A's Grau becomes 3, B is added and C's line is
            ' deleted.
            If dtLinhasMatricula IsNot Nothing Then

                For Each disc As DTODisciplinasParaMatricularArtisticoBasico In listaDisciplinas
                    Dim linhaMat() As DataRow
                    linhaMat = dtLinhasMatricula.Select("fk_disciplina=" & disc.PK_Disciplina)

                    If linhaMat.Length = 0 Then ' adiciona nova

                        AdicionarDisciplinaBasico(turmaPrincipal.PK_Turma, disc.PK_Disciplina, disc.Fk_GrupoOpcaoDisciplinar, pk_matricula, disc.Grau, user, ip)

                    Else
                        ' Loaded through the column-name constructor with the key read from the
                        ' row. Only Grau changes before the save.
                        Dim linhaMat11 As New LinhaMatricula("pk_linhaMatricula", CInt(linhaMat(0)("pk_linhaMatricula")))
                        linhaMat11.Grau = disc.Grau
                        linhaMat11.Save(ticks)

                    End If

                Next

                For Each discRemove As DTODisciplinasParaMatricularArtisticoBasico In listaDisciplinasRemover

                    Dim linhaMat() As DataRow
                    linhaMat = dtLinhasMatricula.Select("fk_disciplina=" & discRemove.PK_Disciplina)

                    If linhaMat.Length > 0 Then
                        ' Removal deletes only the line record. No other step runs for it here.
                        ActiveRecord(Of LinhaMatricula).Delete(CInt(linhaMat(0)("pk_linhaMatricula")))
                    End If

                Next
            End If

        End If

    End Sub
    ''' <summary>
    ''' Adds one line in situation Matriculado with the given Grau. It points at the offer turn of
    ''' the discipline and option group in the class, taking the first one found with any turn
    ''' number. The method builds its own audit string, so it can be called on its own. Without an
    ''' offer turn nothing is written and no error is raised.
    ''' </summary>
    Public Sub AdicionarDisciplinaBasico(pk_turma As Integer, pk_disciplina As Integer, Fk_GrupoOpcaoDisciplinar As Integer, pk_matricula As Integer, grau As Integer, user As String, ip As String)
        Dim ticks As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)

        Dim pkOfertaTurno As Integer = DaOfertaTurnoDaDisciplinaTurmaBasico(pk_turma, pk_disciplina, Fk_GrupoOpcaoDisciplinar, 0, 0)

        If pkOfertaTurno <> 0 Then
            Dim l As New LinhaMatricula()
            l.Fk_Matricula = pk_matricula
            l.Fk_SituacaoMatricula = DALENSINOBASICO.SituacaoMatricula.Matriculado
            ' DataSituacaoHasValue False leaves the situation date empty on the new line.
            l.DataSituacaoHasValue = False
            l.Fk_OfertaTurno = pkOfertaTurno
            l.TransitaAno = False
            l.Grau = grau
            l.Save(ticks)
        Else
            Dim a As String = ""
        End If
    End Sub

    ''' <summary>
    ''' Copies a student's guardian from an enrolment in the given school year into a new
    ''' EncarregadoEducacao row, and links that row to enrolment idMatricula. The callers here pass
    ''' the year before the current one. The copy gives the current enrolment its own guardian row,
    ''' separate from the old one. Without an earlier enrolment, nothing changes.
    ''' </summary>
    Public Sub RecuperaEncEduMatricula(idMatricula As Integer, idAluno As Integer, anoLectivo As Integer)
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao) _
                              .From(DALENSINOBASICO.Matricula.Schema) _
                              .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                              .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                              .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                              .ExecuteDataSet().Tables(0)

        If dt.Rows.Count > 0 Then
            ' DataRows.Try gives 0 for a null or missing guardian key, and that ends the copy
            ' without writing. When there are several enrolments in that year, the first row is
            ' used.
            Dim pkOldEnc As Integer = DataRows.Try(dt.Rows(0), DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao, 0)
            If pkOldEnc = 0 Then Return

            Dim enc As New DALIDENT.EncarregadoEducacao(pkOldEnc)
            Dim newEnc As New DALIDENT.EncarregadoEducacao
            enc.CopyTo(newEnc)
            ' newEnc is saved before the enrolment is updated, because the enrolment needs the new
            ' row's key.
            newEnc.Save()

            Dim newMatricula As New DALENSINOBASICO.Matricula(idMatricula)
            newMatricula.Fk_EncarregadoEducacao = newEnc.Pk_EncarregadoEducacao
            newMatricula.Save()
        End If

    End Sub

    ''' <summary>
    ''' Returns the offer turn key for a discipline and option group in a class, or 0 when none
    ''' exists. When the first query finds nothing, a second query with a left join on type
    ''' correspondence is tried.
    ''' </summary>
    Private Function DaOfertaTurnoDaDisciplinaTurmaBasico(idTurma As Integer, idDisciplina As Integer, idGrp As Integer, Optional idTipo As Integer = 0, Optional turno As Integer = 0) As Integer

        Dim sqlQ As SqlQuery = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno) _
                            .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                            .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                            .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrp) _
                            .And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma)

        ' A turno of 0 leaves the turn number unfiltered, so any turn of the offer can be
        ' returned.
        If turno <> 0 Then
            sqlQ.And(DALENSINOBASICO.OfertaTurno.Columns.Numero).IsEqualTo(turno)
        End If

        Dim dt As DataTable = sqlQ.ExecuteDataSet().Tables(0)

        If dt.Rows.Count = 0 Then

            Dim sqlQ2 As SqlQuery = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno) _
                            .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                            .LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                            .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                            .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrp) _
                            .And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma)

            If turno <> 0 Then
                sqlQ2.And(DALENSINOBASICO.OfertaTurno.Columns.Numero).IsEqualTo(turno)
            End If

            dt = sqlQ2.ExecuteDataSet().Tables(0)

        End If

        If dt.Rows.Count = 0 Then
            Return 0
        End If

        ' Returns the key from the first row found.
        Return dt(0)(0)
    End Function


    ''' <summary>
    ''' Deletes a line's absences and grade records. Secondary grade rows carry LinhaMatriculaNota
    ''' keys in Fk_LinhaMatriculaNotas, so those keys are collected and the secondary rows deleted
    ''' before the LinhaMatriculaNota rows they refer to.
    ''' </summary>
    Private Sub ApagaFaltasENotas(idLinhaMatricula As Integer)
        ' apagar faltas da matricula
        ActiveRecord(Of MatriculaFaltum).Delete(MatriculaFaltum.Columns.Fk_LinhaMatricula, idLinhaMatricula)

        ' apagar detalhe de notas, estás, etc, da matrícula
        Dim colNt As LinhaMatriculaNotaCollection = (New LinhaMatriculaNotaCollection).Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, idLinhaMatricula).Load
        Dim lsIdLnMs As IEnumerable(Of Integer) = Lists.Distinct(Of LinhaMatriculaNota, Integer)(colNt, LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota)
        DALENSINOBASICO.DB.Delete().From(LinhaMatriculaNotasSecundario.Schema).Where(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas).In(lsIdLnMs).Execute()
        ActiveRecord(Of LinhaMatriculaNota).Delete(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, idLinhaMatricula)
    End Sub

    ''' <summary>
    ''' Returns the distinct classes, as key and designation aliased Turma, that offer a discipline
    ''' in an option group for one class year and school year.
    ''' </summary>
    Public Function DaTurmasComDisciplina(idDisciplina As Integer, idGrp As Integer, idTipo As Integer, idAno As Integer, anoLectivo As Integer) As DataTable

        Dim sqlTurmas As SqlQuery = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.Designacao & " AS Turma") _
                               .From(DALENSINOBASICO.Turma.Schema) _
                               .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                               .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn)
        sqlTurmas.Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
        .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrp)

        Dim dt As DataTable = sqlTurmas.And(DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName).IsEqualTo(idAno) _
        .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
        .ExecuteDataSet().Tables(0)
        Return dt
    End Function

    ''' <summary>
    ''' Returns the student's class in a year through ExecuteSingle. No situation filter applies, so
    ''' an enrolment in situation 7 can be the one returned. The result is Nothing when there is
    ''' none.
    ''' </summary>
    Public Function DaTurmaPrincipalDoAlunoAnoLectivo(idAluno As Integer, anoLectivo As Integer) As DALENSINOBASICO.Turma

        Dim oT As DALENSINOBASICO.Turma = DALENSINOBASICO.DB.Select() _
                                .From(DALENSINOBASICO.Turma.Schema) _
                                .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                .ExecuteSingle(Of DALENSINOBASICO.Turma)()

        Return oT
    End Function

    'devolve o tipo de habilitações equivalente ao tipo original...
    '... para alunos que passaram do regime antigo para o novo
    'e (sempre com curso secundário geral)
    Public Function DaCodigoInternoEquivalente74(codInterno As Integer) As Integer
        Dim dictCods As New Dictionary(Of Integer, Integer) 'chave curso antigo, valor cod curso geral
        dictCods(278) = 200 'ag
        dictCods(279) = 201 'cih
        dictCods(280) = 202 'cel
        dictCods(281) = 203 'cht
        If dictCods.ContainsKey(codInterno) Then
            Return dictCods(codInterno)
        End If
        Return 0
    End Function

    'devolve o tipo de habilitações equivalente ao tipo original... Para DGES
    '... (sempre com curso secundário geral)
    Public Function DaCodigoInternoEquivalente139(codInterno As Integer) As Integer
        Dim dictCods As New Dictionary(Of Integer, Integer) 'chave curso antigo, valor cod curso geral
        dictCods(200) = 278 'ag
        dictCods(201) = 279 'cih
        dictCods(202) = 280 'cel
        dictCods(203) = 281 'cht
        If dictCods.ContainsKey(codInterno) Then
            Return dictCods(codInterno)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Re-creates a student's secondary course history under an official course. The history row is
    ''' found, and a new active row is saved under the official course with the old row's transition
    ''' flags, year texts and articulated-teaching flag. The old row is then deactivated, and every
    ''' grade row is copied to the new one.
    ''' </summary>
    Public Sub CriaHabilitacoesEquivalentes(idCursoOficial As Integer, idAluno As Integer, codInterno As Integer)
        ' ler o curso do aluno (se mais que um?)
        Dim codOutro As Integer = DaCodigoInternoEquivalente74(codInterno)
        ' The history row is first looked up through the official course whose internal code
        ' DaCodigoInternoEquivalente74 gives for codInterno. When no such course exists, c is
        ' Nothing and Fk_Curriculo 0 is searched instead.
        Dim c As DALENSINOBASICO.Curso = DALENSINOBASICO.DB.Select() _
                                         .From(DALENSINOBASICO.Curso.Schema) _
                                         .Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codOutro) _
                                         .And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0) _
                                         .ExecuteSingle(Of DALENSINOBASICO.Curso)()

        Dim cOficial As New DALENSINOBASICO.Curso(idCursoOficial)
        Dim nmCurso As String = If(c Is Nothing, "", c.Nome)

        Dim h As DALIDENT.HabilitacoesSecundario = DALIDENT.DB.Select() _
                                         .From(DALIDENT.HabilitacoesSecundario.Schema) _
                                         .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo).IsEqualTo(If(c Is Nothing, 0, c.Pk_Curso)) _
                                         .And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).In(idAluno) _
                                         .ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()
        ' Fallback: the student's active history row is taken, and its course code is mapped back
        ' through DaCodigoInternoEquivalente139. The official course with the resulting code
        ' replaces idCursoOficial and the course name. If either lookup fails, the method returns
        ' without writing. Example: an active row on a course with code 201 leads to the official
        ' course with code 279.
        If h Is Nothing Then
            ' temos de buscar o curso correnpondente, não é pelo Pk_curso, mas o que tem o codigo interno anterir!
            ' que deve existir um habilitações ativo (que corresonde ao actual curso do aluno!
            h = DALIDENT.DB.Select() _
                   .From(DALIDENT.HabilitacoesSecundario.Schema) _
                   .Where(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                   .And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).In(idAluno) _
                   .ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()
            If h Is Nothing Then Return

            Dim c7 As New DALENSINOBASICO.Curso(h.Fk_Curriculo)
            Dim codLE As Integer = DaCodigoInternoEquivalente139(c7.Codigo_Interno)
            ' então vamos ter de buscar o oficial pelo codigo interno, equivalente ao novo curso
            Dim cof As DALENSINOBASICO.Curso = DALENSINOBASICO.DB.Select() _
                                               .From(DALENSINOBASICO.Curso.Schema) _
                                               .Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codLE) _
                                               .And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0) _
                                               .ExecuteSingle(Of DALENSINOBASICO.Curso)()
            If cof Is Nothing Then Return
            idCursoOficial = cof.Pk_Curso
            nmCurso = cof.Nome
        End If

        ' Reloads h by key before the updates below.
        h = New DALIDENT.HabilitacoesSecundario(h.Pk_HabilitacoesSecundario)

        'temos de buscar os detalhes do curso a convert
        Dim notas As DALIDENT.HabilitacoesSecundarioNotaCollection
        ' The grades are read while they still belong to the old row. They are copied below under
        ' the new row's key.
        notas = DALIDENT.DB.Select() _
                         .From(DALIDENT.HabilitacoesSecundarioNota.Schema) _
                         .Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(h.Pk_HabilitacoesSecundario) _
                         .ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioNotaCollection)()

        'GRAVAR O MESMO OFICIAL COMO NOVO
        Dim newH As New DALIDENT.HabilitacoesSecundario
        ' Fk_NivelEscolar 5 and Activo True are fixed for the new row. Its internal course code is
        ' read from the official course.
        newH.Fk_Aluno = idAluno
        newH.Fk_Curriculo = idCursoOficial
        newH.CodigoInternoCurso = (New DALENSINOBASICO.Curso(idCursoOficial)).Codigo_Interno
        newH.Fk_NivelEscolar = 5
        newH.Activo = True
        newH.NomeCurriculo = nmCurso
        newH.Transita10Ano = h.Transita10Ano
        newH.Transita11Ano = h.Transita11Ano
        newH.Transita12Ano = h.Transita12Ano
        newH.AnoLect10AnoTexto = h.AnoLect10AnoTexto
        newH.AnoLect11AnoTexto = h.AnoLect11AnoTexto
        newH.AnoLect12AnoTexto = h.AnoLect12AnoTexto
        newH.EnsinoArticulado = h.EnsinoArticulado
        ' Saved first, because each copied grade needs newH.Pk_HabilitacoesSecundario.
        newH.Save()

        'Desativar antigo
        h.Activo = False
        ' The old row is kept but marked inactive, so lookups filtered on Activo skip it.
        h.Save()

        'CRIAR A DO ORIGINAL - COM O NOVO CURSO.
        Dim newNotas As New DALIDENT.HabilitacoesSecundarioNotaCollection
        For Each n As DALIDENT.HabilitacoesSecundarioNota In notas
            Dim nNota As New DALIDENT.HabilitacoesSecundarioNota
            nNota.Cif = n.Cif
            nNota.CompCurricular = n.CompCurricular
            nNota.Conclusao = n.Conclusao
            nNota.DataConclusao = n.DataConclusao
            nNota.Exame10Ano = n.Exame10Ano
            nNota.Exame11Ano = n.Exame11Ano
            nNota.Exame12Ano = n.Exame12Ano
            nNota.Fk_Disciplina = n.Fk_Disciplina
            nNota.Fk_GrupoOpcaoDisciplinar = n.Fk_GrupoOpcaoDisciplinar
            nNota.Fk_HabilitacoesSecundario = newH.Pk_HabilitacoesSecundario
            nNota.Fk_TipoDisciplina = n.Fk_TipoDisciplina
            nNota.NomeDisciplina = n.NomeDisciplina
            nNota.Nota10Ano = n.Nota10Ano
            nNota.Nota11Ano = n.Nota11Ano
            nNota.Nota12Ano = n.Nota12Ano
            nNota.NotaExame = n.NotaExame
            nNota.NotaFinal = n.NotaFinal
            newNotas.Add(nNota)
        Next
        ' The grades are copied field by field into new records and written in one BatchSave. The
        ' original grades stay on the inactive row.
        newNotas.BatchSave()

    End Sub

    Public Function VerificaAnoParaMatriculaArtistico(idAluno As Integer) As Integer

    End Function

    ''' <summary>
    ''' Lists, as Processo and Nome, the students of a class with Fk_Ano 16 whose line for
    ''' discipline 198 is in situation 1 or 8, when their active history lacks a numeric final grade
    ''' for discipline 185. A pkAluno of 0 checks every such student; any other value limits the
    ''' check to that student.
    ''' </summary>
    Public Function VerificaFilosofia(idTurma As Integer, pkAluno As Integer) As DataTable
        Dim gl As New GLOBAL_.UtilService
        Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Columns.Fk_Aluno) _
                                .From(DALENSINOBASICO.Matricula.Schema) _
                                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(198) _
                                .And(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                                .And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
                                .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(16) _
                                .ExecuteDataSet().Tables(0)

        Dim dtOk As New DataTable
        dtOk.Columns.Add("Processo", GetType(Integer))
        dtOk.Columns.Add("Nome", GetType(String))
        dtOk.AcceptChanges()

        For Each r As DataRow In dt.Rows
            ' A student appears once per distinct enrolment key in the query, and the key is
            ' converted implicitly to Integer.
            Dim idAluno As Integer = r.Item(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
            If pkAluno = 0 OrElse idAluno = pkAluno Then 'retorna todos os alunos ou apenas o indicado:
                'ver se já tem registo de passado filosofia:
                Dim dtDet As DataTable = DALIDENT.DB.Select("DISTINCT " & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal) _
                                    .From(DALIDENT.HabilitacoesSecundario.Schema) _
                                    .InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                                    .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                    .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(185) _
                                    .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                                    .ExecuteDataSet().Tables(0)
                ' The student record is loaded only to supply NumeroProcesso and Nome for the
                ' output row.
                Dim aluno As New DALIDENT.IdentAluno(idAluno)
                ' A student goes on the list when there is no history grade, or when the first
                ' grade row holds text that IsNumeric rejects, such as "" from a null. Example:
                ' NotaFinal "14" keeps the student off the list, while "" puts the student on it.
                If dtDet.Rows.Count = 0 Then
                    dtOk.Rows.Add({aluno.NumeroProcesso, aluno.Nome})
                Else
                    Dim nota As String = gl.TryGetValue(dtDet.Rows(0).Item("NotaFinal"), "")
                    If Not IsNumeric(nota) Then
                        dtOk.Rows.Add({aluno.NumeroProcesso, aluno.Nome})
                    End If
                End If
            End If
        Next

        Return dtOk
    End Function

    ''' <summary>
    ''' Performs the same check as VerificaFilosofia, with discipline 213 on the enrolment side and
    ''' 210 in the history.
    ''' </summary>
    Public Function VerificaLiteraturaPT(idTurma As Integer, pkAluno As Integer) As DataTable
        Dim gl As New GLOBAL_.UtilService
        Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Columns.Fk_Aluno) _
                                .From(DALENSINOBASICO.Matricula.Schema) _
                                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(213) _
                                .And(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                                .And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
                                .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(16) _
                                .ExecuteDataSet().Tables(0)

        Dim dtOk As New DataTable
        dtOk.Columns.Add("Processo", GetType(Integer))
        dtOk.Columns.Add("Nome", GetType(String))
        dtOk.AcceptChanges()

        For Each r As DataRow In dt.Rows
            Dim idAluno As Integer = r.Item(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
            If pkAluno = 0 OrElse idAluno = pkAluno Then 'retorna todos os alunos ou apenas o indicado:
                Dim dtDet As DataTable = DALIDENT.DB.Select("DISTINCT " & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal) _
                                    .From(DALIDENT.HabilitacoesSecundario.Schema) _
                                    .InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                                    .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                    .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(210) _
                                    .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                                    .ExecuteDataSet().Tables(0)
                Dim aluno As New DALIDENT.IdentAluno(idAluno)
                If dtDet.Rows.Count = 0 Then
                    dtOk.Rows.Add({aluno.NumeroProcesso, aluno.Nome})
                Else
                    Dim nota As String = gl.TryGetValue(dtDet.Rows(0).Item("NotaFinal"), "")
                    If Not IsNumeric(nota) Then
                        dtOk.Rows.Add({aluno.NumeroProcesso, aluno.Nome})
                    End If
                End If
            End If
        Next

        Return dtOk
    End Function

    ''' <summary>
    ''' Performs the same check as VerificaFilosofia, with discipline 212 on the enrolment side and
    ''' 209 in the history.
    ''' </summary>
    Public Function VerificaLatim(idTurma As Integer, pkAluno As Integer) As DataTable
        Dim gl As New GLOBAL_.UtilService
        Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Columns.Fk_Aluno) _
                                .From(DALENSINOBASICO.Matricula.Schema) _
                                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(212) _
                                .And(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                                .And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
                                .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(16) _
                                .ExecuteDataSet().Tables(0)

        Dim dtOk As New DataTable
        dtOk.Columns.Add("Processo", GetType(Integer))
        dtOk.Columns.Add("Nome", GetType(String))
        dtOk.AcceptChanges()

        For Each r As DataRow In dt.Rows
            Dim idAluno As Integer = r.Item(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
            If pkAluno = 0 OrElse idAluno = pkAluno Then 'retorna todos os alunos ou apenas o indicado:
                Dim dtDet As DataTable = DALIDENT.DB.Select("DISTINCT " & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal) _
                                    .From(DALIDENT.HabilitacoesSecundario.Schema) _
                                    .InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                                    .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                    .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(209) _
                                    .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                                    .ExecuteDataSet().Tables(0)
                Dim aluno As New DALIDENT.IdentAluno(idAluno)
                If dtDet.Rows.Count = 0 Then
                    dtOk.Rows.Add({aluno.NumeroProcesso, aluno.Nome})
                Else
                    Dim nota As String = gl.TryGetValue(dtDet.Rows(0).Item("NotaFinal"), "")
                    If Not IsNumeric(nota) Then
                        dtOk.Rows.Add({aluno.NumeroProcesso, aluno.Nome})
                    End If
                End If
            End If
        Next

        Return dtOk

    End Function

    ''' <summary>
    ''' By student and year: no enrolment gives (False, True, False), so export defaults to True.
    ''' A null column gives its own default, and the other two columns keep their values.
    ''' </summary>
    Public Function AlunoComNEEExpMisiCEI(idAluno As Integer, anolectivo As Integer) As Tuple(Of Boolean, Boolean, Boolean)
        ' No situation filter applies. When the student has several enrolments in the year, only
        ' the first row counts.
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.AlunoComNEE, DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI, DALENSINOBASICO.Matricula.Columns.Cei) _
                              .From(DALENSINOBASICO.Matricula.Schema) _
                              .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                              .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                              .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo) _
                              .ExecuteDataSet.Tables(0)

        If dt.Rows.Count = 0 Then Return New Tuple(Of Boolean, Boolean, Boolean)(False, True, False)

        If dt.Rows(0).Item(0) Is DBNull.Value AndAlso dt.Rows(0).Item(1) Is DBNull.Value AndAlso dt.Rows(0).Item(2) Is DBNull.Value Then Return New Tuple(Of Boolean, Boolean, Boolean)(False, True, False)

        ' Column 0 is read through FirstCell with default False. The other two columns are read by
        ' name through DataRows.Try with the defaults shown.
        Return New Tuple(Of Boolean, Boolean, Boolean)(dt.FirstCell(Of Boolean)(False), DataRows.Try(dt(0), DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI, True), DataRows.Try(dt(0), DALENSINOBASICO.Matricula.Columns.Cei, False))
    End Function

    ''' <summary>
    ''' Lookup by enrolment key. Unlike the overload by student and year, a missing row or all-null
    ''' columns give False, False, False, so export defaults to False here.
    ''' </summary>
    Public Function AlunoComNEEExpMisiCEI(idMatricula As Integer) As Tuple(Of Boolean, Boolean, Boolean)
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.AlunoComNEE, DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI, DALENSINOBASICO.Matricula.Columns.Cei) _
                                .From(DALENSINOBASICO.Matricula.Schema) _
                                .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula) _
                                .ExecuteDataSet.Tables(0)
        If dt.Rows.Count = 0 Then Return New Tuple(Of Boolean, Boolean, Boolean)(False, False, False)

        If dt.Rows(0).Item(0) Is DBNull.Value AndAlso dt.Rows(0).Item(1) Is DBNull.Value AndAlso dt.Rows(0).Item(2) Is DBNull.Value Then Return New Tuple(Of Boolean, Boolean, Boolean)(False, False, False)

        Return New Tuple(Of Boolean, Boolean, Boolean)(dt.FirstCell(Of Boolean)(False), DataRows.Try(dt(0), DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI, False), DataRows.Try(dt(0), DALENSINOBASICO.Matricula.Columns.Cei, False))
    End Function

    ''' <summary>
    ''' Returns the exam data of one enrolment line for editing, taken from the first
    ''' LinhaMatriculaNota with its secondary grades. The result is Nothing when the line has no
    ''' grade row. Numeric fields default to 0 and NotaCF to "", while Nota_Cfd is read through the
    ''' DataRows.Try overload without a default.
    ''' </summary>
    Public Function DaInfoExamesParaEdicaoGalmelio(idLinhaMatricula As Integer) As DTOExamesParaEdicaoGalmelio

        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE1_PontosExterno, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.NotaCF, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Cif, _
                                                                    DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Cfd _
                                                                  ) _
                           .From(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Schema) _
                           .InnerJoin(DALENSINOBASICO.LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn, DALENSINOBASICO.LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn) _
                           .Where(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_LinhaMatricula).IsEqualTo(idLinhaMatricula) _
                           .ExecuteDataSet.Tables(0)

        ' Callers must check for Nothing before reading the DTO.
        If dt.Rows.Count = 0 Then
            Return Nothing
        End If

        Dim dto As New DTOExamesParaEdicaoGalmelio(DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, 0), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2, 0), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo, 0), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo, 0), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos, 0), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos, 0), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE1_PontosExterno, 0), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno, 0), _
                                                 DataRows.Try(Of String)(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.NotaCF, ""), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Cif, 0), _
                                                 DataRows.Try(dt.Rows(0), DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Nota_Cfd))

        Return dto
    End Function

    ''' <summary>
    ''' Writes the eight exam grade fields back to the secondary grade row keyed by the DTO's
    ''' Pk_LinhaMatriculaNota. CF, CIF and CFD are read by DaInfoExamesParaEdicaoGalmelio but are
    ''' not written here.
    ''' </summary>
    Public Sub GuardaNotasExame(dto As DTOExamesParaEdicaoGalmelio)
        Dim ln As New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, dto.Pk_LinhaMatriculaNota)
        ln.Nota_Ce_1_1 = dto.NotaInterno1Fase
        ln.Nota_Ce_2 = dto.NotaInterno2Fase
        ln.Nota_CE1_Externo = dto.NotaExterno1Fase
        ln.Nota_CE2_Externo = dto.NotaExterno2Fase
        ln.Nota_CE1_Pontos = dto.NotaInterno1FasePontos
        ln.Nota_CE2_Pontos = dto.NotaInterno2FasePontos
        ln.Nota_CE1_PontosExterno = dto.NotaExterno1FasePontos
        ln.Nota_CE2_PontosExterno = dto.NotaExterno2FasePontos
        ln.Save()
    End Sub

    ''' <summary>
    ''' Lists other choices for changing one line: the offers in the class whose matrix has a
    ''' non-zero option group and a type correspondence. The curricular offer the given line uses
    ''' now is excluded. Results come as ID, holding Pk_OfertaCurricular, and Value, holding the
    ''' label. The excluded offer is the first cell of the first row found for the line.
    ''' </summary>
    Public Function DaListaDisciplinasLE(idLMParaExcluir As Integer, idTurma As Integer) As DataTable

        'dt = ler disciplinas da turma que é grupo 2 que tb não seja a disciplina que a matricula anterior tinha
        'primeiro a disciplina anterior:


        Dim idOF As Integer = (DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular) _
                                                        .From(DALENSINOBASICO.OfertaCurricular.Schema) _
                                                        .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                                                        .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                                                        .Where(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(idLMParaExcluir) _
                                                        .ExecuteDataSet.Tables(0))(0)(0)


        ' The inner join on type correspondence drops matrices that have no type.
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular, _
                                                              DALENSINOBASICO.Disciplina.Columns.NomeExtenso, _
                                                              DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, _
                                                              DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina) _
                                  .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                                  .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                  .InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                  .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                  .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                                  .And(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular).IsNotEqualTo(idOF) _
                                  .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsNotEqualTo(0) _
                                  .ExecuteDataSet().Tables(0)

        Dim dtNew As New DataTable
        dtNew.Columns.Add("ID", GetType(Integer))
        dtNew.Columns.Add("Value", GetType(String))
        dtNew.AcceptChanges()

        For Each r As DataRow In dt.Rows
            Dim fkOf As Integer = r.Item(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular)
            Dim nome As String = r.Item(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
            Dim gr As Integer = DataRows.Try(r, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim tip As Integer = DataRows.Try(r, DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
            ' A label is the discipline name with the group and type appended: group 25 adds
            ' "(LI", 26 adds "(LII" and 43 adds "(LIII". Type 2 then closes with " Geral)", and
            ' types 4, 5 or 6 with " Esp.)". Example: a discipline named Name in group 26 with
            ' type 4 becomes "Name(LII Esp.)".
            Select Case gr
                Case 25
                    nome = nome & "(LI"
                Case 26
                    nome = nome & "(LII"
                Case 43
                    nome = nome & "(LIII"
            End Select
            Select Case tip
                Case 2
                    nome = nome & " Geral)"
                Case 4
                    nome = nome & " Esp.)"
                Case 5, 6
                    nome = nome & " Esp.)"
            End Select
            dtNew.Rows.Add(fkOf, nome)
        Next

        Return dtNew

    End Function

    ''' <summary>
    ''' Points line idLM at an offer turn of curricular offer idNovo, a Pk_OfertaCurricular such as
    ''' DaListaDisciplinasLE returns. A single turn record is loaded by Fk_OfertaCurricular, and its
    ''' key is saved on the line.
    ''' </summary>
    Public Sub AlteraFKOferta(idNovo As Integer, idLM As Integer)
        ' ir buscar qual a oferta_turno que tem esta oferta_curricular
        Dim ot As New OfertaTurno(OfertaTurno.Columns.Fk_OfertaCurricular, idNovo)
        Dim lm As New LinhaMatricula(idLM)
        lm.Fk_OfertaTurno = ot.Pk_OfertaTurno
        lm.Save()
    End Sub

    ''' <summary>
    ''' Returns "Transferido (date)" when the first enrolment found for the year is in situation
    ''' Transferido. The date is formatted by To_ddmmyyyy_ZeroPadded, or left empty when it is not a
    ''' date. Any other case returns "".
    ''' </summary>
    Public Function VerificaMatriculaTR(idAluno As Integer, anoLectivo As Integer) As String
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula) _
                               .From(DALENSINOBASICO.Turma.Schema) _
                               .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                               .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo) _
                               .IsEqualTo(anoLectivo) _
                               .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno) _
                               .IsEqualTo(idAluno) _
                               .ExecuteDataSet().Tables(0)

        ' FirstCell reads Fk_SituacaoDaMatricula, the first selected column. The default 0 applies
        ' when the student has no enrolment in the year.
        Dim SitMat As Integer = dt.FirstCell(Of Integer)(0)
        If SitMat = DALENSINOBASICO.SituacaoMatricula.Transferido Then
            Return "Transferido (" & If(IsDate(dt(0)(DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula)), CDate(dt(0)(DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula)).To_ddmmyyyy_ZeroPadded, "") & ")"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Marks an enrolment and every one of its lines with situation 7 and the given date. The year
    ''' lookups in GuardaMatriculaArtistico, GuardaMatriculaBasico and DaPK_MAtricula filter out
    ''' situation 7, so after this call they no longer find this enrolment.
    ''' </summary>
    Public Sub AlteraParaMudancaTurma(idMatricula As Integer, data As DateTime)
        Dim m As New DALENSINOBASICO.Matricula(idMatricula)
        m.Fk_SituacaoDaMatricula = 7
        m.DataSituacaoDaMatricula = data
        m.Save()
        ' The enrolment is saved before its lines, and each line is loaded and saved on its own.
        Dim c As DALENSINOBASICO.LinhaMatriculaCollection = (New DALENSINOBASICO.LinhaMatriculaCollection).Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula, idMatricula).Load()
        For Each l As DALENSINOBASICO.LinhaMatricula In c
            l.Fk_SituacaoMatricula = 7
            l.DataSituacao = data
            l.Save()
        Next
    End Sub

    ''' <summary>
    ''' Gives every enrolment line in any turn of one curricular offer a LinhaCompCurricular
    ''' pointing at the offer's class, and writes them in one BatchSave. The turn keys are collected
    ''' first, so a single IN query loads the lines.
    ''' </summary>
    Public Sub PassaLinhasMatriculaParaCC(d As DTODisciplinasTurma)
        Dim ls As DALENSINOBASICO.OfertaTurnoCollection = (New DALENSINOBASICO.OfertaTurnoCollection()).Where(DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular, d.FK_OfertaCurricular).Load
        Dim pkOfTs As IEnumerable(Of Integer) = (From o In ls Select o.Pk_OfertaTurno).Distinct()


        ' então inserir em LinhaComp Curricular cada um dos casos
        Dim ofCurric As New DALENSINOBASICO.OfertaCurricular(d.FK_OfertaCurricular)
        Dim turmaOferta As New DALENSINOBASICO.Turma(ofCurric.Fk_Turma)
        Dim lsLms As DALENSINOBASICO.LinhaMatriculaCollection = (New DALENSINOBASICO.LinhaMatriculaCollection()).Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno, Comparison.In, pkOfTs).Load
        Dim list As New DALENSINOBASICO.LinhaCompCurricularCollection()
        For Each lm As DALENSINOBASICO.LinhaMatricula In lsLms
            ' Loading by Fk_LinhaMatricula picks up a line's existing LinhaCompCurricular, so
            ' running this again updates those rows instead of duplicating them.
            Dim lc As New DALENSINOBASICO.LinhaCompCurricular(DALENSINOBASICO.LinhaCompCurricular.Columns.Fk_LinhaMatricula, lm.Pk_LinhaMatricula)
            lc.Fk_LinhaMatricula = lm.Pk_LinhaMatricula
            lc.Fk_Turma = turmaOferta.Pk_Turma
            list.Add(lc)
        Next

        list.BatchSave()
    End Sub

    ''' <summary>
    ''' Returns True when the student also has an enrolment in a class with a higher Fk_Ano among
    ''' 14, 15 and 16, in any school year and any situation. Example: an enrolment in a Fk_Ano 14
    ''' class together with one in a 15 class gives True, while an enrolment in a 16 class gives
    ''' False, since no allowed year is higher.
    ''' </summary>
    Public Function VerificaAlunoMatriculaEmAnosSeguintes(idMatricula As Integer) As Boolean
        Dim m As New DALENSINOBASICO.Matricula(idMatricula)
        Dim anoTurma As Integer = (New EnsinoBasico.TurmaService).DaIDAnoPeloIDTurma(m.Fk_Turma)

        Dim dt As DataTable = DALENSINOBASICO.DB.Select() _
                    .From(DALENSINOBASICO.Matricula.Schema) _
                    .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                    .Where(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsGreaterThan(anoTurma) _
                    .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(m.Fk_Aluno) _
                    .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).In(14, 15, 16) _
                    .ExecuteDataSet.Tables(0)

        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Builds in memory, without saving, a secondary history for the common course identified by
    ''' codInterno. It returns Nothing when the student already has a history row with that code.
    ''' Otherwise, each matrix row of the course with a type correspondence becomes a grade row.
    ''' Rows with a non-zero option group are kept only when the active history holds the same
    ''' discipline, group and type, and matched rows carry their 10th-year grade.
    ''' </summary>
    Public Function CriaHabilitacaoEmMomoriaParaFazerMatriculaArtisticoDoTroncoComum(idAluno As Integer, codInterno As Integer) As DTOHabilitacoesSecundario
        ' Está o aluno ja matriculado na turma JDCOM10ANO? Se não estiver devolve habilitação
        'Caso contrario devolve Nothing
        Dim servUtil As New GLOBAL_.UtilService()

        ' LINQ First throws when no official course has codInterno.
        Dim cursoComum As DALENSINOBASICO.Curso = DALENSINOBASICO.DB.Select() _
           .From(DALENSINOBASICO.Curso.Schema) _
           .Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codInterno) _
           .And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0) _
           .ExecuteAsCollection(Of DALENSINOBASICO.CursoCollection)().First()
        Dim dtDisc As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina) _
           .From(DALENSINOBASICO.MatrizCurricular.Schema) _
           .InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
           .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(cursoComum.Pk_Curso) _
           .ExecuteDataSet.Tables(0)

        ' cria lista de disciplinas para guardar
        Dim lHab As List(Of DALIDENT.HabilitacoesSecundario) = (New DALIDENT.HabilitacoesSecundarioCollection).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, idAluno).Load().GetList()

        ' A history row with codInterno, whether active or not, ends the build with Nothing.
        Dim hb As DALIDENT.HabilitacoesSecundario = lHab.Find(Function(x) x.CodigoInternoCurso = codInterno)
        If hb IsNot Nothing Then 'Já está matriculado na Jdcom10Ano
            Return Nothing
        End If

        ' Vai buscar o ultimo historico noutro curso - Out Regular
        Dim ultHis As DALIDENT.HabilitacoesSecundario = lHab.Find(Function(x) x.Activo)
        ' The first active history row supplies the grades. Without one, the grade list is empty,
        ' so only group-0 disciplines appear, with empty grades.
        Dim listaNotas As List(Of DALIDENT.HabilitacoesSecundarioNota) = If(ultHis Is Nothing, New List(Of DALIDENT.HabilitacoesSecundarioNota), (New DALIDENT.HabilitacoesSecundarioNotaCollection).Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, ultHis.Pk_HabilitacoesSecundario).Load().GetList())

        ' Disciplines are read once through a single IN query and then found in memory for each
        ' row. A discipline that is not found leaves the name empty.
        Dim distinctDisc As List(Of Integer) = DataTables.Distinct(Of Integer)(dtDisc, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)
        Dim lstDisc As List(Of DALENSINOBASICO.Disciplina) = DALENSINOBASICO.DB.Select() _
                                              .From(DALENSINOBASICO.Disciplina.Schema) _
                                              .Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).In(distinctDisc) _
                                              .ExecuteAsCollection(Of DALENSINOBASICO.DisciplinaCollection)().ToList()
        Dim lListaNotas As New List(Of DTOHabilitacoesSecundarioNotasComCores)
        For Each r As DataRow In dtDisc.Rows
            Dim pkDisc As Integer = DataRows.Try(r, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
            Dim gr As Integer = DataRows.Try(r, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim tip As Integer = DataRows.Try(r, DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

            Dim d As DALENSINOBASICO.Disciplina = lstDisc.Find(Function(x) x.Pk_Disciplina = pkDisc)
            Dim nome As String = ""
            If d IsNot Nothing Then
                nome = d.NomeExtenso
            End If

            ' Adds the group suffix " (LI)", " (LII)" or " (LIII)" for groups 25, 26 and 43.
            Select Case gr
                Case 25
                    nome = nome & " (LI)"
                Case 26
                    nome = nome & " (LII)"
                Case 43
                    nome = nome & " (LIII)"
            End Select


            Dim n As String = ""
            Dim ano10Mes As String = ""
            Dim ano11Mes As String = ""

            Dim hist10 As DALIDENT.HabilitacoesSecundarioNota = listaNotas.Find(Function(x) x.Fk_Disciplina = pkDisc And x.Fk_GrupoOpcaoDisciplinar = gr And x.Fk_TipoDisciplina = tip)

            ' An option discipline, with a non-zero group, that is missing from the history is
            ' skipped. Example: a group-25 discipline absent from the history is left out, while a
            ' group-0 discipline is kept with grade "".
            If hist10 Is Nothing And gr <> 0 Then
                Continue For
            End If

            If hist10 IsNot Nothing Then
                n = hist10.Nota10Ano
            End If

            ' The same grade and the same month texts fill two constructor positions each. The
            ' dates are 1900-01-01 and every validation is Correcto.
            lListaNotas.Add(New DTOHabilitacoesSecundarioNotasComCores(0, 0, pkDisc, nome, n, ano10Mes, ano11Mes, "", gr, "", "", New DateTime(1900, 1, 1), tip, n, ano10Mes, ano11Mes, 0.0, False, Validacao.Correcto, Validacao.Correcto _
                                   , Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, Validacao.Correcto, False, False, False, False))
        Next

        Dim hs As New EnsinoSecundario.HabilitacoesService
        ' The history DTO has key 0, since nothing is saved, level 5, the common course's key and
        ' name, and the grade list. The remaining fields are empty, zero or False.
        Dim d1 As New DTOHabilitacoesSecundario(0, idAluno, 5, cursoComum.Pk_Curso, cursoComum.Nome, "", "", "", "", "", "", 0.0, "", lListaNotas, True, False, False, 0.0, False, "", "", "", "", New DateTime(1900, 1, 1), 0.0, 0.0, False, False, "", "", "", "", "", "", "", "", "", False, False, 0)

        Return d1
    End Function

    ''' <summary>
    ''' Returns the classes of a school year and class year that have a curricular offer from a
    ''' course's matrices, loaded as Turma records. An empty list is returned when none match. The
    ''' keys are gathered first so the records load through one IN query.
    ''' </summary>
    Public Shared Function GetTurmasDoCursoAno(idCurso As Integer, idAno As Integer, anoLetivo As Integer) As List(Of DALENSINOBASICO.Turma)

        Dim dt7 As List(Of Integer) = DataTables.Distinct(Of Integer)(DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma) _
                             .From(DALENSINOBASICO.Turma.Schema) _
                             .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                             .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                             .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                             .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                             .And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(idAno) _
                             .ExecuteDataSet.Tables(0))

        If Not dt7.Any Then Return New List(Of DALENSINOBASICO.Turma)

        Return (New DALENSINOBASICO.TurmaCollection()).Where(DALENSINOBASICO.Turma.Columns.Pk_Turma, Comparison.In, dt7).Load().GetList()
    End Function

    ''' <summary>
    ''' Works like GetTurmasDoCursoAno without the class-year filter, and returns the classes
    ''' sorted.
    ''' </summary>
    Public Shared Function GetTurmasDoCurso(idCurso As Integer, anoLetivo As Integer) As List(Of DALENSINOBASICO.Turma)
        Dim dt7 As List(Of Integer) = DataTables.Distinct(Of Integer)(DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma) _
                         .From(DALENSINOBASICO.Turma.Schema) _
                         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                         .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                         .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                         .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                         .ExecuteDataSet.Tables(0))

        If Not dt7.Any Then Return New List(Of DALENSINOBASICO.Turma)

        Dim result7 As List(Of DALENSINOBASICO.Turma) = (New DALENSINOBASICO.TurmaCollection()).Where(DALENSINOBASICO.Turma.Columns.Pk_Turma, Comparison.In, dt7).Load().GetList()

        ' OrderBy followed by ThenBy sorts by Fk_Ano, then by Designacao within each year.
        ' Enumerable's ordering is stable, so classes with equal keys keep their load order.
        Dim result8 As IOrderedEnumerable(Of DALENSINOBASICO.Turma) = result7.OrderBy(Function(x) x.Fk_Ano)

        Dim result9 As List(Of DALENSINOBASICO.Turma) = result8.ThenBy(Function(x) x.Designacao).ToList()

        Return result9
    End Function

End Class
End Namespace
