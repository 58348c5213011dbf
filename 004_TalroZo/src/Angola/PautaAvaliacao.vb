' Serves the IPautaAvaliacao grade sheet for one class and period. Listar builds one
' AvaliacaoAluno per listed student, each with one row per class discipline that merges saved
' grades with blank rows. Gravar takes such rows back and saves them per matrícula through
' Avaliacao.
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions.Collections
Namespace Angola
Public Class PautaAvaliacao
    Implements IPautaAvaliacao
    Public Sub Gravar(turmaId As Integer, periodo As Integer, professorId As Integer, notas As List(Of AvaliacaoAluno), user As String, ip As String) Implements IPautaAvaliacao.Gravar
        Dim _avaliacao As New Avaliacao
        For Each aluno As AvaliacaoAluno In notas
            ' Copies the nine grade and key fields into base Avaliacao.AvaliacaoDisciplina
            ' objects, leaving out the derived Disciplina, SituacaoId and Componente.
            Dim notasDisciplina = aluno.Notas.Select(Function(x) New Avaliacao.AvaliacaoDisciplina() With {.CAP = x.CAP, .CF = x.CF, .CPE = x.CPE, .CPP = x.CPP, .CT = x.CT, .DisciplinaId = x.DisciplinaId, .GrupoOpcaoDisciplinarId = x.GrupoOpcaoDisciplinarId, .Id = x.Id, .MAC = x.MAC}).ToList()
            ' Saves once per student on the shared Avaliacao instance; an empty notas list saves
            ' nothing.
            _avaliacao.GravarAvaliacaoMatricula(aluno.MatriculaId, periodo, professorId, notasDisciplina, user, ip)
        Next
    End Sub

    Public Function Listar(turmaId As Integer, periodo As Integer) As List(Of AvaliacaoAluno) Implements IPautaAvaliacao.Listar
        Dim retorno As New List(Of AvaliacaoAluno)
        Dim daltur As New TurmaService
        Dim dalAvaliacao As New Avaliacao
        Dim matricula As New MatriculasNovoLayoutService

        ' Loaded once and reused, so every student gets the same discipline rows in the same
        ' order.
        Dim disciplinasTurma = daltur.DaListaDisciplinasTurma(turmaId, False)
        For Each al In daltur.DaListaAlunosTurma(turmaId)
            ' Students in situation 9 are left out of the result.
            If al.FK_SituacaoMatricula = 9 Then
                Continue For
            End If
            Dim lstNotas = New List(Of AvaliacaoAluno.AvaliacaoDisciplina)()
            Dim av = dalAvaliacao.ListarAvaliacaoMatricula(al.FK_Matricula, periodo)
            Dim listasituacao = matricula.DaSituacaoDisciplinasDaMatricula(al.FK_Matricula)
            For Each d In disciplinasTurma
                ' Matches on both discipline and option group. Without a match, a blank row
                ' holding just those two ids is used, so a student graded in 2 of 3 disciplines
                ' still gets 3 rows.
                Dim tmp = av.FirstOrDefault(Function(x) x.DisciplinaId = d.PK_Disciplina AndAlso x.GrupoOpcaoDisciplinarId = d.FK_GrupoOpcaoDisciplinar)
                If tmp Is Nothing Then tmp = New Avaliacao.AvaliacaoDisciplina() With {.GrupoOpcaoDisciplinarId = d.FK_GrupoOpcaoDisciplinar, .DisciplinaId = d.PK_Disciplina}
                ' SituacaoId comes from the matrícula's per-discipline situations through Try,
                ' with 0 as the fallback argument; Componente comes from Categoria.
                lstNotas.Add(New AvaliacaoAluno.AvaliacaoDisciplina() With {.CAP = tmp.CAP, .CF = tmp.CF, .CPE = tmp.CPE, .CPP = tmp.CPP, .CT = tmp.CT, .DisciplinaId = d.PK_Disciplina, .GrupoOpcaoDisciplinarId = d.FK_GrupoOpcaoDisciplinar, .Id = tmp.Id, .MAC = tmp.MAC, .SituacaoId = listasituacao.Try(d.PK_Disciplina, 0), .Disciplina = d.Disciplina, .Componente = d.Categoria})
            Next


            retorno.Add(New AvaliacaoAluno() With {.AlunoId = al.FK_Aluno, .MatriculaId = al.FK_Matricula, .Notas = lstNotas, .Ordem = al.NumeroOrdemTurma, .Processo = al.NumeroProcesso, .Nome = al.NomeAluno, .DataSituacao = al.DataSituacao, .SituacaoId = al.FK_SituacaoMatricula})
        Next

        Return retorno
    End Function

    Public Class AvaliacaoAluno
        Public Sub New()
            Notas = New List(Of AvaliacaoDisciplina)()
        End Sub
        Public Property AlunoId As Integer
        Public Property MatriculaId As Integer
        Public Property Processo As Integer
        Public Property Ordem As Integer
        Public Property Nome As String
        Public Property SituacaoId As Integer
        Public Property DataSituacao As String
        Public Property Notas As List(Of AvaliacaoDisciplina)
        ''' <summary>
        ''' Adds the sheet's descriptive fields to the stored grade row.
        ''' </summary>
        Public Class AvaliacaoDisciplina
            Inherits Avaliacao.AvaliacaoDisciplina
            Public Property Disciplina() As String
            Public Property SituacaoId() As Integer
            Public Property Componente As String
        End Class
    End Class
End Class
End Namespace
