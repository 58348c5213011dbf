Imports System.Reflection

Public Class AdendaGestaoServiceTests

    <Fact>
    Public Sub AStudentWithALaterDeliveryRowForTheAddendumIsMarkedAndCounted()
        Dim linhas As New List(Of AdendaGestaoService.InfoExcel) From {
            New AdendaGestaoService.InfoExcel With {.IdAdenda = 7, .Tipo = 1, .DataSumario = #2024-03-04#, .NumeroProcesso = 12, .Nome = "Ana"},
            New AdendaGestaoService.InfoExcel With {.IdAdenda = 7, .Tipo = 1, .DataSumario = #2024-03-04#, .NumeroProcesso = 12, .Nome = "Ana", .DataEntrega = #2024-03-06#}}
        ' GenerateExcel is private and Shared, so the test reaches it by reflection, passing the
        ' rows and a class name.
        Dim gera = GetType(AdendaGestaoService).GetMethod("GenerateExcel", BindingFlags.NonPublic Or BindingFlags.Static)

        ' Two rows for the same student and addendum collapse into one sheet row. The row with a
        ' DataEntrega supplies the "X" mark and the count of 1, which appears both in that row and
        ' in the Total footer.
        Dim folha = CType(gera.Invoke(Nothing, New Object() {linhas, "Turma"}), List(Of ManageExcel.PretyXLS2007.Cell()))

        ' Title, header, Ana's row and the footer: process, name, the addendum's mark, total.
        Assert.Equal({"12", "Ana", "X", "1"}, folha(2).Select(Function(c) c.Value).ToArray())
        Assert.Equal({"Total", "1"}, folha(3).Select(Function(c) c.Value).ToArray())
    End Sub

End Class
