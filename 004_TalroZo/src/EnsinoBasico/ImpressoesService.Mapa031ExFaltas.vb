Imports TalroZo.DALDTOs

Namespace EnsinoBasico
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Map 031 of the exclusions by absences for explicit dates: one row per student of the class with,
    ''' per subject, the unjustified absences from dataInicio to dataTermo (F) and "EF" where the
    ''' subject's line was set to excluded by absences (situation 4) from dataInicioPeriodo to dataTermo.
    ''' </summary>
    Public Function ImprimirMapa031ExFaltas(pkTurma As Integer, dataInicioPeriodo As Date, dataInicio As Date, dataTermo As Date, lDisciplinas As IEnumerable(Of DTODisciplinasTurma),
                                            ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, dadosTrancados As Boolean, acores As Boolean,
                                            apenas4Nivel As Boolean, formatoNome As FormatoNomeAluno) As DataTable
        ' Rests on the map's name and the undated overload's dates, the situation codes map 013b/A01 print (4 = EF) and
        ' FaltasServiceNovoLayout's counts (type 1 unjustified); apenas4Nivel keeps only the students with an EF.
        Dim disciplinas = lDisciplinas.ToList
        Dim dt As New DataTable
        dt.Columns.Add("Num_Matricula", GetType(String))
        dt.Columns.Add("Nome", GetType(String))
        For i = 1 To disciplinas.Count
            dt.Columns.Add("F" & i, GetType(String))
            dt.Columns.Add("EF" & i, GetType(String))
        Next
        dt.Columns.Add("Num_Processo", GetType(Integer))

        Dim alunos = (New TurmaService).DaListaAlunosTurma(pkTurma).GroupBy(Function(a) a.FK_Matricula).Select(Function(g) g.First).ToList
        If alunos.Count = 0 OrElse disciplinas.Count = 0 Then Return dt
        Dim pksMatriculas = alunos.Select(Function(a) a.FK_Matricula).ToList

        Dim dtFaltas = (New FaltasServiceNovoLayout).DaListaNumeroFaltasPorPeriodo(pksMatriculas, dataInicio, dataTermo, disciplinas.Select(Function(d) d.PK_Disciplina).Distinct, 3, True, False)
        Dim situacoes = (New MatriculasNovoLayoutService).DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(pksMatriculas, disciplinas.Select(Function(d) d.FK_OfertaCurricular), 1)
        Dim nomes = GLOBAL_.AlunoService.GetNomeAlunoFormatado(alunos.GroupBy(Function(a) a.FK_Aluno).ToDictionary(Function(g) g.Key, Function(g) g.First.NomeAluno), formatoNome)

        For Each aluno In alunos
            Dim linha As New List(Of Object) From {If(ordemProcesso, CStr(aluno.NumeroProcesso), If(aluno.NumeroOrdemTurma = 0, "", CStr(aluno.NumeroOrdemTurma))), nomes(aluno.FK_Aluno)}
            Dim temEF As Boolean = False
            For Each disciplina In disciplinas
                Dim faltas As Integer = dtFaltas.Select("Fk_Matricula = " & aluno.FK_Matricula & " AND Fk_Disciplina = " & disciplina.PK_Disciplina & " AND Fk_TipoFalta = 1").Sum(Function(r) CInt(r("Faltas")))
                Dim key As String = aluno.FK_Matricula & "#" & disciplina.FK_OfertaCurricular
                Dim ef As Boolean = situacoes.ContainsKey(key) AndAlso CInt(situacoes(key)(0)) = 4 AndAlso
                    (Not IsDate(situacoes(key)(1)) OrElse (CDate(situacoes(key)(1)) >= dataInicioPeriodo.Date AndAlso CDate(situacoes(key)(1)) <= dataTermo))
                temEF = temEF OrElse ef
                linha.Add(If(faltas = 0, "", CStr(faltas)))
                linha.Add(If(ef, "EF", ""))
            Next
            linha.Add(aluno.NumeroProcesso)
            If apenas4Nivel AndAlso Not temEF Then Continue For
            dt.Rows.Add(linha.ToArray)
        Next

        dt.DefaultView.Sort = If(ordenarAlfa, "Nome", If(ordemProcesso, "Num_Processo", "Num_Matricula"))
        Return dt.DefaultView.ToTable()
    End Function

End Class
End Namespace
