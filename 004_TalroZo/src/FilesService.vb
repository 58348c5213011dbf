''' <summary>
''' The files TalroZo's services attach (DALDTOs.Ficheiro, keyed by ID), kept in 009's file store
''' (BriteRix.FilesService, DALIMAGENS.Ficheiro).
''' </summary>
Public Class FilesService

    Public Shared Function SaveFile(f As DALDTOs.Ficheiro) As String
        Return BriteRix.FilesService.SaveFile(New BriteRix.Ficheiro With {.Guid = f.ID, .Nome = f.Nome, .Legenda = f.Legenda, .File = f.File})
    End Function

    Public Shared Function GetFile(id As String) As DALDTOs.Ficheiro
        Dim f = BriteRix.FilesService.GetFile(id)
        Return New DALDTOs.Ficheiro With {.ID = f.Guid, .Nome = f.Nome, .Legenda = f.Legenda, .File = f.File}
    End Function

    Public Shared Sub DelFile(id As String)
        BriteRix.FilesService.DelFile(id)
    End Sub

End Class
