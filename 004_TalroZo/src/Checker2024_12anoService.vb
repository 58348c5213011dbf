' Flags grade records whose stored final grade disagrees with a recomputed weighted mean, for
' students in levels 14–16 in 2025 whose earliest level-16 enrollment before 2025 was in 2024. The
' work is a chain of queries, each narrowed by the previous one's ids: 2025 students, then their
' earlier level-16 enrollments, then active secondary qualifications, then their grades. Each step
' returns the empty dictionary as soon as it yields no ids. Mismatches are grouped by student id,
' each paired with the recomputed mean.
Imports InovarDal
Imports MilaLia.Core
Imports SubSonic


Public Class Checker2024_12anoService

    Public Class DTOMatricula
        Public Property Fk_Aluno As Integer
        Public Property AnoLectivo As Integer
        Public Property DataMatricula As DateTime
    End Class

    Public Shared Function IdentifyCases() As Dictionary(Of Integer, List(Of Tuple(Of Integer, DALIDENT.HabilitacoesSecundarioNota)))
        Dim dic As New Dictionary(Of Integer, List(Of Tuple(Of Integer, DALIDENT.HabilitacoesSecundarioNota)))

        Dim dt25 = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(DALENSINOBASICO.Tables.Matricula) _
            .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
            .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(2025) _
            .And(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).In(14, 15, 16) _
            .ExecuteDataSet().Tables(0)

        ' Reduces the 2025 enrollment rows to the student ids used to filter the historical query
        ' below.
        Dim alunos25 = dt25.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

        If alunos25.Any() = False Then Return dic

        Dim matriculas = DataTables.ToTypedList(Of DTOMatricula)(DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                                                     DALENSINOBASICO.Turma.Columns.AnoLectivo,
                                                                     DALENSINOBASICO.Matricula.Columns.DataMatricula) _
                                                                .From(DALENSINOBASICO.Tables.Matricula) _
                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsLessThan(2025) _
                .And(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(16) _
                .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(alunos25) _
                                                                 .ExecuteDataSet().Tables(0))

        ' Has one entry per earlier enrollment row, so a student with several level-16 enrollments
        ' appears several times and is tested once per entry.
        Dim alunos24 = matriculas.Select(Function(x) x.Fk_Aluno).ToList()
        Dim alunos24_0 As New List(Of Integer)
        For Each a In alunos24
            Dim aa = a
            ' Only years before 2025 were loaded, so a minimum of 2024 means the first level-16
            ' enrollment was in 2024. For example, enrollments in 2023 and 2024 give 2023 and the
            ' student is excluded, while a single 2024 enrollment gives 2024 and the student is
            ' kept.
            Dim minAno = matriculas.FindAll(Function(x) x.Fk_Aluno = aa).Min(Function(x) x.AnoLectivo)
            If minAno = 2024 Then
                alunos24_0.Add(aa)
            End If
        Next

        If alunos24_0.Any() = False Then Return dic

        Dim habs = New DALIDENT.HabilitacoesSecundarioCollection().
            Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, Comparison.In, alunos24_0).Load().GetList()

        ' Inactive qualifications are dropped here, so their ids never reach the grade query and
        ' none of their grades are checked.
        habs.RemoveAll(Function(x) x.Activo = False)

        Dim idsHab = habs.Select(Function(x) x.Pk_HabilitacoesSecundario).ToList()

        If idsHab.Any() = False Then Return dic

        Dim notas = New DALIDENT.HabilitacoesSecundarioNotaCollection().
            Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, Comparison.In, idsHab).Load().GetList()

        Dim u = New GLOBAL_.UtilService

        For Each hab In habs
            Dim ponderacao = EnsinoSecundario.SecundarioService.GetPonderacaoExame(hab.Fk_Aluno)
            For Each nota In notas.FindAll(Function(x) x.Fk_HabilitacoesSecundario = hab.Pk_HabilitacoesSecundario)
                ' Only internal exams with an exam grade and a nonzero CIF, marked as 11th or 12th
                ' year exams, are recomputed.
                If nota.ExameExterno Then Continue For

                If String.IsNullOrEmpty(nota.NotaExame) Then Continue For
                If nota.Cif = 0 Then Continue For
                If nota.Exame11Ano = False AndAlso nota.Exame12Ano = False Then Continue For

                ' The exam and final grades are stored as strings and go through
                ' UtilService.CDouble before comparison.
                Dim media = EnsinoSecundario.ClassificacoesService.CalculaMedia75x25(CDec(nota.Cif), CDec(u.CDouble(nota.NotaExame)))
                If media <> u.CDouble(nota.NotaFinal) Then
                    ' The student's list is created on the first mismatch, so students with no
                    ' mismatches never appear as keys.
                    If dic.ContainsKey(hab.Fk_Aluno) = False Then
                        dic(hab.Fk_Aluno) = New List(Of Tuple(Of Integer, DALIDENT.HabilitacoesSecundarioNota))
                    End If
                    dic(hab.Fk_Aluno).Add(Tuple.Create(media, nota))
                End If
            Next
        Next

        Return dic
    End Function
End Class
