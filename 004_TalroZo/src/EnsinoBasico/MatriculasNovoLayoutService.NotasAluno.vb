' Reads one student enrolment (matricula) from the basic-education database in three ways: it
' lists each subject with its grades, it tests whether any exam grade was recorded, and it joins
' the enrolment notes into one string. DaListaDisciplinasAlunoComNotas and VerificaAlunoFezExames
' build raw SQL over the same join path. That path runs from the enrolment through its lines,
' shift offer, curricular offer and curricular matrix to class and course, filtered by the
' enrolment key passed as @pkMatricula and by the same situation codes. The first then reshapes
' each row and hands grades for external students and a few subject ids to ExamesService.
' DaObservacoesMatricula uses the DB query builder instead and shares no state with the other two.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Partial Public Class MatriculasNovoLayoutService

#Region "ExamesMatriculasComNotas"


    ''' <summary>
    ''' Devolve as disciplinas de uma matricula com as respetivas notas
    ''' </summary>
    Public Function DaListaDisciplinasAlunoComNotas(ByVal pkMatricula As Integer, acores As Boolean) As List(Of DTOAvaliacaoAlunoBasico)
        ' The services created here supply the enrolment's course and lective year, which decide
        ' which curricular-matrix rows are excluded from the listing.
        Dim turmaService As New TurmaServiceNovoLayout()
        Dim dicNivelEnsino As Dictionary(Of NivelEnsino, Boolean) = turmaService.VerificaNivelPelaMatricula(pkMatricula)
        Dim svcMatricula As New MatriculaService()
        Dim alunoCurso = svcMatricula.GetAlunoCurso(pkMatricula)
        Dim anoLectivo As Integer = Me.DaAnoLectivoDaMatricula(pkMatricula)
        ' The exclusion configuration is read for this enrolment's course and lective year, and
        ' only entries flagged Excluir are kept. Their matrix ids feed the NOT IN clause of the
        ' query.
        Dim excluirAvaliacao = GalmelioDal.DataAcessFactorys.ExcluirAvaliacaoFactory.GetConfig(alunoCurso.fkCurso, anoLectivo)
        Dim excluidos = excluirAvaliacao.FindAll(Function(x) x.Excluir)

        ' LinhaMatriculaNota is LEFT JOINed so that subjects without a third-period grade still
        ' appear, with null grade columns. RegistoExame is LEFT JOINed on student, lective year,
        ' teaching level and subject, so its exam columns are null when no exam exists.
        ' DistribuicaoCurricular must match the enrolment level and have an evaluation type above
        ' zero, so matrix entries without one drop out. The column aliases must match the names
        ' read in the loop below.
        Dim sqlQuery As String = "SELECT DISTINCT " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina, " _
                                                     & MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName _
                                                     & " FK_GrupoOpcaoDisciplinar, " _
                                                     & LinhaMatriculaNota.Columns.Nota3PPositiva & " NotaPositiva, " _
                                                     & LinhaMatriculaNota.Columns.Nota3P & " Valor, " _
                                                     & RegistoExame.Columns.NotaExame1Fase & " NotaExame, " _
                                                     & Curso.Fk_NivelEnsinoColumn.QualifiedName & " Fk_NivelEnsino, " _
                                                     & RegistoExame.Columns.AlunoExterno & " Externo, " _
                                                     & RegistoExame.Columns.NotaExame2Fase & " NotaExame2Fase, " _
                                                     & Turma.AnoLectivoColumn.QualifiedName & " AnoLectivo" _
                                                     & " FROM " & Tables.Matricula _
                                                     & " JOIN " & Tables.LinhaMatricula _
                                                     & " ON " & LinhaMatricula.Columns.Fk_Matricula _
                                                     & " = " & Matricula.Columns.Pk_Matricula _
                                                     & " JOIN " & Tables.OfertaTurno _
                                                     & " ON " & OfertaTurno.Columns.Pk_OfertaTurno _
                                                     & " = " & LinhaMatricula.Columns.Fk_OfertaTurno _
                                                     & " JOIN " & Tables.OfertaCurricular _
                                                     & " ON " & OfertaCurricular.Columns.Pk_OfertaCurricular _
                                                     & " = " & OfertaTurno.Columns.Fk_OfertaCurricular _
                                                     & " JOIN " & Tables.MatrizCurricular _
                                                     & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular _
                                                     & " = " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName _
                                                     & " JOIN " & Tables.DistribuicaoCurricular _
                                                     & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular _
                                                     & " = " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName _
                                                     & " AND " & Matricula.Columns.Fk_Nivel _
                                                     & " = " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName _
                                                     & " LEFT JOIN " & Tables.LinhaMatriculaNota _
                                                     & " ON " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula _
                                                     & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula _
                                                     & " JOIN " & Tables.Turma _
                                                     & " ON " & Turma.Columns.Pk_Turma _
                                                     & " = " & Matricula.Fk_TurmaColumn.QualifiedName _
                                                     & " JOIN " & Tables.Curso _
                                                     & " ON " & Curso.Columns.Pk_Curso _
                                                     & " = " & MatrizCurricular.Columns.Fk_Curso _
                                                     & " LEFT JOIN " & Tables.RegistoExame _
                                                     & " ON " & RegistoExame.Fk_AlunoColumn.QualifiedName _
                                                     & " = " & Matricula.Fk_AlunoColumn.QualifiedName _
                                                     & " AND " & RegistoExame.AnoLectivoColumn.QualifiedName _
                                                     & " = " & Turma.AnoLectivoColumn.QualifiedName _
                                                     & " AND " & RegistoExame.Fk_NivelEnsinoColumn.QualifiedName _
                                                     & " = " & Curso.Fk_NivelEnsinoColumn.QualifiedName _
                                                     & " AND " & RegistoExame.Fk_DisciplinaColumn.QualifiedName _
                                                     & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName _
                                                     & " WHERE " & Matricula.Columns.Pk_Matricula _
                                                     & " = @pkMatricula AND " _
                                                     & LinhaMatricula.Columns.Fk_SituacaoMatricula _
                                                     & " <> 5 AND " _
                                                     & Matricula.Columns.Fk_SituacaoDaMatricula _
                                                     & " IN (1, 6, 4) " _
                                                     & " AND " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " NOT IN " & UtilService.BuildIN(excluidos.Select(Function(x) x.IdMatrizCurricular).ToList, "") & " AND " & DistribuicaoCurricular.Fk_TipoAvaliacaoColumn.QualifiedName & " > 0"

        Dim listDisciplinas = New List(Of DTOAvaliacaoAlunoBasico)
        ' The enrolment key is sent as a query parameter, while the exclusion ids are already
        ' concatenated into the SQL text.
        Dim data = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkMatricula", pkMatricula))

        ' A single ExamesService instance serves every row.
        Dim serviceExames As New ExamesService()
        For Each row As DataRow In data.Rows

            ' Fk_Disciplina comes through inner joins only, so CInt always has a value here. The
            ' other columns may be null because of the LEFT JOINs and are read with row.Try: the
            ' booleans default to False and the option group defaults to 0.
            Dim fkDisciplina As Integer = CInt(row("Fk_Disciplina"))
            Dim notaExame = row.Try("NotaExame")
            Dim notaExame2Fase = row.Try("NotaExame2Fase")
            Dim valor = row.Try("Valor")
            Dim positiva = row.Try(Of Boolean)("NotaPositiva", False)
            Dim externo = row.Try(Of Boolean)("Externo", False)
            ' value starts as the third-period grade and is replaced only in the branches below.
            ' It becomes the DTO's numeric grade, while valor is passed unchanged as the raw
            ' grade.
            Dim value As String = valor
            Dim fkGrupoOpcaoDisciplinar As Integer = row.Try("FK_GrupoOpcaoDisciplinar", 0)

            ' For external students, the score is computed from both exam calls, and positiva is
            ' recomputed from it, overriding the stored NotaPositiva. A score of 3 gives True and
            ' a score of 2 gives False, because the test is greater than 2.
            If (externo) Then
                value = serviceExames.GetScoreByCallsAndDiscipline(notaExame, notaExame2Fase, row.Try("Fk_NivelEnsino", 0), anoLectivo, fkDisciplina, externo).ToString()
                positiva = UtilService.CInteger(value) > 2
            Else
                ' For internal students, only subjects 4, 5 and 168 get their grade from
                ' GetFinalScoreByMatricula, which also receives the acores flag, the enrolment and
                ' the option group. Every other subject keeps the stored third-period grade and
                ' the stored positive flag.
                If ({4, 5, 168}.Contains(fkDisciplina)) Then
                    value = serviceExames.GetFinalScoreByMatricula(notaExame, notaExame2Fase, acores, row.Try("Fk_NivelEnsino", 0), externo, anoLectivo, pkMatricula, fkDisciplina, fkGrupoOpcaoDisciplinar)
                End If
            End If

            ' Each row adds one DTO holding the subject id, the raw grade, the positive flag and
            ' value converted with UtilService.CInteger. Duplicate subjects survive if the
            ' DISTINCT rows differ in any other column.
            listDisciplinas.Add(New DTOAvaliacaoAlunoBasico(fkDisciplina, valor, positiva, UtilService.CInteger(value)))

        Next

        ' An enrolment with no matching rows yields an empty list rather than Nothing.
        Return listDisciplinas

    End Function
#End Region

    ''' <summary>
    ''' Returns True when at least one of the enrolment's subjects has an exam record for the same
    ''' student, lective year, teaching level and subject with a first-call or second-call grade.
    ''' Unlike the listing above, RegistoExame is joined here with an inner JOIN and there is no
    ''' exclusion filter. ISNULL maps null grades to -2, so a record counts only if one of its calls
    ''' is neither null nor -2.
    ''' </summary>
    Public Function VerificaAlunoFezExames(pkMatricula As Integer) As Boolean
        Dim sqlQuery = "SELECT DISTINCT " & RegistoExame.Columns.NotaExame1Fase _
                                   & " FROM " & Tables.Matricula _
                                   & " JOIN " & Tables.LinhaMatricula _
                                   & " ON " & LinhaMatricula.Columns.Fk_Matricula _
                                   & " = " & Matricula.Columns.Pk_Matricula _
                                   & " JOIN " & Tables.OfertaTurno _
                                   & " ON " & OfertaTurno.Columns.Pk_OfertaTurno _
                                   & " = " & LinhaMatricula.Columns.Fk_OfertaTurno _
                                   & " JOIN " & Tables.OfertaCurricular _
                                   & " ON " & OfertaCurricular.Columns.Pk_OfertaCurricular _
                                   & " = " & OfertaTurno.Columns.Fk_OfertaCurricular _
                                   & " JOIN " & Tables.MatrizCurricular _
                                   & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular _
                                   & " = " & OfertaCurricular.Columns.Fk_MatrizCurricular _
                                   & " JOIN " & Tables.Turma _
                                   & " ON " & Turma.Columns.Pk_Turma _
                                   & " = " & Matricula.Fk_TurmaColumn.QualifiedName _
                                   & " JOIN " & Tables.Curso _
                                   & " ON " & Curso.Columns.Pk_Curso _
                                   & " = " & MatrizCurricular.Columns.Fk_Curso _
                                   & " JOIN " & Tables.RegistoExame _
                                   & " ON " & RegistoExame.Fk_AlunoColumn.QualifiedName _
                                   & " = " & Matricula.Fk_AlunoColumn.QualifiedName _
                                   & " AND " & RegistoExame.AnoLectivoColumn.QualifiedName _
                                   & " = " & Turma.AnoLectivoColumn.QualifiedName _
                                   & " AND " & RegistoExame.Fk_NivelEnsinoColumn.QualifiedName _
                                   & " = " & Curso.Fk_NivelEnsinoColumn.QualifiedName _
                                   & " AND " & RegistoExame.Fk_DisciplinaColumn.QualifiedName _
                                   & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName _
                                   & " WHERE " & Matricula.Columns.Pk_Matricula _
                                   & " = @pkMatricula AND " _
                                   & LinhaMatricula.Columns.Fk_SituacaoMatricula _
                                   & " <> 5 AND " _
                                   & Matricula.Columns.Fk_SituacaoDaMatricula _
                                   & " IN (1, 6, 4)  AND (ISNULL(" & RegistoExame.Columns.NotaExame1Fase & ", -2) <> -2 OR ISNULL(" & RegistoExame.Columns.NotaExame2Fase & ", -2) <> -2)"


        ' Only the row count of the result is used; the selected grade values themselves are never
        ' read.
        Dim results = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkMatricula", pkMatricula))

        Return results.Rows.Count > 0
    End Function


    ''' <summary>
    ''' Concatenates the Observacoes of every enrolment in idsMatricula, separated by single spaces
    ''' and skipping notes that are null or empty.
    ''' </summary>
    Public Function DaObservacoesMatricula(idsMatricula As List(Of Integer)) As String
        ' The query sets no ORDER BY, so the notes appear in whatever row order the database
        ' returns.
        Dim dt = DB.Select(Matricula.Columns.Observacoes).From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).In(idsMatricula).ExecuteDataSet.Tables(0)
        Dim result As String = ""
        Dim utilSvc As New UtilService()

        For Each row As DataRow In dt.Rows
            ' TryGetValue with an empty default turns a null note into an empty string, so it is
            ' skipped just like an empty note.
            Dim obs = utilSvc.TryGetValue(Of String)(row(0), "")
            If obs = "" Then
                Continue For
            End If
            result &= obs & " "
        Next

        ' Trim removes the trailing space added after the last note; when every note is empty, the
        ' result is an empty string.
        Return Trim(result)
    End Function

End Class
End Namespace
