Imports System.Reflection
Imports TalroZo.BELVONO

Public Class BelvonoDataLoaderTests

    <Fact>
    Public Sub AParishCodeMissingFromTheMapIsLoggedAndMappedTo0()
        Dim loader As New V3.DataLoader()
        Dim campo = Function(nome As String) GetType(V3.DataLoader).GetField(nome, BindingFlags.NonPublic Or BindingFlags.Instance)
        ' The private parish map is keyed by the integer code and filled by reflection, so no data
        ' source is needed.
        campo("_freguesias").SetValue(loader, New Dictionary(Of Integer, V2.Entidades.D_Freguesia) From {
            {110101, New V2.Entidades.D_Freguesia With {.IdFreguesia = 110101, .Freguesia = "Sé"}}})
        Dim porCodigo = GetType(V3.DataLoader).GetMethod("GetIdFreguesiaByCodMisi", BindingFlags.NonPublic Or BindingFlags.Instance)

        ' A known code is parsed from text and returns its parish id. An unknown code returns 0,
        ' and its text is recorded in the logger's Freguesias list.
        Assert.Equal(110101, porCodigo.Invoke(loader, New Object() {"110101"}))
        Assert.Equal(0, porCodigo.Invoke(loader, New Object() {"999999"}))
        Assert.Equal({"999999"}, CType(campo("_logger").GetValue(loader), V2.LogManager).Freguesias)
    End Sub

End Class
