Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT
Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>
    ''' The recovery seasons of modules failed (epocas de recuperação): the active season, the
    ''' exams of a season by subject with their calendar, and the students enrolled in them.
    ''' </summary>
    Public Class ProvasRecuperacaoService

        ''' <summary>A module a student resits in a season.</summary>
        Public Class ModuloProvaRecuperacao
            Public Property FK_Modulo As Integer
            Public Property Codigo_Modulo As String
            Public Property Ano_Modulo As String
            Public Property Nome_Modulo As String
        End Class

        ''' <summary>A subject a student resits in a season, with its modules.</summary>
        Public Class DisciplinaProvaRecuperacao
            ''' <summary>
            ''' The field name FK_Discipina is used as it stands.
            ''' DaListaDisciplinasModulosAlunoProvaRecuperacao groups rows by matching on it.
            ''' </summary>
            Public Property FK_Discipina As Integer
            Public Property Nome_Disciplina As String
            ''' <summary>
            ''' The list is created together with the object, so callers can add modules directly
            ''' without checking for Nothing.
            ''' </summary>
            Public Property Lista_Modulos As New List(Of ModuloProvaRecuperacao)
        End Class

        ''' <summary>A student enrolled in a recovery exam and his result.</summary>
        Public Class AlunoProvaRecuperacao
            Public Property PK_ProvaRecuperacao As Integer
            Public Property FK_Aluno As Integer
            Public Property FK_Turma As Integer
            Public Property FK_LinhaMatriculaModulo As Integer
            ''' <summary>
            ''' Filled through Try with a default of 0, so a NULL grade reads as 0.
            ''' </summary>
            Public Property Nota As Double
            ''' <summary>
            ''' Filled through Try with a default of False, so NULL reads as "did not miss".
            ''' </summary>
            Public Property FaltouProva As Boolean
        End Class

        ''' <summary>
        ''' Returns one DTO per module across all the given disciplines. For each discipline, stored
        ''' calendar rows come first, ordered by module number. When SoGravadosNaTabela is False,
        ''' modules that have enrolled exams but no calendar row follow. Each DTO's dictionary maps
        ''' a calendar PK, or a negative placeholder, to the discipline of that entry. LIDDisciplina
        ''' should list each discipline once: a repeated discipline re-reads the same calendar PKs,
        ''' and Dictionary.Add throws on the duplicate key.
        ''' </summary>
        Public Shared Function DaListaProvasRecuperacaoCalendarioPorDisciplina(IDEpoca As Int32, LIDDisciplina As List(Of Int32), SoGravadosNaTabela As Boolean) As List(Of DTOCalendarioEpocaRecuperacao)

            ' Accumulates results across all disciplines. It is the list searched below to merge
            ' modules that appear under several disciplines.
            Dim DTOLNew As New List(Of DTOCalendarioEpocaRecuperacao)
            ' Declared outside the discipline loop so that placeholder keys keep counting down
            ' across disciplines and do not repeat between them.
            Dim I As Integer = 1
            For Each IDDisciplina In LIDDisciplina

                Dim lIDModulos As New List(Of Int32)
                ' Seeded with -1 so the NotIn list below is never empty, even when the discipline
                ' has no stored calendar rows.
                lIDModulos.Add(-1)
                ' Calendar rows of this epoch and discipline, inner-joined to their curricular
                ' module. A calendar row whose module is missing from C_ModuloCurricular is
                ' dropped.
                Dim DT As DataSet = DAL.DB.Select(CalendarioEpocaRecuperacao.Columns.Pk_CalendarioEpocaRecuperacao, CalendarioEpocaRecuperacao.Columns.Fk_Modulo, CalendarioEpocaRecuperacao.Columns.DataProva, CalendarioEpocaRecuperacao.Columns.HoraProva,
                            CalendarioEpocaRecuperacao.Columns.SalaProva, CalendarioEpocaRecuperacao.Columns.Fk_Professor, CalendarioEpocaRecuperacao.Columns.Fk_Disciplina, ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, ModuloCurricular.Columns.Designacao, ModuloCurricular.Columns.Numero) _
                            .From(CalendarioEpocaRecuperacao.Schema) _
                            .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, CalendarioEpocaRecuperacao.Fk_ModuloColumn) _
                            .Where(CalendarioEpocaRecuperacao.Columns.Fk_EpocaRecuperacao).IsEqualTo(IDEpoca).And(CalendarioEpocaRecuperacao.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                            .OrderAsc(ModuloCurricular.Columns.Numero) _
                            .ExecuteDataSet

                ' Teacher ids found in the rows, collected so that every teacher is loaded in one
                ' query rather than one query per row.
                Dim lPkProfessores = DT.Tables(0).Distinct(CalendarioEpocaRecuperacao.Columns.Fk_Professor).ToList()
                ' New Integer(0) {} is a one-element array holding 0. It keeps the IN list
                ' non-empty when no row has a teacher.
                Dim lProfessores = New BindingListEx(Of Professor)(New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.[In], IIf(lPkProfessores.Count = 0, New List(Of Integer)(New Integer(0) {}), lPkProfessores)).Load).GetList()

                ' While the rows are read, each module id is added to lIDModulos, which the
                ' unscheduled-modules query then excludes.
                For Each r As DataRow In DT.Tables(0).Rows

                    ' Try falls back to 0 when the value is absent. A 0 would still be added to
                    ' the exclusion list.
                    Dim IDModulo = r.Try("PK_ModuloCurricular", 0)
                    lIDModulos.Add(IDModulo)
                    Dim DataSTR As String = String.Empty
                    Dim HoraStr As String = String.Empty
                    Dim Sala As String = String.Empty
                    Dim IDProfessor As Integer = 0
                    Dim NomeProfessor As String = String.Empty

                    ' Date, time and room stay as empty strings when the column is NULL, and these
                    ' strings are what the DTO receives.
                    If r.Item("DataProva") IsNot DBNull.Value Then
                        DataSTR = r.Item("DataProva")
                    End If

                    If r.Item("HoraProva") IsNot DBNull.Value Then
                        HoraStr = r.Item("HoraProva")
                    End If

                    If r.Item("SalaProva") IsNot DBNull.Value Then
                        Sala = r.Item("SalaProva")
                    End If


                    ' IDProfessor stays 0 when the column is NULL. A 0 is treated as "no teacher",
                    ' so NomeProfessor stays empty.
                    If r.Item("FK_Professor") IsNot DBNull.Value Then
                        IDProfessor = r.Item("FK_Professor")

                        If IDProfessor <> 0 Then
                            ' Searches the teachers preloaded above. If the id is not found, the
                            ' name stays empty and no error is raised.
                            Dim prof = lProfessores.Find(Function(x) x.Pk_Professor = IDProfessor)
                            If prof IsNot Nothing Then
                                NomeProfessor = prof.Nome
                            End If
                        End If
                    End If

                    ' DTOLNew is shared by all disciplines in this call, so a module that appears
                    ' under several disciplines becomes one DTO. Each extra calendar row only adds
                    ' a PK-to-discipline entry to that DTO's dictionary.
                    Dim DTOExistente = (From C In DTOLNew Where C.FK_Modulo = IDModulo).FirstOrDefault

                    If DTOExistente IsNot Nothing Then
                        DTOExistente._DictPKCalendaFKDisciplinasDoMesmoModulo.Add(r.Try("Pk_CalendarioEpocaRecuperacao", 0), r.Try("Fk_Disciplina", 0))
                    Else
                        Dim DictPKCalendaFKDisciplinasDoMesmoModulo As New Dictionary(Of Integer, Integer)
                        DictPKCalendaFKDisciplinasDoMesmoModulo.Add(r.Try("Pk_CalendarioEpocaRecuperacao", 0), r.Try("Fk_Disciplina", 0))
                        ' A new DTO takes this first row's calendar PK and discipline as its own.
                        ' Calendar rows met later for the same module only add entries to its
                        ' dictionary.
                        DTOLNew.Add(New DTOCalendarioEpocaRecuperacao(r.Try("Pk_CalendarioEpocaRecuperacao", 0), IDEpoca, r.Try("Fk_Disciplina", 0), r.Item("PK_ModuloCurricular"), r.Item("Codigo"), r.Item("Numero"), r.Item("Designacao"), DataSTR, HoraStr, Sala, IDProfessor, NomeProfessor, DictPKCalendaFKDisciplinasDoMesmoModulo))
                    End If

                Next

                ' Adds modules that have enrolled make-up exams but no calendar row yet. They have
                ' PK 0 and empty date, time, room and teacher. lIDModulos excludes the modules
                ' already listed for this discipline.
                If SoGravadosNaTabela = False Then
                    ' Groups the exams of this epoch and discipline by module, so a module yields
                    ' one row however many students are enrolled. lIDModulos holds only this
                    ' discipline's scheduled modules. A module scheduled under another discipline
                    ' can therefore appear here and is merged into that discipline's DTO.
                    Dim DTModulo As DataSet = DAL.DB.Select(New Aggregate(ProvaRecuperacao.Fk_ModuloColumn, "IDModulo", AggregateFunction.GroupBy),
                                                                    New Aggregate(ModuloCurricular.NumeroColumn, "Numero", AggregateFunction.GroupBy),
                                                                    New Aggregate(ModuloCurricular.CodigoColumn, "Codigo", AggregateFunction.GroupBy),
                                                                    New Aggregate(ModuloCurricular.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                                                                    New Aggregate(ProvaRecuperacao.Fk_EpocaRecuperacaoColumn, AggregateFunction.GroupBy),
                                                                    New Aggregate(ProvaRecuperacao.Fk_DisciplinaColumn, "FK_Disciplina", AggregateFunction.GroupBy)) _
                                .From(ProvaRecuperacao.Schema) _
                                .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, ProvaRecuperacao.Fk_ModuloColumn) _
                                .Where(ProvaRecuperacao.Columns.Fk_EpocaRecuperacao).IsEqualTo(IDEpoca).And(ProvaRecuperacao.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).And(ProvaRecuperacao.Columns.Fk_Modulo).NotIn(lIDModulos) _
                                .OrderAsc(ModuloCurricular.Columns.Numero) _
                                .ExecuteDataSet

                    For Each r As DataRow In DTModulo.Tables(0).Rows

                        Dim IDModulo = r.Try("IDModulo", 0)
                        Dim PK_Disciplina = r.Try("Fk_Disciplina", 0)
                        Dim DTOExistente = (From C In DTOLNew Where C.FK_Modulo = IDModulo).FirstOrDefault
                        If DTOExistente IsNot Nothing Then
                            Dim NumToAdd = (-1 * I)
                            ' If -I is already a key, it is scaled by 100 before adding. For
                            ' example, -3 becomes -300.
                            If DTOExistente._DictPKCalendaFKDisciplinasDoMesmoModulo.ContainsKey(NumToAdd) Then
                                NumToAdd = 100 * NumToAdd
                            End If
                            DTOExistente._DictPKCalendaFKDisciplinasDoMesmoModulo.Add(NumToAdd, PK_Disciplina)
                        Else
                            Dim DictPKCalendaFKDisciplinasDoMesmoModulo As New Dictionary(Of Integer, Integer)
                            ' The module still maps to its discipline through the placeholder key,
                            ' even though it has no calendar row.
                            DictPKCalendaFKDisciplinasDoMesmoModulo.Add((-1 * I), PK_Disciplina)
                            DTOLNew.Add(New DTOCalendarioEpocaRecuperacao(0, IDEpoca, PK_Disciplina, IDModulo, r.Item("Codigo"), r.Item("Numero"), r.Item("Designacao"), "", "", "", 0, "", DictPKCalendaFKDisciplinasDoMesmoModulo))
                        End If
                        I = I + 1
                    Next
                End If

            Next

            ' The order is first-seen order. The first discipline's stored modules come first by
            ' number, then its unscheduled ones, then any new modules from the next discipline.
            Return DTOLNew.ToList
        End Function

        ''' <summary>
        ''' If several active epochs match, the last row read wins. Returns Nothing when none
        ''' matches. Missing dates become Date.MinValue and missing limits become 0.
        ''' </summary>
        Function DaEpocaRecuperacaoActiva(IDEscola As Int32, Ano As Int32) As BriteRix.DALDTOs.DTOEpocasRecuperacao

            ' Stays Nothing when no row matches.
            Dim R As BriteRix.DALDTOs.DTOEpocasRecuperacao = Nothing

            ' Select() without columns returns every column of EpocasRecuperacao. Rows are
            ' filtered by year, school and a non-zero Activo.
            Dim DT As DataSet = DAL.DB.Select() _
                        .From(EpocasRecuperacao.Schema) _
                            .Where(EpocasRecuperacao.Columns.Ano).IsEqualTo(Ano) _
                            .And(EpocasRecuperacao.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                            .And("Activo").IsNotEqualTo(0) _
                        .OrderAsc(EpocasRecuperacao.Columns.Ano) _
                        .ExecuteDataSet

            For Each dr As DataRow In DT.Tables(0).Rows

                ' IDEscola and Ano come from the arguments, which the WHERE clause has already
                ' forced to equal this row's values. PK, AnoLectivo, NomeEpoca and Activo are read
                ' with Item, not Try.
                R = New BriteRix.DALDTOs.DTOEpocasRecuperacao(dr.Item("PK_EpocaRecuperacao"),
                                             IDEscola,
                                             Ano,
                                             dr.Item("AnoLectivo"),
                                             dr.Item("NomeEpoca"),
                                             dr.Item("Activo"),
                                             dr.Try("DataInicio", CDate(Nothing)),
                                             dr.Try("DataFim", CDate(Nothing)),
                                             dr.Try("MaximoDisciplinas", 0),
                                             dr.Try("MaximoModulos", 0))
            Next

            Return R

        End Function


        ''' <summary>The exams of one subject of the season (see the form with a list of subjects).</summary>
        Public Function DaListaProvasRecuperacaoCalendarioPorDisciplina(IDEpoca As Int32, IDDisciplina As Int32, SoGravadosNaTabela As Boolean) As List(Of DTOCalendarioEpocaRecuperacao)
            ' Wraps the single discipline in a list and delegates to the shared overload, so one
            ' discipline follows the same merging and placeholder rules.
            Return DaListaProvasRecuperacaoCalendarioPorDisciplina(IDEpoca, New List(Of Int32) From {IDDisciplina}, SoGravadosNaTabela)
        End Function

        ''' <summary>The students enrolled in the season's exam of a module of a subject.</summary>
        Public Function DaListaAlunosClassificacaoProvaRecuperacao(IDEpoca As Int32, IDDisciplina As Int32, IDModulo As Int32) As List(Of AlunoProvaRecuperacao)
            ' The exam rows of one epoch, discipline and module, ordered by student id.
            Dim dt As DataTable = DB.Select(ProvaRecuperacao.Columns.Pk_ProvaRecuperacao, ProvaRecuperacao.Columns.Fk_Aluno, ProvaRecuperacao.Columns.Fk_Turma,
                                            ProvaRecuperacao.Columns.Fk_LinhaMatriculaModulo, ProvaRecuperacao.Columns.Nota, ProvaRecuperacao.Columns.FaltouProva) _
                .From(ProvaRecuperacao.Schema) _
                .Where(ProvaRecuperacao.Columns.Fk_EpocaRecuperacao).IsEqualTo(IDEpoca) _
                .And(ProvaRecuperacao.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                .And(ProvaRecuperacao.Columns.Fk_Modulo).IsEqualTo(IDModulo) _
                .OrderAsc(ProvaRecuperacao.Columns.Fk_Aluno).ExecuteDataSet.Tables(0)
            ' Maps each row to a plain object. NULL columns become 0 or False through the Try
            ' defaults, so a NULL Nota cannot be told from a real 0.
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New AlunoProvaRecuperacao With {
                .PK_ProvaRecuperacao = r.Try(Of Integer)(ProvaRecuperacao.Columns.Pk_ProvaRecuperacao, 0),
                .FK_Aluno = r.Try(Of Integer)(ProvaRecuperacao.Columns.Fk_Aluno, 0), .FK_Turma = r.Try(Of Integer)(ProvaRecuperacao.Columns.Fk_Turma, 0),
                .FK_LinhaMatriculaModulo = r.Try(Of Integer)(ProvaRecuperacao.Columns.Fk_LinhaMatriculaModulo, 0),
                .Nota = r.Try(Of Double)(ProvaRecuperacao.Columns.Nota, 0), .FaltouProva = r.Try(Of Boolean)(ProvaRecuperacao.Columns.FaltouProva, False)}).ToList
        End Function

        ''' <summary>
        ''' The subjects and modules a student resits in the season, with the year of the course
        ''' each module belongs to; a module is shown by its code (OrdemNatural) or by its place
        ''' in the distribution.
        ''' </summary>
        Public Function DaListaDisciplinasModulosAlunoProvaRecuperacao(IDEpoca As Int32, IDAluno As Int32, OrdemNatural As Boolean) As List(Of DisciplinaProvaRecuperacao)
            ' Parameterised SQL for @Epoca and @Aluno. The ORDER BY appends one of two fixed
            ' column names chosen by OrdemNatural. The inner joins drop exams whose discipline or
            ' module row is missing. The left joins keep exams with no enrolment line or
            ' distribution, whose Ordem is then NULL.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
                "SELECT M_ProvaRecuperacao.FK_Disciplina, C_Disciplina.NomeExtenso, M_ProvaRecuperacao.FK_Modulo, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao, " &
                "M_ProvaRecuperacao.FK_LinhaMatriculaModulo, M_DistribuicaoModulo.Ordem FROM M_ProvaRecuperacao " &
                "INNER JOIN C_Disciplina ON M_ProvaRecuperacao.FK_Disciplina = C_Disciplina.PK_Disciplina " &
                "INNER JOIN C_ModuloCurricular ON M_ProvaRecuperacao.FK_Modulo = C_ModuloCurricular.PK_ModuloCurricular " &
                "LEFT OUTER JOIN M_LinhaMatriculaModulo ON M_ProvaRecuperacao.FK_LinhaMatriculaModulo = M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo " &
                "LEFT OUTER JOIN M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo " &
                "WHERE M_ProvaRecuperacao.FK_EpocaRecuperacao = @Epoca AND M_ProvaRecuperacao.FK_Aluno = @Aluno " &
                "ORDER BY C_Disciplina.NomeExtenso, " & If(OrdemNatural, "C_ModuloCurricular.Numero", "M_DistribuicaoModulo.Ordem"),
                MilaLia.Core.SQL.Parameter("@Epoca", IDEpoca), MilaLia.Core.SQL.Parameter("@Aluno", IDAluno))
            Dim lista As New List(Of DisciplinaProvaRecuperacao)
            For Each r As DataRow In dt.Rows
                ' The rows are ordered by discipline name. Because the group is looked up with
                ' Find, rows of one discipline are merged even if they are not contiguous.
                Dim idDisciplina As Integer = r.Try(Of Integer)("FK_Disciplina", 0)
                Dim d As DisciplinaProvaRecuperacao = lista.Find(Function(x) x.FK_Discipina = idDisciplina)
                If d Is Nothing Then
                    d = New DisciplinaProvaRecuperacao With {.FK_Discipina = idDisciplina, .Nome_Disciplina = r.Try(Of String)("NomeExtenso", "")}
                    lista.Add(d)
                End If
                ' Codigo_Modulo holds either the module code or its distribution position as text.
                ' For example, Ordem 3 gives "3", and a NULL Ordem gives "0". Ano_Modulo is taken
                ' from ModuloService.DaAnoDoModulo using the enrolment line id, or 0 when that id
                ' is NULL.
                d.Lista_Modulos.Add(New ModuloProvaRecuperacao With {
                    .FK_Modulo = r.Try(Of Integer)("FK_Modulo", 0),
                    .Codigo_Modulo = If(OrdemNatural, r.Try(Of String)("Codigo", ""), CStr(r.Try(Of Integer)("Ordem", 0))),
                    .Ano_Modulo = ModuloService.DaAnoDoModulo(r.Try(Of Integer)("FK_LinhaMatriculaModulo", 0)),
                    .Nome_Modulo = r.Try(Of String)("Designacao", "")})
            Next
            ' Disciplines appear in name order. Modules within a discipline follow the chosen
            ' ORDER BY.
            Return lista
        End Function

    End Class
End Namespace
