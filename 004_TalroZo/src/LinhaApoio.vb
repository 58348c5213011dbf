''' <summary>
''' A line of a student's support file (A_LinhasApoio): the difficulty it addresses, its strategy, when it
''' was proposed and closed, and its state, as FichaApoioAluno loads them.
''' </summary>
Public Class LinhaApoio
    Public Property PK_LinhaApoio As Integer
    Public Property FK_Dificuldade As Integer
    Public Property FK_FichaApoio As Integer
    Public Property Estrategia As String
    Public Property PropostoEm As Date?
    Public Property EncerradoEm As Date?
    Public Property Estado As Integer

    Public Sub New(pkLinhaApoio As Integer, fkDificuldade As Integer, fkFichaApoio As Integer, estrategia As String, propostoEm As Date?, encerradoEm As Date?, estado As Integer)
        Me.PK_LinhaApoio = pkLinhaApoio
        Me.FK_Dificuldade = fkDificuldade
        Me.FK_FichaApoio = fkFichaApoio
        Me.Estrategia = estrategia
        Me.PropostoEm = propostoEm
        Me.EncerradoEm = encerradoEm
        Me.Estado = estado
    End Sub
End Class
