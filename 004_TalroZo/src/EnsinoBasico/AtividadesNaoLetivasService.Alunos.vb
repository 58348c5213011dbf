Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Partial Public Class AtividadesNaoLetivasService

        ''' <summary>
        ''' The students enrolled (AlunosInscritos, their ids separated by commas) in each of a teacher's
        ''' non-teaching activities of the school year, with the activity's class and dates, the sessions it
        ''' has summarised and the student's absences from them. With anoLectivo123 the secondary years of a
        ''' class (10º to 12º) are named 1º to 3º Ano, as the vocational courses count them.
        ''' </summary>
        Public Shared Function DaAlunosDaTurmaEmAtividadesDosProfessores(idProfessor As Integer, anoLetivo As Integer, anoLectivo123 As Boolean) As List(Of DTOAlunosEmActividade)
            ' Rows from every assignment go into this one list, and the list is sorted only at the
            ' end, so the order in which the query returns assignments does not matter.
            Dim res As New List(Of DTOAlunosEmActividade)
            ' Each row is one assignment of the teacher in that year, not the activity itself: it
            ' holds the activity key, the class, the dates and the text of enrolled ids.
            Dim atividades = DB.Select().From(ProfessorActividadesNaoLectiva.Schema).
                Where(ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(idProfessor).
                And(ProfessorActividadesNaoLectiva.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                ExecuteTypedList(Of ProfessorActividadesNaoLectiva)()

            For Each atividade In atividades
                ' Both commas and semicolons separate ids, and each piece is read with Val, which
                ' keeps leading digits and gives 0 for text without any. For example, "12;
                ' 7,,x,12" gives 12, 7, 0, 12; dropping 0 and repeats leaves 12 and 7.
                Dim idsAlunos = If(atividade.AlunosInscritos, "").Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).
                    Select(Function(s) CInt(Val(s.Trim()))).Where(Function(x) x > 0).Distinct().ToList()
                ' An assignment with no valid enrolled id adds no rows, and it skips the class and
                ' summary queries below.
                If idsAlunos.Count = 0 Then Continue For

                Dim nomeAtividade = New ActividadesNaoLectiva(atividade.Fk_ActividadeNaoLectiva).Actividade
                Dim turma As New Turma(atividade.Fk_Turma)
                ' nomeAno stays empty when the class record does not exist.
                Dim nomeAno As String = ""
                If Not turma.IsNew Then
                    ' With the flag set, years 14 to 16 become 1º to 3º. For example, Fk_Ano 15
                    ' gives 15 - 13 = 2, so "2º Ano". Any other year, or the flag off, takes the
                    ' abbreviated name from NomeAnoEscolarService.
                    nomeAno = If(anoLectivo123 AndAlso turma.Fk_Ano >= 14 AndAlso turma.Fk_Ano <= 16,
                                 (turma.Fk_Ano - 13) & "º Ano",
                                 NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(turma.Fk_Ano))
                End If

                ' The keys of all summaries of this assignment. Their count becomes TDadas for
                ' every student of the activity, and they limit the absence query below.
                Dim idsSumarios = DB.Select(SumariosActividadesNaoLectiva.Columns.Pk_SumarioActividadeNaoLectiva).From(SumariosActividadesNaoLectiva.Schema).
                    Where(SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New).IsEqualTo(atividade.Pk_ProfessorActividadeNaoLectiva).
                    ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToList()
                ' Maps a student id to the number of absence rows found across this assignment's
                ' summaries.
                Dim faltas As New Dictionary(Of Integer, Integer)
                ' With no summaries there can be no absences, so the query is skipped and every
                ' student gets 0.
                If idsSumarios.Count > 0 Then
                    For Each r As DataRow In DB.Select(SumariosActividadesNaoLectivasFalta.Columns.Fk_Aluno).From(SumariosActividadesNaoLectivasFalta.Schema).
                            Where(SumariosActividadesNaoLectivasFalta.Columns.Fk_SumarioActividadeNaoLectiva).In(idsSumarios).
                            ExecuteDataSet().Tables(0).Rows
                        Dim idAluno = CInt(r(0))
                        ' Each absence row adds one. Two rows for the same student in the same
                        ' summary therefore count as two.
                        faltas(idAluno) = If(faltas.ContainsKey(idAluno), faltas(idAluno), 0) + 1
                    Next
                End If

                ' Identification records for all enrolled ids are fetched in one call and looked
                ' up by id below.
                Dim alunos = UtilService.DaIdentAlunos(idsAlunos)
                For Each idAluno In idsAlunos
                    Dim aluno As InovarDal.DALIDENT.IdentAluno = Nothing
                    ' An id with no identification record keeps Nothing. Its row is still added,
                    ' with process number 0 and an empty name.
                    alunos.TryGetValue(idAluno, aluno)
                    res.Add(New DTOAlunosEmActividade With {
                        .FK_Aluno = idAluno,
                        .NumProcesso = If(aluno Is Nothing, 0, aluno.NumeroProcesso),
                        .NomeAluno = If(aluno Is Nothing, "", aluno.Nome),
                        .FK_Professor = idProfessor,
                        .FK_Turma = atividade.Fk_Turma,
                        .FK_Ano = turma.Fk_Ano,
                        .Ano = nomeAno,
                        .NomeTurma = If(turma.IsNew, "", turma.Designacao),
                        .PK_ActividadeNaoLetiva = atividade.Fk_ActividadeNaoLectiva,
                        .NomeActividade = nomeAtividade,
                        .Inicio = If(atividade.InicioHasValue, atividade.Inicio.ToString("dd/MM/yyyy"), ""),
                        .Termo = If(atividade.TermoHasValue, atividade.Termo.ToString("dd/MM/yyyy"), ""),
                        .PK_ActividadeNaoLetivaProfessor = atividade.Pk_ProfessorActividadeNaoLectiva,
                        .TDadas = idsSumarios.Count,
                        .TFaltas = If(faltas.ContainsKey(idAluno), faltas(idAluno), 0),
                        .Aplicacao = CType(atividade.AplicacaoOrigem, MilaLia.Core.Shared.AppItem)})
                Next
            Next
            ' Rows are sorted by activity name, then student name. Because OrderBy is stable, ties
            ' keep the order in which they were added.
            Return res.OrderBy(Function(x) x.NomeActividade).ThenBy(Function(x) x.NomeAluno).ToList()
        End Function

    End Class
End Namespace
