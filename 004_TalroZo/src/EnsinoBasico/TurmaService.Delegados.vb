' Query helpers for basic-education classes. They read curricular offers, shifts, enrolments and
' identity records through the query builder and return ids or DTOs. DaAlunosTurmaPelaDescricao
' first calls DaIDTurma to turn class descriptions into ids, then loads the enrolments of those
' classes. DaDelegadosERepresentantesPais reads enrolment flags from this database and names and
' emails from the DALIDENT database, then joins them in memory through dictionaries. The nested
' classes carry discipline and class data.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService
Namespace EnsinoBasico
Partial Public Class TurmaService

    ''' <summary>
    ''' Pairs a discipline id and name with its display order.
    ''' </summary>
    Public Class DisciplinasOrdem
        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String
        Public Property Ordem As Integer
    End Class

    ''' <summary>
    ''' Discipline-in-class data plus the class name, year and shift as text; every field of
    ''' DTODisciplinaDaTurma is inherited.
    ''' </summary>
    Public Class DTODisciplinasTurmasDoProfessor
        Inherits DTODisciplinaDaTurma
        Public Property Turma As String
        Public Property Ano As String
        Public Property Turno As String
    End Class

    Public Class DTODisciplinaDaTurma
        Public Property PK_Turma As Integer
        Public Property PK_GrupoOpcaoDisciplinar As Integer
        Public Property PK_Disciplina As Integer
        Public Property PK_MatrizCurricular As Integer
        Public Property Disciplina As String
        Public Property GrupoOpcaoDisciplinar As String
        Public Property Ordem As Integer
        Public Property PK_OfertaCurricular As Integer
        Public Property Componente As String
        ''' <summary>
        ''' Starts as an empty string, so readers get "" rather than Nothing when it is never set.
        ''' </summary>
        Public Property Abreviatura As String = ""
    End Class

    ''' <summary>
    ''' Lista os números dos turnos de uma disciplina numa turma.
    ''' </summary>
    Public Function ListarTurnosDaDisciplina(disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turmaId As Integer) As List(Of Integer)
        ' Walks from shift to curricular offer to curricular matrix, so a shift is kept only when
        ' its offer belongs to the class and its matrix row matches both the discipline and the
        ' option group.
        Using dt As DataTable = DB.Select(OfertaTurno.Columns.Numero & " Turno").From(OfertaTurno.Schema).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(disciplinaId).And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(grupoOpcaoDisciplinarId).And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(turmaId).ExecuteDataSet().Tables(0)
            ' Distinct on the Turno alias: a shift number reached through several offers is listed
            ' once.
            Return dt.Distinct("Turno")
        End Using
    End Function

    ''' <summary>
    ''' Ids of the curricular-matrix rows offered to a class, each listed once even when several
    ''' offers share a matrix row.
    ''' </summary>
    Public Function ListarIdsMatrizCurricularDaTurma(pkTurma As Integer) As List(Of Integer)
        Using dt As DataTable = DB.Select(OfertaCurricular.Columns.Fk_MatrizCurricular).From(OfertaCurricular.Schema).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0)
            Return dt.Distinct(OfertaCurricular.Columns.Fk_MatrizCurricular)
        End Using
    End Function

    ''' <summary>
    ''' True when at least one enrolment in the class has CurriculoAlternativo set to any non-zero
    ''' value. Enrolment status is not checked.
    ''' </summary>
    Public Shared Function VerificaTurmaPCA(ByVal idTurma As Integer) As Boolean
        Dim res As DataTable = DB.Select(Matricula.Columns.Pk_Matricula).From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).Where(Matricula.Columns.CurriculoAlternativo).IsNotEqualTo(0).And(Turma.Columns.Pk_Turma).IsEqualTo(idTurma).ExecuteDataSet().Tables(0)
        Return ((res.Rows.Count > 0))
    End Function

    ''' <summary>
    ''' Builds one entry per student enrolled in the classes named by the descriptions of the given
    ''' school year. Each entry has the student's name, process number and class name, and is always
    ''' marked as Regular.
    ''' </summary>
    Public Shared Function [DaAlunosTurmaPelaDescricao](lstDescrTurmas As List(Of String), anoletivo As Integer) As List(Of DTOAlunosActividadeAberta)
        Dim lst As New List(Of DTOAlunosActividadeAberta)
        Dim idsTurma As List(Of Integer) = DaIDTurma(lstDescrTurmas, anoletivo)
        ' Returning early also keeps the IN list built below from being empty.
        If idsTurma.Count = 0 Then Return New List(Of DTOAlunosActividadeAberta)

        ' The enrolment lines and shift join the enrolment to the offer's class. ISNULL turns a
        ' missing TransitaAno into 0, so with DESC the rows that transfer come first. DISTINCT
        ' removes only rows identical in every selected column.
        Dim dtMatric = SQL.Q(BdItem.EnsinoBasico,
                             DB.Select(
                            "DISTINCT " & Matricula.Columns.EscalaoAse & " Ase",
                            Matricula.Columns.Pk_Matricula & " PK_Matricula",
                                 Matricula.Columns.Fk_Aluno & " IDAluno",
                                 Matricula.Columns.NumeroOrdemTurma & " NumeroOrdem",
                                 Matricula.Columns.Fk_SituacaoDaMatricula & " IDSituacao",
                                 Matricula.Columns.DataSituacaoDaMatricula & " DataSituacao",
                                 "ISNULL(" & LinhaMatricula.Columns.TransitaAno & ", 0) Transita",
                                 OfertaCurricular.Fk_TurmaColumn.QualifiedName,
                                 Matricula.Columns.Fk_Nivel & " IDNivel",
                                 Matricula.Columns.Fk_AnoNaTurma & " IDAnoNaTurma",
                                 Matricula.Columns.RepresentanteDosPais & " RepresentanteDosPais",
                                 Matricula.Columns.IDMatriculaMISI & " IDMatriculaMISI",
                                 Matricula.Columns.Fk_EncarregadoEducacao & " Fk_EncarregadoEducacao",
                                 Matricula.Columns.DataInicioContrato & " DataInicioContrato",
                                 Matricula.Columns.AlunoComNEE & " NEE",
                                 Matricula.Columns.AlunoPIEF & " PIEF",
                                 Matricula.Columns.CurriculoAlternativo & " CurriculoAlternativo",
                                 Matricula.Columns.AdmitidoExameCasosEspeciais & " AEEspeciais",
                                 Matricula.Columns.DataMatricula & " DataMatricula",
                                 Matricula.Columns.DataConclusaoPIEF & " DataConclusaoPIEF",
                                 Matricula.Columns.ExportaAlunoMISI & " ExportaAlunoMISI",
                                 Matricula.Columns.TemComputador & " TemComputador",
                                 Matricula.Columns.TemInternet & " TemInternet"
                                        ).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement & " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " in " & BuildIN(idsTurma, "") & " ORDER BY Transita DESC", SQL.EmptyParam)

        ' The identity, status and class-name lookups are each built once for the whole set of
        ' ids, so the loop does no query per row.
        Dim identAlunos = DaIdentAlunos(dtMatric.Distinct("IDAluno"))
        Dim dictSituacao = HashSituacao(dtMatric.Distinct("IDSituacao"))
        Dim hashTurmas = HashNomesTurmas(idsTurma, True, " ", "")
        For Each r As DataRow In dtMatric.Rows
            Dim idAluno As Integer = r.Try("IDAluno", 0)
            ' The class id comes from the unaliased Fk_Turma column of the offer selected above.
            Dim idt As Integer = r.Try("fk_turma", 0)

            ' Only a student's first row is kept. Because of the ORDER BY, a student with rows
            ' where Transita is 1 and 0 gets the class of the Transita 1 row.
            If lst.Exists(Function(c) c.IDAluno = idAluno) Then Continue For

            Dim ia As DALIDENT.IdentAluno = identAlunos.Item(idAluno)
            Dim dataSit = r.Try("DataSituacao")
            If dataSit <> "" AndAlso CInt(r.Item("IDSituacao")) = 1 Then
                dataSit = ""
            End If

            Dim idSit As Integer = CInt(r.Item("IDSituacao"))
            Dim abrevSit = dictSituacao.Item(idSit).Abreviatura

            ' A class id missing from the name lookup gives an empty class name instead of an
            ' error.
            Dim nmTurma As String = hashTurmas.Try(idt, "")

            Dim alunoActividadeAberta As New DTOAlunosActividadeAberta(idAluno, ia.Nome, ia.NumeroProcesso, nmTurma, ModalidadeDeEnsino.Regular)
            lst.Add(alunoActividadeAberta)
        Next
        Return lst

    End Function

    Public Shared Function DaIDTurma(lstDescrTurmas As List(Of String), anoletivo As Integer) As List(Of Integer)
        If Not lstDescrTurmas.HasItems Then Return New List(Of Integer)
        ' Loads every class of the school year, so the descriptions are matched in memory rather
        ' than in SQL.
        Dim dt = DB.Select(Turma.Columns.Pk_Turma, Turma.Columns.Designacao & " AS DesignacaoTurma", Turma.Columns.Fk_Ano).From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoletivo).ExecuteTypedList(Of AnoTurmas)()

        If (dt.Count = 0) Then Return New List(Of Integer)
        Dim dictNomeAnoEscolar = UtilService.HashNomeAnoEscolar(dt.Select(Function(x) x.Fk_Ano))
        'Insere o nome reduzido
        For Each t In dt
            ' A grade level with no entry in the lookup uses a new NomeAnoEscolar, which supplies
            ' the short name for that class.
            t.NomeReduzidoParaTurma = dictNomeAnoEscolar.Try(t.Fk_Ano, New DALIDENT.NomeAnoEscolar).NomeAbreviadoParaTurma
        Next

        'Monta Filtro
        Dim filtro As New List(Of String)
        ' Copies the descriptions so the matching below works on its own list.
        lstDescrTurmas.ForEach(Sub(t) filtro.Add(t))

        ' Descriptions are compared with the class name: the short grade-level name built above,
        ' a space and Designacao, uppercased (GetNome). Each class appears at most once, even
        ' when the input repeats a description.
        Dim result As IEnumerable(Of Integer) = (From item In dt
               Where filtro.Exists(Function(t) item.GetNome() = t)
               Select item.Pk_Turma)

        ' The ids come in the order the class query returned them, not in the order of
        ' lstDescrTurmas.
        Return If(result Is Nothing, New List(Of Integer), result.ToList)
    End Function

    ''' <summary>
    ''' Lists the class delegates, sub-delegates and parents' representatives among the enrolled
    ''' students of the given classes, with the student's and guardian's names and emails.
    ''' </summary>
    Public Function DaDelegadosERepresentantesPais(listaIdTurma As List(Of Integer)) As IEnumerable(Of DTORepresentanteTurma)
        Dim u As New GLOBAL_.UtilService
        Dim resultado As New List(Of DTORepresentanteTurma)
        ' An empty class list returns an empty result without querying.
        If Not listaIdTurma.Any Then Return resultado

        ' AndExpression…CloseExpression groups the three role flags in parentheses. An enrolment
        ' therefore needs the class and an enrolled status, plus at least one role. A student can
        ' hold several roles and still gives one row per matching enrolment.
        Dim dtRepresentanteTurma As DataTable = DB.Select(Matricula.Columns.RepresentanteDosPais, Matricula.Columns.DelegadoTurma, Matricula.Columns.SubdelegadoTurma,
                                                                Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_EncarregadoEducacao).From(Matricula.Schema) _
               .Where(Matricula.Columns.Fk_Turma).In(listaIdTurma) _
               .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(u.GetSituacoesMatriculado()) _
               .AndExpression(Matricula.Columns.RepresentanteDosPais).IsEqualTo(1) _
               .Or(Matricula.Columns.DelegadoTurma).IsEqualTo(1) _
               .Or(Matricula.Columns.SubdelegadoTurma).IsEqualTo(1).CloseExpression().ExecuteDataSet().Tables(0)

        ' Student names and emails come from a separate database (DALIDENT.DB), restricted to the
        ' distinct student ids found above.
        Dim dtAluno As DataTable = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.Nome, DALIDENT.IdentAluno.Columns.Email).From(DALIDENT.IdentAluno.Schema) _
               .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(dtRepresentanteTurma.Distinct(Matricula.Columns.Fk_Aluno)).ExecuteDataSet().Tables(0)

        Dim dictDadosAlunos As New Dictionary(Of Integer, Tuple(Of String, String))
        For Each r As DataRow In dtAluno.Rows
            ' The Item setter overwrites instead of adding, so a repeated id keeps its last row
            ' and does not throw.
            dictDadosAlunos.Item(r.Try(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)) = Tuple.Create(r.Try(DALIDENT.IdentAluno.Columns.Nome, ""), r.Try(DALIDENT.IdentAluno.Columns.Email, ""))
        Next


        Dim dtEEs As DataTable = DALIDENT.DB.Select(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, DALIDENT.EncarregadoEducacao.Columns.Nome, DALIDENT.EncarregadoEducacao.Columns.Email).From(DALIDENT.EncarregadoEducacao.Schema) _
               .Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(dtRepresentanteTurma.Distinct(Matricula.Columns.Fk_EncarregadoEducacao)).ExecuteDataSet().Tables(0)

        Dim dictDadosEE As New Dictionary(Of Integer, Tuple(Of String, String))
        For Each r As DataRow In dtEEs.Rows
            dictDadosEE.Item(r.Try(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, 0)) = Tuple.Create(r.Try(DALIDENT.EncarregadoEducacao.Columns.Nome, ""), r.Try(DALIDENT.EncarregadoEducacao.Columns.Email, ""))
        Next

        ' One DTO per enrolment row, with the three role flags copied as booleans that default to
        ' False.
        For Each r As DataRow In dtRepresentanteTurma.Rows
            Dim dto As New DTORepresentanteTurma
            dto.idAluno = r.Try(Matricula.Columns.Fk_Aluno, 0)
            dto.idEncarregadoEducacao = r.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0)
            dto.E_Delegado = r.Try(Matricula.Columns.DelegadoTurma, False)
            dto.E_SubDelegado = r.Try(Matricula.Columns.SubdelegadoTurma, False)
            dto.E_RepresentantePais = r.Try(Matricula.Columns.RepresentanteDosPais, False)
            ' Every selected student must have a row in the identity table; Dictionary.Item
            ' throws KeyNotFoundException for a missing student id. A guardian that is empty or
            ' has no identity row gives an empty name and email.
            dto.NomeAluno = dictDadosAlunos.Item(dto.idAluno).Item1
            dto.EMailAluno = dictDadosAlunos.Item(dto.idAluno).Item2
            dto.NomeEE = dictDadosEE.Try(dto.idEncarregadoEducacao, Tuple.Create("", "")).Item1
            dto.EMailEE = dictDadosEE.Try(dto.idEncarregadoEducacao, Tuple.Create("", "")).Item2
            resultado.Add(dto)
        Next

        Return resultado
    End Function

    Public Shared Function GetAnoLectivoTurma(pkTurma As Integer) As Integer
        ' Returns the school year stored on the class row.
        Return DB.Select(Turma.Columns.AnoLectivo).From(Turma.Schema).Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)()
    End Function

    Public Shared Function GetIdsAnosAlunosTurma(idTurma As Integer) As List(Of Integer)
        ' Distinct levels across every enrolment of the class. Unlike the delegate query, this
        ' does not filter by enrolment status.
        Return DB.Select("Distinct " + Matricula.Columns.Fk_Nivel).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet().Tables(0).ColumnAsList
    End Function

End Class
End Namespace
