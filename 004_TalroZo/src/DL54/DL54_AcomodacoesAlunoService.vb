' Reads a student's DL54 accommodation assignments through OrmLite queries and reshapes them into
' view models for three screens: one discipline's measures, the student's disciplines with
' accommodations, and a class's measures with the students per discipline. Each public entry point
' runs its own filtered query on IdentDataConnection and passes the rows to a private builder. The
' builders fetch measure definitions from DL54_AcomodacoesService and names from UtilService, then
' join them to the assignment rows in memory. Both write helpers map view items back to
' DL54_AcomodacaoAluno rows and persist them.
Imports InovarDal.IdentOrmModel
Imports InovarDal
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.EnsinoBasico
Imports ServiceStack.OrmLite

Namespace DL54
Public Class DL54_AcomodacoesAlunoService

    ''' <summary>
    ''' Deletes before saving, so a row in both sets ends up saved. Either step is skipped when its
    ''' sequence is empty, and the user is passed to SaveAll.
    ''' </summary>
    Private Shared Sub SaveAcomodacoesAluno(db As Data.IDbConnection, toSave As IEnumerable(Of DL54_AcomodacaoAluno), toDelete As IEnumerable(Of DL54_AcomodacaoAluno), user As String)
        If toDelete.Any() Then db.DeleteByIds(Of DL54_AcomodacaoAluno)(toDelete.Select(Function(x) x.Id))
        If toSave.Any() Then db.SaveAll(toSave, user)
    End Sub

    ''' <summary>
    ''' With loadAll, the measure list comes from LoadAtivas for the school year, which is also
    ''' given the assigned ids. Otherwise only the assigned measures are loaded, which gives a view
    ''' of just what was applied.
    ''' </summary>
    Public Shared Function GetAcomodacoesAlunoDisciplina(dados As DadosAlunoDisciplina, loadAll As Boolean) As List(Of DL54_AlunoAcomodacoes)
        Dim alunoAcomodacoes As New List(Of DL54_AlunoAcomodacoes)

        Dim acomodacoesAluno = GetAcomodacoesAluno(dados.IdMatricula, dados.AplicacaoOrigem, dados.Disciplina.Id, dados.Disciplina.IdGrupo, dados.Disciplina.IdTipo)

        Dim acomodacoes As New List(Of DL54_Medida)
        If (loadAll) Then
            acomodacoes = DL54_AcomodacoesService.LoadAtivas(dados.AnoLetivo, acomodacoesAluno.Select(Function(x) x.IdAcomodacao).Distinct.ToList)
        Else
            acomodacoes = DL54_AcomodacoesService.LoadByIds(acomodacoesAluno.Select(Function(x) x.IdAcomodacao).Distinct)
        End If

        ' A lookup yields an empty sequence for an unknown key, so unassigned measures get Nothing
        ' below. If a measure has several rows, only the first supplies Id, professor and date.
        Dim lookupAlunos = acomodacoesAluno.ToLookup(Function(x) x.IdAcomodacao)
        For Each acomodacao In acomodacoes
            Dim atribuida = lookupAlunos(acomodacao.Id).FirstOrDefault

            ' Inactive measures are kept only when already assigned to the student. A deactivated
            ' measure with no row for this discipline is hidden; one that was applied earlier
            ' still shows.
            If Not acomodacao.Ativa AndAlso atribuida Is Nothing Then
                Continue For
            End If

            Dim AcAluno = New DL54_AlunoAcomodacoes(acomodacao)
            If Not atribuida Is Nothing Then
                AcAluno.Id = atribuida.Id
                AcAluno.IdProfessor = atribuida.IdProfessor
                AcAluno.Data = atribuida.Data
            End If

            alunoAcomodacoes.Add(AcAluno)
        Next

        Return alunoAcomodacoes
    End Function

    Public Shared Function GetDisciplinasAlunoComAcomodacoesAnoLetivo(anoLetivo As Integer, idAluno As Integer) As List(Of DL54_AlunoAcomodacoesDisciplina)
        Dim acomodacoesAluno = GetAcomodacoesAlunoAnoLetivo(idAluno, anoLetivo)
        Return GetDisciplinasAlunoComAcomodacoes(acomodacoesAluno)
    End Function

    ''' <summary>
    ''' Only idMatricula and aplicacao filter the query; the result covers every discipline of that
    ''' enrolment.
    ''' </summary>
    Public Shared Function GetDisciplinasAlunoComAcomodacoes(anoLetivo As Integer, idTurma As Integer, idAluno As Integer, idMatricula As Integer, aplicacao As AppItem) As List(Of DL54_AlunoAcomodacoesDisciplina)
        Dim disciplinasComAcomodacoes As New List(Of DL54_AlunoAcomodacoesDisciplina)

        Dim acomodacoesAluno = GetAcomodacoesAluno(idMatricula, aplicacao)
        Return GetDisciplinasAlunoComAcomodacoes(acomodacoesAluno)
    End Function

    Private Shared Function GetDisciplinasAlunoComAcomodacoes(acomodacoesAluno As List(Of DL54_AcomodacaoAluno)) As List(Of DL54_AlunoAcomodacoesDisciplina)
        Dim disciplinasComAcomodacoes As New List(Of DL54_AlunoAcomodacoesDisciplina)

        ' A null or empty input returns an empty list and avoids the name lookups below.
        If acomodacoesAluno Is Nothing OrElse Not acomodacoesAluno.Any() Then Return disciplinasComAcomodacoes

        Dim idsProfessores = acomodacoesAluno.Select(Function(x) x.IdProfessor).Distinct
        ' Professor names for all rows are resolved in one call, before grouping.
        Dim dicProfessores = UtilService.HashNomesProfessores(idsProfessores)

        ' Rows are grouped by source application because Profissional discipline names come from a
        ' different lookup than other applications.
        Dim acomodacoesAlunosPorAplicacao = acomodacoesAluno.GroupBy(Function(x) x.AplicacaoOrigem)
        For Each acomodacoesAplicacao In acomodacoesAlunosPorAplicacao
            Dim idsDisciplinas = acomodacoesAplicacao.Select(Function(x) x.IdDisciplina).Distinct
            Dim dicDisciplinas As New Dictionary(Of Integer, String)
            Dim aplicacao = acomodacoesAplicacao.First.AplicacaoOrigem
            If aplicacao = AppItem.EB_Profissional Then
                dicDisciplinas = UtilService.HashNomesDisciplinasProfissional(idsDisciplinas)
            Else
                dicDisciplinas = UtilService.HashNomesDisciplinas(idsDisciplinas)
            End If

            ' Anonymous type with Key fields, so rows group by value on discipline plus group,
            ' giving one result item per pair.
            Dim acomodacoesPorDisciplinaGrupo = acomodacoesAplicacao.GroupBy(Function(x) New With {Key .IdDisciplina = x.IdDisciplina, Key .IdGrupo = x.IdGrupo})
            For Each acomodacoes In acomodacoesPorDisciplinaGrupo
                ' The most recent row by Data supplies the identity fields, the update date and
                ' the first professor in the list.
                Dim ordered = acomodacoes.OrderByDescending(Function(x) x.Data)
                Dim last = ordered.First

                ' A discipline id missing from the name dictionary leaves the name empty, and the
                ' group suffix is not added either.
                Dim nomeDisciplina = ""
                If dicDisciplinas.ContainsKey(last.IdDisciplina) Then
                    nomeDisciplina = dicDisciplinas(last.IdDisciplina)
                    If aplicacao = AppItem.EB_Secundario Then
                        nomeDisciplina &= UtilService.ConstroiGrupoOpcaoDisciplinar(last.IdGrupo, False)
                    End If
                End If

                Dim professores As New List(Of String)
                ' Professors are taken in newest-first order with duplicates removed. Ids without
                ' a resolved name are skipped, so the joined string can hold fewer names than
                ' professors.
                For Each idProfessor In ordered.Distinct(Function(x) x.IdProfessor)
                    If dicProfessores.ContainsKey(idProfessor) Then
                        professores.Add(dicProfessores(idProfessor))
                    End If
                Next

                Dim strProfessores = String.Join(",", professores.ToArray)

                ' Emission date is the earliest row and update date the latest. For rows dated 2,
                ' 5 and 9, emitida is 2 and updateDate is 9.
                Dim emitida = acomodacoes.Min(Function(x) x.Data)
                Dim updateDate = last.Data
                ' Counts distinct measures, not rows: three rows with measure ids 5, 5 and 7 give
                ' 2.
                Dim nAc = acomodacoes.Select(Function(x) x.IdAcomodacao).Distinct.Count
                Dim dis = New DadosAlunoDisciplina(last.IdAluno, last.AnoLetivo, last.IdTurma, last.AplicacaoOrigem, last.IdMatricula, last.IdDisciplina, last.IdGrupo, last.IdTipoDisciplina, nomeDisciplina)

                Dim acDisciplinaProfessor = New DL54_AlunoAcomodacoesDisciplina(dis, strProfessores, emitida, updateDate, nAc)

                disciplinasComAcomodacoes.Add(acDisciplinaProfessor)
            Next
        Next

        Return disciplinasComAcomodacoes
    End Function
    Private Shared Function GetAcomodacoesAlunoAnoLetivo(idAluno As Integer, anoLetivo As Integer) As List(Of DL54_AcomodacaoAluno)
        Return IdentDataConnection.Select(Of DL54_AcomodacaoAluno)(Function(x) x.IdAluno = idAluno AndAlso x.AnoLetivo = anoLetivo)
    End Function

    Private Shared Function GetAcomodacoesAluno(idMatricula As Integer, aplicacaoOrigem As Integer) As List(Of DL54_AcomodacaoAluno)
        Return IdentDataConnection.Select(Of DL54_AcomodacaoAluno)(Function(x) x.IdMatricula = idMatricula AndAlso x.AplicacaoOrigem = aplicacaoOrigem)
    End Function

    Private Shared Function GetAcomodacoesAluno(idMatricula As Integer, aplicacaoOrigem As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoDisciplina As Integer) As List(Of DL54_AcomodacaoAluno)
        Return IdentDataConnection.Select(Of DL54_AcomodacaoAluno)(Function(x) x.IdMatricula = idMatricula AndAlso
                    x.AplicacaoOrigem = aplicacaoOrigem AndAlso
                    x.IdDisciplina = idDisciplina AndAlso
                    x.IdGrupo = idGrupo AndAlso
                    x.IdTipoDisciplina = idTipoDisciplina)
    End Function

    ''' <summary>
    ''' Student and discipline context comes from dados; only Id, professor, measure and date come
    ''' from each item. An item's Id is kept, so an existing row is updated rather than duplicated
    ''' when saved.
    ''' </summary>
    Private Shared Function AcomodacaoAlunoToBD(dados As DadosAlunoDisciplina, source As IEnumerable(Of DL54_AlunoAcomodacoes)) As List(Of DL54_AcomodacaoAluno)
        Return source.Select(Of DL54_AcomodacaoAluno)(Function(a) New DL54_AcomodacaoAluno(a.Id,
                                                                                       dados.IdAluno, dados.AnoLetivo, dados.IdTurma, dados.AplicacaoOrigem,
                                                                                        dados.IdMatricula, dados.Disciplina.Id, dados.Disciplina.IdGrupo, dados.Disciplina.IdTipo,
                                                                                        a.IdProfessor, a.Acomodacao.Id, a.Data)).ToList()
    End Function

    ''' <summary>
    ''' These three entry points differ only in the filter: class plus student, class plus
    ''' discipline, or the whole class, each within one application.
    ''' </summary>
    Public Shared Function GetAcomodacoesTurmaAlunoDisciplinas(app As Integer, idTurma As Integer, idAluno As Integer) As List(Of AcomodacoesAlunosDisciplinas)
        Dim acAlunos As List(Of DL54_AcomodacaoAluno) = IdentDataConnection.Select(Of DL54_AcomodacaoAluno)(Function(x) x.AplicacaoOrigem = app AndAlso x.IdTurma = idTurma AndAlso x.IdAluno = idAluno)
        Return GetAcomodacoesTurmaAlunoDisciplinas(acAlunos)
    End Function

    Public Shared Function GetAcomodacoesTurmaDisciplinaAluno(app As Integer, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipoDisciplina As Integer) As List(Of AcomodacoesAlunosDisciplinas)
        Dim acAlunos As List(Of DL54_AcomodacaoAluno) = IdentDataConnection.Select(Of DL54_AcomodacaoAluno)(Function(x) x.AplicacaoOrigem = app AndAlso x.IdTurma = idTurma AndAlso x.IdDisciplina = idDisciplina AndAlso x.IdGrupo = idGrupo AndAlso x.IdTipoDisciplina = idTipoDisciplina)
        Return GetAcomodacoesTurmaAlunoDisciplinas(acAlunos)
    End Function

    Public Shared Function GetAcomodacoesTurma(app As Integer, idTurma As Integer) As List(Of AcomodacoesAlunosDisciplinas)
        Dim acAlunos As List(Of DL54_AcomodacaoAluno) = IdentDataConnection.Select(Of DL54_AcomodacaoAluno)(Function(x) x.AplicacaoOrigem = app AndAlso x.IdTurma = idTurma)
        Return GetAcomodacoesTurmaAlunoDisciplinas(acAlunos)
    End Function

    ''' <summary>
    ''' Turns per-student rows into per-measure groups: each measure lists the disciplines where it
    ''' was applied and the students in each.
    ''' </summary>
    Private Shared Function GetAcomodacoesTurmaAlunoDisciplinas(acAlunos As List(Of DL54_AcomodacaoAluno)) As List(Of AcomodacoesAlunosDisciplinas)
        Dim lstAcDisciplinasAlunos As New List(Of AcomodacoesAlunosDisciplinas)
        ' No rows means no measure lookup and an empty list.
        If Not acAlunos.HasItems Then Return lstAcDisciplinasAlunos

        Dim acomodacoes = DL54_AcomodacoesService.LoadByIds(acAlunos.Select(Function(x) x.IdAcomodacao).Distinct)

        Dim acAlunoPorAcomodacao = acAlunos.ToLookup(Function(x) x.IdAcomodacao)

        ' The loop runs over the loaded measures, so an assigned id that LoadByIds does not return
        ' produces no entry.
        For Each ac In acomodacoes
            Dim acsAlunos = acAlunoPorAcomodacao(ac.Id).ToList
            If Not acsAlunos.Any() Then Continue For

            Dim acAluno = acsAlunos.First

            Dim itemAcAlunosDisciplina As New AcomodacoesAlunosDisciplinas
            itemAcAlunosDisciplina.Acomodacao = ac
            itemAcAlunosDisciplina.DisciplinaAlunos = New List(Of DL54_DisciplinaIdsAlunos)

            ' Grouping by discipline, group and type keeps the same discipline in different groups
            ' or types as separate entries.
            For Each itemAgrupadoDis In acsAlunos.GroupBy(Function(x) New With {Key .IdDisciplina = x.IdDisciplina, Key .IdGrupo = x.IdGrupo, Key .IdTipoDisciplina = x.IdTipoDisciplina})
                ' Distinct student ids: two rows for student 8 and one for student 9 in one
                ' discipline give [8, 9].
                Dim ids As List(Of Integer) = itemAgrupadoDis.Select(Function(x) x.IdAluno).Distinct.ToList()
                Dim discAccAlunos As New DL54_DisciplinaIdsAlunos(itemAgrupadoDis.Key.IdDisciplina, itemAgrupadoDis.Key.IdGrupo, itemAgrupadoDis.Key.IdTipoDisciplina, ids)
                itemAcAlunosDisciplina.DisciplinaAlunos.Add(discAccAlunos)
            Next

            lstAcDisciplinasAlunos.Add(itemAcAlunosDisciplina)
        Next

        Return lstAcDisciplinasAlunos
    End Function

End Class
End Namespace
