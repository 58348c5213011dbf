' Sorts DTO.Matricula records into three lists, each created empty so callers can add to them at
' once, and exposes fixed integer ids in AnosMartelados. IdsAlunosAtualizado reports ids from the
' first two lists only.
Namespace Importacao.MatriculaElectronica
Public Class AnosMartelados


    Public Const IdAnoProfissional As Integer = 17
    Public Const IdAnoPIEF As Integer = 998
    Public Const IdAnoCEF As Integer = 999


End Class

Public Class AtualizarDadosResult

    Public Property Identificacao_Filiacao As List(Of DTO.Matricula) = New List(Of DTO.Matricula)
    Public Property Identificacao_Filiacao_EE As List(Of DTO.Matricula) = New List(Of DTO.Matricula)
    Public Property NaoAtualizados As List(Of DTO.Matricula) = New List(Of DTO.Matricula)

    Function IdsAlunosAtualizado() As List(Of Integer)
        ' Concat keeps order and duplicates, so an id found in both lists appears twice in the
        ' result.
        Dim t = Identificacao_Filiacao.Select(Function(x) x.Aluno_PK_Aluno).Concat(Identificacao_Filiacao_EE.Select(Function(x) x.Aluno_PK_Aluno))
        Return t.ToList
    End Function
End Class
End Namespace
