' Reads enrolment data for the basic-education database through SubSonic query builders and one
' hand-built SQL string, and returns ids, ages and lookup dictionaries. The disciplines query
' binds its filters as named parameters through MilaLia.Core.SQL.Q; the other queries run through
' DB.Select chains. The two age methods share private helpers that fetch the birth date and the
' earliest enrolment date as strings, which are then parsed again before the month count. The
' methods keep no shared state between calls, so they can be called in any order.
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.SubSonicHelper

Namespace CadernetaDoAluno
''' <summary>
''' Stateless service: each method opens its own query, so an instance can be reused freely.
''' </summary>
Public Class MatriculasService

    ''' <summary>
    '''  Returns a Dictionary with:
    ''' Key = idNivelDeEnsino
    ''' Value = List of DtoDisciplinsdoCurso
    ''' </summary>
    ''' <param name="idNivelDeEnsino">Id Nível de Ensino</param>
    ''' <returns>(Dictionary) Chave=idNivelDeEnsino, Value=ListaDeDisciplinas </returns>
    Public Function DaListaDisciplinasDoNivelDeEnsino(idNivelDeEnsino As Integer,
                                                      anoLectivo As Integer) As Dictionary(Of Integer, List(Of TalroZo.DALDTOs.DtoDisciplinasDoCurso))
        Dim lstDisciplinas As New List(Of TalroZo.DALDTOs.DtoDisciplinasDoCurso)
        Dim dicCursoLstDisciplinas As New Dictionary(Of Integer, List(Of TalroZo.DALDTOs.DtoDisciplinasDoCurso))
        ' The WHERE keeps courses of the level where CursoOficial is 0, the start year is not
        ' after anoLectivo, and the end year is either 0 (open-ended) or not before anoLectivo,
        ' with only active disciplines. GROUP BY removes a discipline repeated across several
        ' matching courses with the same Ordem; if its Ordem differs between courses, it appears
        ' once per Ordem.
        Dim sql As String = GalmelioDal.DALENSINOBASICO.DB.Select(
            GalmelioDal.DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina",
            GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " AS NomeExtenso",
            GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem & " AS Ordem") _
            .From(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Schema) _
            .InnerJoin(GalmelioDal.DALENSINOBASICO.Curso.Pk_CursoColumn, GalmelioDal.DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn) _
            .InnerJoin(GalmelioDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, GalmelioDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
            .BuildSqlStatement() &
            " WHERE " & GalmelioDal.DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino & " = @idNivelDeEnsino " &
            " AND " & GalmelioDal.DALENSINOBASICO.Curso.Columns.CursoOficial & " = 0 " &
            " AND " & GalmelioDal.DALENSINOBASICO.Curso.Columns.AnoLectivoInicio & "< = @anoLectivo " &
            " AND (" & GalmelioDal.DALENSINOBASICO.Curso.Columns.AnoLectivoFim & " =  0 OR " & GalmelioDal.DALENSINOBASICO.Curso.Columns.AnoLectivoFim & "  > = @anoLectivo)" &
            " AND " & GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.DisciplinaActiva & " =  1 " &
            " GROUP BY " & GalmelioDal.DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " , " & GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " , " & GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem &
            " ORDER BY " & GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem

        Dim _utilService As New GLOBAL_.UtilService
        ' The two values are sent as parameters that match @idNivelDeEnsino and @anoLectivo in the
        ' SQL text.
        Dim dt As DataTable =
            MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sql,
                  MilaLia.Core.SQL.Parameter("idNivelDeEnsino", idNivelDeEnsino),
                  MilaLia.Core.SQL.Parameter("anoLectivo", anoLectivo))

        ' Rows arrive sorted by Ordem, so the list keeps the curricular order.
        For Each row As DataRow In dt.Rows

            ' Missing id or order values fall back to 0 through the Try defaults.
            Dim dto As New TalroZo.DALDTOs.DtoDisciplinasDoCurso(
                row.Try("Pk_Disciplina", 0),
                row.Try("NomeExtenso"),
                row.Try("Ordem", 0), True)
            lstDisciplinas.Add(dto)

        Next
        ' The dictionary always holds exactly one key, the requested level, even when no rows were
        ' found and the list is empty.
        dicCursoLstDisciplinas.Add(idNivelDeEnsino, lstDisciplinas)

        Return dicCursoLstDisciplinas
    End Function

    ''' <summary>
    ''' Returns the enrolment date of the student's earliest school year as a string, or an empty
    ''' string when the student has no enrolment.
    ''' </summary>
    Private Function GetDateOfTheFirstMatriculaByAluno(idAluno As Integer) As String


        ' Ordering by the class's AnoLectivo, not by the enrolment date itself, decides which row
        ' counts as first.
        Dim dt = GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.Matricula.Columns.DataMatricula) _
                 .From(GalmelioDal.DALENSINOBASICO.Matricula.Schema) _
                 .InnerJoin(GalmelioDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, GalmelioDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                 .Where(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                 .OrderAsc(GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo) _
                 .ExecuteDataSet.Tables(0)

        Dim dataPrimeiraMatricula As String = ""
        ' Any non-zero row count converts to True, so the first row is read only when at least one
        ' exists.
        If dt.Rows.Count Then
            Dim row As DataRow = dt.Rows(0)
            dataPrimeiraMatricula = row.Try(GalmelioDal.DALENSINOBASICO.Matricula.Columns.DataMatricula)
        End If
        Return dataPrimeiraMatricula

    End Function

    ''' <summary>
    ''' Loads the identity record by id and returns its birth date as text, which callers parse back
    ''' with CDateMinha.
    ''' </summary>
    Private Function GetDataNascimentoAluno(idAluno As Integer) As String

        Dim alunoIdent = New GalmelioDal.DALIDENT.IdentAluno(idAluno)
        Return alunoIdent.Nascimento.ToString
    End Function

    ''' <summary>
    ''' Age in months at the first enrolment. DateDiff with Month counts calendar month boundaries
    ''' crossed, not full months. For example, a birth late in March and an enrolment early in
    ''' September six years later gives 6*12 + 6 = 78.
    ''' </summary>
    Public Function GetIdadeOnMAtricula(idAluno As Integer) As Integer

        Dim dataNasc As String = GetDataNascimentoAluno(idAluno)
        Dim dataPrimeiraMatricula As String = GetDateOfTheFirstMatriculaByAluno(idAluno)

        Dim result As Long = DateDiff(DateInterval.Month, GLOBAL_.UtilService.CDateMinha(dataNasc), GLOBAL_.UtilService.CDateMinha(dataPrimeiraMatricula))

        Return result


    End Function


    ''' <summary>
    ''' Age in months from the birth date to the current system time, counted by month boundaries as
    ''' in GetIdadeOnMatricula.
    ''' </summary>
    Public Function GetIdadeOnNow(idAluno As Integer) As Integer

        Dim dataNasc As String = GetDataNascimentoAluno(idAluno)
        Dim dataPrimeiraMatricula As String = GetDateOfTheFirstMatriculaByAluno(idAluno)

        Dim result As Long = DateDiff(DateInterval.Month, GLOBAL_.UtilService.CDateMinha(dataNasc), Now)


        Return result


    End Function

    ''' <summary>
    ''' Looks up the enrolment id for a student in one class. FirstCell reads the first cell of the
    ''' result, with 0 passed as the fallback value.
    ''' </summary>
    Public Function DaIDMatriculaAluno(pkAluno As Integer, pkTurma As Integer) As Integer

        Dim MatriculaID As Integer


        MatriculaID = MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(
            GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula) _
            .From(GalmelioDal.DALENSINOBASICO.Matricula.Schema) _
            .Where(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
            .And(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
            .ExecuteDataSet.Tables(0), 0)

        Return MatriculaID

    End Function

    ''' <summary>
    ''' Walks LinhaMatricula to OfertaTurno to OfertaCurricular to MatrizCurricular to reach the
    ''' discipline, so a line is found by discipline and not by offer.
    ''' </summary>
    Public Function DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(ByVal pkMatricula As Integer, ByVal pkDisciplina As Integer) As Integer

        Dim LinhaMatricula As Integer


        ' The GroupBy aggregate on the line id collapses duplicate join rows. FirstCell then takes
        ' the first id, with 0 passed as the fallback.
        LinhaMatricula = MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(
            GalmelioDal.DALENSINOBASICO.DB.Select(New Aggregate(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy)) _
            .From(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Schema) _
            .InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
            .And(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
            .ExecuteDataSet.Tables(0), 0)

        Return LinhaMatricula

    End Function

    ''' <summary>
    ''' Joins Turma to filter by school year. If a student has several enrolments in that year,
    ''' whichever row the database returns first is used, because no ordering is applied.
    ''' </summary>
    Public Function DaIDMatriculaAlunoAnoLectivo(pkAluno As Integer, anoLectivo As Integer) As Integer

        Dim MatriculaID As Integer


        MatriculaID = MilaLia.Core.Extensions.Data.DataTables.FirstCell(Of Integer)(
            GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula) _
            .From(GalmelioDal.DALENSINOBASICO.Matricula.Schema) _
            .InnerJoin(GalmelioDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, GalmelioDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
            .Where(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
            .And(GalmelioDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .ExecuteDataSet.Tables(0), 0)

        Return MatriculaID

    End Function

    Public Function GetIdAnoAlunoAnoLectivo(pkAluno As Integer, pkTurma As Integer) As Integer

        Dim pkAno As Integer
        ' Returns the enrolment's Fk_Nivel for the student and class pair, read as a scalar
        ' integer.
        pkAno = GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel) _
                .From(GalmelioDal.DALENSINOBASICO.Matricula.Schema) _
                .Where(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                .And(GalmelioDal.DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .ExecuteScalar(Of Integer)()

        Return pkAno

    End Function

    ''' <summary>
    ''' Maps school-year ids to their Designacao. Ids with no matching row are simply absent from
    ''' the result.
    ''' </summary>
    Public Function GetDicIDAnoAno(lPkAnos As List(Of Integer)) As Dictionary(Of Integer, String)

        Dim dicPkAnoAno As New Dictionary(Of Integer, String)
        ' The DirectCast passes the list to In as a sequence of values.
        Dim dtAnosDasTurmas As DataTable =
            GalmelioDal.DALIDENT.DB.Select(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Designacao) _
            .From(GalmelioDal.DALIDENT.NomeAnoEscolar.Schema) _
            .Where(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).In(DirectCast(lPkAnos, IEnumerable)) _
            .ExecuteDataSet.Tables(0)

        For Each rowAno As DataRow In dtAnosDasTurmas.Rows

            ' Assigning through the indexer overwrites an existing key instead of throwing as Add
            ' would.
            dicPkAnoAno(rowAno.Try(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, 0)) = rowAno.Try(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Designacao)

        Next

        Return dicPkAnoAno

    End Function

    ''' <summary>
    ''' Overload that returns every school-year name belonging to one education level, keyed by id.
    ''' </summary>
    Public Function GetDicIDAnoAno(nivel As Integer) As Dictionary(Of Integer, String)

        Dim dicPkAnoAno As New Dictionary(Of Integer, String)
        Dim dtAnosDasTurmas As DataTable =
            GalmelioDal.DALIDENT.DB.Select(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Designacao) _
            .From(GalmelioDal.DALIDENT.NomeAnoEscolar.Schema) _
            .Where(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(nivel) _
            .ExecuteDataSet.Tables(0)

        For Each rowAno As DataRow In dtAnosDasTurmas.Rows

            dicPkAnoAno(rowAno.Try(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, 0)) = rowAno.Try(GalmelioDal.DALIDENT.NomeAnoEscolar.Columns.Designacao)

        Next

        Return dicPkAnoAno

    End Function

    ''' <summary>
    ''' Maps each class id to its Fk_Ano. The values can be passed as a list to GetDicIDAnoAno to
    ''' obtain the year names.
    ''' </summary>
    Public Function GetDicIDTurmaIDAno(lPkTurmas As List(Of Integer)) As Dictionary(Of Integer, Integer)

        Dim dicPkTurmaPkAno As New Dictionary(Of Integer, Integer)
        Dim dtAnosDasTurmas As DataTable =
            GalmelioDal.DALENSINOBASICO.DB.Select(GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, GalmelioDal.DALENSINOBASICO.Turma.Columns.Fk_Ano) _
            .From(GalmelioDal.DALENSINOBASICO.Turma.Schema) _
            .Where(GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).In(DirectCast(lPkTurmas, IEnumerable)) _
            .ExecuteDataSet.Tables(0)

        For Each rowAno As DataRow In dtAnosDasTurmas.Rows

            ' A missing Fk_Ano falls back to 0, and a repeated class id overwrites the earlier
            ' entry.
            dicPkTurmaPkAno(rowAno.Try(GalmelioDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)) = rowAno.Try(GalmelioDal.DALENSINOBASICO.Turma.Columns.Fk_Ano, 0)

        Next

        Return dicPkTurmaPkAno

    End Function


End Class
End Namespace
