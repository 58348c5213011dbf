Imports InovarDal.DALENSINOBASICO

Namespace EnsinoSecundario
    Partial Public Class FaltasService

        ' The deleted grades and absences are kept in the school's deleted-records tables
        ' (M_AlunoFaltasNotasApagadas, one header per student and school year, with
        ' M_MatriculaNotasApagadas and M_MatriculaFaltasApagadas beneath it), whose records carry the
        ' columns these pieces write; MatriculasService.VerificaAlunoTemFaltasOuNotasParaRecuperar reads them.

        ''' <summary>The student's header of deleted records for the school year, created when missing.</summary>
        Private Shared Function DaCabecalhoApagadas(idAluno As Integer, anoLectivo As Integer) As AlunoFaltasNotasApagada
            Dim cab = DB.Select().From(AlunoFaltasNotasApagada.Schema).
                Where(AlunoFaltasNotasApagada.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(AlunoFaltasNotasApagada.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                ExecuteSingle(Of AlunoFaltasNotasApagada)()
            If cab Is Nothing Then
                cab = New AlunoFaltasNotasApagada() With {.Fk_Aluno = idAluno, .AnoLectivo = anoLectivo}
                cab.Save()
            End If
            Return cab
        End Function

        ''' <summary>
        ''' Before enrolment lines are deleted, keeps their period grades and their absences under the
        ''' student's header of the school year, each with the line's curricular matrix row and
        ''' subject, the class name and year, and who deleted them and when.
        ''' </summary>
        Public Shared Sub GuardaFaltasENotasQuandoApagaMatricula(idsLinhasMatricula As List(Of Integer), anoLectivo As Integer, idAluno As Integer, nomeTurma As String,
                                                                 idAno As Integer, user As String, ip As String)
            If idsLinhasMatricula Is Nothing OrElse idsLinhasMatricula.Count = 0 Then Exit Sub
            ' Both loads happen before the header is fetched, so a call with nothing to keep
            ' creates no header. The same author text and the moment taken next are stamped on
            ' every record this call keeps.
            Dim autor = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255)
            Dim agora = Date.Now

            ' This maps each enrolment line to its curricular matrix row, subject and option
            ' group. A line missing from the join chain has no entry, so its kept records get 0 in
            ' those three fields.
            Dim matrizes = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula",
                                     MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " Pk_MatrizCurricular",
                                     MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                     MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar").
                From(LinhaMatricula.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(LinhaMatricula.Pk_LinhaMatriculaColumn).In(idsLinhasMatricula).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().
                ToDictionary(Function(r) r.Try("Pk_LinhaMatricula", 0))

            Dim notas = New LinhaMatriculaNotaCollection().Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, Comparison.In, idsLinhasMatricula).Load()
            Dim faltas = New MatriculaFaltumCollection().Where(MatriculaFaltum.Columns.Fk_LinhaMatricula, Comparison.In, idsLinhasMatricula).Load()
            ' When neither grades nor absences exist, the method returns before
            ' DaCabecalhoApagadas, so no empty header is saved.
            If notas.Count = 0 AndAlso faltas.Count = 0 Then Exit Sub

            Dim cab = DaCabecalhoApagadas(idAluno, anoLectivo)
            For Each n As LinhaMatriculaNota In notas
                ' A missing key gives Nothing, which sets the matrix fields to 0.
                ' RecuperaDadosMatricula only matches grades by subject and option group, so a
                ' grade kept with subject 0 finds no line there and stays in the deleted records.
                Dim m = If(matrizes.ContainsKey(n.Fk_LinhaMatricula), matrizes(n.Fk_LinhaMatricula), Nothing)
                Dim a As New MatriculaNotasApagada() With {
                    .Fk_AlunoFaltasNotasApagadas = cab.Pk_AlunosFaltasNotasApagadas,
                    .Fk_MatrizCurricular = If(m Is Nothing, 0, m.Try("Pk_MatrizCurricular", 0)),
                    .Fk_Disciplina = If(m Is Nothing, 0, m.Try("Fk_Disciplina", 0)),
                    .Fk_GrupoOpcaoDisciplinar = If(m Is Nothing, 0, m.Try("Fk_GrupoOpcaoDisciplinar", 0)),
                    .NomeTurma = nomeTurma, .Fk_Ano = idAno,
                    .Nota1P = n.Nota1P, .Nota1PDescricao = n.Nota1PDescricao, .Nota1PPositiva = n.Nota1PPositiva,
                    .Nota2P = n.Nota2P, .Nota2PDescricao = n.Nota2PDescricao, .Nota2PPositiva = n.Nota2PPositiva,
                    .Nota3P = n.Nota3P, .Nota3PDescricao = n.Nota3PDescricao, .Nota3PPositiva = n.Nota3PPositiva,
                    .Fk_Alinea1Periodo = n.Fk_Alinea1Periodo, .Fk_Alinea2Periodo = n.Fk_Alinea2Periodo, .Fk_Alinea3Periodo = n.Fk_Alinea3Periodo,
                    .DeletedOn = agora, .DeletedBy = autor}
                a.Save()
            Next
            ' A line absence kept with Fk_Disciplina 0 (its line had no matrix entry) is later
            ' given back by RecuperaDadosMatricula as a whole-day absence. That method uses
            ' subject 0 to tell those apart.
            For Each f As MatriculaFaltum In faltas
                Dim m = If(matrizes.ContainsKey(f.Fk_LinhaMatricula), matrizes(f.Fk_LinhaMatricula), Nothing)
                Dim a As New MatriculaFaltasApagada() With {
                    .Fk_AlunoFaltasNotasApagadas = cab.Pk_AlunosFaltasNotasApagadas,
                    .Fk_MatrizCurricular = If(m Is Nothing, 0, m.Try("Pk_MatrizCurricular", 0)),
                    .Fk_Disciplina = If(m Is Nothing, 0, m.Try("Fk_Disciplina", 0)),
                    .Fk_GrupoOpcaoDisciplinar = If(m Is Nothing, 0, m.Try("Fk_GrupoOpcaoDisciplinar", 0)),
                    .NomeTurma = nomeTurma, .Fk_Ano = idAno,
                    .DataFalta = f.DataFalta, .HoraInicio = f.HoraInicio, .HoraTermo = f.HoraTermo, .Fk_TipoFalta = f.Fk_TipoFalta,
                    .DeletedOn = agora, .DeletedBy = autor}
                ' The justification motive is copied only when the source has one; otherwise the
                ' kept record's own value is left as it is.
                If f.Fk_MotivoJustificacaoFaltaHasValue Then a.Fk_MotivoJustificacaoFalta = f.Fk_MotivoJustificacaoFalta
                a.Save()
            Next
        End Sub

        ''' <summary>
        ''' Before an enrolment is deleted, keeps its absences recorded for the whole day (those not
        ''' tied to an enrolment line) under the student's header of the school year, with no subject.
        ''' </summary>
        Public Shared Sub GuardaMatriculaQuandoApagada(pkMatricula As Integer, anoLectivo As Integer)
            Dim mat As New Matricula(pkMatricula)
            ' IsNew means no enrolment was loaded for pkMatricula, so there is nothing to keep and
            ' no header is created.
            If mat.IsNew Then Exit Sub
            Dim faltas = New MatriculaFaltaNaoIntegradoCollection().Where(MatriculaFaltaNaoIntegrado.Columns.Fk_Matricula, pkMatricula).Load()
            ' Only whole-day absences (those not tied to a line) are kept here, and with none the
            ' method returns before creating a header.
            If faltas.Count = 0 Then Exit Sub
            Dim cab = DaCabecalhoApagadas(mat.Fk_Aluno, anoLectivo)
            ' The class name and year come from the enrolment's class as it stands now, before the
            ' deletion.
            Dim turma As New Turma(mat.Fk_Turma)
            For Each f As MatriculaFaltaNaoIntegrado In faltas
                ' No subject, option group, matrix row or times are set. This is what makes
                ' RecuperaDadosMatricula take the branch for Fk_Disciplina = 0 and give these back
                ' to the enrolment itself.
                Dim a As New MatriculaFaltasApagada() With {
                    .Fk_AlunoFaltasNotasApagadas = cab.Pk_AlunosFaltasNotasApagadas,
                    .NomeTurma = turma.Designacao, .Fk_Ano = turma.Fk_Ano,
                    .DataFalta = f.Data, .Fk_TipoFalta = f.Fk_TipoFalta,
                    .DeletedOn = Date.Now, .DeletedBy = mat.ModifiedBy}
                a.Save()
            Next
        End Sub

        ''' <summary>
        ''' Gives the student's new enrolment of the school year back the grades and absences kept when
        ''' an earlier one was deleted: each goes to the enrolment line of the same subject and option
        ''' group (a grade only where the line has none yet), a whole-day absence to the enrolment; what
        ''' was given back leaves the deleted records, and so does the header once empty.
        ''' </summary>
        Public Sub RecuperaDadosMatricula(idAluno As Integer, anoLectivo As Integer, user As String, ip As String)
            ' Unlike DaCabecalhoApagadas, this lookup never creates a header. No header means
            ' nothing was kept, so nothing is recovered.
            Dim cab = DB.Select().From(AlunoFaltasNotasApagada.Schema).
                Where(AlunoFaltasNotasApagada.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(AlunoFaltasNotasApagada.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                ExecuteSingle(Of AlunoFaltasNotasApagada)()
            If cab Is Nothing Then Exit Sub
            Dim autor = EnsinoBasico.UtilService.BuildBySubSonic(user, ip)

            ' This gathers the enrolment lines of every enrolment the student has in a class of
            ' that school year, with each line's subject and option group for matching.
            Dim linhas = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula",
                                   Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula",
                                   MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                   MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar").
                From(LinhaMatricula.Schema).
                InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(Matricula.Fk_AlunoColumn).IsEqualTo(idAluno).
                And(Turma.AnoLectivoColumn).IsEqualTo(anoLectivo).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().ToList()
            If linhas.Count = 0 Then Exit Sub
            Dim pkMatricula = linhas.Max(Function(r) r.Try("Pk_Matricula", 0))
            ' Only the lines of the highest Pk_Matricula are kept. For example, with enrolments 40
            ' and 57 in the year, grades and absences go only to lines of 57.
            linhas = linhas.Where(Function(r) r.Try("Pk_Matricula", 0) = pkMatricula).ToList()

            ' This returns the first line of that enrolment with the same subject and option
            ' group, or 0 when none matches. A kept record with no matching line is left in place
            ' for a later call.
            Dim linhaDe = Function(idDisciplina As Integer, idGrupo As Integer) As Integer
                              Dim r = linhas.FirstOrDefault(Function(x) x.Try("Fk_Disciplina", 0) = idDisciplina AndAlso x.Try("Fk_GrupoOpcaoDisciplinar", 0) = idGrupo)
                              Return If(r Is Nothing, 0, r.Try("Pk_LinhaMatricula", 0))
                          End Function

            Dim notas = New MatriculaNotasApagadaCollection().Where(MatriculaNotasApagada.Columns.Fk_AlunoFaltasNotasApagadas, cab.Pk_AlunosFaltasNotasApagadas).Load()
            For Each n As MatriculaNotasApagada In notas
                Dim idLinha = linhaDe(n.Fk_Disciplina, n.Fk_GrupoOpcaoDisciplinar)
                If idLinha = 0 Then Continue For
                ' The constructor loads the grade row of that line by column value. IsNew means
                ' the line has no grade yet; an existing grade is never overwritten and the kept
                ' one stays.
                Dim existente = New LinhaMatriculaNota(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, idLinha)
                If Not existente.IsNew Then Continue For
                Dim ln As New LinhaMatriculaNota() With {
                    .Fk_LinhaMatricula = idLinha,
                    .Nota1P = n.Nota1P, .Nota1PDescricao = n.Nota1PDescricao, .Nota1PPositiva = n.Nota1PPositiva,
                    .Nota2P = n.Nota2P, .Nota2PDescricao = n.Nota2PDescricao, .Nota2PPositiva = n.Nota2PPositiva,
                    .Nota3P = n.Nota3P, .Nota3PDescricao = n.Nota3PDescricao, .Nota3PPositiva = n.Nota3PPositiva}
                ' Alinea keys are copied only when positive, so a kept 0 leaves the new grade
                ' without a reference to an alinea.
                If n.Fk_Alinea1Periodo > 0 Then ln.Fk_Alinea1Periodo = n.Fk_Alinea1Periodo
                If n.Fk_Alinea2Periodo > 0 Then ln.Fk_Alinea2Periodo = n.Fk_Alinea2Periodo
                If n.Fk_Alinea3Periodo > 0 Then ln.Fk_Alinea3Periodo = n.Fk_Alinea3Periodo
                ln.Save(autor)
                ' The kept grade is deleted only after the new one is saved, so a failing Save
                ' leaves it available.
                MatriculaNotasApagada.Delete(n.Pk_MatriculaNotasApagadas)
            Next

            Dim faltas = New MatriculaFaltasApagadaCollection().Where(MatriculaFaltasApagada.Columns.Fk_AlunoFaltasNotasApagadas, cab.Pk_AlunosFaltasNotasApagadas).Load()
            For Each f As MatriculaFaltasApagada In faltas
                ' Whole-day absences need no line and always go back to the chosen enrolment.
                If f.Fk_Disciplina = 0 Then
                    Dim d As New MatriculaFaltaNaoIntegrado() With {.Fk_Matricula = pkMatricula, .Data = f.DataFalta, .Fk_TipoFalta = f.Fk_TipoFalta}
                    d.Save(autor)
                Else
                    Dim idLinha = linhaDe(f.Fk_Disciplina, f.Fk_GrupoOpcaoDisciplinar)
                    ' With no matching line, the absence is skipped and, because the Delete below
                    ' is bypassed, it remains in the deleted records.
                    If idLinha = 0 Then Continue For
                    Dim nf As New MatriculaFaltum() With {.Fk_LinhaMatricula = idLinha, .DataFalta = f.DataFalta, .HoraInicio = f.HoraInicio,
                                                          .HoraTermo = f.HoraTermo, .Fk_TipoFalta = f.Fk_TipoFalta}
                    ' Only a positive motive is copied, so 0 leaves the new absence without one.
                    If f.Fk_MotivoJustificacaoFalta > 0 Then nf.Fk_MotivoJustificacaoFalta = f.Fk_MotivoJustificacaoFalta
                    nf.Save(autor)
                End If
                MatriculaFaltasApagada.Delete(f.Pk_MatriculaFaltasApagadas)
            Next

            ' Both tables are reloaded to count what was not given back. For example, two grades
            ' skipped because their lines already had grades give restam = 2, and the header stays
            ' for a later recovery; the header is deleted only when both counts are 0.
            Dim restam = New MatriculaNotasApagadaCollection().Where(MatriculaNotasApagada.Columns.Fk_AlunoFaltasNotasApagadas, cab.Pk_AlunosFaltasNotasApagadas).Load().Count +
                         New MatriculaFaltasApagadaCollection().Where(MatriculaFaltasApagada.Columns.Fk_AlunoFaltasNotasApagadas, cab.Pk_AlunosFaltasNotasApagadas).Load().Count
            If restam = 0 Then AlunoFaltasNotasApagada.Delete(cab.Pk_AlunosFaltasNotasApagadas)
        End Sub

    End Class
End Namespace
