' Loads the subjects (Disciplina) that a student takes in one class, with one query path for each
' of three data-access layers. Each query joins the subject through MatrizCurricular,
' OfertaCurricular and OfertaTurno to LinhaMatricula. It filters by class and by enrolment or
' student, excludes enrolment status 5, and sorts ascending by MatrizCurricular Ordem. The
' DTOTurma overloads pass PK_Turma to the integer overloads. The class holds no fields, so calls
' need no particular order.
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALENSINOBASICO

Namespace Consulta
Public Class DisciplinasLoader
    ''' <summary>
    ''' Uses GalmelioDal and filters on the enrolment id (Fk_Matricula) plus the class. Status must
    ''' be non-null and different from 5. ExecuteTypedList maps the selected columns directly onto
    ''' Disciplina, so no manual row loop is needed here.
    ''' </summary>
    Public Function LoadFor(pkMatricula As Integer, pk_Turma As Integer) As List(Of Disciplina)
        ' Ordem is selected so DISTINCT and ORDER BY can use it. If subject 12 appears on two
        ' enrolment lines with Ordem 3, DISTINCT returns one row.
        Return GalmelioDal.DALENSINOBASICO.DB.Select("DISTINCT " & GalmelioDal.DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                         GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem).
                  From(GalmelioDal.DALENSINOBASICO.Disciplina.Schema).InnerJoin(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, GalmelioDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
                  InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, GalmelioDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                  InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, GalmelioDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
                  InnerJoin(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                  Where(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                  And(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).
                  And(GalmelioDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotNull.
                  And(GalmelioDal.DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pk_Turma).
                  OrderAsc(GalmelioDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem).ExecuteTypedList(Of Disciplina)()
    End Function

    ''' <summary>
    ''' Reads turma.PK_Turma before delegating, so a Nothing turma raises NullReferenceException
    ''' here.
    ''' </summary>
    Public Function LoadForPro(turma As DTOConsultas.DTOTurma, idMatricula As Integer) As List(Of Disciplina)
        Return LoadForPro(turma.PK_Turma, idMatricula)

    End Function

    ''' <summary>
    ''' Uses BriteRix.DAL, whose schema reaches MatrizCurricular through DistribuicaoCurricular
    ''' rather than straight from OfertaCurricular. It filters by class and enrolment id.
    ''' </summary>
    Public Function LoadForPro(idTurma As Integer, idMatricula As Integer) As List(Of Disciplina)
        Dim lst As New List(Of Disciplina)

        ' DISTINCT collapses duplicate enrolment lines for the same subject and Ordem. Under
        ' SQL comparison rules, IsNotEqualTo(5) also drops rows whose status is NULL.
        Dim ds As DataSet = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Disciplina.Columns.Pk_Disciplina,
                                               BriteRix.DAL.Disciplina.Columns.NomeExtenso,
                                               BriteRix.DAL.Disciplina.Columns.NomeReduzido,
                                               BriteRix.DAL.MatrizCurricular.Columns.Ordem).
            From(BriteRix.DAL.OfertaCurricular.Schema).
            InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
            InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn).
            InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
            InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn).
            Where(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
            And(BriteRix.DAL.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula).
            And(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).OrderAsc(BriteRix.DAL.MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet()

        ' Rows arrive already sorted by Ordem, and the list keeps that order.
        For Each row As DataRow In ds.Tables(0).Rows
            ' The row is indexed by the same column-name strings passed to Select. CInt and CStr
            ' need non-null values, so a DBNull id or name would throw InvalidCastException.
            Dim idDisc As Integer = CInt(row(BriteRix.DAL.Disciplina.Columns.Pk_Disciplina))
            Dim nomeE As String = CStr(row(BriteRix.DAL.Disciplina.Columns.NomeExtenso))

            ' Only the id and long name are copied into the result. NomeReduzido and Ordem serve
            ' only the query.
            lst.Add(New Disciplina With {.Pk_Disciplina = idDisc, .NomeExtenso = nomeE})

        Next

        Return lst
    End Function

    ''' <summary>
    ''' Reads turma.PK_Turma before delegating, so a Nothing turma raises NullReferenceException
    ''' here.
    ''' </summary>
    Public Function LoadForRecorrente(turma As DTOConsultas.DTOTurma, idaluno As Integer) As List(Of Disciplina)
        Return LoadForRecorrente(turma.PK_Turma, idaluno)
    End Function

    ''' <summary>
    ''' Uses GalmelioRecorrenteDAL and filters by student (Matricula.Fk_Aluno) instead of a single
    ''' enrolment. Subjects from every enrolment of that student in the class are merged by
    ''' DISTINCT. As in LoadForPro, rows with a NULL status drop out under the status-5 comparison.
    ''' </summary>
    Public Function LoadForRecorrente(idTurma As Integer, idaluno As Integer) As List(Of Disciplina)
        Dim lst As New List(Of Disciplina)

        ' The aliases iddisc and nomeE give the result columns fixed names, and the loop below
        ' reads values by those names.
        Dim ds As DataSet = GalmelioRecorrenteDAL.DAL.DB.Select("DISTINCT " & GalmelioRecorrenteDAL.DAL.Disciplina.Columns.Pk_Disciplina & " iddisc",
                                               GalmelioRecorrenteDAL.DAL.Disciplina.Columns.NomeExtenso & " nomeE",
                                               GalmelioRecorrenteDAL.DAL.Disciplina.Columns.NomeReduzido,
                                               GalmelioRecorrenteDAL.DAL.MatrizCurricular.OrdemColumn.QualifiedName).
            From(GalmelioRecorrenteDAL.DAL.OfertaCurricular.Schema).
            InnerJoin(GalmelioRecorrenteDAL.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, GalmelioRecorrenteDAL.DAL.OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(GalmelioRecorrenteDAL.DAL.Disciplina.Pk_DisciplinaColumn, GalmelioRecorrenteDAL.DAL.MatrizCurricular.Fk_DisciplinaColumn).
            InnerJoin(GalmelioRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, GalmelioRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
            InnerJoin(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, GalmelioRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn).
            InnerJoin(GalmelioRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, GalmelioRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn).
            Where(GalmelioRecorrenteDAL.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
            And(GalmelioRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(idaluno).
            And(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).OrderAsc(GalmelioRecorrenteDAL.DAL.MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet()

        For Each row As DataRow In ds.Tables(0).Rows
            ' Reads by alias through the row.Try extension, passing 0 and an empty string as
            ' fallbacks instead of casting directly.
            Dim idDisc As Integer = row.Try("iddisc", 0)
            Dim nomeE As String = row.Try(Of String)("nomeE", "")

            lst.Add(New Disciplina With {.Pk_Disciplina = idDisc, .NomeExtenso = nomeE})

        Next

        ' The list is empty when no enrolment line matches.
        Return lst
    End Function


End Class
End Namespace
