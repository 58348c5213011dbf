' Consolidates a student's secondary-school qualification records and closes enrolments, and flags
' students whose qualification grades look incomplete. Merging goes through
' DaHabilitacoesParaUnificacao, which lists a student's qualifications on official courses, and
' then Verifica, which runs once for each fixed pair of old and new curriculum ids. Verifica moves
' the old qualification's grade rows onto the new one and collapses rows sharing a discipline into
' one merged row. MassDeleteHabsAluno applies this to one student, and MassDeleteHabsTurma applies
' it to every active student of a class. EncerraAluno recalculates grades and closes a student
' year by year before running the cleanup routines.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Avaliacoes.Logica.Avaliacoes
Imports System.Linq
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports ManuaisEscolares

Namespace ValidacaoTurma
    Partial Public Class ValidacaoTurmaService

        ''' <summary>
        ''' Builds at most one validation record per student, tagged with the class's designation,
        ''' year and school year, for students who have a discipline grade flagged as incomplete.
        ''' </summary>
        Private Function VerificaAlunosComNotaFinalEFaltaDeNotas(ByVal turmaAtual As Turma, _
                                                                ByVal identificacoes As List(Of IdentAluno)) _
                                                                As List(Of RegistoDeValidacao)

            Dim registos As New List(Of RegistoDeValidacao)

            Dim listaDisc As List(Of HabilitacoesSecundarioNota) = listaHabilitacoesDisc
            ' A row is flagged when it has a non-empty final grade other than "E" or "E)", an
            ' empty exam grade and a Cif of 0.
            Dim listaDiscComProblema = listaDisc.FindAll(Function(x) Not x.NotaFinal.IsIn("E", "E)") AndAlso Not x.NotaFinal = "" _
                                                             AndAlso x.NotaExame = "" AndAlso x.Cif = 0)
            For Each notaDisc As HabilitacoesSecundarioNota In listaDiscComProblema
                Dim idHabilitacao As Integer = notaDisc.Fk_HabilitacoesSecundario
                ' Grade rows are linked to a student through their parent qualification in the
                ' class-level qualification list.
                Dim habilitacao As HabilitacoesSecundario = listaHabilitacoes.Find(Function(x) x.Pk_HabilitacoesSecundario = idHabilitacao)
                Dim ident As IdentAluno = identificacoes.Find(Function(x) x.Pk_IdentAluno = habilitacao.Fk_Aluno)

                ' A student with several flagged disciplines still gets a single record, because a
                ' later match finds the existing record and adds nothing.
                Dim registo = registos.Find(Function(x) x.IdentAluno.Pk_IdentAluno = ident.Pk_IdentAluno)
                If registo IsNot Nothing Then

                Else
                    registos.Add(New RegistoDeValidacao(ident.Nome, ident.NumeroProcesso,
                                                        turmaAtual.Designacao, turmaAtual.Fk_Ano,
                                                        turmaAtual.AnoLectivo,
                                                        Anomalias.AlunosComFaltaNotasNasHabilitacoes))
                End If
            Next
            Return registos
        End Function


        Public Sub EncerraAluno(ByVal idAluno As Integer, user As String, ip As String)
            ' Selects each distinct enrolment of the student in classes with year id 14, 15 or 16,
            ' together with the class and its school year, sorted by school year ascending.
            Dim qrMatriculasAluno As DataTable = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula, Turma.Columns.Pk_Turma, _
                                              Turma.Columns.AnoLectivo).From(Matricula.Schema) _
              .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
              .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
              .And(Turma.Columns.Fk_Ano).In(14, 15, 16) _
              .OrderAsc(Turma.Columns.AnoLectivo) _
              .ExecuteDataSet().Tables(0)
            Dim avaliacao As New AvaliacaoSecundario
            Dim encerramentoService As New EnsinoSecundario.EncerramentoService
            ' The student is loaded once, because the closing service is keyed by process number
            ' and school year rather than by id.
            Dim aluno = New IdentAluno(idAluno)
            ' Grades are calculated and saved for each enrolment before that school year is
            ' closed, and earlier years are handled before later ones.
            For Each row As DataRow In qrMatriculasAluno.Rows
                Dim idTurma As Integer = row(Turma.Columns.Pk_Turma)
                Dim idMatricula As Integer = row(Matricula.Columns.Pk_Matricula)
                Dim anoLetivoMatricula As Integer = row(Turma.Columns.AnoLectivo)
                avaliacao.CalculaEGuardaNotasMatricula(idMatricula, idTurma, user, ip)
                encerramentoService.EncerraAluno(aluno.NumeroProcesso, anoLetivoMatricula, "Validacao Turma Secundario", "")
            Next

            ' These cleanups run once, after every enrolment has been processed.
            ApagarFormacaoCivicaHabilitacoes()
            ApagaZerosDasHabilitacoes()
            ConverteNotasExame()
        End Sub

        Public Sub MassDeleteHabsAluno(ByVal ident As IdentAluno)
            Dim habsParaUnificar = DaHabilitacoesParaUnificacao(ident.Pk_IdentAluno)

            ' Each call merges one old/new curriculum pair, and does nothing unless the student
            ' has a qualification on both curricula.
            Verifica(habsParaUnificar, 200, 278)
            Verifica(habsParaUnificar, 201, 279)
            Verifica(habsParaUnificar, 202, 280)
            Verifica(habsParaUnificar, 203, 281)
        End Sub

        Public Sub MassDeleteHabsTurma(ByVal idTurma As Integer)
            Dim turmaSelecionada As New Turma(idTurma)
            ' Collects the distinct student ids with an enrolment line of situation 1 or 8 in the
            ' class, reached through curricular offer, shift offer and enrolment line.
            Dim idsAlunos As List(Of Integer) = DB.Select(Matricula.Columns.Fk_Aluno).From(Turma.Schema) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
                .ExecuteDataSet().Tables(0).Distinct(Matricula.Columns.Fk_Aluno)

            ' Loads all matching students in one query, then merges each student's qualifications
            ' independently using the same four curriculum pairs as MassDeleteHabsAluno.
            Dim idents = New IdentAlunoCollection().Where(IdentAluno.Columns.Pk_IdentAluno, Comparison.In, idsAlunos).Load.GetList
            For Each ident In idents
                Dim habsParaUnificar = DaHabilitacoesParaUnificacao(ident.Pk_IdentAluno)
                Verifica(habsParaUnificar, 200, 278)
                Verifica(habsParaUnificar, 201, 279)
                Verifica(habsParaUnificar, 202, 280)
                Verifica(habsParaUnificar, 203, 281)
            Next

        End Sub

        ''' <summary>
        ''' Merges a student's qualification on curriculum idCursoAntigo into the one on
        ''' idCursoRecente, using the first match of each in the list.
        ''' </summary>
        Private Sub Verifica(h As List(Of HabilitacaoParaUnificar), ByVal idCursoAntigo As Integer, ByVal idCursoRecente As Integer)
            Dim habAntiga = h.Find(Function(x) x.idCurriculo = idCursoAntigo)
            Dim habNova = h.Find(Function(x) x.idCurriculo = idCursoRecente)

            ' If either qualification is missing, the method returns with no changes.
            If habNova Is Nothing OrElse habAntiga Is Nothing Then Exit Sub

            If habAntiga IsNot Nothing AndAlso habNova IsNot Nothing Then
                ' Re-parents every grade row of the old qualification onto the new one and saves
                ' them in one batch, so the duplicate scan below sees both sets together.
                Dim notas = New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, _
                                                                            habAntiga.IDHabilitacao).Load()

                For Each nota As HabilitacoesSecundarioNota In notas
                    nota.Fk_HabilitacoesSecundario = habNova.IDHabilitacao
                Next
                notas.BatchSave()
            End If


            ' The grades are reloaded after the batch save so that the list holds the moved rows
            ' and the new qualification's own rows.
            Dim notasHabNova As List(Of HabilitacoesSecundarioNota) = _
                    New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, _
                    habNova.IDHabilitacao).Load().GetList()
            Dim disciplinasNaNovaHab As DataView = notasHabNova.ToDataTable.DefaultView
            ' ToTable with distinct=True yields one row per (discipline, option group, discipline
            ' type) triple. Each triple is then rebuilt as a single new row, even when it had only
            ' one source row.
            Dim disciplinasParaUnificar As DataTable = disciplinasNaNovaHab.ToTable(True, _
                                                                                   HabilitacoesSecundarioNota.Columns.Fk_Disciplina, _
                                                                                    HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar, _
                                                                                    HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina)

            For Each rowDisc As DataRow In disciplinasParaUnificar.Rows
                Dim idDisc As Integer = rowDisc(HabilitacoesSecundarioNota.Columns.Fk_Disciplina)
                Dim idGO As Integer = rowDisc(HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar)
                Dim idTipo As Integer = rowDisc(HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina)
                Dim notasDisc = notasHabNova.FindAll(Function(x) x.Fk_Disciplina = idDisc AndAlso x.Fk_GrupoOpcaoDisciplinar = idGO AndAlso _
                                                     x.Fk_TipoDisciplina = idTipo)
                If notasDisc.Count < 1 Then
                    'Não há duplicação de disciplinas! (Não eliminar)
                Else
                    'Encontrou duplicação de disciplinas 
                    Dim nota10, nota11, nota12, cif, exame, notaFinal, conclusao As String
                    nota10 = ""
                    nota11 = ""
                    nota12 = ""
                    cif = ""
                    exame = ""
                    notaFinal = ""
                    Dim dataConc As New Date(1900, 1, 1)
                    Dim e11, e12 As Boolean
                    e11 = False
                    e12 = False
                    conclusao = ""
                    For Each nt As HabilitacoesSecundarioNota In notasDisc

                        'Deixar a primeira nota não vazia

                        If nota10 = "" Then nota10 = nt.Nota10Ano
                        ' The kept values are first filled from the first row, or from any later
                        ' row while they are still empty.
                        If nota11 = "" Then nota11 = nt.Nota11Ano
                        If nota12 = "" Then nota12 = nt.Nota12Ano
                        If cif = "" Then cif = nt.Cif
                        If exame = "" Then exame = nt.NotaExame
                        If notaFinal = "" Then notaFinal = nt.NotaFinal
                        Dim not10, not11, not12, ncif, notExame, notFinal As Double
                        ' Non-numeric kept values count as 0 here, so a numeric grade from any row
                        ' can replace them.
                        not10 = If(IsNumeric(nota10), CDbl(nota10), 0)
                        not11 = If(IsNumeric(nota11), CDbl(nota11), 0)
                        not12 = If(IsNumeric(nota12), CDbl(nota12), 0)
                        ncif = If(IsNumeric(cif), CDbl(cif), 0)
                        notExame = If(IsNumeric(exame), CDbl(exame), 0)
                        notFinal = If(IsNumeric(notaFinal), CDbl(notaFinal), 0)

                        Dim not10Dup, not11Dup, not12Dup, ncifDup, notExameDup, notFinalDup As Double
                        not10Dup = If(IsNumeric(nt.Nota10Ano), CDbl(nt.Nota10Ano), 0)
                        not11Dup = If(IsNumeric(nt.Nota11Ano), CDbl(nt.Nota11Ano), 0)
                        not12Dup = If(IsNumeric(nt.Nota12Ano), CDbl(nt.Nota12Ano), 0)
                        ncifDup = If(IsNumeric(nt.Cif), nt.Cif, 0)
                        notExameDup = If(IsNumeric(nt.NotaExame), CDbl(nt.NotaExame), 0)
                        notFinalDup = If(IsNumeric(nt.NotaFinal), CDbl(nt.NotaFinal), 0)

                        ' A higher numeric value replaces the kept one, stored back as text. For
                        ' example, with Nota10Ano rows "12" then "15", nota10 goes "12" → "15".
                        If not10Dup > not10 Then nota10 = not10Dup
                        If not11Dup > not11 Then nota11 = not11Dup
                        If not12Dup > not12 Then nota12 = not12Dup
                        If ncifDup > ncif Then cif = ncifDup
                        If notExameDup > notExame Then exame = notExameDup
                        If notFinalDup > notFinal Then notaFinal = notFinalDup

                        ' The marks "E", "E)", "NS", "S" and "SB" replace the kept value only
                        ' while it is not numeric, so a numeric grade always wins. Rows "14" then
                        ' "E" keep "14", and rows "E" then "14" end with "14".
                        If nt.Nota10Ano.IsIn("E", "E)", "NS", "S", "SB") And Not IsNumeric(nota10) Then nota10 = nt.Nota10Ano
                        If nt.Nota11Ano.IsIn("E", "E)", "NS", "S", "SB") And Not IsNumeric(nota11) Then nota11 = nt.Nota11Ano
                        If nt.Nota12Ano.IsIn("E", "E)", "NS", "S", "SB") And Not IsNumeric(nota12) Then nota12 = nt.Nota12Ano
                        If nt.NotaExame.IsIn("E", "E)", "NS", "S", "SB") And Not IsNumeric(exame) Then exame = nt.NotaExame
                        If nt.NotaFinal.IsIn("E", "E)", "NS", "S", "SB") And Not IsNumeric(notaFinal) Then notaFinal = nt.NotaFinal
                        ' Each valid date overwrites the previous one, so the last row with a date
                        ' wins.
                        If IsDate(nt.DataConclusao) Then _
                            dataConc = nt.DataConclusao

                        ' The exam flags end true if any row has them true, and the conclusion
                        ' keeps the first non-empty value.
                        If Not e11 Then e11 = nt.Exame11Ano
                        If Not e12 Then e12 = nt.Exame12Ano
                        If conclusao = "" Then conclusao = nt.Conclusao


                        'apagar disc duplicada
                        HabilitacoesSecundarioNota.Delete(nt.Pk_HabilitacoesSecundarioNotas)
                    Next
                    'Apagar habilitacao
                    HabilitacoesSecundario.Delete(habAntiga.IDHabilitacao)

                    ' The discipline is loaded only to copy its full name onto the new row.
                    Dim dis = New Disciplina(idDisc)

                    Dim hsnovo = New HabilitacoesSecundarioNota
                    hsnovo.Fk_HabilitacoesSecundario = habNova.IDHabilitacao
                    hsnovo.Fk_Disciplina = idDisc
                    hsnovo.NomeDisciplina = If(dis IsNot Nothing, dis.NomeExtenso, "")
                    hsnovo.Nota10Ano = nota10
                    hsnovo.Nota11Ano = nota11
                    hsnovo.Nota12Ano = nota12
                    hsnovo.NotaExame = exame
                    hsnovo.NotaFinal = notaFinal
                    hsnovo.DataConclusao = dataConc
                    hsnovo.Conclusao = conclusao
                    hsnovo.Fk_GrupoOpcaoDisciplinar = idGO
                    hsnovo.Fk_TipoDisciplina = idTipo
                    ' Cif is held as text during the merge and converted back to a number on save.
                    hsnovo.Cif = CDbl(cif)
                    hsnovo.Exame11Ano = e11
                    hsnovo.Exame12Ano = e12
                    hsnovo.Save()
                End If
            Next

        End Sub


        ''' <summary>
        ''' Returns (qualification id, curriculum code, student id) for each of the student's
        ''' secondary qualifications whose curriculum matches an official course.
        ''' </summary>
        Private Function DaHabilitacoesParaUnificacao(ByVal idAluno As Integer) As List(Of HabilitacaoParaUnificar)
            Dim habs As New List(Of HabilitacaoParaUnificar)

            ' Official courses are those with teaching level 5 and a non-zero CursoOficial flag,
            ' and they are matched by Codigo_Interno.
            Dim cursosOf As List(Of Curso) = DB.Select().From(Curso.Schema) _
                .Where(Curso.Columns.Fk_NivelEnsino).IsEqualTo(5) _
                .And(Curso.Columns.CursoOficial).IsNotEqualTo(0).ExecuteAsCollection(Of CursoCollection).GetList

            Dim todasHabs = New HabilitacoesSecundarioCollection() _
                .Where(HabilitacoesSecundario.Columns.Fk_Aluno, idAluno).Load()
            For Each hab In todasHabs
                Dim idCurso As Integer = hab.Fk_Curriculo
                Dim currOf = cursosOf.Find(Function(x) x.Codigo_Interno = idCurso)
                ' Qualifications on any other curriculum are skipped, so Verifica never merges
                ' them.
                If currOf Is Nothing Then Continue For

                habs.Add(New HabilitacaoParaUnificar(hab.Pk_HabilitacoesSecundario, currOf.Codigo_Interno, hab.Fk_Aluno))
            Next

            Return habs

        End Function

    End Class
End Namespace
