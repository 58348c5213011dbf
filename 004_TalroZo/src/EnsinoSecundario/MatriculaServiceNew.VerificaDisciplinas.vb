' Decides whether a secondary-school student may be enrolled, checks a class's students for grades
' in a fixed set of disciplines, and reads four per-year enrolment flags for one student.
' VerificaAnoParaMatricula reads the student's active habilitações record and the transition flags
' from AlunoService, and returns a status code from CodigosEstadoMatriculas. VerificaDisciplinas
' runs five checks in a fixed order. Each check lists the class's enrolments in given discipline
' codes. It then looks up, student by student, a final grade in another discipline code in the
' DALIDENT data, and collects students without an accepted grade as Processo/Nome rows.
' AlunoComNEEExpMisiCEI stands apart and reads one Matricula row for a student and school year.
Imports System.Data.SqlClient

Imports SubSonic
Imports System.Data.Common
Imports MilaLia.Core.Extensions.Collections

Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Text
Imports MilaLia.Core.Helpers

Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.DTOTransformers
Imports TalroZo.WrapperServices
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports DALIDENT = InovarDal.DALIDENT


Namespace EnsinoSecundario


    Partial Public Class MatriculaServiceNew

        ''' <summary>
        ''' Returns a CodigosEstadoMatriculas code for the student's next enrolment. The transition
        ''' flags are tried in the order 10, 11, 12, and the first one that is False decides the
        ''' result. The grades of each discipline are inspected only when the 10th and 11th are
        ''' allowed and the 12th is not. The missing-grade counts are then weighed in the opposite
        ''' order: 12 before 11 before 10.
        ''' </summary>
        Public Function VerificaAnoParaMatricula(idAluno As Integer) As Integer


            Dim Utils As New UtilService
            Dim ServiceSecundario As New SecundarioService


            ' Only habilitações rows with Activo not equal to 0 count. Any number of rows may come
            ' back, but only the first one is used below.
            Dim dtHabSecundario As DataTable = InovarDal.DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
            .And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)

            ' A student with no active record is reported as AlunoNaoTemMedia before any
            ' transition flag is looked at.
            If dtHabSecundario.Rows.Count = 0 Then
                Return DALIDENT.CodigosEstadoMatriculas.AlunoNaoTemMedia
            End If


            ' Both keys come from the first row. pkHab later selects the grade rows, and
            ' fkCurriculo goes both to the DTO lookup and to the per-discipline year list.
            Dim pkHab As Integer = dtHabSecundario.Rows(0).Item(HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario)

            Dim fkCurriculo As Integer = dtHabSecundario.Rows(0).Item(HabilitacoesSecundario.Columns.Fk_Curriculo)


            ' The three Transita flags come from this DTO, not from the row read above, so the
            ' result depends on what AlunoService returns for this student and curriculum.
            Dim dtoHabSec As DTOHabilitacoesSecundario = (New AlunoService).DaHabilitacoesSecundario(idAluno, fkCurriculo)

            Dim transita10 As Boolean = dtoHabSec.Transita10Ano
            Dim transita11 As Boolean = dtoHabSec.Transita11Ano
            Dim transita12 As Boolean = dtoHabSec.Transita12Ano


            ' Example: Transita10Ano True and Transita11Ano False give
            ' AlunoNaoPodeTransitarAoAno11 without reading any grades, whatever Transita12Ano is.
            If transita10 = False Then
                Return DALIDENT.CodigosEstadoMatriculas.AlunoNaoPodeTransitarAoAno10
            ElseIf transita11 = False Then
                Return DALIDENT.CodigosEstadoMatriculas.AlunoNaoPodeTransitarAoAno11
            ElseIf transita12 = False Then
                'verificar se tem notas a 12ano a todas as disciplinas
                Dim colNotas As InovarDal.DALIDENT.HabilitacoesSecundarioNotaCollection = New InovarDal.DALIDENT.HabilitacoesSecundarioNotaCollection().Where(InovarDal.DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, pkHab).Load()

                ' These count the disciplines whose grade for a year is an empty string while the
                ' discipline does exist in that year. Only whether each count is above zero
                ' matters below.
                Dim numDisciplinasSem10ano As Integer = 0
                Dim numDisciplinasSem11ano As Integer = 0
                Dim numDisciplinasSem12ano As Integer = 0

                ' Each grade row of the selected habilitações is one discipline, and it is checked
                ' against all three years independently.
                For Each notas In colNotas

                    ' lstAno holds the year codes in which this discipline, for this curriculum
                    ' and discipline type, is not taught. A year found in it is never counted as
                    ' missing, whatever its grade field holds.
                    Dim lstAno = (New SecundarioService).DaListaAnosQueDisciplinaNaoTem(fkCurriculo, notas.Fk_Disciplina, notas.Fk_TipoDisciplina)

                    ' Years are checked from 12 down, each on its own, so a year the discipline
                    ' does not have is skipped without skipping the other years.
                    If Not lstAno.Contains(DALIDENT.Anos.CódigoDoAno12) AndAlso notas.Nota12Ano = "" Then 'Disciplina não existe no 12ano
                        numDisciplinasSem12ano = numDisciplinasSem12ano + 1
                    End If

                    If Not lstAno.Contains(DALIDENT.Anos.CódigoDoAno11) AndAlso notas.Nota11Ano = "" Then 'Disciplina não existe no 11ano
                        numDisciplinasSem11ano = numDisciplinasSem11ano + 1
                    End If


                    If Not lstAno.Contains(DALIDENT.Anos.CódigoDoAno10) AndAlso notas.Nota10Ano = "" Then 'Disciplina não existe no 10ano
                        numDisciplinasSem10ano = numDisciplinasSem10ano + 1
                    End If

                Next


                ' Worked example: take two grade rows, one with Nota12Ano empty and one with
                ' Nota10Ano empty, both in years their disciplines have. The counts are 1, 0 and
                ' 1, and the result is AlunoNaoPodeTransitarAoAno12 because year 12 is tested
                ' first.
                If numDisciplinasSem12ano > 0 Then
                    Return DALIDENT.CodigosEstadoMatriculas.AlunoNaoPodeTransitarAoAno12
                ElseIf numDisciplinasSem11ano > 0 Then
                    Return DALIDENT.CodigosEstadoMatriculas.AlunoNaoPodeTransitarAoAno11
                ElseIf numDisciplinasSem10ano > 0 Then
                    Return DALIDENT.CodigosEstadoMatriculas.AlunoNaoPodeTransitarAoAno10
                End If

            Else
                'Deixa matricular ao 12Ano. Em teoria nunca entra aqui
            End If

        End Function


        ''' <summary>
        ''' Builds one table of students, with columns Processo and Nome, who fail any of the five
        ''' discipline checks for class idTurma. pkAluno 0 checks every student of the class; any
        ''' other value limits every check to that student.
        ''' </summary>
        Public Function VerificaDisciplinas(idTurma As Integer, pkAluno As Integer) As DataTable
            ' The checks run in a fixed order: VareficaFisicaQuimica, VerificaBiologiaGeologia,
            ' VerificaFilosofia, VerificaLiteraturaPT, then VerificaLatim.
            Dim alunosSemfisicoQuimica As DataTable = VareficaFisicaQuimica(idTurma, pkAluno)
            Dim alunosSemBiologiaGeologia As DataTable = VerificaBiologiaGeologia(idTurma, pkAluno)
            ' The tables share the same two columns and have no primary key, so Merge appends
            ' rows. A student who fails several checks appears once per failed check, in the order
            ' the checks run.
            alunosSemfisicoQuimica.Merge(alunosSemBiologiaGeologia)

            Dim alunosSemFilosofia As DataTable = VerificaFilosofia(idTurma, pkAluno)
            alunosSemfisicoQuimica.Merge(alunosSemFilosofia)

            Dim alunosSemLiteraturaPT As DataTable = VerificaLiteraturaPT(idTurma, pkAluno)
            alunosSemfisicoQuimica.Merge(alunosSemLiteraturaPT)

            Dim alunosSemLatim As DataTable = VerificaLatim(idTurma, pkAluno)
            alunosSemfisicoQuimica.Merge(alunosSemLatim)

            ' The first check's table is the one that is filled and returned. No rows means no
            ' student was flagged by any check.
            Return alunosSemfisicoQuimica
        End Function

        ''' <summary>
        ''' Lists the students of class idTurma who are enrolled in discipline 190 or 191, with line
        ''' situation 1 or 8 and Turma Fk_Ano 16. It flags each whose active habilitações has no
        ''' grade row for discipline 186, or whose first such grade is neither numeric nor one of
        ''' the accepted letters. The four checks below follow the same steps with other codes.
        ''' </summary>
        Public Function VareficaFisicaQuimica(idTurma As Integer, pkAluno As Integer) As DataTable
            ' The enrolment query joins Matricula through LinhaMatricula, OfertaTurno,
            ' OfertaCurricular and MatrizCurricular to reach the discipline code, and joins Turma
            ' to filter by class and year. DISTINCT over Pk_Matricula and Fk_Aluno removes the
            ' repeats that several matching enrolment lines would produce.
            Dim Utils As New UtilService
            'obter pkdisciplinas
            Dim dtDisciplinas As DataTable = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
           .InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
             .InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
           .Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).In(190, 191) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
           .And(InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).In(16).ExecuteDataSet().Tables(0)

            ' The result table is built by hand with the same two columns as the other checks,
            ' which the Merge calls in VerificaDisciplinas depend on.
            Dim dtSemFisicoquimica As DataTable = New DataTable()
            dtSemFisicoquimica.Columns.Add("Processo", GetType(Integer))
            dtSemFisicoquimica.Columns.Add("Nome", GetType(String))
            dtSemFisicoquimica.AcceptChanges()

            ' Each row is one enrolment, so a student with more than one matching enrolment in the
            ' class is checked, and possibly listed, more than once.
            For Each dr As DataRow In dtDisciplinas.Rows
                Dim pkAluno_ As Integer = dr.Item(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

                ' pkAluno 0 means no filter. Otherwise every other student's row is skipped before
                ' any grade query runs for it.
                If pkAluno <> 0 Then
                    If pkAluno_ <> pkAluno Then
                        Continue For
                    End If
                End If

                ' The grade lookup uses the DALIDENT data layer and a different discipline code
                ' from the enrolment query. Only habilitações with Activo not 0 are joined.
                ' DISTINCT on discipline and final grade can still leave several rows if the
                ' student holds different grades.
                Dim dtDisciplina As DataTable = InovarDal.DALIDENT.DB.Select("DISTINCT " & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal) _
                .From(DALIDENT.HabilitacoesSecundario.Schema).InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno_) _
                .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(186) _
                .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)

                ' The student record is loaded only to supply NumeroProcesso and Nome for a
                ' flagged row.
                Dim Ialuno As New DALIDENT.IdentAluno(pkAluno_)

                ' A student with no grade row at all is flagged at once, and the text of the grade
                ' is never examined.
                If dtDisciplina.Rows.Count = 0 Then
                    dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                    Continue For
                End If

                ' Only the first grade row is read. Its NotaFinal is taken as text, with an empty
                ' string as the fallback value.
                Dim notavalida As String = Utils.TryGetValue(Of String)(dtDisciplina.Rows(0).Item(DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal), "")

                ' A student passes when the grade is numeric or is "E" or "E)". Examples: "14"
                ' passes and "E" passes. An empty string is neither, so it flags the student, and
                ' so does any other letter.
                If IsNumeric(notavalida) = False Then
                    If Not notavalida.IsIn("E", "E)") Then
                        dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                        Continue For
                    End If
                End If


            Next

            ' Rows follow the order of the enrolment query. Students who passed simply have no
            ' row.
            Return dtSemFisicoquimica

        End Function

        ''' <summary>
        ''' Verifica tb os alunos que tem mencao A B C D
        ''' </summary>
        ''' <param name="idTurma"></param>
        ''' <param name="pkAluno"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function VerificaBiologiaGeologia(idTurma As Integer, pkAluno As Integer) As DataTable
            ' Same steps as VareficaFisicaQuimica, but with enrolments in discipline 187 or 188
            ' and the grade taken from discipline 203.
            Dim Utils As New UtilService
            'obter pkdisciplinas
            Dim dtDisciplinas As DataTable = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
           .InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
             .InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
           .Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).In(187, 188) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
           .And(InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(16).ExecuteDataSet().Tables(0)

            Dim dtSemFisicoquimica As DataTable = New DataTable()
            dtSemFisicoquimica.Columns.Add("Processo", GetType(Integer))
            dtSemFisicoquimica.Columns.Add("Nome", GetType(String))
            dtSemFisicoquimica.AcceptChanges()

            ' Unlike VerificaAnoParaMatricula, these checks look only at NotaFinal, not at the
            ' per-year grades.
            For Each dr As DataRow In dtDisciplinas.Rows
                Dim pkAluno_ As Integer = dr.Item(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

                If pkAluno <> 0 Then
                    If pkAluno_ <> pkAluno Then
                        Continue For
                    End If
                End If

                ' The grade comes from discipline 203 in the student's active habilitações, not
                ' from either enrolment discipline code.
                Dim dtDisciplina As DataTable = InovarDal.DALIDENT.DB.Select("DISTINCT " & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal) _
                   .From(DALIDENT.HabilitacoesSecundario.Schema).InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                   .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno_) _
                   .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(203) _
                   .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)

                Dim Ialuno As New DALIDENT.IdentAluno(pkAluno_)

                ' A missing grade row and an unaccepted grade both add the same Processo/Nome row,
                ' so the result cannot tell the two apart.
                If dtDisciplina.Rows.Count = 0 Then
                    dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                    Continue For
                End If

                Dim notavalida As String = Utils.TryGetValue(Of String)(dtDisciplina.Rows(0).Item(DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal), "")

                ' The acceptance rule is the same as in the other checks: numeric, "E" or "E)"
                ' passes, and anything else, including an empty grade, adds the student.
                If IsNumeric(notavalida) = False Then
                    If Not notavalida.IsIn("E", "E)") Then
                        dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                        Continue For
                    End If
                End If


            Next

            Return dtSemFisicoquimica


        End Function

        ''' <summary>
        ''' Same steps, but with enrolments in the single discipline 198 and the grade taken from
        ''' discipline 185.
        ''' </summary>
        Public Function VerificaFilosofia(idTurma As Integer, pkAluno As Integer) As DataTable
            Dim Utils As New UtilService
            'obter pkdisciplinas
            Dim dtDisciplinas As DataTable = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
           .InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
             .InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
           .Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(198) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
           .And(InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(16).ExecuteDataSet().Tables(0)

            Dim dtSemFisicoquimica As DataTable = New DataTable()
            dtSemFisicoquimica.Columns.Add("Processo", GetType(Integer))
            dtSemFisicoquimica.Columns.Add("Nome", GetType(String))
            dtSemFisicoquimica.AcceptChanges()

            For Each dr As DataRow In dtDisciplinas.Rows
                Dim pkAluno_ As Integer = dr.Item(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

                ' With pkAluno not 0, at most this student's enrolments reach the grade query.
                If pkAluno <> 0 Then
                    If pkAluno_ <> pkAluno Then
                        Continue For
                    End If
                End If

                Dim dtDisciplina As DataTable = InovarDal.DALIDENT.DB.Select("DISTINCT " & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal) _
                   .From(DALIDENT.HabilitacoesSecundario.Schema).InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                   .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno_) _
                   .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(185) _
                   .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)

                Dim Ialuno As New DALIDENT.IdentAluno(pkAluno_)

                If dtDisciplina.Rows.Count = 0 Then
                    dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                    Continue For
                End If

                ' Here the column is read by the literal name "NotaFinal", so that name must keep
                ' matching the NotaFinal column selected above.
                Dim notavalida As String = Utils.TryGetValue(Of String)(dtDisciplina.Rows(0).Item("NotaFinal"), "")
                If IsNumeric(notavalida) = False Then
                    If Not notavalida.IsIn("E", "E)") Then
                        dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                        Continue For
                    End If
                End If


            Next

            Return dtSemFisicoquimica

        End Function

        ''' <summary>
        ''' Same steps, but with enrolments in discipline 213 and the grade taken from discipline
        ''' 210.
        ''' </summary>
        Public Function VerificaLiteraturaPT(idTurma As Integer, pkAluno As Integer) As DataTable

            Dim Utils As New UtilService
            'obter pkdisciplinas
            Dim dtDisciplinas As DataTable = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
           .InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
             .InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
           .Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(213) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
           .And(InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(16).ExecuteDataSet().Tables(0)

            Dim dtSemFisicoquimica As DataTable = New DataTable()
            dtSemFisicoquimica.Columns.Add("Processo", GetType(Integer))
            dtSemFisicoquimica.Columns.Add("Nome", GetType(String))
            dtSemFisicoquimica.AcceptChanges()

            For Each dr As DataRow In dtDisciplinas.Rows
                Dim pkAluno_ As Integer = dr.Item(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

                If pkAluno <> 0 Then
                    If pkAluno_ <> pkAluno Then
                        Continue For
                    End If
                End If

                Dim dtDisciplina As DataTable = InovarDal.DALIDENT.DB.Select("DISTINCT " & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal) _
                   .From(DALIDENT.HabilitacoesSecundario.Schema).InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                   .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno_) _
                   .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(210) _
                   .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)

                Dim Ialuno As New DALIDENT.IdentAluno(pkAluno_)

                ' An enrolled student with no active habilitações grade for discipline 210 is
                ' listed here.
                If dtDisciplina.Rows.Count = 0 Then
                    dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                    Continue For
                End If

                ' The value is read through the literal column name, as in VerificaFilosofia, and
                ' only the first row counts.
                Dim notavalida As String = Utils.TryGetValue(Of String)(dtDisciplina.Rows(0).Item("NotaFinal"), "")
                If IsNumeric(notavalida) = False Then
                    If Not notavalida.IsIn("E", "E)") Then
                        dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                        Continue For
                    End If
                End If

            Next

            Return dtSemFisicoquimica
        End Function

        ''' <summary>
        ''' Same steps, but with enrolments in discipline 212 and the grade taken from discipline
        ''' 209. This is the last check that VerificaDisciplinas merges.
        ''' </summary>
        Public Function VerificaLatim(idTurma As Integer, pkAluno As Integer) As DataTable

            Dim Utils As New UtilService
            'obter pkdisciplinas
            Dim dtDisciplinas As DataTable = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
           .InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
             .InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
           .Where(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(212) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
           .And(InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
           .And(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(16).ExecuteDataSet().Tables(0)

            Dim dtSemFisicoquimica As DataTable = New DataTable()
            dtSemFisicoquimica.Columns.Add("Processo", GetType(Integer))
            dtSemFisicoquimica.Columns.Add("Nome", GetType(String))
            dtSemFisicoquimica.AcceptChanges()

            For Each dr As DataRow In dtDisciplinas.Rows
                Dim pkAluno_ As Integer = dr.Item(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

                If pkAluno <> 0 Then
                    If pkAluno_ <> pkAluno Then
                        Continue For
                    End If
                End If

                Dim dtDisciplina As DataTable = InovarDal.DALIDENT.DB.Select("DISTINCT " & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal) _
                   .From(DALIDENT.HabilitacoesSecundario.Schema).InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                   .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno_) _
                   .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(209) _
                   .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)

                Dim Ialuno As New DALIDENT.IdentAluno(pkAluno_)

                If dtDisciplina.Rows.Count = 0 Then
                    dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                    Continue For
                End If

                Dim notavalida As String = Utils.TryGetValue(Of String)(dtDisciplina.Rows(0).Item("NotaFinal"), "")
                ' Example: a NotaFinal of "12" or "E)" leaves the student out, while "" or any
                ' other text puts them in the table.
                If IsNumeric(notavalida) = False Then
                    If Not notavalida.IsIn("E", "E)") Then
                        dtSemFisicoquimica.Rows.Add(Ialuno.NumeroProcesso, Ialuno.Nome)
                        Continue For
                    End If
                End If


            Next

            ' Called on its own, this returns only the Latim result, with the same Processo and
            ' Nome columns.
            Return dtSemFisicoquimica
        End Function

        ''' <summary>
        ''' Returns, in order, the AlunoComNEE, ExportaAlunoMISI, Cei and AlunoComEnsinoArticulado
        ''' flags of the student's enrolment in a class of school year anolectivo. Only the first
        ''' matching Matricula row is read, so if there are several enrolments that year, the result
        ''' follows whichever row the query returns first.
        ''' </summary>
        Public Function AlunoComNEEExpMisiCEI(idAluno As Integer, anolectivo As Integer) As Tuple(Of Boolean, Boolean, Boolean, Boolean)
            Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Matricula.Columns.AlunoComNEE,
                                       InovarDal.DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI,
                                       InovarDal.DALENSINOBASICO.Matricula.Columns.Cei,
                                       InovarDal.DALENSINOBASICO.Matricula.Columns.AlunoComEnsinoArticulado) _
                           .From(InovarDal.DALENSINOBASICO.Matricula.Schema) _
                 .InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                           .Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                 .And(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteDataSet().Tables(0)

            ' No enrolment that year gives four False values, the same result as an enrolment
            ' whose four columns are all null.
            If dt.Rows.Count = 0 Then Return New Tuple(Of Boolean, Boolean, Boolean, Boolean)(False, False, False, False)
            ' When all four columns are null, all four values are False.
            If dt.Rows(0).Item(0) Is DBNull.Value AndAlso dt.Rows(0).Item(1) Is DBNull.Value AndAlso dt.Rows(0).Item(2) Is DBNull.Value AndAlso dt.Rows(0).Item(3) Is DBNull.Value Then Return New Tuple(Of Boolean, Boolean, Boolean, Boolean)(False, False, False, False)

            Dim retorno As Tuple(Of Boolean, Boolean, Boolean, Boolean)

            ' Each value is read by column name, and a null column gives False for that value only.
            retorno = New Tuple(Of Boolean, Boolean, Boolean, Boolean)(
                dt.Rows(0).Try(Of Boolean)(InovarDal.DALENSINOBASICO.Matricula.Columns.AlunoComNEE, False),
                dt.Rows(0).Try(Of Boolean)(InovarDal.DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI, False),
                dt.Rows(0).Try(Of Boolean)(InovarDal.DALENSINOBASICO.Matricula.Columns.Cei, False),
                dt.Rows(0).Try(Of Boolean)(InovarDal.DALENSINOBASICO.Matricula.Columns.AlunoComEnsinoArticulado, False))
            ' Example: a row with AlunoComNEE True, ExportaAlunoMISI null, Cei False and
            ' AlunoComEnsinoArticulado True returns (True, False, False, True).
            Return retorno

        End Function

    End Class

End Namespace
