' Stores and reads a teacher's agenda bookings, lesson summaries (sumários) and per-enrolment
' syntheses, along with the absence totals recorded against a synthesis. Every write loads the
' record by the key it is given, overwrites its fields from the arguments and saves it. Most reads
' add WHERE and ORDER BY text to a generated SELECT and run it through ServicoUtil.GetDataSet on
' the SubSonicProvider default connection. The rest run fluent queries that execute directly. The
' DataTable methods call their list-returning counterparts and copy the DTO fields into fixed
' columns. Saving a summary sits between two calls on a ProfessorWebServise proxy, and the second
' call needs the log id that the first one returns.
Imports System.ServiceModel

Imports System.Data.SqlClient

Imports System
Imports System.Web
Imports System.Web.Services
Imports System.Web.Caching

Imports MilaLia.Core
Imports MilaLia.Core.Ext
Imports ServiceStack.Text
Imports SubSonic

Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class ProfessorService

        ''' <summary>
        ''' Copies every DTO field onto the ProfessorAgenda record for Agenda.Pk_ProfessorAgenda and
        ''' saves it. No field is kept from the stored row, so the caller must send a fully filled
        ''' DTO.
        ''' </summary>
        Public Sub GravaMarcacaoAgendaProfessor(ByVal Agenda As DTOAgendaProfessor)

            Dim pa As New ProfessorAgenda(Agenda.Pk_ProfessorAgenda)
            pa.Fk_Turma = Agenda.IDTurma
            pa.Fk_Professor = Agenda.IDProfessor
            pa.Fk_Disciplina = Agenda.IDDisciplina
            pa.Data = Agenda.Dia
            pa.HoraInicio = Agenda.HoraInicio
            pa.HoraTermo = Agenda.HoraTermo
            pa.Descricao = Agenda.Descricao
            pa.Save()

        End Sub

        ''' <summary>
        ''' Removes the agenda booking with this key. It is the counterpart of
        ''' GravaMarcacaoAgendaProfessor.
        ''' </summary>
        Public Sub ApagaMarcacaoAgendaProfessor(ByVal IDProfessorAgenda As Integer)
            ProfessorAgenda.Delete(IDProfessorAgenda)
        End Sub

        ''' <summary>
        ''' Looks up the key of the summary for this teacher, day, shift offer and lesson slot, and
        ''' returns 0 when no row matches. If several rows match, the first row of the unsorted
        ''' result wins, and its value is converted to Integer on return.
        ''' </summary>
        Public Function DaIDSumarioProfessor(ByVal Dia As Date, _
                                             ByVal IDProfessor As Integer, _
                                             ByVal IDOfertaTurno As Integer, _
                                             ByVal IDTempoLectivo As Integer) As Integer

            Dim Data As String = ServicoUtil.DaFormatoDataCorrecto(Dia)

            Dim ds As New DataSet
            Dim Sql As String
            ' The filter below is added as raw text after the generated statement, so the
            ' generated SELECT must carry no WHERE clause of its own.
            Sql = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).BuildSqlStatement

            ' SQL Server style 105 reads text as dd-mm-yyyy, so Dia is formatted with two-digit
            ' day and month and a four-digit year to match. The converted value has a midnight
            ' time, so only rows whose DataSumario has no time part are equal to it.
            Sql = Sql + "Where(" + ProfessorSumario.Columns.Fk_Professor + " = " + CStr(IDProfessor) + ")" + _
                        " And (" + ProfessorSumario.Columns.DataSumario + " = CONVERT(DATETIME,'" + Dia.ToString("dd-MM-yyyy") + "',105))" + _
                        " And (" + ProfessorSumario.Columns.Fk_OfertaTurno + " = " + CStr(IDOfertaTurno) + ")" + _
                        " And (" + ProfessorSumario.Columns.Fk_TempoLectivo + " = " + CStr(IDTempoLectivo) + ")"

            ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)

            ' An empty result becomes 0 rather than an exception, so 0 can never be a real key
            ' here.
            If ds.Tables(0).Rows.Count = 0 Then
                Return 0
            Else
                Return ds.Tables(0).Rows(0)(0)
            End If

        End Function

        ''' <summary>
        ''' Same lookup as the overload above, with two extra filters: the summary's start and end
        ''' times must match exactly as text. This separates several summaries written for the same
        ''' slot on the same day.
        ''' </summary>
        Public Function DaIDSumarioProfessor(ByVal Dia As Date, _
                                             ByVal IDProfessor As Integer, _
                                             ByVal IDOfertaTurno As Integer, _
                                             ByVal IDTempoLectivo As Integer, _
                                             ByVal HoraInicio As String, _
                                             ByVal HoraFim As String) As Integer

            Dim Data As String = ServicoUtil.DaFormatoDataCorrecto(Dia)

            Dim ds As New DataSet
            Dim Sql As String
            Sql = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).BuildSqlStatement

            Sql = Sql + "Where(" + ProfessorSumario.Columns.Fk_Professor + " = " + CStr(IDProfessor) + ")" + _
                        " And (" + ProfessorSumario.Columns.DataSumario + " = CONVERT(DATETIME,'" + Dia.ToString("dd-MM-yyyy") + "',105))" + _
                        " And (" + ProfessorSumario.Columns.Fk_OfertaTurno + " = " + CStr(IDOfertaTurno) + ")" + _
                        " And (" + ProfessorSumario.Columns.Fk_TempoLectivo + " = " + CStr(IDTempoLectivo) + ")" + _
                        " And (" + ProfessorSumario.Columns.HoraInicio + " = '" + Replace(HoraInicio, "'", "''") + "')" + _
                        " And (" + ProfessorSumario.Columns.HoraFim + " = '" + Replace(HoraFim, "'", "''") + "')"

            ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)

            If ds.Tables(0).Rows.Count = 0 Then
                Return 0
            Else
                Return ds.Tables(0).Rows(0)(0)
            End If

        End Function

        ''' <summary>
        ''' Saves one summary and returns its key. The steps run in this order: an opening log
        ''' entry, the first save, a reload to copy ModifiedOn into DataGravacao, a second save,
        ''' then a closing log entry that links the log id to the summary key.
        ''' </summary>
        Public Function GavaSumarioProfessor(ByVal IDSumario As Integer, _
                                             ByVal FK_Professor As Integer, _
                                             ByVal DataSumario As Date, _
                                             ByVal FK_TempoLectivo As Integer, _
                                             ByVal FK_Turma As Integer, _
                                             ByVal FK_OfertaTurno As Integer, _
                                             ByVal FK_Disciplina As Integer, _
                                             ByVal FK_DistribuicaoModulo As Integer, _
                                             ByVal NumeroSumario As Integer, _
                                             ByVal DescricaoSumario As String, _
                                             ByVal HoraInicio As String, _
                                             ByVal HoraFim As String, _
                                             ByVal AulasConjuntas As String, _
                                             ByVal TipoDoSumario As Integer, _
                                             ByVal IDUtilizador As Integer, _
                                             ByVal TipoUtilizador As String, _
                                             ByVal EnderecoIP As String) As Integer

            Dim ProxyProfessor As New ProfessorWebServise
            Dim UtilizadorLOG As String

            ' Builds the audit tag passed to both saves as user id, type and address joined by
            ' "#". For example, id 12 with type "Prof" gives "12#Prof#" followed by the address.
            ' Mid keeps at most the first 50 characters and returns shorter strings whole.
            UtilizadorLOG = Mid(CStr(IDUtilizador) + "#" + TipoUtilizador + "#" + EnderecoIP, 1, 50)

            ' Regista LOG
            Dim IDLOG As Integer
            ' The opening log receives IDSumario as it was passed in, which may not be the key the
            ' save ends up with. The returned IDLOG is held until the closing call.
            IDLOG = ProxyProfessor.RegistaLogSumarioInicial(IDSumario, IDUtilizador, TipoUtilizador, EnderecoIP)

            Dim SA As New ProfessorSumario(IDSumario)

            SA.Fk_Professor = FK_Professor
            SA.DataSumario = DataSumario
            SA.Fk_TempoLectivo = FK_TempoLectivo
            SA.Fk_Turma = FK_Turma
            SA.Fk_OfertaTurno = FK_OfertaTurno
            SA.Fk_Disciplina = FK_Disciplina
            SA.Fk_DistribuicaoModulo = FK_DistribuicaoModulo
            SA.NumeroSumario = NumeroSumario
            SA.DescricaoSumario = DescricaoSumario
            ' DataGravacao gets the summary date only as a placeholder. It is replaced after the
            ' first save with the modification stamp read back from the database.
            SA.DataGravacao = DataSumario
            SA.HoraInicio = HoraInicio
            SA.HoraFim = HoraFim
            SA.SumarioAulasConjuntas = AulasConjuntas
            SA.TipoSumario = TipoDoSumario

            SA.Save(UtilizadorLOG)

            ' Reloading by the key that the first save produced gives a record whose ModifiedOn
            ' holds the stored value. That value is then copied into DataGravacao and written with
            ' a second save.
            Dim SA2 As New ProfessorSumario(SA.Pk_ProfessorSumario)
            SA2.DataGravacao = SA2.ModifiedOn
            SA2.Save(UtilizadorLOG)

            ' The closing log call must come after the saves, because only then is the final
            ' summary key known.
            ProxyProfessor.RegistaLogSumarioFinal(IDLOG, SA.Pk_ProfessorSumario)

            ' Callers learn the summary's key from this return value, including when IDSumario did
            ' not identify an existing row.
            Return SA.Pk_ProfessorSumario

        End Function

        ''' <summary>
        ''' Builds readable headers for a teacher's past summaries within a date range and returns
        ''' one DTO per row, newest first.
        ''' </summary>
        Public Function DaSumariosAnteriores(ByVal DataInicio As Date, _
                                        ByVal DataFim As Date, _
                                        ByVal IDProfessor As Integer, _
                                        ByVal ListaIDOfertaTurno As List(Of Integer), _
                                        ByVal IDDisciplina As Integer, _
                                        ByVal IDTurma As Integer, _
                                        ByVal SumariosComHoraInicioFim As Boolean, _
                                        ByVal OrdemNaturalModulos As Boolean _
                                        ) As List(Of DTOSumariosAnteriores)

            Dim SumariosAnteriores As New List(Of DTOSumariosAnteriores)

            Dim St As String

            St = ""
            ' The IN list always starts with a fixed element, so it is never empty when
            ' ListaIDOfertaTurno is empty. With a discipline, IDDisciplina 5 and offers {3, 8}
            ' give "(0, 3, 8)", which also matches rows whose shift offer is 0. Without a
            ' discipline, an empty list gives "(-1)".
            If IDDisciplina <> 0 Then
                St = "(0"
            Else
                St = "(-1"
            End If

            Dim i As Integer
            For i = 0 To ListaIDOfertaTurno.Count - 1
                St = St + ", " + CStr(ListaIDOfertaTurno.Item(i))
            Next
            St = St + ")"

            Dim ds As New DataSet
            Dim Sql As String

            ' The inner join keeps only summaries that have a lesson slot. The two left joins add
            ' the module code when a module distribution is linked, and leave Codigo null when it
            ' is not. The summary's own start, end and joint-lesson columns are aliased so they do
            ' not clash with the slot's HoraInicio.
            Sql = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.DataSumario, _
                             AnoLectivoTempoLectivo.Columns.Tempo, AnoLectivoTempoLectivo.Columns.HoraInicio, _
                            AnoLectivoTempoLectivo.Columns.HoraTermo, ProfessorSumario.Columns.NumeroSumario, _
                            ProfessorSumario.Columns.DescricaoSumario, ProfessorSumario.Columns.DataGravacao, _
                            ModuloCurricular.Columns.Codigo, ProfessorSumario.Columns.Fk_DistribuicaoModulo, _
                            ProfessorSumario.Columns.Fk_Professor, _
                            Tables.ProfessorSumario + "." + ProfessorSumario.Columns.HoraInicio + " AS InicioSumario ", _
                            Tables.ProfessorSumario + "." + ProfessorSumario.Columns.HoraFim + " AS FimSumario ", _
                            Tables.ProfessorSumario + "." + ProfessorSumario.Columns.SumarioAulasConjuntas + " AS AulasConjuntas " _
                            ).From(ProfessorSumario.Schema).InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn) _
                            .LeftOuterJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
                            .LeftOuterJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                            .BuildSqlStatement


            ' With a discipline, rows are filtered by discipline and class, so summaries by any
            ' teacher are returned and IDProfessor is not used. Without one, they are filtered by
            ' teacher and class. BETWEEN includes both end days at midnight.
            If IDDisciplina <> 0 Then
                Sql = Sql + "WHERE (" + ProfessorSumario.Columns.Fk_Disciplina + " = " + CStr(IDDisciplina) + ")" + _
                            " AND (" + ProfessorSumario.Columns.DataSumario + " BETWEEN CONVERT(DATETIME," + "'" + DataInicio.ToString("dd-MM-yyyy") + "',105) AND CONVERT(DATETIME,'" + DataFim.ToString("dd-MM-yyyy") + "',105))" + _
                            " AND (" + ProfessorSumario.Columns.Fk_OfertaTurno + " IN " + St + ")" + _
                            " AND (" + ProfessorSumario.Columns.Fk_Turma + " = " + CStr(IDTurma) + ") "
            Else
                Sql = Sql + "WHERE (" + ProfessorSumario.Columns.Fk_Professor + " = " + CStr(IDProfessor) + ")" + _
                            " AND (" + ProfessorSumario.Columns.DataSumario + " BETWEEN CONVERT(DATETIME," + "'" + DataInicio.ToString("dd-MM-yyyy") + "',105) AND CONVERT(DATETIME,'" + DataFim.ToString("dd-MM-yyyy") + "',105))" + _
                            " AND (" + ProfessorSumario.Columns.Fk_OfertaTurno + " IN " + St + ")" + _
                            " AND (" + ProfessorSumario.Columns.Fk_Turma + " = " + CStr(IDTurma) + ") "
            End If


            ' Newest day first in both cases. Within a day, rows are ordered by the summary's own
            ' start time when summaries carry times, and by the slot number Tempo otherwise.
            If SumariosComHoraInicioFim Then
                Sql = Sql + "ORDER BY " + ProfessorSumario.Columns.DataSumario + " DESC, " + _
                        Tables.ProfessorSumario + "." + ProfessorSumario.Columns.HoraInicio + " DESC"
            Else

                Sql = Sql + "ORDER BY " + ProfessorSumario.Columns.DataSumario + " DESC, " + _
                AnoLectivoTempoLectivo.Columns.Tempo + " DESC"

            End If

            ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)

            For Each dr As DataRow In ds.Tables(0).Rows
                Dim StS As String = ""

                Dim Codigo As String = ""
                Dim ACJ As String = ""
                ' The module label comes from one of two places. In natural order it is the joined
                ' module code, or blank when there is none. Otherwise the distribution row is
                ' loaded by key for every result row and its Ordem is shown, which costs one extra
                ' query per summary.
                If OrdemNaturalModulos Then
                    If dr("Codigo") IsNot DBNull.Value Then
                        Codigo = dr("Codigo")
                    End If
                Else
                    Dim DM As New DistribuicaoModulo(CInt(dr("Fk_DistribuicaoModulo")))
                    Codigo = CStr(DM.Ordem)
                End If

                Dim HoraInicio As String = ""
                Dim HoraFim As String = ""

                If dr("InicioSumario") IsNot DBNull.Value Then
                    HoraInicio = dr("InicioSumario")
                End If
                If dr("FimSumario") IsNot DBNull.Value Then
                    HoraFim = dr("FimSumario")
                End If
                If dr("AulasConjuntas") IsNot DBNull.Value Then
                    ACJ = dr("AulasConjuntas")
                End If
                ' The header is a CR LF separated text: the date, "start - end", the summary
                ' number, the module, a blank line, then the recording time. CStr formats dates in
                ' the current culture.
                StS = CStr(dr("DataSumario")) + Chr(13) + Chr(10) + HoraInicio + " - " + HoraFim

                StS = StS + Chr(13) + Chr(10) + "Sumário Nº : " + CStr(dr("NumeroSumario"))
                StS = StS + Chr(13) + Chr(10) + "Módulo : " + Codigo
                StS = StS + Chr(13) + Chr(10) + Chr(13) + Chr(10) + CStr(dr("DataGravacao"))

                ' The DTO receives the key, teacher, composed header, description and joint-lesson
                ' text, plus an empty string as its last value.
                SumariosAnteriores.Add(New DTOSumariosAnteriores(CType(dr("Pk_ProfessorSumario"), Integer), CType(dr("FK_Professor"), Integer), StS, CStr(dr("DescricaoSumario")), ACJ, ""))
            Next

            Return SumariosAnteriores


        End Function

        ''' <summary>
        ''' Tabular form of DaSumariosAnteriores with the same filters and order. Only the key,
        ''' composed header, description and teacher are copied, and the joint-lesson text is left
        ''' out.
        ''' </summary>
        Public Function DaSumariosAnterioresDataTable(ByVal DataInicio As Date, _
                                        ByVal DataFim As Date, _
                                        ByVal IDProfessor As Integer, _
                                        ByVal ListaIDOfertaTurno As List(Of Integer), _
                                        ByVal IDDIsciplina As Integer, _
                                        ByVal IDTurma As Integer, _
                                        ByVal SumariosComHoraInicioFim As Boolean, _
                                        ByVal OrdemNaturalModulos As Boolean _
                                        ) As DataTable

            Dim DT As New DataTable

            DT.Columns.Add("Pk_ProfessorSumario", GetType(System.Int32))
            DT.Columns.Add("Datas", GetType(System.String))
            DT.Columns.Add("Sumario", GetType(System.String))
            DT.Columns.Add("FK_Professor", GetType(System.Int32))
            DT.AcceptChanges()

            Dim SumariosAnteriores As List(Of DTOSumariosAnteriores) = DaSumariosAnteriores(DataInicio, DataFim, IDProfessor, ListaIDOfertaTurno, IDDIsciplina, IDTurma, SumariosComHoraInicioFim, OrdemNaturalModulos)

            For Each SA As DTOSumariosAnteriores In SumariosAnteriores
                DT.Rows.Add(SA.Pk_ProfessorSumario, SA.Datas, SA.Sumario, SA.FK_Professor)
            Next

            Return DT

        End Function

        ''' <summary>
        ''' Renumbers summaries 1, 2, 3 and so on in chronological order, for one discipline and
        ''' class across the given shift offers and date range. Each row is saved one at a time.
        ''' </summary>
        Public Sub GravaNumeracaoSumarios(ByVal DataInicio As Date, _
                                        ByVal DataFim As Date, _
                                        ByVal IDProfessor As Integer, _
                                        ByVal ListaIDOfertaTurno As List(Of Integer), _
                                        ByVal IDDisciplina As Integer, _
                                        ByVal IDTurma As Integer _
                                        )

            Dim SumariosAnteriores As New List(Of DTOSumariosAnteriores)

            Dim St As String

            ' The list always starts with -1, so an empty offer list still yields valid SQL.
            St = "(-1"
            Dim i As Integer
            For i = 0 To ListaIDOfertaTurno.Count - 1
                St = St + ", " + CStr(ListaIDOfertaTurno.Item(i))
            Next
            St = St + ")"

            Dim ds As New DataSet
            Dim Sql As String
            Sql = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.DataSumario, _
                             AnoLectivoTempoLectivo.Columns.Tempo, AnoLectivoTempoLectivo.Columns.HoraInicio, _
                            AnoLectivoTempoLectivo.Columns.HoraTermo, ProfessorSumario.Columns.NumeroSumario, _
                            ProfessorSumario.Columns.DescricaoSumario, ProfessorSumario.Columns.DataGravacao, _
                            ModuloCurricular.Columns.Codigo, _
                            ProfessorSumario.Columns.Fk_Professor _
                            ).From(ProfessorSumario.Schema).InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn) _
                            .LeftOuterJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
                            .LeftOuterJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                            .BuildSqlStatement

            Sql = Sql + "WHERE (" + ProfessorSumario.Columns.Fk_Disciplina + " = " + CStr(IDDisciplina) + ")" + _
                        " AND (" + ProfessorSumario.Columns.DataSumario + " BETWEEN CONVERT(DATETIME," + "'" + DataInicio.ToString("dd-MM-yyyy") + "',105) AND CONVERT(DATETIME,'" + DataFim.ToString("dd-MM-yyyy") + "',105))" + _
                        " AND (" + ProfessorSumario.Columns.Fk_OfertaTurno + " IN " + St + ")" + _
                        " AND (" + ProfessorSumario.Columns.Fk_Turma + " = " + CStr(IDTurma) + ") "

            ' Ordering is ascending by date and then by slot number. For example, day one slot 1
            ' gets 1, day one slot 2 gets 2, and day two slot 1 gets 3.
            Sql = Sql + "ORDER BY " + ProfessorSumario.Columns.DataSumario + " ASC, " + _
            AnoLectivoTempoLectivo.Columns.Tempo + " ASC"

            ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)

            Dim Contador As Integer
            Contador = 0

            Dim PS As ProfessorSumario

            For Each dr As DataRow In ds.Tables(0).Rows
                Contador = Contador + 1
                ' Each summary is reloaded by key so that only NumeroSumario changes. This save
                ' passes no audit tag, unlike the other summary saves.
                PS = New ProfessorSumario(CType(dr("Pk_ProfessorSumario"), Integer))
                PS.NumeroSumario = Contador
                PS.Save()
            Next


        End Sub

        ''' <summary>
        ''' Returns the syntheses for an enrolment and discipline. Each DTO carries the key plus the
        ''' difficulty and strategy texts for three periods, read in the order period 1, 2 and 3.
        ''' </summary>
        Public Function DaDadosSintesesEquipaPedagogica(ByVal IDMatricula As Integer, _
                                                        ByVal IDDisciplina As Integer) As List(Of DTOSinteses)

            Dim LS As New List(Of DTOSinteses)
            Dim ds As New DataSet

            ds = DB.Select().From(ProfessorSintese.Schema).Where(ProfessorSintese.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                    .And(ProfessorSintese.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                    .ExecuteDataSet

            For Each dr As DataRow In ds.Tables(0).Rows
                LS.Add(New DTOSinteses(CInt(dr(ProfessorSintese.Columns.Pk_ProfessorSintese)), CStr(dr(ProfessorSintese.Columns.Dificuldade1Periodo)), _
            CStr(dr(ProfessorSintese.Columns.Estrategia1Periodo)), CStr(dr(ProfessorSintese.Columns.Dificuldade2Periodo)), CStr(dr(ProfessorSintese.Columns.Estrategia2Periodo)), CStr(dr(ProfessorSintese.Columns.Dificuldade3Periodo)), CStr(dr(ProfessorSintese.Columns.Estrategia3Periodo))))
            Next

            Return LS

        End Function

        ''' <summary>
        ''' Returns the syntheses for one enrolment line, in the same DTO shape as
        ''' DaDadosSintesesEquipaPedagogica. Only IDLinhaMatricula filters the rows.
        ''' </summary>
        Public Function DaDadosSinteses(ByVal IDLinhaMatricula As Integer, _
                                        ByVal IDProfessor As Integer) As List(Of DTOSinteses)

            Dim LS As New List(Of DTOSinteses)

            Dim ds As New DataSet

            ds = DB.Select().From(ProfessorSintese.Schema).Where(ProfessorSintese.Columns.Fk_LinhaMatricula).IsEqualTo(IDLinhaMatricula) _
           .ExecuteDataSet


            For Each dr As DataRow In ds.Tables(0).Rows
                LS.Add(New DTOSinteses(CInt(dr(ProfessorSintese.Columns.Pk_ProfessorSintese)), CStr(dr(ProfessorSintese.Columns.Dificuldade1Periodo)), _
            CStr(dr(ProfessorSintese.Columns.Estrategia1Periodo)), CStr(dr(ProfessorSintese.Columns.Dificuldade2Periodo)), CStr(dr(ProfessorSintese.Columns.Estrategia2Periodo)), CStr(dr(ProfessorSintese.Columns.Dificuldade3Periodo)), CStr(dr(ProfessorSintese.Columns.Estrategia3Periodo))))
            Next

            Return LS

        End Function

        ''' <summary>
        ''' Tabular form of DaDadosSinteses, with one column for the key and six text columns in
        ''' period order.
        ''' </summary>
        Public Function DaDadosSintesesDataTable(ByVal IDLinhaMatricula As Integer, _
                                        ByVal IDProfessor As Integer) As DataTable

            Dim DT As New DataTable

            DT.Columns.Add("PK_ProfessorSintese", GetType(System.Int32))
            DT.Columns.Add("Dificuldades1Periodo", GetType(System.String))
            DT.Columns.Add("Estrategia1Periodo", GetType(System.String))
            DT.Columns.Add("Dificuldades2Periodo", GetType(System.String))
            DT.Columns.Add("Estrategia2Periodo", GetType(System.String))
            DT.Columns.Add("Dificuldades3Periodo", GetType(System.String))
            DT.Columns.Add("Estrategia3Periodo", GetType(System.String))
            DT.AcceptChanges()

            Dim ListaSinteses As List(Of DTOSinteses) = DaDadosSinteses(IDLinhaMatricula, IDProfessor)

            For Each S As DTOSinteses In ListaSinteses
                DT.Rows.Add(S.PK_ProfessorSintese, S.Dificuldades1Periodo, S.Estrategia1Periodo, S.Dificuldades2Periodo, S.Estrategia2Periodo, S.Dificuldades3Periodo, S.Estrategia3Periodo)
            Next

            Return DT

        End Function

        ''' <summary>
        ''' Maps each absence type to the total days recorded for one synthesis and period. The type
        ''' code comes from a join on the absence type key. If two rows share an absence type,
        ''' Dictionary.Add throws.
        ''' </summary>
        Public Function DaDadosSintesesFaltas(ByVal IDProfessorSintese As Integer, _
                                              ByVal Periodo As Integer) As Dictionary(Of Integer, Integer)

            Dim Dic As New Dictionary(Of Integer, Integer)
            Dim ds As DataSet
            Dim dr As DataRow

            ds = DB.Select(TipoFaltum.Columns.TipoFalta, ProfessorSintesesFalta.Columns.TotalDias).From(ProfessorSintesesFalta.Schema) _
             .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, ProfessorSintesesFalta.Fk_TipoFaltaColumn) _
             .Where(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese).IsEqualTo(IDProfessorSintese) _
             .And(ProfessorSintesesFalta.Columns.Periodo).IsEqualTo(Periodo) _
             .ExecuteDataSet

            For Each dr In ds.Tables(0).Rows
                Dic.Add(CInt(dr("TipoFalta")), CInt(dr("TotalDias")))
            Next

            Return Dic

        End Function

        ''' <summary>
        ''' Overwrites every field of the synthesis loaded by IDProfessorSintese and saves it with
        ''' the caller's audit tag. The return value is the record's key after the save.
        ''' </summary>
        Public Function GravaSinteses(ByVal IDProfessorSintese As Integer, _
                                      ByVal FK_Professor As Integer, _
                                      ByVal FK_Matricula As Integer, _
                                      ByVal FK_LinhaMatricula As Integer, _
                                      ByVal FK_Turma As Integer, _
                                      ByVal FK_OfertaTurno As Integer, _
                                      ByVal FK_Disciplina As Integer, _
                                      ByVal Dificuldade1Periodo As String, _
                                      ByVal Estrategia1Periodo As String, _
                                      ByVal Dificuldade2Periodo As String, _
                                      ByVal Estrategia2Periodo As String, _
                                      ByVal Dificuldade3Periodo As String, _
                                      ByVal Estrategia3Periodo As String, _
                                      ByVal UtilizadorLOG As String _
                                     ) As Integer

            Dim PS As New ProfessorSintese(IDProfessorSintese)

            PS.Fk_Professor = FK_Professor
            PS.Fk_Matricula = FK_Matricula
            PS.Fk_LinhaMatricula = FK_LinhaMatricula
            PS.Fk_Turma = FK_Turma
            PS.Fk_OfertaTurno = FK_OfertaTurno
            PS.Fk_Disciplina = FK_Disciplina
            PS.Dificuldade1Periodo = Dificuldade1Periodo
            PS.Estrategia1Periodo = Estrategia1Periodo
            PS.Dificuldade2Periodo = Dificuldade2Periodo
            PS.Estrategia2Periodo = Estrategia2Periodo
            PS.Dificuldade3Periodo = Dificuldade3Periodo
            PS.Estrategia3Periodo = Estrategia3Periodo
            PS.Save(UtilizadorLOG)

            Return PS.Pk_ProfessorSintese

        End Function

    End Class
End Namespace
