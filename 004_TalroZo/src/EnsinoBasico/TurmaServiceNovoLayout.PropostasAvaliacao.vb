' Builds the grade-proposal rows shown for each student of a class and discipline, and adds
' helpers that list class keys, test whether a class is in the last year of its level, list
' classes for a manager, and build per-class export data sets. Both proposal methods follow the
' same path: load the student list, fetch all grade rows for those students' enrolment lines in
' one query, then loop over the students. In the loop, each student's first matching row is copied
' into a DTOAlunoPropostaAvaliacao, and students with no row keep empty-string and False defaults.
' The main proposal method also adds secondary-school grades taken from the student's active
' habilitation.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs.AuxDTOs
Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports System.Web
Imports System.Runtime.CompilerServices
Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout

    ''' <summary>
    ''' Callers supply the student list, so the result has exactly one entry per element of lAlunos,
    ''' in the same order. Students with no grade row still appear, with their grade fields left
    ''' empty.
    ''' </summary>
    Friend Function DaListaDeAlunosComPropostasAvaliacao(lAlunos As List(Of DTOAlunoDaTurmaEDisciplina), pkturma As IEnumerable(Of Integer), pkDisciplina As Integer, pksOfertaTurno As IEnumerable(Of Integer)) As List(Of DALDTOs.DTOAlunoPropostaAvaliacao)
        ' Fetches every LinhaMatriculaNota row for all listed enrolment lines in one IN query, so
        ' the loop below matches rows in memory instead of querying once per student.
        Dim consultaDadosGOD = (From pf In DB.Select().From(LinhaMatriculaNota.Schema) _
                    .Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula).In((From f In lAlunos Select f.FK_LinhaMatricula)) _
                    .ExecuteAsCollection(Of LinhaMatriculaNotaCollection)()).ToList()


        ' These four stay 0 when the discipline query below returns no row.
        Dim pkCurso As Integer = 0
        Dim pkDisciplinaTipo As Integer = 0
        Dim pkGrupoCorrespondencia As Integer = 0
        Dim pkTipoDisciplinaSecundario As Integer = 0

        'buscar dados da Disciplina - Necessário para determinar se é do ES e se permite Fantasia
        Dim Sql As SubSonic.SqlQuery = DB.Select("DISTINCT " + Curso.Columns.Pk_Curso,
                                                  MatrizCurricular.Columns.Fk_Disciplina,
                                                  MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                  CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina) _
                                                     .From(Curso.Schema) _
                                                     .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
                                                     .InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                    .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                    .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                                     .Where(OfertaCurricular.Columns.Fk_Turma).In(pkturma)
        ' The two filters are exclusive. When offer-turn keys are given, they narrow the query and
        ' the discipline key is ignored. When the list is empty, the query falls back to matching
        ' the discipline key instead.
        If pksOfertaTurno.Count > 0 Then
            Sql.And(OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno)
        End If

        If pksOfertaTurno.Count = 0 Then
            Sql.And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina)
        End If

        ' The DISTINCT runs over four columns, so several rows can come back. Only the first row
        ' is read below. An empty table also means the habilitation lookup further down is skipped
        ' for every student.
        Dim disciplina As DataTable = Sql.ExecuteDataSet().Tables(0)
        'Guardar dados de Disciplhina
        If disciplina.Rows.Count > 0 Then
            pkCurso = disciplina.Rows(0).Try(Curso.Columns.Pk_Curso, 0)
            pkDisciplinaTipo = disciplina.Rows(0).Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
            pkGrupoCorrespondencia = disciplina.Rows(0).Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            pkTipoDisciplinaSecundario = disciplina.Rows(0).Try(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
        End If

        Dim listaPropostas = New List(Of DTOAlunoPropostaAvaliacao)

        ' Every per-student variable is declared inside the loop, so values from one student never
        ' carry over to the next. Without a matching grade row, all text fields are "" and the
        ' Positiva flags are False.
        For Each dto As DTOAlunoDaTurmaEDisciplina In lAlunos

            Dim notaProposta1P As String = ""
            Dim nota1P As String = ""
            Dim notaProposta2P As String = ""
            Dim nota2P As String = ""
            Dim notaProposta3P As String = ""
            Dim nota3P As String = ""
            Dim notaProposta1PDescricao As String = ""
            Dim notaProposta2PDescricao As String = ""
            Dim notaProposta3PDescricao As String = ""

            Dim NotaCriterios1P As String = ""
            Dim NotaCriterios2P As String = ""
            Dim NotaCriterios3P As String = ""

            Dim NotaCriterios1PRaschunho As String = ""
            Dim NotaCriterios2PRaschunho As String = ""
            Dim NotaCriterios3PRaschunho As String = ""

            Dim np1PP As Boolean = False
            Dim np2PP As Boolean = False
            Dim np3PP As Boolean = False
            Dim Nota1PFantasia As String = ""

            Dim Nota2PFantasia As String = ""

            Dim Nota3PFantasia As String = ""

            Dim NotaProposta1PFantasia As String = ""

            Dim NotaProposta2PFantasia As String = ""

            Dim NotaProposta3PFantasia As String = ""

            Dim IsEnsinoSecundario As Boolean = False

            ' Exists followed by Where(...)(0) picks the first grade row for the enrolment line.
            ' Any further rows for the same line are ignored.
            If (consultaDadosGOD.Exists(Function(f) f.Fk_LinhaMatricula = dto.FK_LinhaMatricula)) Then
                Dim matriculaConsultada = consultaDadosGOD.Where(Function(f) f.Fk_LinhaMatricula = dto.FK_LinhaMatricula)(0)
                nota1P = matriculaConsultada.Nota1P
                nota2P = matriculaConsultada.Nota2P
                nota3P = matriculaConsultada.Nota3P

                notaProposta1P = matriculaConsultada.NotaProposta1P
                notaProposta2P = matriculaConsultada.NotaProposta2P
                notaProposta3P = matriculaConsultada.NotaProposta3P


                notaProposta1PDescricao = matriculaConsultada.NotaProposta1PDescricao
                notaProposta2PDescricao = matriculaConsultada.NotaProposta2PDescricao
                notaProposta3PDescricao = matriculaConsultada.NotaProposta3PDescricao

                np1PP = matriculaConsultada.NotaProposta1PPositiva
                np2PP = matriculaConsultada.NotaProposta2PPositiva
                np3PP = matriculaConsultada.NotaProposta3PPositiva

                NotaCriterios1P = matriculaConsultada.NotaCriterios1P
                NotaCriterios2P = matriculaConsultada.NotaCriterios2P
                NotaCriterios3P = matriculaConsultada.NotaCriterios3P

                NotaCriterios1PRaschunho = matriculaConsultada.NotaCriterios1PRaschunho
                NotaCriterios2PRaschunho = matriculaConsultada.NotaCriterios2PRaschunho
                NotaCriterios3PRaschunho = matriculaConsultada.NotaCriterios3PRaschunho

                NotaProposta1PFantasia = matriculaConsultada.NotaProposta1PFantasia

                NotaProposta2PFantasia = matriculaConsultada.NotaProposta2PFantasia

                NotaProposta3PFantasia = matriculaConsultada.NotaProposta3PFantasia

                Nota1PFantasia = matriculaConsultada.Nota1PFantasia
                Nota2PFantasia = matriculaConsultada.Nota2PFantasia
                Nota3PFantasia = matriculaConsultada.Nota3PFantasia
                ' The articulated-teaching flag is read from the enrolment joined through its
                ' line, one scalar query per student. It is only queried when a grade row exists,
                ' so a student with no grade row keeps False. That also disables the 12th-year
                ' fallback below.
                IsEnsinoSecundario = DB.Select(Matricula.Columns.AlunoComEnsinoArticulado) _
                       .From(Tables.Matricula) _
                       .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                       .Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(dto.FK_LinhaMatricula).ExecuteScalar(Of Boolean)()

            End If

            Dim hab As DTOHabilitacoesSecundario

            Dim NotaCalEnsinoSEc As String = ""
            Dim NotaCalEnsinoSEc11 As String = ""
            Dim NotaCalEnsinoSEc12 As String = ""

            ' The habilitation service is called once per student, and only when the discipline
            ' query found a row. Otherwise the three secondary grade strings stay "".
            If disciplina.Rows.Count > 0 Then
                Dim habilitacoesBo As New EnsinoSecundario.HabilitacoesService
                hab = habilitacoesBo.DaHabilitacaoActivaSecundario(dto.PK_Aluno)

                If Not hab Is Nothing Then

                    ' The entry for the 10th-year course is preferred. The 12th-year entry is only
                    ' tried when no 10th-year entry exists and the student is flagged as
                    ' articulated.
                    Dim notaica = hab.Lista_Notas.Find(Function(n) n.Fk_Ano = CuritulumGlobal.Ensino10AnoCurso)

                    If notaica Is Nothing And IsEnsinoSecundario Then
                        notaica = hab.Lista_Notas.Find(Function(n) n.Fk_Ano = CuritulumGlobal.Secundario12Ano)
                    End If

                    ' One habilitation entry supplies all three values (10th, 11th and 12th year).
                    ' If no entry was found, all three stay empty.
                    If Not notaica Is Nothing Then
                        NotaCalEnsinoSEc = notaica.Nota10_Ano
                        NotaCalEnsinoSEc11 = notaica.Nota11_Ano
                        NotaCalEnsinoSEc12 = notaica.Nota12_Ano
                    End If

                End If
            End If
            ' The constructor is positional, so the argument order must match its parameter list
            ' exactly. Swapping two adjacent String grade arguments would compile but put grades
            ' in the wrong fields.
            Dim PropostaAvaliacao = New DTOAlunoPropostaAvaliacao(dto.Ordem _
                                                            , dto.Processo _
                                                            , dto.NomeAluno _
                                                            , dto.DescricaoSituacaoDisciplina _
                                                            , dto.DataSituacaoDisciplina _
                                                            , notaProposta1P _
                                                            , nota1P _
                                                            , notaProposta2P _
                                                            , nota2P _
                                                            , notaProposta3P _
                                                            , nota3P _
                                                            , dto.FK_LinhaMatricula _
                                                            , dto.FK_TipoAvaliacao _
                                                            , dto.FK_Situacao _
                                                            , dto.AbreviaturaSituacao _
                                                            , dto.FK_SituacaoDisciplina _
                                                            , dto.PK_Aluno _
                                                            , NotaCalEnsinoSEc _
                                                            , NotaCalEnsinoSEc11 _
                                                            , NotaCalEnsinoSEc12 _
                                                            , dto.NEE _
                                                            , dto.FK_Disciplina _
                                                            , dto.FK_Ano _
                                                            , dto.PIEF _
                                                            , dto.CurriculoAlternativo _
                                                            , dto.CEI _
                                                            , notaProposta1PDescricao _
                                                            , notaProposta2PDescricao _
                                                            , notaProposta3PDescricao _
                                                            , np1PP _
                                                            , np2PP _
                                                            , np3PP _
                                                            , dto.DataSituacao _
                                                            , dto.FK_Turma _
                                                             , dto.Grau)
            ' The criteria, draft and Fantasia values are not constructor parameters, so they are
            ' set on the built object before it is added to the list.
            PropostaAvaliacao.NotaCriterio1P = NotaCriterios1P
            PropostaAvaliacao.NotaCriterio2P = NotaCriterios2P
            PropostaAvaliacao.NotaCriterio3P = NotaCriterios3P
            PropostaAvaliacao.NotaCriterio1PRascunho = NotaCriterios1PRaschunho
            PropostaAvaliacao.NotaCriterio2PRascunho = NotaCriterios2PRaschunho
            PropostaAvaliacao.NotaCriterio3PRascunho = NotaCriterios3PRaschunho
            PropostaAvaliacao.Nota1PFantasia = Nota1PFantasia
            PropostaAvaliacao.Nota2PFantasia = Nota2PFantasia
            PropostaAvaliacao.Nota3PFantasia = Nota3PFantasia
            PropostaAvaliacao.Nota1PPropostaFantasia = NotaProposta1PFantasia
            PropostaAvaliacao.Nota2PPropostaFantasia = NotaProposta2PFantasia
            PropostaAvaliacao.Nota3PPropostaFantasia = NotaProposta3PFantasia
            PropostaAvaliacao.IdMatricula = dto.FK_Matricula
            listaPropostas.Add(PropostaAvaliacao)
        Next
        Return listaPropostas
    End Function


    ''' <summary>
    ''' Unlike the method above, this one loads its own student list from
    ''' MatriculasNovoLayoutService. It reads the intercalary grade table instead of
    ''' LinhaMatriculaNota. It fills neither the secondary-school grades nor the criteria, draft or
    ''' Fantasia fields.
    ''' </summary>
    Public Function DaListaDeAlunosComPropostasAvaliacaoIntercalar(pkTurma As Integer, pksOfertaTurno As IEnumerable(Of Integer), pkDisciplina As Integer) As List(Of DTOAlunoPropostaAvaliacao)
        Dim serviceMatriculas = New MatriculasNovoLayoutService
        Dim lAlunos = serviceMatriculas.DaListaAlunosDaTurmaEDisciplina(pkTurma, pkDisciplina, pksOfertaTurno, True)
        ' This is the same single bulk IN query as in the main method, but against
        ' LinhaMatriculaNotasIntercalare, keyed by the students' enrolment lines.
        Dim consultaDadosIntercalar = (From pf In DB.Select().From(LinhaMatriculaNotasIntercalare.Schema) _
                    .Where(LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula).In((From f In lAlunos Select f.FK_LinhaMatricula)) _
                    .ExecuteAsCollection(Of LinhaMatriculaNotasIntercalareCollection)()).ToList()

        Dim listaPropostas = New List(Of DTOAlunoPropostaAvaliacao)
        For Each dto As DTOAlunoDaTurmaEDisciplina In lAlunos
            Dim NotaProposta1P As String = ""
            Dim nota1P As String = ""
            Dim notaProposta2P As String = ""
            Dim nota2P As String = ""
            Dim notaProposta3P As String = ""
            Dim nota3P As String = ""
            Dim notaProposta1PDescricao As String = ""
            Dim notaProposta2PDescricao As String = ""
            Dim notaProposta3PDescricao As String = ""
            Dim np1PP As Boolean = False
            Dim np2PP As Boolean = False
            Dim np3PP As Boolean = False
            ' As in the main method, only the first intercalary row per enrolment line is used.
            ' Students without one get empty grades and False flags.
            If (consultaDadosIntercalar.Exists(Function(f) f.Fk_LinhaMatricula = dto.FK_LinhaMatricula)) Then
                Dim matriculaConsultada = consultaDadosIntercalar.Where(Function(f) f.Fk_LinhaMatricula = dto.FK_LinhaMatricula)(0)
                nota1P = matriculaConsultada.Nota1P
                nota2P = matriculaConsultada.Nota2P
                nota3P = matriculaConsultada.Nota3P

                NotaProposta1P = matriculaConsultada.NotaProposta1P
                notaProposta2P = matriculaConsultada.NotaProposta2P
                notaProposta3P = matriculaConsultada.NotaProposta3P

                notaProposta1PDescricao = matriculaConsultada.NotaProposta1PDescricao
                notaProposta2PDescricao = matriculaConsultada.NotaProposta2PDescricao
                notaProposta3PDescricao = matriculaConsultada.NotaProposta3PDescricao

                np1PP = matriculaConsultada.NotaProposta1PPositiva
                np2PP = matriculaConsultada.NotaProposta2PPositiva
                np3PP = matriculaConsultada.NotaProposta3PPositiva
            End If

            ' The evaluation-type argument is fixed at 5 for every student, whatever
            ' dto.FK_TipoAvaliacao holds. The three secondary-grade slots are passed as empty
            ' strings, and no Grau argument is given.
            Dim proposta = New DTOAlunoPropostaAvaliacao(dto.Ordem _
                                                        , dto.Processo _
                                                        , dto.NomeAluno _
                                                        , dto.DescricaoSituacaoDisciplina _
                                                        , dto.DataSituacaoDisciplina _
                                                        , NotaProposta1P _
                                                        , nota1P _
                                                        , notaProposta2P _
                                                        , nota2P _
                                                        , notaProposta3P _
                                                        , nota3P _
                                                        , dto.FK_LinhaMatricula _
                                                        , 5 _
                                                        , dto.FK_Situacao _
                                                        , dto.AbreviaturaSituacao _
                                                        , dto.FK_SituacaoDisciplina _
                                                        , dto.PK_Aluno _
                                                        , "", "", "" _
                                                        , dto.NEE _
                                                        , dto.FK_Disciplina _
                                                        , dto.FK_Ano _
                                                        , dto.PIEF _
                                                        , dto.CurriculoAlternativo _
                                                        , dto.CEI _
                                                        , notaProposta1PDescricao _
                                                        , notaProposta2PDescricao _
                                                        , notaProposta3PDescricao _
                                                        , np1PP _
                                                        , np2PP _
                                                        , np3PP _
                                                        , dto.DataSituacao _
                                                        , dto.FK_Turma)
            proposta.IdMatricula = dto.FK_Matricula
            listaPropostas.Add(proposta)
        Next

        Return listaPropostas
    End Function
    ''' <summary>
    ''' Returns the class keys for one school and school year. They are read from the Pk_Turma
    ''' column of the result table through the Distinct extension, so duplicates collapse.
    ''' </summary>
    Public Function DaPksTurmasDaEscolaAgrupamento(pkEscolaAgrupamento As Integer, anoLectivo As Integer) As List(Of Integer)
        Dim t = (From pf In DB.Select(Turma.Columns.Pk_Turma) _
                        .From(Turma.Schema) _
                        .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                        .And(Turma.Columns.Fk_Escola).IsEqualTo(pkEscolaAgrupamento) _
                     ).ExecuteDataSet().Tables(0)

        Return t.Distinct(Of Integer)(Turma.Columns.Pk_Turma)
    End Function

    Public Function VerificaTurmaUltimoAnoNoNivelEnsino(pkTurma As Integer) As Boolean
        ' Groups by the class year and takes the highest year in the curricular distribution of
        ' every matrix offered to the class. For example, a class in year 9 whose matrices reach
        ' year 9 gives True, and year 7 against a maximum of 9 gives False.
        Dim dt = (From pf In DB.Select(New SubSonic.Aggregate(Turma.Fk_AnoColumn, "Fk_Ano", SubSonic.AggregateFunction.GroupBy),
                                       New SubSonic.Aggregate(DistribuicaoCurricular.Fk_AnoColumn, "MaxFk_Ano", SubSonic.AggregateFunction.Max)) _
                       .From(Turma.Schema) _
                       .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                       .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                       .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                       .Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma) _
                    ).ExecuteDataSet().Tables(0)
        ' Returning Nothing from a Boolean function yields False in VB, so a class with no offers
        ' or distribution rows counts as not being in the last year.
        If dt.Rows.Count = 0 Then Return Nothing

        Return CType(dt.Rows(0).Item("Fk_Ano"), Integer) = CType(dt.Rows(0).Item("MaxFk_Ano"), Integer)
    End Function


    Public Function DaListaTurmasGestor(pkGestor As Integer, anoLectivo As Integer, pkEscola As Integer) As List(Of DTOTurmas)
        Dim sql As String
        ' The column is aliased as Pk_Turma so that DataTables.Distinct below can find it by that
        ' name. The WHERE clause is appended as text with named parameters and matches classes
        ' whose manager is 0, NULL or the given manager in the given school year. The school
        ' filter is not in this SQL; pkEscola is only passed on to Get_ListaTurmas.
        sql = DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma + " Pk_Turma") _
                .From(DALENSINOBASICO.Turma.Schema).BuildSqlStatement() _
          & " WHERE (" & DALENSINOBASICO.Turma.Columns.Fk_Gestor & " IN (0, @pkGestor ) " & _
            "OR " & DALENSINOBASICO.Turma.Columns.Fk_Gestor & " IS NULL) AND " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLectivo "

        ' The parameter names must match the @pkGestor and @anoLectivo placeholders in the SQL
        ' text. The Using block disposes the table after Get_ListaTurmas has consumed the distinct
        ' keys.
        Using sharedT As DataTable = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql,
                    Parameter(Of Integer)("anoLectivo", anoLectivo),
                    Parameter(Of Integer)("pkGestor", pkGestor)
                   )
            Return (New TurmaService()).Get_ListaTurmas(DataTables.Distinct(sharedT, "Pk_Turma"), pkEscola)
        End Using

    End Function


    ''' <summary>
    ''' Monta dicionário com o DataSet para Exportação de Dados para Avaliação Externa
    ''' Utiliza como chave o pkTurma
    ''' </summary>
    ''' <param name="anoLectivo">Ano Lectivo</param>
    ''' <param name="fkAno">Selecção do Ano</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GeraDadosXAno(anoLectivo As Integer, fkAno As Integer) As Dictionary(Of Integer, DataSet)
        ' Each key is a class key, and each value holds three tables, Escola, Profs and Alunos,
        ' for that class.
        Dim ret As New Dictionary(Of Integer, DataSet)

        ' Every selected column is a GROUP BY, so repeated enrolment rows for the same student,
        ' number, ASE value and class collapse into one. Ordering by the class order number makes
        ' each class's student rows, and so the Alunos table, come out in number order.
        Dim t = (From pf In DB.Select(
            New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", SubSonic.AggregateFunction.GroupBy),
            New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "Numero", SubSonic.AggregateFunction.GroupBy),
            New SubSonic.Aggregate(Matricula.EscalaoAseColumn, "ASE", SubSonic.AggregateFunction.GroupBy),
            New SubSonic.Aggregate(Turma.Pk_TurmaColumn, "Pk_Turma", SubSonic.AggregateFunction.GroupBy),
            New SubSonic.Aggregate(Turma.Fk_EscolaColumn, "Fk_Escola", SubSonic.AggregateFunction.GroupBy),
            New SubSonic.Aggregate(Turma.DesignacaoColumn, "Designacao", SubSonic.AggregateFunction.GroupBy)
                ) _
        .From(Turma.Schema) _
        .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
        .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
        .And(Matricula.Columns.Fk_Nivel).IsEqualTo(fkAno) _
        .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6) _
        .OrderAsc(Matricula.Columns.NumeroOrdemTurma) _
        ).ExecuteDataSet().Tables(0)

        ' The key list comes from t itself. Every class in the loop therefore has at least one row
        ' in t, so rows(0) below always exists.
        Dim lpkTurmas As List(Of Integer) = t.Distinct("Pk_Turma")

        Dim hes = UtilService.HashEscolaAgrupamento(t.Distinct("Fk_Escola"))


        ' Lists the distinct teacher and class pairs for active teacher offers (Activo not 0) on
        ' disciplines 4 and 5 in the selected classes. A class without such offers gets an empty
        ' Profs table.
        Dim p = (From pf In DB.Select(
            New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, "Fk_Turma", SubSonic.AggregateFunction.GroupBy),
            New SubSonic.Aggregate(OfertaProfessor.Fk_ProfessorColumn, "Fk_Professor", SubSonic.AggregateFunction.GroupBy)
                ) _
        .From(OfertaProfessor.Schema) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
        .Where(OfertaCurricular.Columns.Fk_Turma).In(lpkTurmas) _
        .And(MatrizCurricular.Columns.Fk_Disciplina).In(4, 5) _
        .And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
        ).ExecuteDataSet().Tables(0)

        ' Teacher and student identity data are fetched once, in bulk, for all distinct keys.
        ' Inside the loop they are only looked up by key.
        Dim hp = UtilService.DaIdentProfs(p.Distinct("Fk_Professor"))

        Dim ha = UtilService.DaIdentAlunos(t.Distinct("Fk_Aluno"))
        'A intenção é termos 3 datatables em cada um destes datasets.
        'Os 3 datatables conterão separadamente:
        '1º - Detalhes Escola
        '2º - Detalhes Profs
        '3º - Detalhes Alunos

        Dim u As New TalroZo.GLOBAL_.UtilService
        ' Only one ENEB instance is needed; it is used below to get each class's school code.
        Dim g As New ENEB()
        For Each kvp As Integer In lpkTurmas

            Dim ds As New DataSet
            ' DataTable.Select with a filter string returns this class's student rows, which keep
            ' the order set by the query.
            Dim rows = t.Select("Pk_Turma = " & kvp)
            ' The school table has three string columns and gets exactly one row per class.
            Dim dtEscola As New DataTable : dtEscola.TableName = "Escola" : dtEscola.Columns.Add("CodigoEscola", GetType(String)) : dtEscola.Columns.Add("Escola", GetType(String)) : dtEscola.Columns.Add("Turma", GetType(String)) : dtEscola.AcceptChanges()
            ' The school is taken from the first row of the class. All rows of one class share
            ' Pk_Turma and Fk_Escola, because both are grouped columns of the same class.
            Dim ident = hes(rows(0).Try("Fk_Escola", 0))
            Dim codigoDGAE As String = g.GetSchoolDGAECode(ident.Pk_EscolaAgrupamento)
            dtEscola.Rows.Add({
                              codigoDGAE,
                              ident.NomeEscola,
                              rows(0).Item("Designacao")
                              })
            dtEscola.AcceptChanges()
            ds.Tables.Add(dtEscola)

            Dim dtProfs As New DataTable : dtProfs.TableName = "Profs" : dtProfs.Columns.Add("Nome", GetType(String)) : dtProfs.Columns.Add("BI", GetType(String)) : dtProfs.AcceptChanges()

            ' Adds one Profs row per teacher linked to this class, with the teacher's name and
            ' identification number from the bulk lookup.
            For Each pr In p.Select("Fk_Turma = " & kvp)
                Dim pp = hp(pr.Try("Fk_Professor", 0))
                dtProfs.Rows.Add({
                                 pp.Nome,
                                 pp.NumID
                                 })
            Next
            dtProfs.AcceptChanges()
            ds.Tables.Add(dtProfs)

            ' The column order here fixes the order of the array values added to each row below.
            Dim dtAlunos As New DataTable : dtAlunos.TableName = "Alunos" : dtAlunos.Columns.Add("Numero", GetType(String)) : dtAlunos.Columns.Add("Nome", GetType(String)) : dtAlunos.Columns.Add("DataNascimento", GetType(String)) : dtAlunos.Columns.Add("Sexo", GetType(String)) : dtAlunos.Columns.Add("BI", GetType(String)) : dtAlunos.Columns.Add("CC", GetType(String)) : dtAlunos.Columns.Add("ASE", GetType(String)) : dtAlunos.AcceptChanges()

            For Each al In rows

                Dim pa = ha(al.Try("Fk_Aluno", 0))

                ' "0000-00-00" fills the birth date field when the student has no date of birth.
                Dim nasc As String = "0000-00-00"
                If pa.NascimentoHasValue Then nasc = pa.Nascimento.To_yyyymmdd_ZeroPadded()

                Dim BI1 As String = "" : Dim BI2 As String = ""
                ' Only document types 1 and 5 fill the two document columns; other types leave
                ' both empty. Left takes the first 8 characters, and Mid takes up to 4 characters
                ' from position 9. For example, "ABCDEFGH1234" gives "ABCDEFGH" and "1234".
                ' Shorter strings give shorter or empty parts without error.
                If {1, 5}.Contains(pa.Id_TipoDocIdent) Then
                    BI1 = Left(pa.OutroDocIdent, 8)
                    BI2 = Mid(pa.OutroDocIdent, 9, 4)
                    ' For type 1 with at least 8 characters in the first part, the second column
                    ' is replaced by the value DaDigitoBI derives from the full document text, not
                    ' the sliced characters.
                    If BI1.Length >= 8 AndAlso pa.Id_TipoDocIdent = 1 Then
                        BI2 = u.DaDigitoBI(pa.OutroDocIdent)
                    End If
                End If

                ' The values follow the Alunos column order: number, name, birth date, sex, the
                ' two document parts, then ASE. ASE falls back to "".
                dtAlunos.Rows.Add({al.Item("Numero"),
                                  pa.Nome,
                                  nasc,
                                  pa.Sexo,
                                  BI1,
                                  BI2,
                                  al.Try(Of String)("ASE", "")
                                  })

            Next
            dtAlunos.AcceptChanges()
            ds.Tables.Add(dtAlunos)

            ' Indexer assignment is used, and each class key from the distinct list is written
            ' once.
            ret(kvp) = ds
        Next


        ' The source tables are disposed only after every per-class data set has been filled. Each
        ' data set holds its own newly built tables, so disposing t and p does not affect the
        ' returned data.
        p.Dispose() : t.Dispose()
        Return ret
    End Function

End Class
End Namespace
