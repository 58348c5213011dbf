' Answers questions about professors by querying the ensino-basico tables and the identification
' tables: which turmas a professor directs or teaches in a school year, which disciplines and
' turnos they hold, their names, and which sumário signatures are theirs. Each method builds a
' SubSonic query (one appends raw WHERE text with named parameters) and returns a scalar, a
' DataTable/DataSet, or DTOs assembled row by row. The DTO builders first collect the ids returned
' by the query, resolve them through batch lookups made once, and then read those lookups inside
' the row loop. No state is shared between calls; helper services are created inside each method
' as needed.
Imports System.Web
Imports Newtonsoft.Json
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports SubSonic
Imports TalroZo.GLOBAL_
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Nullable
Imports MilaLia.Core.Extensions.Data
Imports InovarDal

Namespace EnsinoBasico
    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>
        ''' Reads the NumeroContribuinte column of the professor with that primary key as a single
        ''' scalar from the identification database.
        ''' </summary>
        Public Shared Function GetNifProfessor(idProf As Integer) As String
            Return InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.Professor.Columns.NumeroContribuinte).From(InovarDal.DALIDENT.Professor.Schema).Where(InovarDal.DALIDENT.Professor.Columns.Pk_Professor).IsEqualTo(idProf).ExecuteScalar(Of String)()
        End Function
        ''' <summary>
        ''' Finds the turmas of a year where the professor is director de turma or director of the
        ''' turma's curso, and with verificaSubDiretorTurma also sub-director de turma. The turma
        ''' ids are then turned into DTOs by TurmaService.
        ''' </summary>
        Public Function DaListaTurmasProfessorActivo(pkProfessor As Integer, anoLectivo As Integer, pkEscola As Integer, verificaSubDiretorTurma As Boolean) As List(Of DTOTurmas)

            ' The inner joins drop any turma that has no OfertaCurricular → MatrizCurricular →
            ' Curso chain. A turma with several curricular offers yields one row per offer, so the
            ' same Pk_Turma can repeat.
            Dim srt = DB.Select($"{DALENSINOBASICO.Turma.Columns.Pk_Turma} Pk_Turma").
                From(DALENSINOBASICO.Turma.Schema).
                InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).
                BuildSqlStatement
            ' The WHERE clause is appended as text so that the professor test can be an OR group
            ' spanning Turma and Curso columns. Values stay in @anoLectivo and @pkProfessor
            ' instead of being concatenated into the SQL.
            srt &= $" WHERE {DALENSINOBASICO.Turma.Columns.AnoLectivo} = @anoLectivo "

            ' Example: professor 7 who is only sub-director of turma 12 gets turma 12 only when
            ' verificaSubDiretorTurma is True. With False, only the director de turma and director
            ' de curso columns are tested.
            If verificaSubDiretorTurma Then
                srt &= $" AND ({DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma} = @pkProfessor OR {DALENSINOBASICO.Turma.Columns.Fk_ProfessorSubDirectorTurma} = @pkProfessor OR {DALENSINOBASICO.Curso.Columns.Fk_ProfessorDirectorCurso} = @pkProfessor) "
            Else
                srt &= $" AND ({DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma} = @pkProfessor OR {DALENSINOBASICO.Curso.Columns.Fk_ProfessorDirectorCurso} = @pkProfessor) "
            End If

            ' One @pkProfessor parameter serves every branch of the OR group, and the query runs
            ' against the Ensino database.
            Dim dt = Q(BdItem.Ensino, srt, Parameter("anoLectivo", anoLectivo), Parameter("pkProfessor", pkProfessor))

            Dim turmasServ = New TurmaService()
            ' Repeated turma ids from the joins go through Distinct before the lookup. pkEscola
            ' plays no part in the filter above and is only passed on to Get_ListaTurmas.
            Return turmasServ.Get_ListaTurmas(dt.Distinct("Pk_Turma"), pkEscola)


        End Function

        ''' <summary>
        ''' Lists the turmas of a year in which the professor has an OfertaProfessor with Activo
        ''' non-zero, limited to the schools returned for pkEscola by DaListaEscolaAgrupamento(...,
        ''' True). Results are sorted by ano and then by designação.
        ''' </summary>
        Public Function DaListaTurmasProfessorActivoSemProfij(pkProfessor As Integer, anoLectivo As Integer, pkEscola As Integer) As List(Of DTOTurmas)
            Dim listaTurmas As New List(Of DTOTurmas)

            Dim listEscolasAgrup = New EscolaService().DaListaEscolaAgrupamento(pkEscola, True)
            ' These school ids feed the In clause below, so a turma of a school outside that list
            ' is never returned.
            Dim pksEscolasAgrup = listEscolasAgrup.Select(Function(x) x.Pk_EscolaAgrupamento)

            ' Every selected column is grouped, so the many OfertaProfessor/OfertaTurno rows of
            ' one turma collapse into one row per distinct combination. Columns aliased "" only
            ' take part in the grouping and are not read in the loop below.
            Dim dt = DB.Select(Group(Turma.Pk_TurmaColumn, "IDTurma"),
                           Group(Turma.DesignacaoColumn, "Turma"),
                           Group(Turma.Fk_AnoColumn, "IDAno"),
                           Group(OfertaProfessor.Fk_ProfessorColumn, ""),
                           Group(Turma.AnoLectivoColumn, ""),
                           Group(Turma.DesignacaoColumn, ""),
                           Group(Turma.Fk_EscolaColumn, "Fk_Escola"),
                           Group(Turma.Fk_ProfessorDirectorTurmaColumn, "IDDirectorTurma"),
                           Group(Turma.MigrouTurmaParaNovoAnoColumn, "MigrouTurmaParaNovoAno"),
                           Group(OfertaProfessor.ActivoColumn, ""),
                           Group(Turma.DTDiaSemanaAtendeColumn, "DiaSemanaAtendeDT"),
                           Group(Turma.HoraInicioDTAtendeColumn, "HoraInicio"),
                           Group(Turma.HoraTermoDTAtendeColumn, "HoraTermo"),
                           Group(Turma.Fk_GestorColumn, "Fk_Gestor")).
                From(OfertaProfessor.Schema).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).
                And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0).
                And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                And(Turma.Columns.Fk_Escola).In(pksEscolasAgrup).
                OrderAsc(Turma.Columns.Fk_Ano).
                OrderAsc(Turma.Columns.Designacao).
                ExecuteDataSet().Tables(0)


            Dim eServ As New UtilService
            Dim curServ As New CurriculosServiceNovoLayout

            ' Ano, school and curso data are fetched once for all distinct ids in the result
            ' rather than once per row. The loop then only indexes these lookups by the row's ids.
            Dim hashAno = UtilService.HashNomeAnoEscolar(dt.Distinct("IDAno"))
            Dim hashEscolaAgr = UtilService.HashEscolaAgrupamento(dt.Distinct("Fk_Escola"))
            Dim hashCursosByTurma = curServ.DaDadosCursosPelasTurmas(dt.Distinct("IDTurma"))

            For Each dr As DataRow In dt.Rows
                Dim escola = hashEscolaAgr(dr.Try("Fk_Escola", 0))
                Dim anoEscolar = hashAno(dr.Try("IDAno", 0))
                ' dadosCurso is indexed by position below. Element 0 goes through CInt and element
                ' 1 is passed unchanged into the DTO.
                Dim dadosCurso = hashCursosByTurma(dr.Try("IDTurma", 0))
                Dim idProfDt = dr.Try("IDDirectorTurma", 0)
                Dim idDiaSemana = dr.Try("DiaSemanaAtendeDT", 0)
                Dim idProfGestor = dr.Try("Fk_Gestor", 0)
                Dim horaInicio = dr.Try(Of String)("HoraInicio", "")
                Dim horaTermo = dr.Try(Of String)("HoraTermo", "")
                ' Missing numeric columns fall back to 0 and missing hour strings fall back to "".
                ' The anoLectivo argument is stored on every DTO as given.
                listaTurmas.Add(New DTOTurmas(dr.Try("IDTurma", 0),
                                              dr.Try("IDAno", 0),
                                              dr.Try("Fk_Escola", 0),
                                              dr.Try("Turma"),
                                              anoEscolar.Designacao,
                                              anoEscolar.NomeAbreviadoParaTurma,
                                              escola.NomeEscola,
                                              dr.Try(Of Boolean)("MigrouTurmaParaNovoAno", False),
                                              CInt(dadosCurso(0)),
                                              dadosCurso(1),
                                              idProfDt,
                                              idDiaSemana,
                                              idProfGestor,
                                              horaInicio,
                                              horaTermo,
                                              anoLectivo))
            Next

            Return listaTurmas

        End Function

        ''' <summary>
        ''' True when at least one curricular offer of the turma uses a matriz whose curso belongs
        ''' to the given nível de ensino. With no match, the result is an empty table and the method
        ''' returns False.
        ''' </summary>
        Private Function VerificaTurmaDoNivelEnsino(IDTurma As Integer, IDNivelEnsino As Integer) As Boolean
            Dim ds As DataSet = DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular).From(MatrizCurricular.Schema).
                                    InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                    InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                                    Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).
                                    And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(IDNivelEnsino).
                                    ExecuteDataSet()
            Return ds.Tables(0).Rows.Count <> 0
        End Function

        ''' <summary>
        ''' Full name of the professor, or "" when no professor row has that key.
        ''' </summary>
        Public Function DaNomeProfessor(pkProfessor As Integer) As String
            Return DaNomeProfessor(pkProfessor, False)
        End Function

        ''' <summary>
        ''' Same lookup as DaNomeProfessor, but returns NomeReduzido instead of Nome.
        ''' </summary>
        Public Function DaNomeReduzidoProfessor(pkProfessor As Integer) As String
            Return DaNomeProfessor(pkProfessor, True)
        End Function

        ''' <summary>
        ''' Loading the ActiveRecord by key leaves IsNew set when no row was found. That case
        ''' returns "" instead of reading empty properties.
        ''' </summary>
        Private Function DaNomeProfessor(pkProfessor As Integer, usaNomeReduzido As Boolean) As String
            Dim pProf = New InovarDal.DALIDENT.Professor(pkProfessor)
            If pProf.IsNew Then
                Return ""
            Else
                Return If(usaNomeReduzido, pProf.NomeReduzido, pProf.Nome)
            End If
        End Function

        ''' <summary>
        ''' Returns one row per id in the list, with columns aliased Pk_Professor and Nome. Ids with
        ''' no professor row are simply absent from the table.
        ''' </summary>
        Public Function DaNomeProfessores(lPksProfessor As List(Of Integer)) As DataTable
            Return InovarDal.DALIDENT.DB.Select(
                InovarDal.DALIDENT.Professor.Columns.Pk_Professor & " AS Pk_Professor",
                InovarDal.DALIDENT.Professor.Columns.Nome & " AS Nome").From(InovarDal.DALIDENT.Professor.Schema).Where(InovarDal.DALIDENT.Professor.Columns.Pk_Professor).In(lPksProfessor).ExecuteDataSet().Tables(0)
        End Function

        ''' <summary>
        ''' Builds an id → NomeReduzido map for the given ids. The short name is aliased as Nome so
        ''' the dictionary conversion can read it by that column name.
        ''' </summary>
        Public Function GetNomeReduzidoProfessores(lPksProfessor As List(Of Integer)) As Dictionary(Of Integer, String)
            Return InovarDal.DALIDENT.DB.Select(
                "Distinct " & InovarDal.DALIDENT.Professor.Columns.Pk_Professor & " AS Pk_Professor",
                InovarDal.DALIDENT.Professor.Columns.NomeReduzido & " AS Nome").From(InovarDal.DALIDENT.Professor.Schema).Where(InovarDal.DALIDENT.Professor.Columns.Pk_Professor).In(lPksProfessor).ExecuteDataSet().Tables(0).ToDictionary(Of Integer, String)("PK_Professor", "Nome")
        End Function


        ''' <summary>
        ''' A null or empty list returns False without querying, which also avoids sending an empty
        ''' In list. Otherwise the result is True when at least one signature row links this
        ''' professor to any of the sumários.
        ''' </summary>
        Public Shared Function ProfessorAssinouAlgumSumario(idsSumarios As List(Of Integer), idProfessor As Integer) As Boolean
            If idsSumarios Is Nothing OrElse Not idsSumarios.Any() Then
                Return False
            End If

            ' Counts the signature rows of this professor across all the given sumários. Any count
            ' above zero is enough for True.
            Dim cont As Integer = InovarDal.DALENSINOBASICO.DB.Select(SubsonicExtensions.Count(InovarDal.DALENSINOBASICO.ProfessorPresenteSumario.Fk_ProfessorColumn, "tot")).
                From(InovarDal.DALENSINOBASICO.ProfessorPresenteSumario.Schema).
                Where(InovarDal.DALENSINOBASICO.ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).In(idsSumarios).
                And(InovarDal.DALENSINOBASICO.ProfessorPresenteSumario.Columns.Fk_Professor).IsEqualTo(idProfessor).
                ExecuteScalar(Of Integer)()

            Return cont > 0

        End Function

        ''' <summary>
        ''' Returns the ids of every professor who signed any of the given sumários, each at most
        ''' once because of the Distinct. A null or empty input gives an empty list without a query.
        ''' </summary>
        Public Shared Function DaListaIdsProfessoresAssinaturasDoSumario(idsSumarios As List(Of Integer)) As List(Of Integer)
            If idsSumarios Is Nothing OrElse Not idsSumarios.Any() Then
                Return New List(Of Integer)
            End If

            Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select("Distinct " & InovarDal.DALENSINOBASICO.ProfessorPresenteSumario.Columns.Fk_Professor).
                From(InovarDal.DALENSINOBASICO.ProfessorPresenteSumario.Schema).
                Where(InovarDal.DALENSINOBASICO.ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).In(idsSumarios).
                ExecuteDataSet().Tables(0)

            Return dt.ColumnAsList(Of Integer)()

        End Function

        ''' <summary>
        ''' Loads every ProfessorPresenteSumario record whose Fk_ProfessorSumario equals pkSumario,
        ''' as ActiveRecord objects.
        ''' </summary>
        Function DaListaAssinaturasDoSumario(pkSumario As Integer) As List(Of DALENSINOBASICO.ProfessorPresenteSumario)
            Return New ProfessorPresenteSumarioCollection().Where(DALENSINOBASICO.ProfessorPresenteSumario.Columns.Fk_ProfessorSumario, pkSumario).Load().GetList
        End Function

        ''' <summary>
        ''' Returns "NomeEscola / Designacao", e.g. school "EB Norte" and turma "5A" give "EB Norte
        ''' / 5A". The result is "" when either the turma or its school record is not found.
        ''' </summary>
        Public Function DaNomeEscolaTurma(IDTurma As Integer) As String
            Dim tur As New InovarDal.DALENSINOBASICO.Turma(IDTurma)
            If tur.IsNew Then
                Return ""
            Else
                Dim esc As New InovarDal.DALIDENT.EscolasAgrupamento(tur.Fk_Escola)
                If esc.IsNew Then
                    Return ""
                Else
                    Return esc.NomeEscola & " / " & tur.Designacao
                End If
            End If
        End Function

        ''' <summary>
        ''' Lists the professor's active discipline/turno offers, one grouped row per discipline,
        ''' turno and turma, ordered by discipline name and turno number. Only Activo = 1 counts
        ''' here, whereas other methods accept any non-zero value.
        ''' </summary>
        Public Function DaListaDisciplinasProfessor(IDProfessor As Integer) As DataSet
            Dim tServ As New TurmaService
            Dim ds = DB.Select(
                     New Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
                     New Aggregate(Disciplina.SiglaColumn, "IDDisciplinaIDOfertaTurno", AggregateFunction.GroupBy),
                     New Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", AggregateFunction.GroupBy),
                     New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy),
                     New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy),
                     New Aggregate(OfertaProfessor.Fk_ProfessorColumn, AggregateFunction.GroupBy),
                     New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                     New Aggregate(Disciplina.SiglaColumn, "Abreviatura", AggregateFunction.GroupBy),
                     New Aggregate(OfertaProfessor.ActivoColumn, AggregateFunction.GroupBy)).
                    From(OfertaProfessor.Schema).
                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                    Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(IDProfessor).
                    And(OfertaProfessor.Columns.Activo).IsEqualTo(1).
                    OrderAsc(Disciplina.Columns.NomeExtenso).OrderAsc(OfertaTurno.Columns.Numero).ExecuteDataSet()

            ' For disciplines split into turnos, the name gets the turno suffix, e.g. "Matemática"
            ' with NumeroTurno 2 becomes "Matemática (T2)". The composite key becomes
            ' "IDDisciplina#IDOfertaTurno", e.g. "14#305". AcceptChanges makes the edited rows
            ' read as unchanged to whoever later binds or saves the DataSet.
            For Each dr As DataRow In ds.Tables(0).Rows
                If tServ.VerificaDisciplinaTemTurno(CInt(dr("IDOfertaTurno"))) Then
                    dr("Disciplina") = CStr(dr("Disciplina")) & " (T" & CStr(dr("NumeroTurno")) & ")"
                Else
                    dr("Disciplina") = CStr(dr("Disciplina"))
                End If
                dr("IDDisciplinaIDOfertaTurno") = CStr(dr("IDDisciplina")) & "#" & CStr(dr("IDOfertaTurno"))
                dr.AcceptChanges()
            Next

            Return ds
        End Function

        ''' <summary>
        ''' Builds keys "IDDisciplina#IDOfertaTurno#pkTurma#Fk_GrupoOpcaoDisciplinar" for each
        ''' active offer the professor holds in one turma. For example, discipline 14, turno 305,
        ''' turma 9 and group 0 give "14#305#9#0". When the professor holds every turno of that
        ''' discipline, "14#0#9#0" is added as well.
        ''' </summary>
        Public Function DaListaIdsDisciplinasProfessorComTurma(pkProfessor As Integer, pkTurma As Integer) As List(Of String)
            Dim list = New List(Of String)
            Dim ds = DB.Select(
                     New Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", AggregateFunction.GroupBy),
                     New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy),
                     New Aggregate(OfertaProfessor.Fk_ProfessorColumn, AggregateFunction.GroupBy),
                     New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                     New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
                     New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                     New Aggregate(OfertaProfessor.ActivoColumn, AggregateFunction.GroupBy)).
                    From(OfertaProfessor.Schema).
                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                    Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).
                    And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
                    And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet()

            ' Several rows of the same discipline each add their own turno key. The turno-0 key is
            ' checked against the list on each row.
            For Each dr As DataRow In ds.Tables(0).Rows
                list.Add(CInt(dr("IDDisciplina")) & "#" & CInt(dr("IDOfertaTurno")) & "#" & pkTurma & "#" & CInt(dr("Fk_GrupoOpcaoDisciplinar")))
                Dim key = CInt(dr("IDDisciplina")) & "#" & 0 & "#" & pkTurma & "#" & CInt(dr("Fk_GrupoOpcaoDisciplinar"))
                ' The turno-0 key stands for the discipline as a whole in this turma. It is added
                ' once, when the professor holds all its turnos and that key is not yet in the
                ' list.
                If list.Contains(key) OrElse Not VerificaSeProfTemTodosTurnos(pkProfessor, pkTurma, CInt(dr("IDDisciplina"))) Then
                Else
                    list.Add(key)
                End If
            Next
            Return list
        End Function

        ''' <summary>
        ''' Collects the header units of the professor for the year across every active school, in
        ''' school-name order, by calling the overload that takes a school id once per school with 0
        ''' as its last argument. With ignoraProfij, units whose turma TurmaDeProfij reports as
        ''' profij are removed afterwards.
        ''' </summary>
        Public Function GetListaTurmasDisciplinasProfessorCabecalho(pkProfessor As Integer, anoLectivo As Integer, ignoraProfij As Boolean) As List(Of DTOIdentificadorUnidadeLectiva)

            Dim list As New List(Of DTOIdentificadorUnidadeLectiva)
            ' The table of active school ids only lives for the loop. The Using block disposes it
            ' once every school has been visited.
            Using dt As DataTable = InovarDal.DALIDENT.DB.Select(
                InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento & " PK").From(InovarDal.DALIDENT.EscolasAgrupamento.Schema).
                Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Activa).IsNotEqualTo(0).
                OrderAsc(InovarDal.DALIDENT.EscolasAgrupamento.Columns.NomeEscola).
                ExecuteDataSet().Tables(0)

                For Each dr As DataRow In dt.Rows
                    list.AddRange(GetListaTurmasDisciplinasProfessorCabecalho(pkProfessor, dr.Try("PK", 0), anoLectivo, 0))
                Next
            End Using

            If ignoraProfij Then

                Dim profij = New TurmaServiceNovoLayout()

                ' Filtering runs after all schools have been gathered, so the per-school calls
                ' return profij turmas too and they are removed here in one pass.
                list.RemoveAll(Function(turma) profij.TurmaDeProfij(turma.PkTurma))

            End If

            Return list

        End Function

    End Class
End Namespace
