' Builds lists of courses, each with an id and a name, for a given school year in three different
' ways. Two methods take a generated SELECT on the course table and append a hand-written WHERE
' clause that filters by education-level ids, a zero CursoOficial flag and the year range, with
' the year passed as @anoLetivo. The third method uses a fluent query that joins class, curricular
' offer, distribution, matrix and course. It keeps the distinct courses of classes in that year
' whose Fk_Ano is 14. Each method maps result rows to Curso objects, and no state is shared
' between calls.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Namespace Consulta
    Public Class CurriculoHelper
        ''' <summary>
        ''' Plain holder returned by all three list methods; only id and display name are carried.
        ''' </summary>
        Public Class Curso
            Public Property Id As Integer
            Public Property Nome As String
        End Class

        Public Function GetListaCursosVocacional(anoLetivo As Integer) As List(Of Curso)
            ' The generated statement has no WHERE, so the appended text must start with " Where "
            ' and every clause but the last must end with " And ".
            Dim sqlTexto As String = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Curso.Columns.Pk_Curso, InovarDal.DALENSINOBASICO.Curso.Columns.Nome).From(InovarDal.DALENSINOBASICO.Curso.Schema).BuildSqlStatement()

            ' The level ids are inline literals, and CursoOficial = 0 keeps only rows whose flag
            ' is zero.
            sqlTexto += " Where " + InovarDal.DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino + " in (33, 34, 35) And "
            sqlTexto += InovarDal.DALENSINOBASICO.Curso.Columns.CursoOficial + " = 0 And "
            ' A course is listed only if it starts in the given year or earlier and has no end year
            ' (0) or ends in that year or later. With anoLetivo N, a course that started in N-1 is
            ' listed while it is still running.
            sqlTexto += InovarDal.DALENSINOBASICO.Curso.Columns.AnoLectivoInicio + " <= @anoLetivo And ("
            sqlTexto += InovarDal.DALENSINOBASICO.Curso.Columns.AnoLectivoFim + " = 0  Or " + InovarDal.DALENSINOBASICO.Curso.Columns.AnoLectivoFim + " >= @anoLetivo)"

            ' Only the year is bound as a parameter; the rest of the text is column names and
            ' literals.
            Dim dtCursos = SQL.Q([Shared].BdItem.EB, sqlTexto,
                SQL.Parameter("anoLetivo", anoLetivo))

            Dim cursos As New List(Of Curso)

            For Each linha As DataRow In dtCursos.Rows
                ' Try is given 0 as the default for the id column; the name is read without a
                ' default.
                cursos.Add(New Curso() With {
                  .Id = linha.Try(InovarDal.DALENSINOBASICO.Curso.Columns.Pk_Curso, 0),
                  .Nome = linha.Try(InovarDal.DALENSINOBASICO.Curso.Columns.Nome)
                })
            Next

            Return cursos
        End Function

        Public Function GetListaCursosCEF(anoLetivo As Integer) As List(Of Curso)
            ' The level column is also selected here because the loop below uses it to build the
            ' name suffix.
            Dim sqlTexto As String = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Curso.Columns.Pk_Curso, InovarDal.DALENSINOBASICO.Curso.Columns.Nome, InovarDal.DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino).From(InovarDal.DALENSINOBASICO.Curso.Schema).BuildSqlStatement()

            ' Same year and flag filter as the vocational list, but with levels 16 and 17.
            sqlTexto += " Where " + InovarDal.DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino + " in (16, 17) And "
            sqlTexto += InovarDal.DALENSINOBASICO.Curso.Columns.CursoOficial + " = 0 And "
            sqlTexto += InovarDal.DALENSINOBASICO.Curso.Columns.AnoLectivoInicio + " <= @anoLetivo And ("
            sqlTexto += InovarDal.DALENSINOBASICO.Curso.Columns.AnoLectivoFim + " = 0  Or " + InovarDal.DALENSINOBASICO.Curso.Columns.AnoLectivoFim + " >= @anoLetivo)"

            Dim dtCursos = SQL.Q([Shared].BdItem.EB, sqlTexto,
                SQL.Parameter("anoLetivo", anoLetivo))

            Dim niveis = (New InovarDal.DALMISI.NivelEnsinoCollection()).Load().GetList()

            Dim cursos As New List(Of Curso)

            For Each linha As DataRow In dtCursos.Rows
                Dim sufixoNivel As String = ""
                ' The WHERE clause admits only levels 16 and 17, so one suffix always applies. For
                ' example, a level-17 row named "X" becomes "X (Tipo 3)".
                If linha.Try(InovarDal.DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino, 0) = 16 Then sufixoNivel = " (Tipo 2)"
                If linha.Try(InovarDal.DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino, 0) = 17 Then sufixoNivel = " (Tipo 3)"
                cursos.Add(New Curso() With {.Id = linha.Try(InovarDal.DALENSINOBASICO.Curso.Columns.Pk_Curso, 0),
                                    .Nome = linha.Try(InovarDal.DALENSINOBASICO.Curso.Columns.Nome) + sufixoNivel
                                    })
            Next

            Return cursos
        End Function
        Public Function GetListaCursosProfissional(anoLetivo As Integer) As List(Of Curso)
            ' DISTINCT is prefixed to the first column so that a course reached through several
            ' classes appears once; rows are kept where the class year equals anoLetivo and Fk_Ano
            ' is 14.
            Dim dtCursos As DataTable = BriteRix.DAL.DB.Select("DISTINCT " + BriteRix.DAL.Curso.Columns.Pk_Curso, BriteRix.DAL.Curso.Columns.Nome).From(BriteRix.DAL.Turma.Schema).InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn).InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(
                                     BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(BriteRix.DAL.Curso.Pk_CursoColumn, BriteRix.DAL.MatrizCurricular.Fk_CursoColumn).Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(BriteRix.DAL.Turma.Columns.Fk_Ano).IsEqualTo(14).ExecuteDataSet().Tables(0)

            Dim cursos As New List(Of Curso)

            ' No ORDER BY is used in any query, so list order is whatever the database returns.
            For Each linha As DataRow In dtCursos.Rows
                cursos.Add(New Curso() With {
                  .Id = linha.Try(BriteRix.DAL.Curso.Columns.Pk_Curso, 0),
                  .Nome = linha.Try(BriteRix.DAL.Curso.Columns.Nome)
                })
            Next

            Return cursos
        End Function
    End Class
End Namespace
