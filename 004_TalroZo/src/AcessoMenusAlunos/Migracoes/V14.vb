' For every distinct profile name except the administrator and services profiles, replaces the
' Faturação entries under the two Área Administrativa menus with new ones whose four flags are all
' False. Each add follows a removal, so running it again still leaves one entry per menu and
' profile.
Imports MilaLia.Core.Extensions

Namespace AcessoMenusAlunos.Migracoes
Friend Class V14
    Implements IMigrateAccess

    Public Sub Run(ByRef data As List(Of ConfiguracaoDeAcesso)) Implements IMigrateAccess.Run

        ' ToList copies the names first, because the loop body changes data and a live query over
        ' it would fail.
        For Each perfil As String In data.Select(Function(x) x.NomePerfil).Distinct.ToList
            If perfil.ToUpper = Enums.GetDescription(Perfis.Administrador) Then Continue For
            If perfil.ToUpper = Enums.GetDescription(Perfis.Servicos) Then Continue For
            'Pode apagar existe
            data.RemoveAll(Function(x) x.DescMenuPai = "Área Administrativa - Alunos" AndAlso x.DescSubMenu = "Faturação" AndAlso x.NomePerfil.ToUpper = perfil.ToUpper)
            data.RemoveAll(Function(x) x.DescMenuPai = "Área Administrativa - Diversos" AndAlso x.DescSubMenu = "Faturação" AndAlso x.NomePerfil.ToUpper = perfil.ToUpper)

            data.Add(New ConfiguracaoDeAcesso("Faturação", "Área Administrativa - Alunos", perfil, False, False, False, False))
            data.Add(New ConfiguracaoDeAcesso("Faturação", "Área Administrativa - Diversos", perfil, False, False, False, False))
        Next
    End Sub

    Public Function Version() As Integer Implements IMigrateAccess.Version
        Return 14
    End Function
End Class
End Namespace
