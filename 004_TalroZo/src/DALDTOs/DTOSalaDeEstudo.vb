Namespace DALDTOs
''' <summary>
''' A study room of one school year, with its subject links.
''' </summary>
Public Class DTOSalaDeEstudo
    Public Property PK_SalaDeEstudo As Integer
    Public Property DescricaoSalaDeEstudo As String
    Public Property ListaDeDisciplinas As List(Of DTODisciplinaSalaDeEstudo)
    Public Property AnoLetivo As Integer
    Public Property FK_Turma As Integer

    Public Sub New(pkSalaDeEstudo As Integer, descricao As String, listaDeDisciplinas As List(Of DTODisciplinaSalaDeEstudo), anoLetivo As Integer, fkTurma As Integer)
        Me.PK_SalaDeEstudo = pkSalaDeEstudo
        Me.DescricaoSalaDeEstudo = descricao
        Me.ListaDeDisciplinas = listaDeDisciplinas
        Me.AnoLetivo = anoLetivo
        Me.FK_Turma = fkTurma
    End Sub

    ''' <summary>
    ''' Points every subject link at this room's key (a new room has it only once saved).
    ''' </summary>
    Public Sub SetPKs_SalaDeEstudo()
        For Each disciplina In ListaDeDisciplinas
            disciplina.FK_SalaDeEstudo = PK_SalaDeEstudo
        Next
    End Sub
End Class

End Namespace
