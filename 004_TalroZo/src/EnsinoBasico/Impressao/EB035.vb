' Produces the absence listing for one student enrolment as a flat table of name, date, subject,
' absence letter, type id, time slots, period and process number. Both Listar and ListarSemestres
' read dated absences by joining the enrolment's lines through to the subject. For levels 14 to 16
' they also append the absences reported by FaltasENotasMTController. Both then default empty
' periods to 0 and assign each absence without a period to one by its date. Listar uses three date
' ranges supplied by the caller and also turns per-period absence counts into undated rows.
' ListarSemestres takes its ranges from the class's main semester evaluation moments.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico.Impressao
    Public Class EB035

        ''' <summary>
        ''' lDatas must hold at least six dates, as the start and end of periods 1, 2 and 3. Its
        ''' first date also sets the year used to load the student and to build the controller.
        ''' </summary>
        Public Function Listar(pkMatricula As Integer, pkTurma As Integer, lDatas As List(Of DateTime), comHoraInicio As Boolean) As DataTable

            Dim dt As New DataTable
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Data", GetType(DateTime))
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Faltas", GetType(String))
            dt.Columns.Add("IDFalta", GetType(Integer))
            dt.Columns.Add("Tempos", GetType(String))
            dt.Columns.Add("Periodo", GetType(String))
            dt.Columns.Add("NumProcesso", GetType(Integer))
            dt.AcceptChanges()

            Dim mat = New DALENSINOBASICO.Matricula(pkMatricula)


            Dim dadosAluno = New GLOBAL_.Entidade()
            dadosAluno.LoadAluno(mat.Fk_Aluno, lDatas(0).Year)

            ' 1ºPeriodo
            Dim P1_Inicio As DateTime = lDatas(0)
            Dim P1_Fim As DateTime = lDatas(1)

            ' 2º Periodo
            Dim P2_Inicio As DateTime = lDatas(2)
            Dim P2_Fim As DateTime = lDatas(3)

            ' 3º Periodo
            Dim P3_Inicio As DateTime = lDatas(4)
            Dim P3_Fim As DateTime = lDatas(5)

            ' Absences are returned newest first, ordered by date and then start time, both
            ' descending.
            Dim dt1 As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " AS Data",
                                                      DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " AS IDFalta",
                                                      DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS Disciplina",
                                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " AS HoraInicio",
                                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " HoraTermo") _
                                              .From(DALENSINOBASICO.MatriculaFaltum.Schema) _
                                              .InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn) _
                                              .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                              .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                              .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                              .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                              .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                                              .OrderDesc(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta) _
                                              .OrderDesc(DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio) _
                                              .ExecuteDataSet().Tables(0)

            ' For levels 14, 15 and 16, the controller's absences are appended using the same five
            ' columns as the query, in the same order.
            If (mat.Fk_Nivel.IsIn(14, 15, 16)) Then
                Dim fenMt = New FaltasENotasMTController(pkMatricula, lDatas(0).Year, pkTurma)
                For Each disc In fenMt.GetDadosDisciplina()
                    For Each f In disc.ListaFaltas
                        dt1.Rows.Add(f.Data, f.IdTipo, disc.Disciplina, f.Inicio, f.Fim)
                    Next
                Next
            End If

            ' Per-subject totals that are stored as counts per period rather than as dated rows.
            Dim dt2 As DataTable = DALENSINOBASICO.DB.Select(
                DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS Disciplina",
                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " AS FI1P",
                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " AS FI2P",
                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " AS FI3P",
                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " AS FJ1P",
                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " AS FJ2P",
                DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " AS FJ3P") _
                .From(DALENSINOBASICO.AdicaoCurriculoAluno.Schema) _
                .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn) _
                .Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .ExecuteDataSet.Tables(0)
            dt1 = GLOBAL_.UtilService.SetValueToCellsOn(dt1, "", "Periodo # 0") ' Set periodos vazios a 0
            ' Each count becomes that many rows. For example, FI2P = 3 adds three rows of type 1
            ' with period 2, and FJ1P = 2 adds two rows of type 4 with period 1. A missing value
            ' reads as 0 and adds none.
            For Each row As DataRow In dt2.Rows
                For i As Integer = 1 To 3
                    Dim FI As Integer = row.Try("FI" & i & "P", 0)
                    For j As Integer = 1 To FI
                        ' P1_Inicio only fills the date column. These rows carry a non-zero
                        ' period, so the loop below replaces their date with the 1900 marker and
                        ' they print undated.
                        dt1.Rows.Add(P1_Inicio, 1, CStr(row("Disciplina")), DBNull.Value, DBNull.Value, i)
                    Next

                    Dim FJ As Integer = row.Try("FJ" & i & "P", 0)
                    For j As Integer = 1 To FJ
                        dt1.Rows.Add(P1_Inicio, 4, CStr(row("Disciplina")), DBNull.Value, DBNull.Value, i)
                    Next

                Next

            Next


            dt1.AcceptChanges()

            ' Rows without a subject are listed under <Todas>.
            dt1 = GLOBAL_.UtilService.SetValueToCellsOn(dt1, "Disciplina IS NULL", "Disciplina # <Todas>")

            ' Tipos de Falta
            Dim TipoFaltasHash As Dictionary(Of Integer, DALMISI.TipoFaltum) = UtilService.HashTipoFalta(dt1.Distinct("IDFalta"))


            Dim utilSvc = New GLOBAL_.UtilService()

            ' Used only when comHoraInicio is False, to turn start and end times into the class's
            ' time slots.
            Dim tlService = New TempoLectivoService(pkTurma)

            For Each row As DataRow In dt1.Rows

                Dim IDFalta As Integer = CInt(row("IDFalta"))
                ' The type is looked up in the table built from dt1's distinct IDFalta values.
                Dim Falta As DALMISI.TipoFaltum = TipoFaltasHash(IDFalta)

                ' The date 1900-01-01 marks "no date". The output writes DBNull whenever the year
                ' is not after 1900.
                Dim dataFalta = row.Try("Data", New DateTime(1900, 1, 1))
                Dim periodo As Integer = CInt(row("Periodo"))

                ' Period 0 means not yet assigned. The ranges are checked in the order 1, 2, 3 and
                ' the first one containing the date wins. A date outside all three keeps 0.
                If periodo = 0 Then
                    Select Case True
                        Case utilSvc.DataEntreLimites(dataFalta, P1_Inicio, P1_Fim)
                            periodo = 1
                        Case utilSvc.DataEntreLimites(dataFalta, P2_Inicio, P2_Fim)
                            periodo = 2
                        Case utilSvc.DataEntreLimites(dataFalta, P3_Inicio, P3_Fim)
                            periodo = 3
                    End Select
                Else
                    ' Rows that already carry a period are shown without a date.
                    dataFalta = New DateTime(1900, 1, 1)
                End If

                ' A missing time reads as "n/a", so a row with neither time shows "n/a - n/a".
                Dim horaInicio = row.Try("HoraInicio", "n/a")
                Dim horaTermo = row.Try("HoraTermo", "n/a")
                Dim tempos = horaInicio & " - " & horaTermo
                If Not comHoraInicio Then
                    tempos = tlService.DaTempo(pkTurma, horaInicio, horaTermo)
                End If


                ' Dated rows get the date formatted by To_ddmmyyyy_ZeroPadded, and undated rows
                ' get DBNull. The absence letter is wrapped in parentheses, as in "(X)".
                dt.Rows.Add(dadosAluno.Nome, If(dataFalta.Year > 1900, CObj(dataFalta.To_ddmmyyyy_ZeroPadded()), DBNull.Value), row("Disciplina"), "(" & Falta.Letra & ")", IDFalta, tempos, periodo, dadosAluno.Processo)
            Next

            dt.AcceptChanges()

            ' Re-sorts by Data only when count rows were added, because those rows were appended
            ' after the query's own date ordering.
            If dt2.Rows.Count > 0 Then dt = GLOBAL_.UtilService.SortDT(Of DateTime)(dt, "Data", False)

            Return dt
        End Function

        ''' <summary>
        ''' Same listing as Listar, with two differences. The year comes from the class rather than
        ''' from a date list. The periods are the class's main semester evaluation moments, and no
        ''' count-based rows are added.
        ''' </summary>
        Public Function ListarSemestres(pkMatricula As Integer, pkTurma As Integer, comHoraInicio As Boolean) As DataTable

            Dim dt As New DataTable
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Data", GetType(DateTime))
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Faltas", GetType(String))
            dt.Columns.Add("IDFalta", GetType(Integer))
            dt.Columns.Add("Tempos", GetType(String))
            dt.Columns.Add("Periodo", GetType(String))
            dt.Columns.Add("NumProcesso", GetType(Integer))
            dt.AcceptChanges()

            Dim mat = New DALENSINOBASICO.Matricula(pkMatricula)
            Dim turma = New DALENSINOBASICO.Turma(pkTurma)


            Dim dadosAluno = New GLOBAL_.Entidade()
            dadosAluno.LoadAluno(mat.Fk_Aluno, turma.AnoLectivo)

            ' Each moment supplies a date range and the short name shown as the period.
            Dim listaMomentos = Semestres.MomentosAvaliacaoHelper.GetAllMomentosPrincipais(pkTurma, MilaLia.Core.[Shared].AppItem.um_Semestre)

            Dim dt1 As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " AS Data",
                                                      DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " AS IDFalta",
                                                      DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS Disciplina",
                                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " AS HoraInicio",
                                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & " HoraTermo") _
                                              .From(DALENSINOBASICO.MatriculaFaltum.Schema) _
                                              .InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn) _
                                              .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                              .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                              .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                              .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                              .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                                              .OrderDesc(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta) _
                                              .OrderDesc(DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio) _
                                              .ExecuteDataSet().Tables(0)

            If (mat.Fk_Nivel.IsIn(14, 15, 16)) Then
                Dim fenMt = New FaltasENotasMTController(pkMatricula, turma.AnoLectivo, pkTurma)
                For Each disc In fenMt.GetDadosDisciplina()
                    For Each f In disc.ListaFaltas
                        dt1.Rows.Add(f.Data, f.IdTipo, disc.Disciplina, f.Inicio, f.Fim)
                    Next
                Next
            End If

            ' Set periodos vazios a 0
            dt1 = GLOBAL_.UtilService.SetValueToCellsOn(dt1, "", "Periodo # 0")
            dt1.AcceptChanges()

            dt1 = GLOBAL_.UtilService.SetValueToCellsOn(dt1, "Disciplina IS NULL", "Disciplina # <Todas>")

            ' Tipos de Falta
            Dim TipoFaltasHash As Dictionary(Of Integer, DALMISI.TipoFaltum) = UtilService.HashTipoFalta(dt1.Distinct("IDFalta"))


            Dim utilSvc = New GLOBAL_.UtilService()

            Dim tlService = New TempoLectivoService(pkTurma)

            For Each row As DataRow In dt1.Rows

                Dim IDFalta As Integer = CInt(row("IDFalta"))
                Dim Falta As DALMISI.TipoFaltum = TipoFaltasHash(IDFalta)

                Dim dataFalta = row.Try("Data", New DateTime(1900, 1, 1))
                ' Here the period is text, so a matched absence shows the moment's short name
                ' instead of a number.
                Dim periodo As String = row.Try("Periodo", "0")

                If periodo = "0" Then

                    ' Every moment is tested and the loop never exits early, so when ranges
                    ' overlap the last matching moment wins. A date that falls in no range keeps
                    ' "0".
                    For Each m In listaMomentos
                        If utilSvc.DataEntreLimites(dataFalta, m.Inicio, m.Fim) Then
                            periodo = m.DesignacaoCurta
                        End If
                    Next

                Else
                    ' A row that arrives with a period is shown without a date.
                    dataFalta = New DateTime(1900, 1, 1)
                End If

                Dim horaInicio = row.Try("HoraInicio", "n/a")
                Dim horaTermo = row.Try("HoraTermo", "n/a")
                Dim tempos = horaInicio & " - " & horaTermo
                If Not comHoraInicio Then
                    tempos = tlService.DaTempo(pkTurma, horaInicio, horaTermo)
                End If

                ' The row layout is identical to Listar's, so both methods return tables with the
                ' same columns.
                dt.Rows.Add(dadosAluno.Nome, If(dataFalta.Year > 1900, CObj(dataFalta.To_ddmmyyyy_ZeroPadded()), DBNull.Value), row("Disciplina"), "(" & Falta.Letra & ")", IDFalta, tempos, periodo, dadosAluno.Processo)
            Next

            dt.AcceptChanges()

            Return dt
        End Function

    End Class

End Namespace
