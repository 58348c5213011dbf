' Reads and writes a student's per-term grades in a class in two parallel shapes: modules, stored
' in LinhaMatriculaModulo and LinhaMatriculaNotasModulo, and subjects, stored in LinhaMatricula,
' LinhaMatriculaNota and AdicaoCurriculoAluno. Each read method builds a SQL join from the
' generated DALENSINOBASICO names and runs it through SQL.Q with the student and class bound as
' parameters. It then turns situation ids into descriptions with one HashSituacao lookup and maps
' each row to a DTOUnidadesCurricularesAlunoComNotas. Each write method turns a list of
' DTOAlunosComNotas into grade records keyed by enrolment line and stores them with one BatchSave.
Imports InovarDal
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports TalroZo.DALDTOs

Namespace InovarProfij
''' <summary>
''' Holds no fields, so calls share no state; each method creates its own helper services and
''' collections.
''' </summary>
Public Class ClassificacoesService

#Region "Modulos"

    ''' <summary>
    ''' Returns one entry per module enrolment line of the student in the class, in MC.Ordem order.
    ''' Module lines with no grade record still appear, with empty grades.
    ''' </summary>
    Public Function DaListaModulosAlunoTurmaComNotas(pkTurma As Integer, pkAluno As Integer, soMatriculado As Boolean) As List(Of DTOUnidadesCurricularesAlunoComNotas)
        Dim res = New List(Of DTOUnidadesCurricularesAlunoComNotas)

        Dim s As New ProfessorService
        ' Map keyed by module key, used below to get the Ufcd text for each row's Fk_Modulo.
        Dim dicUfcd = s.DaHashModulosDoCursoPelaTurma(pkTurma)

        ' This one string is used in both SELECT and GROUP BY, so the two lists always match; a
        ' column added here is grouped automatically.
        Dim columnsUC = String.Join(", ",
                                {
                                 DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Pk_LinhaMatriculaNotaModulo, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Fk_Alinea1Periodo, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota1P, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Fk_Alinea2Periodo, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota2P, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Fk_Alinea3Periodo, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota3P, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota1PDescricao, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota2PDescricao, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota3PDescricao, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota1PPositiva, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota2PPositiva, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota3PPositiva, DALENSINOBASICO.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo, "MC." & DALENSINOBASICO.MatrizModular.Columns.Ordem, DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula
                                 })


        ' The LEFT OUTER JOIN keeps module lines that have no LinhaMatriculaNotasModulo row, whose
        ' grade columns then come back NULL. The inner join to DistribuicaoModular drops modules
        ' with no distribution row and can repeat a row once per distribution row.
        Dim sqlQuery = "SELECT " & columnsUC &
            " FROM " & DALENSINOBASICO.Tables.MatrizModular & " MC " &
            " INNER JOIN " & DALENSINOBASICO.Tables.OfertaModular & " ON " &
            DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular & " = " & DALENSINOBASICO.OfertaModular.Columns.Fk_MatrizModular &
            " INNER JOIN " & DALENSINOBASICO.Tables.OfertaTurnoModulo & " ON " &
            DALENSINOBASICO.OfertaModular.Columns.Pk_OfertaModular & " = " & DALENSINOBASICO.OfertaTurnoModulo.Columns.Fk_OfertaModular &
            " INNER JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaModulo & " ON " &
            DALENSINOBASICO.OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " = " & DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_OfertaTurnoModulo &
            " LEFT OUTER JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaNotasModulo & " ON " &
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " = " & DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Fk_LinhaMatriculaModulo &
            " INNER JOIN " & DALENSINOBASICO.Tables.Matricula & " M ON " &
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_Matricula & " = " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula &
            " INNER JOIN " & DALENSINOBASICO.Tables.DistribuicaoModular & " DC ON " &
            DALENSINOBASICO.MatrizModular.Columns.Pk_MatrizModular & " = DC." & DALENSINOBASICO.DistribuicaoModular.Columns.Fk_MatrizModular &
            " WHERE (" & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " = @pkAluno) AND (M." & DALENSINOBASICO.OfertaModular.Columns.Fk_Turma & " = @pkTurma)"

        ' Without soMatriculado every line is returned whatever its situation or the enrolment's
        ' situation.
        If soMatriculado Then
            ' Both conditions must hold: the line situation must be 1 or 8 and the enrolment
            ' situation 1 or 6.
            sqlQuery &= " AND " & DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula & " IN (1, 8) AND " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6)"
        End If

        ' Grouping on every selected column acts as DISTINCT. A module with two
        ' DistribuicaoModular rows gives two identical rows before grouping and one after.
        sqlQuery &= " GROUP BY " & columnsUC & " ORDER BY MC." & DALENSINOBASICO.MatrizModular.Columns.Ordem

        Dim u As New GLOBAL_.UtilService

        ' Student and class are bound as parameters; only generated table and column names are
        ' concatenated into the text.
        Dim dtMod = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkAluno", pkAluno), SQL.Parameter("pkTurma", pkTurma))
        ' Situation ids are gathered first so all descriptions come from one HashSituacao call
        ' rather than one lookup per row.
        Dim listaSituacoes = Extensions.Data.DataTables.Distinct(Of Integer)(dtMod, DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula)
        Dim dicSituacoes = EnsinoBasico.UtilService.HashSituacao(listaSituacoes.ToList())

        For Each dr As DataRow In dtMod.Rows


            ' A NULL situation falls back to 0, which gets a description only if the dictionary
            ' holds key 0; otherwise the description stays empty.
            Dim situacao = u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula), 0)
            Dim descricao = ""
            If dicSituacoes.ContainsKey(situacao) Then
                descricao = dicSituacoes(situacao).Descricao
            End If

            ' The empty-string default covers rows with no grade record, where the left join
            ' leaves these columns NULL.
            Dim nota1p = Extensions.Data.DataRows.Try(Of String)(dr, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota1PDescricao, "")
            Dim nota2p = Extensions.Data.DataRows.Try(Of String)(dr, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota2PDescricao, "")
            Dim nota3p = Extensions.Data.DataRows.Try(Of String)(dr, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota3PDescricao, "")


            ' Defaults to False for the same NULL case, so a missing grade never counts as
            ' positive.
            Dim nota1p_positiva = Extensions.Data.DataRows.Try(Of Boolean)(dr, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota1PPositiva, False)
            Dim nota2p_positiva = Extensions.Data.DataRows.Try(Of Boolean)(dr, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota2PPositiva, False)
            Dim nota3p_positiva = Extensions.Data.DataRows.Try(Of Boolean)(dr, DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Nota3PPositiva, False)


            ' Here the third argument is the situation again, where subject rows pass the
            ' assessment type. The three grade arguments get the description text, which is then
            ' passed again as the descriptions. The flags False, True set module rows apart from
            ' curriculum subjects (False, False) and added subjects (True, False).
            Dim uc = New DTOUnidadesCurricularesAlunoComNotas(dr(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo), dicUfcd(dr(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo)).Ufcd,
                                                              u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula), 0),
                                                              nota1p, u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Fk_Alinea1Periodo), 0),
                                                              nota2p, u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Fk_Alinea2Periodo), 0),
                                                              nota3p, u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Fk_Alinea3Periodo), 0),
                                                              u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Pk_LinhaMatriculaNotaModulo), 0), u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo), 0), situacao, descricao, False, True, nota1p, nota2p, nota3p, nota1p_positiva, nota2p_positiva, nota3p_positiva)
            res.Add(uc)
        Next

        ' The list keeps the SQL order, so callers get modules in MC.Ordem order.
        Return res
    End Function

#End Region

#Region "Disciplinas"

    ''' <summary>
    ''' Lists the student's subjects in the class with their three term grades and status, ordered
    ''' by MC.Ordem. Same filter and grouping rules as the module listing. The subjects added to
    ''' the student's curriculum follow, with no status filter.
    ''' </summary>
    Public Function DaListaDisciplinasAlunoTurmaComNotas(pkTurma As Integer, pkAluno As Integer, soMatriculado As Boolean) As List(Of DTOUnidadesCurricularesAlunoComNotas)
        Dim res = New List(Of DTOUnidadesCurricularesAlunoComNotas)

        ' Same rule as the module list: SELECT and GROUP BY share this string. Because
        ' DC.Fk_TipoAvaliacao is in it, a subject whose distribution rows carry two different
        ' assessment types gives two rows, one per type.
        Dim columnsDisc = String.Join(", ",
                                {
                                 DALENSINOBASICO.Disciplina.Columns.NomeExtenso, DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P, DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P, DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P, DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo, DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, "MC." & DALENSINOBASICO.MatrizCurricular.Columns.Ordem, DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PDescricao, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PPositiva, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PDescricao, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PPositiva, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PDescricao, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PPositiva})

        ' Same join pattern as the modules, through the curricular tables. The LEFT JOIN keeps
        ' enrolment lines without a LinhaMatriculaNota row.
        Dim sqlQuery = "SELECT " & columnsDisc & " FROM " & DALENSINOBASICO.Tables.Disciplina & " INNER JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " MC ON " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " = " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " INNER JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " INNER JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " INNER JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " LEFT JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaNota & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " INNER JOIN " & DALENSINOBASICO.Tables.Matricula & " M ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " INNER JOIN " & DALENSINOBASICO.Tables.DistribuicaoCurricular & " DC ON " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = DC." & DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " WHERE (" & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " = @pkAluno) AND (M." & DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " = @pkTurma)"

        ' The filter applies to the curricular query only; rows from AdicaoCurriculoAluno are
        ' never filtered by situation.
        If soMatriculado Then
            sqlQuery &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8) AND " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6)"
        End If

        ' Grouping collapses the repeats from the DistribuicaoCurricular join, as in the module
        ' query.
        sqlQuery &= " GROUP BY " & columnsDisc & " ORDER BY MC." & DALENSINOBASICO.MatrizCurricular.Columns.Ordem

        Dim u As New GLOBAL_.UtilService

        Dim dtCurricular = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkAluno", pkAluno), SQL.Parameter("pkTurma", pkTurma))

        'AdicaoCurriculoAluno

        sqlQuery = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeExtenso, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Tables.AdicaoCurriculoAluno & ".*").From(DALENSINOBASICO.Disciplina.Schema).InnerJoin(DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_MatriculaColumn).BuildSqlStatement & " WHERE " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " = @pkAluno AND " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma"

        ' The second query returns subject name and key plus every AdicaoCurriculoAluno column.
        ' Its WHERE clause is appended to the built statement and binds the same two parameters.
        Dim dtAc = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkAluno", pkAluno), SQL.Parameter("pkTurma", pkTurma))

        ' Ids from both tables are merged so one dictionary serves both loops; an id found in both
        ' tables appears twice in the list passed on.
        Dim listaSituacoes = Extensions.Data.DataTables.Distinct(dtCurricular, DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).Concat(Extensions.Data.DataTables.Distinct(dtAc, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula))
        Dim dicSituacoes = EnsinoBasico.UtilService.HashSituacao(listaSituacoes.ToList())

        For Each dr As DataRow In dtCurricular.Rows

            ' Unlike the module list, the grade slots get the Nota columns themselves and the
            ' description columns are read separately below.
            Dim nota1p = Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P)
            Dim nota2p = Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P)
            Dim nota3p = Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P)

            ' NULL falls back to 0, as in the module list.
            Dim situacao = u.TryGetValue(dr(DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula), 0)
            Dim descricao = ""
            If dicSituacoes.ContainsKey(situacao) Then
                descricao = dicSituacoes(situacao).Descricao
            End If

            ' The third argument is the assessment type from DistribuicaoCurricular, 0 when NULL.
            ' The keys passed are the grade record, 0 when there is none, then the enrolment line.
            Dim uc = New DTOUnidadesCurricularesAlunoComNotas(dr(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina), dr(DALENSINOBASICO.Disciplina.Columns.NomeExtenso),
                                                              u.TryGetValue(dr(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao), 0),
                                                              nota1p, u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo), 0),
                                                              nota2p, u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo), 0),
                                                              nota3p, u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo), 0),
                                                              u.TryGetValue(dr(DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota), 0), u.TryGetValue(dr(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula), 0), situacao, descricao,
                                                              False, False,
                                                              Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PDescricao),
                                                              Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PDescricao),
                                                              Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PDescricao),
                                                              Extensions.Data.DataRows.Try(Of Boolean)(dr, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PPositiva, False),
                                                              Extensions.Data.DataRows.Try(Of Boolean)(dr, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PPositiva, False),
                                                              Extensions.Data.DataRows.Try(Of Boolean)(dr, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PPositiva, False)
                                                              )
            res.Add(uc)
        Next

        ' Subjects added to the student's curriculum follow, flagged True. They carry the
        ' AdicaoCurriculoAluno key where the others carry the grade-line key, and 0 as the
        ' enrolment-line key.
        For Each dr As DataRow In dtAc.Rows

            ' Looks up the same shared dictionary built from both tables.
            Dim situacao = u.TryGetValue(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula), 0)
            Dim descricao = ""
            If dicSituacoes.ContainsKey(situacao) Then
                descricao = dicSituacoes(situacao).Descricao
            End If

            ' The assessment type, grades and term items come from the AdicaoCurriculoAluno row
            ' itself, not from a distribution row.
            res.Add(New DTOUnidadesCurricularesAlunoComNotas(dr(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina), dr(DALENSINOBASICO.Disciplina.Columns.NomeExtenso),
                                                             u.TryGetValue(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_TipoAvaliacao), 0),
                                                             Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1P), u.TryGetValue(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo), 0),
                                                             Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2P), u.TryGetValue(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo), 0),
                                                             Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3P), u.TryGetValue(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo), 0),
                                                             u.TryGetValue(dr(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno), 0), 0, situacao, descricao,
                                                             True, False,
                                                             Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PDescricao),
                                                             Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PDescricao),
                                                             Extensions.Data.DataRows.Try(dr, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PDescricao),
                                                             Extensions.Data.DataRows.Try(Of Boolean)(dr, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota1PPositiva, False),
                                                             Extensions.Data.DataRows.Try(Of Boolean)(dr, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota2PPositiva, False),
                                                             Extensions.Data.DataRows.Try(Of Boolean)(dr, DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Nota3PPositiva, False)))
        Next

        ' Curriculum subjects come first in MC.Ordem order, followed by added subjects in the
        ' order the second query returned them.
        Return res
    End Function

#End Region

#Region "Classificações"
    ''' <summary>
    ''' Upserts one LinhaMatriculaNota per DTO, each tied to the enrolment line in
    ''' PK_LinhaMatricula. Nothing is written until the single BatchSave at the end.
    ''' </summary>
    Public Sub GravaRegistoNotaAlunoLinhaMatricula(notas As List(Of DTOAlunosComNotas))

        Dim colNotas = New DALENSINOBASICO.LinhaMatriculaNotaCollection

        For Each nota As DTOAlunosComNotas In notas
            ' Builds the record from the foreign-key column and value, so it starts from the
            ' existing grade record for that enrolment line when there is one.
            Dim n = New DALENSINOBASICO.LinhaMatriculaNota(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_LinhaMatricula, nota.PK_LinhaMatricula)
            ' Setting the key again makes sure a record not found by the lookup is still tied to
            ' the enrolment line when saved.
            n.Fk_LinhaMatricula = nota.PK_LinhaMatricula

            ' Only a non-empty numeric value is stored, as both the grade and its description.
            If nota.Nota1P <> "" AndAlso IsNumeric(nota.Nota1P) Then
                n.Nota1P = nota.Nota1P
                n.Nota1PDescricao = nota.Nota1P
                ' A grade counts as positive above 9: "10" gives True and "9" gives False.
                n.Nota1PPositiva = CInt(nota.Nota1P) > 9
            Else
                ' Empty or non-numeric input clears grade, description and flag, overwriting any
                ' value already stored for that term.
                n.Nota1P = ""
                n.Nota1PDescricao = ""
                n.Nota1PPositiva = False
            End If
            ' Second term, same rule as the first.
            If nota.Nota2P <> "" AndAlso IsNumeric(nota.Nota2P) Then
                n.Nota2P = nota.Nota2P
                n.Nota2PDescricao = nota.Nota2P
                n.Nota2PPositiva = CInt(nota.Nota2P) > 9
            Else
                n.Nota2P = ""
                n.Nota2PDescricao = ""
                n.Nota2PPositiva = False
            End If
            ' Third term, same rule.
            If nota.Nota3P <> "" AndAlso IsNumeric(nota.Nota3P) Then
                n.Nota3P = nota.Nota3P
                n.Nota3PDescricao = nota.Nota3P
                n.Nota3PPositiva = CInt(nota.Nota3P) > 9
            Else
                n.Nota3P = ""
                n.Nota3PDescricao = ""
                n.Nota3PPositiva = False
            End If
            ' The term items are copied as given, whether or not the matching grade was valid.
            n.Fk_Alinea1Periodo = nota.FK_Alinea1P
            n.Fk_Alinea2Periodo = nota.FK_Alinea2P
            n.Fk_Alinea3Periodo = nota.FK_Alinea3P

            colNotas.Add(n)
        Next
        ' Saves every collected record in one batch; an empty input list saves nothing.
        colNotas.BatchSave()
    End Sub

    ''' <summary>
    ''' Same logic as the subject version, but writes LinhaMatriculaNotasModulo records tied to
    ''' module enrolment lines.
    ''' </summary>
    Public Sub GravaRegistoNotaAlunoLinhaMatriculaModulo(notas As List(Of DTOAlunosComNotas))

        Dim colNotas = New DALENSINOBASICO.LinhaMatriculaNotasModuloCollection

        For Each nota As DTOAlunosComNotas In notas
            ' Here PK_LinhaMatricula on the DTO must hold the module enrolment line key, since it
            ' is matched against Fk_LinhaMatriculaModulo.
            Dim n = New DALENSINOBASICO.LinhaMatriculaNotasModulo(DALENSINOBASICO.LinhaMatriculaNotasModulo.Columns.Fk_LinhaMatriculaModulo, nota.PK_LinhaMatricula)
            ' Needed for the same reason as in the subject version, so a new record keeps its
            ' module line key.
            n.Fk_LinhaMatriculaModulo = nota.PK_LinhaMatricula

            ' Same validation and positive-above-9 rule as the subject grades.
            If nota.Nota1P <> "" AndAlso IsNumeric(nota.Nota1P) Then
                n.Nota1P = nota.Nota1P
                n.Nota1PDescricao = nota.Nota1P
                n.Nota1PPositiva = CInt(nota.Nota1P) > 9
            Else
                n.Nota1P = ""
                n.Nota1PDescricao = ""
                n.Nota1PPositiva = False
            End If
            If nota.Nota2P <> "" AndAlso IsNumeric(nota.Nota2P) Then
                n.Nota2P = nota.Nota2P
                n.Nota2PDescricao = nota.Nota2P
                n.Nota2PPositiva = CInt(nota.Nota2P) > 9
            Else
                n.Nota2P = ""
                n.Nota2PDescricao = ""
                n.Nota2PPositiva = False
            End If
            If nota.Nota3P <> "" AndAlso IsNumeric(nota.Nota3P) Then
                n.Nota3P = nota.Nota3P
                n.Nota3PDescricao = nota.Nota3P
                n.Nota3PPositiva = CInt(nota.Nota3P) > 9
            Else
                n.Nota3P = ""
                n.Nota3PDescricao = ""
                n.Nota3PPositiva = False
            End If
            ' Term items are copied unchanged, as in the subject version.
            n.Fk_Alinea1Periodo = nota.FK_Alinea1P
            n.Fk_Alinea2Periodo = nota.FK_Alinea2P
            n.Fk_Alinea3Periodo = nota.FK_Alinea3P

            colNotas.Add(n)
        Next
        ' One batch save covers every module grade record in the list.
        colNotas.BatchSave()
    End Sub
#End Region

End Class
End Namespace
