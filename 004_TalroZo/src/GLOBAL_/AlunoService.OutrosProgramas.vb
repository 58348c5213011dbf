' Checks a set of students against their enrolments in several programme databases (adult
' education, recurrent, professional and the main Inovar Alunos one), and against a situation-3
' enrolment in the previous school year. Each check reads student identities once through
' DaIdentAlunos. It then runs one query per enabled programme and writes one Portuguese message
' per returned row into a dictionary keyed by student id. Because every write uses the indexer, a
' later row or a later programme replaces an earlier message for the same student, so the order of
' the sections decides which message survives. Two helpers follow: one copies the guardian from a
' student's latest enrolment into a newly saved record, and one loads identity rows into DTOAlunos
' objects by id.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports SubSonic.Where
Imports InovarDal.DALIDENT
Imports InovarDal.DALURE
Imports Security.Cryptography
Imports System.Web.Security
Imports System.Data.SqlClient
Imports InovarDal.DALMISI
Imports MilaLia.Core.Utils

Namespace GLOBAL_
    Partial Public Class AlunoService

        '''<summary>
        ''' Validar se alunos retenção no ano antes
        ''' </summary>
        Public Function VerificaSeAlunosTRNoAnoAnterior(lIdAluno As IEnumerable(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, String)
            ' The messages below look up idents by each student id a query returns, so identities
            ' are fetched once here for the whole input list rather than per row.
            Dim idents = EnsinoBasico.UtilService.DaIdentAlunos(lIdAluno)
            ' Matricula is joined to Turma only so the filter can use the turma's AnoLectivo,
            ' which must equal anoLetivo - 1 (anoLetivo 2024 checks 2023), and the situation must
            ' be 3. Only Fk_Aluno is selected, so a student with several such rows comes back
            ' several times.
            Dim dtNoAnoAnterior As DataTable = DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).In(lIdAluno).And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(3).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo - 1).ExecuteDataSet.Tables(0)
            Dim lMsg As New Dictionary(Of Integer, String)
            ' Repeated rows for one student rewrite the same text through the indexer, so each
            ' matching student ends with exactly one entry and students with no match get none.
            For Each dr As DataRow In dtNoAnoAnterior.Rows
                ' DataRows.Try falls back to 0 when the column cannot be read.
                Dim idAluno = DataRows.Try(dr, Matricula.Columns.Fk_Aluno, 0)
                ' The message is just the process number and the name, for example "123 - Nome",
                ' with no turma or situation detail.
                lMsg(idAluno) = idents(idAluno).NumeroProcesso & " - " & idents(idAluno).Nome
            Next
            ' An empty dictionary means no student had a matching enrolment.
            Return lMsg
        End Function

        ''' <summary>
        ''' This method runs the EFA check only when temEfa is set and both dates are real, the
        ''' recurrent check when temRecorrente is set, and the Inovar Alunos check always. Its
        ''' messages carry the turma name but no situation.
        ''' </summary>
        Public Function VerificaSeAlunoMatriculaEmOutrosProgramas_Profissional(lIdAluno As IEnumerable(Of Integer), anoLectivo As Integer,
                                                                               inicioAnoLectivo As Date, termoAnoLectivo As Date,
                                                                               temEfa As Boolean, temRecorrente As Boolean) As Dictionary(Of Integer, String)

            Dim idents = EnsinoBasico.UtilService.DaIdentAlunos(lIdAluno)

            Dim lMsg As New Dictionary(Of Integer, String)

            ' Dates whose year is 1900 or earlier are treated as unset, and in that case the EFA
            ' query is skipped entirely rather than run with an open range.
            If temEfa AndAlso (inicioAnoLectivo.Year > 1900 And termoAnoLectivo.Year > 1900) Then
                'Programa Educaçao de Adultos
                Dim dtEfaAnoAnterior As DataTable = SQL.Q(SQL.BDs.EFA, $"select Designacao Turma, IdAluno Fk_Aluno from EFA_Turma T join EFA_Matricula M on T.Id = M.IdTurma  WHERE IdAluno IN {UtilService.BuildIN(lIdAluno, "")} And DataMatricula Between @dInicio and @dFim",
                                             SQL.Parameter("dInicio", inicioAnoLectivo.Date), SQL.Parameter("dFim", termoAnoLectivo.Date))
                ' EFA enrolments are matched by DataMatricula falling between the two dates, which
                ' SQL BETWEEN treats as inclusive, not by a school-year number. The ids are
                ' inlined through BuildIN and the dates are passed as parameters.
                For Each dr As DataRow In dtEfaAnoAnterior.Rows
                    Dim idAluno = DataRows.Try(dr, "Fk_Aluno", 0)
                    Dim designacaoTurma = DataRows.Try(dr, "Turma")
                    lMsg(idAluno) = idents(idAluno).NumeroProcesso & " - '" & idents(idAluno).Nome & "' já se encontra matriculado numa turma no programa de Educação e Formação de Adultos, Turma:" & designacaoTurma & "."
                Next
            End If


            'Verificar se já existe ER
            If temRecorrente Then
                ' The chain Turma → OfertaCurricular → OfertaTurno → LinhaMatricula → Matricula
                ' links a turma to a student. The filter uses anoLectivo as given, and DISTINCT
                ' over year, turma and student leaves one row per student per turma.
                Dim dtRecorrenteAnoAnterior As DataTable = InovarRecorrenteDAL.DAL.DB.Select("DISTINCT " & InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                                                                                             InovarRecorrenteDAL.DAL.Turma.DesignacaoColumn.QualifiedName & " Turma",
                                                                                             InovarRecorrenteDAL.DAL.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno").From(InovarRecorrenteDAL.DAL.Turma.Schema).
                                                           InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn).
                                                           InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
                                                           InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn).
                                                           InnerJoin(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn).
                                                                           Where(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).In(lIdAluno).And(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)

                For Each dr As DataRow In dtRecorrenteAnoAnterior.Rows
                    Dim idAluno = DataRows.Try(dr, "Fk_Aluno", 0)
                    Dim designacaoTurma = DataRows.Try(dr, "Turma")
                    ' This write replaces any EFA message already stored for the same student.
                    lMsg(idAluno) = idents(idAluno).NumeroProcesso & " - '" & idents(idAluno).Nome & "' já se encontra matriculado numa turma no programa de Ensino Recorrente, turma:" & designacaoTurma & "."
                Next
            End If

            'Verificar se já existe matricula em Inovar Alunos
            Dim dtIAAnoAnterior As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                                                         Turma.DesignacaoColumn.QualifiedName & " Turma",
                                                         Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno").From(Turma.Schema).
                                                InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                                Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                                    And(Matricula.Columns.Fk_Aluno).In(lIdAluno).
                                                    And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).ExecuteDataSet.Tables(0)

            ' The Inovar Alunos query above excludes situation 7. It runs last, so a match here
            ' replaces any EFA or recurrent message for that student.
            For Each dr As DataRow In dtIAAnoAnterior.Rows
                Dim idAluno = DataRows.Try(dr, "Fk_Aluno", 0)
                Dim designacaoTurma = DataRows.Try(dr, "Turma")
                lMsg(idAluno) = idents(idAluno).NumeroProcesso & " - '" & idents(idAluno).Nome & "' já se encontra matriculado numa turma no programa de Ensino Regular/CEF/Vocacional, turma:" & designacaoTurma & "."
            Next

            ' The result maps student id to the message of the last programme section that
            ' returned a row for that student.
            Return lMsg
        End Function

        ''' <summary>
        ''' Verifica se alunos já têm matrícula nos programas
        ''' </summary>
        ''' <param name="lIdAluno"></param>
        ''' <param name="anoLectivo"></param>
        ''' <param name="inicioAnoLectivo"></param>
        ''' <param name="termoAnoLectivo"></param>
        ''' <param name="temEfa"></param>
        ''' <param name="temProfissional"></param>
        ''' <param name="temRecorrente"></param>
        ''' <param name="temAlunos"></param>
        ''' <returns></returns>
        Public Function VerificaSeAlunoMatriculaEmOutrosProgramas(lIdAluno As IEnumerable(Of Integer), anoLectivo As Integer,
                                                                  inicioAnoLectivo As Date, termoAnoLectivo As Date,
                                                                  temEfa As Boolean, temProfissional As Boolean, temRecorrente As Boolean, temAlunos As Boolean) As Dictionary(Of Integer, String)

            ' A single identity lookup serves all four programme sections below.
            Dim idents = EnsinoBasico.UtilService.DaIdentAlunos(lIdAluno)

            Dim lMsg As New Dictionary(Of Integer, String)

            'Verificar se já existe matricula em Inovar Alunos
            If temAlunos Then
                ' Situation and date are selected along with the turma. Rows are sorted descending
                ' by situation, and each row overwrites the previous one, so for a student in
                ' several turmas the message kept comes from the row with the lowest situation
                ' code.
                Dim dtIAAnoAnterior As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                                                         Turma.DesignacaoColumn.QualifiedName & " Turma",
                                                         Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                                                         Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " Fk_Situacao",
                                                         Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & " Data").From(Turma.Schema).
                                                InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                                Where(Matricula.Columns.Fk_Aluno).In(lIdAluno).
                                                    And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                                OrderDesc(Matricula.Columns.Fk_SituacaoDaMatricula).ExecuteDataSet.Tables(0)

                For Each dr As DataRow In dtIAAnoAnterior.Rows
                    Dim idAluno = DataRows.Try(dr, "Fk_Aluno", 0)
                    Dim designacaoTurma = DataRows.Try(dr, "Turma")
                    Dim sitMat = DataRows.Try(dr, "Fk_Situacao", 0)
                    ' 1900-01-01 stands in for a missing date and is checked again when the suffix
                    ' is built.
                    Dim dataSitMat = DataRows.Try(dr, "Data", New Date(1900, 1, 1))
                    Dim AnoEscolar = DataRows.Try(dr, "IDAno", 0)
                    ' NomeAnoEscolar turns the year id into the abbreviated prefix placed before
                    ' the turma name in the message.
                    Dim nomeAno = New NomeAnoEscolar(AnoEscolar)

                    Dim DadosSituacao = New SituacaoMatricula(sitMat)

                    ' With abbreviation X and the 1900 default date, the suffix is " (X)". With a
                    ' real date it becomes " (X " followed by the To_ddmmyyyy_ZeroPadded text and
                    ' ")".
                    Dim abreviaturaSit = " (" & DadosSituacao.Abreviatura & If(dataSitMat.Year > 1900, " " & dataSitMat.To_ddmmyyyy_ZeroPadded(), "") & ")"

                    lMsg(idAluno) = idents(idAluno).NumeroProcesso & " - '" & idents(idAluno).Nome & "' já se encontra matriculado numa turma no programa Inovar Alunos, turma:" & nomeAno.NomeAbreviadoParaTurma & " " & designacaoTurma & abreviaturaSit & "."
                Next

            End If

            ' Unlike the other check method, this one does not test the dates for the 1900
            ' sentinel and always queries the range it is given.
            If temEfa Then
                'Verificar se já existe matrícula em Inovar EFA
                Dim dtEfaAnoAnterior As DataTable = SQL.Q(SQL.BDs.EFA, $"Select Designacao Turma, IdAluno Fk_Aluno, Fk_Situacao, DataSituacao Data from EFA_Turma T join EFA_Matricula M on T.Id = M.IdTurma  WHERE IdAluno IN {UtilService.BuildIN(lIdAluno, "")} And DataMatricula Between @dInicio and @dFim",
                                                          SQL.Parameter("dInicio", inicioAnoLectivo.Date), SQL.Parameter("dFim", termoAnoLectivo.Date))

                ' The EFA query has no ORDER BY, so when a student has several rows, which one's
                ' turma and situation survive depends on the order the database returns them.
                For Each dr As DataRow In dtEfaAnoAnterior.Rows
                    Dim idAluno = DataRows.Try(dr, "Fk_Aluno", 0)
                    Dim designacaoTurma = DataRows.Try(dr, "Turma")
                    Dim sitMat = DataRows.Try(dr, "Fk_Situacao", 0)
                    Dim dataSitMat = DataRows.Try(dr, "Data", New Date(1900, 1, 1))
                    Dim DadosSituacao = New SituacaoMatricula(sitMat)

                    ' The suffix is built the same way as in the Inovar Alunos section, using the
                    ' EFA row's situation and date.
                    Dim abreviaturaSit = " (" & DadosSituacao.Abreviatura & If(dataSitMat.Year > 1900, " " & dataSitMat.To_ddmmyyyy_ZeroPadded(), "") & ")"

                    lMsg(idAluno) = idents(idAluno).NumeroProcesso & " - '" & idents(idAluno).Nome & "' já se encontra matriculado numa turma no programa de Educação e Formação de Adultos, Turma:" & designacaoTurma & abreviaturaSit & "."
                Next
            End If

            ' This section queries the BriteRix database through the same four joins as the
            ' recurrent check. The situation and date come from LinhaMatricula, and the descending
            ' sort by situation again leaves the lowest code's row as the one kept.
            If temProfissional Then
                'Verificar se já existe matricula Ensino Profissional

                Dim dtProfissionalAnoAnterior As DataTable = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                                                                                            BriteRix.DAL.Turma.DesignacaoColumn.QualifiedName & " Turma",
                                                                                             BriteRix.DAL.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                                                                                             BriteRix.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " Fk_Situacao",
                                                                                            BriteRix.DAL.LinhaMatricula.DataSituacaoColumn.QualifiedName & " Data").From(BriteRix.DAL.Turma.Schema).
                                                           InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn).
                                                           InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
                                                           InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn).
                                                           InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn).
                                                               Where(BriteRix.DAL.Matricula.Columns.Fk_Aluno).In(lIdAluno).
                                                               And(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                                           OrderDesc(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).ExecuteDataSet().Tables(0)

                For Each dr As DataRow In dtProfissionalAnoAnterior.Rows
                    Dim idAluno = DataRows.Try(dr, "Fk_Aluno", 0)
                    Dim AnoEscolar = DataRows.Try(dr, "IDAno", 0)
                    Dim designacaoTurma = DataRows.Try(dr, "Turma")
                    Dim sitMat = DataRows.Try(dr, "Fk_Situacao", 0)
                    Dim dataSitMat = DataRows.Try(dr, "Data", New Date(1900, 1, 1))
                    ' Year ids 14, 15 and 16 get the prefixes "1(10) ", "2(11) " and "3(12) ", so
                    ' IDAno 15 with turma "A" shows as "2(11) A". Any other id leaves the name
                    ' unchanged.
                    Select Case AnoEscolar
                        Case 14
                            designacaoTurma = "1(10) " & designacaoTurma
                        Case 15
                            designacaoTurma = "2(11) " & designacaoTurma
                        Case 16
                            designacaoTurma = "3(12) " & designacaoTurma
                    End Select
                    ' BriteRix's own SituacaoMatricula type resolves the abbreviation, because the
                    ' situation codes belong to that database.
                    Dim DadosSituacao = New BriteRix.DAL.SituacaoMatricula(sitMat)
                    Dim abreviatura = " (" & DadosSituacao.Abreviatura & If(dataSitMat.Year > 1900, " " & dataSitMat.To_ddmmyyyy_ZeroPadded(), "") & ")"
                    lMsg(idAluno) = idents(idAluno).NumeroProcesso & " - '" & idents(idAluno).Nome & "' já se encontra matriculado numa turma no programa de Ensino Profissional, turma:" & designacaoTurma & abreviatura & "."
                Next
            End If

            ' This section is the same recurrent query as in the method above, with situation and
            ' date added and no ordering. Being last, its message replaces any earlier one for the
            ' student.
            If temRecorrente Then
                'Verificar se já existe matricula Ensino Recorrente

                Dim dtRecorrenteAnoAnterior As DataTable = InovarRecorrenteDAL.DAL.DB.Select("DISTINCT " & InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn.QualifiedName & " IDAno",
                                                                                             InovarRecorrenteDAL.DAL.Turma.DesignacaoColumn.QualifiedName & " Turma",
                                                                                             InovarRecorrenteDAL.DAL.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                                                                                             InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " Fk_Situacao",
                                                                                             InovarRecorrenteDAL.DAL.LinhaMatricula.DataSituacaoColumn.QualifiedName & " Data").From(InovarRecorrenteDAL.DAL.Turma.Schema).
                                                           InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn).
                                                           InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
                                                           InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn).
                                                           InnerJoin(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn).
                                                                           Where(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).In(lIdAluno).And(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0)

                For Each dr As DataRow In dtRecorrenteAnoAnterior.Rows
                    Dim idAluno = DataRows.Try(dr, "Fk_Aluno", 0)
                    Dim designacaoTurma = DataRows.Try(dr, "Turma")
                    Dim sitMat = DataRows.Try(dr, "Fk_Situacao", 0)
                    Dim dataSitMat = DataRows.Try(dr, "Data", New Date(1900, 1, 1))
                    ' The recurrent database's SituacaoMatricula type resolves the abbreviation
                    ' for that database's situation codes.
                    Dim DadosSituacao = New InovarRecorrenteDAL.DAL.SituacaoMatricula(sitMat)
                    Dim abreviatura = " (" & DadosSituacao.Abreviatura & If(dataSitMat.Year > 1900, " " & dataSitMat.To_ddmmyyyy_ZeroPadded(), "") & ")"

                    lMsg(idAluno) = idents(idAluno).NumeroProcesso & " - '" & idents(idAluno).Nome & "' já se encontra matriculado numa turma no programa de Ensino Recorrente, turma:" & designacaoTurma & abreviatura & "."
                Next
            End If

            ' A key is present only for students found in at least one enabled programme. Its text
            ' names the last programme checked in which the student was found.
            Return lMsg
        End Function

        ''' <summary>
        ''' The student's enrolments are sorted by the turma's AnoLectivo, newest first, and only
        ''' the first row is used. Enrolments with the same year are taken in whatever order the
        ''' database returns them.
        ''' </summary>
        Public Function RecuperaEncEduMatricula(idAluno As Integer) As Integer
            'Verifica se existe Encarregado de Educação na matricula ou não e retorna o Id
            Dim dtDadosEE As DataTable = DALENSINOBASICO.DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_EncarregadoEducacao).From(Matricula.Schema).
                        InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet().Tables(0)
            If dtDadosEE.Rows.Count > 0 Then
                ' A null or unreadable guardian column becomes 0 through the DataRows.Try default.
                Dim idEE = DataRows.Try(dtDadosEE.Rows(0), Matricula.Columns.Fk_EncarregadoEducacao, 0)
                ' A latest enrolment with no guardian returns 0 without creating anything.
                If idEE = 0 Then
                    Return 0
                End If
                ' The existing guardian is loaded by id and its data is copied into a new, empty
                ' instance. Saving that instance produces the record whose key is returned.
                Dim EE As New EncarregadoEducacao(idEE)
                Dim EEEfa As New EncarregadoEducacao()
                EE.CopyTo(EEEfa)

                'nao é preenchido para poder ser adicionado
                EEEfa.Save()
                ' The caller receives EEEfa's key after Save, not idEE.
                Return EEEfa.Pk_EncarregadoEducacao
            Else
                ' A student with no enrolment also yields 0, so callers cannot tell "no enrolment"
                ' from "no guardian".
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Returns identity data keyed by student id, in the shape of DTOAlunos, for the given ids.
        ''' Ids with no identity row are absent from the result.
        ''' </summary>
        Public Function DaDcAlunosPorIdsAlunos(LidsAlunos As List(Of Integer)) As Dictionary(Of Integer, DTOAlunos)
            Dim lRet As New Dictionary(Of Integer, DTOAlunos)
            ' Returning here also means BuildIN is never handed an empty list.
            If LidsAlunos.Count = 0 Then
                Return lRet
            End If
            ' BuildSqlStatement yields the unfiltered SELECT over every IdentAluno column, and the
            ' id filter is appended to it as plain text.
            Dim sQuery = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).BuildSqlStatement()
            ' An empty list has already returned an empty result, so the WHERE is always added here.
            If LidsAlunos.Count > 0 Then
                sQuery = sQuery & " Where " & DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " IN " & UtilService.BuildIN(LidsAlunos, "")
            End If
            ' The ids are inlined into the statement, so no parameters are passed.
            Dim dt As DataTable = SQL.Q(SQL.BDs.INOVAR_ALUNOS, sQuery, SQL.EmptyParam)
            For Each dr As DataRow In dt.Rows
                Dim idAluno As Integer = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)
                ' A row whose key reads as 0 cannot be keyed meaningfully and is skipped.
                If idAluno = 0 Then
                    Continue For
                End If
                Dim dtoAlunos As New DTOAlunos
                dtoAlunos.Pk_Aluno = idAluno
                dtoAlunos.Nome = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.Nome, "")
                dtoAlunos.Id_TipoDocIdent = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.Id_TipoDocIdent, 0)
                dtoAlunos.Bi = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.Bi, "")
                dtoAlunos.Cedula = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.Cedula, "")
                dtoAlunos.OutroDocIdent = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.OutroDocIdent, "")
                dtoAlunos.Passaporte = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.Passaporte, "")
                ' NumeroProcesso is the only field read without an explicit default.
                dtoAlunos.NumeroProcesso = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.NumeroProcesso)
                ' 1900-01-01 marks a missing document validity date, the same sentinel the check
                ' methods use.
                dtoAlunos.ValidadeBI = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.ValidadeDocIdent, New Date(1900, 1, 1))
                dtoAlunos.NFiscal = DataRows.Try(dr, DALIDENT.IdentAluno.Columns.NFiscal, 0)
                ' Add, unlike the indexer writes in the check methods, raises an exception if the
                ' same id is added twice.
                lRet.Add(dtoAlunos.Pk_Aluno, dtoAlunos)
            Next
            Return lRet
        End Function

    End Class
End Namespace
