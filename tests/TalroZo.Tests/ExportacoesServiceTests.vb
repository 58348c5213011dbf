Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.Pessoal

''' <summary>The staff exports (Pessoal.ExportacoesService): the Social Security file's records of one rate.</summary>
Public Class ExportacoesServiceTests

    ''' <summary>
    ''' Builds one Social Security line with a worker rate of 11. Only name, pay (used for both pay
    ''' fields) and employer rate vary.
    ''' </summary>
    Private Shared Function Linha(Nome As String, Remuneracao As Double, TaxaEntidade As Double) As DTOLinhaFicheiroSS
        Return New DTOLinhaFicheiroSS(0, 0, 0, 0, 1, Nome, "1980-03-07", "12345678901", "202403", "P", "P", "+", 30, "111",
                                      Remuneracao, 0, 0, Remuneracao, 11, TaxaEntidade, False, False)
    End Function

    <Fact>
    Public Sub TheRecordsOfARateAreItsHeaderItsPeopleAndItsTotalWithoutTheFilesFirstRecord()
        Dim S As New ExportacoesService
        Dim Linhas As New List(Of DTOLinhaFicheiroSS) From {Linha("Ana", 1000, 23.75), Linha("Rui", 500, 23.75), Linha("Eva", 800, 12.5)}
        ' A rate of 34.75 matches 23.75 + 11 for the first two lines. The third line's 12.5 + 11 =
        ' 23.5 drops out. The text is then split into records by line break.
        Dim Registos = S.GeraLinhasFicheiroSS(2024, 3, Linhas, 111, 34.75, "20001234567", "1", "500000000", "Escola", "202403", ".").
            ToString().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)

        ' There is one header, one R2 per line at the rate, and one closing R3.
        Assert.Equal({"R1", "R2", "R2", "R3"}, Registos.Select(Function(r) r.Substring(0, 2)).ToArray())
        Assert.StartsWith("R1200012345670001500000000Escola", Registos(0))
        ' The six characters from offset 92 of the header repeat the reference-month argument.
        Assert.Equal("202403", Registos(0).Substring(92, 6))
        ' Beneficiary record: number, name, birth date, reference month, 30 days (300), kind, 1000.00 in cents.
        Assert.StartsWith("R22000123456700011234567890" & "1Ana", Registos(1))
        Assert.EndsWith("19800307202403300" & "0 P000100000" & "0", Registos(1))
        ' Total: 1500.00, the employer's and worker's 34.75% of it (521.25), the rate 3475 and 2 records.
        Assert.Contains("99999999999" & "00000000150000" & "0" & "000000052125" & "0" & "3475" & "000002", Registos(3))
        ' No line at the rate: no records.
        Assert.Null(S.GeraLinhasFicheiroSS(2024, 3, Linhas, 111, 50, "20001234567", "1", "500000000", "Escola", "202403", "."))
    End Sub

    ' Stands for the DGT's pain.001.001.03 XSD (the school's file, not in the repository): any content under Document.
    Private Const XsdQualquerDocumento As String =
        "<xs:schema xmlns:xs='http://www.w3.org/2001/XMLSchema' targetNamespace='urn:iso:std:iso:20022:tech:xsd:pain.001.001.03' elementFormDefault='qualified'>" &
        "<xs:element name='Document'><xs:complexType><xs:sequence><xs:any processContents='skip' minOccurs='0' maxOccurs='unbounded'/></xs:sequence></xs:complexType></xs:element></xs:schema>"

    <Fact>
    Public Sub TheSepaFileToTheTreasuryPaysEachLinesAmountInEuros()
        ' A GUID-named temp folder gives each run its own schema and output paths.
        Dim Pasta = IO.Path.Combine(IO.Path.GetTempPath(), "sepa-dgt-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Pasta)
        Dim Xsd = IO.Path.Combine(Pasta, "pain.xsd"), Xml = IO.Path.Combine(Pasta, "sepa.xml")
        ' The written schema allows any content under Document, so it places no limit on what the
        ' builder emits inside.
        IO.File.WriteAllText(Xsd, XsdQualquerDocumento)
        Dim Linhas As New List(Of DTOLinhaFicheiroBanco) From {
            New DTOLinhaFicheiroBanco With {.FK_Pessoal = 7, .Numero_Processo = 70, .Nome_Funcionario = "Ana", ._IBANFuncionario = "PT50000000000000000000001", ._BICSWIFTFuncionario = "CGDIPTPL", .Valor_Receber = 1000.5},
            New DTOLinhaFicheiroBanco With {.FK_Pessoal = 8, .Numero_Processo = 80, .Nome_Funcionario = "Rui", ._IBANFuncionario = "PT50000000000000000000002", ._BICSWIFTFuncionario = "BESCPTPL", .Valor_Receber = 500}}

        Dim Bytes = (New ExportacoesService).BuildXml_SEPA_DGT_Byte(2024, 3, "Escola", "PT50078100000000000000001", "IGCPPTPL", #3/25/2024#, Linhas, Xml, Xsd, "DGT1", "12", 1, "ID1")

        ' Decoding keeps any byte-order mark as U+FEFF, so it is trimmed before parsing.
        Dim Doc = XDocument.Parse(Text.Encoding.UTF8.GetString(Bytes).TrimStart(ChrW(&HFEFF)))
        Dim Ns As XNamespace = "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"
        ' Two transactions, and a control sum of 1000.50 + 500 = 1500.50, written with a point and
        ' two decimals.
        Assert.Equal("2", Doc.Descendants(Ns + "GrpHdr").Elements(Ns + "NbOfTxs").Single().Value)
        Assert.Equal("1500.50", Doc.Descendants(Ns + "GrpHdr").Elements(Ns + "CtrlSum").Single().Value)
        ' Each amount has Ccy EUR and two decimals, in list order. The creditor IBANs follow the
        ' same order.
        Assert.Equal({"EUR:1000.50", "EUR:500.00"}, Doc.Descendants(Ns + "InstdAmt").Select(Function(a) a.Attribute("Ccy").Value & ":" & a.Value).ToArray())
        Assert.Equal({"PT50000000000000000000001", "PT50000000000000000000002"}, Doc.Descendants(Ns + "CdtrAcct").Descendants(Ns + "IBAN").Select(Function(e) e.Value).ToArray())
        ' Lines that come to nothing make no file.
        Linhas.ForEach(Sub(l) l.Valor_Receber = 0)
        ' With both amounts at 0 the result is Nothing. A new message ID is passed, while the
        ' folder and schema are reused.
        Assert.Null((New ExportacoesService).BuildXml_SEPA_DGT_Byte(2024, 3, "Escola", "PT50078100000000000000001", "IGCPPTPL", #3/25/2024#, Linhas, Xml, Xsd, "DGT1", "12", 1, "ID2"))
    End Sub

    <Fact>
    Public Sub TheAngolanTreasuryFilesLinesAreCreditTransfersWithAnEndToEndIdAndTheAmountInAmt()
        Dim Linha As New DTOLinhaFicheiroBancoMultiMoeda(0, 0, 7, 70, "Ana", "", "AO06000000000000000000001", "BAIAAOLU", "", "", "AOA", 1000.5, False, 1000.5)
        Dim Ns As XNamespace = "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"

        ' The call returns one element per line, and Single fails if there is not exactly one.
        Dim Tx = (New ExportacoesService).CreateTxLines_DGT_Angola("DGT1", New List(Of DTOLinhaFicheiroBancoMultiMoeda) From {Linha}, ".").Single()

        Assert.Equal(Ns + "CdtTrfTxInf", Tx.Name)
        ' The EndToEndId is the prefix DGT1 followed by the line's 7, giving DGT17.
        Assert.Equal("DGT17", Tx.Element(Ns + "PmtId").Element(Ns + "EndToEndId").Value)
        Dim Montante = Tx.Element(Ns + "Amt").Element(Ns + "InstdAmt")
        ' The amount keeps the line's AOA currency, and 1000.5 is written with two decimals as
        ' 1000.50.
        Assert.Equal("AOA:1000.50", Montante.Attribute("Ccy").Value & ":" & Montante.Value)
    End Sub

    <Fact>
    Public Sub AMultiCurrencyTransferStatesItsOwnCurrency()
        Dim Linha As New DTOLinhaFicheiroBancoMultiMoeda(0, 0, 7, 70, "Ana", "", "AO06000000000000000000001", "BAIAAOLU", "", "", "AOA", 250, False, 250)

        Dim Tx = (New ExportacoesService).CreateTxLines_MultiMoeda("F12", "AOA", New List(Of DTOLinhaFicheiroBancoMultiMoeda) From {Linha}, ".").Single()

        ' Unlike the DGT lines, these elements are read with no namespace. Ccy matches the AOA
        ' given to both the call and the line.
        Assert.Equal("AOA", Tx.Element("Amt").Element("InstdAmt").Attribute("Ccy").Value)
    End Sub

End Class
