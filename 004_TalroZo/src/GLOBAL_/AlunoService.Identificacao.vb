Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    ''' <summary>
    ''' The student's identification (D_IdentAluno), guardian (D_EncarregadoEducacao), past enrolments and
    ''' qualifications.
    ''' </summary>
    Partial Public Class AlunoService

        ''' <summary>
        ''' Id, name and process number of each student found.
        ''' </summary>
        Public Function GetIdentificacoesSimples(idsAlunos As IEnumerable(Of Integer)) As List(Of DALDTOs.DTOAlunoIdentSimples)
            ' Filled in the order of the query rows, so callers get the students sorted by name
            ' and not in the order of idsAlunos.
            Dim res As New List(Of DALDTOs.DTOAlunoIdentSimples)
            ' A Nothing argument counts as no ids, and Distinct keeps repeated ids from being sent
            ' twice in the IN list.
            Dim ids = If(idsAlunos, Enumerable.Empty(Of Integer)()).Distinct().ToList()
            ' Returns before querying, so no statement is built with an empty IN list.
            If ids.Count = 0 Then Return res
            ' Ids with no student row add no entry, so the result can be shorter than the input.
            Dim dt = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.Nome, DALIDENT.IdentAluno.Columns.NumeroProcesso) _
                     .From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(ids) _
                     .OrderAsc(DALIDENT.IdentAluno.Columns.Nome).ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                ' Each DTO field uses the fallback passed to Try, 0 or "", for a null column.
                res.Add(New DALDTOs.DTOAlunoIdentSimples With {
                    .IdAluno = r.Try(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0),
                    .Nome = r.Try(DALIDENT.IdentAluno.Columns.Nome, ""),
                    .Processo = r.Try(DALIDENT.IdentAluno.Columns.NumeroProcesso, 0)})
            Next
            Return res
        End Function

        ''' <summary>
        ''' The birth date of each student that has one.
        ''' </summary>
        Public Function GetVariasDatasNascimento(idsAlunos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Date)
            ' Keyed by student id, so a student with no row or no recorded birth date has no key
            ' at all.
            Dim res As New Dictionary(Of Integer, Date)
            Dim ids = If(idsAlunos, Enumerable.Empty(Of Integer)()).Distinct().ToList()
            If ids.Count = 0 Then Return res
            Dim dt = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.Nascimento) _
                     .From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(ids).ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                ' Skips null birth dates, so Date.MinValue, the fallback on the next line, is not
                ' stored for them.
                If r.IsNull(DALIDENT.IdentAluno.Columns.Nascimento) Then Continue For
                res(r.Try(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)) = r.Try(DALIDENT.IdentAluno.Columns.Nascimento, Date.MinValue)
            Next
            Return res
        End Function

        ''' <summary>
        ''' The student with that process number; 0 when there is none.
        ''' </summary>
        Public Function GetPKAluno(processo As Integer) As Integer
            Return DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).From(DALIDENT.IdentAluno.Schema) _
                   .Where(DALIDENT.IdentAluno.Columns.NumeroProcesso).IsEqualTo(processo).ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' For each student and school year of the two parallel lists ("aluno#ano"), whether the student was already
        ''' enrolled in a class of that school year before anoLectivo.
        ''' </summary>
        Public Function VerificaSeAlunosTiveramAnosEscolares(pksAlunos As List(Of Integer), pksAnos As List(Of Integer), anoLectivo As Integer) As Dictionary(Of String, Boolean)
            Dim res As New Dictionary(Of String, Boolean)
            If pksAlunos Is Nothing OrElse pksAlunos.Count = 0 Then Return res
            ' The columns are aliased Fk_Aluno and Fk_Ano so that the row reader below can find
            ' them by those plain names after the join; IsLessThan is strict, so enrolments in
            ' anoLectivo itself do not count.
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno", DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName & " Fk_Ano") _
                     .From(DALENSINOBASICO.Matricula.Schema) _
                     .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                     .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(pksAlunos.Distinct().ToList()) _
                     .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsLessThan(anoLectivo) _
                     .ExecuteDataSet().Tables(0)
            ' Each earlier enrolment becomes an "aluno#ano" key: a row with student 12 and school
            ' year 7 gives "12#7", in the same format built below.
            Dim tiveram = New HashSet(Of String)(dt.Rows.Cast(Of DataRow).Select(Function(r) r.Try("Fk_Aluno", 0) & "#" & r.Try("Fk_Ano", 0)))
            ' Walks the caller's list, repeated pairs included, rather than the distinct ids that
            ' were queried.
            For i = 0 To pksAlunos.Count - 1
                ' Pairs by index: pksAlunos(i) goes with pksAnos(i), and a student past the end of
                ' pksAnos is paired with year 0.
                Dim chave = pksAlunos(i) & "#" & If(i < pksAnos.Count, pksAnos(i), 0)
                ' A pair that appears twice in the lists ends up as a single key with the same
                ' value.
                res(chave) = tiveram.Contains(chave)
            Next
            Return res
        End Function

        ''' <summary>
        ''' A new guardian record with the data of pkEncarregadoEducacao, for a new enrolment to own; 0 when there is
        ''' none to copy.
        ''' </summary>
        Public Function Get_NewPKEncEdcCopyingOtherOne(pkEncarregadoEducacao As Integer, user As String, ip As String) As Integer
            ' Ids of zero or less return 0 without touching the database.
            If pkEncarregadoEducacao <= 0 Then Return 0
            Dim original As New DALIDENT.EncarregadoEducacao(pkEncarregadoEducacao)
            ' IsNew after loading by key means no guardian row has that id, so nothing is copied.
            If original.IsNew Then Return 0
            Dim copia = original.Clone()
            ' The audit text is cut to at most 50 characters by UtilizadorIP.
            copia.Save(UtilizadorIP(user, ip))
            ' The key is read after Save, so it belongs to the copy, not to pkEncarregadoEducacao.
            Return copia.Pk_EncarregadoEducacao
        End Function

        ''' <summary>
        ''' The highest level of education (D_NivelEnsino: 2 to 5, first cycle to secondary) the student has a
        ''' qualification record of; 0 when none.
        ''' </summary>
        Public Function GetUltimoPKNivelNasHabilitacoes(pkAluno As Integer) As Integer
            ' The order of the checks matters: secondary comes first, so a student with records at
            ' several levels gets the highest one, 5, and the lower tables are never read.
            If New DALIDENT.HabilitacoesSecundario(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, pkAluno).IsLoaded Then Return 5
            If New DALIDENT.Habilitacoes3Ciclo(DALIDENT.Habilitacoes3Ciclo.Columns.Fk_Aluno, pkAluno).IsLoaded Then Return 4
            If New DALIDENT.Habilitacoes2Ciclo(DALIDENT.Habilitacoes2Ciclo.Columns.Fk_Aluno, pkAluno).IsLoaded Then Return 3
            If New DALIDENT.Habilitacoes1Ciclo(DALIDENT.Habilitacoes1Ciclo.Columns.Fk_Aluno, pkAluno).IsLoaded Then Return 2
            ' Reached only when none of the four tables has a row for the student.
            Return 0
        End Function

        ''' <summary>
        ''' The student's third-cycle qualification; Nothing when there is none.
        ''' </summary>
        Public Function DaHabilitacoesAluno3Ciclo(pkAluno As Integer) As DALDTOs.DTOHabilitacoes3Ciclo
            Dim hab As New DALIDENT.Habilitacoes3Ciclo(DALIDENT.Habilitacoes3Ciclo.Columns.Fk_Aluno, pkAluno)
            ' Returns before building the DTO when no third-cycle row exists for the student.
            If Not hab.IsLoaded Then Return Nothing
            ' A diploma date with year 1900 or earlier is sent as "", so a placeholder date is not
            ' shown.
            Return New DALDTOs.DTOHabilitacoes3Ciclo With {
                .PK_Habilitacoes3Ciclo = hab.Pk_Habilitacoes3Ciclo,
                .FK_Aluno = hab.Fk_Aluno,
                .FK_Curriculo = hab.Fk_Curriculo,
                .AnoLectivo9_Ano = hab.AnoLect9Ano,
                .Data_Diploma = If(hab.DataDiploma.Year > 1900, hab.DataDiploma.ToString("dd/MM/yyyy"), "")}
        End Function

        ''' <summary>
        ''' The student's secondary qualification in the curriculum (D_HabilitacoesSecundario) with its marks; Nothing when the
        ''' student has none in that curriculum.
        ''' </summary>
        Public Function DaHabilitacoesSecundario(idAluno As Integer, idCurriculo As Integer) As DALDTOs.DTOHabilitacoesSecundario
            ' Filters on both the student and the curriculum, so a qualification in another
            ' curriculum is not returned.
            Dim hab = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema) _
                      .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                      .And(DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo).IsEqualTo(idCurriculo) _
                      .ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()
            ' With no qualification row the marks are not queried.
            If hab Is Nothing Then Return Nothing
            Dim notas = New DALIDENT.HabilitacoesSecundarioNotaCollection() _
                        .Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, hab.Pk_HabilitacoesSecundario).Load()
            ' Every validation state of each mark starts as Correcto, which is passed six times
            ' below.
            Dim ok = DALDTOs.Validacao.Correcto
            ' A missing completion date becomes 1 Jan 1900, and an empty CompCurricular is read as
            ' False.
            Dim lista = notas.Select(Function(n) New DALDTOs.DTOHabilitacoesSecundarioNotasComCores(
                n.Pk_HabilitacoesSecundarioNotas, n.Fk_HabilitacoesSecundario, n.Fk_Disciplina, n.NomeDisciplina, n.Nota10Ano, n.Nota11Ano, n.Nota12Ano, n.NotaExame,
                n.Fk_GrupoOpcaoDisciplinar, n.Conclusao, n.NotaFinal, If(n.DataConclusaoHasValue, n.DataConclusao, New Date(1900, 1, 1)), n.Fk_TipoDisciplina, "", "", "",
                n.Cif, CBool(If(String.IsNullOrEmpty(n.CompCurricular), "False", n.CompCurricular)), ok, ok, ok, ok, ok, ok, n.Exame10Ano, n.Exame11Ano, n.Exame12Ano, n.ExameExterno)).ToList()
            ' Runs on the finished marks list, before the same list instance is handed to the DTO.
            PreencheAnosDasNotas(idAluno, lista)
            ' Val reads only a dot as the decimal separator, so "14,5" becomes "14.5" and gives
            ' 14.5, where "14,5" alone would give 14; a Nothing MediaDeAcesso gives 0.
            Return New DALDTOs.DTOHabilitacoesSecundario(hab.Pk_HabilitacoesSecundario, hab.Fk_Aluno, hab.Fk_NivelEscolar, hab.Fk_Curriculo, hab.NomeCurriculo,
                hab.AnoLect10Ano, hab.AnoLect10AnoTexto, hab.AnoLect11Ano, hab.AnoLect11AnoTexto, hab.AnoLect12Ano, hab.AnoLect12AnoTexto,
                CDbl(hab.Media), If(hab.DataDiplomaHasValue AndAlso hab.DataDiploma.Year > 1900, hab.DataDiploma.ToString("dd/MM/yyyy"), ""), lista,
                hab.Transita10Ano, hab.Transita11Ano, hab.Transita12Ano, Val(If(hab.MediaDeAcesso, "0").Replace(",", ".")), hab.EnsinoArticulado,
                hab.Pat, hab.Livro, hab.Folha, hab.Projecto, If(hab.DataProjectoHasValue, hab.DataProjecto, New Date(1900, 1, 1)), 0.0, 0.0, False, False,
                "", "", "", "", "", "", "", "", "", False, False, 0)
        End Function

        ''' <summary>
        ''' Builds the audit text for Save: the user name, followed by the IP in parentheses when
        ''' one is given.
        ''' </summary>
        Private Shared Function UtilizadorIP(user As String, ip As String) As String
            ' A Nothing user counts as "", and an empty or Nothing ip adds nothing, not even the
            ' parentheses.
            Dim s = If(user, "") & If(String.IsNullOrEmpty(ip), "", " (" & ip & ")")
            ' Keeps only the first 50 characters: a 40-character user and a 12-character ip make
            ' 40 + 2 + 12 + 1 = 55, cut to 50.
            Return If(s.Length > 50, s.Substring(0, 50), s)
        End Function

    End Class
End Namespace

Namespace EnsinoBasico
    ''' <summary>
    ''' The same service under the name the basic-education services use.
    ''' </summary>
    Public Class AlunoService
        Inherits GLOBAL_.AlunoService
    End Class
End Namespace
