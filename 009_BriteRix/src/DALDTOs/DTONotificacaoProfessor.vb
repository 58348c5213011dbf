' Groups a list of DTONotificacoes under one teacher pair, date and type.
Namespace DALDTOs
Public Class DTONotificacaoProfessor

    Public Property Fk_ProfessorPro As Integer
    Public Property Fk_ProfessorAlunos As Integer
    Public Property Data As Date
    Public Property Tipo As String
    Public Property Notificacoes As List(Of DTONotificacoes)


    ''' <summary>
    ''' The first argument is the Alunos key and the second the Pro key, the reverse of the property
    ''' order; the list is stored by reference.
    ''' </summary>
    Public Sub New(idProfessorAlunos As Integer, idProfessorPro As Integer, dataNotificacao As Date, tipoNotificacao As String, listaNotificacoes As List(Of DTONotificacoes))
        Fk_ProfessorAlunos = idProfessorAlunos
        Fk_ProfessorPro = idProfessorPro
        Data = dataNotificacao
        Tipo = tipoNotificacao
        Notificacoes = listaNotificacoes
    End Sub

End Class
End Namespace
