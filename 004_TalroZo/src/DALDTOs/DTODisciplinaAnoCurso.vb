Namespace DALDTOs

''' <summary>
''' DTO para guardar os dados de uma disciplina associada a um ano de escolaridade de 
'''     um curso
''' </summary>
''' <remarks></remarks>
Public Class DTODisciplinaAnoCurso

    Public Property PK_Disciplina As Integer

    Public Property PK_DistribuicaoCurricular As Integer

    Public Property Nome As String

    ''' <summary>
    ''' Not set by the constructor; it stays 0 until the caller assigns it.
    ''' </summary>
    Public Property GrauToSave As Integer

    Public Sub New(pkDisciplina As Integer, pkDistribuicaoCurricular As Integer, nome As String)
        Me.PK_Disciplina = pkDisciplina
        Me.PK_DistribuicaoCurricular = pkDistribuicaoCurricular
        Me.Nome = nome
    End Sub

End Class
End Namespace
