' Computes absence totals for enrolments and reads per-offer absence limits, one lesson slot's
' absences and the absence-type labels, using SubSonic queries and a few SQL strings over the
' basic-education schema. Both summing methods read absence rows joined from LinhaMatricula
' through OfertaTurno to OfertaCurricular. They split those rows per enrolment, or per student,
' and count or time them by type. When the class's ConfigTurmaSumario sets
' RecuperacaoFaltasContaParaLimites, they subtract recovered absences obtained from the CEF or
' Vocacional EstatutoAlunoService. The limit methods read MaximoFaltas, or a tenth of the weekly
' load, per curricular offer of a class, and the daily method maps students to absence-type
' letters.
Option Explicit On

Imports InovarDal.DataStructRegular
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Types
Imports MilaLia.Core.VB
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace EnsinoBasico
Partial Public Class FaltasService

    ''' <summary>
    ''' Returns, per enrolment, the number of absence records of types 1, 3 and 4 less recovered
    ''' absences. One query loads the rows for all enrolments, and each enrolment's subset is then
    ''' filtered in memory; an enrolment with no rows still gets an entry of 0.
    ''' </summary>
    Public Function DaSomaFaltasInjustificadaJustificadasDisciplinarAlunos(pksMatriculas As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim outBdReturn As New Dictionary(Of Integer, Integer)
        ' The joins add FK_MatrizCurricular so recoveries can be looked up per curricular matrix;
        ' the aliases given in Select are the column names the in-memory filters below rely on.
        Using dtSomaFaltas As DataTable = GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta + " Fk_TipoFalta",
                                                             GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula + " Fk_Matricula",
                                                             GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular + " FK_MatrizCurricular"
                                                        ).From(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Schema).InnerJoin(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn).InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).Where(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).In(pksMatriculas).And(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta).In(New Object() {1, 3, 4}).ExecuteDataSet().Tables(0)
            ' The services are created once and reused for every enrolment in the loop.
            Dim EstatutoAlunoService As New EstatutoAlunoService
            Dim EstatutoAlunoServiceV As New Vocacional.EstatutoAlunoService
            Dim TurmaService As New TurmaServiceNovoLayout
            Dim DadosExtraTurmaService As New DadosExtraTurmaService

            For Each pkMatricula As Integer In pksMatriculas
                ' The configuration is read from the enrolment's own Fk_Turma, so enrolments of
                ' different classes in the same call can follow different recovery rules.
                Dim ConfigTurma As ConfigTurmaSumario = DadosExtraTurmaService.Get(Of ConfigTurmaSumario)(New GalmelioDal.DALENSINOBASICO.Matricula(pkMatricula).Fk_Turma)
                Dim dtSomaFaltasAluno = dtSomaFaltas.SelectToDT(String.Format("Fk_Matricula = {0}", pkMatricula))

                ' These are row counts, one per absence record, not hours.
                Dim TotalInjustificadas = dtSomaFaltasAluno.Select("Fk_TipoFalta = 1").Length
                Dim TotalDisciplinar = dtSomaFaltasAluno.Select("Fk_TipoFalta = 3").Length
                Dim TotalJustificadas = dtSomaFaltasAluno.Select("Fk_TipoFalta = 4").Length


                '# Deve calcular as horas de recuperação?
                If ConfigTurma.RecuperacaoFaltasContaParaLimites Then
                    ' When both CEF and Vocacional flags are set, only the CEF branch below runs
                    ' because of the ElseIf.
                    Dim niveis = TurmaService.VerificaNivelPelaMatricula(pkMatricula)
                    ' Apanha o total de horas de recuperação
                    For Each R As DataRow In New DataView(dtSomaFaltasAluno).ToTable(True, "FK_MatrizCurricular", "Fk_TipoFalta").Rows
                        ' The loop walks distinct (matrix, type) pairs, so each matrix's recovery
                        ' is subtracted at most once per type: rows (7,1), (7,1), (7,4) give pairs
                        ' (7,1) and (7,4), hence one injustified and one justified deduction for
                        ' matrix 7. Type 3 pairs match no branch and subtract nothing.
                        Dim PK_MatrizCurricular As Integer = DataRows.Try(R, "FK_MatrizCurricular", 0)
                        Dim Fk_TipoFalta As Integer = DataRows.Try(Of Integer)(R, "Fk_TipoFalta", 0)

                        If niveis(NivelEnsino.CEF) Then
                            '# Remove só das injust
                            If Fk_TipoFalta = 1 Then
                                ' CEF recoveries are computed per matrix with the class's
                                ' MinutosTempoLectivo.
                                TotalInjustificadas -= EstatutoAlunoService.DaTotalFaltasRecuperaInjustificadas(pkMatricula, PK_MatrizCurricular, ConfigTurma.MinutosTempoLectivo)
                            ElseIf Fk_TipoFalta = 4 Then
                                '# Remove só das justificadas
                                TotalJustificadas -= EstatutoAlunoService.DaTotalFaltasRecuperaJustificadas(pkMatricula, PK_MatrizCurricular, ConfigTurma.MinutosTempoLectivo)
                            End If
                        ElseIf niveis(NivelEnsino.Vocacional) Then

                            ' Vocacional recoveries come as per-module records summed for the
                            ' matrix; the same list is fetched again when the pair has type 4.
                            If Fk_TipoFalta = 1 Then
                                '# total de faltas recuperadas injustificadas por módulo
                                TotalInjustificadas -= EstatutoAlunoServiceV.ListarRecuperacaoFaltasPorModulo(pkMatricula, PK_MatrizCurricular).Sum(Function(x) x.FaltasInjustificadas)

                            ElseIf Fk_TipoFalta = 4 Then
                                '# total de faltas justificadas recuperadas por módulo
                                TotalJustificadas -= EstatutoAlunoServiceV.ListarRecuperacaoFaltasPorModulo(pkMatricula, PK_MatrizCurricular).Sum(Function(x) x.FaltasJustificadas)

                            End If
                        End If
                    Next
                End If

                ' Disciplinary absences are added exactly as counted; no recovery is ever deducted
                ' from them.
                outBdReturn(pkMatricula) = TotalInjustificadas + TotalJustificadas + TotalDisciplinar
            Next
        End Using
        Return outBdReturn
    End Function

    ''' <summary>
    ''' Faz a contagem de faltas injustificadas e disciplinares, descontando as injustificadas recuperadas
    ''' </summary>
    ''' <remarks>Feito para evitar N+1</remarks>
    Public Function DaSomaFaltasInjustificadaDisciplinarAlunos(pksMatriculas As List(Of Integer),
                                                             lIdTurma As List(Of Integer), contagemPorHoras As Boolean) As Dictionary(Of Integer, Double)


        ' Values are hours rounded to two decimals or absence counts, depending on
        ' contagemPorHoras.
        Dim outBdReturn As New Dictionary(Of Integer, Double)

        Dim TurmaService As New TurmaServiceNovoLayout
        Dim DadosExtraTurmaService As New DadosExtraTurmaService
        ' Configurations for all classes come from one call; a class absent from the result falls
        ' back to a new default ConfigTurmaSumario in the loop.
        Dim DicConfigTurma = DadosExtraTurmaService.GetMany(Of ConfigTurmaSumario)(lIdTurma)

        ' Each class pass writes a value only for the enrolments of that class. An enrolment whose
        ' class is not in lIdTurma ends with the value from the last class in lIdTurma.
        Dim TurmaDaMatricula As New Dictionary(Of Integer, Integer)
        ' Each enrolment's class is read once here so every class pass can decide which enrolments
        ' it owns without reloading them.
        For Each pkMat As Integer In pksMatriculas
            TurmaDaMatricula(pkMat) = New GalmelioDal.DALENSINOBASICO.Matricula(pkMat).Fk_Turma
        Next
        ' The query is rebuilt and run once per class because the course, level and configuration
        ' differ per class, yet it always filters on the whole pksMatriculas list.
        For Each pkTurma In lIdTurma
            Dim contagemPorMatriculasSimilares As Boolean
            Dim ConfigTurma = Dictionaries.Try(DicConfigTurma, pkTurma, New ConfigTurmaSumario)
            Dim Curso = (New CurriculosService).DaCursoDaTurma(pkTurma)

            'Injustificada, disciplinar
            '# Query para sumar as faltas consoante um filtro
            Dim queryBdSomaFaltas = GalmelioDal.DALENSINOBASICO.DB.Select(
                      GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta + " Pk_MatriculaFalta",
                      GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta + " Fk_TipoFalta",
                      GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio,
                      GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo,
                      GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula + " Fk_Matricula",
                      GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno + " FK_Aluno",
                      GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular + " FK_MatrizCurricular"
                ).From(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Schema _
                      ).InnerJoin(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn
                      ).InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn
                      ).InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn
                      ).InnerJoin(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn
                      ).InnerJoin(GalmelioDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn)

            ' The filters are appended as text to the built statement; absences of rows whose
            ' Fk_SituacaoMatricula is 5 are left out.
            Dim sqlStr = queryBdSomaFaltas.BuildSqlStatement
            'Só contabiliza faltas injustificadas e disciplinares
            sqlStr &= " Where " & GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " In (1, 3) " &
                 " And " & GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5 "

            '# Vê o tipo de ensino
            Dim NivelId = TurmaService.VerificaNivel(Curso.FK_NivelEnsino)
            ' This mode applies only to CEF or Vocacional courses whose class configuration sets
            ' CalcularFaltasCEFPorCurso; it then totals a student's absences across every
            ' enrolment in the class's course rather than only the given enrolment.
            contagemPorMatriculasSimilares = (NivelId(NivelEnsino.CEF) OrElse NivelId(NivelEnsino.Vocacional)) AndAlso ConfigTurma.CalcularFaltasCEFPorCurso
            Dim matriculaIdentAluno As New Dictionary(Of Integer, Integer)
            If contagemPorMatriculasSimilares = True Then
                ' The student ids of all enrolments in pksMatriculas go into the IN list, and
                ' @PK_Curso narrows the rows to the current class's course.
                matriculaIdentAluno = MatriculaService.GetDictionaryIdMatriculaIdAluno(pksMatriculas)
                Dim idents = matriculaIdentAluno.Values.ToList()
                sqlStr &= " And " & GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(idents, "") &
                          " And " & GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso & " = @PK_Curso "
            Else
                ' In this mode matriculaIdentAluno stays empty, so pkIdentAluno below is 0 for
                ' every enrolment.
                sqlStr &= " And " & GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(pksMatriculas, "")
            End If


            ' Grouping on every selected column collapses duplicate rows the joins could yield, so
            ' each absence record is counted once.
            sqlStr &= " group by " & GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta & ", " & GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & ", " & GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & ", " & GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo & ", " & GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & ", " & GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno & ", " & GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular
            ' PK_Curso is always bound, even when the SQL text does not reference it.
            Dim dtSomaFaltas As DataTable = SQL.Q(2, sqlStr, SQL.Parameter("PK_Curso", Curso.PK_Curso))
            '# Calcula duração entre datas
            Dim LinhasCalc = (From r As DataRow In dtSomaFaltas.Rows
                              Let Duracao = TalroZo.GLOBAL_.UtilService.CalculaDiferencaEntreHoras(DataRows.Try(Of String)(r, GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio, "00:00"), DataRows.Try(Of String)(r, GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo, "00:00"))
                              Select Pk_MatriculaFalta = DataRows.Try(r, "Pk_MatriculaFalta", 0),
                                     Fk_TipoFalta = DataRows.Try(r, "Fk_TipoFalta", 0),
                                     Fk_Matricula = DataRows.Try(r, "Fk_Matricula", 0),
                                     FK_Aluno = DataRows.Try(r, "FK_Aluno", 0),
                                     FK_MatrizCurricular = DataRows.Try(r, "FK_MatrizCurricular", 0),
                                     Duracao).ToList()

            ' The lookup key matches the one used when reading it back: student in course mode,
            ' enrolment otherwise. An ILookup returns an empty sequence for a missing key, so an
            ' enrolment without absences needs no special case.
            Dim DictFaltasPorMatriculas = LinhasCalc.ToLookup(Function(x) If(contagemPorMatriculasSimilares, x.FK_Aluno, x.Fk_Matricula))

            Dim EstatutoAlunoService As New EstatutoAlunoService
            Dim EstatutoAlunoServiceV As New Vocacional.EstatutoAlunoService
            For Each pkMatricula As Integer In pksMatriculas
                Dim _pkMatricula As Integer = pkMatricula
                ' An enrolment belonging to another listed class is left to that class's pass.
                If lIdTurma.Contains(TurmaDaMatricula(_pkMatricula)) AndAlso TurmaDaMatricula(_pkMatricula) <> pkTurma Then Continue For

                Dim pkIdentAluno As Integer = Dictionaries.Try(matriculaIdentAluno, _pkMatricula, 0)

                Dim faltas = DictFaltasPorMatriculas(If(contagemPorMatriculasSimilares, pkIdentAluno, _pkMatricula))

                ' The TimeSpans accumulate durations for hour mode and the Doubles hold counts for
                ' count mode; TotalJUstificadasNum counts the disciplinary (type 3) absences.
                Dim totaIInjustificadas As New TimeSpan
                Dim TotalDisciplinar As New TimeSpan
                Dim TotalInjustificadas As Double = 0
                Dim TotalJUstificadasNum As Double = 0

                Dim TotalFaltasRecuperadasI As Double = 0
                Dim TotalHorasFaltasrecuperadasI As New TimeSpan


                If faltas.Any Then

                    ' The type filter repeats the SQL condition, so any other type reaching here
                    ' would be ignored.
                    For Each falta In faltas.Where(Function(x) x.Fk_TipoFalta.IsIn({1, 3}))
                        Select Case falta.Fk_TipoFalta
                            Case 1
                                totaIInjustificadas += falta.Duracao
                                TotalInjustificadas += 1
                            Case 3
                                TotalDisciplinar += falta.Duracao
                                TotalJUstificadasNum += 1
                        End Select
                    Next

                    ' Recoveries are deducted only for CEF or Vocacional classes whose
                    ' configuration enables them; other levels keep the raw totals.
                    If NivelId(NivelEnsino.CEF) OrElse NivelId(NivelEnsino.Vocacional) Then
                        If ConfigTurma.RecuperacaoFaltasContaParaLimites Then
                            ' Recoveries are requested once per distinct matrix with at least one
                            ' injustified absence; matrices with only disciplinary absences get no
                            ' deduction.
                            For Each matrizFaltasCurricular In faltas.Where(Function(f) f.Fk_TipoFalta = 1).Select(Function(f) f.FK_MatrizCurricular).Distinct()
                                If NivelId(NivelEnsino.CEF) Then
                                    ' Both the recovered count TotalFI and the recovered hours
                                    ' TotalHorasFI are accumulated, so either result mode can use
                                    ' them.
                                    Dim TotalFalta As TotalFaltasRecuperadas = EstatutoAlunoService.DaTotalFaltasRecuperadas(contagemPorMatriculasSimilares, pkIdentAluno, matrizFaltasCurricular, _pkMatricula)
                                    TotalFaltasRecuperadasI += TotalFalta.TotalFI
                                    TotalHorasFaltasrecuperadasI += TotalFalta.TotalHorasFI
                                ElseIf NivelId(NivelEnsino.Vocacional) Then
                                    ' Vocacional recoveries are always looked up by enrolment,
                                    ' even when counting by course.
                                    For Each falta As EnsinoBasico.Vocacional.EstatutoAlunoService.RecuperacaoFalta In EstatutoAlunoServiceV.ListarRecuperacaoFaltasPorModulo(_pkMatricula, matrizFaltasCurricular)
                                        '# total de faltas recuperadas injustificadas por módulo
                                        TotalFaltasRecuperadasI += falta.FaltasInjustificadas
                                        ' HorasFaltasInjustificadas is a number of hours turned
                                        ' into a TimeSpan so it can be subtracted from the
                                        ' injustified durations.
                                        TotalHorasFaltasrecuperadasI += TimeSpan.FromHours(falta.HorasFaltasInjustificadas)
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If

                ' Only the injustified remainder is floored at zero, so recoveries that exceed
                ' injustified absences never eat into disciplinary ones.
                Dim naoNegativo As Func(Of Double, Double) = Function(val) If(val < 0, 0, val)
                ' Hour mode: 3h injustified, 4h recovered and 1.5h disciplinary give max(0, -1) +
                ' 1.5 = 1.5. Count mode: 5 injustified, 2 recovered and 1 disciplinary give 3 + 1
                ' = 4.
                outBdReturn(_pkMatricula) = If(contagemPorHoras,
                                        Math.Round(naoNegativo(totaIInjustificadas.TotalHours - TotalHorasFaltasrecuperadasI.TotalHours) + TotalDisciplinar.TotalHours, 2),
                                        naoNegativo(TotalInjustificadas - TotalFaltasRecuperadasI) + TotalJUstificadasNum)

            Next

        Next

        Return outBdReturn
    End Function


    ''' <summary>
    ''' Sums MaximoFaltas over the class's curricular offers that have at least one active teacher
    ''' (Activo not 0); the Distinct collapses the repeated offer ids produced when an offer has
    ''' several turnos or teachers before they feed the IN list of the SUM query.
    ''' </summary>
    Public Function Get_TotalMaxFaltasDisciplinasComProfs(pkTurma As Integer) As Integer
        '# Apanha as disciplinas que têm professores atribuídos
        Dim dtDisciplinas = (GalmelioDal.DALENSINOBASICO.DB.Select(
                          GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular
                        ).From(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Schema
                        ).InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn
                        ).InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn
                       ).Where(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).And(GalmelioDal.DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)
                    ).Distinct(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular
                    )

        '# Oferta Curricular > Total de faltas
        Dim TotalMaxFaltas As Integer = GalmelioDal.DALENSINOBASICO.DB.Select("SUM(" & GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.MaximoFaltas & ")"
                                                    ).From(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Schema
                                                    ).Where(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular).In(dtDisciplinas).ExecuteScalar(Of Integer)()

        Return TotalMaxFaltas
    End Function

    ''' <summary>
    ''' Maps each curricular offer of the class to its absence limit. With FaltasPorAnoLetivo the
    ''' limit is a tenth of CargaHorariaSemanal, rounded by SQL to two decimals, so a weekly load of
    ''' 25 gives 2.5; otherwise it is the stored MaximoFaltas.
    ''' </summary>
    Public Function Get_MaximoFaltasOferta(pkTurma As Integer, FaltasPorAnoLetivo As Boolean) As Dictionary(Of Integer, Double)
        ' Both branches select the offer id first and the limit second, the shape ToDictionary(Of
        ' Integer, Double) receives.
        If FaltasPorAnoLetivo Then
            '# Máximo de faltas por oferta: 10% da carga horária semanal
            Dim dtDisciplinas = (GalmelioDal.DALENSINOBASICO.DB.Select(
                          GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular,
                          " ROUND(" & GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.CargaHorariaSemanal & " * 0.1, 2) AS MaximoFaltas "
                        ).From(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Schema
                       ).Where(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma
                    ).ExecuteDataSet.Tables(0)).ToDictionary(Of Integer, Double)
            Return dtDisciplinas
        Else
            '# Máximo de faltas definido em cada oferta
            Dim dtDisciplinas = (GalmelioDal.DALENSINOBASICO.DB.Select(
                          GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular,
                          GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.MaximoFaltas
                        ).From(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Schema
                       ).Where(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma
                    ).ExecuteDataSet.Tables(0)).ToDictionary(Of Integer, Double)
            Return dtDisciplinas
        End If
    End Function

    ''' <summary>
    ''' Returns the absence-type letter of each student absent in one lesson slot, identified by
    ''' date, start time, class and discipline. The key is the student's order number in the class,
    ''' or NumeroProcesso when config_processo is set.
    ''' </summary>
    Public Function Get_FaltasDoDiaTempoLectivo(dia As Date, pkTurma As Integer, pkDisciplina As Integer, config_processo As Boolean, horaInicio As String) As Dictionary(Of Integer, String)
        Dim Ret As New Dictionary(Of Integer, String)
        Dim UtilServiceGlobal As New TalroZo.GLOBAL_.UtilService
        ' DISTINCT collapses a student's identical rows from several LinhaMatricula records but
        ' keeps one row per absence type.
        Dim strSql As String = GalmelioDal.DALENSINOBASICO.DB.Select(
           "DISTINCT " & GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno",
           GalmelioDal.DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma & " NumeroOrdemTurma",
           GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta"
        ).From(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Schema _
        ).InnerJoin(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn _
        ).InnerJoin(GalmelioDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn _
        ).InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn _
        ).InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn _
        ).InnerJoin(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn
        ).BuildSqlStatement & " WHERE " & GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " = CONVERT(DATETIME, @dia, 105) AND " & GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & " = @horaInicio AND " & GalmelioDal.DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina"

        ' The date is sent as a dd-MM-yyyy string and parsed with SQL Server style 105, which
        ' reads day-month-year; horaInicio is compared by equality with the stored HoraInicio.
        Using dt = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql,
                         SQL.Parameter("dia", UtilServiceGlobal.CDateddMMyyyy(dia)),
                         SQL.Parameter("horaInicio", horaInicio),
                         SQL.Parameter("pkTurma", pkTurma),
                         SQL.Parameter("pkDisciplina", pkDisciplina))
            Dim DictAlunos As New Dictionary(Of Integer, GalmelioDal.DALIDENT.IdentAluno)
            ' Absence types are resolved once for all distinct types in the result, giving the
            ' letter for each type id.
            Dim DictFaltas = UtilService.HashTipoFalta(dt.Distinct("Fk_TipoFalta"))

            If config_processo Then
                ' Student identities are loaded in one call for all distinct students, and only
                ' when process numbers are needed.
                DictAlunos = UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))
            End If
            For Each r As DataRow In dt.Rows
                Dim numOrd As Integer = r("NumeroOrdemTurma")
                If config_processo Then
                    numOrd = DictAlunos(DataRows.Try(r, "Fk_Aluno", 0)).NumeroProcesso
                End If

                ' If a student has rows with two absence types, the later row overwrites the
                ' earlier one under the same key.
                Ret(numOrd) = DictFaltas(DataRows.Try(r, "Fk_TipoFalta", 0)).Letra
            Next
        End Using
        Return Ret
    End Function

    ''' <summary>
    ''' Maps every absence type id to "Descricao (Letra)", built by concatenation in SQL, so a
    ''' description "Falta" with letter "F" becomes "Falta (F)".
    ''' </summary>
    Public Function DaListaTiposFalta() As Dictionary(Of Integer, String)

        Using dt As DataTable = GalmelioDal.DALMISI.DB.Select(GalmelioDal.DALMISI.TipoFaltum.Columns.Pk_TipoFalta + " PK", GalmelioDal.DALMISI.TipoFaltum.Columns.Descricao + " + ' (' + " + GalmelioDal.DALMISI.TipoFaltum.Columns.Letra + " + ')' Value"
                            ).From(GalmelioDal.DALMISI.TipoFaltum.Schema).ExecuteDataSet.Tables(0)
            Return dt.ToDictionary("PK", "Value")
        End Using

    End Function

End Class
End Namespace
