Imports System.Collections.Generic

Namespace DALDTOs

''' <summary>
''' DTO para guardar os dados a apresentar para cada aluno na view de atribuição de situações 
'''     a disciplinasnuma matrcioa
''' </summary>
''' <remarks></remarks>
Public Class DTOAlunoParaSituacaoDisciplina

    Public Property Ordem As Integer

    Public Property Nome As String

    Public Property PK_Aluno As Integer

    Public Property Disciplinas As List(Of DTODisciplinaParaSituacaoDisciplina)

    Public Property PK_Matricula As Integer

    Public Sub New(ordem As Integer, nome As String, pkAluno As Integer, disciplinas As List(Of DTODisciplinaParaSituacaoDisciplina), pkMatricula As Integer)
        Me.Ordem = ordem
        Me.Nome = nome
        Me.PK_Aluno = pkAluno
        ' The caller's list is stored as is, not copied, so later changes to it show here; Nothing
        ' stays Nothing.
        Me.Disciplinas = disciplinas
        Me.PK_Matricula = pkMatricula
    End Sub

End Class
End Namespace
