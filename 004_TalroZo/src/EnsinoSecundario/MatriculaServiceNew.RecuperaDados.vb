' Carries data between a student's enrolments in secondary education and answers lookups about
' classes, shift offers and course codes, all through the DB query builder and record classes that
' load by key and Save. RecuperaEncEduMatricula and RecuperaOutrosDadosMatricula read another
' enrolment of the same student, in year anoLectivo or anoLectivo + 1, and write its guardian,
' equipment, escalão, authorizations and Extra onto the target enrolment. GaranteOrdemExtra and
' ApagaFaltasENotas keep per-class numbering and delete an enrolment line's dependent rows.
' CriaHabilitacoesEquivalentes uses the fixed code maps to move a student's qualification and its
' grades onto an equivalent official course.
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Namespace EnsinoSecundario
Partial Public Class MatriculaServiceNew

    ''' <summary>
    ''' Only fills a missing grade: with grau 3 and lm.Grau 0 it becomes 3, an existing lm.Grau of 2
    ''' is kept, and a grau of 0 or less never changes anything.
    ''' </summary>
    Private Shared Sub AplicaGrau(ByVal lm As GalmelioDAL.DALENSINOBASICO.LinhaMatricula, ByVal grau As Integer)
        If grau > 0 AndAlso lm.Grau <= 0 Then
            lm.Grau = grau
        End If
    End Sub

    ''' <summary>
    ''' Reads the AlunoComNEE flag of the student's enrolment in a class of the given school year;
    ''' when several enrolments match, the descending DataMatricula order makes the latest one win.
    ''' </summary>
    Function GetNEEDoAno(ByVal idAluno As Integer, ByVal anoLetivo As Integer) As Boolean
        Dim dt As DataTable

        With GalmelioDal.DALENSINOBASICO.DB.Select(Matricula.Columns.AlunoComNEE)
            .From(Turma.Schema)
            .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn)
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)
            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno)
            .OrderDesc(Matricula.Columns.DataMatricula)

            dt = .ExecuteDataSet.Tables(0)


        End With

        ' No enrolment in that year yields False rather than an error.
        If dt.Rows.Count = 0 Then
            Return False
        End If

        ' Takes the first cell of the first row, with False as the fallback value given to
        ' FirstCell.
        Return dt.FirstCell(Of Boolean)(False)

    End Function


    ''' <summary>
    ''' Gives an enrolment its own order number in a class other than its main class by creating one
    ''' MatriculaSecundarioExtra row.
    ''' </summary>
    Private Sub GaranteOrdemExtra(ByVal idTurmaPrincipal As Integer, ByVal idTurma As Integer, ByVal idMatricula As Integer)
        ' The main class needs no extra numbering.
        If idTurma = idTurmaPrincipal Then Return
        Dim count = DB.Select(
            Aggregate.Count(MatriculaSecundarioExtra.Columns.Pk_MatriculaSecundarioExtra)).
            From(MatriculaSecundarioExtra.Schema).
            Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(idMatricula).
            And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteScalar(Of Integer)()
        ' An existing row for this enrolment and class means it already has a number, so repeated
        ' calls create no duplicate.
        If count > 0 Then Return

        Dim numero = EnsinoBasico.MatriculasNovoLayoutService.GetMaxNumeroOrdemTurmaSecundario(idTurma)

        Dim mse As New MatriculaSecundarioExtra()
        mse.Fk_Matricula = idMatricula
        mse.Fk_Turma = idTurma
        ' Appends at the end of the class list: if the highest number in use is 17, the new row
        ' gets 18.
        mse.Numeracao = numero + 1
        mse.Save()

    End Sub
    ''' <summary>
    ''' Gives enrolment idMatricula its own copy of the guardian record of another enrolment of the
    ''' same student, preferring one in the following school year and falling back to the given
    ''' year.
    ''' </summary>
    Private Sub RecuperaEncEduMatricula(ByVal idMatricula As Integer, ByVal idAluno As Integer, ByVal anoLectivo As Integer, ByVal user As String, ByVal ip As String)
        Dim dt = DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_EncarregadoEducacao).From(Matricula.Schema).
            InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
            Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
            And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo + 1).
            And(Matricula.Columns.Pk_Matricula).IsNotEqualTo(idMatricula).
            OrderDesc(Matricula.Columns.DataMatricula)
        Dim dt2 As DataTable = dt.ExecuteDataSet().Tables(0)

        ' The connection is built with the caller's user and ip before any lookup and is used only
        ' for the consent migration.
        Dim conn = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)

        ' Only the first row is used; with the descending date order that is the most recent other
        ' enrolment in year anoLectivo + 1.
        If dt2.Rows.Count > 0 Then


            Dim idEncEdu = dt2.Rows(0).Try(Matricula.Columns.Fk_EncarregadoEducacao, 0)
            ' A next-year enrolment without a guardian ends the method here; the same-year
            ' fallback is not tried.
            If idEncEdu = 0 Then
                Return
            End If

            ' The guardian is duplicated, not shared: the clone is saved first so its key exists
            ' for the consent migration and for the enrolment's foreign key.
            Dim ee As New GalmelioDal.DALIDENT.EncarregadoEducacao(idEncEdu)
            Dim eeClone As New GalmelioDal.DALIDENT.EncarregadoEducacao()
            ee.CopyTo(eeClone)
            eeClone.Save()

            ' Consents recorded for the original guardian are carried over to the clone.
            EnsinoBasico.MigracaoTurma.Service.MigrarConsentimentosEE(idEncEdu, eeClone.Pk_EncarregadoEducacao, conn)

            ' Reloads the target enrolment and points it at the clone, leaving the source
            ' enrolment on the original guardian.
            Dim m As New Matricula(idMatricula)
            m.Fk_EncarregadoEducacao = eeClone.Pk_EncarregadoEducacao
            m.Save()
        Else
            ' Used when no other next-year enrolment exists: searches the same school year, with
            ' no date order and without excluding idMatricula, so the first row may be this
            ' enrolment itself.
            Dim dt1 = DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_EncarregadoEducacao).From(Matricula.Schema).
            InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
            Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
            And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo)
            Dim dt3 = dt1.ExecuteDataSet().Tables(0)
            If dt3.Rows.Count > 0 Then
                Dim idEncEdu = dt3.Rows(0).Try(Matricula.Columns.Fk_EncarregadoEducacao, 0)
                If idEncEdu = 0 Then
                    Return
                End If

                ' Same clone, consent migration and relink steps as the next-year branch.
                Dim ee As New GalmelioDal.DALIDENT.EncarregadoEducacao(idEncEdu)
                Dim eeClone As New GalmelioDal.DALIDENT.EncarregadoEducacao()
                ee.CopyTo(eeClone)
                eeClone.Save()

                EnsinoBasico.MigracaoTurma.Service.MigrarConsentimentosEE(idEncEdu, eeClone.Pk_EncarregadoEducacao, conn)

                Dim m As New Matricula(idMatricula)
                m.Fk_EncarregadoEducacao = eeClone.Pk_EncarregadoEducacao
                m.Save()


            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies computer, internet and escalão first from the student's enrolment in year anoLectivo,
    ''' then from another one in anoLectivo + 1 for whatever is still missing; the exit
    ''' authorizations and Extra come only from the next-year enrolment.
    ''' </summary>
    Private Sub RecuperaOutrosDadosMatricula(ByVal idMatricula As Integer, ByVal idAluno As Integer, ByVal anoLectivo As Integer)
        ' Builds a fresh query on each call so the year filter added for the first lookup does not
        ' carry into the second.
        Dim dtQuery = Function()
                          Return DB.Select(Matricula.Columns.Pk_Matricula,
                                           Matricula.Columns.AutorizaSairAcompanhado,
                                           Matricula.Columns.AutorizaSairAlmoco,
                                           Matricula.Columns.AutorizaSairFuros,
                                           Matricula.Columns.AutorizaSairIntervalos,
                                           Matricula.Columns.AutorizaSairLivre,
                                           Matricula.Columns.AutorizaSairTempo,
                                           Matricula.Columns.Extra,
                                           Matricula.Columns.TemComputador,
                                           Matricula.Columns.TemInternet,
                                           Matricula.Columns.EscalaoAse,
                                           Matricula.Columns.EscalaoAbonoFamilia).
                              From(Matricula.Schema).
                              InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                              Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno)
                      End Function

        ' Flags meaning a value is still needed from the next-year row; both start True for the
        ' case where no same-year row exists.
        Dim temComputador = True
        Dim escalaoAse = True
        Dim dt = dtQuery().And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)
        Dim dr As DataRow
        Dim lm As Matricula = Nothing
        If dt.Rows.Count > 0 Then
            dr = dt.Rows(0)
            ' Null columns stay Nothing so they do not overwrite the target's current value.
            Dim tc = dr.Try(Of Nullable(Of Boolean))("TemComputador", Nothing)
            Dim ti = dr.Try(Of Nullable(Of Boolean))("TemInternet", Nothing)
            Dim esc = dr.Try(Matricula.Columns.EscalaoAse)
            Dim ea = dr.Try(Matricula.Columns.EscalaoAbonoFamilia, 0)


            lm = New Matricula(idMatricula)

            If tc.HasValue Then lm.TemComputador = tc.Value
            If ti.HasValue Then lm.TemInternet = ti.Value

            ' Escalão ASE and abono are copied together, and only when the escalão text is not
            ' blank.
            If Not String.IsNullOrWhiteSpace(esc) Then
                lm.EscalaoAse = esc
                lm.EscalaoAbonoFamilia = ea
            End If
            ' A blank escalão leaves escalaoAse True so the next-year row may supply it, while
            ' computer and internet are marked as done even when both columns were null.
            escalaoAse = String.IsNullOrWhiteSpace(esc)
            temComputador = False

        End If

        ' Second lookup: another enrolment of the same student in the next school year, excluding
        ' idMatricula itself.
        dt = dtQuery().And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo + 1).And(Matricula.Columns.Pk_Matricula).IsNotEqualTo(idMatricula).ExecuteDataSet().Tables(0)

        If dt.Rows.Count > 0 Then
            dr = dt.Rows(0)

            ' Loads the target here when no same-year row was found.
            If lm Is Nothing Then
                lm = New Matricula(idMatricula)
            End If

            If temComputador Then
                Dim tc = dr.Try(Of Nullable(Of Boolean))("TemComputador", Nothing)
                Dim ti = dr.Try(Of Nullable(Of Boolean))("TemInternet", Nothing)
                If tc.HasValue Then lm.TemComputador = tc.Value
                If ti.HasValue Then lm.TemInternet = ti.Value

            End If


            Dim esc = dr.Try(Matricula.Columns.EscalaoAse)
            ' For example, a blank same-year escalão and a non-empty next-year escalão make both
            ' escalão fields come from the next-year row.
            If escalaoAse AndAlso esc <> "" Then
                Dim ea = dr.Try(Matricula.Columns.EscalaoAbonoFamilia, 0)
                lm.EscalaoAbonoFamilia = ea
                lm.EscalaoAse = esc
            End If

            ' Authorizations and Extra always take the next-year values, with False or an empty
            ' string where the column is null, overwriting what the target had.
            lm.AutorizaSairAcompanhado = dr.Try(Of Boolean)(Matricula.Columns.AutorizaSairAcompanhado, False)
            lm.AutorizaSairAlmoco = dr.Try(Of Boolean)(Matricula.Columns.AutorizaSairAlmoco, False)
            lm.AutorizaSairFuros = dr.Try(Of Boolean)(Matricula.Columns.AutorizaSairFuros, False)
            lm.AutorizaSairIntervalos = dr.Try(Of Boolean)(Matricula.Columns.AutorizaSairIntervalos, False)
            lm.AutorizaSairLivre = dr.Try(Of Boolean)(Matricula.Columns.AutorizaSairLivre, False)
            lm.AutorizaSairTempo = dr.Try(Of Boolean)(Matricula.Columns.AutorizaSairTempo, False)
            lm.Extra = dr.Try(Of String)(Matricula.Columns.Extra, "")
            ' This is the only Save, so fields set from the same-year row are stored only when a
            ' next-year row also exists.
            lm.Save()

        End If

    End Sub
    ''' <summary>
    ''' Returns the key of the shift offer for a subject and option group in a class, or 0 when
    ''' nothing matches.
    ''' </summary>
    Friend Function DaOfertaTurnoDaDisciplinaTurma(ByVal idTurma As Integer, ByVal idDisciplina As Integer, ByVal idGrp As Integer, ByVal idTipo As Integer, Optional ByVal turno As Integer = 0) As Integer
        Dim qr = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).
                    From(MatrizCurricular.Schema).
                    LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                    InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                    InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                    Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).
                    And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrp).
                    And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma)

        ' A type or shift of 0 means no filter on that column.
        If idTipo <> 0 Then
            qr.And(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(idTipo)

        End If

        If turno <> 0 Then
            qr.And(OfertaTurno.Columns.Numero).IsEqualTo(turno)
        End If

        Dim dt = qr.ExecuteDataSet().Tables(0)
        ' With group 0 and no match, the query runs again without the subject-type filter, so an
        ' idTipo of 4 that matches nothing is dropped and any type for that subject and class is
        ' accepted; the shift filter is kept.
        If dt.Rows.Count = 0 AndAlso idGrp = 0 Then
            Dim q = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).
                                From(MatrizCurricular.Schema).
                                LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).
                                And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrp).
                                And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma)
            If turno <> 0 Then
                q.And(OfertaTurno.Columns.Numero).IsEqualTo(turno)
            End If
            dt = q.ExecuteDataSet().Tables(0)
        End If

        If dt.Rows.Count = 0 Then
            Return 0
        End If

        ' When several rows match, the first row returned wins, as no order is set.
        Return CInt(dt.Rows(0)(0))

    End Function

    ''' <summary>
    ''' Deletes the absences and grades of one enrolment line, removing rows that reference grade
    ''' rows before the grade rows themselves.
    ''' </summary>
    Private Sub ApagaFaltasENotas(ByVal idLinhaMatricula As Integer)
        ActiveRecord(Of MatriculaFaltum).Delete(MatriculaFaltum.Columns.Fk_LinhaMatricula, idLinhaMatricula)
        Dim lmns = New LinhaMatriculaNotaCollection().Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, idLinhaMatricula).Load()
        ' Collects the keys of the line's grade rows so the secondary grade rows pointing at them
        ' can be deleted first.
        Dim idLMN = lmns.Distinct(Of Integer)(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota)

        DB.Delete.From(LinhaMatriculaNotasSecundario.Schema).
            Where(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas).In(idLMN).Execute()
        ' Grade rows are deleted last, once their secondary rows are gone.
        ActiveRecord(Of LinhaMatriculaNota).Delete(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, idLinhaMatricula)

    End Sub

    ''' <summary>
    ''' Lists each class once, with its key and its designation under the column name Turma, whose
    ''' curricular offer includes the subject in the given option group, for one year level and
    ''' school year.
    ''' </summary>
    Public Function DaTurmasComDisciplina(ByVal idDisciplina As Integer, ByVal idGrp As Integer, ByVal idTipo As Integer, ByVal idAno As Integer, ByVal anoLectivo As Integer) As DataTable
        Dim q = DB.Select("DISTINCT " + Turma.Columns.Pk_Turma, Turma.Columns.Designacao + " AS Turma").
            From(Turma.Schema).
            InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn)
        q.Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrp)



        Return q.And(Turma.Fk_AnoColumn.QualifiedName).IsEqualTo(idAno).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)

    End Function

    ''' <summary>
    ''' Returns the class the student is enrolled in for that school year, built as a Turma record
    ''' from the joined query.
    ''' </summary>
    Public Function DaTurmaPrincipalDoAlunoAnoLectivo(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As GalmelioDAL.DALENSINOBASICO.Turma
        Dim qr = DB.Select().From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno)

        Return qr.ExecuteSingle(Of GalmelioDAL.DALENSINOBASICO.Turma)

    End Function

    ''' <summary>
    ''' Finds the class of the student's most recent enrolment in any year, by DataMatricula,
    ''' through a parameterized query on the management database.
    ''' </summary>
    Public Function DaUltimaTurma(ByVal idAluno As Integer) As GalmelioDAL.DALENSINOBASICO.Turma
        Dim idTurma = MilaLia.Core.SQL.Q(MilaLia.Core.[Shared].BdItem.DadosGestao, "select top(1) fk_turma from m_matricula where fk_aluno = @idaluno order by DataMatricula desc", New SqlParameter("idaluno", idAluno)).FirstCell(Of Integer)(0)
        ' No enrolment gives 0 from FirstCell, which becomes Nothing.
        If idTurma = 0 Then
            Return Nothing
        End If

        Return New GalmelioDal.DALENSINOBASICO.Turma(idTurma)

    End Function

    ''' <summary>
    ''' Fixed lookup of internal course codes: 278 to 281 map in order to 200 to 203, so 280 gives
    ''' 202; any other code gives 0.
    ''' </summary>
    Public Function DaCodigoInternoEquivalente74(ByVal codInterno As Integer) As Integer
        Dim dic = New Dictionary(Of Integer, Integer)
        dic(278) = 200
        dic(279) = 201
        dic(280) = 202
        dic(281) = 203

        If dic.ContainsKey(codInterno) Then
            Return dic(codInterno)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Inverse of DaCodigoInternoEquivalente74: 200 to 203 map back to 278 to 281, so 201 gives
    ''' 279; other codes give 0.
    ''' </summary>
    Public Function DaCodigoInternoEquivalente139(ByVal codInterno As Integer) As Integer
        Dim dic = New Dictionary(Of Integer, Integer)

        dic(200) = 278
        dic(201) = 279
        dic(202) = 280
        dic(203) = 281


        If dic.ContainsKey(codInterno) Then
            Return dic(codInterno)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Maps 278 to 281 in order to 635 to 638, so 281 gives 638; other codes give 0.
    ''' </summary>
    Public Function DaCodigoInternoEquivalente552018(ByVal codInterno As Integer) As Integer
        Dim dic = New Dictionary(Of Integer, Integer)

        dic(278) = 635
        dic(279) = 636
        dic(280) = 637
        dic(281) = 638

        If dic.ContainsKey(codInterno) Then
            Return dic(codInterno)
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Replaces a student's secondary qualification with a copy on another official course,
    ''' carrying over its transitions, year texts and subject grades and deactivating the source.
    ''' </summary>
    Public Sub CriaHabilitacoesEquivalentes(ByVal idCursoOficial As Integer, ByVal idAluno As Integer, codInterno As Integer)
        ' The qualification looked for first is the one on the official course having the mapped
        ' code, so codInterno 278 searches the official course with code 200.
        Dim codInternoEq = DaCodigoInternoEquivalente74(codInterno)
        Dim cvEq = GalmelioDAL.DALENSINOBASICO.DB.Select().From(GalmelioDAL.DALENSINOBASICO.Curso.Schema).
            Where(GalmelioDal.DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codInternoEq).
            And(GalmelioDal.DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0).
            ExecuteSingle(Of GalmelioDal.DALENSINOBASICO.Curso)

        Dim cvOf = New GalmelioDal.DALENSINOBASICO.Curso(idCursoOficial)
        Dim nomeCurriculo = cvEq.Nome

        Dim hs = GalmelioDal.DALIDENT.DB.Select().From(GalmelioDal.DALIDENT.HabilitacoesSecundario.Schema).
            Where(GalmelioDal.DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo).IsEqualTo(cvEq.Pk_Curso).
            And(GalmelioDal.DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).In(idAluno).
            ExecuteSingle(Of GalmelioDal.DALIDENT.HabilitacoesSecundario)

        ' Fallback when the student has no qualification on that course: take the student's active
        ' qualification and derive the target course from its code through the inverse map, so
        ' code 201 leads to the official course with code 279.
        If hs Is Nothing Then
            hs = GalmelioDal.DALIDENT.DB.Select().From(GalmelioDal.DALIDENT.HabilitacoesSecundario.Schema).
            Where(GalmelioDal.DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).
            And(GalmelioDal.DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).In(idAluno).
            ExecuteSingle(Of GalmelioDal.DALIDENT.HabilitacoesSecundario)
            If hs Is Nothing Then
                Return 'não tem habilitação para criar a equivalente
            End If
            Dim curso = New GalmelioDal.DALENSINOBASICO.Curso(hs.Fk_Curriculo)
            Dim codInternoEqOf = DaCodigoInternoEquivalente139(curso.Codigo_Interno)
            Dim codInternoOf = GalmelioDal.DALENSINOBASICO.DB.Select().From(GalmelioDAL.DALENSINOBASICO.Curso.Schema).
                        Where(GalmelioDAL.DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codInternoEqOf).
                        And(GalmelioDal.DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0).
                        ExecuteSingle(Of GalmelioDal.DALENSINOBASICO.Curso)
            If codInternoOf Is Nothing Then
                Return 'não tem curso equivalente
            End If
            ' In this path the target course and its name come from the derived course, replacing
            ' the caller's idCursoOficial.
            idCursoOficial = codInternoOf.Pk_Curso
            nomeCurriculo = codInternoOf.Nome

        End If
        ' Reloads the source qualification by key before reading its grades and flags.
        Dim old = New GalmelioDal.DALIDENT.HabilitacoesSecundario(hs.Pk_HabilitacoesSecundario)
        Dim hsounotas = GalmelioDal.DALIDENT.DB.Select().From(GalmelioDAL.DALIDENT.HabilitacoesSecundarioNota.Schema).
                        Where(GalmelioDAL.DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(old.Pk_HabilitacoesSecundario).
                        ExecuteAsCollection(Of GalmelioDal.DALIDENT.HabilitacoesSecundarioNotaCollection)()

        ' The new record is saved before the grades so its key exists for their foreign key.
        Dim hsNew = New GalmelioDal.DALIDENT.HabilitacoesSecundario
        hsNew.Fk_Aluno = idAluno
        hsNew.Fk_Curriculo = idCursoOficial
        hsNew.CodigoInternoCurso = New GalmelioDal.DALENSINOBASICO.Curso(idCursoOficial).Codigo_Interno
        hsNew.Fk_NivelEscolar = 5
        hsNew.Activo = True
        hsNew.NomeCurriculo = nomeCurriculo
        hsNew.Transita10Ano = old.Transita10Ano
        hsNew.Transita11Ano = old.Transita11Ano
        hsNew.Transita12Ano = old.Transita12Ano
        hsNew.AnoLect10AnoTexto = old.AnoLect10AnoTexto
        hsNew.AnoLect11AnoTexto = old.AnoLect11AnoTexto
        hsNew.AnoLect12AnoTexto = old.AnoLect12AnoTexto
        hsNew.EnsinoArticulado = old.EnsinoArticulado
        hsNew.Save()

        ' The source record is kept but marked inactive, so the active-qualification fallback
        ' picks the new record on later calls.
        old.Activo = False
        old.Save()

        Dim notasOld = New GalmelioDal.DALIDENT.HabilitacoesSecundarioNotaCollection()
        ' Each grade is copied field by field and attached to the new qualification's key.
        For Each r In hsounotas
            Dim n = New GalmelioDal.DALIDENT.HabilitacoesSecundarioNota
            With n
                .Cif = r.Cif
                .CompCurricular = r.CompCurricular
                .Conclusao = r.Conclusao
                .DataConclusao = r.DataConclusao
                .Exame10Ano = r.Exame10Ano
                .Exame11Ano = r.Exame11Ano
                .Exame12Ano = r.Exame12Ano
                .Fk_Disciplina = r.Fk_Disciplina
                .Fk_GrupoOpcaoDisciplinar = r.Fk_GrupoOpcaoDisciplinar
                .Fk_HabilitacoesSecundario = hsNew.Pk_HabilitacoesSecundario
                .Fk_TipoDisciplina = r.Fk_TipoDisciplina
                .NomeDisciplina = r.NomeDisciplina
                .Nota10Ano = r.Nota10Ano
                .Nota11Ano = r.Nota11Ano
                .Nota12Ano = r.Nota12Ano
                .NotaExame = r.NotaExame
                .NotaFinal = r.NotaFinal
                notasOld.Add(n)
            End With
        Next
        ' All copied grades are written in one batch after the loop.
        notasOld.BatchSave()

    End Sub


End Class
End Namespace
