Imports TalroZo.AcessoMenusAlunos
Imports TalroZo.AcessoMenusAlunos.Migracoes

Public Class AcessoMenusAlunosTests

    Private Shared Function Acessos(ParamArray perfis As String()) As List(Of ConfiguracaoDeAcesso)
        ' Each profile gets one entry for the billing menu under the students administrative area,
        ' with the first three flags True and the last False.
        Return perfis.Select(Function(p) New ConfiguracaoDeAcesso("Faturação", "Área Administrativa - Alunos", p, True, True, True, False)).ToList
    End Function

    <Fact>
    Public Sub TheBillingMenusAreResetForEveryProfileButTheSupervisorsAndServices()
        Dim data = Acessos("SUPERVISOR", "PESSOAL ADMINISTRATIVO", "PESSOAL DOCENTE")
        Dim migracao As IMigrateAccess = New V14()
        ' For the teaching staff only, V14 ends with a second entry under "Área Administrativa -
        ' Diversos" and clears all four permissions on both entries, so three profiles yield four
        ' entries.
        migracao.Run(data)

        Assert.Equal(14, migracao.Version)
        Dim docente = data.Where(Function(x) x.NomePerfil = "PESSOAL DOCENTE").ToList
        Assert.Equal({"Área Administrativa - Alunos", "Área Administrativa - Diversos"}, docente.Select(Function(x) x.DescMenuPai).ToArray)
        Assert.All(docente, Sub(x) Assert.False(x.PCriar OrElse x.PEditar OrElse x.PApagar OrElse x.SoLeitura))
        ' The supervisor and the administrative staff keep the access they had.
        Assert.All(data.Where(Function(x) x.NomePerfil <> "PESSOAL DOCENTE"), Sub(x) Assert.True(x.PCriar))
        Assert.Equal(4, data.Count)
    End Sub

    <Fact>
    Public Sub ALaterMigrationSparesOnlyTheSupervisorAndARerunKeepsOneEntryPerMenu()
        Dim data = Acessos("SUPERVISOR", "PESSOAL ADMINISTRATIVO")
        Dim migracao As IMigrateAccess = New V17()
        migracao.Run(data)
        ' Running V17 twice must give the same result: the administrative staff end with one entry
        ' under each of three parent menus, and the supervisor keeps a single entry.
        migracao.Run(data)

        Dim servicos = data.Where(Function(x) x.NomePerfil = "PESSOAL ADMINISTRATIVO").ToList
        Assert.Equal({"Área Administrativa - Alunos", "Área Administrativa - Candidaturas", "Área Administrativa - Atividades"}, servicos.Select(Function(x) x.DescMenuPai).ToArray)
        Assert.Single(data.Where(Function(x) x.NomePerfil = "SUPERVISOR"))
    End Sub

End Class
