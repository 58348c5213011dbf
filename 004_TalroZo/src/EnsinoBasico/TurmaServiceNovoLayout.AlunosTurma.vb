' Reads and writes the enrolment data of one class: the disciplines offered to it, the students
' enrolled in it with their shift and ordering numbers, and changes to those shift assignments.
' Most queries reach students through the chain Matricula → LinhaMatricula → OfertaTurno →
' OfertaCurricular, filtered by the class key. When a HAVING or NOT IN clause is needed, the
' SubSonic builder is turned into an SQL string, the clause is appended, and the string runs
' through Q with an @pkTurma parameter. Student identities and situations are loaded once in bulk
' into dictionaries, and repeated enrolment rows are dropped by tracking enrolment keys already
' seen. DaListaAlunosTurmaEDisciplinaParaTurnos produces the DTOs that GravaTurnosAlunosTurma
' takes back to save shift changes.
Imports Ionic.Zip
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.SQL
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports SubSonic
Imports InovarDal.DALGlobal
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout

    ''' <summary>
    ''' Returns the disciplines offered in the class, in the Ordem of their curriculum matrix.
    ''' impressao keeps only disciplines flagged to appear on the pauta. adicaoCurricular also
    ''' appends disciplines that students of the class hold through AdicaoCurriculoAluno and that
    ''' are not already listed.
    ''' </summary>
    Function DaListaDeDisciplinasNaTurma(pkTurma As Integer, impressao As Boolean, adicaoCurricular As Boolean) As List(Of DALDTOs.DTODisciplina)
        Dim lRetorno As New List(Of DTODisciplina)

        ' The left join keeps disciplines that have no CorrespondenciaTipoDisciplinasSecundario
        ' row, and their FK_TipoDisciplina is read with default 0. A matrix with several
        ' correspondence rows yields the same discipline once per row.
        Dim sqQuery = DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina", DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS NomeExtenso", DALENSINOBASICO.Disciplina.Columns.NomeReduzido & " AS NomeReduzido", DALENSINOBASICO.Disciplina.Columns.Sigla & " AS Sigla", DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS Fk_GrupoOpcaoDisciplinar", DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " AS Pk_OfertaCurricular", DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " FK_TipoDisciplina").From(DALENSINOBASICO.OfertaCurricular.Schema) _
                                  .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                  .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                  .LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                  .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)
        ' This filter is applied before OrderAsc, so it stays part of the WHERE clause.
        If (impressao) Then
            sqQuery.And(DALENSINOBASICO.MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0)
        End If
        sqQuery.OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem)

        Dim dt As DataTable = sqQuery.ExecuteDataSet().Tables(0)

        For Each row As DataRow In dt.Rows
            Dim NomeExtenso As String = DataRows.Try(Of String)(row, "NomeExtenso", "")
            Dim LE As String = ""
            ' Only option groups 22 and 24 get a suffix: a row with group 24 gets LE = " (LE2)",
            ' and any other group, including the default 0, gets "".
            Select Case DataRows.Try(row, "FK_GrupoOpcaoDisciplinar", 0)
                Case 22
                    LE = " (LE1)"
                Case 24
                    LE = " (LE2)"
            End Select
            ' The suffix is passed as its own argument, and NomeExtenso is stored without it.
            lRetorno.Add(New DTODisciplina(DataRows.Try(row, "Pk_Disciplina", 0), NomeExtenso, DataRows.Try(Of String)(row, "NomeReduzido", ""), DataRows.Try(Of String)(row, "Sigla", ""), DataRows.Try(row, "FK_GrupoOpcaoDisciplinar", 0), DataRows.Try(row, "Pk_OfertaCurricular", 0), 0, 0, LE, DataRows.Try(row, "FK_TipoDisciplina", 0), 0, ""))
        Next

        ' Must run after the first loop, because the NOT IN list is built from the keys already in
        ' lRetorno.
        If (adicaoCurricular) Then
            Dim util As UtilService = New UtilService()
            '' Adiciona à lista disciplinas que existam para os alunos, mas que não estão inscritas na turma
            Dim sqlQuery As String = DB.Select(New Aggregate(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, "Pk_Disciplina", AggregateFunction.GroupBy), New Aggregate(DALENSINOBASICO.Disciplina.NomeReduzidoColumn, "NomeReduzido", AggregateFunction.GroupBy), New Aggregate(DALENSINOBASICO.Disciplina.SiglaColumn, "Sigla", AggregateFunction.GroupBy), New Aggregate(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy), New Aggregate(DALENSINOBASICO.Matricula.Fk_TurmaColumn, AggregateFunction.GroupBy)) _
                    .From(DALENSINOBASICO.Disciplina.Schema) _
                    .InnerJoin(DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn) _
                    .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn) _
                    .BuildSqlStatement() & " HAVING " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma  AND " &
                                        DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " NOT IN " & UtilService.BuildIN((From x As DTODisciplina In lRetorno Select x.Pk_Disciplina), "")

            ' Uses the Basico provider connection and binds pkTurma to the @pkTurma placeholder in
            ' the HAVING clause.
            Dim dtDisciplinaAdicional As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkTurma", pkTurma))
            For Each row As DataRow In dtDisciplinaAdicional.Rows
                ' Added disciplines carry zeros for option group, offer and type, and an empty
                ' suffix, so they never show LE1 or LE2.
                lRetorno.Add(New DTODisciplina(DataRows.Try(row, "Pk_Disciplina", 0), DataRows.Try(Of String)(row, "NomeExtenso", ""), DataRows.Try(Of String)(row, "NomeReduzido", ""), DataRows.Try(Of String)(row, "Sigla", ""), 0, 0, 0, 0, "", 0, 0, ""))
            Next
        End If

        Return lRetorno
    End Function


    ''' <summary>
    ''' Lists the students who have a line in the given curricular offer with line situation 1 or 8,
    ''' each with their shift number and class ordering number. Rows come ordered by shift Numero
    ''' descending, and only the first row per enrolment is kept. For example, an enrolment with
    ''' lines in shifts 2 and 1 is returned once, with Numero 2.
    ''' </summary>
    Function DaListaAlunosTurmaEDisciplinaParaTurnos(pkOfertaCurricular As Integer) As List(Of DTOAlunoDaTurmaParaTurno)
        Dim lRetorno As New List(Of DTOAlunoDaTurmaParaTurno)

        Dim sqlQuery = DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " FK_Turma", DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " PK_Matricula", DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno", DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma & " NumeroOrdemTurma", DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " Pk_LinhaMatricula", DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno", DALENSINOBASICO.OfertaTurno.Columns.Numero & " Numero").From(DALENSINOBASICO.Matricula.Schema) _
                                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                .Where(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
                                .And(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
                                .OrderDesc(DALENSINOBASICO.OfertaTurno.Columns.Numero)

        Dim dt As DataTable = sqlQuery.ExecuteDataSet.Tables(0)
        ' The offer's own class, used below to spot enrolments whose main class is a different
        ' one.
        Dim pkTurma As Integer = New OfertaCurricular(pkOfertaCurricular).Fk_Turma

        ' A single bulk lookup of all distinct students. The indexer at the dictIdentAlunos line
        ' throws KeyNotFoundException for a student that is missing from the result.
        Dim dictIdentAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(DataTables.Distinct(dt, "Fk_Aluno"))

        Dim lMatriculas As New List(Of Integer)()
        Dim util As New UtilService()
        For Each row As DataRow In dt.Rows

            Dim pkAluno As Integer = row("Fk_Aluno")
            Dim pkMatricula As Integer = row("PK_Matricula")

            ' Skips further rows of an enrolment already added. The key is recorded only after the
            ' DTO is built.
            If lMatriculas.Contains(pkMatricula) Then Continue For

            ' A null NumeroOrdemTurma becomes 0.
            Dim numeroTurma As Integer = util.TryGetValue(Of Integer)(row("NumeroOrdemTurma"), 0)
            Dim pkTurmaMatricula As Integer = row("FK_Turma")

            Dim identAluno As GalmelioDal.DALIDENT.IdentAluno = dictIdentAlunos(pkAluno)

            ' For a student whose enrolment belongs to another class, the ordering number for this
            ' class comes from MatriculaSecundarioExtra. If no such row exists, NumeroOrdemTurma
            ' is kept. This runs one query per affected student.
            If (pkTurmaMatricula <> pkTurma) Then
                Dim matSec = DB.Select().From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of MatriculaSecundarioExtra)
                If (matSec IsNot Nothing) Then
                    numeroTurma = matSec.Numeracao
                End If

            End If


            lRetorno.Add(New DTOAlunoDaTurmaParaTurno(identAluno.Pk_IdentAluno, identAluno.Nome, identAluno.NumeroProcesso, pkMatricula,
                                                       DataRows.Try(row, "Pk_LinhaMatricula", 0), DataRows.Try(row, "Pk_OfertaTurno", 0),
                                                       DataRows.Try(row, "Numero", 0), numeroTurma))

            lMatriculas.Add(pkMatricula)
        Next

        Return lRetorno
    End Function

    ''' <summary>
    ''' Saves the shift chosen for each student. Each DTO's NumeroTurno is mapped to the OfertaTurno
    ''' key of the offer, written to the existing LinhaMatricula, and all changed lines are saved in
    ''' a single batch at the end. DTOs whose line does not exist, or whose shift number has no
    ''' match in the offer, are skipped and never saved.
    ''' </summary>
    Sub GravaTurnosAlunosTurma(lAlunos As List(Of DTOAlunoDaTurmaParaTurno), pkOfertaCurricular As Integer, user As String, ip As String)

        Dim batch As New DALENSINOBASICO.LinhaMatriculaCollection()

        ' Maps shift number to OfertaTurno key for this offer only, so a number from another offer
        ' finds no match.
        Dim dictTurnos = New MatriculasNovoLayoutService().DaListaFksOfertaTurno(pkOfertaCurricular)


        Dim logServ As New LogService(user, ip)

        For Each dto In lAlunos
            Dim linhaMatricula As New LinhaMatricula(dto.FK_LinhaMatricula)
            'Só processa linhas que já existem
            If (linhaMatricula.IsNew) Then Continue For

            ' An unknown shift number gives 0, which the next check treats as skip.
            Dim fkOfertaTurno As Integer = Dictionaries.Try(dictTurnos, dto.NumeroTurno, 0)

            If (fkOfertaTurno = 0) Then Continue For

            ' Logging is called while the line still holds its previous Fk_OfertaTurno, before the
            ' new value is assigned.
            logServ.SetLog("69D7ACE0-D23B-4151-B152-B2AC3EE9B104", linhaMatricula)
            linhaMatricula.Fk_OfertaTurno = fkOfertaTurno

            batch.Add(linhaMatricula)
        Next

        ' Saves every collected line with the user and ip passed in. An empty batch is still
        ' passed to BatchSave.
        batch.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub
    ''' <summary>
    ''' Keeps only students whose situation date is on or after the given date. For example, with
    ''' 01/09, a student whose DataSituacao is 15/08 is dropped and one with 01/09 is kept.
    ''' </summary>
    Function DaListaAlunosTurma(pkTurma As Integer, menorDataSituacaoParaExcluir As Date) As List(Of DTOAlunoDaTurmaEDisciplina)
        Return DaListaAlunosTurma(pkTurma, False).Where(Function(x) x.DataSituacao >= menorDataSituacaoParaExcluir).ToList()
    End Function

    ''' <summary>
    ''' Keeps only students whose situation key appears in situacoesAdmitidas. An empty array
    ''' returns an empty list.
    ''' </summary>
    Function DaListaAlunosTurma(pkTurma As Integer, situacoesAdmitidas() As Integer) As List(Of DTOAlunoDaTurmaEDisciplina)
        Return DaListaAlunosTurma(pkTurma, False).Where(Function(x) situacoesAdmitidas.Contains(x.FK_Situacao)).ToList()
    End Function

    ''' <summary>
    ''' Returns one DTO per enrolment with lines in the class, built from identity, situation,
    ''' ordering number and transition data. When calculaAnoAlunoPelaIdade is set, the year derived
    ''' from birth date and the class's school year is also filled in.
    ''' </summary>
    Function DaListaAlunosTurma(pkTurma As Integer, Optional calculaAnoAlunoPelaIdade As Boolean = False) As List(Of DTOAlunoDaTurmaEDisciplina)
        Dim lRetorno As New List(Of DTOAlunoDaTurmaEDisciplina)

        ' All columns are grouped except the enrolment situation, which takes MIN. Enrolment lines
        ' that differ only in TransitaAno or Grau still produce separate rows.
        Dim sqlQuery As String = DB.Select(SubsonicExtensions.Group(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "PK_Matricula"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "Fk_Aluno"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma"), SubsonicExtensions.Min(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, "Fk_SituacaoMatricula"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.DataMatriculaColumn, "DataMatricula"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.AlunoPIEFColumn, "PIEF"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.AlunoComNEEColumn, "NEE"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.Fk_TurmaColumn, "FK_TurmaNaMatricula"), SubsonicExtensions.Group(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, "Fk_Turma"), SubsonicExtensions.Group(DALENSINOBASICO.LinhaMatricula.TransitaAnoColumn, "TransitaAno"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.Fk_NivelColumn, "FK_Nivel"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.CurriculoAlternativoColumn, "CurriculoAlternativo"), SubsonicExtensions.Group(DALENSINOBASICO.Matricula.CeiColumn, "CEI"), SubsonicExtensions.Group(DALENSINOBASICO.LinhaMatricula.GrauColumn, "Grau")).From(DALENSINOBASICO.Matricula.Schema) _
                                  .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                  .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                  .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                  .BuildSqlStatement()
        ' The class filter is in HAVING because OfertaCurricular.Fk_Turma is a grouped column.
        ' Ordering by student and then TransitaAno descending puts the row with the higher
        ' TransitaAno first for each enrolment, and that is the row the loop keeps.
        sqlQuery += " HAVING " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma ORDER BY " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & ", " &
                    DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno & " DESC "

        Dim util As New UtilService()
        Dim CalculoDeAverbamentosAngola As New Angola.CalculoDeAverbamentosAngola
        ' Looked up later with the NivelEnsino.Angola key to decide how Averbar is computed.
        Dim dictNivelTurma As Dictionary(Of NivelEnsino, Boolean) = VerificaAnoTurmaPelaTurma(pkTurma)

        Dim dt As DataTable = Q(2, sqlQuery, SQL.Parameter("pkTurma", pkTurma))

        Dim dictIdentAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(DataTables.Distinct(dt, "Fk_Aluno"))
        ' Situations are loaded once for every distinct situation key in the result. The indexer
        ' below throws if a key is missing.
        Dim dictSituacoes As Dictionary(Of Integer, SituacaoMatricula) = UtilService.HashSituacao(DataTables.Distinct(dt, "Fk_SituacaoMatricula"))
        Dim lMatriculas As New List(Of Integer)()

        ' Used only when the year is derived from the student's age.
        Dim anoTurmaPrincipal = TurmaService.GetAnoLectivoTurma(pkTurma)

        For Each row As DataRow In dt.Rows

            Dim pkAluno As Integer = DataRows.Try(row, "Fk_Aluno", 0)
            Dim pkMatricula As Integer = DataRows.Try(row, "PK_Matricula", 0)

            ' The key is recorded right away, so later rows of the same enrolment, with a lower
            ' TransitaAno, are ignored.
            If lMatriculas.Contains(pkMatricula) Then Continue For

            lMatriculas.Add(pkMatricula)

            Dim identAluno As IdentAluno = dictIdentAlunos(pkAluno)
            ' A null situation defaults to key 1, which must then exist in dictSituacoes.
            Dim pkSituacao As Integer = DataRows.Try(row, "Fk_SituacaoMatricula", 1)
            Dim situacao As SituacaoMatricula = dictSituacoes(pkSituacao)

            Dim numeroTurma As Integer = DataRows.Try(row, "NumeroOrdemTurma", 0)
            Dim pkTurmaMatricula As Integer = DataRows.Try(row, "FK_TurmaNaMatricula", 0)
            ' Same fallback as in the shift listing: a student enrolled in another class takes
            ' Numeracao from MatriculaSecundarioExtra when that row exists.
            If (pkTurma <> pkTurmaMatricula) Then
                Dim matSec = DB.Select().From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteSingle(Of MatriculaSecundarioExtra)
                If (matSec IsNot Nothing) Then
                    numeroTurma = matSec.Numeracao
                End If

            End If

            ' Starts from the stored TransitaAno, which is replaced only for classes at the Angola
            ' level.
            Dim Averbar As Boolean = DataRows.Try(Of Boolean)(row, "TransitaAno", False)

            ' For Angola, Averbar is true only when GetAverbamento at the third moment returns
            ' Transita. Vazio is passed as the default.
            If dictNivelTurma(NivelEnsino.Angola) Then
                Averbar = (CalculoDeAverbamentosAngola.GetAverbamento(pkMatricula, pkTurma, Angola.MomentoAverbamento.terceiro, Angola.AverbAngola.Vazio) = Angola.AverbAngola.Transita)
            End If

            ' Missing dates fall back to 01/01/1900 before formatting. DataSituacao is also passed
            ' as a raw DateTime, which the date-filtering overload compares against.
            Dim dtoAluno As New DTOAlunoDaTurmaEDisciplina(
                pkAluno,
                identAluno.Nome,
                pkMatricula,
                identAluno.NumeroProcesso, numeroTurma,
                pkSituacao, util.TryGetValue(Of String)(situacao.Abreviatura, ""),
                Averbar, 0,
                pkTurma,
                1, "", (New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(), 0,
                DataRows.Try(Of DateTime)(row, "DataMatricula", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(),
                DataRows.Try(Of DateTime)(row, "DataSituacao", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(),
                DataRows.Try(Of Boolean)(row, "PIEF", False),
                DataRows.Try(Of Boolean)(row, "NEE", False),
                0, DataRows.Try(row, "FK_Nivel", 0),
                DataRows.Try(Of Boolean)(row, "CurriculoAlternativo", False),
                DataRows.Try(Of Boolean)(row, "CEI", False),
                0, DataRows.Try(Of DateTime)(row, "DataSituacao", New DateTime(1900, 1, 1)),
                util.TryGetValue(Of String)(situacao.Descricao, ""),
                DataRows.Try(row, "Grau", 0))

            dtoAluno.DataNascimento = identAluno.Nascimento
            ' GetIdAnoPelaIdade runs only on request. Otherwise IdAnoAlunoPelaIdade keeps the
            ' DTO's default.
            If (calculaAnoAlunoPelaIdade) Then
                dtoAluno.IdAnoAlunoPelaIdade = MatriculaService.GetIdAnoPelaIdade(identAluno.Nascimento, anoTurmaPrincipal)
            End If

            lRetorno.Add(dtoAluno)

        Next

        Return lRetorno


    End Function

    ''' <summary>
    ''' Returns the distinct student keys with any line in the class. An empty situacoesAdmitidas
    ''' adds no situation filter, so every situation is included. A Nothing array makes Any() throw.
    ''' </summary>
    Function GetIdsAlunosTurma(pkTurma As Integer, situacoesAdmitidas() As Integer) As List(Of Integer)
        Dim sqlQuery As String = DB.Select("Distinct " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName).From(DALENSINOBASICO.Matricula.Schema) _
                                  .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                  .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                  .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                  .BuildSqlStatement()
        sqlQuery += " WHERE " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma "
        If situacoesAdmitidas.Any() Then
            ' Filters on the enrolment's own situation, not the line's situation. The keys are
            ' concatenated into the SQL by BuildIN.
            sqlQuery += " AND " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IN " & UtilService.BuildIN(situacoesAdmitidas, "")
        End If

        ' Reads the single selected column of the result as integers.
        Return Q(2, sqlQuery, SQL.Parameter("pkTurma", pkTurma)).ColumnAsList(Of Integer)()
    End Function

    ''' <summary>
    ''' Shared lookup of a student's ordering number for a class through MatriculaSecundarioExtra.
    ''' Returns that row's Numeracao, or 1 when no row links the enrolment to the class.
    ''' </summary>
    Shared Function DataOrdemMatriculaTurma(pkTurma As Integer, pkMatricula As Integer) As Integer

        Dim matSec = DB.Select().From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteSingle(Of MatriculaSecundarioExtra)
        If (matSec IsNot Nothing) Then
            Return matSec.Numeracao
        End If

        Return 1
    End Function

End Class
End Namespace
