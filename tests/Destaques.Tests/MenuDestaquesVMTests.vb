Imports System.Reflection
Imports System.Runtime.Serialization
Imports Destaques.Destaques

''' <summary>
''' The view-model's notice rules, run on a SeccaoDeDestaquesDaAplicacao handed to it in place of
''' the one its constructor loads from SQL Server.
''' </summary>
Public Class MenuDestaquesVMTests

    Private Shared Function VmOn(seccao As SeccaoDeDestaquesDaAplicacao) As MenuDestaquesVM
        Dim vm = DirectCast(FormatterServices.GetUninitializedObject(GetType(MenuDestaquesVM)), MenuDestaquesVM)
        GetType(MenuDestaquesVM).GetField("objGlobal", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(vm, seccao)
        Return vm
    End Function

    <Fact>
    Public Sub ANoticeIsCreatedInactiveInItsSectionAndTheFirstActiveOneIsShown()
        Dim seccao As New SeccaoDeDestaquesDaAplicacao(2024, "P")
        Dim vm = VmOn(seccao)
        vm.SetNomeSeccao1("Avisos")
        vm.SetNomeSeccao2("Eventos")

        Dim a = vm.CriarDestaque("Avisos", "Matrículas", "<b>Abertas</b>", 1)
        Dim b = vm.CriarDestaque("Avisos", "Exames", "Calendário", 1)
        Dim c = vm.CriarDestaque("Eventos", "Festa", "Sábado", 3)

        Assert.Equal("Avisos", vm.DaNomeSeccao1())
        Assert.Equal("Eventos", vm.DanomeSeccao2())
        Assert.Equal({a, b}, vm.DaListaDestaquesSeccao1())
        ' Any section number other than 1 goes to section 2.
        Assert.Equal({c}, vm.DaListaDestaquesSeccao2())
        Assert.False(a.Ativo)
        Assert.Equal("", vm.DaDestaqueAtivo1().Titulo)

        b.Ativo = True
        a.Ativo = True
        Dim shown = vm.DaDestaqueAtivo1()
        Assert.Equal("Matrículas", shown.Titulo)
        Assert.Equal("<b>Abertas</b>", shown.Mensagem)
        ' The shown notice is a copy: changing it leaves the section's list alone.
        shown.Titulo = "outro"
        Assert.Equal("Matrículas", a.Titulo)
    End Sub

    <Fact>
    Public Sub DeactivatingASectionLeavesABlankNoticeToShow()
        Dim vm = VmOn(New SeccaoDeDestaquesDaAplicacao(2024, "P"))
        vm.CriarDestaque("S", "T", "M", 2).Ativo = True
        vm.CriarDestaque("S", "T2", "M2", 2).Ativo = True

        vm.DesativaDestaque2()

        Assert.All(vm.DaListaDestaquesSeccao2(), Sub(d) Assert.False(d.Ativo))
        Dim shown = vm.DaDestaqueAtivo2()
        Assert.NotNull(shown)
        Assert.Equal({"", "", "", "False"}, {shown.NomeSeccao, shown.Titulo, shown.Mensagem, shown.Ativo.ToString()})
    End Sub

    <Fact>
    Public Sub DeletingRemovesOnlyThatNotice()
        Dim vm = VmOn(New SeccaoDeDestaquesDaAplicacao(2024, "P"))
        Dim a = vm.CriarDestaque("S", "T", "M", 1)
        Dim b = vm.CriarDestaque("S", "T", "M", 1)

        vm.ApagaDestaque1(b)
        ' A notice that is not in the list (an equal copy is another object) changes nothing.
        vm.ApagaDestaque1(New Destaque("S", "T", "M", False))

        Assert.Equal({a}, vm.DaListaDestaquesSeccao1())
    End Sub

    <Fact>
    Public Sub TheKeyJoinsProgramAndSchoolYear()
        Assert.Equal("P#Destaques#5", MenuDestaquesVM.GeraChave(5, "P"))
    End Sub

End Class
