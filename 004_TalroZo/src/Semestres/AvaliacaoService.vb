' Builds per-period absence totals for the students of one class, as part of the AvaliacaoService
' class. All absence records between the earliest period start and the latest period end are
' loaded once, then sliced in memory for each period. Classes flagged by UtilService as tracked
' per discipline get one total per student and discipline, kept only for dates in each student's
' enrolment range. Other classes get one total per student, with discipline and option group set
' to 0. The cumulative mode comes from the school configuration together with the totaisAcumulados
' argument.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports i9.relatorios.consulta
Imports i9.Services
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Namespace Semestres
Partial Public Class AvaliacaoService

    ''' <summary>
    ''' Returns one TotaisFaltasFinal per period, student and (where relevant) discipline that has
    ''' at least one record in the period window. A student with no records in a period gets no
    ''' entry.
    ''' </summary>
    Private Shared Function GetFaltasTurmaPorPeriodo(pkTurma As Integer,
                                                 idMatricula As Integer?,
                                                 idDisciplina As Integer?,
                                                 periodos As List(Of OrganizacaoPeriodo),
                                                 incluirFaltasMT As Boolean,
                                                 totaisAcumulados As Boolean,
                                                 Optional ignorarLimiteDatas As Boolean = False) As List(Of TotaisFaltasFinal)

        Dim totaisFaltas As New List(Of TotaisFaltasFinal)
        Dim utilService As New EnsinoBasico.UtilService
        Dim faltaService As New EnsinoBasico.FaltasServiceNovoLayout()
        Dim professorService As New EnsinoBasico.ProfessorService()
        Dim turmaService As New EnsinoBasico.TurmaServiceNovoLayout()

        Dim turma As New Turma(pkTurma)
        Dim niveisEnsino = turmaService.VerificaNivelPeloAno(turma.Fk_Ano)

        ' Configuration is read for the school whose key is 1.
        Dim configuracao = New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

        ' When true, every period window starts at the earliest period start, so each total is
        ' cumulative. Example: periods Jan–Mar and Apr–Jun give windows Jan–Mar and Jan–Jun.
        Dim totalAuluasFaltasPorPeriodo = totaisAcumulados AndAlso Not configuracao.TotalAulasFaltasPorPeriodo

        ' fimLimitePeriodo holds the earliest start and inicioLimitePeriodo the latest end. These
        ' bounds are used for both the date-range lookup and the single fetch below.
        Dim fimLimitePeriodo = periodos.Min(Function(x) x.Inicio)
        Dim inicioLimitePeriodo = periodos.Max(Function(x) x.Fim)

        ' Per-enrolment list of valid dates, used to drop records outside a student's enrolment in
        ' the per-discipline branch.
        Dim datasAlunos = New PDAsService().SchoolYearStudentsRangeByDates(pkTurma, {fimLimitePeriodo, inicioLimitePeriodo}.ToList(), ignorarLimiteDatas)

        Dim isTurmaPorDisciplina = utilService.VerificaSePDAsPorDisciplina(pkTurma)
        Dim lstIntegradasMatriculas = New List(Of Integer)

        If isTurmaPorDisciplina Then

            Dim totaisFaltasTotal = GetTotaisFaltas(pkTurma, fimLimitePeriodo, inicioLimitePeriodo, idMatricula, idDisciplina, False)

            For Each periodo In periodos

                Dim totalFaltasPeriodo As New List(Of TotaisFaltasFinal)

                ' The window end is always the period's own end. Only the start changes in
                ' cumulative mode.
                Dim inicioPeriodo = If(totalAuluasFaltasPorPeriodo, fimLimitePeriodo, periodo.Inicio)
                Dim fimPeriodo = periodo.Fim

                Dim totaisFaltasAluno = totaisFaltasTotal.Where(Function(x) x.Data >= inicioPeriodo AndAlso x.Data <= fimPeriodo)

                For Each totalAlunoDisciplina In totaisFaltasAluno.GroupBy(Function(x) x.IdMatricula)

                    Dim idMatricula1 = totalAlunoDisciplina.First().IdMatricula
                    ' A student with no date entry is skipped, so no totals are produced for them
                    ' in this period.
                    Dim datasMatricula As List(Of DateTime) = datasAlunos.Try(idMatricula1, Nothing)
                    If datasMatricula Is Nothing Then Continue For

                    ' Exact date match, so a record's Data must equal one of the listed dates to
                    ' count.
                    Dim totaisFaltasAlunoDisciplina = totalAlunoDisciplina.Where(Function(x) datasMatricula.Contains(x.Data))

                    For Each totalAlunoDisciplinaGroup In totaisFaltasAlunoDisciplina.GroupBy(Function(x) x.IdDisciplina)

                        ' Sums the Faltas field per record type. Normal, MaisTarde and E_Nota feed
                        ' the P, MT and M totals.
                        Dim faltasP = totalAlunoDisciplinaGroup.Where(Function(x) x.IdTipo = FaltaRecordType.Normal).Sum(Function(x) x.Faltas)
                        Dim faltasMT = totalAlunoDisciplinaGroup.Where(Function(x) x.IdTipo = FaltaRecordType.MaisTarde).Sum(Function(x) x.Faltas)
                        Dim faltasM = totalAlunoDisciplinaGroup.Where(Function(x) x.IdTipo = FaltaRecordType.E_Nota).Sum(Function(x) x.Faltas)

                        Dim totaisFaltas1 = totalAlunoDisciplinaGroup.First()

                        ' The constructor takes the MT count before the P count. Discipline and
                        ' option group come from the group's first record.
                        totaisFaltas.Add(New TotaisFaltasFinal(periodo.Id, idMatricula1, totaisFaltas1.IdDisciplina, totaisFaltas1.IdGrupoOpcao, faltasMT, faltasP, faltasM))
                    Next

                Next
            Next
        Else

            ' Fetched without a discipline filter, since totals here are per student only.
            Dim totaisFaltasTotal = GetTotaisFaltas(pkTurma, fimLimitePeriodo, inicioLimitePeriodo, idMatricula, Nothing, False)

            For Each periodo In periodos

                Dim inicioPeriodo = If(totalAuluasFaltasPorPeriodo, fimLimitePeriodo, periodo.Inicio)
                Dim fimPeriodo = periodo.Fim

                Dim totaisFaltasAluno = totaisFaltasTotal.Where(Function(x) x.Data >= inicioPeriodo AndAlso x.Data <= fimPeriodo)

                For Each totalAlunoDisciplina In totaisFaltasAluno.GroupBy(Function(x) x.IdMatricula)

                    ' Counts distinct calendar days rather than summing. Three Normal records on
                    ' one day count as 1.
                    Dim faltasP = totalAlunoDisciplina.Where(Function(x) x.IdTipo = FaltaRecordType.Normal).Select(Function(x) x.DataFalta.Date).Distinct().Count()
                    Dim faltasMT = totalAlunoDisciplina.Where(Function(x) x.IdTipo = FaltaRecordType.MaisTarde).Select(Function(x) x.DataFalta.Date).Distinct().Count()
                    Dim faltasM = totalAlunoDisciplina.Where(Function(x) x.IdTipo = FaltaRecordType.E_Nota).Select(Function(x) x.DataFalta.Date).Distinct().Count()

                    Dim totaisFaltas1 = totalAlunoDisciplina.First()

                    ' Discipline and option group are 0 because totals span all disciplines.
                    totaisFaltas.Add(New TotaisFaltasFinal(periodo.Id, totaisFaltas1.IdMatricula, 0, 0, faltasMT, faltasP, faltasM))
                Next
            Next
        End If

        Return totaisFaltas
    End Function

End Class
End Namespace
