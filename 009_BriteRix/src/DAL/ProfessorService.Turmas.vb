' Reads which teachers, classes (Turma) and disciplines are linked, mostly for one school year, to
' fill menus and selection lists. Most queries walk the chain ProfessorTurno to OfertaTurno to
' OfertaCurricular to Turma, sometimes continuing to NomeAnoEscolar or to the curriculum tables.
' Every selected column is put in a GROUP BY, so each combination comes back once. Results are
' then reshaped in memory: year labels are added to class names, discipline names get turn and
' component suffixes, and AcceptChanges is called so these edits do not show as pending changes.
' VerificaProfTemDisciplina gets its answer by calling DaListaDisciplinasProfessor, so the two
' apply the same filters.
Imports System.Collections.Generic

Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALIDENT
Imports BriteRix.DALDTOs

Namespace DAL

    Partial Public Class ProfessorService

#Region "Membros"

        'Serviço de Utilizador

#End Region

#Region "Membros"

        'Serviço de curso

#End Region

#Region "Métodos Públicos"

        ''' <summary>
        ''' Função que lista todos os professores do ano lectivo para o menu inicial
        ''' Regista o IDProfessor Distinct e nome  
        ''' </summary>
        Public Function DaListaProfessoresAnoLectivo_MenuInicial(ByVal AnoLectivo As Int32, ByVal IDEscola As Int32) As DataTable

            Dim dtProfessores As New DataTable
            Dim nomeReduzido As String
            Dim drProfessor As DataRow
            Dim cq As SubSonic.SqlQuery

            ' The result table is built by hand with three columns and gets one row per teacher
            ' found by any of the three queries below.
            dtProfessores.Columns.Add("IDProfessor", GetType(System.Int32))
            dtProfessores.Columns.Add("Professor", GetType(System.String))
            dtProfessores.Columns.Add("NomeReduzido", GetType(System.String))
            dtProfessores.AcceptChanges()

            'Obtem todos os professores com turnos no ano lectivo
            Dim Professores As DataTable

            ' Finds teachers with at least one turn assignment in a class of the given year. The
            ' inner joins drop turn rows whose offer or class is missing, and grouping on the
            ' teacher key returns each teacher once.
            cq = DB.Select(New Aggregate(ProfessorTurno.Fk_ProfessorColumn, "IDProfessor", AggregateFunction.GroupBy)).From(ProfessorTurno.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn)
            cq = cq.InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn)
            cq = cq.InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn)
            cq = cq.Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)

            Professores = cq.ExecuteDataSet.Tables(0)

            ' Holds the ids gathered so far from all three sources; each later query excludes the
            ' ids already collected here.
            Dim loProfessores As New List(Of Int32)

            For Each drProfessor In Professores.Rows

                ' The GROUP BY already makes these ids distinct, and this Contains test also keeps
                ' the list free of repeats.
                If Not loProfessores.Contains(DataRows.Try(drProfessor, "IDProfessor", 0)) Then
                    loProfessores.Add(DataRows.Try(drProfessor, "IDProfessor"))
                End If

            Next

            'Obtem todos os docentes que são Directores de curso e Apoio as aulas de estudo
            'e que não estão na lista de professores devido a ter turmas sem professor
            Dim ProfessoresDirectoresTurmaSemTurno As DataTable

            ' Finds course directors of the year's classes who were not reached through turn
            ' assignments, for example a director whose classes have no teacher turns yet.
            cq = DB.Select(New Aggregate(Turma.Fk_ProfessorDirectorCursoColumn, "IDProfessor", AggregateFunction.GroupBy)).From(Turma.Schema)
            cq = cq.Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)
            ' When no ids were collected, a one-item list holding 0 is passed instead, so the NOT
            ' IN clause is never built from an empty list. Rows with a NULL director are dropped
            ' here because NULL NOT IN (...) is never true in SQL, so the CInt below does not meet
            ' DBNull.
            cq = cq.And(Turma.Columns.Fk_ProfessorDirectorCurso).NotIn(If(loProfessores.Count = 0, New Integer() {0}.ToList(), loProfessores))

            ProfessoresDirectoresTurmaSemTurno = cq.ExecuteDataSet.Tables(0)

            For Each drProfessor In ProfessoresDirectoresTurmaSemTurno.Rows

                If Not loProfessores.Contains(CInt(drProfessor("IDProfessor"))) Then
                    loProfessores.Add(CInt(drProfessor("IDProfessor")))
                End If

            Next

            Dim ProfessoresApoioSemTurno As DataTable

            ' Uses the same pattern for support teachers on FichaAlunoApoio records of that year.
            ' The list passed to NotIn now also contains the directors added above.
            cq = DB.Select(New Aggregate(FichaAlunoApoio.Fk_ProfessorApoioColumn, "IDProfessor", AggregateFunction.GroupBy)).From(FichaAlunoApoio.Schema)
            cq = cq.Where(FichaAlunoApoio.Columns.AnoLectivo).IsEqualTo(AnoLectivo)
            cq = cq.And(FichaAlunoApoio.Columns.Fk_ProfessorApoio).NotIn(If(loProfessores.Count = 0, New Integer() {0}.ToList(), loProfessores))

            ProfessoresApoioSemTurno = cq.ExecuteDataSet.Tables(0)

            For Each drProfessor In ProfessoresApoioSemTurno.Rows

                If Not loProfessores.Contains(CInt(drProfessor("IDProfessor"))) Then
                    loProfessores.Add(CInt(drProfessor("IDProfessor")))
                End If

            Next

            'Carrega todos os professores segundo schemas
            Dim prof As New ProfessorCollection

            ' Loads the Professor records for every collected id. The placeholder list again keeps
            ' the IN clause from being empty.
            Dim q = prof.Where(Professor.Columns.Pk_Professor, Comparison.In, IIf((loProfessores.Count = 0), New Integer() {0}.ToList(), loProfessores))

            prof = q.Load()

            For Each p As Professor In prof

                'Obtem o nome reduzido
                nomeReduzido = p.NomeReduzido

                'Se por alguma razão estiver vazio (ex: xls de importação estiver sem o nome reduzido)
                If Trim(nomeReduzido) = "" Then

                    'constroi o nome
                    nomeReduzido = ServicoUtil.DaPrimeiroUltimoNome(p.Nome)

                End If

                ' Row order follows the loaded collection, which the query does not sort.
                dtProfessores.Rows.Add(p.Pk_Professor, p.Nome, nomeReduzido)

            Next

            ' Marks the added rows as Unchanged, so anything inspecting row state sees no pending
            ' inserts.
            dtProfessores.AcceptChanges()

            DaListaProfessoresAnoLectivo_MenuInicial = dtProfessores

        End Function

        ''' <summary>
        ''' Função para obter directores de turma de um ano lectivo
        ''' da lista de professores
        ''' </summary>
        ''' <param name="AnoLectivo"></param>
        ''' <param name="IDEscola"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaDirectoresTurmaAnoLectivo(ByVal AnoLectivo As Int32, ByVal IDEscola As Int32) As DataTable

            Dim dtDirectoresTurma As New DataTable
            Dim cq As SubSonic.SqlQuery

            dtDirectoresTurma.Columns.Add("IDProfessor", GetType(System.Int32))
            dtDirectoresTurma.Columns.Add("Professor", GetType(System.String))
            dtDirectoresTurma.Columns.Add("Fk_ProfessorDirectorTurma", GetType(System.Int32))
            dtDirectoresTurma.Columns.Add("AnoLectivo", GetType(System.Int32))

            'Obtem todos diretores de turma
            Dim lodtDirectoresTurma As DataTable

            ' Groups on both director and year, so each director of a class in that year appears
            ' once. The year column is constant because of the WHERE filter.
            cq = DB.Select(New Aggregate(Turma.Fk_ProfessorDirectorTurmaColumn, "IDProfessor", AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(Turma.Schema)
            cq = cq.Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)

            lodtDirectoresTurma = cq.ExecuteDataSet.Tables(0)


            ' The distinct ids from the grouped table feed the IN filter below. The 0 placeholder
            ' list is used when the year has no classes.
            Dim loProfessoresDirectoresturma As List(Of Int32) = DataTables.Distinct(lodtDirectoresTurma, "IDProfessor").ToList()

            'Carrega todos os directores de turma segundo schemas
            Dim prof As New ProfessorCollection

            Dim q = prof.Where(Professor.Columns.Pk_Professor, Comparison.In, IIf((loProfessoresDirectoresturma.Count = 0), New Integer() {0}.ToList(), loProfessoresDirectoresturma))

            prof = q.Load()


            'Ordena por ordem alfabética
            Dim OProfessores = From p As Professor In prof Order By p.Nome

            For Each p As Professor In OProfessores

                ' The teacher key fills both IDProfessor and Fk_ProfessorDirectorTurma, so the two
                ' columns always hold the same value. The requested year is copied into every row.
                dtDirectoresTurma.Rows.Add(p.Pk_Professor, _
                                        p.Nome, _
                                        p.Pk_Professor, _
                                        AnoLectivo)

            Next

            dtDirectoresTurma.AcceptChanges()

            DaListaDirectoresTurmaAnoLectivo = dtDirectoresTurma

        End Function

        ''' <summary>
        ''' Função que retorna lista com lista de turmas do professor
        ''' </summary>
        ''' <param name="IDProfessor"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaTurmasProfessor(ByVal IDProfessor As Int32) As List(Of DTOTurmas)

            Dim loTurmas As New List(Of DTOTurmas)
            Dim ds As New DataSet
            Dim dr As DataRow
            Dim designacao As String
            Dim cq As SubSonic.SqlQuery

            ' Returns each class the teacher has a turn in, across all school years. Grouping on
            ' class key, name, year label, teacher and school year makes a class with several
            ' turns or disciplines appear once.
            cq = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy), New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy), New Aggregate(ProfessorTurno.Fk_ProfessorColumn, AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy)).From(ProfessorTurno.Schema)
            cq = cq.InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn)
            cq = cq.InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn)
            cq = cq.InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn)
            cq = cq.InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn)
            cq = cq.Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor)

            ' Only this overload orders its rows, with the oldest school year first.
            ds = cq.OrderAsc(Turma.Columns.AnoLectivo).ExecuteDataSet()

            designacao = ""

            For Each dr In ds.Tables(0).Rows

                ' Ano holds the NomeAnoEscolar designation and must convert to an integer. The
                ' values 10, 11 and 12 map to labels such as "2(11) " for 11; any other value
                ' leaves the label empty.
                Select Case CInt(dr("Ano"))
                    Case 10
                        designacao = "1(10) "
                    Case 11
                        designacao = "2(11) "
                    Case 12
                        designacao = "3(12) "
                End Select

                ' Here the label is passed separately from the class name, unlike the DataSet
                ' overloads that prepend it. For Ano 11 and class A, the DTO gets "2(11) " and
                ' "A".
                loTurmas.Add(New DTOTurmas(CInt(dr("IDTurma")), designacao, CStr(dr("Turma")), "", 0, 0, 0, 0, CInt(dr("AnoLectivo")), 0))
                ' Reset so that a row whose year is not 10 to 12 does not inherit the previous
                ' row's label.
                designacao = ""

            Next

            DaListaTurmasProfessor = loTurmas

        End Function

        ''' <summary>
        ''' Função que retorna uma lista de turmas de um determinado professor durante um ano lectivo
        ''' </summary>
        ''' <param name="IDProfessor"></param>
        ''' <returns>Dataset com as turmas</returns>
        ''' <remarks></remarks>
        Public Function DaListaTurmasProfessor(ByVal IDProfessor As Int32 _
                                                , ByVal AnoLectivo As Int32) As DataSet

            Dim ds As New DataSet
            Dim dr As DataRow
            Dim designacao As String
            Dim cq As SubSonic.SqlQuery

            ' Uses the same grouping as the list overload, limited to one school year and without
            ' ordering.
            cq = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy), New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy), New Aggregate(ProfessorTurno.Fk_ProfessorColumn, AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(ProfessorTurno.Schema)
            cq = cq.InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn)
            cq = cq.InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn)
            cq = cq.InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn)
            cq = cq.InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn)

            cq = cq.Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor)

            ' Unlike the list overload, this filter excludes rows from other school years.
            cq = cq.And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)

            ds = cq.ExecuteDataSet()

            designacao = ""

            For Each dr In ds.Tables(0).Rows

                Select Case CInt(dr("Ano"))
                    Case 10
                        designacao = "1(10) "
                    Case 11
                        designacao = "2(11) "
                    Case 12
                        designacao = "3(12) "
                End Select

                ' The label is written into the Turma column itself, so for Ano 12 and class B the
                ' row shows "3(12) B".
                dr("Turma") = designacao & CStr(dr("Turma"))
                ' Accepting each edited row leaves the DataSet with no pending modifications from
                ' the relabelling.
                dr.AcceptChanges()
                designacao = ""

            Next

            DaListaTurmasProfessor = ds

        End Function


        ''' <summary>
        ''' Função que retorna uma lista de turmas de um determinado professor q estão com activo = 1
        ''' </summary>
        ''' <param name="IDProfessor"></param>
        ''' <returns>Dataset com as turmas</returns>
        ''' <remarks></remarks>
        Public Function DaListaTurmasProfessorActivo(ByVal IDProfessor As Int32 _
                                        , ByVal AnoLectivo As Int32) As DataSet

            Dim ds As New DataSet
            Dim dr As DataRow
            Dim designacao As String
            Dim cq As SubSonic.SqlQuery

            ' Also selects and groups on ProfessorTurno.Activo. Because the filter below keeps
            ' only Activo = 1, this column does not split a class into several rows.
            cq = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy), New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy), New Aggregate(ProfessorTurno.Fk_ProfessorColumn, AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy), New Aggregate(ProfessorTurno.ActivoColumn, AggregateFunction.GroupBy)).From(ProfessorTurno.Schema)
            cq = cq.InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn)
            cq = cq.InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn)
            cq = cq.InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn)
            cq = cq.InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn)

            cq = cq.Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor)

            ' Only turn assignments whose Activo flag equals 1 count.
            cq = cq.And(ProfessorTurno.Columns.Activo).IsEqualTo(1)
            cq = cq.And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)

            ds = cq.ExecuteDataSet()

            designacao = ""

            For Each dr In ds.Tables(0).Rows

                Select Case CInt(dr("Ano"))
                    Case 10
                        designacao = "1(10) "
                    Case 11
                        designacao = "2(11) "
                    Case 12
                        designacao = "3(12) "
                End Select

                dr("Turma") = designacao & CStr(dr("Turma"))
                dr.AcceptChanges()
                designacao = ""

            Next

            DaListaTurmasProfessorActivo = ds

        End Function

        ''' <summary>
        ''' Função que retorna uma lista de turmas de um determinado professor onde é DirectorTurma
        ''' </summary>
        ''' <param name="IDProfessor"></param>
        ''' <returns>Dataset com as turmas</returns>
        ''' <remarks></remarks>
        Public Function DaListaTurmasDirectorTurma(ByVal IDProfessor As Int32 _
                                                  , ByVal AnoLectivo As Int32) As DataSet

            Dim ds As New DataSet
            Dim dr As DataRow
            Dim designacao As String
            Dim cq As SubSonic.SqlQuery

            ' Selects classes where the teacher is class director in the year. Because the query
            ' starts from ProfessorTurno with inner joins, a class appears only if it has at least
            ' one turn assignment, by any teacher.
            cq = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy), New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_ProfessorDirectorTurmaColumn, AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(ProfessorTurno.Schema)
            cq = cq.InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn)
            cq = cq.InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn)
            cq = cq.InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn)
            cq = cq.InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn)

            cq = cq.Where(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(IDProfessor)

            cq = cq.And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)

            ds = cq.ExecuteDataSet()

            designacao = ""

            For Each dr In ds.Tables(0).Rows

                Select Case CInt(dr("Ano"))
                    Case 10
                        designacao = "1(10) "
                    Case 11
                        designacao = "2(11) "
                    Case 12
                        designacao = "3(12) "
                End Select

                dr("Turma") = designacao & CStr(dr("Turma"))
                dr.AcceptChanges()
                designacao = ""

            Next

            DaListaTurmasDirectorTurma = ds

        End Function

        ''' <summary>
        ''' Função que retorna uma lista de turmas de um determinado professor onde é DirectorCurso
        ''' </summary>
        ''' <param name="IDProfessor"></param>
        ''' <returns>Dataset com as turmas</returns>
        ''' <remarks></remarks>
        Public Function DaListaTurmasDirectorCurso(ByVal IDProfessor As Int32 _
                                                    , ByVal AnoLectivo As Int32 _
                                                    , ByVal ComDisciplinasAssociadas As Boolean) As DataSet

            Dim ds As New DataSet
            Dim dr As DataRow
            Dim designacao As String
            Dim cq As SubSonic.SqlQuery


            ' True goes through turn assignments, so only directed classes with at least one
            ' teacher turn are returned. False reads Turma directly and returns every class the
            ' teacher directs that year, whether or not it has offers.
            If ComDisciplinasAssociadas Then

                cq = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy), New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_ProfessorDirectorCursoColumn, AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(ProfessorTurno.Schema)
                cq = cq.InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn)
                cq = cq.InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn)
                cq = cq.InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn)
                cq = cq.InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn)
                cq = cq.Where(Turma.Columns.Fk_ProfessorDirectorCurso).IsEqualTo(IDProfessor)

                cq = cq.And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)

                ds = cq.ExecuteDataSet()

            Else

                cq = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy), New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_ProfessorDirectorCursoColumn, AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(Turma.Schema)
                cq = cq.InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn)
                cq = cq.Where(Turma.Columns.Fk_ProfessorDirectorCurso).IsEqualTo(IDProfessor)

                cq = cq.And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)

                ds = cq.ExecuteDataSet()

            End If

            designacao = ""

            ' Both branches select the same columns, so the relabelling below works on either
            ' result.
            For Each dr In ds.Tables(0).Rows

                Select Case CInt(dr("Ano"))
                    Case 10
                        designacao = "1(10) "
                    Case 11
                        designacao = "2(11) "
                    Case 12
                        designacao = "3(12) "
                End Select

                dr("Turma") = designacao & CStr(dr("Turma"))
                dr.AcceptChanges()
                designacao = ""

            Next

            DaListaTurmasDirectorCurso = ds

        End Function

        ''' <summary>
        ''' Função que retorna uma lista de disciplinas associadas a um determinado professor na turma
        ''' </summary>
        ''' <param name="IDProfessor"></param>
        ''' <param name="IDTurma"></param>
        ''' <returns>Dataset com as disciplinas de cada professor</returns>
        ''' <remarks></remarks>
        Public Function DaListaDisciplinasProfessor(ByVal IDProfessor As Int32, ByVal IDTurma As Int32) As DataSet

            Dim ds As New DataSet
            Dim stringFica As String
            Dim coloca As Integer
            Dim dr As DataRow

            Dim cq As SubSonic.SqlQuery

            ' Returns one row per discipline and offer turn the teacher has in the class. Sigla is
            ' selected twice: once as Abreviatura, and once under the IDDisciplinaIDOfertaTurno
            ' alias, which only reserves a column that the loop overwrites.
            cq = DB.Select(New Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy), New Aggregate(Disciplina.SiglaColumn, "IDDisciplinaIDOfertaTurno", AggregateFunction.GroupBy), New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy), New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy), New Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", AggregateFunction.GroupBy), New Aggregate(ProfessorTurno.Fk_ProfessorColumn, AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy), New Aggregate(Disciplina.SiglaColumn, "Abreviatura", AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", AggregateFunction.GroupBy)).From(ProfessorTurno.Schema)
            cq = cq.InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn)
            cq = cq.InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn)
            ' Joins through DistribuicaoCurricular and MatrizCurricular to reach the discipline
            ' and the matrix's component and option-group keys.
            cq = cq.InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn)
            cq = cq.InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn)
            cq = cq.InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn)
            cq = cq.Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor)
            cq = cq.And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma)

            ' Offers with a CargaHoraria of 0 are left out, so disciplines with no hours in this
            ' class are not listed.
            cq = cq.And(OfertaCurricular.Columns.CargaHoraria).IsNotEqualTo(0)

            ds = cq.ExecuteDataSet()

            For Each dr In ds.Tables(0).Rows
                coloca = 0

                ' Reset for each row so the suffix applies only to rows that pass the test below.
                stringFica = ""

                ' AndAlso keeps CInt from reading a DBNull component. The suffix is added only
                ' when the component id is 14 and an option group is set.
                If dr("IDComponenteFormacao") IsNot DBNull.Value _
                    AndAlso (CInt(dr("IDComponenteFormacao")) = 14 And Not dr("IDGrupoOpcaoDisciplinar") Is DBNull.Value) Then

                    stringFica = " - F. Técnica"
                End If

                'Se tiver turno 
                If ServicoCurso.VerificaDisciplinaTemTurno(CInt(dr("IDOfertaTurno"))) Then
                    dr("Disciplina") = CStr(dr("Disciplina")) & " (T" & CStr(dr("NumeroTurno")) & ")" & stringFica
                Else
                    dr("Disciplina") = CStr(dr("Disciplina")) & stringFica
                End If

                ' Builds the composite key text "IDDisciplina#IDOfertaTurno", for example "7#42",
                ' so one value identifies both the discipline and the turn.
                dr("IDDisciplinaIDOfertaTurno") = CStr(dr("IDDisciplina")) & "#" & CStr(dr("IDOfertaTurno"))
                ' Accepted so the rewritten names and keys are not reported as pending changes.
                dr.AcceptChanges()

            Next

            DaListaDisciplinasProfessor = ds

        End Function

        ''' <summary>
        ''' Função que verifica se um determinado professor tem uma determinada disciplina associada.
        ''' </summary>
        ''' <param name="IDProfessor"></param>
        ''' <param name="IDTurma"></param>
        ''' <param name="IDDisciplina"></param>
        ''' <returns>True se tem, False se não tem.</returns>
        ''' <remarks></remarks>
        Public Function VerificaProfTemDisciplina(ByVal IDProfessor As Int32, ByVal IDTurma As Int32, ByVal IDDisciplina As Int32) As Boolean

            ' Runs the full discipline query, including its CargaHoraria filter, and collects
            ' distinct IDDisciplina values. A discipline the teacher has in several turns counts
            ' once, and a discipline with zero hours in the class returns False.
            Dim lstDisciplinas As List(Of Integer) = DataTables.Distinct(Me.DaListaDisciplinasProfessor(IDProfessor, IDTurma).Tables(0), "IDDisciplina")
            VerificaProfTemDisciplina = lstDisciplinas.Contains(IDDisciplina)

        End Function

#End Region

    End Class

End Namespace
