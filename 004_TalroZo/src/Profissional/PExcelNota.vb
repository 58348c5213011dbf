' Lists every non-zero module grade recorded between two dates, one row per student, class,
' subject and module, ordered by student name, and returns it as a DataTable from the Profissional
' database. The query text is assembled by concatenation and the date range is bound as
' parameters. Student identity columns come from a table in the database named by dbIdent, so
' every reference to that table is fully qualified with it.
Imports MilaLia.Core
Imports BriteRix.DAL
Imports TalroZo.GLOBAL_

Namespace Profissional

Public Class PExcelNota

    Public Function getNotasParaExcel(ByVal DataInicio As Date, ByVal DataFim As Date) As DataTable
        ' Spliced into each I_IdentAluno reference as its database prefix, so the join at the end
        ' can reach a table outside the Profissional database.
        Dim dbIdent = InovarDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Ident
        Dim utilService = New UtilService
        ' The Ano column reports FK_Ano minus 4, so FK_Ano 14 comes out as 10, while the GROUP BY
        ' below uses the raw FK_Ano.
        Dim sqlQuery As String = "SELECT " + dbIdent + ".dbo.I_IdentAluno.NumeroProcesso, " + dbIdent + ".dbo.I_IdentAluno.NOME, M_Turma.Designacao as Turma, M_Turma.FK_Ano - 4 AS Ano, C_Disciplina.Sigla AS Sigla_Disciplina, C_Disciplina.NomeExtenso AS Disciplina, "
        sqlQuery += "C_ModuloCurricular.Codigo AS Codigo_Modulo, C_ModuloCurricular.Designacao AS Nome_Modulo, M_LinhaMatriculaModulo.Nota, M_LinhaMatriculaModulo.DataNota AS Data_Nota "
        sqlQuery += "FROM M_Turma INNER JOIN "
        sqlQuery += "M_LinhaMatriculaModulo INNER JOIN "
        sqlQuery += "M_LinhaMatricula ON M_LinhaMatriculaModulo.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula INNER JOIN "
        sqlQuery += "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        sqlQuery += "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
        sqlQuery += "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        sqlQuery += "M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo AND "
        sqlQuery += "M_OfertaCurricular.PK_OfertaCurricular = M_DistribuicaoModulo.FK_OfertaCurricular INNER JOIN "
        ' C_MatrizCurricular, C_Disciplina and C_DistribuicaoCurricular are joined among
        ' themselves first, and the two trailing ON clauses then attach that group to
        ' M_OfertaCurricular and the whole block to M_Turma; moving either ON breaks this nesting.
        sqlQuery += "C_MatrizCurricular INNER JOIN "
        sqlQuery += "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
        sqlQuery += "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular ON "
        sqlQuery += "M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma INNER JOIN "
        sqlQuery += "C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular INNER JOIN "
        sqlQuery += "" + dbIdent + ".dbo.I_IdentAluno ON " + dbIdent + ".dbo.I_IdentAluno.PK_IdentAluno = M_Matricula.FK_Aluno "
        ' The @DataInicio and @DataFim placeholders must keep the names of the parameters bound in
        ' the return statement.
        sqlQuery += "WHERE (" & utilService.SQLIsBetweenParam(LinhaMatriculaModulo.DataNotaColumn.QualifiedName, "@DataInicio", "@DataFim") & ") "
        ' Grouping by every selected column collapses identical rows, so it acts as a DISTINCT
        ' over the output.
        sqlQuery += "GROUP BY " + dbIdent + ".dbo.I_IdentAluno.NumeroProcesso, " + dbIdent + ".dbo.I_IdentAluno.NOME, M_Turma.Designacao, M_Turma.FK_Ano, C_Disciplina.Sigla, C_Disciplina.NomeExtenso, M_LinhaMatriculaModulo.Nota, "
        sqlQuery += "M_LinhaMatriculaModulo.DataNota, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao "
        ' Drops zero grades; a NULL Nota also fails this comparison, so ungraded rows are excluded
        ' too.
        sqlQuery += "HAVING(M_LinhaMatriculaModulo.Nota <> 0) "
        sqlQuery += "ORDER BY " + dbIdent + ".dbo.I_IdentAluno.NOME "

        ' Only the date part of each bound is passed, so any time of day in the arguments is
        ' ignored.
        Return SQL.Q([Shared].BdItem.Profissional, sqlQuery, SQL.Parameter(Of Date)("DataInicio", DataInicio.Date), SQL.Parameter(Of Date)("DataFim", DataFim.Date))

    End Function


End Class

End Namespace
