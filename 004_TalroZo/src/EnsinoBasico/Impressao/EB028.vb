' Builds a per-subject absence report for one enrolment over a date range and returns it as a
' DataTable sorted by subject. Recorded absences from the database and period totals entered by
' hand are merged into one working table. For secondary classes, absence data from
' FaltasENotasMTController is added on top. Support-class and non-teaching-activity absences are
' appended as their own rows. As each absence type appears, its letter and description are
' collected into FaltasCarregadas, which the caller can read after Listar as a legend for the
' letters in the date lists.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.SqlQueuing
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Data.DataRows
Imports MilaLia.Core.Extensions.StringExt
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs.EnsinoBasico
Imports TalroZo.EnsinoBasico

Namespace EnsinoBasico.Impressao
Public Class EB028
    ''' <summary>
    ''' Maps each absence letter to its description. Listar adds to it and never clears it, so
    ''' repeated calls on the same instance build up one shared legend.
    ''' </summary>
    Private _FaltasCarregadas As New Dictionary(Of String, String) ' Letra, Descrição

    Public ReadOnly Property FaltasCarregadas As Dictionary(Of String, String)
        Get
            Return _FaltasCarregadas
        End Get
    End Property

    Public Function Listar(pkMatricula As Integer, dataInicio As Date, dataFim As Date, pkTurma As Integer, pkTipoFaltasInc As IEnumerable(Of Integer)) As DataTable
        Dim result As New DataTable
        Dim sDisciplinas As String = ""
        Dim Matricula As New DALENSINOBASICO.Matricula(pkMatricula)
        Dim TurmaService As New TalroZo.EnsinoBasico.TurmaServiceNovoLayout
        Dim tipoAno = TurmaService.VerificaAnoTurmaPelaTurma(Matricula.Fk_Turma)
        ' tipoAno is indexed by education level and yields whether the enrolment's class belongs
        ' to it. The pre-school flag decides whether every row is relabelled with the joined
        ' subject list.
        Dim isPre = tipoAno(NivelEnsino.Pre)

        '= calcular configuração
        Dim configuracao = New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

        '= calcular o ano
        Dim Turma As New DALENSINOBASICO.Turma(Matricula.Fk_Turma)

        If isPre Then
            Dim dtoDisciplinas = TurmaService.DaListaDeDisciplinasNaTurma(Matricula.Fk_Turma, True, False)
            ' For pre-school, each absence row later gets this single " * "-joined list of full
            ' subject names in place of its own subject.
            sDisciplinas = String.Join(" * ", dtoDisciplinas.[Select](Function(x) x.NomeExtenso).ToArray)
        End If

        ' Absence queries below filter on these lists, so they always contain the requested class
        ' and enrolment.
        Dim lFkTurma As List(Of Integer) = New List(Of Integer)() From {pkTurma}
        Dim lFkMatricula As List(Of Integer) = New List(Of Integer)() From {pkMatricula}
        If tipoAno(NivelEnsino.CEF) OrElse tipoAno(NivelEnsino.Vocacional) Then
            ' For CEF or vocational classes, the returned pair is split: its first element extends
            ' the class list and its last element extends the enrolment list. Absences from both
            ' enrolments are then reported together.
            Dim outraMatricula = New TalroZo.EnsinoBasico.TurmaService().Get_TurmaAndMatriculaDoutroAnoDoCursoCEFOuVOC(pkMatricula)
            lFkTurma.Add(outraMatricula.First())
            lFkMatricula.Add(outraMatricula.Last())
        End If

        ' All five output columns are strings, so the integer counts added later are stored as
        ' text.
        result.Columns.Add("Disciplina", GetType(String))
        result.Columns.Add("TotalFaltas", GetType(String))
        result.Columns.Add("FaltasInjustificadas", GetType(String))
        result.Columns.Add("DiasFaltas", GetType(String))
        result.Columns.Add("FaltasRecuperadas", GetType(String))
        result.AcceptChanges()

        '= Faltas de Apoio
        Dim lFaltasApoios = New ApoiosService().GetFaltasApoioAlunoAnoLetivo(Matricula.Fk_Aluno, dataInicio, dataFim)
        Dim lFaltasAtividades = (New AtividadesNaoLetivas).GetAtividadesDoAlunoComFaltas(Matricula.Fk_Aluno, Turma.AnoLectivo, MilaLia.Core.Shared.AppItem.Sisnot, pkTurma, pkMatricula, dataInicio, dataFim)

        Dim UtilSrv = New GLOBAL_.UtilService
        ' Each recorded absence becomes a row of date, absence type, subject name, a constant 0 in
        ' EA and the curriculum-matrix key. Rows are limited to the listed enrolments, the listed
        ' classes, the requested absence types and dates between the two bounds. They are ordered
        ' by date.
        Dim query = DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " Data",
                                              GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " IDFalta",
                                              GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina",
                                              "0 EA",
                                              GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " PK_MatrizCurricular").From(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Schema).
                                       InnerJoin(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn,
                                                 GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
                                       InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn,
                                                 GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                                       InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn,
                                                 GalmelioDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                                       InnerJoin(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn,
                                                 GalmelioDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                                       InnerJoin(GalmelioDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn,
                                                 GalmelioDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                                       BuildSqlStatement & " WHERE " & GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(lFkMatricula, "") &
                                            " AND " & UtilSrv.SQLIsBetweenParam(GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, "dataInicio", "dataFim") &
                                            " AND " & GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(lFkTurma, "") &
                                            " AND " & GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta & " IN " & GLOBAL_.UtilService.BuildIN(pkTipoFaltasInc, "") &
                                            " ORDER BY " & GalmelioDal.DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta

        ' The range bounds are passed as parameters with the time part removed.
        Dim faltas = Q(MilaLia.Core.Shared.BdItem.galmelio, query, Parameter("dataInicio", dataInicio.Date), Parameter("dataFim", dataFim.Date))
        ' Loads the hand-entered unjustified (FI) and justified (FJ) absence totals for each
        ' subject and each of the three periods.
        Dim adi = DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina",
                                            GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " FI1P",
                                            GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " FI2P",
                                            GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " FI3P",
                                            GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " FJ1P",
                                            GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " FJ2P",
                                            GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " FJ3P").From(GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAluno.Schema).
                                     InnerJoin(GalmelioDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn,
                                               GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn).
                                     Where(GalmelioDal.DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).In(lFkMatricula).ExecuteDataSet().Tables(0)

        ' Each hand-entered total becomes that many synthetic rows dated dataInicio, with EA set
        ' to 1. FI counts become type 1 and FJ counts become type 4. For example, FI2P = 2 adds
        ' two type-1 rows. These rows leave PK_MatrizCurricular unset, so they read later as
        ' matrix 0.
        For Each faltaInformada As DataRow In adi.Rows
            For periodo As Integer = 1 To 3
                ' A missing or null count reads as 0, and the loop then runs zero times.
                Dim inIn = faltaInformada.Try("FI" & periodo & "P", 0)
                For nFI As Integer = 1 To inIn
                    faltas.Rows.Add(dataInicio, 1, CStr(faltaInformada("Disciplina")), 1)
                Next
                Dim inJs = faltaInformada.Try("FJ" & periodo & "P", 0)
                For nFJ As Integer = 1 To inJs
                    faltas.Rows.Add(dataInicio, 4, CStr(faltaInformada("Disciplina")), 1)
                Next
            Next
        Next
        faltas.AcceptChanges()
        '= No caso o preesolar, vamos definir a legenda para todas as disciplinas.
        If isPre Then
            For Each row As DataRow In faltas.Rows
                row.Item("Disciplina") = sDisciplinas
                row.AcceptChanges()
            Next
        End If
        ' Collects every absence type id in use, from database rows, support classes and
        ' activities, so a single lookup can be built for all of them.
        Dim listIDFaltas = faltas.Distinct("IDFalta").ToList

        'Verifica faltas
        ' FI = 1;FE = 3;
        If (lFaltasApoios.Count > 0) Then
            For Each faltaApoio In lFaltasApoios
                listIDFaltas.AddRange(faltaApoio.Faltas.Select(Function(x) x.IDTipoFalta).Distinct)
            Next
        End If

        '= Verifica Atividades Não Letivas com Faltas
        If lFaltasAtividades.Count > 0 Then

            listIDFaltas.AddRange(lFaltasAtividades.SelectMany(Function(x) (x.lFaltas.Select(Function(f) f.IdTipo))).Distinct.ToList)
        End If

        ' A type missing from this lookup falls back to a new empty TipoFaltum when read below.
        Dim tiposFalta = UtilService.HashTipoFalta(listIDFaltas)


        '= Configuração Modelo B
        Dim tipoAnos = TurmaService.VerificaAnoTurmaPelaTurma(pkTurma)
        Dim serviceEstatuto As New EstatutoAlunoService
        Dim serviceEstatutoVoc As New Vocacional.EstatutoAlunoService()
        Dim configSumario = New DadosExtraTurmaService().Get(Of DataStructRegular.ConfigTurmaSumario)(pkTurma)
        ' Holds curriculum matrices whose recovered absences were already added, shared across all
        ' subjects. Each matrix is counted only once in the whole report.
        Dim lprocessada As New List(Of Integer)
        Dim lDisciplinas As New List(Of FaltasENotasMTController.Disciplina)
        If tipoAno(NivelEnsino.Secundario) Then
            Dim faltasCtrl = New FaltasENotasMTController(pkMatricula, Turma.AnoLectivo, Turma.Pk_Turma)
            '= Vamos no primeiro dia carregamos todas as faltas, depois,
            'nas disciplinas semelhantes, adicionar
            lDisciplinas = faltasCtrl.GetDadosDisciplina().FindAll(Function(z) z.ListaFaltas.Any(Function(x) x.Data.IsBetween(dataInicio, dataFim)))
        End If

        ' The union of subject names from the working table and from the secondary controller.
        ' Distinct in the loop header then removes duplicates between the two sources.
        Dim lstDisciplinas = faltas.Distinct(Of String)("Disciplina")
        lstDisciplinas.AddRange(lDisciplinas.[Select](Function(x) x.Disciplina).Distinct)
        For Each sDisciplina In lstDisciplinas.Distinct()
            ' The name is escaped so a quote in a subject name does not break the DataTable filter
            ' expression.
            Dim rowsDaDisciplina = faltas.Select("Disciplina = '" & sDisciplina.EscapeToSql() & "'")
            ' Every row counts toward the total, including synthetic EA=1 rows. Only types 1 and 3
            ' count as unjustified.
            Dim nIJ = rowsDaDisciplina.Length
            Dim nIN = rowsDaDisciplina.Count(Function(x) {1, 3}.Contains(x.Try("IDFalta", 0)))
            Dim Datas As New List(Of String)
            ' Only real database rows (EA=0) appear in the date list. Hand-entered totals add to
            ' the counts but add no dates.
            For Each row In rowsDaDisciplina.Where(Function(x) x.Try("EA", 0) = 0)
                Dim dataFalta = row.Try(Of Date)("Data", New Date(1900, 1, 1))
                Dim tipoFalta = tiposFalta.Try(row.Try("IDFalta", 0), New DALMISI.TipoFaltum)

                ' Assigning by letter overwrites, so repeated types leave one legend entry.
                _FaltasCarregadas(tipoFalta.Letra) = tipoFalta.Descricao
                Datas.Add(dataFalta.To_ddmmyyyy_ZeroPadded & "[" & tipoFalta.Letra & "]")
            Next
            Dim listaFaltasSecundario = lDisciplinas.FindAll(Function(x) x.Disciplina = sDisciplina)
            For Each Disciplina In listaFaltasSecundario
                ' Secondary absences add to the total only if their type was requested. They add
                ' to the unjustified count when their type is 1 or 3, whether requested or not.
                nIJ = nIJ + Disciplina.ListaFaltas.Where(Function(x) pkTipoFaltasInc.Contains(x.IdTipo)).Count()
                nIN = nIN + Disciplina.ListaFaltas.Where(Function(x) {1, 3}.Contains(x.IdTipo)).Count()
                For Each dFalta In Disciplina.ListaFaltas
                    _FaltasCarregadas(dFalta.Letra) = dFalta.Descricao
                    Datas.Add(dFalta.Data.To_ddmmyyyy_ZeroPadded & "[" & dFalta.Letra & "]")
                Next
            Next

            Dim nNJLimitadas As Integer = 0
            For Each row In rowsDaDisciplina
                Dim IDMT = row.Try("PK_MatrizCurricular", 0)

                If lprocessada.Contains(IDMT) Then
                    Continue For
                End If

                ' Recovered FI and FJ counts are added only when the class setting says recovered
                ' absences count toward limits. CEF totals come from the student-status service,
                ' and vocational totals are summed over modules.
                If configSumario.RecuperacaoFaltasContaParaLimites Then
                    If tipoAnos(NivelEnsino.CEF) Then
                        Dim faltasrecuperadas = serviceEstatuto.DaTotalFaltasRecuperadasByMatricula(pkMatricula, IDMT)
                        nNJLimitadas = nNJLimitadas + faltasrecuperadas.TotalFI + faltasrecuperadas.TotalFJ
                    ElseIf tipoAnos(NivelEnsino.Vocacional) Then
                        Dim l = serviceEstatutoVoc.ListarRecuperacaoFaltasPorModulo(pkMatricula, IDMT)
                        nNJLimitadas = nNJLimitadas + l.Sum(Function(x) x.FaltasInjustificadas)
                        nNJLimitadas = nNJLimitadas + l.Sum(Function(x) x.FaltasJustificadas)
                    End If
                End If
                lprocessada.Add(IDMT)
            Next

            ' A subject with no listed dates is omitted, even if synthetic rows gave it non-zero
            ' counts.
            If Datas.Any = False Then
                Continue For
            End If

            'Linha Principal
            result.Rows.Add(sDisciplina, nIJ, nIN, String.Join("; ", Datas), nNJLimitadas)
        Next

        '= Itera as matrizes faltas de apoio (Não foi feito iterando matrizes, já que
        For Each faltaApoio In lFaltasApoios
            ' Support-class rows count every absence in the total and types 1 and 3 as
            ' unjustified. Each date carries its type letter, and recovered absences are always 0.
            Dim nIJ = faltaApoio.Faltas.Count
            Dim nIN = faltaApoio.Faltas.Where(Function(x) {1, 3}.Contains(x.IDTipoFalta)).Count()
            Dim Datas As New List(Of String)
            Dim sDisciplina = "Apoio " & faltaApoio.NomeDisciplina
            '= constroi lista Dd/mm/aaaa
            For Each dataFalta In faltaApoio.Faltas
                Dim tipoFalta = tiposFalta.Try(dataFalta.IDTipoFalta, New DALMISI.TipoFaltum)
                Datas.Add(dataFalta.DataFalta.To_ddmmyyyy_ZeroPadded & "[" & tipoFalta.Letra & "]")
            Next
            '= Linha Principal
            result.Rows.Add(sDisciplina, nIJ, nIN, String.Join("; ", Datas), 0)

        Next
        '= Itera as matrizes  faltas de Ativiaddes Nao letivas (Não foi feito iterando matrizes, já que
        For Each atv In lFaltasAtividades
            ' The activity total is the sum of all its per-type counters. Unjustified is FI plus
            ' FD, and an activity with a zero total is skipped.
            Dim nIJ = atv.numFD + atv.numFI + atv.numFJ + atv.numFM + atv.numFP + atv.numMX + atv.numRI + atv.numRJ + atv.numTPC
            Dim nIN = atv.numFI + atv.numFD
            If nIJ = 0 Then
                Continue For
            End If
            '= constroi lista Dd/mm/aaaa
            '= Remove faltas que não foram legendadas'
            atv.lFaltas.RemoveAll(Function(x) Not pkTipoFaltasInc.Contains(x.IdTipo))

            ' This projection is evaluated lazily when String.Join runs, after the removal above
            ' has taken effect.
            Dim Datas = atv.lFaltas.Select(Function(x) x.Data.To_ddmmyyyy_ZeroPadded & "[" & x.Tipo & "]")
            atv.lFaltas.ForEach(Sub(x) _FaltasCarregadas(x.Tipo) = x.DescricaoFalta)
            '= Linha Principal
            result.Rows.Add(atv.nomeAtividade, nIJ, nIN, String.Join("; ", Datas), 0)
        Next
        result.AcceptChanges()
        ' Rows from all three sources are sorted together on the Disciplina column, so support and
        ' activity rows mix with subject rows.
        Return GLOBAL_.UtilService.SortDataTable(result, "Disciplina", True).ToTable
    End Function
End Class
End Namespace
