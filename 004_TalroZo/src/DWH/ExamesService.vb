' Lists, for one school, the subjects and courses used for exams, by running raw SQL through
' DALIDENT. Each SQL branch requires the school to have at least one of the five exam flags set,
' so a school without any flag gets an empty list. GetDisciplinasEscola returns name and ID pairs.
' GetCursosEscola returns the course codes that offer a given subject.
Imports MilaLia.Core.Extensions
Imports InovarDal

Namespace DWH
Partial Public Class ExamesService

    Public Function GetDisciplinasEscola(idEscola As Integer) As List(Of DALDTOs.DTODisciplinaEscola)
        ' Three branches are combined with UNION, which drops duplicate name and ID pairs. "Prova
        ' Final" subjects are excluded everywhere except one exact name kept by the second branch.
        ' The third branch also needs a course in the school's department with one of the listed
        ' codes. Results are ordered by subject name.
        Dim sql As String = String.Concat(
            "select x0.Disciplina, x0.ID_Disciplina from v_EducVegasEscolasDisci x0  ",
            "inner join Escola x1 on x1.Pk_Escola = x0.ID_Escola ",
            "where x0.ID_Escola = @p0 and (x1.ExamesOBES = 1 or x1.ExamesES = 1 or x1.ExamesSCE = 1 or x1.ExamesEB23 = 1 or x1.ExamesEBS = 1) and x0.Disciplina NOT LIKE '%Prova Final%' ",
            "union  ",
            "select x0.Disciplina, x0.ID_Disciplina from DISCNETESCOLA_UL x0 ",
            "inner join Escola x1 on x1.Pk_Escola = x0.ID_Escola ",
            "where x0.Obsoleta = 0 and x0.ID_Tabela = 901 and x0.ID_Escola = @p0 and (x1.ExamesOBES = 1 or x1.ExamesES = 1 or x1.ExamesSCE = 1 or x1.ExamesEB23 = 1 or x1.ExamesEBS = 1)  and (x0.Disciplina NOT LIKE '%Prova Final%'  OR x0.Disciplina LIKE 'Prova Final 9 Ano e Prova Final 6 Ano') ",
            "UNION ",
            "select x10.Disciplina, x10.ID_Disciplina from v_EducVegasEscolasDisci x10  ",
            "inner join Escola x11 on x11.Pk_Escola = x10.ID_Escola ",
            "inner join Curso x12 on x12.Departamento = x11.Departamento ",
            "where x10.ID_Escola = @p0 and (x11.ExamesOBES = 1 or x11.ExamesES = 1 or x11.ExamesSCE = 1 or x11.ExamesEB23 = 1 or x11.ExamesEBS = 1) and x10.Disciplina NOT LIKE '%Prova Final%' and x12.CodigoInterno in (823,824,826,829,830)",
            "order by Disciplina")
        Return DALIDENT.DB.Sql(sql, idEscola).ExecuteAsCollection(Of DALDTOs.DTODisciplinaEscola)()

    End Function

    Public Function GetCursosEscola(idEscola As Integer, idDisciplina As Integer) As List(Of Integer)
        ' The first branch takes courses from the view joined to Curso. The second takes
        ' non-obsolete RELDISCURMAS rows for table 901 whose course shares a department with a
        ' listed code. "order by 1" sorts by the single returned column.
        Dim sql As String = String.Concat(
            "select x0.ID_CursoEscola from v_EducVegasEscolasDisci x0 ",
            "inner join Curso x1 on x0.ID_CursoEscola = x1.CodigoInterno ",
            "inner join Escola x2 on x2.Pk_Escola = x0.ID_Escola ",
            "where x0.ID_Escola = @p0 and x0.ID_Disciplina = @p1 ",
            "and(x2.ExamesOBES = 1 or x2.ExamesES = 1 or x2.ExamesSCE = 1 or x2.ExamesEB23 = 1 or x2.ExamesEBS = 1) ",
            "union ",
            "select x0.ID_Curso from RELDISCURMAS x0 ",
            "inner join Escola x1 on x1.Pk_Escola = x0.ID_Escola ",
            "inner join Curso y0 on x0.ID_Curso = y0.CodigoInterno ",
            "inner join Curso y1 on y0.Departamento = y1.Departamento ",
            "where x0.Obsoleto = 0 and x0.ID_Tabela = 901 and x0.ID_Escola = @p0 and x0.ID_Disciplina = @p1 ",
            "and(x1.ExamesOBES = 1 or x1.ExamesES = 1 or x1.ExamesSCE = 1 or x1.ExamesEB23 = 1 or x1.ExamesEBS = 1) and y1.CodigoInterno in(823,824,826,829,830)",
            "order by 1 ")
        ' The parameters bind by position, with idEscola as @p0 and idDisciplina as @p1.
        Return DALIDENT.DB.Sql(sql, idEscola, idDisciplina).ExecuteAsCollection(Of Integer)()

    End Function

End Class
End Namespace
