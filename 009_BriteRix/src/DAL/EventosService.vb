' Builds the calendar events shown for a class, teacher or student over a date range, as DTOEvento
' lists. The events are absences, behaviour records, agenda entries and notifications. DaEventos
' is the only public entry: it either returns the list of one event kind or merges all four and
' sorts them. Each private method builds SQL text with table and column names from the SubSonic
' classes, runs it through UtilService.GetDataSet and turns each row into one DTOEvento with a
' formatted description. Absences and behaviour records also resolve student names in one batch
' through UtilService.DaIdentAlunos.
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Enums

Namespace DAL
Public Class EventosService
    ''' <summary>
    ''' A tipo matching one of the four kinds returns that list alone, in the order its own query
    ''' produced it. Any other value falls through and merges all four lists. Only the merged list
    ''' is sorted, with ComparadorDTOEventoDecrescenteDataTempo, so single-kind results are not
    ''' re-sorted here.
    ''' </summary>
    Public Function DaEventos(ByVal IDEscola As Integer, _
                              ByVal pkTurma As Integer, _
                              ByVal pkProfessor As Integer, _
                              ByVal AnoLectivo As Integer, _
                              ByVal tipo As UtilService.ClassesEventos, _
                              ByVal dataInicio As Date, _
                              ByVal dataTermo As Date, _
                              ByVal pkAluno As Integer, _
                              ByVal PkOfertaCurricular As Integer, _
                              ByVal ConfigTotalFaltasPorAnoLectivo As Boolean) As List(Of DTOEvento)
        If tipo = UtilService.ClassesEventos.Falta Then
            Return DaListaFaltas(IDEscola, pkTurma, AnoLectivo, dataInicio, dataTermo, pkAluno, PkOfertaCurricular, ConfigTotalFaltasPorAnoLectivo)
        ElseIf tipo = UtilService.ClassesEventos.Comportamento Then
            Return DaListaComportamentos(pkTurma, dataInicio, dataTermo, pkAluno, PkOfertaCurricular)
        ElseIf tipo = UtilService.ClassesEventos.Agenda Then
            Return DaAgenda(pkTurma, dataInicio, dataTermo, PkOfertaCurricular)
        ElseIf tipo = UtilService.ClassesEventos.Notificacoes Then
            Return DaNotificacoes(dataInicio, dataTermo, pkProfessor)
        End If

        ' Each source below runs its own queries, so a merged call costs the sum of all four.
        Dim listaTodos As New List(Of DTOEvento)
        listaTodos.AddRange(DaListaFaltas(IDEscola, pkTurma, AnoLectivo, dataInicio, dataTermo, pkAluno, PkOfertaCurricular, ConfigTotalFaltasPorAnoLectivo))
        listaTodos.AddRange(DaListaComportamentos(pkTurma, dataInicio, dataTermo, pkAluno, PkOfertaCurricular))
        listaTodos.AddRange(DaAgenda(pkTurma, dataInicio, dataTermo, PkOfertaCurricular))
        listaTodos.AddRange(DaNotificacoes(dataInicio, dataTermo, pkProfessor))
        listaTodos.Sort(New ComparadorDTOEventoDecrescenteDataTempo())
        Return listaTodos
    End Function

    ''' <summary>
    ''' Returns one event per absence row inside the date range, optionally narrowed to one student
    ''' and one curricular offer. Each description carries the lesson times, student, subject and
    ''' absence letter. It also carries running counts per absence type and the maximum allowed for
    ''' that student and subject.
    ''' </summary>
    Private Function DaListaFaltas(ByVal IDEscola As Integer, _
                          ByVal pkTurma As Integer, _
                          ByVal AnoLectivo As Integer, _
                          ByVal dataInicio As Date, _
                          ByVal dataTermo As Date, _
                          ByVal pkAluno As Integer, _
                          ByVal PkOfertaCurricular As Integer, _
                          ByVal ConfigTotalFaltasPorAnoLectivo As Boolean) As List(Of DTOEvento)

        Dim listaTodos As New List(Of DTOEvento)
        Dim ds As DataSet
        Dim dsTotalFaltas As DataSet
        Dim ServicoUtil As New UtilService
        Dim MxT As New TurmaService()
        Dim cs As New CursoService
        ' Loaded once and searched per row by PK_MatrizCurricular to find the maximum absences;
        ' the flag is inverted before it is passed.
        Dim listaCargaHoraria As List(Of DTOCargaHorariaTurmaCurso) = cs.GetMaximoFaltasMXTurma(pkTurma, AnoLectivo, Not ConfigTotalFaltasPorAnoLectivo)

        'Faz a obtenção dos tempos lectivos do ano lectivo
        Dim dsTemposAnoLectivo As DataSet = _
            DB.Select(AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo, AnoLectivoTempoLectivo.Columns.Tempo, _
               AnoLectivoTempoLectivo.Columns.HoraInicio, AnoLectivoTempoLectivo.Columns.HoraTermo) _
                .From(Global.BriteRix.DAL.AnoLectivo.Schema) _
                .InnerJoin(AnoLectivoTempoLectivo.Fk_AnoLectivoColumn, Global.BriteRix.DAL.AnoLectivo.Pk_AnoLectivoColumn) _
                .Where(Global.BriteRix.DAL.AnoLectivo.Columns.Ano).IsEqualTo(AnoLectivo) _
                .OrderAsc(AnoLectivoTempoLectivo.Columns.Tempo).ExecuteDataSet

        ' The classes whose absences feed the running counts: only pkTurma when totals are per
        ' school year, otherwise the list from DaLista3TurmasCurso.
        Dim listaTurmas As New List(Of Integer)
        If ConfigTotalFaltasPorAnoLectivo Then
            listaTurmas.Add(pkTurma)
        Else
            listaTurmas = MxT.DaLista3TurmasCurso(pkTurma, IDEscola)
        End If

        Dim sql As String

        'Obter o número de faltas
        dsTotalFaltas = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, LinhaMatricula.Columns.Pk_LinhaMatricula, _
                                   Matricula.Columns.Fk_Aluno, LinhaMatriculaFaltum.Columns.DataFalta, _
                                   TempoTipoFaltum.Columns.Tempo, TipoFaltum.Columns.TipoFalta, _
                                   TipoFaltum.Columns.Letra, Disciplina.Columns.NomeExtenso, OfertaCurricular.Columns.NumMaxFaltInjustificadas, MatrizCurricular.Columns.Fk_ComponenteFormacao, _
                                   MatrizCurricular.Columns.Pk_MatrizCurricular) _
            .From(LinhaMatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).In(listaTurmas) _
            .ExecuteDataSet

        ' Same joins as the count query plus Fk_GrupoOpcaoDisciplinar, but built only as text so
        ' the WHERE, GROUP BY and ORDER BY clauses can be appended by hand below.
        sql = _
            DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, LinhaMatricula.Columns.Pk_LinhaMatricula, _
                       Matricula.Columns.Fk_Aluno, LinhaMatriculaFaltum.Columns.DataFalta, _
                       TempoTipoFaltum.Columns.Tempo, TipoFaltum.Columns.TipoFalta, _
                       TipoFaltum.Columns.Letra, Disciplina.Columns.NomeExtenso, OfertaCurricular.Columns.NumMaxFaltInjustificadas, MatrizCurricular.Columns.Fk_ComponenteFormacao, _
                       MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, MatrizCurricular.Columns.Pk_MatrizCurricular) _
            .From(LinhaMatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .BuildSqlStatement

        'Adiciona Filtros
        sql += _
            "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " = " & pkTurma & ") " & _
            "AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & dataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & dataTermo.ToString("dd-MM-yyyy") & "',105)) "

        ' An Integer used as a condition is True for any nonzero value, so zero means no student
        ' filter; the same holds for the offer filter below.
        If pkAluno Then
            sql += "AND (" & Matricula.Columns.Fk_Aluno & " = " & pkAluno & ") "
        End If
        If PkOfertaCurricular Then
            sql += "AND (" & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & PkOfertaCurricular & ") "
        End If

        ' Grouping on every selected column returns each distinct combination once. Repeated rows
        ' produced by the joins therefore appear as a single event. Rows come out by DataFalta
        ' ascending.
        sql += _
           "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & ", " & LinhaMatricula.Columns.Pk_LinhaMatricula & ", " & Matricula.Columns.Fk_Aluno & ", " & LinhaMatriculaFaltum.Columns.DataFalta & ", " & TempoTipoFaltum.Columns.Tempo & ", " & TipoFaltum.Columns.TipoFalta & ", " & TipoFaltum.Columns.Letra & ", " & Disciplina.Columns.NomeExtenso & ", " & OfertaCurricular.Columns.NumMaxFaltInjustificadas & ", " & _
                MatrizCurricular.Columns.Fk_ComponenteFormacao & ", " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & "," & MatrizCurricular.Columns.Pk_MatrizCurricular & " " & _
           "ORDER BY " & LinhaMatriculaFaltum.Columns.DataFalta & " "

        'Cria a coleção de identificação dos Alunos
        ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        ' Names for every student in the result are fetched in one call. The indexer used later
        ' throws KeyNotFoundException for a student id missing from this dictionary.
        Dim identAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(ds.Tables(0).Distinct(Of Integer)("Fk_Aluno"))

        For Each dr As DataRow In ds.Tables(0).Rows
            Dim horaInicio As String = ""
            Dim horaTermo As String = ""
            Dim pkTR As Integer = 0
            ' Starts as the subject's full name and may get a suffix below.
            Dim tempoLetivo As String = dr("NomeExtenso")
            Dim pkMC As Integer = dr("PK_MatrizCurricular")
            ' The suffix is added only when the formation component is 14 and an option group is
            ' set. AndAlso keeps CInt from running on a null component.
            If Not (dr("FK_ComponenteFormacao") Is DBNull.Value) AndAlso _
                (CInt(dr("FK_ComponenteFormacao")) = 14 And Not (dr("Fk_GrupoOpcaoDisciplinar") Is DBNull.Value)) Then
                tempoLetivo += " - F. Técnica"
            End If
            ' DataTable.Select matches the lesson period number against the year's periods. If
            ' several rows match, the last one wins. If none matches, the hours stay empty and
            ' pkTR stays 0.
            For Each drTempo As DataRow In dsTemposAnoLectivo.Tables(0).Select("Tempo = " & CInt(dr("Tempo")) & "")
                If Not (drTempo("HoraInicio") Is DBNull.Value) Then
                    horaInicio = CStr(drTempo("HoraInicio"))
                End If
                If Not (drTempo("HoraTermo") Is DBNull.Value) Then
                    horaTermo = CStr(drTempo("HoraTermo"))
                End If
                If Not (drTempo("Pk_AnoLectivoTempoLectivo") Is DBNull.Value) Then
                    pkTR = CInt(drTempo("Pk_AnoLectivoTempoLectivo"))
                End If
            Next

            Dim nomeAluno As String = identAlunos(CInt(dr("Fk_Aluno"))).Nome

            Dim descricao As String = horaInicio & " / " & horaTermo & " - " & GetDescription(UtilService.ClassesEventos.Falta) & " - " & nomeAluno & " - " & tempoLetivo & " (" & CStr(dr("Letra")) & ")"

            ' All absences of this student in this subject matrix entry, taken from the unfiltered
            ' count set. These counts span every date, not just the requested range.
            Dim dta() As DataRow = dsTotalFaltas.Tables(0).Select("Fk_Aluno = " & CInt(dr("Fk_Aluno")) & " AND PK_MatrizCurricular = " & CInt(dr("PK_MatrizCurricular")))
            ' Each absence type code is counted separately: 1 as I, 4 as J, 2 as M, 3 as D and 5
            ' as P. Codes outside these five are not counted.
            Dim Faltas_I As Integer = dta.Where(Function(x) CInt(x("TipoFalta")) = 1).Count
            Dim Faltas_J As Integer = dta.Where(Function(x) CInt(x("TipoFalta")) = 4).Count
            Dim Faltas_M As Integer = dta.Where(Function(x) CInt(x("TipoFalta")) = 2).Count
            Dim Faltas_D As Integer = dta.Where(Function(x) CInt(x("TipoFalta")) = 3).Count
            Dim Faltas_P As Integer = dta.Where(Function(x) CInt(x("TipoFalta")) = 5).Count
            Dim Max_Faltas As Integer = 0

            ' Finds the load entries for this matrix entry; the first match supplies the maximum,
            ' and Max_Faltas stays 0 when there is none.
            Dim enumerableOC = From item In listaCargaHoraria _
                Where item.PK_MatrizCurricular = pkMC

            If Not enumerableOC Is Nothing AndAlso Not enumerableOC.Count = 0 Then
                Max_Faltas = enumerableOC.ElementAtOrDefault(0).Maximo_Faltas
            End If

            ' For example, 3 rows of type 1, 1 of type 4 and a maximum of 10 append " (3I - 1J -
            ' 0M - 0D - 0P - 10MX)".
            descricao += " (" & Faltas_I & "I - " & Faltas_J & "J - " & Faltas_M & "M - " & Faltas_D & "D - " & Faltas_P & "P - " & Max_Faltas & "MX)"

            ' The date is parsed from the DataFalta text by CDateMinha; the period key lets the
            ' event be tied to its lesson period.
            Dim dto As New DTOEvento(UtilService.CDateMinha(CStr(dr("DataFalta"))), pkTR, descricao, UtilService.ClassesEventos.Falta, "")
            listaTodos.Add(dto)
        Next

        Return listaTodos
    End Function
    ''' <summary>
    ''' Returns one event per behaviour record of the class inside the range. Results can be limited
    ''' to a student (when pkAluno &gt; 0) and to the subject of a curricular offer (when
    ''' PkOfertaCurricular &gt; 0). Rows come ordered by Data descending.
    ''' </summary>
    Private Function DaListaComportamentos(ByVal pkTurma As Integer, _
                          ByVal dataInicio As Date, _
                          ByVal dataTermo As Date, _
                          ByVal pkAluno As Integer, _
                          ByVal PkOfertaCurricular As Integer) As List(Of DTOEvento)
        Dim listaTodos As New List(Of DTOEvento)
        Dim ds As DataSet
        Dim ServicoUtil As New UtilService
        Dim cs As New CursoService

        'Cria a instrução com Join para ir buscar todos os dados
        Dim sql As String = _
            "SELECT " & Matricula.Columns.Fk_Aluno & " AS Fk_Aluno, " & _
                        MatriculaComportamentoAluno.Columns.Comportamento & " AS Comportamento, " & _
                        Disciplina.Columns.NomeExtenso & " AS NomeExtenso, " & _
                        MatriculaComportamentoAluno.Columns.Grau & " AS Grau, " & _
                        MatriculaComportamentoAluno.Columns.Data & " AS Data, '' AS TempoLectivo" & _
            " FROM " & Tables.MatriculaComportamentoAluno & " INNER JOIN " & Tables.Matricula & _
                    " ON " & MatriculaComportamentoAluno.Columns.Fk_Matricula & " = " & Matricula.Columns.Pk_Matricula & _
                    " INNER JOIN " & Tables.Disciplina & _
                    " ON " & MatriculaComportamentoAluno.Columns.Fk_Disciplina & " = " & Disciplina.Columns.Pk_Disciplina & _
            " WHERE " & MatriculaComportamentoAluno.Columns.Data & " BETWEEN CONVERT(DATETIME, '" & dataInicio.ToString("dd-MM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', 105)" & _
                    " AND CONVERT(DATETIME, '" & dataTermo.ToString("dd-MM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', 105) AND " & MatriculaComportamentoAluno.Columns.Fk_Turma & " = " & pkTurma
        If pkAluno > 0 Then
            sql &= " AND " & Matricula.Columns.Fk_Aluno & " = " & pkAluno
        End If

        ' The offer is turned into its subject id, so the filter keeps records of that subject for
        ' this class rather than of one offer.
        If PkOfertaCurricular > 0 Then
            sql &= " AND " & Disciplina.Columns.Pk_Disciplina & " = " & cs.DaIDDisciplinaPelaOfertaCurricular(PkOfertaCurricular)
        End If

        sql += " ORDER BY " & MatriculaComportamentoAluno.Columns.Data & " DESC"

        'Cria a coleção de identificação dos Alunos
        ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        Dim identAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(ds.Tables(0).Distinct(Of Integer)("Fk_Aluno"))

        For Each dr As DataRow In ds.Tables(0).Rows
            Dim nomeAluno As String = identAlunos(CInt(dr("Fk_Aluno"))).Nome

            Dim tempoLetivo As String = ""
            ' The lesson time is taken from the text form of Data. A value like "<date> 10:45:00"
            ' splits into two parts and gives "10:45 - ". Any other number of parts leaves the
            ' prefix empty.
            Dim arrayData As String() = Split(CStr(dr("Data")), " ")
            If arrayData.Length = 2 Then
                tempoLetivo = Mid(arrayData(1), 1, 5) & " - "
            End If
            ' For example, "10:45 - <Comportamento description> - <student> - Grau 2 - <subject>".
            Dim descricao As String = tempoLetivo & GetDescription(UtilService.ClassesEventos.Comportamento) & " - " & nomeAluno & " - Grau " & CStr(dr("Grau")) & " - " & CStr(dr("NomeExtenso"))
            ' The behaviour text travels as the DTO's last argument, while the description holds
            ' the summary line; the period key is 0.
            Dim dto As New DTOEvento(UtilService.CDateMinha(CStr(dr("Data"))), 0, descricao, UtilService.ClassesEventos.Comportamento, CStr(dr("Comportamento")))
            listaTodos.Add(dto)
        Next

        Return listaTodos
    End Function

    ''' <summary>
    ''' Returns the class's agenda entries in the range, optionally limited to one offer's subject.
    ''' Entries are ordered by date, then by lesson period, both descending.
    ''' </summary>
    Private Function DaAgenda(ByVal pkTurma As Integer, _
                          ByVal dataInicio As Date, _
                          ByVal dataTermo As Date, _
                          ByVal PkOfertaCurricular As Integer) As List(Of DTOEvento)
        Dim listaTodos As New List(Of DTOEvento)
        Dim ds As DataSet
        Dim ServicoUtil As New UtilService
        Dim cs As New CursoService

        'Cria a instrução com Join para ir buscar todos os dados
        Dim sql As String = _
            "SELECT DISTINCT " & ProfessorAgenda.Columns.Fk_Professor & " AS Fk_Professor, '' AS Descricao, " & _
                        Disciplina.Columns.NomeExtenso & " AS NomeExtenso, " & _
                        ProfessorAgenda.Columns.Fk_AnoLectivoTempoLectivo & " AS Fk_TempoLectivo, " & _
                        ProfessorAgenda.Columns.Data & " AS Data, " & _
                        ProfessorAgenda.Columns.HoraInicio & " AS HoraInicio, " & _
                        ProfessorAgenda.Columns.HoraTermo & " AS HoraTermo" & _
            " FROM " & Tables.ProfessorAgenda & " INNER JOIN " & Tables.Disciplina & _
                    " ON " & ProfessorAgenda.Columns.Fk_Disciplina & " = " & Disciplina.Columns.Pk_Disciplina & _
            " WHERE " & ProfessorAgenda.Columns.Data & " BETWEEN CONVERT(DATETIME, '" & dataInicio.ToString("dd-MM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', 105)" & _
                    " AND CONVERT(DATETIME, '" & dataTermo.ToString("dd-MM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "', 105) AND " & ProfessorAgenda.Columns.Fk_Turma & " = " & pkTurma

        ' As with behaviour, the offer filter is applied through the subject id, not through the
        ' offer itself.
        If PkOfertaCurricular > 0 Then
            sql &= " AND " & Disciplina.Columns.Pk_Disciplina & " = " & cs.DaIDDisciplinaPelaOfertaCurricular(PkOfertaCurricular)
        End If

        sql += _
            " ORDER BY " & ProfessorAgenda.Columns.Data & " DESC, " & ProfessorAgenda.Columns.Fk_AnoLectivoTempoLectivo & " DESC"

        'Obter os dados
        ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)

        For Each dr As DataRow In ds.Tables(0).Rows
            ' For example, hours 10:00 and 10:50 give "10:00 / 10:50 - <Agenda description> -
            ' <subject>".
            Dim descricao As String = CStr(dr("HoraInicio")) & " / " & CStr(dr("HoraTermo")) & " - " & GetDescription(UtilService.ClassesEventos.Agenda) & " - " & CStr(dr("NomeExtenso"))
            ' Data is converted directly with CDate here, unlike the other sources, and the period
            ' key is 0.
            Dim dto As New DTOEvento(CDate(dr("Data")), 0, descricao, UtilService.ClassesEventos.Agenda, "")
            listaTodos.Add(dto)
        Next

        Return listaTodos
    End Function

    ''' <summary>
    ''' Returns notifications addressed to the given teacher within whole days of the range.
    ''' Notifications deleted by the sender or by the recipient are excluded. The query and the
    ''' sender name lookups use the SubSonicProviderIdentificacao connection, not the default
    ''' provider.
    ''' </summary>
    Private Function DaNotificacoes(ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal idProfessor As Integer) As List(Of DTOEvento)
        Dim listaTodos As New List(Of DTOEvento)

        Dim sql As String = "SELECT *"
        sql += " FROM P_NotificacaoProfessor "
        sql += " WHERE " & NotificacaoProfessor.Columns.Fk_ProfessorDestinatarioProfissional & " = " & idProfessor
        ' The time part is dropped from both ends; the range ends before midnight of the day after
        ' dataTermo, so the whole end day is included.
        sql += " AND " & NotificacaoProfessor.Columns.Data & " >= CONVERT(DATETIME, '" & dataInicio.Date.ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 105)"
        sql += " AND " & NotificacaoProfessor.Columns.Data & " < DATEADD(DAY, 1, CONVERT(DATETIME, '" & dataTermo.Date.ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 105)) "
        ' Both deletion flags must be 0.
        sql += " AND " & NotificacaoProfessor.Columns.Apagado & " = 0 "
        sql += " AND " & NotificacaoProfessor.Columns.ApagadoDestinatario & " = 0 "
        Dim ignore As New UtilService
        Dim dt As DataTable = ignore.GetDataSet(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, sql).Tables(0)

        For Each dr As DataRow In dt.Rows
            ' Exactly one of these two sender keys is expected to identify the sender: a nonzero
            ' professional key means a teacher sent it.
            Dim pkProfessorProfissional As Integer = CInt(dr(NotificacaoProfessor.Columns.Fk_ProfessorProfissional))
            Dim pkProfessorAluno As Integer = CInt(dr(NotificacaoProfessor.Columns.Fk_ProfessorAlunos))
            Dim assunto As String = CStr(dr(NotificacaoProfessor.Columns.Assunto))
            Dim notificacao As String = CStr(dr(NotificacaoProfessor.Columns.Notificacao))
            Dim nomeProfessor As String = ""

            'verifica se foi enviada por um professor ou por um aluno
            If pkProfessorProfissional Then
                'Foi enviada por um professor
                Dim enviadoPor As New Professor(pkProfessorProfissional)
                ' The sender name is read through the Professor record loaded by its key.
                nomeProfessor = enviadoPor.Nome
            Else
                'Foi enviada por um aluno
                Try
                    ' The word after D_Professor is a table alias, so this selects the Nome column
                    ' of the row whose key is pkProfessorAluno.
                    sql = "SELECT Nome FROM D_Professor Nome WHERE PK_Professor = " & pkProfessorAluno
                    Dim ServicoUtil As New UtilService
                    Dim dtProfessor As DataTable = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, sql).Tables(0)
                    ' Zero rows counts as False, so the name stays empty when no row matches.
                    If dtProfessor.Rows.Count Then
                        nomeProfessor = CStr(dtProfessor.Rows(0)("Nome"))
                    End If
                Catch ex As Exception
                    'Não foi possível obter o nome do professor
                End Try
            End If

            ' The summary reads "Notificação - <sender> - <subject>", and the full notification
            ' text travels as the DTO's last argument; the period key is 0.
            Dim dto As New DTOEvento(CDate(dr(NotificacaoProfessor.Columns.Data)), 0, "Notificação - " & nomeProfessor & " - " & assunto, _
                UtilService.ClassesEventos.Notificacoes, notificacao)
            listaTodos.Add(dto)
        Next

        Return listaTodos
    End Function


End Class
End Namespace
