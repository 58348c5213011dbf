' Data access for class timetables stored as HorarioData rows, one per class, date, slot and
' curricular or shift offer. The methods read these rows as weekly grids or day lists, write and
' copy them forward, delete them by day, weekday, range or alternating week, and match them
' against teacher summaries to list the missing ones. DaListaHorario turns a week of rows into
' DTOHorarioSemanal objects, one per slot number; CopiaHorarioParaFuturo takes such a list as a
' template, first deleting the target range and then batch-saving the repeated rows.
' DaSumariosFaltamNoDia runs DaSumariosFaltamPeloHorario once for each class that has entries on a
' day. Timetable rows store the slot number, which queries join to AnoLectivoTempoLectivo.Tempo,
' while summaries store that table's primary key, so the two meet only through that join. The
' timetable-deleting methods each write a log record through LogService before they delete.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports BriteRix.DALDTOs

Namespace DAL
Partial Public Class HorariosService

    ''' <summary>
    ''' Lists the timetable slots of one class in a date range that have no matching teacher
    ''' summary, one row per teacher expected to write it, with string columns Professor,
    ''' Disciplina, Dia and Tempo. It reads the slots, optionally narrowed to one teacher, then
    ''' reads the class's summaries for the same range. For each slot it gathers the dates already
    ''' summarised, and a slot whose own date is not among them is reported. IDProfessor 0 means
    ''' every teacher of the slot. DataInicio and DataFim are converted with UtilService.CDateMinha
    ''' and both go into SQLIsBetween as the range bounds.
    ''' </summary>
    Public Function DaSumariosFaltamPeloHorario(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ByVal DataInicio As String, _
                                                ByVal DataFim As String) As DataTable
        Dim SQLString As String = ""
        Dim dt As DataTable = New DataTable
        ' UtilService is used both through this instance, for GetDataSet, and through its shared
        ' members CDateMinha, SQLIsBetween and BuildIN.
        Dim _UtilService As UtilService = New UtilService()
        Dim _CursoService As CursoService = New CursoService
        Dim _ProfessorService As ProfessorService = New ProfessorService
        Dim _ProfessorWebServise As ProfessorWebServise = New ProfessorWebServise

        Dim DinicioSum As DateTime = UtilService.CDateMinha(DataInicio)
        Dim DFimSum As DateTime = UtilService.CDateMinha(DataFim)

        ' The column order here is the order of the values passed to dt.Rows.Add further down.
        dt.Columns.Add("Professor", GetType(String))
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Dia", GetType(String))
        dt.Columns.Add("Tempo", GetType(String))

        dt.AcceptChanges()

        'Carrega todo o horario da turma para criar os sumarios que faltam
        Dim dsHorario As New DataSet

        ' Slot query. The inner joins attach each entry's slot definition
        ' (Pk_AnoLectivoTempoLectivo, Tempo, start and end time) by matching
        ' HorarioData.TempoLectivo to the slot number, and tie that slot to an AnoLectivo row. The
        ' left join keeps entries whose Fk_OfertaTurno has no OfertaTurno row. WHERE, GROUP BY and
        ' ORDER BY are appended below as raw text.
        SQLString = DB.Select(HorarioData.Columns.Data, AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo, AnoLectivoTempoLectivo.Columns.Tempo,
                                                    AnoLectivoTempoLectivo.Columns.HoraInicio, AnoLectivoTempoLectivo.Columns.HoraTermo, HorarioData.Fk_OfertaTurnoColumn.QualifiedName, HorarioData.Fk_OfertaCurricularColumn.QualifiedName, HorarioData.Columns.Fk_Sala, OfertaTurno.NumeroColumn.QualifiedName).From(HorarioData.Schema).InnerJoin(AnoLectivoTempoLectivo.TempoColumn, HorarioData.TempoLectivoColumn).InnerJoin(BriteRix.DAL.AnoLectivo.Pk_AnoLectivoColumn, AnoLectivoTempoLectivo.Fk_AnoLectivoColumn).LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, HorarioData.Fk_OfertaTurnoColumn).BuildSqlStatement()

        ' Without a teacher filter, the WHERE limits rows to the class, the school and Ano of the
        ' AnoLectivo row, and the date range.
        If IDProfessor = 0 Then
            SQLString &= "WHERE (" & HorarioData.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & BriteRix.DAL.AnoLectivo.Columns.Fk_Escola & " = " & IDEscola & ") AND (" & BriteRix.DAL.AnoLectivo.Columns.Ano & " = " & AnoLectivo & ") AND (" & UtilService.SQLIsBetween(HorarioData.Columns.Data, DinicioSum, DFimSum) & ") "
        Else
            'Adiciona o filtro de professor quando existe filtro.
            SQLString &= "INNER JOIN " & Tables.ProfessorTurno & " "
            ' The teacher filter joins ProfessorTurno on the shift offer, so only entries whose
            ' shift offer has a ProfessorTurno row for IDProfessor survive. Entries without a
            ' shift are gathered separately by the second query below.
            SQLString &= "ON " & Tables.HorarioData & "." & HorarioData.Columns.Fk_OfertaTurno & " = " & Tables.ProfessorTurno & "." & ProfessorTurno.Columns.Fk_OfertaTurno & " "
            SQLString &= "WHERE (" & HorarioData.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & BriteRix.DAL.AnoLectivo.Columns.Fk_Escola & " = " & IDEscola & ") AND (" & BriteRix.DAL.AnoLectivo.Columns.Ano & " = " & AnoLectivo & ") AND (" & UtilService.SQLIsBetween(HorarioData.Columns.Data, DinicioSum, DFimSum) & ") AND (" & Tables.ProfessorTurno & "." & ProfessorTurno.Columns.Fk_Professor & " = " & IDProfessor & ") "
        End If
        'Ordena pelo dia e pelo tempo
        SQLString &= "GROUP BY " & HorarioData.Columns.Data & ", " & HorarioData.Columns.TempoLectivo & ", " & AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo & ", " & AnoLectivoTempoLectivo.Columns.Tempo & ", " & AnoLectivoTempoLectivo.Columns.HoraInicio & ", " & AnoLectivoTempoLectivo.Columns.HoraTermo & ", " & HorarioData.Fk_OfertaTurnoColumn.QualifiedName & ", " & HorarioData.Fk_OfertaCurricularColumn.QualifiedName & ", " & HorarioData.Columns.Fk_Sala & ", " & OfertaTurno.NumeroColumn.QualifiedName & " "
        ' Ordering by date and then slot number makes the reported rows come out chronologically;
        ' rows appended by the teacher branch below go after them.
        SQLString &= "ORDER BY " & HorarioData.Columns.Data & ", " & HorarioData.Columns.TempoLectivo & " "

        ' Tables(0) holds the single result set. Its rows are read below by column name: Data,
        ' Pk_AnoLectivoTempoLectivo, Tempo, HoraInicio, HoraTermo, FK_OfertaTurno,
        ' FK_OfertaCurricular and Numero.
        dsHorario = _UtilService.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLString)
        dsHorario.Tables(0).UnNullify()

        'Verifica se e filtro de professor
        If IDProfessor <> 0 Then
            'verifica se existem horas de turnos
            Dim daTurnos As New DataSet
            Dim lTurnosProf As New List(Of Integer)
            ' Curricular offer keys the teacher has in this class; they feed the IN list that
            ' picks the class's entries that have no shift.
            lTurnosProf = _ProfessorWebServise.GetListaFKOfertasCurricularesProfessor(IDProfessor, IDTurma)

            'verifica se tem alguma de horario
            SQLString = DB.Select(HorarioData.Columns.Data, AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo, AnoLectivoTempoLectivo.Columns.Tempo,
                                                         AnoLectivoTempoLectivo.Columns.HoraInicio, AnoLectivoTempoLectivo.Columns.HoraTermo, HorarioData.Fk_OfertaCurricularColumn.QualifiedName, HorarioData.Columns.Fk_Sala).From(HorarioData.Schema).InnerJoin(AnoLectivoTempoLectivo.TempoColumn, HorarioData.TempoLectivoColumn).InnerJoin(BriteRix.DAL.AnoLectivo.Pk_AnoLectivoColumn, AnoLectivoTempoLectivo.Fk_AnoLectivoColumn).LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, HorarioData.Fk_OfertaTurnoColumn).BuildSqlStatement()

            ' Same class, school, year and range filters as the main query, plus Fk_OfertaTurno =
            ' 0 and a curricular offer from the teacher's list, so this returns entries without a
            ' shift for the teacher's subjects.
            SQLString &= "WHERE (" & HorarioData.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & BriteRix.DAL.AnoLectivo.Columns.Fk_Escola & " = " & IDEscola & ") AND (" & BriteRix.DAL.AnoLectivo.Columns.Ano & " = " & AnoLectivo & ") AND (" & UtilService.SQLIsBetween(HorarioData.Columns.Data, DinicioSum, DFimSum) & ") " &
                        "AND (" & HorarioData.Fk_OfertaTurnoColumn.QualifiedName & " = 0) AND (" & HorarioData.Fk_OfertaCurricularColumn.QualifiedName & " IN " & UtilService.BuildIN(lTurnosProf, "") & ")"
            'Ordena pelo dia e pelo tempo
            SQLString &= "ORDER BY " & HorarioData.Columns.Data & ", " & HorarioData.Columns.TempoLectivo & " "

            daTurnos = _UtilService.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLString)

            ' Each extra entry is appended to the main result with values in the same positions as
            ' the main query's select list, with Fk_OfertaTurno and Numero set to 0. The table is
            ' not re-sorted, so these rows are checked after all the other rows.
            For Each r As DataRow In daTurnos.Tables(0).Rows
                'caso tenha turno adiciona ao filtro
                dsHorario.Tables(0).Rows.Add(r.Try("Data", New Date(1900, 1, 1)), r.Try("Pk_AnoLectivoTempoLectivo", 0), r.Try("Tempo", 0), r.Try("HoraInicio", ""), r.Try("HoraTermo", ""), 0, r.Try("Fk_OfertaCurricular", 0),
                                                 r.Try("Fk_Sala", 0), 0)
            Next
        End If

        Dim dsSumarios As New DataSet

        ' Summary query: all columns of ProfessorSumario plus the curricular offer of its
        ' DistribuicaoModulo and the shift number of its OfertaTurno. Both come through left
        ' joins, so summaries without either still load.
        SQLString = DB.Select(Tables.ProfessorSumario & ".*", DistribuicaoModulo.Fk_OfertaCurricularColumn.QualifiedName, OfertaTurno.NumeroColumn.QualifiedName).From(ProfessorSumario.Schema).LeftOuterJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn).LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn).BuildSqlStatement()
        ' Summaries are filtered only by class and DataSumario range. School, year and teacher are
        ' not applied, so any teacher's summary for the slot counts as done.
        SQLString &= "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DinicioSum, DFimSum) & ") "

        dsSumarios = _UtilService.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLString)

        dsSumarios.Tables(0).UnNullify()

        ' Keys of teacher name, discipline label, date, slot text and the teacher's shift offer
        ' already handled. The list is shared across all slots, so the same combination is never
        ' reported twice.
        Dim lDisciplinasADAR As New List(Of String)

        ' Tempo holds the slot's primary key, which is what ProfessorSumario.FK_TempoLectivo
        ' stores; numero is the shift number, set to 0 on the rows appended for the teacher
        ' filter.
        For Each r As DataRow In dsHorario.Tables(0).Rows
            Dim Tempo As Integer = r.Try("Pk_AnoLectivoTempoLectivo", 0)
            Dim pkOfertaTurno As Integer = r.Try("FK_OfertaTurno", 0)
            Dim OfertaCurricular As Integer = r.Try("FK_OfertaCurricular", 0)
            Dim numero As Integer = r.Try("Numero", 0)

            Dim Lsumarios As New List(Of Date)
            ' First match: summaries in the same slot with the same shift offer. For a row without
            ' a shift, this is every summary with FK_OfertaTurno 0 in that slot, whatever its
            ' curricular offer.
            For Each s As DataRow In dsSumarios.Tables(0).Select("FK_TempoLectivo = " & Tempo & " AND FK_OfertaTurno = " & pkOfertaTurno & "")
                Lsumarios.Add(UtilService.CDateMinha(s("DataSumario")))
            Next

            ' For a shift row, two more kinds of summary also close the slot: one from another
            ' shift offer with the same shift number and curricular offer, and one written for the
            ' whole offer with no shift. Example: an entry for shift offer 40, shift number 2,
            ' offer 9 is done by a summary of shift offer 55 with number 2 and offer 9 on that
            ' date and slot, or by one with shift offer 0, number 0 and offer 9.
            If pkOfertaTurno <> 0 Then
                'Adicionado 02-09-2011: Verifica se existe sumario para a unidade modular de turno por turno, para essa turma
                For Each t As DataRow In dsSumarios.Tables(0).Select("FK_TempoLectivo = " & Tempo & " AND FK_OfertaTurno <> " & pkOfertaTurno & " AND Numero = " & numero & " AND FK_OfertaCurricular = " & OfertaCurricular & "")
                    Lsumarios.Add(UtilService.CDateMinha(t("DataSumario")))
                Next

                For Each t As DataRow In dsSumarios.Tables(0).Select("FK_TempoLectivo = " & Tempo & " AND FK_OfertaTurno = 0 AND Numero = 0 AND FK_OfertaCurricular = " & OfertaCurricular & "")
                    Lsumarios.Add(UtilService.CDateMinha(t("DataSumario")))
                Next
            End If

            'Datas que nao tem sumario para fazer
            If Not Lsumarios.Contains(UtilService.CDateMinha(r("Data"))) Then
                'Adiciona ao datatable para mostrar os sumarios em falta
                Dim disciplinaComFormTec As String = ""
                Dim disciplinaExtensoFinal As String = ""
                ' Slot text such as "3 » start - end", built from the slot number and the slot's
                ' start and end times.
                Dim tempoTexto As String = r("Tempo") & " » " & r("HoraInicio") & " - " & r("HoraTermo")
                ' The matrix reached from the curricular offer supplies the component and option
                ' group behind the " - F. Técnica" suffix, and the Disciplina whose NomeExtenso
                ' heads the label.
                Dim _MatrizCurricular As MatrizCurricular = New MatrizCurricular(_CursoService.DaIDMatrizCurricularPelaOfertaCurricular(OfertaCurricular))

                If _MatrizCurricular.Fk_ComponenteFormacao = 14 And _MatrizCurricular.Fk_GrupoOpcaoDisciplinarHasValue Then
                    disciplinaComFormTec = " - F. Técnica"
                End If

                ' When CursoService.VerificaDisciplinaTemTurno returns True for the row's shift
                ' offer, a row without a shift gets " (T. Turnos)" and a shift row gets " (T",
                ' then the shift's Numero, then ")". pkOfertaTurno and r("FK_OfertaTurno") come
                ' from the same column, so the inner test sees the same value.
                If _CursoService.VerificaDisciplinaTemTurno(pkOfertaTurno) Then
                    If r("FK_OfertaTurno") = 0 Then
                        disciplinaExtensoFinal = " (T. Turnos)"
                    Else
                        ' The shift number comes from a fresh OfertaTurno load, not from the row's
                        ' Numero column.
                        Dim _OfertaTurno As OfertaTurno = New OfertaTurno(pkOfertaTurno)
                        disciplinaExtensoFinal = " (T" & _OfertaTurno.Numero & ")"
                    End If
                End If
                Dim _Disciplina As Disciplina = New Disciplina(_MatrizCurricular.Fk_Disciplina)
                ' Final label order is NomeExtenso, then the technical suffix, then the shift
                ' part, e.g. Name - F. Técnica (T2).
                disciplinaExtensoFinal = _Disciplina.NomeExtenso & disciplinaComFormTec & disciplinaExtensoFinal

                ' Teachers linked to this curricular offer. Each item carries its own shift offer,
                ' activity flag and Inicio/Fim period, which the loop below tests against the slot
                ' date.
                Dim pprof As List(Of DTOProfessoresDaDisciplina) = _ProfessorService.DaListaProfessoresTurmaDisciplina(OfertaCurricular)

                'Retira caso for filtro de professores
                If IDProfessor <> 0 Then
                    ' Filtered in two passes because removing items from pprof while For Each
                    ' walks it would throw.
                    Dim RemoverP As List(Of DTOProfessoresDaDisciplina) = New List(Of DTOProfessoresDaDisciplina)
                    For Each prof As DTOProfessoresDaDisciplina In pprof
                        If prof.FK_Professor <> IDProfessor Then
                            RemoverP.Add(prof)
                        End If
                    Next

                    For Each prof As DTOProfessoresDaDisciplina In RemoverP
                        pprof.Remove(prof)
                    Next
                End If

                ' Teachers already reported for this slot row, so a teacher with several shift
                ' offers in the same offer appears once on a row without a shift.
                Dim pAdicionados As New List(Of Integer)

                For Each prof As DTOProfessoresDaDisciplina In pprof
                    'Verifica se o professor estaa ativo
                    If prof.Inicio.Date > UtilService.CDateMinha(r("Data")) Then
                        Continue For
                    End If
                    If prof.Fim.Date < UtilService.CDateMinha(r("Data")) Then
                        Continue For
                    End If

                    Dim _Professor As DALIDENT.Professor

                    _Professor = New DALIDENT.Professor(prof.FK_Professor)

                    ' Deduplication key. It is recorded before the activity and shift checks, so a
                    ' combination first met for an inactive teacher, or for a teacher of another
                    ' shift, stays recorded even though no row was added.
                    Dim Sumariorow As String = _Professor.Nome & "#" & disciplinaExtensoFinal & "#" & r("Data") & "#" & tempoTexto & "#" & prof.FK_OfertaTurno

                    If lDisciplinasADAR.Contains(Sumariorow) Then
                        Continue For
                    Else
                        lDisciplinasADAR.Add(Sumariorow)
                    End If


                    'Adiciona apenas caso seja 0 para ver as que faltam
                    If r("FK_OfertaTurno") = 0 Then
                        ' A row without a shift is reported for every active teacher of the offer,
                        ' once per teacher through pAdicionados.
                        If prof.Activo = True Then
                            If Not pAdicionados.Contains(prof.FK_Professor) Then
                                dt.Rows.Add(_Professor.Nome, disciplinaExtensoFinal, CStr(r("Data")), tempoTexto)
                                pAdicionados.Add(prof.FK_Professor)
                            End If
                        End If
                    Else
                        ' A shift row is reported only for active teachers attached to that same
                        ' shift offer.
                        If prof.FK_OfertaTurno = r("FK_OfertaTurno") And prof.Activo = True Then
                            dt.Rows.Add(_Professor.Nome, disciplinaExtensoFinal, CStr(r("Data")), tempoTexto)
                        End If
                    End If

                Next
            End If
        Next

        ' Rows follow slot order as the loops met them; within a slot, teachers follow the order
        ' DaListaProfessoresTurmaDisciplina returned.
        Return dt
    End Function

    ''' <summary>
    ''' Lists missing summaries for every class that has timetable entries on one day, with the
    ''' class name in place of the day column. The class list comes from all HorarioData rows on
    ''' that date, regardless of school or year. Each class is then passed to
    ''' DaSumariosFaltamPeloHorario with IDProfessor 0 and the day as both range bounds, and that
    ''' call's school and year filters decide which classes yield rows.
    ''' </summary>
    Public Function DaSumariosFaltamNoDia(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal Dia As String) As DataTable
        Dim s As String = ""
        Dim dt As New DataTable
        Dim _UtilService As UtilService = New UtilService()
        Dim _CursoService As CursoService = New CursoService
        Dim _TurmaService As New TurmaService
        Dim _ProfessorService As ProfessorService = New ProfessorService

        Dim dicTurmas As New Generic.Dictionary(Of Integer, String)

        dt.Columns.Add("Professor", GetType(String))
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Turma", GetType(String))
        dt.Columns.Add("Tempo", GetType(String))

        dt.AcceptChanges()

        ' The DateTime is later passed to DaSumariosFaltamPeloHorario's String parameters, which
        ' turn it back into a date with CDateMinha.
        Dim dData As DateTime = UtilService.CDateMinha(Dia)

        Dim daDatas As New DataSet

        'Funcao que vai buscar as turmas que tem horario para o dia em causa
        s = DB.Select("DISTINCT " & HorarioData.Columns.Fk_Turma).From(HorarioData.Schema).BuildSqlStatement()
        ' Only the date selects classes, and the DISTINCT returns each class once.
        s &= "WHERE (" & UtilService.SQLDateEqual(HorarioData.Columns.Data, dData) & ") "

        daDatas = _UtilService.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, s)

        'Verifica quais os sumarios que estao a
        'faltar para cada uma das Turmas
        For Each r As DataRow In daDatas.Tables(0).Rows
            Dim PkTurma As Integer = r.Try("FK_Turma", 0)
            ' The name is looked up once per class and written into every row that class
            ' contributes.
            Dim NomeTurma As String = _TurmaService.DaNomeDaTurma(PkTurma)

            For Each rData As DataRow In DaSumariosFaltamPeloHorario(IDEscola, AnoLectivo, PkTurma, 0, dData, dData).Rows
                ' The Dia column of the per-class table is dropped, since every row falls on the
                ' requested day.
                dt.Rows.Add(rData("Professor"), rData("Disciplina"), NomeTurma, rData("Tempo"))
            Next
            dt.AcceptChanges()
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Every room, ordered by abbreviation and mapped to DTOHorarioSala with its key, SalaX and
    ''' abbreviation.
    ''' </summary>
    Public Function DaListaDeSalas() As List(Of DTOHorarioSala)
        Dim L = New List(Of DTOHorarioSala)
        Dim _SalaCollention As SalaCollection
        Dim qSalas As SubSonic.SqlQuery = DB.Select().From(Sala.Schema)

        _SalaCollention = qSalas.OrderAsc(Sala.Columns.Abreviatura).ExecuteAsCollection(Of SalaCollection)()

        For Each sal As Sala In _SalaCollention
            L.Add(New DTOHorarioSala(sal.Pk_Sala, sal.SalaX, sal.Abreviatura))
        Next

        Return L
    End Function

    ''' <summary>
    ''' Builds the list of subject entries a class can place on its timetable. Only curricular
    ''' offers of the class with CargaHoraria above 0 and at least one OfertaTurno row are read,
    ''' ordered by Ordem. A subject with one row becomes one entry; a subject with several becomes a
    ''' header entry plus one entry per shift. Shift offers found in DetalheH but not read from the
    ''' offer tables are appended with " (Apagado)" after the name.
    ''' </summary>
    Public Function DaListaDisciplinasPorTurmaParaHorario(ByVal IDTurma As Integer, DetalheH As List(Of DTOHorarioDatasDetalhes)) As List(Of DTOHorarioDisciplina)
        Dim _TurmaService As New TurmaService
        Dim _CursoService As New CursoService
        Dim LDisciplinas As New List(Of DTOHorarioDisciplina)
        Dim LDiscAdd As New List(Of String)
        Dim LTurnosadd As New List(Of String)

        ' Every selected column is grouped, and the shift offer key is among them, so the result
        ' holds one row per OfertaTurno of each offer. The inner join to OfertaTurno drops offers
        ' that have none.
        Dim dsDT As DataSet = DB.Select(New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "Nome", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(OfertaCurricular.OrdemColumn, "Ordem", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(OfertaCurricular.CargaHorariaColumn, "CargaHoraria", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Disciplina.SiglaColumn, "NomeAbreviado", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "IDMatriz", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", SubSonic.AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", SubSonic.AggregateFunction.GroupBy)
                                   ).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn,
                                              DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0).OrderAsc(OfertaCurricular.Columns.Ordem).ExecuteDataSet()

        For Each r As DataRow In dsDT.Tables(0).Rows
            Dim IDComponente As Integer = 0
            Dim DiciplinaFinal As String = ""
            Dim DisciplinaComFormTec As String = ""
            ' IDComponente stays 0 when the matrix has no component, which is why the count test
            ' below wraps the column in ISNULL with 0.
            If Not r("IDComponenteFormacao") Is DBNull.Value Then
                If (r("IDComponenteFormacao") = 14 And Not r("IDGrupoOpcaoDisciplinar") Is DBNull.Value) Then
                    DisciplinaComFormTec = " - F. Técnica"
                End If
                IDComponente = r("IDComponenteFormacao")
            End If

            Dim DisciplinaTurno As String = ""
            Dim DisciplinaTurnoCabecalho As String = ""

            ' Key for the header entry: IDDisciplina and IDComponente concatenated as text, e.g. 7
            ' and 14 give 714.
            Dim verificaDisciplinaTurno As String = r("IDDisciplina") & IDComponente

            ' Verifica a coluna IDOFERTATURNO e se tem horario ou nao
            If dsDT.Tables(0).Select("IDDisciplina = " & CInt(r("IDDisciplina")) & " AND ISNULL(IDComponenteFormacao, 0) = " & IDComponente & "").Length > 1 Then
                ' The subject has more than one row for the same component, meaning several
                ' shifts. The " (T. Turnos)" header is emitted only for the first of them, and
                ' then each row adds its own "(T<n>)" entry. Example: a subject with shifts 1 and
                ' 2 and the technical suffix gives Name (T. Turnos) - F. Técnica, Name (T1) - F.
                ' Técnica and Name (T2) - F. Técnica.
                If Not LDiscAdd.Contains(verificaDisciplinaTurno) Then
                    LDiscAdd.Add(verificaDisciplinaTurno)
                    DisciplinaTurnoCabecalho = r("Nome") & " (T. Turnos)" & DisciplinaComFormTec
                End If

                DisciplinaTurno = r("Nome") & " (T" & r("NumeroTurno") & ")" & DisciplinaComFormTec
            Else
                ' A subject with only one row gets its plain name plus any technical suffix.
                DisciplinaTurno = r("Nome") & DisciplinaComFormTec
            End If

            If Not DisciplinaTurnoCabecalho = "" Then
                ' The header entry carries 0 for shift number and shift offer key. Only those
                ' zeros and its label tell it apart from the per-shift entries.
                LDisciplinas.Add(New DTOHorarioDisciplina(True, IDTurma, r.Try("IDDisciplina", 0), r.Try("NomeAbreviado", ""), DisciplinaTurnoCabecalho, 0, r.Try("IDMatriz", 0), 0, 0, r.Try("IDOfertaCurricular", 0)))
            End If
            LDisciplinas.Add(New DTOHorarioDisciplina(True, IDTurma, r.Try("IDDisciplina", 0), r.Try("NomeAbreviado", ""), DisciplinaTurno, 0, r.Try("IDMatriz", 0), r.Try("NumeroTurno", 0), r.Try("IDOfertaTurno", 0), r.Try("IDOfertaCurricular", 0)))
            ' Records each read shift offer with its curricular offer as
            ' "IDOfertaTurno#IDOfertaCurricular", the same format checked against DetalheH below.
            LTurnosadd.Add(r.Try("IDOfertaTurno", 0) & "#" & r.Try("IDOfertaCurricular", 0))
        Next

        'Adiciona as disciplinas apagadas que ja tenham passado no Horário.
        If Not DetalheH Is Nothing Then
            For Each r As DTOHorarioDatasDetalhes In DetalheH
                ' Only DetalheH items with a shift offer are checked; items with Fk_OfertaTurno 0
                ' are never added back.
                If r.Fk_OfertaTurno <> 0 Then
                    Dim verificaTurno As String = r.Fk_OfertaTurno & "#" & r.FK_OfertaCurricular
                    If Not LTurnosadd.Contains(verificaTurno) Then
                        ' The subject, matrix and shift number of the missing entry are resolved
                        ' from the item's keys.
                        Dim pkDisciplina As Integer = _CursoService.DaIDDisciplinaPelaOfertaCurricular(r.FK_OfertaCurricular)
                        Dim pkMatriz As Integer = _CursoService.DaIDMatrizCurricularPelaOfertaCurricular(r.FK_OfertaCurricular)
                        Dim _OfertaTurno As New OfertaTurno(r.Fk_OfertaTurno)
                        Dim _Disciplina As New Disciplina(pkDisciplina)

                        'Adiciona a Lista de Disciplinas a Disciplinas Apagadas.
                        LDisciplinas.Add(New DTOHorarioDisciplina(True, IDTurma, pkDisciplina, _Disciplina.NomeReduzido, _Disciplina.NomeExtenso & " (Apagado)", 0, pkMatriz, _OfertaTurno.Numero, r.Fk_OfertaTurno, r.FK_OfertaCurricular))
                    End If

                End If
            Next
        End If

        Return LDisciplinas
    End Function


    ''' <summary>
    ''' Creates timetable entries for one weekday, slot, class, room and shift offer on each date
    ''' from inicio to fim that is listed in lDatas. The curricular offer is taken from the
    ''' OfertaTurno row of idOfertaTurno. All new rows go out in one BatchSave under UtilizadorLOG.
    ''' </summary>
    Public Sub CriaCelulasHorario(ByVal inicio As Date, ByVal fim As Date, ByVal diaSemana As DayOfWeek, ByVal tempo As Integer, ByVal idTurma As Integer, ByVal idSala As Integer, _
                                  ByVal idOfertaTurno As Integer, ByVal lDatas As List(Of Date), ByVal UtilizadorLOG As String)
        Dim LHorario As New HorarioDataCollection
        Dim _OfertaTurno As New OfertaTurno(idOfertaTurno)
        Dim idOfertaCurricular As Integer = _OfertaTurno.Fk_OfertaCurricular
        ' Starting one day early and adding a day at the top of the loop visits every date from
        ' inicio to fim inclusive. Example: inicio Monday 1 and fim Friday 5 visit 1 through 5.
        Dim incremento As Date = inicio.AddDays(-1)
        While incremento < fim
            incremento = incremento.AddDays(1)
            If incremento.DayOfWeek = diaSemana Then
                ' Contains compares the whole Date value, so lDatas entries match only when their
                ' time of day equals inicio's. Dates of the right weekday that are not in the list
                ' are skipped.
                If Not lDatas.Contains(incremento) Then
                    Continue While
                End If
                Dim nHorarioData As HorarioData = New HorarioData
                nHorarioData.Data = incremento
                nHorarioData.Fk_OfertaTurno = idOfertaTurno
                nHorarioData.Fk_OfertaCurricular = idOfertaCurricular
                nHorarioData.Fk_Sala = idSala
                nHorarioData.Fk_Turma = idTurma
                nHorarioData.TempoLectivo = tempo
                LHorario.Add(nHorarioData)
            End If
        End While
        LHorario.BatchSave(UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Repeats a weekly template over a range of days: one DTOHorarioSemanal per slot, holding a
    ''' DTOHorarioDatas for each weekday. The range runs from the Monday after the template's
    ''' Saturday, or from DataInicio's week, up to DataFim. The class's existing entries in that
    ''' range are deleted first. The loop then skips days before DataInicio, days outside the year's
    ''' periods, holidays, Sundays and, with semanasAlternadas, every other week, and saves the
    ''' template rows for each kept day in one BatchSave. An empty template returns before anything
    ''' is deleted, and the class comes from the first template item.
    ''' </summary>
    Public Sub CopiaHorarioParaFuturo(ByVal listaOriginal As List(Of DTOHorarioSemanal), ByVal DataInicio As String, ByVal DataFim As Date, ByVal AnoLetivo As Integer, ByVal semanasAlternadas As Boolean, ByVal IP As String, ByVal Utilizador As String, ByVal UtilizadorLOG As String)
        Dim _UtilService As New UtilService
        If listaOriginal.Count = 0 Then
            Exit Sub
        End If
        Dim _AnoLectivoService As New AnoLectivoService

        'Começar a guardar o horário a partir da data 
        Dim dataFinalCorrecta As Date = listaOriginal(0).Sabado.Data.AddDays(2)
        ' Alternating-week flag. It flips on each Sunday, so the week that opens the range is
        ' False and the following week is True.
        Dim TerAlt As Boolean = False
        ' Collects every new row for the single BatchSave at the end.
        Dim novoHorario As New HorarioDataCollection
        'Funcao que verifica se e seno o filtro resume as Datas
        If Not DataInicio = "" Then
            ' Week of DataInicio as returned by DaDatasSemana; only its Saturday and its Monday
            ' are used.
            Dim lDatasdaSemana As List(Of Date) = _UtilService.DaDatasSemana(UtilService.CDateMinha(DataInicio), True)
            For i As Integer = 0 To lDatasdaSemana.Count - 1
                If lDatasdaSemana(i).DayOfWeek = DayOfWeek.Saturday Then
                    ' A DataInicio in a week other than the template's own moves the start to the
                    ' Monday of that week. Example: template Saturday 12 gives Monday 14;
                    ' DataInicio Thursday 17 is in the week of 14, so the start stays 14 and the
                    ' day loop skips 14–16.
                    If lDatasdaSemana(i).AddDays(2) <> dataFinalCorrecta Then
                        dataFinalCorrecta = (From d As Date In lDatasdaSemana Where d.DayOfWeek = DayOfWeek.Monday Select d).FirstOrDefault.Date
                        Exit For
                    Else
                        Exit For
                    End If
                End If
            Next
        End If

        If semanasAlternadas Then
            ' Alternating deletion starts at the same date and flips on the same Sundays as the
            ' copy loop below. It therefore clears every day of the weeks that loop writes into,
            ' including their Sundays and holidays.
            ApagaRegistosNoIntervaloSemanasAlternadas(dataFinalCorrecta, DataFim, listaOriginal(0).FK_Turma, IP, Utilizador)
        Else
            ' Deletion covers every day from dataFinalCorrecta, or from a later DataInicio, to
            ' DataFim, including days the loop below skips (outside the year's periods, holidays);
            ' those days are left with no entries.
            Dim dataApagar As Date = dataFinalCorrecta
            If Not DataInicio = "" AndAlso UtilService.CDateMinha(DataInicio).Date > dataApagar Then dataApagar = UtilService.CDateMinha(DataInicio).Date
            ApagaRegistosApartirDe(dataApagar, DataFim, listaOriginal(0).FK_Turma, IP, Utilizador)
        End If

        ' DateDiff counts whole days, so the loop covers dataFinalCorrecta through DataFim
        ' inclusive.
        For i As Integer = 0 To DateDiff(DateInterval.Day, dataFinalCorrecta, DataFim)
            Dim dataactual As Date = dataFinalCorrecta.AddDays(i)
            If dataactual.DayOfWeek = DayOfWeek.Sunday Then
                TerAlt = Not TerAlt
            End If

            'Verifica se e para Applicar semanas alternadas
            If semanasAlternadas Then
                ' Example with the range starting Monday 14: days 14 to 19 are skipped, Sunday 20
                ' flips the flag, 21 to 26 are written, and Sunday 27 flips it back.
                If TerAlt = False Then
                    Continue For
                End If
            End If

            If Not DataInicio = "" Then
                'Verifica se a Data e maior que a Data Original.
                If UtilService.CDateMinha(DataInicio).Date > dataactual.Date Then
                    Continue For
                End If
            End If

            'Nao continua gerar horario para alem da data final
            If dataactual.Date > DataFim.Date Then
                Exit For
            End If
            If Not _AnoLectivoService.CheckDataDentroLimitesPeriodos(AnoLetivo, dataactual) Then
                Continue For
            ElseIf _UtilService.Datas.DiaFeriado(dataactual) Then
                'Verifica se o Dia é feriado e NAO grava taxas, cancela gravação
                Continue For
            End If

            ' Each template item is one slot. The weekday of the current day picks which of its
            ' six day objects supplies the detail list.
            For Each horario As DTOHorarioSemanal In listaOriginal
                Dim listaDEtalhes As New List(Of DTOHorarioDatasDetalhes)
                Select Case dataactual.DayOfWeek
                    Case DayOfWeek.Monday
                        listaDEtalhes = horario.Segunda.DetalhesHorario
                    Case DayOfWeek.Tuesday
                        listaDEtalhes = horario.Terca.DetalhesHorario
                    Case DayOfWeek.Wednesday
                        listaDEtalhes = horario.Quarta.DetalhesHorario
                    Case DayOfWeek.Thursday
                        listaDEtalhes = horario.Quinta.DetalhesHorario
                    Case DayOfWeek.Friday
                        listaDEtalhes = horario.Sexta.DetalhesHorario
                    Case DayOfWeek.Saturday
                        listaDEtalhes = horario.Sabado.DetalhesHorario
                    Case DayOfWeek.Sunday
                        ' Continue For here continues the template loop, so a Sunday adds nothing
                        ' for any slot.
                        Continue For
                End Select

                ' One new row per detail, copying shift offer, room and curricular offer from the
                ' template and the slot number from the template item. The template's own keys and
                ' dates are not reused.
                For Each detalheHorario As DTOHorarioDatasDetalhes In listaDEtalhes
                    Dim nHorario As HorarioData = New HorarioData
                    nHorario.Data = dataactual
                    nHorario.Fk_OfertaTurno = detalheHorario.Fk_OfertaTurno
                    nHorario.Fk_Sala = detalheHorario.FK_Sala
                    nHorario.Fk_Turma = horario.FK_Turma
                    nHorario.TempoLectivo = horario.Tempo
                    nHorario.Fk_OfertaCurricular = detalheHorario.FK_OfertaCurricular
                    novoHorario.Add(nHorario)
                Next
            Next
        Next

        ' The rows are saved together, after the deletion above has already run as its own
        ' statement.
        novoHorario.BatchSave(UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Loads each room by PK_Sala, overwrites its abbreviation and name from the DTO and saves it
    ''' under UtilizadorLOG, one save per room.
    ''' </summary>
    Sub GravaSalas(ByVal L As List(Of DTOHorarioSala), ByVal UtilizadorLOG As String)
        For Each L2 In L
            Dim _Sala As New Sala(L2.PK_Sala)
            _Sala.Abreviatura = L2.Abreviatura
            _Sala.SalaX = L2.Sala
            _Sala.Save(UtilizadorLOG)
        Next
    End Sub

    ''' <summary>
    ''' Writes the detail list of one DTOHorarioDatas. Each detail's PK_HorarioDatas loads that row;
    ''' the date, class and slot come from the arguments and the rest from the detail. All rows are
    ''' sent in one BatchSave.
    ''' </summary>
    Public Sub CriarDisciplinaSenaoExistir(ByVal horario As DTOHorarioDatas, ByVal fkTurma As Integer, ByVal tempo As Integer, ByVal UtilizadorLOG As String)
        Dim novoHorario As New HorarioDataCollection
        For Each detalheHorario As DTOHorarioDatasDetalhes In horario.DetalhesHorario
            Dim nHorario As HorarioData = New HorarioData(detalheHorario.PK_HorarioDatas)
            nHorario.Data = horario.Data
            nHorario.Fk_OfertaTurno = detalheHorario.Fk_OfertaTurno
            nHorario.Fk_Sala = detalheHorario.FK_Sala
            nHorario.Fk_Turma = fkTurma
            nHorario.TempoLectivo = tempo
            nHorario.Fk_OfertaCurricular = detalheHorario.FK_OfertaCurricular
            novoHorario.Add(nHorario)
        Next
        novoHorario.BatchSave(UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Logs once, with Descricao and the caller's IP and user, then deletes in one statement every
    ''' HorarioData row whose key is in idsHorario.
    ''' </summary>
    Public Sub ApagaDisciplinaSeNaoChecked(ByVal idsHorario As List(Of Integer), ByVal Utilizador As String, ByVal IP As String, ByVal Descricao As String)
        Dim _LogService As New LogService
        _LogService.SaveLog("APAGOU HORÁRIO DIA - Janela de Disciplinas", IP, Descricao, "", Nothing, Utilizador)

        DB.Delete().From(HorarioData.Schema).Where(HorarioData.Columns.Pk_HorarioDatas).In(idsHorario).Execute()
    End Sub

    ''' <summary>
    ''' Deletes the room row by key; VerificaPodeApagarSala reports whether timetable entries still
    ''' point at it.
    ''' </summary>
    Public Sub ApagaSala(ByVal IDSala As Integer)
        Sala.Delete(IDSala)
    End Sub

    ''' <summary>
    ''' Deletes a class's entries with Data from dataInicio to DataFim, both ends included, after
    ''' logging the range.
    ''' </summary>
    Public Sub ApagaRegistosApartirDe(ByVal dataInicio As Date, ByVal DataFim As Date, ByVal idTurma As Integer, ByVal IP As String, ByVal Utilizador As String)
        Dim _LOG As New LogService
        _LOG.SaveLog("APAGOU HORARIO A PARTIR DE", IP, "Apagou PKTurma: " & idTurma & " de " & dataInicio.ToShortDateString & " ate " & DataFim.ToShortDateString & "", "", Nothing, Utilizador)
        DB.Delete().From(HorarioData.Schema).Where(HorarioData.Columns.Fk_Turma).IsEqualTo(idTurma).And(HorarioData.Columns.Data).IsGreaterThanOrEqualTo(dataInicio).And(HorarioData.Columns.Data).IsLessThanOrEqualTo(DataFim).Execute()
    End Sub

    ''' <summary>
    ''' Same as the overload above, but limited to one shift offer; the log text is the same and
    ''' does not name the shift offer.
    ''' </summary>
    Public Sub ApagaRegistosApartirDe(ByVal dataInicio As Date, ByVal DataFim As Date, ByVal idTurma As Integer, ByVal idOfertaturno As Integer, ByVal IP As String, _
                                      ByVal Utilizador As String)
        Dim _LOG As New LogService
        _LOG.SaveLog("APAGOU HORARIO A PARTIR DE", IP, "Apagou PKTurma: " & idTurma & " de " & dataInicio.ToShortDateString & " ate " & DataFim.ToShortDateString & "", "", Nothing, Utilizador)
        DB.Delete().From(HorarioData.Schema).Where(HorarioData.Columns.Fk_Turma).IsEqualTo(idTurma).And(HorarioData.Columns.Data).IsGreaterThanOrEqualTo(dataInicio).And(HorarioData.Columns.Data).IsLessThanOrEqualTo(DataFim).And( _
                                    HorarioData.Columns.Fk_OfertaTurno).IsEqualTo(idOfertaturno).Execute()
    End Sub

    ''' <summary>
    ''' Deletes a class's entries only in alternate weeks of the range, with one DELETE per day. The
    ''' flag starts False and flips on each Sunday, so days before the first Sunday are kept, the
    ''' week from that Sunday is cleared, the next is kept, and so on. Example: dataInicio Monday 14
    ''' keeps 14 to 19, clears Sunday 20 to Saturday 26, then keeps 27 to Saturday 2 of the next
    ''' month. CopiaHorarioParaFuturo writes with the same rule.
    ''' </summary>
    Public Sub ApagaRegistosNoIntervaloSemanasAlternadas(ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal pkTurma As Integer, ByVal IP As String, _
                                                         ByVal Utilizador As String)
        Dim TerAlt As Boolean = False

        Dim _LOG As New LogService
        _LOG.SaveLog("APAGOU HORARIO SEMANAS ALTERNADAS", IP, "Apagou PKTurma: " & pkTurma & " de " & dataInicio.ToShortDateString & " ate " & dataTermo.ToShortDateString & "", "", Nothing, Utilizador)

        For i As Long = 0 To DateDiff(DateInterval.Day, dataInicio, dataTermo)
            Dim dataactual As Date = dataInicio.AddDays(i)

            If dataactual.DayOfWeek = DayOfWeek.Sunday Then
                TerAlt = Not TerAlt
            End If

            'Verifica se é para apagar valor
            If TerAlt = False Then
                Continue For
            End If

            DALIDENT.DB.Delete().From(HorarioData.Schema).Where(HorarioData.Columns.Fk_Turma).IsEqualTo(pkTurma).And(HorarioData.Columns.Data).IsEqualTo(dataactual).Execute()
        Next
    End Sub

    ''' <summary>
    ''' Apaga os registos de um determinado dia para uma turma
    ''' </summary>
    ''' <param name="data">data a apagar</param>
    ''' <param name="idTurma">turma a apagar o dia</param>
    ''' <remarks></remarks>
    Public Sub ApagaRegistoDia(ByVal data As Date, ByVal idTurma As Integer, ByVal NomeFicheiro As String, ByVal Ficheiro As Byte(), ByVal Utilizador As String, ByVal IP As String)
        ' The log record also stores NomeFicheiro and the Ficheiro bytes before the day is
        ' deleted.
        Dim _LOG As New LogService
        _LOG.SaveLog("APAGOU HORÁRIOS", IP, "Apagou Horário do dia (" & data.ToShortDateString & ") da Turma (" & idTurma & ")", NomeFicheiro, Ficheiro, Utilizador)

        ' Removes every entry of the class whose Data equals data, across all slots.
        DB.Delete().From(HorarioData.Schema).Where(HorarioData.Columns.Fk_Turma).IsEqualTo(idTurma).And(HorarioData.Columns.Data).IsEqualTo(data).Execute()
    End Sub

    ''' <summary>
    ''' Apaga os registos de um determinado dia para uma turma
    ''' </summary>
    ''' <param name="dataInicio">Data de inicio a apagar</param>
    ''' <param name="DataFim">Data final a apagar</param>
    ''' <param name="idTurma">turma a apagar o dia</param>
    ''' <remarks></remarks>
    Public Sub ApagaRegistoDiaDaSemana(ByVal dataInicio As Date, ByVal DataFim As Date, ByVal idTurma As Integer, ByVal NomeFicheiro As String, ByVal Ficheiro As Byte(), ByVal Utilizador As String, ByVal IP As String)
        ' Deletes the class's entries on every date in the range that falls on dataInicio's
        ' weekday, logging each date with the same file attached before its delete. Example:
        ' Wednesday 3 to Wednesday 24 clears 3, 10, 17 and 24 and writes four log records.
        Dim _LOG As New LogService

        Dim Dia As DayOfWeek = dataInicio.DayOfWeek

        'Ciclo for para apagar todas as datas do horario se no periodo definido pelo user estas existirem
        For i As Integer = 0 To DateDiff(DateInterval.Day, dataInicio, DataFim)
            Dim data As Date = DateAdd(DateInterval.Day, i, dataInicio)
            If data.DayOfWeek = Dia Then
                _LOG.SaveLog("APAGOU HORÁRIOS", IP, "Apagou Horário do dia (" & data.ToShortDateString & ") da Turma (" & idTurma & ")", NomeFicheiro, Ficheiro, Utilizador)
                DB.Delete().From(HorarioData.Schema).Where(HorarioData.Columns.Fk_Turma).IsEqualTo(idTurma).And(HorarioData.Columns.Data).IsEqualTo(data).Execute()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Apaga os horários de todas as turmas de um ano letivo entre duas datas
    ''' </summary>
    ''' <param name="dataInicio">Data de inicio a apagar</param>
    ''' <param name="DataFim">Data final a apagar</param>
    ''' <param name="AnoLetivo">ano letivo das turmas</param>
    ''' <remarks></remarks>
    Public Sub ApagaHorarios_Auxilio(ByVal dataInicio As Date, ByVal DataFim As Date, ByVal AnoLetivo As Integer, ByVal Utilizador As String, ByVal IP As String)

        ' Logs once, then one raw DELETE removes every HorarioData row whose Data is in the range,
        ' for any class whose AnoLectivo equals AnoLetivo. SQLIsBetween builds the date test.
        Dim _LOG As New LogService
        Dim SQLString As String = ""

        _LOG.SaveLog("APAGOU HORÁRIOS AUXILIO", IP, Utilizador & " - Apagou Horários do Dia (" & dataInicio.ToShortDateString & ") Até ao Dia (" & DataFim.ToShortDateString & ")", "", Nothing, Utilizador)

        SQLString = "DELETE FROM " & Tables.HorarioData & " "
        SQLString &= "WHERE (" & HorarioData.Fk_TurmaColumn.QualifiedName & " IN (SELECT " & Turma.Pk_TurmaColumn.QualifiedName & " FROM " & Tables.Turma & " WHERE (" & Turma.AnoLectivoColumn.QualifiedName & ") = " & AnoLetivo & ")) "
        SQLString &= "AND (" & UtilService.SQLIsBetween(HorarioData.Columns.Data, dataInicio, DataFim) & ") "

        UtilService.ExecuteSQL(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLString)

    End Sub

    ''' <summary>
    ''' Starts from the week UtilService.DaDatasSemanaPosteriorMaisProximaSemFeriados gives for data
    ''' and checks whether every non-Saturday date of it has at least one HorarioData row between
    ''' its Monday and Friday. If a date lacks entries, it moves to the following Monday (Friday
    ''' plus 3) and recurses while that Monday lies between inicio1P and fim3P; otherwise it returns
    ''' the week it has. The result is the first week from data onward whose weekdays all have
    ''' entries, or the last week checked once the limits are passed.
    ''' </summary>
    Public Function DaDatasSemanaPosteriorMaisProximaSemFeriadosEComHorarios(ByVal data As Date, ByVal inicio1P As Date, ByVal fim3P As Date) As List(Of Date)
        Dim _UtilService As New UtilService
        Dim LData As List(Of Date) = _UtilService.DaDatasSemanaPosteriorMaisProximaSemFeriados(data, False)
        ' List.Find returns Nothing, the default Date, when no Monday or Friday is in the list,
        ' and that value then bounds the query.
        Dim dInicio As DateTime = LData.Find(Function(x) x.DayOfWeek = DayOfWeek.Monday)
        Dim dFim As DateTime = LData.Find(Function(x) x.DayOfWeek = DayOfWeek.Friday)

        ' The query is not filtered by class, so any class's entry makes a date count.
        Dim dtHorarioSemanaData As DataTable = DB.Select("DISTINCT " & HorarioData.Columns.Data & " Data").From(HorarioData.Schema).Where(HorarioData.Columns.Data).IsBetweenAnd(dInicio, dFim).ExecuteDataSet().Tables(0)
        Dim LHorarioSemanaData As List(Of DateTime) = dtHorarioSemanaData.Distinct(Of DateTime)("Data")
        ' Saturday is left out of the comparison, so a week counts as scheduled without Saturday
        ' entries. LDatas is a deferred query, evaluated again by each Count.
        Dim LDatas As IEnumerable(Of DateTime) = (From x In LData Where x.DayOfWeek <> DayOfWeek.Saturday)

        'Verifica se existe algum dia da semana (Matriz Data) que não tenha horário no futuro (Horário Data)
        If LHorarioSemanaData.Intersect(LDatas).Count <> LDatas.Count() Then
            ' Example: for the week of Monday 14 with Wednesday 16 lacking entries, nDt is Monday
            ' 21; if 21 lies within the limits, the search repeats from there.
            Dim nDt As DateTime = dFim.AddDays(3)
            'Verifica se a data (Semana Futura) cai noutro periodo lectivo sem horário
            If UtilService.DataEntreLimites(nDt, inicio1P, fim3P) Then
                Return DaDatasSemanaPosteriorMaisProximaSemFeriadosEComHorarios(nDt, inicio1P, fim3P)
            Else
                Return LData
            End If
        Else
            Return LData
        End If
    End Function

#Region "Devolve sumarios associados a um determinado horario de uma turma"

    ''' <summary>
    ''' Builds the message that blocks deleting timetable entries that already have a summary. The
    ''' keys of LPKsHorarioApagar are HorarioData keys and the values are the labels shown. Each
    ''' stored entry is matched to summaries with the same class, shift offer, date, slot number and
    ''' curricular offer. Returns an empty string when nothing matches; otherwise it returns the
    ''' header, one " » label" line per blocked entry and the closing sentence.
    ''' </summary>
    Public Function CheckHorarioJaComSumario(ByVal LPKsHorarioApagar As Generic.Dictionary(Of Integer, String)) As String
        Dim SQLString As String = ""
        Dim strRetorno As String = ""
        Dim _UtilService As New UtilService()
        Dim dsSumarios As DataSet

        For Each pkH As Integer In LPKsHorarioApagar.Keys
            ' For an Integer, Nothing is 0, so both tests skip the same keys.
            If pkH = Nothing Or pkH = 0 Then
                'É uma disciplina nova no horario
                Continue For
            End If
            Dim _Horario As HorarioData = New HorarioData(pkH)
            ' A key that loads no stored row is treated like a new entry and never blocks.
            If _Horario.IsNew Then
                Continue For
            End If

            SQLString = "SELECT " & ProfessorSumario.Columns.Pk_ProfessorSumario & " "
            SQLString &= "FROM " & Tables.ProfessorSumario & " INNER JOIN "
            ' The slot join maps the summary's FK_TempoLectivo, a slot primary key, to the slot
            ' number held in HorarioData.TempoLectivo. The DistribuicaoModulo join supplies the
            ' summary's curricular offer.
            SQLString &= "" & Tables.AnoLectivoTempoLectivo & " ON " & ProfessorSumario.Fk_TempoLectivoColumn.QualifiedName & " = " & AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn.QualifiedName & " INNER JOIN "
            SQLString &= "" & Tables.DistribuicaoModulo & " ON " & ProfessorSumario.Fk_DistribuicaoModuloColumn.QualifiedName & " = " & DistribuicaoModulo.Pk_DistribuicaoModuloColumn.QualifiedName & " "
            SQLString &= "WHERE (" & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = " & _Horario.Fk_Turma & ") AND (" & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " = " & _Horario.Fk_OfertaTurno & ") AND (" & UtilService.SQLDateEqual(ProfessorSumario.DataSumarioColumn.QualifiedName, _Horario.Data.Date) & ") "
            SQLString &= " AND (" & AnoLectivoTempoLectivo.TempoColumn.QualifiedName & " = " & _Horario.TempoLectivo & ")  AND (" & DistribuicaoModulo.Fk_OfertaCurricularColumn.QualifiedName & " = " & _Horario.Fk_OfertaCurricular & ") "
            ' Grouped on the key only; a single returned row is enough to block the entry.
            SQLString &= "GROUP BY " & ProfessorSumario.Columns.Pk_ProfessorSumario & " "

            dsSumarios = _UtilService.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLString)
            If dsSumarios.Tables(0).Rows.Count > 0 Then
                strRetorno &= vbNewLine & " »" & " " & LPKsHorarioApagar.Item(pkH)
            End If
        Next

        If Trim(strRetorno) <> "" Then
            strRetorno = "Não é possivel eliminar a(s) seguinte(s) Disciplina(s): " & vbNewLine & strRetorno & vbNewLine & vbNewLine & "Já existem sumários realizados."
        End If

        Return strRetorno
    End Function

    ''' <summary>
    ''' Returns a class's entries on one day as Horario objects, one per entry and teacher, with
    ''' start and end times taken from the year's slot definitions. The query's inner joins keep
    ''' only entries whose curricular offer leads to a discipline, whose shift offer row exists and
    ''' which has at least one ProfessorTurno row; the room is optional. Teacher names come from one
    ''' extra query keyed by the teachers found. An Ano with no AnoLectivo row returns an empty
    ''' list, and rows whose slot number has no definition are skipped.
    ''' </summary>
    Shared Function DaHorarioDia(ByVal idTurma As Integer, ByVal dia As DateTime, ByVal anoLectivo As Integer) As List(Of Horario)
        Dim dtData As DataTable
        Dim L As New List(Of Horario)
        Dim _lAno As AnoLectivoCollection
        Dim dicNumeroProfessor As Generic.Dictionary(Of Integer, String)

        Dim _connection As String = SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString
        Dim LTempos, LProfessores As List(Of Integer)
        Dim LatlList As AnoLectivoTempoLectivoCollection

        ' Selecting ProfessorTurno.Fk_Professor along with the DISTINCT yields one row per entry
        ' and teacher.
        dtData = MilaLia.Core.SQL.Q(_connection,
                    DB.Select(" distinct " & HorarioData.Columns.Pk_HorarioDatas, HorarioData.Columns.Data, HorarioData.Columns.TempoLectivo, HorarioData.Columns.Fk_OfertaTurno, HorarioData.Columns.Fk_OfertaCurricular,
                              OfertaTurno.Columns.Numero, Sala.Columns.Abreviatura, HorarioData.Columns.Fk_Sala,
                              Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, ProfessorTurno.Columns.Fk_Professor).From(HorarioData.Schema).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, HorarioData.Fk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, HorarioData.Fk_OfertaTurnoColumn).InnerJoin(ProfessorTurno.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).LeftOuterJoin(Sala.Pk_SalaColumn, HorarioData.Fk_SalaColumn).BuildSqlStatement() &
        " Where " & HorarioData.Fk_TurmaColumn.QualifiedName & " = " & idTurma & " And " & HorarioData.Columns.Data & " between '" & dia.toSqlDate() & "' and '" & dia.toSqlDate() & "' ")

        ' Distinct slot numbers and teacher keys, so names and slot definitions each load with a
        ' single query.
        LTempos = dtData.Distinct(HorarioData.Columns.TempoLectivo)
        LProfessores = dtData.Distinct(ProfessorTurno.Columns.Fk_Professor)

        dicNumeroProfessor = DALIDENT.DB.Select().From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Pk_Professor).In(LProfessores).ExecuteAsCollection(Of DALIDENT.ProfessorCollection)().ToDictionary(Function(x) x.Pk_Professor, Function(x) x.Nome)

        ' AnoLectivo rows are matched on Ano only, and the first one returned supplies the slot
        ' definitions.
        _lAno = DB.Select().From(BriteRix.DAL.AnoLectivo.Schema).Where(BriteRix.DAL.AnoLectivo.Columns.Ano).IsEqualTo(anoLectivo).ExecuteAsCollection(Of AnoLectivoCollection)()

        If _lAno.Count = 0 Then
            Return L
        End If

        LatlList = DB.Select().From(AnoLectivoTempoLectivo.Schema).Where(AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo).IsEqualTo(_lAno.First.Pk_AnoLectivo).And(AnoLectivoTempoLectivo.Columns.Tempo).In(LTempos) _
         .ExecuteAsCollection(Of AnoLectivoTempoLectivoCollection)()

        Dim _At As AnoLectivoTempoLectivo

        For Each r As DataRow In dtData.Rows
            ' Matches the row's slot number to a loaded definition by its Tempo.
            _At = LatlList.FirstOrDefault(Function(x) x.Tempo = CDbl(r.Try(HorarioData.Columns.TempoLectivo)))

            Dim s As String
            Dim e As String

            If _At Is Nothing Then
                Continue For
            End If

            s = _At.HoraInicio
            e = _At.HoraTermo

            ' Argument order follows the Horario constructor: NomeExtenso goes in both as
            ' disciplina and as disciplinaExtenso, the room abbreviation as sala and the name from
            ' dicNumeroProfessor as professor, while ano and turma are empty.
            L.Add(New Horario(r.Try(Of DateTime)(HorarioData.Columns.Data, Now), s, e, r.Try(OfertaTurno.Columns.Numero, 0),
                CInt(r.Try(ProfessorTurno.Columns.Fk_Professor)),
                idTurma,
                r.Try(Disciplina.Columns.Pk_Disciplina, 0),
                r.Try(Of String)(Disciplina.Columns.NomeExtenso, ""),
                r.Try(Of String)(Sala.Columns.Abreviatura, ""),
                dicNumeroProfessor.Try(CInt(r.Try(ProfessorTurno.Columns.Fk_Professor)), Nothing),
                r.Try(Disciplina.Columns.NomeExtenso), "", ""))
        Next

        Return L
    End Function

#End Region

#Region "decobre informação sobre as semanas do ano lectivo e existentes nesse determinado periodo"
    ''' <summary>
    ''' Builds the weekly grid of one class for the dates in datas. It returns one DTOHorarioSemanal
    ''' per slot number, from 1 to the year's highest slot, each holding a DTOHorarioDatas for every
    ''' weekday with the cell's entries as DTOHorarioDatasDetalhes carrying display text and room
    ''' abbreviation. datas must have at least six items; the first six are placed by their
    ''' DayOfWeek, while the entry query reads every date in the list. Empty cells still get an
    ''' object with an empty detail list.
    ''' </summary>
    Public Function DaListaHorario(ByVal AnoLectivo As Integer, ByVal idTurma As Integer, ByVal datas As List(Of Date), ByVal inicioPriPeriodo As Date, _
                                     ByVal termoTerPeriodo As Date) As List(Of DTOHorarioSemanal)
        ' TA is the highest slot number; 15 is used when the year has no slots or the value is
        ' null.
        Dim L As New Generic.Dictionary(Of Integer, DTOHorarioSemanal), TA As Integer = 15
        Dim dicHorarioDatas As Generic.Dictionary(Of String, DTOHorarioDatas)
        Dim dtTurmas As DataSet
        Dim dsOfertaCurricular As DataSet : Dim dsOfertaTurno As DataSet : Dim dsTurnos As DataSet : Dim dsTempos As DataSet
        Dim UtilService As New UtilService()
        Dim LDisciplinasOfertaT As List(Of Integer)

        'Faz uma query para verificar se a disciplina como ofertas
        Dim stringSQL As String = "SELECT " & OfertaTurno.Columns.Fk_OfertaCurricular & " "
        stringSQL &= "FROM " & Tables.OfertaTurno & " INNER JOIN "
        stringSQL &= "" & Tables.OfertaCurricular & " ON " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " "
        stringSQL &= "WHERE(" & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & idTurma & ") "
        stringSQL &= "GROUP BY " & OfertaTurno.Columns.Fk_OfertaCurricular & " "
        stringSQL &= "HAVING (COUNT(" & OfertaTurno.Columns.Fk_OfertaCurricular & ") > 1)"

        ' Curricular offers of the class with more than one OfertaTurno row. An entry of such an
        ' offer shows its shift number even when only one of its shifts appears in this week.
        dtTurmas = UtilService.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, stringSQL)
        LDisciplinasOfertaT = New List(Of Integer)

        For Each RDr As DataRow In dtTurmas.Tables(0).Rows
            LDisciplinasOfertaT.Add(RDr.Try("Fk_OfertaCurricular", 0))
        Next

        ' Slots of the year ordered by number, descending, so the first row holds the highest slot
        ' number.
        dsTempos = DB.Select(AnoLectivoTempoLectivo.Columns.Tempo).From(AnoLectivoTempoLectivo.Schema).InnerJoin(BriteRix.DAL.AnoLectivo.Pk_AnoLectivoColumn, AnoLectivoTempoLectivo.Fk_AnoLectivoColumn).Where(BriteRix.DAL.AnoLectivo.Columns.Ano).IsEqualTo(AnoLectivo).OrderDesc(AnoLectivoTempoLectivo.Columns.Tempo).ExecuteDataSet()
        If dsTempos.Tables(0).Rows.Count <> 0 Then
            If Not dsTempos.Tables(0).Rows(0)(0) Is DBNull.Value Then
                TA = dsTempos.Tables(0).Rows(0)(0)
            End If
        End If


        'Vai buscar todos os horario nas datas.
        dsTurnos = DB.Select(HorarioData.Columns.Pk_HorarioDatas, HorarioData.Columns.Data, HorarioData.Columns.TempoLectivo, HorarioData.Columns.Fk_OfertaTurno, HorarioData.Columns.Fk_Sala,
                             HorarioData.Columns.Fk_OfertaCurricular).From(HorarioData.Schema).Where(HorarioData.Columns.Fk_Turma).IsEqualTo(idTurma).And(HorarioData.Columns.Data).In(datas).OrderAsc(HorarioData.Columns.Data).ExecuteDataSet()

        ' dsTurnos holds the class's entries on the given dates. This query adds, for each
        ' distinct shift offer among them, the discipline's Sigla and key, the shift Numero and
        ' the curricular offer, in the column order Sigla, Pk_Disciplina, Numero, Pk_OfertaTurno,
        ' FK_OfertaCurricular.
        dsOfertaTurno = DB.Select(New SubSonic.Aggregate(Disciplina.Columns.Sigla, "Sigla", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Disciplina.Columns.Pk_Disciplina, "Pk_Disciplina", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(OfertaTurno.Columns.Numero, "Numero", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(OfertaTurno.Columns.Pk_OfertaTurno, "Pk_OfertaTurno", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(OfertaTurno.Columns.Fk_OfertaCurricular, "FK_OfertaCurricular", SubSonic.AggregateFunction.GroupBy)).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn,
                                                 DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn,
                                                OfertaCurricular.Pk_OfertaCurricularColumn).Where(OfertaTurno.Columns.Pk_OfertaTurno).In(DataTables.Distinct(Of Integer)(dsTurnos.Tables(0), HorarioData.Columns.Fk_OfertaTurno)).ExecuteDataSet()

        'Get DisciplinaOferta sem Turno
        Dim LDisciplinaSemTurno As List(Of Integer) = New List(Of Integer)
        ' Entries without a shift are not covered by the shift-offer lookup, so their curricular
        ' offers are collected to read their Sigla separately.
        For Each dst As DataRow In dsTurnos.Tables(0).Select("FK_OfertaTurno = 0")
            LDisciplinaSemTurno.Add(dst("FK_OfertaCurricular"))
        Next

        dsOfertaCurricular = DB.Select(New SubSonic.Aggregate(Disciplina.Columns.Sigla, "Sigla", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Disciplina.Columns.Pk_Disciplina, "Pk_Disciplina", SubSonic.AggregateFunction.GroupBy),
                                       New SubSonic.Aggregate(OfertaCurricular.Columns.Pk_OfertaCurricular, "Pk_OfertaCurricular", SubSonic.AggregateFunction.GroupBy)).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn,
                                                 DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).Where(OfertaCurricular.Columns.Pk_OfertaCurricular).In(LDisciplinaSemTurno).ExecuteDataSet()

        'Cria as linhas auxiliares para com o OfertaCurricular
        For Each dsoff As DataRow In dsOfertaCurricular.Tables(0).Rows
            ' Adds a row in the same column order with Numero 0 and Pk_OfertaTurno 0, so the
            ' lookup by curricular offer and shift offer below also finds entries without a shift.
            dsOfertaTurno.Tables(0).Rows.Add(CStr(dsoff("Sigla")), CInt(dsoff("PK_Disciplina")), 0, 0, CInt(dsoff("Pk_OfertaCurricular")))
        Next

        dsOfertaTurno.AcceptChanges()

        'Get Fk_Sala
        Dim DicSalas As Dictionary(Of Integer, Sala) = DB.Select().From(Sala.Schema).Where(Sala.Columns.Pk_Sala).In(DataTables.Distinct(Of Integer)(dsTurnos.Tables(0), HorarioData.Columns.Fk_Sala)).ExecuteAsCollection(Of SalaCollection)().ToDictionary(Function(x) x.Pk_Sala)

        ' Keyed by the short date text followed by the slot number, one DTOHorarioDatas per cell,
        ' whether the cell is empty or has entries.
        dicHorarioDatas = New Generic.Dictionary(Of String, DTOHorarioDatas)

        Dim Tempo As Integer
        'Para cada dia da semana
        For H As Integer = 0 To 5
            ' datas(H) for H from 0 to 5 requires at least six dates; a shorter list throws here.
            Dim datai As Date = datas(H)
            'Percorre os tempos
            For T As Integer = 1 To TA
                Dim dr As DataRow()
                ' DataTable expressions take dates as #month/day/year#, so the literal is written
                ' in that order whatever the culture; rows are matched on slot number and date.
                dr = dsTurnos.Tables(0).Select(HorarioData.Columns.TempoLectivo & " = " & T & " AND " & HorarioData.Columns.Data & " = #" & datai.Month & "/" & datai.Day & "/" & datai.Year & "#")

                ' An empty cell still registers the slot and a DTOHorarioDatas with a new empty
                ' detail list, then moves to the next slot.
                If dr.Count = 0 Then
                    Dim _HorarioSemanalTempo As New DTOHorarioSemanal
                    Tempo = T
                    If Not L.ContainsKey(Tempo) Then
                        L(Tempo) = New DTOHorarioSemanal
                    End If
                    _HorarioSemanalTempo = L(Tempo)
                    _HorarioSemanalTempo.Tempo = Tempo
                    _HorarioSemanalTempo.FK_Turma = idTurma
                    Dim dataTempo As String = datai.ToShortDateString & Tempo
                    If Not dicHorarioDatas.ContainsKey(dataTempo) Then
                        dicHorarioDatas(dataTempo) = New DTOHorarioDatas
                    End If
                    Dim _HorarioDatas As DTOHorarioDatas
                    _HorarioDatas = dicHorarioDatas(dataTempo)
                    _HorarioDatas.Data = datai

                    _HorarioDatas.DetalhesHorario = New List(Of DTOHorarioDatasDetalhes)
                    Select Case datai.DayOfWeek
                        Case DayOfWeek.Monday
                            _HorarioSemanalTempo.Segunda = _HorarioDatas
                        Case DayOfWeek.Tuesday
                            _HorarioSemanalTempo.Terca = _HorarioDatas
                        Case DayOfWeek.Wednesday
                            _HorarioSemanalTempo.Quarta = _HorarioDatas
                        Case DayOfWeek.Thursday
                            _HorarioSemanalTempo.Quinta = _HorarioDatas
                        Case DayOfWeek.Friday
                            _HorarioSemanalTempo.Sexta = _HorarioDatas
                        Case DayOfWeek.Saturday
                            _HorarioSemanalTempo.Sabado = _HorarioDatas
                    End Select

                    Continue For
                End If

                ' Several entries in one cell share the same dicHorarioDatas item, so their
                ' details accumulate in one list.
                For Each row As DataRow In dr
                    Dim _HorarioSemanalTempo As New DTOHorarioSemanal
                    Tempo = CInt(row.Item(HorarioData.Columns.TempoLectivo))
                    If Not L.ContainsKey(Tempo) Then
                        L(Tempo) = New DTOHorarioSemanal
                    End If
                    _HorarioSemanalTempo = L(Tempo)
                    _HorarioSemanalTempo.Tempo = Tempo
                    _HorarioSemanalTempo.FK_Turma = idTurma

                    'DETALHE HORARIO DATAS 
                    Dim ListaDetalheHorarioD As New List(Of DTOHorarioDatasDetalhes)

                    ' Finds the display data for the entry's pair of curricular and shift offer;
                    ' with the zero rows added above, this also covers entries without a shift.
                    For Each ot As DataRow In dsOfertaTurno.Tables(0).Select("Fk_OfertaCurricular = " & CInt(row.Item(HorarioData.Columns.Fk_OfertaCurricular)) & " AND Pk_OfertaTurno = " & CInt(row.Item(HorarioData.Columns.Fk_OfertaTurno)) & "")
                        ' Display rule: when the lookup table has more than one row for the
                        ' curricular offer, a shift entry shows "Sigla T(n)" and a shiftless one
                        ' shows just Sigla. Otherwise the shift number is shown only if the offer
                        ' has several shift offers in the class. Example: Sigla MAT with shift 2
                        ' gives "MAT T(2)".
                        Dim Turno As Integer = CInt(ot("Numero"))
                        Dim pkDisplay As String = ""
                        Dim DisplaySala As String = ""

                        'Verifica se a disciplina Turno está associado a um Turno
                        If dsOfertaTurno.Tables(0).Select("Fk_OfertaCurricular = " & CInt(row.Item(HorarioData.Columns.Fk_OfertaCurricular)) & "").Length > 1 Then
                            'Verifica se é diferente da Pk da Ofer Curricular do Horario
                            If Turno = 0 Then
                                'Alterar o Tempo por T(NumeroTurno) - Actual - Sigla
                                pkDisplay = ot("Sigla")
                            Else
                                'Alterar o Tempo por T(NumeroTurno) - Actual - Sigla
                                pkDisplay = ot("Sigla") & " " & "T(" & Turno & ")"
                            End If
                        Else
                            'Alterar o Tempo por T(NumeroTurno) - Actual - Sigla
                            If LDisciplinasOfertaT.Contains(CInt(row.Item(HorarioData.Columns.Fk_OfertaCurricular))) Then
                                pkDisplay = ot("Sigla") & " " & "T(" & Turno & ")"
                            Else
                                pkDisplay = ot("Sigla")
                            End If
                        End If


                        ' The room abbreviation is set only when the room key was loaded;
                        ' otherwise the displayed room stays empty.
                        If DicSalas.ContainsKey(CInt(row.Item(HorarioData.Columns.Fk_Sala))) Then
                            DisplaySala = DicSalas(CInt(row.Item(HorarioData.Columns.Fk_Sala))).Abreviatura
                        End If

                        ListaDetalheHorarioD.Add(New DTOHorarioDatasDetalhes(CInt(row.Item(HorarioData.Columns.Pk_HorarioDatas)),
                                                                             CInt(row.Item(HorarioData.Columns.Fk_OfertaTurno)),
                                                                             pkDisplay,
                                                                             CInt(row.Item(HorarioData.Columns.Fk_Sala)),
                                                                             DisplaySala,
                                                                             CInt(row.Item(HorarioData.Columns.Fk_OfertaCurricular))))
                    Next

                    Dim dataTempo As String = datai.ToShortDateString & Tempo

                    If Not dicHorarioDatas.ContainsKey(dataTempo) Then
                        dicHorarioDatas(dataTempo) = New DTOHorarioDatas
                    End If

                    Dim _HorarioDatas As DTOHorarioDatas
                    _HorarioDatas = dicHorarioDatas(dataTempo)
                    _HorarioDatas.Data = datai

                    _HorarioDatas.DetalhesHorario.AddRange(ListaDetalheHorarioD)
                    Select Case datai.DayOfWeek
                        Case DayOfWeek.Monday
                            _HorarioSemanalTempo.Segunda = _HorarioDatas
                        Case DayOfWeek.Tuesday
                            _HorarioSemanalTempo.Terca = _HorarioDatas
                        Case DayOfWeek.Wednesday
                            _HorarioSemanalTempo.Quarta = _HorarioDatas
                        Case DayOfWeek.Thursday
                            _HorarioSemanalTempo.Quinta = _HorarioDatas
                        Case DayOfWeek.Friday
                            _HorarioSemanalTempo.Sexta = _HorarioDatas
                        Case DayOfWeek.Saturday
                            _HorarioSemanalTempo.Sabado = _HorarioDatas
                    End Select
                Next
            Next
        Next
        ' Slots above TA never appear, since T runs only up to it.
        Return L.Values.ToList
    End Function

#End Region

    ''' <summary>
    ''' Returns True when no HorarioData row references the room. The HorarioData constructor taking
    ''' a column and value loads a matching row, and IsNew stays True when none is found.
    ''' </summary>
    Public Function VerificaPodeApagarSala(ByVal IDSala As Integer) As Boolean
        Dim Temphorario = New HorarioData(HorarioData.Columns.Fk_Sala, IDSala)

        If Temphorario.IsNew = True Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Holds one timetable entry for display as returned by DaHorarioDia: date, start and end time
    ''' text, shift number, teacher, class and discipline keys, and their labels.
    ''' </summary>
    Public Class Horario
        Private _Dia As DateTime
        Private _HoraInicio As String
        Private _HoraTermo As String
        Private _NumeroTurno As Integer
        Private _FK_Professor As Integer
        Private _FK_Turma As Integer
        Private _FK_Disciplina As Integer
        Private _Professor As String
        Private _Disciplina As String
        Private _DisciplinaExtenso As String
        Private _Sala As String
        Private _Ano As String
        Private _Turma As String

        Public Property Dia() As DateTime
            Get
                Return _Dia
            End Get
            Set(ByVal value As DateTime)
                _Dia = value
            End Set
        End Property

        Public Property HoraInicio() As String
            Get
                Return _HoraInicio
            End Get
            Set(ByVal value As String)
                _HoraInicio = value
            End Set
        End Property

        Public Property HoraTermo() As String
            Get
                Return _HoraTermo
            End Get
            Set(ByVal value As String)
                _HoraTermo = value
            End Set
        End Property

        Public Property NumeroTurno() As Integer
            Get
                Return _NumeroTurno
            End Get
            Set(ByVal value As Integer)
                _NumeroTurno = value
            End Set
        End Property

        Public Property FK_Professor() As Integer
            Get
                Return _FK_Professor
            End Get
            Set(ByVal value As Integer)
                _FK_Professor = value
            End Set
        End Property

        Public Property FK_Turma() As Integer
            Get
                Return _FK_Turma
            End Get
            Set(ByVal value As Integer)
                _FK_Turma = value
            End Set
        End Property

        Public Property FK_Disciplina() As Integer
            Get
                Return _FK_Disciplina
            End Get
            Set(ByVal value As Integer)
                _FK_Disciplina = value
            End Set
        End Property

        Public Property Professor() As String
            Get
                Return _Professor
            End Get
            Set(ByVal value As String)
                _Professor = value
            End Set
        End Property

        Public Property Disciplina() As String
            Get
                Return _Disciplina
            End Get
            Set(ByVal value As String)
                _Disciplina = value
            End Set
        End Property

        Public Property DisciplinaExtenso() As String
            Get
                Return _DisciplinaExtenso
            End Get
            Set(ByVal value As String)
                _DisciplinaExtenso = value
            End Set
        End Property

        Public Property Sala() As String
            Get
                Return _Sala
            End Get
            Set(ByVal value As String)
                _Sala = value
            End Set
        End Property

        Public Property Ano() As String
            Get
                Return _Ano
            End Get
            Set(ByVal value As String)
                _Ano = value
            End Set
        End Property

        Public Property Turma() As String
            Get
                Return _Turma
            End Get
            Set(ByVal value As String)
                _Turma = value
            End Set
        End Property

        ''' <summary>
        ''' The parameter order differs from the property order: disciplina, sala and professor come
        ''' before disciplinaExtenso, ano and turma, and callers must follow it. The date is cut to
        ''' its date part, and both times pass through UtilService.ListarHora before being stored.
        ''' </summary>
        Public Sub New(ByVal dia As DateTime, ByVal horainicio As String, ByVal horatermo As String, ByVal numeroTurno As Integer, ByVal fkProfessor As Integer, ByVal fkTurma As Integer, ByVal fkDisciplina As Integer, ByVal disciplina As String, ByVal sala As String, ByVal professor As String, ByVal disciplinaExtenso As String, ByVal ano As String, ByVal turma As String)
            Me.Dia = dia.Date
            Me.HoraInicio = UtilService.ListarHora(horainicio)
            Me.HoraTermo = UtilService.ListarHora(horatermo)
            FK_Professor = fkProfessor
            FK_Turma = fkTurma
            FK_Disciplina = fkDisciplina
            Me.Disciplina = disciplina
            Me.NumeroTurno = numeroTurno
            Me.Professor = professor
            Me.DisciplinaExtenso = disciplinaExtenso
            Me.Ano = ano
            Me.Turma = turma
            Me.Sala = sala
        End Sub
    End Class

End Class
End Namespace
