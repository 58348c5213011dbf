' Resets the Candidaturas submenu of Área Administrativa to a single entry with every flag False
' for each profile except administrator and services.
Imports MilaLia.Core.Extensions

Namespace AcessoMenusAlunos.Migracoes
Friend Class V15
    Implements IMigrateAccess

    Public Sub Run(ByRef data As List(Of ConfiguracaoDeAcesso)) Implements IMigrateAccess.Run

        For Each perfil As String In data.Select(Function(x) x.NomePerfil).Distinct.ToList
            If perfil.ToUpper = Enums.GetDescription(Perfis.Administrador) Then Continue For
            If perfil.ToUpper = Enums.GetDescription(Perfis.Servicos) Then Continue For
            'Pode apagar existe
            data.RemoveAll(Function(x) x.DescMenuPai = "Área Administrativa" AndAlso x.DescSubMenu = "Candidaturas" AndAlso x.NomePerfil.ToUpper = perfil.ToUpper)
            data.Add(New ConfiguracaoDeAcesso("Candidaturas", "Área Administrativa", perfil, False, False, False, False))
        Next
    End Sub

    Public Function Version() As Integer Implements IMigrateAccess.Version
        Return 15
    End Function
End Class
End Namespace
