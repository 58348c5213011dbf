' For each distinct profile except administrator, replaces two entries with fresh ones whose flags
' are all False: Pré-inscrições under the candidaturas menu and Atividades under the activities
' menu. Each add follows a removal of matching entries, so a second run does not duplicate them.
Imports MilaLia.Core.Extensions

Namespace AcessoMenusAlunos.Migracoes
Friend Class V17
    Implements IMigrateAccess

    Public Sub Run(ByRef data As List(Of ConfiguracaoDeAcesso)) Implements IMigrateAccess.Run

        For Each perfil As String In data.Select(Function(x) x.NomePerfil).Distinct.ToList
            If perfil.ToUpper = Enums.GetDescription(Perfis.Administrador) Then Continue For
            'Pode apagar existe
            data.RemoveAll(Function(x) x.DescMenuPai = "Área Administrativa - Candidaturas" AndAlso x.DescSubMenu = "Pré-inscrições" AndAlso x.NomePerfil.ToUpper = perfil.ToUpper)
            ' Services is not skipped here, unlike V14 and V15, so it also gets these denied
            ' entries.
            data.Add(New ConfiguracaoDeAcesso("Pré-inscrições", "Área Administrativa - Candidaturas", perfil, False, False, False, False))
            'Pode apagar existe
            data.RemoveAll(Function(x) x.DescMenuPai = "Área Administrativa - Atividades" AndAlso x.DescSubMenu = "Atividades" AndAlso x.NomePerfil.ToUpper = perfil.ToUpper)
            data.Add(New ConfiguracaoDeAcesso("Atividades", "Área Administrativa - Atividades", perfil, False, False, False, False))
        Next
    End Sub

    Public Function Version() As Integer Implements IMigrateAccess.Version
        Return 17
    End Function
End Class
End Namespace
