' Handles the secondary-school part of enrolment. It reads a student's habilitation grade records
' to find which subjects they took in a given year. It creates or updates an enrolment (Matricula)
' and its per-subject lines (LinhaMatricula), lists subjects owed from earlier years that a class
' offers but the student is not yet enrolled in, and bulk-inserts enrolment lines for a list of
' subjects. The two chosen-subject methods follow the same path: class, curricular offer, matrix,
' course internal code, official course, the student's habilitation record, and its grade rows,
' which are then matched against the class's subject list. GravaMatriculaAlunosSecundario relies
' on the sMatriculaBasico field and uses it without a null check, so that field must be assigned
' before it runs.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports SubSonic
Namespace EnsinoSecundario
    Partial Public Class MatriculasService

        ''' <summary>
        ''' Shared helper used by GravaMatriculaAlunosSecundario to resolve a default shift offer
        ''' and to apply the follow-up situation update; it is dereferenced directly, so it must be
        ''' non-null when that method is called.
        ''' </summary>
        Private sMatriculaBasico As MatriculasNovoLayoutService

#Region "Habilitações e Disciplinas Secundário"

        ''' <summary>
        ''' Counts the grade rows that hold a real grade for the chosen year; a value of "0" or an
        ''' empty string counts as no grade, and in VB a Nothing string also equals "". Example for
        ''' ano 10 with Nota10_Ano values "14", "0", "" and "12": the result is 2. Any ano other
        ''' than 10, 11 or 12 matches no Case, so the result is 0.
        ''' </summary>
        Public Function DaListaNotasDoAnoHabilitacao(ByVal listaNotas As List(Of DTOHabilitacoesSecundarioNotasComCores), ByVal ano As Integer) As Integer
            Dim retorno = 0
            For Each nota In listaNotas
                Select Case ano
                    Case 10
                        retorno += If(nota.Nota10_Ano = "0" Or nota.Nota10_Ano = "", 0, 1)
                    Case 11
                        retorno += If(nota.Nota11_Ano = "0" Or nota.Nota11_Ano = "", 0, 1)
                    Case 12
                        retorno += If(nota.Nota12_Ano = "0" Or nota.Nota12_Ano = "", 0, 1)
                End Select
            Next
            Return retorno
        End Function

        ''' <summary>
        ''' Returns the class's subjects of type 2 or 4 for which the student's habilitation record
        ''' under the official course has a grade row in the same subject and option group. The
        ''' offer, matrix, official course and habilitation record are each used without a null
        ''' check, so a class without an offer, or a student without a record, raises an exception
        ''' instead of returning an empty list.
        ''' </summary>
        Public Function DaDisciplinasEscolhidasNo10Ano(ByVal fkTurma As Integer, ByVal fkAluno As Integer) As List(Of DTODisciplinasTurmaSecundario)
            Dim disciplinasEscolhidas = New List(Of DTODisciplinasTurmaSecundario)
            Dim ofertaCurr = New OfertaCurricular(OfertaCurricular.Columns.Fk_Turma, fkTurma)
            Dim matriz = New MatrizCurricular(ofertaCurr.Fk_MatrizCurricular)
            Dim codigoInterno = New Curso(matriz.Fk_Curso).Codigo_Interno
            ' The class's own course is mapped to the course flagged CursoOficial = 1 that shares
            ' its Codigo_Interno, because the habilitation record is keyed by that official course
            ' (Fk_Curriculo), not by the class's course.
            Dim cursoOficial = DB.Select().From(Curso.Schema).Where(Curso.Columns.CursoOficial).IsEqualTo(1).And(Curso.Columns.Codigo_Interno).IsEqualTo(codigoInterno).ExecuteSingle(Of Curso)()
            Dim habilitacoes = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(fkAluno).And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo).IsEqualTo(cursoOficial.Pk_Curso).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()
            Dim listaNotas = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundarioNota.Schema).Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(habilitacoes.Pk_HabilitacoesSecundario).ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioNotaCollection)().ToList
            ' The argument 14 is passed to TurmaService as it stands; the 12th-year variant passes
            ' 16 here instead.
            Dim disciplinasDaTurma = (New TurmaService).DaListaDisciplinasTurmaSecundario(fkTurma, 14)
            ' The distinct subject keys let a single IN query load every Disciplina row needed for
            ' names, rather than one query for each class line.
            Dim DistinctDisciplinas As IEnumerable(Of Integer) = disciplinasDaTurma.Distinct(Of Integer)("Pk_Disciplina")

            Dim listaDisciplinas As List(Of Disciplina) = DB.Select().From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(DistinctDisciplinas).ExecuteAsCollection(Of DisciplinaCollection)().GetList
            For Each linha In disciplinasDaTurma
                Dim idDisc = linha.PK_Disciplina
                Dim idGrupo = linha.FK_GrupoOpcaoDisciplinar
                ' Supplies the full and short names for the DTO; if a class line's subject is
                ' missing from listaDisciplinas, this is Nothing and the Add below fails.
                Dim discEncontrada = listaDisciplinas.Find(Function(f) f.Pk_Disciplina = linha.PK_Disciplina)
                If linha.Fk_TipoDisciplina = 2 Then 'obrigatoria Anual
                    ' The match requires both the subject and the option group, so a grade for the
                    ' same subject under a different group does not mark it as chosen.
                    Dim notaDisc = listaNotas.Find(Function(nota) (nota.Fk_Disciplina = idDisc) And (nota.FK_GrupoOpcaoDisciplinar = idGrupo))
                    If notaDisc IsNot Nothing Then
                        ' Only the subject, group, names, order, weekly hours and type come from
                        ' real data; the other ids are 0 and the text field is empty. Output order
                        ' follows the order of disciplinasDaTurma.
                        disciplinasEscolhidas.Add(New DTODisciplinasTurmaSecundario(discEncontrada.Pk_Disciplina, 0, 0, 0, idGrupo, discEncontrada.NomeExtenso, discEncontrada.NomeReduzido,
                                                                             linha.Ordem, "", 0, 0, linha.CargaHorariaSemanal, False, linha.Fk_TipoDisciplina, False))
                    End If

                End If
                If linha.Fk_TipoDisciplina = 4 Then 'Optativa Anual
                    Dim notaDisc = listaNotas.Find(Function(nota) (nota.Fk_Disciplina = idDisc) And (nota.FK_GrupoOpcaoDisciplinar = idGrupo))
                    If notaDisc IsNot Nothing Then
                        disciplinasEscolhidas.Add(New DTODisciplinasTurmaSecundario(discEncontrada.Pk_Disciplina, 0, 0, 0, idGrupo, discEncontrada.NomeExtenso, discEncontrada.NomeReduzido,
                                                                             linha.Ordem, "", 0, 0, linha.CargaHorariaSemanal, False, linha.Fk_TipoDisciplina, False))
                    End If

                End If
            Next
            Return disciplinasEscolhidas
        End Function

        ''' <summary>
        ''' Same lookup chain and matching as the 10th-year method, but it asks TurmaService with 16
        ''' and keeps only subject types 5 and 6; the reversed order of the two Where conditions on
        ''' Curso does not change the filter.
        ''' </summary>
        Public Function DaDisciplinasEscolhidasPara12Ano(ByVal fkTurma As Integer, ByVal fkAluno As Integer) As List(Of DTODisciplinasTurmaSecundario)
            Dim disciplinasEscolhidas = New List(Of DTODisciplinasTurmaSecundario)
            Dim ofertaCurr = New OfertaCurricular(OfertaCurricular.Columns.Fk_Turma, fkTurma)
            Dim matriz = New MatrizCurricular(ofertaCurr.Fk_MatrizCurricular)
            Dim codigoInterno = New Curso(matriz.Fk_Curso).Codigo_Interno

            Dim cursoOficial = DB.Select().From(Curso.Schema).Where(Curso.Columns.Codigo_Interno).IsEqualTo(codigoInterno).And(Curso.Columns.CursoOficial).IsEqualTo(1).ExecuteSingle(Of Curso)()

            Dim habilitacoes = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(fkAluno).And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo).IsEqualTo(cursoOficial.Pk_Curso).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()
            Dim listaNotas = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundarioNota.Schema).Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(habilitacoes.Pk_HabilitacoesSecundario).ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioNotaCollection)().ToList

            Dim disciplinasDaTurma = (New TurmaService).DaListaDisciplinasTurmaSecundario(fkTurma, 16)
            Dim DistinctDisciplinas As IEnumerable(Of Integer) = disciplinasDaTurma.Distinct(Of Integer)("Pk_Disciplina")

            Dim listaDisciplinas As List(Of Disciplina) = DB.Select().From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(DistinctDisciplinas).ExecuteAsCollection(Of DisciplinaCollection)().GetList
            For Each linha In disciplinasDaTurma
                Dim idDisc = linha.PK_Disciplina
                Dim idGrupo = linha.FK_GrupoOpcaoDisciplinar
                Dim tipoDisc = linha.Fk_TipoDisciplina
                Dim discEncontrada = listaDisciplinas.Find(Function(f) f.Pk_Disciplina = linha.PK_Disciplina)
                Select Case tipoDisc
                    Case 5
                        ' As in the 10th-year method, a grade row must match both subject and
                        ' option group for the subject to count as chosen.
                        Dim notaDisc = listaNotas.Find(Function(nota) (nota.Fk_Disciplina = idDisc) And (nota.FK_GrupoOpcaoDisciplinar = idGrupo))
                        If notaDisc IsNot Nothing Then
                            disciplinasEscolhidas.Add(New DTODisciplinasTurmaSecundario(discEncontrada.Pk_Disciplina, 0, 0, 0, idGrupo, discEncontrada.NomeExtenso, discEncontrada.NomeReduzido,
                                                                                 linha.Ordem, "", 0, 0, linha.CargaHorariaSemanal, False, linha.Fk_TipoDisciplina, False))
                        End If

                    Case 6
                        Dim notaDisc = listaNotas.Find(Function(nota) (nota.Fk_Disciplina = idDisc) And (nota.FK_GrupoOpcaoDisciplinar = idGrupo))
                        If notaDisc IsNot Nothing Then
                            disciplinasEscolhidas.Add(New DTODisciplinasTurmaSecundario(discEncontrada.Pk_Disciplina, 0, 0, 0, idGrupo, discEncontrada.NomeExtenso, discEncontrada.NomeReduzido,
                                                                                 linha.Ordem, "", 0, 0, linha.CargaHorariaSemanal, False, linha.Fk_TipoDisciplina, False))
                        End If

                End Select
            Next
            Return disciplinasEscolhidas
        End Function

        ''' <summary>
        ''' Creates or updates the student's single enrolment for AnoLectivo and saves one
        ''' LinhaMatricula per non-complementary subject in ListaCurricular. An existing enrolment
        ''' is found through its class's school year, so a student moved to another class in the
        ''' same year is updated, not duplicated. Lines for offers already present are updated in
        ''' place; lines for offers no longer in ListaCurricular are left untouched.
        ''' </summary>
        Public Function GravaMatriculaAlunosSecundario(ByVal IDTurma As Integer, ByVal LinhaAlunos As DTOAlunosTurma,
                                                       ByVal ListaCurricular As List(Of DTODisciplinasTurmaSecundario), ByVal AnoLectivo As Integer,
                                                       ByVal user As String, ip As String) As Matricula
            '--- Iniciar Variáveis
            Dim jaEstaMatriculado As Boolean = False
            Dim Pk_Matricula = 0
            ' Joins to Turma so that "already enrolled" means any enrolment in any class of the
            ' same school year; if there are several, ExecuteSingle takes one of them.
            Dim Matricula_Aluno_DB = DB.Select().From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                Where(Matricula.Columns.Fk_Aluno).IsEqualTo(LinhaAlunos.FK_Aluno).
                And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteSingle(Of Matricula)()

            If Matricula_Aluno_DB IsNot Nothing Then
                Pk_Matricula = Matricula_Aluno_DB.Pk_Matricula
            End If
            '--- Gravar na Matricula
            Dim matAluno = New Matricula(Pk_Matricula)
            matAluno.Fk_Aluno = LinhaAlunos.FK_Aluno
            matAluno.Fk_Turma = IDTurma
            matAluno.NumeroOrdemTurma = LinhaAlunos.NumeroOrdemTurma
            ' Both the level and the year-in-class are taken from FK_AnoNaTurma.
            matAluno.Fk_Nivel = LinhaAlunos.FK_AnoNaTurma
            matAluno.Fk_AnoNaTurma = LinhaAlunos.FK_AnoNaTurma
            matAluno.Fk_SituacaoDaMatricula = LinhaAlunos.FK_SituacaoMatricula
            matAluno.DataMatricula = Now.Date
            ' A missing or unparsable DataSituacao clears the stored date instead of keeping an
            ' earlier value.
            If IsDate(LinhaAlunos.DataSituacao) Then
                matAluno.DataSituacaoDaMatricula = CDate(LinhaAlunos.DataSituacao)
            Else
                matAluno.DataSituacaoDaMatriculaHasValue = False
            End If
            ' Looked up on every call, but used only when the enrolment is new; existing
            ' enrolments keep their current guardian key.
            Dim pkAntigoEEstativel = getLastEncEduAluno(LinhaAlunos.FK_Aluno)
            If matAluno.IsNew Then
                ' Despite its name, this flag is True only for a new enrolment, and it later
                ' decides whether lines get a situation date.
                jaEstaMatriculado = True
                matAluno.Fk_EncarregadoEducacao = New EnsinoBasico.AlunoService().Get_NewPKEncEdcCopyingOtherOne(pkAntigoEEstativel, user, ip)
                matAluno.NaoSujeitoAvaliacao = False
                matAluno.Fk_MotivoNaoSujeitoAvaliacao = 0
            End If
            ' The enrolment is saved before any lines are built, because a new record only has a
            ' Pk_Matricula after this save and every line stores it.
            matAluno.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
            ' Shift numbers 1 through 10 define which existing OfertaTurno lines count as the
            ' student's current line for an offer.
            Dim listasemestre = New List(Of Integer)
            For i = 1 To 10
                listasemestre.Add(i)
            Next
            Dim listalinhas As LinhaMatriculaCollection = New LinhaMatriculaCollection
            For Each linha In ListaCurricular
                ' Subjects whose matrix is a curricular complement are skipped and get no
                ' enrolment line.
                Dim bComplemento = (New MatrizCurricular(linha.FK_MatrizCurricular)).ComplementoCurricular
                If bComplemento Then
                Else
                    Dim idLinhaMatAluno = 0
                    ' Default shift for a new line is the one DaFKOfertaTurno returns for number
                    ' 1; it is replaced below when the student already has a line for this offer.
                    Dim pkOfertaTurno = sMatriculaBasico.DaFKOfertaTurno(linha.FK_OfertaCurricular, 1)
                    If (New MatrizCurricular(linha.FK_MatrizCurricular)).ComplementoCurricular Then Continue For
                    Dim ds = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula, OfertaTurno.Columns.Pk_OfertaTurno).From(LinhaMatricula.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(matAluno.Pk_Matricula).
            And(OfertaTurno.Columns.Numero).In(listasemestre).
            And(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(linha.FK_OfertaCurricular).ExecuteDataSet
                    ' If a line already exists for this offer, its key and its shift are reused,
                    ' so re-saving updates that line and keeps the student's shift instead of
                    ' adding a second line; only the first row is used.
                    If ds.Tables(0).Rows.Count <> 0 Then
                        idLinhaMatAluno = CInt(ds.Tables(0).Rows(0)(0))
                        pkOfertaTurno = CInt(ds.Tables(0).Rows(0)(1))
                    End If
                    Dim LinhaMatriculaAluno As New LinhaMatricula(idLinhaMatAluno)
                    LinhaMatriculaAluno.Fk_Matricula = matAluno.Pk_Matricula
                    ' An improvement (Melhoria) subject always gets situation 8, whatever the
                    ' student's overall situation is.
                    If linha.Melhoria Then
                        LinhaMatriculaAluno.Fk_SituacaoMatricula = 8
                    Else
                        LinhaMatriculaAluno.Fk_SituacaoMatricula = LinhaAlunos.FK_SituacaoMatricula
                    End If
                    LinhaMatriculaAluno.Fk_OfertaTurno = pkOfertaTurno
                    ' The situation date is set on lines only for a new enrolment; when an
                    ' existing one is updated, line dates are left as they were.
                    If jaEstaMatriculado Then
                        If IsDate(LinhaAlunos.DataSituacao) Then
                            LinhaMatriculaAluno.DataSituacao = CDate(LinhaAlunos.DataSituacao).Date
                        Else
                            LinhaMatriculaAluno.DataSituacaoHasValue = False
                        End If
                    End If
                    LinhaMatriculaAluno.TransitaAno = LinhaAlunos.TransitaAno
                    listalinhas.Add(LinhaMatriculaAluno)
                End If
            Next
            ' All lines are saved in one batch after the loop, with the same audit user and ip as
            ' the enrolment.
            listalinhas.BatchSave(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))

            ' For student situations 2 or 3 the follow-up update runs only after the enrolment and
            ' all lines exist, and it receives the raw DataSituacao text.
            If LinhaAlunos.FK_SituacaoMatricula = 2 Or LinhaAlunos.FK_SituacaoMatricula = 3 Then
                sMatriculaBasico.ColocaSituacaoMatriculaAluno(matAluno.Pk_Matricula, LinhaAlunos.FK_SituacaoMatricula, LinhaAlunos.DataSituacao)
            End If
            Return matAluno
        End Function

        ''' <summary>
        ''' Returns the habilitation grade rows for subjects the student owes (from
        ''' DaDisciplinasReprovadasDoAlunoAno) that this class offers and that the student is not
        ''' already enrolled in this school year. Example: owed subjects 5, 7 and 9, class offers 5
        ''' and 7, student already enrolled in 7, so only the row for subject 5 comes back.
        ''' </summary>
        Public Function DaListaDisciplinasEmAtrasoDaTurma(ByVal idAluno As Integer, ByVal fkAno As Integer, ByVal fkTurma As Integer, ByVal anoLectivo As Integer) As List(Of DTOHabilitacoesSecundarioNotasComCores)
            Dim infoHabilitacao = DaDisciplinasReprovadasDoAlunoAno(idAluno, fkAno, fkTurma)
            ' No habilitation info yields an empty list, never Nothing.
            If infoHabilitacao Is Nothing Then
                Return New List(Of DTOHabilitacoesSecundarioNotasComCores)
            End If
            Dim DistinctDisciplinasHab As IEnumerable(Of Integer) = infoHabilitacao.Lista_Notas.Distinct(Of Integer)("FK_Disciplina")
            ' Subjects the student already has an enrolment line for in anoLectivo, in any class,
            ' reached through enrolment, line, shift, offer and matrix.
            Dim disciplinas As List(Of Integer) = DB.Select("DISTINCT " + MatrizCurricular.Columns.Fk_Disciplina).From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                        InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                        InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                        Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                        And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                        ExecuteDataSet.Tables(0).Distinct(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina)

            ' The owed subjects that appear in at least one curricular offer of fkTurma.
            Dim lista As List(Of Integer) = DB.Select(MatrizCurricular.Columns.Fk_Disciplina).From(MatrizCurricular.Schema).
                            InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                            Where(MatrizCurricular.Columns.Fk_Disciplina).In(DistinctDisciplinasHab).
                And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(fkTurma).
                            ExecuteDataSet.Tables(0).Distinct(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina)
            Dim lista2 = New List(Of DTOHabilitacoesSecundarioNotasComCores)
            For Each nota In infoHabilitacao.Lista_Notas
                ' The filter works per grade row, so several rows for the same qualifying subject
                ' are all returned.
                If lista.Contains(nota.FK_Disciplina) And Not disciplinas.Contains(nota.FK_Disciplina) Then
                    lista2.Add(nota)
                End If
            Next
            Return lista2
        End Function

        ''' <summary>
        ''' Ensures the student has an enrolment for anoLectivo, creating a minimal one with
        ''' situation 1 and ano as both level and year if none exists. It then inserts, in one SQL
        ''' statement, a line for each shift numbered 1 of the class's offers whose subject is in
        ''' listaDisciplinas. No existing lines are checked, so repeating a call inserts the same
        ''' lines again.
        ''' </summary>
        Public Sub GuardaLista(ByVal listaDisciplinas As List(Of Integer), ByVal fkTurma As Integer, ByVal fkAluno As Integer, ByVal anoLectivo As Integer, ByVal ano As Integer)
            Dim matriculaTurma = New MatriculasNovoLayoutService().DaMatriculaETurma(fkAluno, anoLectivo, False)
            Dim idMatricula = 0
            If matriculaTurma IsNot Nothing Then
                idMatricula = matriculaTurma.Pk_Matricula
            Else
                Dim novaMatricula As New Matricula
                novaMatricula.Fk_Aluno = fkAluno
                novaMatricula.Fk_SituacaoDaMatricula = 1
                novaMatricula.Fk_AnoNaTurma = ano
                novaMatricula.Fk_Nivel = ano
                novaMatricula.Fk_Turma = fkTurma
                ' Saved without the audit context used in GravaMatriculaAlunosSecundario, because
                ' its Pk_Matricula must exist before it can be written into the INSERT text.
                novaMatricula.Save()
                idMatricula = novaMatricula.Pk_Matricula
            End If
            ' Each inserted line gets the enrolment key, the shift key, situation 1, TransitaAno 0
            ' and the server time as CreatedOn. The enrolment key and the subject IN list are
            ' formatted into the text, while the class is bound through the @fkTurma parameter.
            Dim sqlString = "INSERT INTO {0} ({1}, {2}, {3}, {4}, {5}) SELECT {6}, {7}, 1, 0, GETDATE() " +
                            "FROM {8} JOIN {9} ON {10} = {11} " +
                            "JOIN {12} ON {13} = {14} " +
                            "WHERE {15} = @fkTurma AND {16} IN {17} AND {18} = 1"
            ' Placeholders 0 to 5 name the target table and columns, 6 and 7 the selected values,
            ' 8 to 14 the join tables and keys, and 15 to 18 the filter on class, subject list and
            ' shift number.
            sqlString = String.Format(sqlString, Tables.LinhaMatricula,
                                      LinhaMatricula.Columns.Fk_Matricula, LinhaMatricula.Columns.Fk_OfertaTurno,
                                      LinhaMatricula.Columns.Fk_SituacaoMatricula,
                                      LinhaMatricula.Columns.TransitaAno, LinhaMatricula.Columns.CreatedOn,
                                      idMatricula, OfertaTurno.Columns.Pk_OfertaTurno,
                                      Tables.OfertaTurno,
                                      Tables.OfertaCurricular,
                                      OfertaTurno.Columns.Fk_OfertaCurricular,
                                      OfertaCurricular.Columns.Pk_OfertaCurricular,
                                      Tables.MatrizCurricular,
                                      OfertaCurricular.Columns.Fk_MatrizCurricular,
                                      MatrizCurricular.Columns.Pk_MatrizCurricular,
                                      OfertaCurricular.Columns.Fk_Turma,
                                      MatrizCurricular.Columns.Fk_Disciplina,
                                      TalroZo.GLOBAL_.UtilService.BuildIN(listaDisciplinas, ""),
                                      OfertaTurno.Columns.Numero)

            SQL.X(ConnString.SubsonicProviderHelpers.Basico, sqlString, SQL.Parameter("fkTurma", fkTurma))

        End Sub

#End Region

    End Class
End Namespace
