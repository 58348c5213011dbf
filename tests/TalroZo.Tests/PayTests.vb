Imports TalroZo.EXP_Pessoal_IGEFE
Imports TalroZo.Pessoal

Public Class PayTests

    <Fact>
    Public Sub TheIrsTableFollowsMaritalStatusHoldersDisabilityAndRetirement()
        Assert.Equal("I", MapaToIgefe.MapTabelaIRS(False, 1, "N", False))
        Assert.Equal("I", MapaToIgefe.MapTabelaIRS(True, 2, "N", False))
        Assert.Equal("III", MapaToIgefe.MapTabelaIRS(True, 1, "N", False))
        Assert.Equal("VI", MapaToIgefe.MapTabelaIRS(True, 1, "S", False))
        Assert.Equal("IV", MapaToIgefe.MapTabelaIRS(False, 0, "s", False))
        Assert.Equal("VIII", MapaToIgefe.MapTabelaIRS(True, 1, "N", True))
        Assert.Equal("IX", MapaToIgefe.MapTabelaIRS(False, 1, "S", True))
        ' Surrounding spaces and letter case are ignored.
        Assert.True(MapaToIgefe.IsCasadoParaIRS(" casado "))
        Assert.False(MapaToIgefe.IsCasadoParaIRS("Solteiro"))
    End Sub

    <Fact>
    Public Sub PlaceCodesArePaddedOrCutToTheirOfficialLength()
        ' The district is padded to 2 digits and a blank county becomes four zeros. The parish
        ' loses its dots, giving 6 digits. Category 40 becomes 99 when the flag is True, and 0
        ' becomes 99 in any case.
        Assert.Equal("07", MapaToIgefe.MapDistrito("7"))
        Assert.Equal("0000", MapaToIgefe.MapConcelho(""))
        Assert.Equal("110608", MapaToIgefe.MapFreguesia("11.06.08"))
        Assert.Equal("99", MapaToIgefe.MapCategoriaProfissional("40", True))
        Assert.Equal("40", MapaToIgefe.MapCategoriaProfissional("40", False))
        Assert.Equal("99", MapaToIgefe.MapCategoriaProfissional("0", False))
    End Sub

    ''' <summary>
    ''' Builds a one-row table for person 7 with the export flag and a termination date, or DBNull
    ''' when there is none.
    ''' </summary>
    Private Shared Function LinhaPessoa(Optional cessou As Object = Nothing, Optional exportar As Boolean = True) As DataRow
        Dim T As New DataTable
        T.Columns.Add("PK_Pessoal", GetType(Integer))
        T.Columns.Add("ExportarParaIGEFE", GetType(Boolean))
        T.Columns.Add("DataCessacaoFuncao", GetType(Date))
        Return T.Rows.Add(7, exportar, If(cessou, DBNull.Value))
    End Function

    <Fact>
    Public Sub APersonIsSentUnlessUnmarkedGoneBeforeThePeriodOrUnpaidWhenPayIsChecked()
        Dim S As New FicheiroIGEFEUtilsService
        ' For 2024 and "2023/24", an unmarked person is not sent. A termination on 30/06/2023 is
        ' not sent, while one on 01/03/2024 still is. With the fourth argument True, even a 2017
        ' termination is sent. When pay is checked (sixth argument True), only ids in the list are
        ' sent.
        Assert.True(S.checkEnviaPessoa(LinhaPessoa(), 2024, "2023/24", False, 0, False, Nothing))
        Assert.False(S.checkEnviaPessoa(LinhaPessoa(exportar:=False), 2024, "2023/24", False, 0, False, Nothing))
        Assert.False(S.checkEnviaPessoa(LinhaPessoa(New Date(2023, 6, 30)), 2024, "2023/24", False, 0, False, Nothing))
        Assert.True(S.checkEnviaPessoa(LinhaPessoa(New Date(2024, 3, 1)), 2024, "2023/24", False, 0, False, Nothing))
        Assert.True(S.checkEnviaPessoa(LinhaPessoa(New Date(2017, 3, 1)), 2024, "2023/24", True, 0, False, Nothing))
        Assert.False(S.checkEnviaPessoa(LinhaPessoa(), 2024, "2023/24", False, 0, True, New List(Of Integer) From {8}))
        Assert.True(S.checkEnviaPessoa(LinhaPessoa(), 2024, "2023/24", False, 0, True, New List(Of Integer) From {7}))
    End Sub

    <Fact>
    Public Sub AFundRequestItemGroupsItsValuesByPersonAndDescription()
        Dim T As New DataTable
        For Each C In {"Mes", "FonteFinanciamento", "FK_Rubrica", "CF"}
            T.Columns.Add(C, GetType(Integer))
        Next
        T.Columns.Add("Actividade", GetType(String))
        T.Columns.Add("Docente", GetType(String))
        T.Columns.Add("Descricao", GetType(String))
        T.Columns.Add("Valor", GetType(Double))
        T.Rows.Add(3, 111, 1, 123456789, "282", "S", "Vencimento", 1000.1)
        T.Rows.Add(3, 111, 1, 123456789, "282", "S", "Vencimento", 200.2)
        T.Rows.Add(3, 111, 2, 123456789, "282", "S", "Horas", 50)
        T.Rows.Add(3, 111, 1, 987654321, "282", "N", "Vencimento", 700)
        T.Rows.Add(3, 123, 1, 555555555, "282", "S", "Vencimento", 900)

        ' The filter keeps month 3, source 111, activity "282" and item 1. This drops the
        ' source-123 row and the item-2 row and leaves two people.
        Dim L = New FicheiroIGEFEUtilsService().GetFuncRubrica_Abonos(3, 111, "282", 1, T)
        Assert.Equal(2, L.Count)
        Dim Doc = L.Single(Function(f) f.nif = 123456789)
        ' Docente "S" maps to type "1" and "N" to type "2". The two "Vencimento" lines of 1000.1
        ' and 200.2 are summed into one line of 1200.3.
        Assert.Equal("1", Doc.tp_func)
        Assert.Equal(1200.3, Doc.linhas.Single().valor, 2)
        Assert.Equal("2", L.Single(Function(f) f.nif = 987654321).tp_func)
    End Sub

    <Fact>
    Public Sub ADeductionWithNoRetroactiveMarkCountsUnderThePlainItemOnly()
        Dim T As New DataTable
        For Each C In {"Mes", "FonteFinanciamento", "TipoDesconto", "CF"}
            T.Columns.Add(C, GetType(Integer))
        Next
        T.Columns.Add("Actividade", GetType(String))
        T.Columns.Add("Descricao", GetType(String))
        T.Columns.Add("Valor", GetType(Double))
        T.Rows.Add(3, 111, 4, 123456789, "282", "CGA", 165)

        Dim S As New FicheiroIGEFEUtilsService
        ' A type-4 deduction described "CGA" counts under the plain item when the flag is False.
        ' With the flag True, nothing is listed.
        Assert.Equal(165.0, S.GetFuncRubrica_Descontos(3, 111, "282", 4, False, T).Single().linhas.Single().valor)
        Assert.Empty(S.GetFuncRubrica_Descontos(3, 111, "282", 4, True, T))
    End Sub

    <Fact>
    Public Sub AnOvertimeHourCountsInTheCellOfItsKindAndYear()
        ' Each of the first five flag combinations below is matched by one counter that reads 1.
        ' H2D must stay at 0.
        Dim A As New ContagemCelulaHorasExtra
        ImportacaoHorasExtraService.AcumulaNaCelula(A, True, False, True, True, False)
        ImportacaoHorasExtraService.AcumulaNaCelula(A, True, True, False, True, False)
        ImportacaoHorasExtraService.AcumulaNaCelula(A, True, False, False, False, True)
        ImportacaoHorasExtraService.AcumulaNaCelula(A, False, True, True, True, False)
        ImportacaoHorasExtraService.AcumulaNaCelula(A, False, False, False, False, True)
        ImportacaoHorasExtraService.AcumulaNaCelula(A, False, False, False, False, False)
        Assert.Equal(1, A.H1D_L)
        Assert.Equal(1, A.H2N_L)
        Assert.Equal(1, A.H2D_LR)
        Assert.Equal(1, A.H1N)
        Assert.Equal(1, A.H2D_AA)
        Assert.Equal(0, A.H2D)
    End Sub

    <Fact>
    Public Sub ATerminationGoesWithItsReasonKeyAndNoReasonIsLeftOut()
        ' Reason 4 maps to "4" and reason 0 maps to an empty text. The zip name is the code, the
        ' month padded to two digits and the year, read from Item2 of the tuple.
        Assert.Equal("4", FicheiroIGEFEUtilsService.MapCodigosCessFuncoes(4))
        Assert.Equal("", FicheiroIGEFEUtilsService.MapCodigosCessFuncoes(0))
        Dim Nome = New FicheiroIGEFEUtilsService().GetCaminho_NomeZip_VersaoSoftware_IGEFE("c:\x", 3, 2024, "123456", "1.0")
        Assert.Equal("123456_03_2024.zip", Nome.Item2)
    End Sub


End Class
