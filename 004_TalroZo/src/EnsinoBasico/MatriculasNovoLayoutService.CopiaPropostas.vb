' Copies proposed interim grades into the recorded interim grade columns for one of three periods,
' scoped to a class, to a class and subject, or to one enrolment, and offers lookups over a
' student's enrolments. The copy routines choose eight column names by period, splice them into
' one UPDATE … FROM … JOIN statement, and run it on Database2 with the scope key and the user as
' parameters. The lookups use SubSonic query builders and DAL objects to map an enrolment line to
' its enrolment and subject, name the most recent education level, flag passing enrolments and
' find a completion school year. When the enrolment rows give nothing, several lookups fall back
' to habilitação records from ECTService or AlunoService.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace EnsinoBasico
Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' Class-wide copy: every interim grade row whose enrolment line sits in an offer of class
    ''' pkTurma gets its recorded grade overwritten by the proposal for the chosen period, across
    ''' every subject.
    ''' </summary>
    Public Sub CopiaPropostasAvaliacaoParaClassificacoesIntercalares(pkTurma As Integer, periodo As Integer, utilizador As String)
        Dim notaProposta As String = ""
        Dim nota As String = ""
        Dim notapropDesc As String = ""
        Dim notaDesc As String = ""
        Dim notaPropPositiva As String = ""
        Dim notaPositiva As String = ""
        Dim notaPropFantasia As String = ""
        Dim notafantasia As String = ""
        ' Each period maps to eight columns: four proposal sources and four targets (value,
        ' fantasia, description, positiva). For example, periodo = 2 gives SET Nota2P =
        ' NotaProposta2P, Nota2PFantasia = NotaProposta2PFantasia, and so on.
        Select Case periodo
            Case 1
                notaProposta = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1P
                nota = LinhaMatriculaNotasIntercalare.Columns.Nota1P
                notapropDesc = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1PDescricao
                notaDesc = LinhaMatriculaNotasIntercalare.Columns.Nota1PDescricao
                notaPropPositiva = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1PPositiva
                notaPositiva = LinhaMatriculaNotasIntercalare.Columns.Nota1PPositiva
                notaPropFantasia = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1PFantasia
                notafantasia = LinhaMatriculaNotasIntercalare.Columns.Nota1PFantasia
            Case 2
                notaProposta = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2P
                nota = LinhaMatriculaNotasIntercalare.Columns.Nota2P
                notapropDesc = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2PDescricao
                notaDesc = LinhaMatriculaNotasIntercalare.Columns.Nota2PDescricao
                notaPropPositiva = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2PPositiva
                notaPositiva = LinhaMatriculaNotasIntercalare.Columns.Nota2PPositiva
                notaPropFantasia = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2PFantasia
                notafantasia = LinhaMatriculaNotasIntercalare.Columns.Nota2PFantasia
            Case 3
                notaProposta = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3P
                nota = LinhaMatriculaNotasIntercalare.Columns.Nota3P
                notapropDesc = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3PDescricao
                notaDesc = LinhaMatriculaNotasIntercalare.Columns.Nota3PDescricao
                notaPropPositiva = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3PPositiva
                notaPositiva = LinhaMatriculaNotasIntercalare.Columns.Nota3PPositiva
                notaPropFantasia = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3PFantasia
                notafantasia = LinhaMatriculaNotasIntercalare.Columns.Nota3PFantasia
            ' Any period other than 1 to 3, including 0 or negative values, returns without
            ' touching the database.
            Case Else
                Exit Sub
        End Select

        ' Only the column names are concatenated, and they come from the DAL column constants; the
        ' scope and user go in as parameters. The isnull test skips rows whose proposal is null or
        ' an empty string, so existing grades without a proposal are kept. Only enrolment lines
        ' whose Fk_SituacaoMatricula is 1 or 8 are updated. ModifiedOn uses the server clock.
        Dim sqlTexto As String = "UPDATE " & Tables.LinhaMatriculaNotasIntercalare & " SET " & nota & " = " & notaProposta & ", " & notafantasia & " = " & notaPropFantasia & ", " & notaDesc & " = " & notapropDesc & ", " & notaPositiva & " = " & notaPropPositiva & ", " & LinhaMatriculaNotasIntercalare.Columns.ModifiedOn & " = GETDATE(), " & LinhaMatriculaNotasIntercalare.Columns.ModifiedBy & " = @utilizador " &
                               "FROM " & Tables.LinhaMatriculaNotasIntercalare &
                               " JOIN " & Tables.LinhaMatricula & " ON " & LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula &
                               " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
                               " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                               " WHERE isnull(" & notaProposta & ", '') <> '' " &
                               " AND " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma " &
                               " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"

        ' The user name is cut to its first 50 characters before it becomes ModifiedBy. The
        ' statement is run without reading back a row count.
        SQL.X([Shared].BdItem.Database2, sqlTexto, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("utilizador", Left(utilizador, 50)))
    End Sub

    ''' <summary>
    ''' Same copy as the class-wide version, with one extra join to MatrizCurricular so that only
    ''' rows of subject pkdisciplina in class pkTurma change.
    ''' </summary>
    Public Sub CopiaPropostasAvaliacaoParaClassificacoesIntercalaresDaDisciplina(pkTurma As Integer, periodo As Integer, utilizador As String, pkdisciplina As Integer)
        Dim notaProposta As String = ""
        Dim nota As String = ""
        Dim notapropDesc As String = ""
        Dim notaDesc As String = ""
        Dim notaPropPositiva As String = ""
        Dim notaPositiva As String = ""
        Dim notaPropFantasia As String = ""
        Dim notafantasia As String = ""
        Select Case periodo
            Case 1
                notaProposta = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1P
                nota = LinhaMatriculaNotasIntercalare.Columns.Nota1P
                notapropDesc = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1PDescricao
                notaDesc = LinhaMatriculaNotasIntercalare.Columns.Nota1PDescricao
                notaPropPositiva = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1PPositiva
                notaPositiva = LinhaMatriculaNotasIntercalare.Columns.Nota1PPositiva
                notaPropFantasia = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1PFantasia
                notafantasia = LinhaMatriculaNotasIntercalare.Columns.Nota1PFantasia
            Case 2
                notaProposta = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2P
                nota = LinhaMatriculaNotasIntercalare.Columns.Nota2P
                notapropDesc = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2PDescricao
                notaDesc = LinhaMatriculaNotasIntercalare.Columns.Nota2PDescricao
                notaPropPositiva = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2PPositiva
                notaPositiva = LinhaMatriculaNotasIntercalare.Columns.Nota2PPositiva
                notaPropFantasia = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2PFantasia
                notafantasia = LinhaMatriculaNotasIntercalare.Columns.Nota2PFantasia
            Case 3
                notaProposta = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3P
                nota = LinhaMatriculaNotasIntercalare.Columns.Nota3P
                notapropDesc = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3PDescricao
                notaDesc = LinhaMatriculaNotasIntercalare.Columns.Nota3PDescricao
                notaPropPositiva = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3PPositiva
                notaPositiva = LinhaMatriculaNotasIntercalare.Columns.Nota3PPositiva
                notaPropFantasia = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3PFantasia
                notafantasia = LinhaMatriculaNotasIntercalare.Columns.Nota3PFantasia
            Case Else
                Exit Sub
        End Select

        ' The MatrizCurricular join is the only structural difference from the class-wide
        ' statement. It lets the WHERE clause filter on Fk_Disciplina, so rows of other subjects
        ' in the same class are left untouched.
        Dim sqlTexto As String = "UPDATE " & Tables.LinhaMatriculaNotasIntercalare & " SET " & nota & " = " & notaProposta & ", " & notafantasia & " = " & notaPropFantasia & ", " & notaDesc & " = " & notapropDesc & ", " & notaPositiva & " = " & notaPropPositiva & ", " & LinhaMatriculaNotasIntercalare.Columns.ModifiedOn & " = GETDATE(), " & LinhaMatriculaNotasIntercalare.Columns.ModifiedBy & " = @utilizador " &
                               "FROM " & Tables.LinhaMatriculaNotasIntercalare &
                               " JOIN " & Tables.LinhaMatricula & " ON " & LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula &
                               " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
                               " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                               " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular &
                               " WHERE isnull(" & notaProposta & ", '') <> '' " &
                               " AND " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma " &
                               " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkdisciplina " &
                               " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"

        ' Three parameters are sent here: class, subject and the user name truncated to 50
        ' characters.
        SQL.X([Shared].BdItem.Database2, sqlTexto, SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkdisciplina", pkdisciplina), SQL.Parameter("utilizador", Left(utilizador, 50)))
    End Sub

    ''' <summary>
    ''' Per-student copy: scope is one enrolment, so all of its lines, across every subject and
    ''' class offer, get the proposal copied for the period.
    ''' </summary>
    Public Sub CopiaPropostasAvaliacaoParaClassificacoesIntercalaresDoAluno(pkmatricula As Integer, periodo As Integer, utilizador As String)
        Dim notaProposta As String = ""
        Dim nota As String = ""
        Dim notapropDesc As String = ""
        Dim notaDesc As String = ""
        Dim notaPropPositiva As String = ""
        Dim notaPositiva As String = ""
        Dim notaPropFantasia As String = ""
        Dim notafantasia As String = ""
        Select Case periodo
            Case 1
                notaProposta = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1P
                nota = LinhaMatriculaNotasIntercalare.Columns.Nota1P
                notapropDesc = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1PDescricao
                notaDesc = LinhaMatriculaNotasIntercalare.Columns.Nota1PDescricao
                notaPropPositiva = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1PPositiva
                notaPositiva = LinhaMatriculaNotasIntercalare.Columns.Nota1PPositiva
                notaPropFantasia = LinhaMatriculaNotasIntercalare.Columns.NotaProposta1PFantasia
                notafantasia = LinhaMatriculaNotasIntercalare.Columns.Nota1PFantasia
            Case 2
                notaProposta = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2P
                nota = LinhaMatriculaNotasIntercalare.Columns.Nota2P
                notapropDesc = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2PDescricao
                notaDesc = LinhaMatriculaNotasIntercalare.Columns.Nota2PDescricao
                notaPropPositiva = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2PPositiva
                notaPositiva = LinhaMatriculaNotasIntercalare.Columns.Nota2PPositiva
                notaPropFantasia = LinhaMatriculaNotasIntercalare.Columns.NotaProposta2PFantasia
                notafantasia = LinhaMatriculaNotasIntercalare.Columns.Nota2PFantasia
            Case 3
                notaProposta = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3P
                nota = LinhaMatriculaNotasIntercalare.Columns.Nota3P
                notapropDesc = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3PDescricao
                notaDesc = LinhaMatriculaNotasIntercalare.Columns.Nota3PDescricao
                notaPropPositiva = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3PPositiva
                notaPositiva = LinhaMatriculaNotasIntercalare.Columns.Nota3PPositiva
                notaPropFantasia = LinhaMatriculaNotasIntercalare.Columns.NotaProposta3PFantasia
                notafantasia = LinhaMatriculaNotasIntercalare.Columns.Nota3PFantasia
            Case Else
                Exit Sub
        End Select

        ' The OfertaTurno and OfertaCurricular joins stay although nothing here filters on them.
        ' As inner joins they still drop lines that lack a matching offer. Filtering is by
        ' LinhaMatricula.Fk_Matricula instead of class.
        Dim sqlTexto As String = "UPDATE " & Tables.LinhaMatriculaNotasIntercalare & " SET " & nota & " = " & notaProposta & ", " & notafantasia & " = " & notaPropFantasia & ", " & notaDesc & " = " & notapropDesc & ", " & notaPositiva & " = " & notaPropPositiva & ", " & LinhaMatriculaNotasIntercalare.Columns.ModifiedOn & " = GETDATE(), " & LinhaMatriculaNotasIntercalare.Columns.ModifiedBy & " = @utilizador " &
                               "FROM " & Tables.LinhaMatriculaNotasIntercalare &
                               " JOIN " & Tables.LinhaMatricula & " ON " & LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula &
                               " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
                               " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                               " WHERE isnull(" & notaProposta & ", '') <> '' " &
                               " AND " & LinhaMatricula.Columns.Fk_Matricula & " = @pkmatricula " &
                               " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"
        ' Only the enrolment key and the truncated user name are bound.
        SQL.X([Shared].BdItem.Database2, sqlTexto, SQL.Parameter("pkmatricula", pkmatricula), SQL.Parameter("utilizador", Left(utilizador, 50)))
    End Sub

    ''' <summary>
    ''' Resolves one enrolment line, through its shift offer, curricular offer and matrix, to the
    ''' enrolment key and the subject key.
    ''' </summary>
    Public Function DaPKDisciplinaEMatricula(pkLinhaMatricula As Integer) As List(Of Integer)
        Dim dt = DB.Select(MatrizCurricular.Columns.Fk_Disciplina, LinhaMatricula.Columns.Fk_Matricula) _
            .From(LinhaMatricula.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(pkLinhaMatricula) _
            .ExecuteDataSet.Tables(0)


        ' The list always has two slots, and callers read them by position: index 0 is the
        ' enrolment and index 1 is the subject, the reverse of the method name's order.
        Dim pks As List(Of Integer) = {0, 0}.ToList


        ' With no matching line (for example a key that does not exist), the caller gets {0, 0}
        ' instead of an error.
        If dt.Rows.Count = 0 Then
            Return pks
        End If

        Dim linha As DataRow = dt.Rows(0)
        ' Only the first row is read. DataRows.Try is given 0 as the default for each column,
        ' which covers a column that is missing or null.
        pks(0) = DataRows.Try(linha, LinhaMatricula.Columns.Fk_Matricula, 0)
        pks(1) = DataRows.Try(linha, MatrizCurricular.Columns.Fk_Disciplina, 0)

        Return pks
    End Function

    ''' <summary>
    ''' Builds enrolment key → habilitação with one ECTService call per key. A key listed twice is
    ''' fetched twice, and the later result overwrites the earlier one instead of raising a
    ''' duplicate-key error.
    ''' </summary>
    Friend Function DaHabiticacoesMatriculas(pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of Integer, Habilitacao)
        Dim dic As Dictionary(Of Integer, Habilitacao) = New Dictionary(Of Integer, Habilitacao)
        For Each pkMatricula As Integer In pksMatriculas
            dic(pkMatricula) = ECTService.GetHabilitacao(pkMatricula)
        Next
        Return dic
    End Function

    ''' <summary>
    ''' Passing 0 as anoLetivo means no school-year filter, per the overload's own parameter note.
    ''' </summary>
    Public Function DaUltimoNomeNivelEnsinoDoAluno(pkAluno As Integer, transitado As Boolean) As String
        Return DaUltimoNomeNivelEnsinoDoAluno(pkAluno, transitado, 0)
    End Function

    ''' <summary>
    ''' o nome do ultimo nivel de ensino frequentado
    ''' </summary>
    ''' <param name="pkAluno"></param>
    ''' <param name="transitado">so vai transitados</param>
    ''' <param name="anoLetivo">se maior que ZERO procura apenas nessa anoLetivo</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DaUltimoNomeNivelEnsinoDoAluno(pkAluno As Integer, transitado As Boolean, anoLetivo As Integer) As String

        ' The join to LinhaMatricula yields one row per enrolment line, so the same Fk_Ano may
        ' repeat. That is harmless because only the first cell is read. Only enrolments whose
        ' situation is 1 or 6 count.
        Dim q = DB _
           .Select(Turma.Columns.Fk_Ano) _
           .From(Matricula.Schema) _
           .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
           .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
           .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
           .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6)

        ' TransitaAno <> 0 keeps only lines marked as passing the year, so a null TransitaAno is
        ' excluded as well.
        If transitado Then
            q.And(LinhaMatricula.Columns.TransitaAno).IsNotEqualTo(0)
        End If

        If anoLetivo > 0 Then
            q.And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)
        End If

        ' Descending school year makes the first row the most recent one. This ordering is what
        ' "último" relies on.
        q.OrderDesc(Turma.Columns.AnoLectivo)

        Using dt = q.ExecuteDataSet.Tables(0)

            ' FirstCell is given 0 as its fallback for an empty result, and the year key is then
            ' turned into its education level's designation.
            Dim nomeNivel = DaNomeNivelEnsinoPeloAno(DataTables.FirstCell(Of Integer)(dt, 0))
            ' An empty designation switches to the student's habilitações, using the last
            ' education level key that AlunoService finds there.
            If nomeNivel = "" Then
                Dim pksns = (New AlunoService).GetUltimoPKNivelNasHabilitacoes(pkAluno)
                nomeNivel = (New DALMisi.NivelEnsino(pksns)).Designacao
            End If
            Return nomeNivel
        End Using

    End Function

    ''' <summary>
    ''' Two lookups: the school-year record gives Fk_NivelEnsino, and that level record supplies
    ''' Designacao.
    ''' </summary>
    Public Function DaNomeNivelEnsinoPeloAno(pkAno As Integer) As String
        Dim ano As New DALIdent.NomeAnoEscolar(pkAno)
        Dim nivelEnsino As New DALMisi.NivelEnsino(ano.Fk_NivelEnsino)
        Return nivelEnsino.Designacao
    End Function

    Public Function DaEstadoTransitaPelasMatriculas(pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of Integer, Boolean)

        ' Grouping by both enrolment and TransitaAno returns the distinct (enrolment, flag) pairs.
        ' An enrolment whose lines disagree therefore appears in more than one row.
        Dim dt = DB.Select(New SubSonic.Aggregate(LinhaMatricula.Fk_MatriculaColumn, "Fk_Matricula", AggregateFunction.GroupBy), New SubSonic.Aggregate(LinhaMatricula.TransitaAnoColumn, "TransitaAno", AggregateFunction.GroupBy)) _
            .From(LinhaMatricula.Schema) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).In(pksMatriculas) _
            .ExecuteDataSet.Tables(0)

        Dim dic As Dictionary(Of Integer, Boolean) = New Dictionary(Of Integer, Boolean)

        ' Every requested key gets an entry, even one with no lines in the table, and that entry
        ' is False.
        For Each pk In pksMatriculas
            ' The DataTable filter treats a null flag as False, so an enrolment is True as soon as
            ' any one of its lines is marked as passing. For example, rows (7, False) and (7,
            ' True) give 7 → True.
            If dt.Select("Fk_Matricula = " & pk & " AND ISNULL(TransitaAno, False) = True").Length > 0 Then
                dic(pk) = True
            Else
                dic(pk) = False
            End If
        Next

        Return dic

    End Function

    ''' <summary>
    ''' Returns (school year, found-via-habilitação). True means the year came from a completed
    ''' habilitação of a matching enrolment. False means it came from the Fk_Ano 13 query or the
    ''' 3rd-cycle habilitação, and a key of 0 means neither produced a year.
    ''' </summary>
    Public Function VerificaQuandoAlunoTerminou3CicloOuCEF(pkAluno As Integer) As KeyValuePair(Of Integer, Boolean)

        ' Loads every enrolment of the student, whatever its situation, before filtering in
        ' memory.
        Dim cols = New MatriculaCollection().Where(Matricula.Columns.Fk_Aluno, pkAluno).Load

        Dim pksAnosVerificar As List(Of Integer) = ({19, 20, 22, 23}).ToList() 'sao os anos quando um aluno está a estudar nestes anos, então significa que está a frequentar o 3o. ciclo de ensino basico
        ' Filters on Fk_Nivel of the enrolment, not on the class year.
        Dim res0 = cols.Where(Function(x) pksAnosVerificar.Contains(x.Fk_Nivel))

        If res0.Count() > 0 Then
            ' Fetches one habilitação per matching enrolment via DaHabiticacoesMatriculas.
            Dim dic = DaHabiticacoesMatriculas(res0.Select(Function(x) x.Pk_Matricula))
            ' A habilitação counts as finished only when DataConclusao passes IsDate, so a null or
            ' unparsable value is skipped.
            Dim lst = dic.Where(Function(x) IsDate(x.Value.DataConclusao))
            If lst.Any() Then
                ' The first finished entry in dictionary enumeration is used, and its enrolment's
                ' class supplies the school year returned with True.
                Dim pkturma As Integer = res0.FirstOrDefault(Function(x) x.Pk_Matricula = lst.First().Key).Fk_Turma
                Dim ano = New Turma(pkturma).AnoLectivo
                Return New KeyValuePair(Of Integer, Boolean)(ano, True)
            End If
        End If


        ' Fallback: the earliest school year with a class whose Fk_Ano is 13, a situation of 1 or
        ' 6, and a line with TransitaAno = 1. Min picks the first such year if several exist.
        Dim q = DB _
            .Select(New SubSonic.Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.Min)) _
            .From(Matricula.Schema) _
            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
            .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6) _
            .And(Turma.Columns.Fk_Ano).IsEqualTo(13) _
            .And(LinhaMatricula.Columns.TransitaAno).IsEqualTo(1)

        ' FirstCell is given 0 as its fallback, and a result of 0 is what triggers the next
        ' fallback.
        Dim res = DataTables.FirstCell(Of Integer)(q.ExecuteDataSet.Tables(0), 0)
        If res = 0 Then
            Dim u = New UtilService()
            Dim habil3ciclo = New AlunoService().DaHabilitacoesAluno3Ciclo(pkAluno)
            If Not habil3ciclo Is Nothing Then
                Dim anoletivo = u.CInteger(habil3ciclo.AnoLectivo9_Ano)
                ' The 9th-year school year from the 3rd-cycle habilitação is used only when
                ' Data_Diploma is a date and the year converts to a positive integer. Otherwise
                ' res stays 0.
                If u.EData(habil3ciclo.Data_Diploma) AndAlso anoletivo > 0 Then
                    res = anoletivo
                End If
            End If
        End If

        ' Both fallback paths return False. A caller can tell "not found" only from a key of 0.
        Return New KeyValuePair(Of Integer, Boolean)(res, False)
    End Function

End Class
End Namespace
