Namespace SubDL54_Responsaveis
    ''' <summary>
    ''' A person responsible for the measures or the transition plan, and the subject they teach.
    ''' </summary>
    Public Class Responsavel
        Public Property Nome As String
        Public Property Disciplina As String

        Public Sub New(nome As String, disciplina As String)
            Me.Nome = nome
            Me.Disciplina = disciplina
        End Sub
    End Class
End Namespace
