' Pairs one accommodation measure with the subjects it applies to. Each subject is a
' DL54_Disciplina extended with the list of student ids it covers.
Namespace DL54
    Public Class AcomodacoesAlunosDisciplinas
        Public Property Acomodacao As DL54_Medida
        Public Property DisciplinaAlunos As List(Of DL54_DisciplinaIdsAlunos)
    End Class

    Public Class DL54_DisciplinaIdsAlunos
        Inherits DL54_Disciplina
        Public Property IdsAlunos As List(Of Integer)
        Public Sub New(id As Integer, idGrupo As Integer, idTipo As Integer, idsAlunos As List(Of Integer))
            MyBase.New(id, idGrupo, idTipo)
            Me.IdsAlunos = idsAlunos
        End Sub
    End Class
End Namespace
