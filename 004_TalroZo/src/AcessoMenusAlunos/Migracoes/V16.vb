' Gives every profile except administrator, services included, one Departamentos entry under Área
' Docente - Reuniões with all flags False, after discarding any existing one.
Imports MilaLia.Core.Extensions

Namespace AcessoMenusAlunos.Migracoes
Friend Class V16
    Implements IMigrateAccess

    Public Sub Run(ByRef data As List(Of ConfiguracaoDeAcesso)) Implements IMigrateAccess.Run

        ' The profile names are copied with ToList before the loop because RemoveAll and Add
        ' modify data.
        For Each perfil As String In data.Select(Function(x) x.NomePerfil).Distinct.ToList
            If perfil.ToUpper = Enums.GetDescription(Perfis.Administrador) Then Continue For
            'Pode apagar existe
            data.RemoveAll(Function(x) x.DescMenuPai = "Área Docente - Reuniões" AndAlso x.DescSubMenu = "Departamentos" AndAlso x.NomePerfil.ToUpper = perfil.ToUpper)
            data.Add(New ConfiguracaoDeAcesso("Departamentos", "Área Docente - Reuniões", perfil, False, False, False, False))
        Next
    End Sub

    Public Function Version() As Integer Implements IMigrateAccess.Version
        Return 16
    End Function
End Class
End Namespace
