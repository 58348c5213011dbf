' Lists the distinct disciplines, as (id, name) pairs sorted by name, that appear in habilitation
' grade records of the students enrolled in a school year and education level. The public method
' asks TurmaServiceNovoLayout which cycle the level belongs to and gets the enrolled student ids
' from TurmaService. It then sends those ids to one of three per-cycle queries, which differ only
' in their tables. Each query's rows go through one shared helper that builds the pairs. A level
' matching no cycle yields an empty list.
Imports TalroZo.EnsinoBasico.Turma
Imports InovarDal.DALIDENT

Namespace EnsinoBasico.HabilitacaoAluno
Public Class AnoLectivo

    Public Function ListarDisciplinasHabilitacoesDosAlunosMatriculadosEm(anoLectivo As Integer, pkNivelEnsino As Integer) As List(Of Tuple(Of Integer, String))

        Dim turmaService = New TurmaService()
        Dim turmaServiceNovoLayout = New TurmaServiceNovoLayout()
        Dim niveis As Dictionary(Of NivelEnsino, Boolean) = turmaServiceNovoLayout.VerificaNivel(pkNivelEnsino)

        ' The student ids are fetched before the cycle is checked, so the lookup runs even when no
        ' cycle matches and the result goes unused.
        Dim pksAlunos As List(Of Integer) = turmaService.ListarIDsAlunosMatriculados(anoLectivo, pkNivelEnsino)

        ' Cycles are tested in the order first, second, third, so if more than one flag is true
        ' the earliest cycle wins. Indexing the dictionary throws for a missing key, so all three
        ' cycle keys must be present.
        If niveis(NivelEnsino.PriCiclo) Then
            Return ListarDisciplinasPrimeiroCiclo(pksAlunos)
        ElseIf niveis(NivelEnsino.SegCiclo) Then
            Return ListarDisciplinasSegundoCiclo(pksAlunos)
        ElseIf niveis(NivelEnsino.TerCiclo) Then
            Return ListarDisciplinasTerceiroCiclo(pksAlunos)
        End If

        ' Reached only when none of the three cycle flags is true.
        Return New List(Of Tuple(Of Integer, String))

    End Function

    Private Function ListarDisciplinasPrimeiroCiclo(pksAluno As IEnumerable(Of Integer)) As List(Of Tuple(Of Integer, String))

        ' The select columns are aliased FK_Disciplina and Disciplina because the helper reads
        ' them by those exact names. The inner join keeps only grade rows that have a parent
        ' habilitation record of one of the given students. DISTINCT applies to the id and name
        ' pair, so one id stored under two names gives two entries.
        Using tabela As DataTable = DB.Select("DISTINCT " & Habilitacoes1CicloNota.Columns.Fk_Disciplina & " FK_Disciplina", Habilitacoes1CicloNota.Columns.NomeDisciplina & " Disciplina") _
                                .From(Habilitacoes1Ciclo.Schema) _
                                .InnerJoin(Habilitacoes1CicloNota.Fk_Habilitacoes1CicloColumn, Habilitacoes1Ciclo.Pk_Habilitacoes1CicloColumn) _
                                .Where(Habilitacoes1Ciclo.Columns.Fk_Aluno).In(CType(pksAluno, IEnumerable)) _
                                .OrderAsc(Habilitacoes1CicloNota.Columns.NomeDisciplina) _
                                .ExecuteDataSet().Tables(0)

            ' Returning inside Using disposes the table only after the pairs have been built from
            ' it.
            Return ConstruirTupleDeDisciplinas(tabela, "FK_Disciplina", "Disciplina")

        End Using
    End Function

    Private Function ListarDisciplinasSegundoCiclo(pksAluno As IEnumerable(Of Integer)) As List(Of Tuple(Of Integer, String))

        ' This is the same query as the first-cycle one, run against the second-cycle tables. The
        ' aliases must stay in step with the column names passed to the helper.
        Using tabela As DataTable = DB.Select("DISTINCT " & Habilitacoes2CicloNota.Columns.Fk_Disciplina & " FK_Disciplina", Habilitacoes2CicloNota.Columns.NomeDisciplina & " Disciplina") _
                                .From(Habilitacoes2Ciclo.Schema) _
                                .InnerJoin(Habilitacoes2CicloNota.Fk_Habilitacoes2CicloColumn, Habilitacoes2Ciclo.Pk_Habilitacoes2CicloColumn) _
                                .Where(Habilitacoes2Ciclo.Columns.Fk_Aluno).In(CType(pksAluno, IEnumerable)) _
                                .OrderAsc(Habilitacoes2CicloNota.Columns.NomeDisciplina) _
                                .ExecuteDataSet().Tables(0)

            Return ConstruirTupleDeDisciplinas(tabela, "FK_Disciplina", "Disciplina")

        End Using
    End Function

    Private Function ListarDisciplinasTerceiroCiclo(pksAluno As IEnumerable(Of Integer)) As List(Of Tuple(Of Integer, String))

        ' This is the same query again, run against the third-cycle tables.
        Using tabela As DataTable = DB.Select("DISTINCT " & Habilitacoes3CicloNota.Columns.Fk_Disciplina & " FK_Disciplina", Habilitacoes3CicloNota.Columns.NomeDisciplina & " Disciplina") _
                                .From(Habilitacoes3Ciclo.Schema) _
                                .InnerJoin(Habilitacoes3CicloNota.Fk_Habilitacoes3CicloColumn, Habilitacoes3Ciclo.Pk_Habilitacoes3CicloColumn) _
                                .Where(Habilitacoes3Ciclo.Columns.Fk_Aluno).In(CType(pksAluno, IEnumerable)) _
                                .OrderAsc(Habilitacoes3CicloNota.Columns.NomeDisciplina) _
                                .ExecuteDataSet().Tables(0)

            Return ConstruirTupleDeDisciplinas(tabela, "FK_Disciplina", "Disciplina")

        End Using
    End Function

    ''' <summary>
    ''' Rows are appended in table order, so the name sort from the query is kept. Each value is
    ''' read through DataRows.Try, with 0 passed as the fallback for the id column.
    ''' </summary>
    Private Function ConstruirTupleDeDisciplinas(dt As DataTable, colunaPK As String, colunaTexto As String) As List(Of Tuple(Of Integer, String))
        Dim listaDisciplinas As New List(Of Tuple(Of Integer, String))

        For Each row As DataRow In dt.Rows
            listaDisciplinas.Add(Tuple.Create(Of Integer, String)(MilaLia.Core.Extensions.Data.DataRows.Try(row, colunaPK, 0), MilaLia.Core.Extensions.Data.DataRows.Try(row, colunaTexto)))
        Next

        Return listaDisciplinas
    End Function

End Class
End Namespace
