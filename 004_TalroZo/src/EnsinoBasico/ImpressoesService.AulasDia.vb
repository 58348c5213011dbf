' Builds the DataTables that feed printed maps for classes, pedagogical-team minutes and a day's
' lessons. Each public function queries the data layers, enriches ids through lookup helpers such
' as student, teacher and school-year maps, then fills a fixed-column table. ImprimirMapa114 must
' run its queries in order: the day's timetable supplies the class and subject ids, the offer
' query supplies the teacher ids, and both id sets filter the summaries query. Rows are added
' without editing, and AcceptChanges leaves each table with no pending changes.
Imports TalroZo.DALDTOs
Imports System.Data
Imports TalroZo.EnsinoBasico.TurmaService
Imports InovarDal
Imports MilaLia.Core.Shared
Imports System.Linq
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal.DALENSINOBASICO
Imports System.Collections.Generic
Imports MilaLia.Core
Imports TalroZo.GLOBAL_


Namespace EnsinoBasico
    Partial Class ImpressoesService


#Region "Turma"

        ''' <summary>
        ''' Returns one row per active enrolment in the class, with each student's age at two dates
        ''' and an "X" where that age reaches the compulsory-schooling age. The result is sorted by
        ''' name.
        ''' </summary>
        Public Function ImprimeMapa106(ByVal pkTurma As Integer, ByVal data1 As Date, ByVal data2 As Date) As DataTable
            'Tabela Inicial
            Dim MapaInicial As New DataTable

            MapaInicial.Columns.Add("NumMatricula", GetType(Integer))
            MapaInicial.Columns.Add("Nome", GetType(String))
            MapaInicial.Columns.Add("Idade_Data1", GetType(Integer))
            MapaInicial.Columns.Add("EscolaridadeObrigatoria_Data1", GetType(String))
            MapaInicial.Columns.Add("Idade_Data2", GetType(Integer))
            MapaInicial.Columns.Add("EscolaridadeObrigatoria_Data2", GetType(String))
            MapaInicial.Columns.Add("NumProcesso", GetType(Integer))
            MapaInicial.AcceptChanges()

            ' Only enrolments with situation 1 or 6 are included. DISTINCT on student plus class
            ' order number collapses duplicate enrolment rows for the same student and position.
            Dim ConsultaInicial As DataTable = DALENSINOBASICO.DB _
                .Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno", Matricula.Columns.NumeroOrdemTurma & " Ordem") _
                .From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6) _
                .ExecuteDataSet.Tables(0)

            ' Identity data is fetched once for all distinct students and then looked up per row,
            ' avoiding one query per student.
            Dim alunos = UtilService.DaIdentAlunos(ConsultaInicial.Distinct("Fk_Aluno"))
            Dim idadeBasica = (New UtilService).IdadeEscolaridadeObrigatoria
            Dim utilG As New GLOBAL_.UtilService()
            For Each row As DataRow In ConsultaInicial.Rows
                ' A missing Fk_Aluno falls back to key 0 through Try.
                Dim aluno = alunos(row.Try("Fk_Aluno", 0))

                ' Both ages depend on the birth date, so a student without a valid one is dropped
                ' from the map rather than shown with blank ages.
                If (Not IsDate(aluno.Nascimento)) Then
                    'Veio sem data?
                    Continue For
                End If

                ' Values are collected as strings in the exact column order. Adding the array lets
                ' the DataTable convert each one to its column type, so the class order number
                ' lands in NumMatricula.
                Dim lista As New List(Of String)
                lista.Add(row.Try("Ordem", 0))
                lista.Add(aluno.Nome)

                Dim idade = utilG.CalculaIdade(aluno.Nascimento, data1)
                lista.Add(idade)
                ' Suppose the threshold is 6: a student aged 5 at data1 and 6 at data2 gets "" in
                ' the first column and "X" in the second.
                lista.Add(If(idade >= idadeBasica, "X", ""))

                idade = utilG.CalculaIdade(aluno.Nascimento, data2)
                lista.Add(idade)
                lista.Add(If(idade >= idadeBasica, "X", ""))

                lista.Add(aluno.NumeroProcesso)

                MapaInicial.Rows.Add(lista.ToArray)
            Next

            MapaInicial.AcceptChanges()
            ' Sorting happens after all rows exist. ToTable returns a new table in name order
            ' instead of the insertion order from the query.
            Dim view As DataView = New DataView(MapaInicial)
            view.Sort = "Nome ASC"

            Return view.ToTable()
        End Function


        ''' <summary>
        ''' Lists each subject of the class with its teacher, as reported by TurmaService with its
        ''' second argument False.
        ''' </summary>
        Public Function ImprimeMapa067SubReport(ByVal pkTurma As Integer) As DataTable
            Dim tempoS As New TurmaService
            Dim DtDisciplinas As New DataTable
            DtDisciplinas.Columns.Add("Disciplina", GetType(String))
            DtDisciplinas.Columns.Add("Professor", GetType(String))
            DtDisciplinas.AcceptChanges()
            For Each x As DTODisciplinasTurma In tempoS.DaListaDisciplinasTurma(pkTurma, False)
                DtDisciplinas.Rows.Add(x.Disciplina, x.Professor)
            Next
            DtDisciplinas.AcceptChanges()
            Return DtDisciplinas
        End Function
        ''' <summary>
        ''' Numbers the agenda items of one pedagogical-team record as 1, 2, 3… in the order the
        ''' collection loads them. The number is stored as text.
        ''' </summary>
        Public Function ImprimeMapa109(ByVal pkEquipaPedagogica As Integer) As DataTable


            Dim MapaOrdemTrab As New DataTable

            MapaOrdemTrab.Columns.Add("NumeroPonto", GetType(String))
            MapaOrdemTrab.Columns.Add("DescricaoPonto", GetType(String))
            MapaOrdemTrab.AcceptChanges()


            Dim ConsultaOrdemTrab As EquipaPedagogicaActasOrdemTrabalhoCollection = New EquipaPedagogicaActasOrdemTrabalhoCollection() _
            .Where(EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas, pkEquipaPedagogica) _
            .Load()
            Dim numero As Integer = 0
            For Each row As EquipaPedagogicaActasOrdemTrabalho In ConsultaOrdemTrab
                numero += 1
                MapaOrdemTrab.Rows.Add(numero, row.OrdemTrabalhos)
            Next
            MapaOrdemTrab.AcceptChanges()

            Return MapaOrdemTrab
        End Function
        ''' <summary>
        ''' Lists the lessons timetabled for one date that do not yet have a recorded summary. The
        ''' time column shows either clock times or the lesson period, depending on comHora.
        ''' </summary>
        Public Function ImprimirMapa114(ByVal data As DateTime, ByVal comHora As Boolean) As DataTable

            Dim MapaAulas As New DataTable
            Dim u As New GLOBAL_.UtilService()
            MapaAulas.Columns.Add("Turma", GetType(String))
            MapaAulas.Columns.Add("Disciplina", GetType(String))
            MapaAulas.Columns.Add("Tempo", GetType(String))
            MapaAulas.Columns.Add("Professor", GetType(String))
            MapaAulas.AcceptChanges()


            ' Only the date part is passed as @data. SQLDateEqual builds the comparison, so the
            ' time of day in the argument does not affect which timetable entries match.
            Dim horarios As HorarioCollection = New SubSonic.InlineQuery("SubSonicProviderIdentificacao").ExecuteAsCollection(Of HorarioCollection)(DALIDENT.DB.Select().From(Horario.Schema).BuildSqlStatement + " WHERE " + u.SQLDateEqual(Horario.Columns.Dia, "@data"), data.Date.ToSqlDate())
            ' These id sets restrict both later queries to classes and subjects that actually
            ' appear in the day's timetable.
            Dim turmas = horarios.Distinct(Function(x) x.Fk_Turma)
            Dim disciplinas = horarios.Distinct(Function(x) x.Fk_Disciplina)
            ' The join chain links each shift offer to its curricular offer, teacher assignment,
            ' curriculum entry, subject and class, giving one row per teacher per shift.
            Dim sqlTurmasDisciplinas = DALENSINOBASICO.DB _
                .Select( _
                    Turma.Columns.Fk_Ano & " FK_Ano", Turma.Columns.Designacao & " Designacao", _
                    Disciplina.Columns.NomeExtenso & " NomeExtenso", MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " FK_GrupoOpcaoDisciplinar", _
                    OfertaTurno.Columns.Numero & " Numero", OfertaProfessor.Columns.Fk_Professor & " FK_Professor", OfertaTurno.Columns.Pk_OfertaTurno & " PK_OfertaTurno", Turma.Columns.Pk_Turma & " PK_Turma", Disciplina.Columns.Pk_Disciplina & " PK_Disciplina") _
                .From(OfertaTurno.Schema) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .BuildSqlStatement()
            ' The teacher assignment must cover the date, so a teacher whose Inicio–Fim period
            ' excludes the day is not matched.
            sqlTurmasDisciplinas &= " Where " _
                & Turma.Columns.Pk_Turma & " In " & GLOBAL_.UtilService.BuildIN(turmas, "") _
                & " And " & Disciplina.Columns.Pk_Disciplina & " In " & GLOBAL_.UtilService.BuildIN(disciplinas, "") _
                & " And " & OfertaProfessor.Columns.Inicio & " <= @data and " & OfertaProfessor.Columns.Fim & " >= @data "

            ' This must run before the summaries query, because the teacher ids used there come
            ' from its result.
            Dim dtTudo = SQL.Q(BdItem.Default, sqlTurmasDisciplinas, SQL.Parameter(Of Date)("data", data.Date))
            Dim professores = dtTudo.Distinct("FK_Professor")

            ' Fetches summaries already written that day for these classes, teachers and subjects,
            ' keyed by start time.
            Dim ProfSumarios = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, DALENSINOBASICO.DB _
                .Select(ProfessorSumario.Fk_TurmaColumn.QualifiedName & " FK_Turma", ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & " FK_Professor", ProfessorSumario.Columns.HoraInicio & " HoraInicio", ProfessorSumario.Columns.Fk_Disciplina & " FK_Disciplina") _
                .From(ProfessorSumario.Schema) _
                .InnerJoin(ProfessorPresenteSumario.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn) _
                .BuildSqlStatement() _
            & " WHERE " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(turmas, "") _
                    & " AND " & u.SQLDateEqual(ProfessorSumario.Columns.DataSumario, "@data") & " AND " & ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(professores, "") _
                & " AND " & ProfessorSumario.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(disciplinas, ""), SQL.Parameter(Of Date)("data", data.Date))
            Dim HashAnos = UtilService.HashNomeAnoEscolar(dtTudo.Distinct("Fk_Ano"))
            Dim hashProf = UtilService.DaIdentProfs(professores)
            ' Tells, per shift offer, whether the subject is split into shifts. Only then is a "
            ' T<number>" suffix added to the subject name.
            Dim hashTurnosTem = (New TurmaServiceNovoLayout()).VerificaListaDisciplinasTeemTurno(dtTudo.Distinct("PK_OfertaTurno"))
            ' Built from the day's classes and used below to turn start and end times into a
            ' period label per class.
            Dim tempoPeriodo As New TempoLectivoService(turmas)
            For Each x In horarios
                Dim texto = "HoraInicio = '" & x.HoraInicio & "' AND FK_Disciplina = " & x.Fk_Disciplina & " AND FK_Turma = " & x.Fk_Turma & " AND FK_Professor = " & x.Fk_Professor
                ' A summary with the same start time, subject, class and teacher means the lesson
                ' is already covered, so it is skipped to avoid listing it twice.
                If (ProfSumarios.Select(texto).Length > 0) Then
                    'Já esta inserido para não duplicar
                    Continue For
                End If

                ' Matches the timetable entry to offer rows by shift number, class, subject,
                ' teacher and option group. Every matching row produces one output row, and no
                ' match produces none.
                texto = "Numero = " & x.NumeroTurno & " AND Pk_Turma = " & x.Fk_Turma & " AND PK_Disciplina = " & x.Fk_Disciplina & " AND FK_Professor = " & x.Fk_Professor & " AND FK_GrupoOpcaoDisciplinar = " & x.Fk_GrupoOpcaoDisciplinar
                Dim row = dtTudo.Select(texto)
                For Each y In row
                    Dim prof = hashProf(y.Try("FK_Professor", 0))

                    Dim ano = HashAnos(y.Try("FK_Ano", 0))
                    ' The class name is the school-year designation followed by the class
                    ' designation.
                    Dim nomeTurma = ano.Designacao & " " & y.Try("Designacao")
                    ' The subject text is the full name, then the option-group suffix, then " T"
                    ' and the shift number when that offer has shifts, for example "Name T2" for
                    ' shift 2.
                    Dim disciplinaHoras = y.Try("NomeExtenso") & UtilService.ConstroiGrupoOpcaoDisciplinar(y.Try("FK_GrupoOpcaoDisciplinar", 0), False) & If(hashTurnosTem(y.Try("PK_OfertaTurno", 0)), " T" & y.Try("Numero", 0), "")
                    Dim tempo = x.HoraInicio & " - " & x.HoraTermo
                    ' Without comHora the clock times are replaced by the period that
                    ' TempoLectivoService finds for that class and time span.
                    If Not comHora Then tempo = tempoPeriodo.DaTempo(x.Fk_Turma, x.HoraInicio, x.HoraTermo)

                    MapaAulas.Rows.Add(nomeTurma, disciplinaHoras, tempo, prof.Nome)
                Next

            Next


            MapaAulas.AcceptChanges()

            ' The two intermediate tables are disposed once their data has been copied into
            ' MapaAulas.
            dtTudo.Dispose()
            ProfSumarios.Dispose()

            Return MapaAulas


        End Function


#End Region


    End Class

End Namespace
