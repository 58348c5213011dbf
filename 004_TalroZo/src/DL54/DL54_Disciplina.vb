' Identifies a subject by id, group id and type id. A named variant adds full and short names and
' a list of shift offer ids. The variant's shorter constructor chains to the longer one, so a new
' instance gets a list even when none is given.
Namespace DL54
    Public Class DL54_Disciplina
        Public Property Id As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipo As Integer
        Public Sub New(id As Integer, idGrupo As Integer, idTipo As Integer)
            Me.Id = id
            Me.IdGrupo = idGrupo
            Me.IdTipo = idTipo
        End Sub

    End Class

    Public Class DL54_DisciplinaComNome
        Inherits DL54_Disciplina
        Public Property NomeExtenso As String
        Public Property NomeReduzido As String
        Public Property IdsOfertaTurnos As List(Of Integer)
        Public Sub New(id As Integer, idGrupo As Integer, idTipo As Integer, nomeExtenso As String, nomeReduzido As String)
            ' Passes a fresh empty list, so IdsOfertaTurnos starts empty rather than Nothing.
            Me.New(id, idGrupo, idTipo, nomeExtenso, nomeReduzido, New List(Of Integer))
        End Sub

        Public Sub New(id As Integer, idGrupo As Integer, idTipo As Integer, nomeExtenso As String, nomeReduzido As String, idsOfertasTurnos As List(Of Integer))
            MyBase.New(id, idGrupo, idTipo)
            Me.NomeExtenso = nomeExtenso
            Me.NomeReduzido = nomeReduzido
            ' The list reference is stored as given, so later changes the caller makes to it are
            ' seen here.
            Me.IdsOfertaTurnos = idsOfertasTurnos
        End Sub
    End Class
End Namespace
