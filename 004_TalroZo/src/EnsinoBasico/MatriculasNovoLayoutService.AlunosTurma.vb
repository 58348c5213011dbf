' Builds class rosters and enrolment data for the school-level enrolment service, and looks up a
' pupil's grade in a subject from an earlier curriculum year. All queries use SubSonic's query
' builder over the Matricula and curriculum tables. Most lookups chain joins from Matricula
' through Turma, OfertaCurricular and MatrizCurricular to reach the course, teaching level or
' subject. The two grade lookups share one routine for picking the earlier year, then read either
' the regular or the interim grade table. The two writing methods load a record, skip missing
' ones, log it before any field changes and save with the caller's user and IP.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.OleDb
Imports System.Linq
Imports System.Web
Imports Ionic.Zip
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Reporting.ReportNames
Imports MilaLia.Reporting
Imports MilaLia.Reporting.ReportName
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Objects
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.DateTimes
Imports MilaLia.Core.Extensions.Dates
Imports SisoDb.Linq
Imports SubSonic
Imports System.Web.UI.WebControls

Namespace EnsinoBasico
    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>
        ''' Returns one row per enrolment in the class, with a Nome column for display. When
        ''' TodasAsSituacoes is False, only situation codes 1 and 6 are kept. When it is True, rows
        ''' whose situation is outside GetSituacoesMatriculado get the situation abbreviation and
        ''' the situation date appended to the name.
        ''' </summary>
        Public Function DaListaAlunosTurma(ByVal pkTurma As Integer, ByVal TodasAsSituacoes As Boolean) As DataTable
            ' Grouping by all four selected columns makes the rows distinct, without adding any
            ' aggregate value.
            Dim query = DB.Select(
                New Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", AggregateFunction.GroupBy),
                New Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", AggregateFunction.GroupBy),
                New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, Matricula.Columns.Fk_SituacaoDaMatricula, AggregateFunction.GroupBy),
                New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, Matricula.Columns.DataSituacaoDaMatricula, AggregateFunction.GroupBy)
            ).From(
                Matricula.Schema
            ).Where(
                Matricula.Columns.Fk_Turma
            ).IsEqualTo(pkTurma)
            If Not TodasAsSituacoes Then
                query.And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6)
            End If
            ' Nome is added after the query because the name comes from a separate pupil lookup,
            ' not from the Matricula table.
            Dim dt = query.ExecuteDataSet().Tables(0)
            dt.Columns.Add("Nome", GetType(String))
            dt.AcceptChanges()
            ' Pupil data is fetched once for the distinct pupil keys rather than once per row;
            ' each row later reads its name from this dictionary by Fk_Aluno.
            Dim dicAlunos = UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))
            ' Stays Nothing unless TodasAsSituacoes is True, and the loop reads it only under that
            ' same condition.
            Dim situacoes As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = Nothing
            Dim sitMatriculado = New TalroZo.GLOBAL_.UtilService().GetSituacoesMatriculado()

            If TodasAsSituacoes Then
                ' Situation details are loaded only for the codes actually present in the result
                ' set.
                situacoes = UtilService.HashSituacao(dt.Distinct(Matricula.Columns.Fk_SituacaoDaMatricula))
            End If
            For Each row As DataRow In dt.Rows
                Dim nome = dicAlunos(row.[Try]("Fk_Aluno", 0)).Nome
                Dim sit = row.[Try](Matricula.Columns.Fk_SituacaoDaMatricula, 0)
                ' Example: a row whose situation is not in the matriculated set gets a name in the
                ' form "name - abbreviation (dd/mm/yyyy)". An unknown situation code falls back to
                ' an empty SituacaoMatricula, so its abbreviation comes from that default object.
                If TodasAsSituacoes AndAlso Not sitMatriculado.Contains(sit) Then
                    nome += String.Format(" - {0} ({1})", situacoes.Try(sit, New DALMISI.SituacaoMatricula()).Abreviatura, row.[Try](Matricula.Columns.DataSituacaoDaMatricula, Date.MinValue).To_ddmmyyyy_ZeroPadded())
                End If
                row("Nome") = nome
            Next
            dt.AcceptChanges()
            ' The caller receives a new table built from the sorted view, so row order is by Nome
            ' and not by the query's order.
            Return TalroZo.GLOBAL_.UtilService.SortDataTable(dt, "Nome", True).ToTable()
        End Function

        ''' <summary>
        ''' Maps each enrolment key of the class to its pupil key, built from the two selected
        ''' columns. All situations are included, with no filter on situation.
        ''' </summary>
        Public Shared Function DaListaAlunosTurmaDicionario(ByVal pkTurma As Integer) As Dictionary(Of Integer, Integer)
            Dim dt = DB.Select(
                Matricula.Columns.Pk_Matricula,
                Matricula.Columns.Fk_Aluno
            ).From(
                Matricula.Schema
            ).Where(
                Matricula.Columns.Fk_Turma
            ).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0)
            Return dt.ToDictionary(Of Integer, Integer)()
        End Function

        ''' <summary>
        ''' Sets a line-of-enrolment record to situation code 5, stamped with the current time. An
        ''' unknown key does nothing: no log entry and no save.
        ''' </summary>
        Public Sub ColocaSituacaoNaoFrequenta(ByVal pkLinhaMatricula As Integer, ByVal user As String, ByVal ip As String)
            Dim mat As New LinhaMatricula(pkLinhaMatricula)

            Dim service As New LogService(user, ip)

            If mat.IsNew Then Exit Sub
            ' Logging happens before the fields are changed, so the log call receives the record's
            ' stored values.
            service.SetLog(Of LinhaMatricula)("FA02915F-2C61-4835-BA66-819BF0932C1B", mat)
            mat.Fk_SituacaoMatricula = 5
            mat.DataSituacao = Now
            mat.Save(UtilService.BuildBySubSonic(user, ip, 50))

        End Sub

        ''' <summary>
        ''' Checks whether the pupil has any enrolment in a class whose curriculum course belongs to
        ''' teaching level 14 or 15 (segCiclo True) or to level 16 or 17 (False). Duplicate
        ''' enrolments do not matter, because only the row count is tested.
        ''' </summary>
        Public Function VerificaNivelEnsinoAlunoCEF(ByVal pkAluno As Integer, ByVal segCiclo As Boolean) As Boolean
            Dim listaNiveis As New List(Of Integer)
            If segCiclo Then
                listaNiveis.Add(14)
                listaNiveis.Add(15)
            Else
                listaNiveis.Add(16)
                listaNiveis.Add(17)
            End If

            ' The joins go from class to curricular offer to matrix to course, so Fk_NivelEnsino
            ' is the level of the course offered in the enrolment's class.
            Dim dt = DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno).
                From(Matricula.Schema).
                InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                And(Curso.Columns.Fk_NivelEnsino).In(listaNiveis).
                ExecuteDataSet().Tables(0)

            Return dt.Rows.Count > 0
        End Function

        ''' <summary>
        ''' Returns the pupil's grade for the subject and period from the curriculum year before the
        ''' enrolment's, or an empty string when no earlier year applies or no grade is found. An
        ''' alinea value, when one is set, takes precedence over the numeric grade. When the
        ''' enrolment tables hold no earlier grade, the code falls back to the per-level records
        ''' found in DALIDENT.
        ''' </summary>
        Public Function DaNotaAlineaDisciplinaAnoAnteriorCEF(ByVal pkMatricula As Integer, ByVal pkDisciplina As Integer, ByVal periodo As Integer) As String
            Dim pkAluno = New Matricula(pkMatricula).Fk_Aluno
            Dim listaCampos As List(Of String)

            'quando precisar de ir ao ano anterior retorna vazio 'recorrentes'
            Dim dtMat As DataTable = DB.Select("Distinct " & MatrizCurricular.Columns.Fk_Curso & " Fk_Curso",
                                                         Curso.Columns.Fk_NivelEnsino & " Fk_NivelEnsino",
                                                         Turma.Columns.Fk_Ano & " Fk_Ano").
                From(Curso.Schema).
                InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn).
                InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula).
                ExecuteDataSet().Tables(0)

            ' Both stay 0 when the enrolment has no course row. The later grade query then filters
            ' on year 0, and no fallback case matches level 0.
            Dim anoAnterior As Integer = 0
            Dim nivelEnsino As Integer = 0
            If dtMat.Rows.Count > 0 Then
                nivelEnsino = dtMat.Rows(0).[Try](Curso.Columns.Fk_NivelEnsino, 0)
                ' Lists the distinct years in which the course's matrix distributes this subject,
                ' newest first.
                Dim dt = DB.Select("DISTINCT " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " Fk_Ano").
                From(MatrizCurricular.Schema).
                InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(dtMat.Rows(0)("Fk_Curso")).
                And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
                OrderDesc(DistribuicaoCurricular.Fk_AnoColumn.QualifiedName).
                ExecuteDataSet().Tables(0)
                ' A subject taught in only one year has no earlier year, so nothing is returned.
                If dt.Rows.Count = 1 Then
                    Return ""
                ElseIf dt.Rows.Count > 1 Then
                    ' With years ordered descending, the second row is the year just below the
                    ' newest one. Example: years 9, 8 and 7 give 8.
                    anoAnterior = dt.Rows(1).[Try](DistribuicaoCurricular.Columns.Fk_Ano, 0)
                End If
                ' When the chosen earlier year equals the year compared here, there is no earlier
                ' grade to fetch, so an empty string is returned.
                If anoAnterior = dtMat.Rows(0).[Try](MatrizCurricular.Columns.Fk_Ano, 0) Then
                    Return ""
                End If
            End If

            ' Each period selects its own grade and alinea columns, aliased to Avaliacao and
            ' Fk_Alinea so the reading code below does not depend on the period.
            listaCampos = New List(Of String)({Turma.Columns.AnoLectivo})
            Select Case periodo
                Case 1
                    listaCampos.Add(LinhaMatriculaNota.Columns.Nota1P & " Avaliacao")
                    listaCampos.Add(LinhaMatriculaNota.Columns.Fk_Alinea1Periodo & " Fk_Alinea")
                Case 2
                    listaCampos.Add(LinhaMatriculaNota.Columns.Nota2P & " Avaliacao")
                    listaCampos.Add(LinhaMatriculaNota.Columns.Fk_Alinea2Periodo & " Fk_Alinea")
                Case 3
                    listaCampos.Add(LinhaMatriculaNota.Columns.Nota3P & " Avaliacao")
                    listaCampos.Add(LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & " Fk_Alinea")
            End Select

            ' Finds the pupil's grades for the subject in classes of the earlier year, limited to
            ' enrolment situations 1 and 6. Ordering by school year descending puts the most
            ' recent attempt in row 0.
            Dim dtNotas As DataTable = DB.Select("DISTINCT " & String.Join(", ", listaCampos)).
             From(Matricula.Schema).
             InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
             InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
             InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
             InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
             InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
             InnerJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).
             Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
             And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
             And(Turma.Columns.Fk_Ano).IsEqualTo(anoAnterior).
             And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
             OrderDesc(Turma.Columns.AnoLectivo).
             ExecuteDataSet().Tables(0)
            ' No earlier grade is in the enrolment tables, so the subject's code is resolved and
            ' the grade is looked up in the record kept for the pupil's teaching level.
            If dtNotas.Rows.Count = 0 Then
                Dim _disciCef = New TalroZo.GLOBAL_.UtilService().GetDisciplinaCEF(New Disciplina(pkDisciplina))
                Select Case nivelEnsino
                    ' Levels 14 and 15 read Nota5Ano from the Habilitacoes2CicloCEF notes whose
                    ' subject code matches.
                    Case 14, 15
                        Dim habCef = New DALIDENT.Habilitacoes2CicloCEF(DALIDENT.Habilitacoes2CicloCEF.Columns.Fk_Aluno, pkAluno)
                        Dim listaNotas = (New DALIDENT.Habilitacoes2CicloNotasCEFCollection).Where(DALIDENT.Habilitacoes2CicloNotasCEF.Columns.Fk_Habilitacoes2CicloCEF, habCef.Pk_Habilitacoes2CicloCEF).Load().GetList().Where(Function(x) x.CodigoDisciplina = _disciCef)
                        If listaNotas.Count > 0 Then
                            Return listaNotas.ElementAtOrDefault(0).Nota5Ano
                        End If

                    ' Levels 16 and 17 read Nota8Ano from the Habilitacoes3CicloCEF notes.
                    Case 16, 17
                        Dim habCef = New DALIDENT.Habilitacoes3CicloCEF(DALIDENT.Habilitacoes3CicloCEF.Columns.Fk_Aluno, pkAluno)
                        Dim listaNotas = (New DALIDENT.Habilitacoes3CicloNotasCEFCollection).Where(DALIDENT.Habilitacoes3CicloNotasCEF.Columns.Fk_Habilitacoes3CicloCEF, habCef.Pk_Habilitacoes3CicloCEF).Load().GetList().Where(Function(x) x.CodigoDisciplina = _disciCef)
                        If listaNotas.Count > 0 Then
                            Return listaNotas.ElementAtOrDefault(0).Nota8Ano
                        End If

                    ' Levels 23, 24 and 25 read Nota11Ano from the HabilitacoesCEFTipo5e6 notes,
                    ' matched on Codigo_Disciplina.
                    Case 23, 24, 25
                        Dim habCef = New DALIDENT.HabilitacoesCEFTipo5e6(DALIDENT.HabilitacoesCEFTipo5e6.Columns.Fk_Aluno, pkAluno)
                        Dim listaNotas = (New DALIDENT.HabilitacoesCEFTipo5e6NotaCollection).Where(DALIDENT.HabilitacoesCEFTipo5e6Nota.Columns.Fk_HabilitacoesCEFTipo5e6, habCef.Pk_HabilitacoesCEFTipo5e6).Load().GetList().Where(Function(x) x.Codigo_Disciplina = _disciCef)
                        If listaNotas.Count > 0 Then
                            Return listaNotas.ElementAtOrDefault(0).Nota11Ano
                        End If
                End Select

            Else
                ' Row 0 is the latest school year because of the descending order.
                Dim row = dtNotas.Rows(0)
                Dim fkAlinea As Integer = row.[Try]("Fk_Alinea", 0)
                ' A positive alinea key means the grade is stored as an alinea, so its Valor is
                ' returned instead of the numeric column.
                If fkAlinea > 0 Then
                    Return New TabelaAvaliacaoAlinea(fkAlinea).Valor
                Else
                    Return row.[Try]("Avaliacao")
                End If
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Same earlier-year lookup as DaNotaAlineaDisciplinaAnoAnteriorCEF, but it reads interim
        ''' grades from LinhaMatriculaNotasIntercalare, takes the pupil key from the caller and has
        ''' no fallback to per-level records.
        ''' </summary>
        Public Function DaNotaAlineaIntercalarDisciplinaAnoAnteriorCEF(ByVal pkAluno As Integer, ByVal pkMatricula As Integer, ByVal pkDisciplina As Integer, ByVal periodo As Integer) As String
            Dim listaCampos As List(Of String)

            'quando precisar de ir ao ano anterior retorna vazio 'recorrentes'
            Dim dtMat As DataTable = DB.Select("Distinct " & MatrizCurricular.Columns.Fk_Curso & " Fk_Curso",
                                                         Curso.Columns.Fk_NivelEnsino & " Fk_NivelEnsino",
                                                         Turma.Columns.Fk_Ano & " Fk_Ano").
                From(Curso.Schema).
                InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn).
                InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula).
                ExecuteDataSet().Tables(0)

            Dim anoAnterior As Integer = 0
            Dim nivelEnsino As Integer = 0
            If dtMat.Rows.Count > 0 Then
                nivelEnsino = dtMat.Rows(0).[Try](Curso.Columns.Fk_NivelEnsino, 0)
                Dim dt = DB.Select("DISTINCT " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " Fk_Ano").
                From(MatrizCurricular.Schema).
                InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(dtMat.Rows(0)("Fk_Curso")).
                And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
                OrderDesc(DistribuicaoCurricular.Fk_AnoColumn.QualifiedName).
                ExecuteDataSet().Tables(0)
                ' Same earlier-year selection: a single distributed year returns empty, otherwise
                ' the second-newest year is used.
                If dt.Rows.Count = 1 Then
                    Return ""
                ElseIf dt.Rows.Count > 1 Then
                    anoAnterior = dt.Rows(1).[Try](DistribuicaoCurricular.Columns.Fk_Ano, 0)
                End If
                If anoAnterior = dtMat.Rows(0).[Try](MatrizCurricular.Columns.Fk_Ano, 0) Then
                    Return ""
                End If
            End If

            Dim selectAux As String = ""

            ' Periods 1 to 3 build the grade and alinea columns with AS aliases, so the reading
            ' code below stays the same for every period.
            Select Case periodo
                Case 1
                    selectAux += LinhaMatriculaNotasIntercalare.Columns.Nota1P & " AS Avaliacao, " & LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea1Periodo & " AS Fk_Alinea "
                Case 2
                    selectAux += LinhaMatriculaNotasIntercalare.Columns.Nota2P & " AS Avaliacao, " & LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea2Periodo & " AS Fk_Alinea "
                Case 3
                    selectAux += LinhaMatriculaNotasIntercalare.Columns.Nota3P & " AS Avaliacao, " & LinhaMatriculaNotasIntercalare.Columns.Fk_Alinea3Periodo & " AS Fk_Alinea "
            End Select

            ' AnoLectivo comes first in the select list and is also the descending sort key, so
            ' row 0 is the latest school year.
            Dim dtNotas As DataTable = DB.Select("DISTINCT " & Turma.Columns.AnoLectivo & ", " & selectAux).
             From(Matricula.Schema).
             InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
             InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
             InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
             InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
             InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
             InnerJoin(LinhaMatriculaNotasIntercalare.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).
             Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
             And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
             And(Turma.Columns.Fk_Ano).IsEqualTo(anoAnterior).
             And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
             OrderDesc(Turma.Columns.AnoLectivo).
             ExecuteDataSet().Tables(0)

            ' An alinea key above 0 takes precedence over the numeric grade; with no rows, an
            ' empty string is returned.
            If dtNotas.Rows.Count > 0 Then
                Dim row = dtNotas.Rows(0)
                Dim fkAlinea As Integer = row.[Try]("Fk_Alinea", 0)
                If fkAlinea > 0 Then
                    Return New TabelaAvaliacaoAlinea(fkAlinea).Valor
                Else
                    Return row.[Try]("Avaliacao")
                End If
            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' Updates an enrolment's situation, dates, year-in-class and level in one save. Date
        ''' strings that fail IsDate, and a completion date rejected by EData, clear the matching
        ''' field through its HasValue flag instead of keeping the old value.
        ''' </summary>
        Public Sub GravaSituacaoENiveisMatricula(ByVal pkMatricula As Integer, ByVal fkSituacao As Integer, dataSituacao As String, ByVal ano As Integer, nivel As Integer, datamatricula As String, datacontrato As String, ByVal dataConclusaoPIEF As Date, ByVal user As String, ByVal ip As String)
            Dim service As New LogService(user, ip)
            Dim ms As New MatriculaService
            Dim mat As New Matricula(pkMatricula)
            ' This check runs before the existence check and can end the method with nothing
            ' written, based on the pupil, class and new situation.
            If ms.VerificaSeMatriculaJaExisteAntesUpsert(pkMatricula, mat.Fk_Aluno, mat.Fk_Turma, fkSituacao) Then Exit Sub
            If mat.IsNew Then Exit Sub
            ' The log call runs before any assignment, so it sees the record as stored.
            service.SetLog(Of Matricula)("57B8B345-2F59-41E3-88D3-91497B378537", mat)
            mat.Fk_SituacaoDaMatricula = fkSituacao
            ' Example: an empty or unparsable dataSituacao sets DataSituacaoDaMatriculaHasValue to
            ' False rather than leaving the previous date.
            If IsDate(dataSituacao) Then
                mat.DataSituacaoDaMatricula = CDate(dataSituacao)
            Else
                mat.DataSituacaoDaMatriculaHasValue = False
            End If
            If IsDate(datamatricula) Then
                mat.DataMatricula = CDate(datamatricula)
            Else
                mat.DataMatriculaHasValue = False
            End If
            If IsDate(datacontrato) Then
                mat.DataInicioContrato = CDate(datacontrato)
            Else
                mat.DataInicioContratoHasValue = False
            End If
            Dim util As New TalroZo.GLOBAL_.UtilService
            If util.EData(dataConclusaoPIEF) Then
                mat.DataConclusaoPIEF = dataConclusaoPIEF
            Else
                mat.DataConclusaoPIEFHasValue = False
            End If
            ' Year and level are written as given, with no validation.
            mat.Fk_AnoNaTurma = ano
            mat.Fk_Nivel = nivel
            ' Saves through a context built from the caller's user and IP, the same way
            ' ColocaSituacaoNaoFrequenta does.
            mat.Save(UtilService.BuildBySubSonic(user, ip, 50))


        End Sub
    End Class
End Namespace
