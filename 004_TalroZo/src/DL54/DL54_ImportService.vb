' Lists the DL54 processes of a school year that can be offered for import, pairing each with the
' student's class data and name. GetAlunosParaImportar loads the processes through a short-lived
' connection. It then resolves names and classes in two batched lookups keyed by student, and
' builds one DL54_ProcessoParaImportar per process that has both.
Imports InovarDal
Imports MilaLia.Core.Extensions.Collections

Namespace DL54
Public Class DL54_ImportService

    Public Function Importar(toImport As List(Of DL54_ProcessoParaImportar)) As List(Of DL54_ProcessoParaImportar)
        Dim result As New List(Of DL54_ProcessoParaImportar)

        For Each p In toImport
            Dim pCompleto = DL54_Service.GetProcessoCompletoById(p.Processo.Id)
        Next

        Return result
    End Function

    Public Function GetAlunosParaImportar(anoLetivo As Integer) As List(Of DL54_ProcessoParaImportar)
        Dim result As New List(Of DL54_ProcessoParaImportar)
        Dim processos As New List(Of DL54_ProcessoSimples)

        ' The connection exists only for loading the processes; the Using block closes it before
        ' the name and class lookups, which do not receive it.
        Using context = IdentDataConnection.DBFactory.OpenDbConnection
            processos = DL54_Service.GetProcessosSimples(context, anoLetivo, Nothing, True)
        End Using

        If Not processos.Any Then
            Return result
        End If

        ' Deduplicating by IdAluno keeps one entry per student for the batched lookups, even when
        ' a student has several processes.
        Dim ids = processos.Distinct(Function(x) x.IdAluno).ToList
        Dim hashNomes = EnsinoBasico.UtilService.HashNomesAlunos(ids)
        Dim hashTurmas = DL54_Service_PorAplicacao.GetTurmasAlunos(ids, anoLetivo)

        For Each p In processos
            ' A process is silently skipped when its student has no class for the year or no name,
            ' so the result can be shorter than processos.
            If Not hashTurmas.ContainsKey(p.IdAluno) Then
                Continue For
            End If

            Dim turmaAluno = hashTurmas.Item(p.IdAluno)

            If Not hashNomes.ContainsKey(p.IdAluno) Then
                Continue For
            End If

            Dim nome = hashNomes.Item(p.IdAluno)
            Dim pi = New DL54_ProcessoParaImportar(p, turmaAluno.DadosTurma, nome)
            result.Add(pi)
        Next

        Return result
    End Function

End Class
End Namespace
