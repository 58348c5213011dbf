''' <summary>
''' Links stored files to a disciplinary record through rows holding a file Guid and a record id.
''' Save writes one link row. Load selects every link row for a record and fetches each file's name,
''' caption and content through FilesService. Delete removes the link row and then its file.
''' </summary>
Public Class FicheirosRegistoDisciplinarService

    Public Shared Sub Save(ByVal d As FicheirosRegistoDisciplinar, ByVal user As String, ByVal ip As String)
        Dim ficheiro As New DAL.FicheiroRegistoDisciplinar(d.ID)
        ficheiro.Fk_Ficheiro = d.IDFile
        ficheiro.Fk_RegistoDisciplinar = d.IDLigacao
        ficheiro.Save(DAL.UtilService.BuildBy(user, ip, 50))
    End Sub

    Public Shared Function Load(ByVal idRegistoDisciplinar As Integer) As List(Of FicheirosRegistoDisciplinar)
        Dim test As New List(Of FicheirosRegistoDisciplinar)
        Dim colecao = DAL.DB.Select.From(DAL.FicheiroRegistoDisciplinar.Schema).Where(DAL.FicheiroRegistoDisciplinar.Columns.Fk_RegistoDisciplinar).IsEqualTo(idRegistoDisciplinar).ExecuteAsCollection(Of DAL.FicheiroRegistoDisciplinarCollection)()
        For Each p As DAL.FicheiroRegistoDisciplinar In colecao
            Dim ficheiro = FilesService.GetFile(p.Fk_Ficheiro)
            ' IDFile comes from the loaded file's Guid, and the numeric key becomes a string to
            ' fit ID.
            test.Add(New FicheirosRegistoDisciplinar With {.ID = CStr(p.Pk_FicheiroRegistoDisciplinar), .IDLigacao = p.Fk_RegistoDisciplinar, .Description = ficheiro.Legenda, .FileNAme = ficheiro.Nome, .IDFile = ficheiro.Guid, .File = ficheiro.File})
        Next
        Return test
    End Function

    Public Shared Sub Delete(ByVal d As FicheirosRegistoDisciplinar)
        DAL.FicheiroRegistoDisciplinar.Delete(d.ID)
        FilesService.DelFile(d.IDFile)
    End Sub

End Class
