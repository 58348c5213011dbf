' Pairs a teacher key and name with a list of group strings.
Namespace DALDTOs
Public Class DtoListaProfessoresGruposApoio

    Public Property pkProfessor As Integer
    Public Property nomeProfessor As String
    ''' <summary>
    ''' Only the constructor can assign this, through its backing field, but the List it refers to
    ''' can still be modified.
    ''' </summary>
    Public ReadOnly Property listaGruposProfessor As List(Of String)
    Public Sub New(pkProfessor As Integer, nomeProfessor As String, listaGruposPrpfessor As List(Of String))
        Me.pkProfessor = pkProfessor
        Me.nomeProfessor = nomeProfessor
        _listaGruposProfessor = listaGruposPrpfessor

    End Sub

End Class
End Namespace
