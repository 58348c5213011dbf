' Builds a report table with one row per student enrolled in a class and two values per selected
' discipline: the number of lesson slots the student attended, and that count converted to hours.
' Two grouped SubSonic queries run first. One gathers enrolment lines across the three related
' classes, and the other lists the students of the main class. Then, for each student and
' discipline, hand-assembled SQL counts lesson summaries and absence records for each finished
' school year and subtracts absences from lessons given. Optional recovery measures are loaded
' once and reduce the absences. The rows are padded to a fixed 15-pair layout and sorted by full
' name before being returned.
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs
Namespace DAL
Partial Public Class ImpressoesService

#Region "Impressão de Faltas"
    ''' <summary>
    ''' ListaDisciplinas and ListaOfertaCurr are read as parallel lists, so index i of one must
    ''' match index i of the other. Only the text before the first "#" of each entry is used, as an
    ''' integer ID. ValorFormulaParaMinutosTempoLectivo maps a school year to the factor that turns
    ''' a count of lesson slots into the H value.
    ''' </summary>
    Public Function ImprimirRelacaoHorasDisciplinaModuloAlunos(ByVal IDTurma As Integer,
                                              ByVal DataInicio As Date,
                                              ByVal DataFim As Date,
                                              ByVal ListaDisciplinas As List(Of String),
                                              ByVal ListaOfertaCurr As List(Of String),
                                              ByVal ValorFormulaParaMinutosTempoLectivo As Dictionary(Of Integer, Double),
                                              ByVal IncluirFaltasRecuperadas As Boolean) As DataTable


        Dim TabelaImprimir As DataTable
        Dim TurmaPrincipal As Turma
        Dim Turma1 As Turma
        Dim Turma2 As Turma
        Dim anoLectivoMin As Integer = 0
        Dim anoLectivoMax As Integer = 0

        Dim TempoLectivoDisciplina As Integer = 0
        Dim TempoLectivoDisciplinaMin As Double = 0
        Dim DTSLinhas As DataSet
        Dim DTSLinhasDatas As DataSet
        Dim anoLectivo As Integer
        Dim tempoTeorico As Double

        ' Starts empty so that, when recoveries are not requested, the later Where filters find
        ' nothing and subtract zero.
        Dim medidasCorretivas As New List(Of DTOMedidasCorretivasRecuperacao)

        Dim lstTurmas As List(Of Integer)

        Dim strTurmas As String

        Dim ServicoFCT As New FCTService

        'Criar a tabela que irá dar origem à tabela no relatório
        TabelaImprimir = New DataTable
        DTSLinhasDatas = New DataSet
        ' Dates are truncated to whole days so the between-filters below compare calendar days
        ' only.
        DataInicio = DataInicio.Date
        DataFim = DataFim.Date
        ' Column order is Nome, then T1, H1, T2, H2 … T15, H15, then the totals and identifiers;
        ' Rows.Add below depends on this exact order.
        TabelaImprimir.Columns.Add("Nome", GetType(String))


        ' Each pass adds an interleaved pair, so 15 passes give 30 value columns in which T holds
        ' slot counts and H holds converted hours.
        For Col = 1 To 15
            TabelaImprimir.Columns.Add("T" & Col, GetType(Integer))
            TabelaImprimir.Columns.Add("H" & Col, GetType(Double))
        Next

        TabelaImprimir.Columns.Add("TotalT", GetType(Double))
        TabelaImprimir.Columns.Add("TotalH", GetType(Double))
        TabelaImprimir.Columns.Add("NProcesso", GetType(Integer))
        TabelaImprimir.Columns.Add("IDMatricula", GetType(Integer))
        TabelaImprimir.Columns.Add("NomeCompleto", GetType(String))
        TabelaImprimir.AcceptChanges()

        'Turma principal para obter o codigo/curso/tipo curso 
        TurmaPrincipal = New Turma(IDTurma)

        'Inicializar os limites de anos lectivos (por defeito para o caso do CEF 2 anos lectivos)
        anoLectivoMin = 0
        anoLectivoMax = 0

        ' The rest of the method reads items 0 and 2 of this list, so it must contain at least
        ' three class IDs.
        lstTurmas = ServicoTurma.DaLista3TurmasCurso(IDTurma, 1)
        ' Seeding the SQL IN list with -1 keeps it valid even when the list is empty. For classes
        ' {10, 11, 12} the result is "(-1, 10, 11, 12)".
        strTurmas = "(-1"
        For i = 0 To lstTurmas.Count - 1
            strTurmas &= ", " & CStr(lstTurmas(i))
        Next
        strTurmas &= ")"

        ' Aqui mais informação sobre o curso (sobre os anos lectivos)
        Turma1 = New Turma(lstTurmas(0))
        ' The first and third classes set the range of school years looped over per discipline.
        ' For example, first class in year 2021 and third in 2023 gives years 2021 to 2023.
        anoLectivoMin = Turma1.AnoLectivo


        Turma2 = New Turma(lstTurmas(2))
        anoLectivoMax = Turma2.AnoLectivo


        'vir todas as linhas de matrícula do aluno que estão associadas às disciplinas
        DTSLinhas = DB.Select(New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDALuno", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy)).From(Matricula.Schema).
                                  InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                  InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                  InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                  InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                                  InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                  Where(OfertaCurricular.Columns.Fk_Turma).In(lstTurmas).ExecuteDataSet


        'vir todas as linhas de matrícula do aluno que estão associadas às disciplinas
        DTSLinhasDatas = DB.Select(New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDALuno", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.DataInicioContratoColumn, "DataInicioContrato", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(Matricula.DataMatriculaColumn, "DataMatricula", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy)).From(Matricula.Schema).
                                  InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                  InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                  InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                  Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        If IncluirFaltasRecuperadas Then
            ' Recovery measures are fetched once for every distinct enrolment of the main class,
            ' then filtered in memory per student, discipline and date window.
            medidasCorretivas = ServicoEstatutoAluno.GetMedidasCorretivasRecuperacao(DataTables.Distinct(DTSLinhasDatas.Tables(0), "IDMatricula").ToList())
        End If

        'para cada aluno da turma
        For Each linha As DataRow In DTSLinhasDatas.Tables(0).Rows
            ' Kept as a local so the recovery filters inside the loops can compare against it.
            Dim IDMatricula = linha.Try("IDMatricula", 0)
            Dim horasDisciplina As New List(Of Double)
            'colocar o nome do aluno
            Dim AL As New Entidade
            ' The loaded entity supplies the short name, the process number and the full name used
            ' for sorting.
            AL.LoadAluno(CInt(linha("IDAluno")))
            Dim TotalT As Double = 0
            Dim TotalH As Double = 0
            ' Each discipline appends exactly two values to horasDisciplina, slots then hours,
            ' keeping the T/H pairs aligned.
            For CurrentDisciplina = 0 To ListaDisciplinas.Count - 1
                Dim IDMatrizCurricular As Integer
                Dim IDDisciplina As Integer
                Dim StrIDOfertas As String
                Dim StrIDLinhas As String

                Dim DataInicioAluno As Date
                Dim DisciplinasSplit() = Split(ListaDisciplinas(CurrentDisciplina), "#")

                IDDisciplina = CInt(DisciplinasSplit(0))

                StrIDOfertas = "(0"
                StrIDLinhas = "(-1"

                'Obter linhas correspondentes à disciplina analisada
                For Each L As DataRow In DTSLinhas.Tables(0).Select("IDAluno = " & CStr(CInt(linha("IDAluno"))) & " AND IDDisciplina = " & CStr(IDDisciplina))
                    StrIDOfertas &= ", " & CStr(L("IDOfertaTurno"))
                    StrIDLinhas &= ", " & CStr(L("IDLinhaMatricula"))
                Next
                StrIDOfertas &= ")"
                StrIDLinhas &= ")"

                ' The counting window starts at the later of the report start and the enrolment
                ' date. A student enrolled after DataInicio is not charged for lessons before
                ' enrolling.
                DataInicioAluno = DataInicio

                If linha("DataMatricula") Is DBNull.Value = False Then
                    DataInicioAluno = UtilService.CDateMinha(CStr(linha("DataMatricula")))
                    If DataInicioAluno < DataInicio Then DataInicioAluno = DataInicio
                End If
                ' This discipline takes its hours from FCTService instead of lesson summaries. It
                ' contributes 0 slots and adds its hours only to TotalH, not to TotalT.
                If IDDisciplina = 323 Then
                    Dim totalFCT As Double = ServicoFCT.DaTotalHorasFrequentadasFCTAluno(CInt(linha("IDAluno")), strTurmas, DataInicioAluno, DataFim)
                    horasDisciplina.Add(0)
                    horasDisciplina.Add(totalFCT)
                    TotalH += totalFCT
                Else
                    ' The first "#" field of ListaOfertaCurr is matched against the turn's
                    ' curricular offer in the query below.
                    IDMatrizCurricular = CInt(Split(ListaOfertaCurr(CurrentDisciplina), "#")(0))
                    'inicializar o tempo de faltas do ano curricular atual
                    TempoLectivoDisciplina = 0
                    TempoLectivoDisciplinaMin = 0

                    Dim DTSLinha As DataSet

                    Dim DataInicioAInc As Date

                    Dim DataFimAInc As Date
                    Dim DataFimExcl As Date
                    Dim SQLQuery As String

                    Dim Processar As Boolean = True
                    Dim TemDatasInclusivoAExclusivo As Boolean = False

                    ' O aluno/disciplina/linha matrícula pode conter várias situações ao longo do ano.
                    ' Averiguar a situação (há várias posssibilidades. Ver código). Depende da situação, recolher 
                    'a data-chave de início de contagem ou fim de contagem (para situações definitivas off).
                    ' E Pode haver casos onde não é preciso fazer contagens, como por exemplo, situações finais
                    ' ou situações onde a linha de matrícula é criada depois treta-se dessa data de situação.
                    Dim IDOfertaTur As Integer
                    Dim IDlinhaMatric As Integer

                    Dim TotalMinutosFaltas As Integer = 0
                    Dim TempoLectivoTotalAnos As Integer = 0

                    Dim situacaoFinal As Boolean = False


                    ' Only the first matching enrolment line is inspected, and its situation
                    ' decides how counting is bounded.
                    DTSLinha = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula, OfertaTurno.Columns.Pk_OfertaTurno,
                            LinhaMatricula.Columns.DataSituacao, LinhaMatricula.Columns.Fk_SituacaoMatricula).From(LinhaMatricula.Schema).
                            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                            Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(linha("IDMatricula")).
                            And(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(IDMatrizCurricular).ExecuteDataSet

                    ' The integer row count is used as a Boolean here. With no row, Processar
                    ' stays True and no end date is applied.
                    If DTSLinha.Tables(0).Rows.Count Then
                        IDlinhaMatric = CInt(DTSLinha.Tables(0).Rows(0).Item("Pk_LinhaMatricula"))
                        IDOfertaTur = CInt(DTSLinha.Tables(0).Rows(0).Item("Pk_OfertaTurno"))
                        Select Case CInt(DTSLinha.Tables(0).Rows(0).Item("Fk_SituacaoMatricula"))
                            ' Definitive situations that carry a date switch to the situacaoFinal
                            ' path. That path stops counting lessons on the situation's day.
                            Case SituacaoMatricula.Anulado, SituacaoMatricula.Concluido, SituacaoMatricula.Saiu, SituacaoMatricula.Transferido

                                If DTSLinha.Tables(0).Rows(0).Item("DataSituacao") Is DBNull.Value = False Then
                                    situacaoFinal = True
                                    DataFimAInc = UtilService.CDateMinha(CStr(DTSLinha.Tables(0).Rows(0).Item("DataSituacao")))
                                    DataInicioAInc = DataFimAInc.Date
                                End If

                            ' An inactive line with a date counts only up to the day before that
                            ' date, using the exclusive filter. If that date is not after
                            ' DataInicio, or there is no date, this discipline is skipped and
                            ' reports 0 slots and 0 hours.
                            Case SituacaoMatricula.Inativo

                                If DTSLinha.Tables(0).Rows(0).Item("DataSituacao") Is DBNull.Value = False Then
                                    DataFimAInc = UtilService.CDateMinha(CStr(DTSLinha.Tables(0).Rows(0).Item("DataSituacao")))
                                    DataFimExcl = DataFimAInc.Date
                                    If DataInicio < DataFimExcl Then
                                        TemDatasInclusivoAExclusivo = True
                                    Else
                                        'nao faz contagens
                                        Processar = False
                                    End If
                                Else
                                    Processar = False
                                End If
                            Case Else
                        End Select
                    End If

                    'pode haver matriculas sem faltas
                    If Processar And Not IDDisciplina = 0 Then
                        ' The loop variable reuses the anoLectivo local declared earlier, because
                        ' VB names are case-insensitive. Years later than the main class's year
                        ' are ignored.
                        For AnoLectivo = anoLectivoMin To anoLectivoMax
                            If AnoLectivo <= TurmaPrincipal.AnoLectivo Then 'só anos lectivos todos terminados 

                                'obter o somário das cargas horarias para cada linha de matricula/disciplina
                                'mas para os alunos e não para a linha de matricula, por causa da situação saida
                                SQLQuery = DB.Select().From(ProfessorSumario.Schema).InnerJoin(Turma.Pk_TurmaColumn, ProfessorSumario.Fk_TurmaColumn).BuildSqlStatement

                                SQLQuery &= "Where(" & ProfessorSumario.Columns.Fk_Turma & " IN " & strTurmas & ") " &
                                            "AND (" & Turma.Columns.AnoLectivo & " = " & CStr(AnoLectivo) & ") " &
                                            " AND (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & CStr(IDDisciplina) & ") " &
                                            "AND (" & ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & StrIDOfertas & ") "

                                ' Lesson summaries are limited to the student's start date through
                                ' DataFim. The exclusive filter can cut this range further for
                                ' inactive lines.
                                SQLQuery &= "AND (" & UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataInicioAluno.Date, DataFim.Date) & ") "

                                If TemDatasInclusivoAExclusivo Then
                                    SQLQuery &= " AND (" & UtilService.SQLDateLess(ProfessorSumario.Columns.DataSumario, DataFimExcl.Date) & ") "
                                End If

                                ' Runs the raw SQL on the default connection string of the
                                ' "SubSonicProvider" provider.
                                DTSLinha = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLQuery)
                                ' Each summary row counts as one lesson slot given, so the row
                                ' count is the number of slots before absences are removed.
                                TempoLectivoDisciplina = DTSLinha.Tables(0).Rows.Count

                                ' aqui para todas as situções definitivas os valores calculados são para o lectivo por completo
                                If situacaoFinal Then
                                    Dim DataFimContagem As Date

                                    ' Counting ends at the earlier of the situation date and
                                    ' DataFim. With a situation on 15 March and DataFim on 30
                                    ' June, summaries are counted only up to 15 March.
                                    If DataInicioAInc > DataFim Then
                                        DataFimContagem = DataFim
                                    Else
                                        DataFimContagem = DataInicioAInc
                                    End If

                                    SQLQuery = DB.Select().From(ProfessorSumario.Schema).InnerJoin(Turma.Pk_TurmaColumn, ProfessorSumario.Fk_TurmaColumn).BuildSqlStatement

                                    SQLQuery &= "Where(" & ProfessorSumario.Columns.Fk_Turma & " IN " & strTurmas & ") " &
                                                "AND (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & CStr(IDDisciplina) & ") " &
                                                "AND (" & Turma.Columns.AnoLectivo & " = " & CStr(AnoLectivo) & ") " &
                                                "AND (" & ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & StrIDOfertas & ") "

                                    SQLQuery &= "AND (" & UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataInicioAluno.Date, DataFimContagem.Date) & ") "

                                    ' This count replaces the one taken just above.
                                    DTSLinha = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLQuery)
                                    TempoLectivoDisciplina = DTSLinha.Tables(0).Rows.Count

                                    'Se situação não tem data significa que o aluno nunca foi efetivo,
                                    'logo, totais para impressão a zero.

                                    TotalMinutosFaltas = ServicoFaltas.DaTotalTemposFaltasAlunoAM_EF_TR_MT(CInt(linha("IDMatricula")), DataInicioAluno, DataFim, DataInicioAInc, IDDisciplina, 0)

                                    ' A -1 from the absence service zeroes the slots for this year
                                    ' instead of subtracting.
                                    If TotalMinutosFaltas = -1 Then
                                        TempoLectivoDisciplina = 0
                                    Else

                                        If IncluirFaltasRecuperadas Then
                                            Dim TotalMinutosRecuperacaoFaltas As Integer = 0

                                            ' Both the unjustified and the justified recovered
                                            ' amounts reduce the absence total, but only for
                                            ' measures dated inside the student's counting window.
                                            For Each medida In medidasCorretivas.Where(Function(x) x.Fk_Matricula = IDMatricula AndAlso x.Fk_Disciplina = IDDisciplina AndAlso
                                                                                           x.Data >= DataInicioAluno AndAlso x.Data <= DataFimContagem)
                                                TotalMinutosRecuperacaoFaltas += medida.RecupFaltas_Injust + medida.RecupFaltas_Justificadas
                                            Next

                                            TotalMinutosFaltas -= TotalMinutosRecuperacaoFaltas

                                        End If

                                        ' Attended slots equal lessons given minus net absences.
                                        ' For example, 40 lessons, 6 absences and 2 recovered give
                                        ' 40 − (6 − 2) = 36.
                                        TempoLectivoDisciplina -= TotalMinutosFaltas

                                    End If


                                Else
                                    'obter o somário dos tempos de falta para cada linha de matricula/disciplina
                                    'mas para os alunos e não para a linha de matricula, por causa da situação saida
                                    SQLQuery = DB.Select(LinhaMatriculaFaltum.Columns.DataFalta).From(LinhaMatriculaFaltum.Schema).
                                                InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn).
                                                InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).
                                                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).BuildSqlStatement

                                    'Acrescentar a ela os tipos que interessam

                                    SQLQuery &= "WHERE (" & LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula & " IN " & StrIDLinhas & ") " &
                                        "AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN (1, 3, 4) ) " &
                                        "AND (" & Turma.Columns.AnoLectivo & " = " & CStr(AnoLectivo) & ") " &
                                        "AND (" & UtilService.SQLIsBetween(LinhaMatriculaFaltum.Columns.DataFalta, DataInicio.Date, DataFim.Date) & ") "


                                    'aqui acrescenta-se a query mais datas para contagens definitivas
                                    If TemDatasInclusivoAExclusivo Then
                                        ' The same exclusive bound used for summaries is applied
                                        ' to absence dates, so absences on or after the inactive
                                        ' date are not counted.
                                        SQLQuery &= " AND (" & UtilService.SQLDateLess(LinhaMatriculaFaltum.Columns.DataFalta, DataFimExcl.Date) & ") "
                                    End If
                                    DTSLinha = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLQuery)

                                    Dim TotalT2 As Integer

                                    ' One row per absence-type record of types 1, 3 or 4 on this
                                    ' discipline's enrolment lines in this school year. The date
                                    ' range here starts at DataInicio, not DataInicioAluno.
                                    TotalT2 = DTSLinha.Tables(0).Rows.Count


                                    If IncluirFaltasRecuperadas Then

                                        Dim TotalTFaltasPeriodoEstudo As Integer = 0
                                        ' Recoveries are filtered here by the report's full range,
                                        ' DataInicio to DataFim, matching the absence query above.
                                        For Each medida In medidasCorretivas.Where(Function(x) x.Fk_Matricula = IDMatricula AndAlso x.Fk_Disciplina = IDDisciplina AndAlso
                                                                                       x.Data >= DataInicio AndAlso x.Data <= DataFim)
                                            TotalTFaltasPeriodoEstudo += medida.RecupFaltas_Injust + medida.RecupFaltas_Justificadas
                                        Next
                                        TotalT2 -= TotalTFaltasPeriodoEstudo
                                    End If

                                    ' Subtracting net absences from the summary count gives the
                                    ' attended slots for this year.
                                    TempoLectivoDisciplina -= TotalT2

                                End If

                                'acresentar valor em minutos da hora aula conforme fórmula de cálculo
                                tempoTeorico = 0.0
                                ' A year with no factor in the dictionary gives a factor of 0. Its
                                ' slots still count toward T but add nothing to H.
                                If ValorFormulaParaMinutosTempoLectivo.ContainsKey(AnoLectivo) Then
                                    tempoTeorico = ValorFormulaParaMinutosTempoLectivo(AnoLectivo)
                                End If
                                ' H accumulates per year after rounding. With 36 slots and a
                                ' factor of 0.75, 27.00 is added.
                                TempoLectivoDisciplinaMin += Math.Round(TempoLectivoDisciplina * tempoTeorico, 2)
                                ' Slots are summed across all processed years, while the local
                                ' used above is reset by each year's query.
                                TempoLectivoTotalAnos += TempoLectivoDisciplina

                            End If
                        Next
                    End If
                    ' The discipline's T value is the multi-year total, not the last year's count.
                    TempoLectivoDisciplina = TempoLectivoTotalAnos

                    ' Order matters: the slot count fills the T column and the converted value
                    ' fills the matching H column.
                    horasDisciplina.Add(CDbl(TempoLectivoDisciplina))
                    horasDisciplina.Add(TempoLectivoDisciplinaMin)
                    TotalT += TempoLectivoDisciplina
                    TotalH += TempoLectivoDisciplinaMin
                End If

            Next
            'colocar os valores na linha de destino
            If horasDisciplina.Count < 31 Then
                For row = horasDisciplina.Count To 31
                    horasDisciplina.Add(CDbl(0))
                    horasDisciplina.Add(CDbl(0))
                Next
            End If

            ' The argument count and order must match the 36 columns created at the top: Nome, 30
            ' interleaved values, TotalT, TotalH, NProcesso, IDMatricula and NomeCompleto.
            TabelaImprimir.Rows.Add(ServicoUtil.DaNomeReduzido(AL.Nome), horasDisciplina(0), horasDisciplina(1), horasDisciplina(2), horasDisciplina(3),
                                    horasDisciplina(4), horasDisciplina(5), horasDisciplina(6), horasDisciplina(7), horasDisciplina(8), horasDisciplina(9),
                                    horasDisciplina(10), horasDisciplina(11), horasDisciplina(12), horasDisciplina(13), horasDisciplina(14), horasDisciplina(15),
                                    horasDisciplina(16), horasDisciplina(17), horasDisciplina(18), horasDisciplina(19), horasDisciplina(20), horasDisciplina(21),
                                    horasDisciplina(22), horasDisciplina(23), horasDisciplina(24), horasDisciplina(25), horasDisciplina(26), horasDisciplina(27),
                                    horasDisciplina(28), horasDisciplina(29), TotalT, TotalH, AL.Processo, CInt(linha("IDMatricula")), AL.Nome)
            TabelaImprimir.AcceptChanges()
        Next

        'terminar para todas as disciplinas

        'ordenar a tabela pelo nome do aluno (diferente do que já vem)
        Dim dv As DataView
        ' Sorting the default view and calling ToTable produces a new table ordered by full name,
        ' which replaces the one built in enrolment order.
        dv = TabelaImprimir.DefaultView
        dv.Sort = "NomeCompleto"
        TabelaImprimir = dv.ToTable

        Return TabelaImprimir

    End Function

#End Region


End Class
End Namespace
