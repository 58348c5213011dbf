''' <summary>
''' Copies a Ficheiro to and from a DALIMAGENS.Ficheiro, using the Guid as the key for saving,
''' loading and deleting.
''' </summary>
Public Class FilesService

    Public Shared Function SaveFile(ByVal f As Ficheiro) As String
        Dim file As New DALIMAGENS.Ficheiro(f.Guid)
        file.Id = f.Guid
        file.Nome = f.Nome
        file.FicheiroX = f.File
        file.Legenda = f.Legenda
        file.Save()
        ' Returns the caller's own Guid, so the key is known before the save runs.
        Return f.Guid
    End Function

    Public Shared Function GetFile(ByVal guid As String) As Ficheiro
        Dim file As New DALIMAGENS.Ficheiro(guid)
        Return New Ficheiro With {.Guid = file.Id, .File = file.FicheiroX, .Legenda = file.Legenda, .Nome = file.Nome}
    End Function

    Public Shared Sub DelFile(guid As String)
        DALIMAGENS.Ficheiro.Delete(guid)
    End Sub

End Class
