Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class ImpressoesService

    ''' <summary>
    ''' The modules in arrears of the students of a class (of those given, when the list is not
    ''' empty): the module enrolments of their subjects, in the classes of the course so far (or
    ''' of the class's school year alone, SoCorrenteAno), that were taught (have a summary) and
    ''' have no grade, leaving out annulled ones (situation 5) and, with SoAlunosSituacaoActiva,
    ''' subjects the student no longer attends (line situation other than 1). One row per student
    ''' and subject: NumProcesso, Nome, IDDisciplina, Disciplina and ModuloAtraso1 to
    ''' ModuloAtraso13 (the module's code, or its place in the distribution, "" when unused).
    ''' </summary>
    Public Function ImprimirRelacaoAlunosModuloAtraso(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal OrdemNaturalModulos As Boolean, ByVal SoAlunosSituacaoActiva As Boolean,
                                                      ByVal Alunos As List(Of Integer), ByVal SoCorrenteAno As Boolean) As DataTable
        Const MaximoModulos As Integer = 13
        Dim dt As New DataTable
        dt.Columns.Add("NumProcesso", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("IDDisciplina", GetType(Integer))
        dt.Columns.Add("Disciplina", GetType(String))
        For i As Integer = 1 To MaximoModulos
            dt.Columns.Add("ModuloAtraso" & i, GetType(String))
        Next

        Dim turma As New Turma(IDTurma)
        If turma.IsNew Then Return dt
        Dim sql As String = "SELECT M_Matricula.FK_Aluno, C_MatrizCurricular.FK_Disciplina, C_Disciplina.NomeExtenso, C_ModuloCurricular.Codigo, M_DistribuicaoModulo.Ordem " &
            "FROM M_LinhaMatriculaModulo " &
            "INNER JOIN M_LinhaMatricula ON M_LinhaMatriculaModulo.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula " &
            "INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula " &
            "INNER JOIN M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo " &
            "INNER JOIN C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular " &
            "INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
            "INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma " &
            "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
            "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
            "INNER JOIN C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina " &
            "WHERE M_Turma.NumeroOfertaCurso = @Oferta AND M_Turma.AnoLectivo <= @Ano " &
            If(SoCorrenteAno, "AND M_Turma.AnoLectivo = @Ano ", "") &
            If(SoAlunosSituacaoActiva, "AND M_LinhaMatricula.FK_SituacaoMatricula = 1 ", "") &
            "AND ISNULL(M_LinhaMatriculaModulo.Nota, 0) = 0 AND ISNULL(M_LinhaMatriculaModulo.FK_SituacaoModulo, 0) <> 5 " &
            "AND EXISTS (SELECT 1 FROM P_ProfessorSumario WHERE P_ProfessorSumario.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo) " &
            "ORDER BY M_Matricula.FK_Aluno, C_Disciplina.NomeExtenso, " & If(OrdemNaturalModulos, "C_ModuloCurricular.Numero", "M_DistribuicaoModulo.Ordem")
        Dim modulos As DataTable = MilaLia.Core.SQL.Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql,
                                                      MilaLia.Core.SQL.Parameter("@Oferta", turma.NumeroOfertaCurso), MilaLia.Core.SQL.Parameter("@Ano", turma.AnoLectivo))

        For Each aluno In ServicoTurma.DaListaAlunosTurma(IDTurma)
            If Alunos IsNot Nothing AndAlso Alunos.Count > 0 AndAlso Not Alunos.Contains(aluno.FK_Aluno) Then Continue For
            Dim linhas = modulos.Rows.Cast(Of DataRow).Where(Function(r) r.Try(Of Integer)("FK_Aluno", 0) = aluno.FK_Aluno)
            For Each disciplina In linhas.GroupBy(Function(r) r.Try(Of Integer)("FK_Disciplina", 0))
                Dim codigos As List(Of String) = disciplina.Select(Function(r) If(OrdemNaturalModulos, r.Try(Of String)("Codigo", ""), CStr(r.Try(Of Integer)("Ordem", 0)))).Distinct().ToList()
                Dim valores As New List(Of Object) From {aluno.Processo, aluno.NomeAluno, disciplina.Key, disciplina.First().Try(Of String)("NomeExtenso", "")}
                For i As Integer = 0 To MaximoModulos - 1
                    valores.Add(If(i < codigos.Count, codigos(i), ""))
                Next
                dt.Rows.Add(valores.ToArray())
            Next
        Next
        dt.AcceptChanges()
        Return dt
    End Function

End Class
End Namespace
