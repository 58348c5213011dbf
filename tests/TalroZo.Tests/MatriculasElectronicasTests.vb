Imports System.IO
Imports System.Text
Imports System.Xml
Imports TalroZo.Importacao.MatriculaElectronica
Imports TalroZo.Importacao.MatriculaElectronica.DTO

Public Class MatriculasElectronicasTests

    <Fact>
    Public Sub ThePhotosGoToTheApplicationsWithTheirIdAndTheFailuresAreListedByName()
        Dim ana As New Matricula With {.Aluno_ID_Matricula_Str = "M-1", .Aluno_NomeProprio = "Ana Sousa"}
        Dim rui As New Matricula With {.Aluno_ID_Matricula_Str = "M-2", .Aluno_NomeProprio = "Rui Dias"}
        Dim semFoto As New Matricula With {.Aluno_ID_Matricula_Str = "M-3", .Aluno_NomeProprio = "Eva Reis"}
        Dim fotos As New Dictionary(Of String, ValidationResult(Of Byte())) From {
            {"M-1", ValidationResult(Of Byte()).ValidResult(New Byte() {1, 2, 3})},
            {"M-2", ValidationResult(Of Byte()).NotValidResult("ficheiro corrompido", Nothing)}}
        Dim erros As New List(Of String)

        ImportadorMatriculasFicheiro.AplicarFotos({ana, rui, semFoto}.ToList(), fotos, erros)

        Assert.Equal(New Byte() {1, 2, 3}, ana.Aluno_FotoByte)
        Assert.Null(rui.Aluno_FotoByte)
        Assert.Null(semFoto.Aluno_FotoByte)
        Assert.Equal({"Rui Dias - ficheiro corrompido"}, erros)
    End Sub

    <Fact>
    Public Sub AFileOfAnotherShapeOrYearStopsTheWholeRead()
        Dim raizDesconhecida = Assert.Throws(Of InvalidOperationException)(Function() Ler("<Outra/>"))
        Assert.Contains("raiz 'Outra'", raizDesconhecida.Message)

        Dim semMatricula = Assert.Throws(Of InvalidOperationException)(Function() Ler("<ListaMatriculas_V2><TotalMatriculas>1</TotalMatriculas></ListaMatriculas_V2>"))
        Assert.Contains("sem elemento <Matricula>", semMatricula.Message)

        Dim outroElemento = Assert.Throws(Of InvalidOperationException)(Function() Ler("<ListaMatriculas><Matricula><Candidatura/></Matricula></ListaMatriculas>"))
        Assert.Contains("[Candidatura]", outroElemento.Message)

        Dim anoDesconhecido = Assert.Throws(Of InvalidOperationException)(Function() Ler(
            "<ListaMatriculas><Matricula><Matricula_V2><IdMatricula>77</IdMatricula>" &
            "<Aluno><NomeProprio>Ana</NomeProprio><Apelido>Sousa</Apelido></Aluno>" &
            "<Escola><Colocado>Sim</Colocado><AnoEscolaridade>13</AnoEscolaridade></Escola>" &
            "</Matricula_V2></Matricula></ListaMatriculas>"))
        Assert.Contains("('13') para o aluno 'Ana Sousa' (IdMatricula 77)", anoDesconhecido.Message)
    End Sub

    <Fact>
    Public Sub AMatriculaHoldingRegularAndTransferApplicationsStopsTheRead()
        Dim misto = Assert.Throws(Of InvalidOperationException)(Function() Ler(
            "<ListaMatriculas><Matricula><Matricula_V2><IdMatricula>1</IdMatricula></Matricula_V2>" &
            "<MatriculaT_V2><IdMatricula>2</IdMatricula></MatriculaT_V2></Matricula></ListaMatriculas>"))
        Assert.Contains("[Matricula_V2, MatriculaT_V2]", misto.Message)
    End Sub

    Private Shared Function Ler(xml As String) As ImportadorMatriculasFicheiro.ResultadoImportacao2026
        Using s As New MemoryStream(Encoding.UTF8.GetBytes(xml))
            Return ImportadorMatriculasFicheiro.Ler(s, 5)
        End Using
    End Function

    <Fact>
    Public Sub ThePortalsTextsAreNormalisedAsTheImportStoresThem()
        Assert.True(MatriculasBaseBase.StringToBool("Sim"))
        Assert.True(MatriculasBaseBase.StringToBool("TRUE"))
        Assert.True(MatriculasBaseBase.StringToBool("1"))
        Assert.False(MatriculasBaseBase.StringToBool("Não"))
        Assert.False(MatriculasBaseBase.StringToBool(Nothing))

        Assert.Equal("4700", MatriculasBaseBase.TrataCP4("4700"))
        Assert.Equal("0000", MatriculasBaseBase.TrataCP4("47O0"))
        Assert.Equal("000", MatriculasBaseBase.TrataCP3("1-2"))
        Assert.Equal("", MatriculasBaseBase.TrataCP3(""))

        Assert.Equal("abcde", MatriculasBaseBase.TrataTexto("abcdefg", 5))
        Assert.Equal("abc", MatriculasBaseBase.TrataTexto("abc", 5))

        Dim aluno = Elemento("<Aluno><Morada> Rua A </Morada><NumPorta>12</NumPorta><AndarLado>2 Esq</AndarLado></Aluno>")
        Assert.Equal("Rua A N.12 2 Esq", MatriculasBaseBase.TrataMorada(aluno))
        Assert.Equal("", MatriculasBaseBase.TrataMorada(Elemento("<Aluno><NumPorta>12</NumPorta></Aluno>")))
        Assert.Equal("12", MatriculasBaseBase.TryGetInnerText(aluno("NumPorta"), "0"))
        Assert.Equal("0", MatriculasBaseBase.TryGetInnerText(aluno("Cp4"), "0"))
    End Sub

    <Fact>
    Public Sub EmploymentCode10BecomesNineAndAddressLineBreaksAreDropped()
        Assert.Equal(9, MatriculasBaseBase.TrataSituacaoEmprego(10, False))
        Dim aluno = Elemento("<Aluno><Morada>Rua A</Morada><NumPorta>12" & vbCrLf & "</NumPorta></Aluno>")
        Assert.Equal("Rua A N.12", MatriculasBaseBase.TrataMorada(aluno))
    End Sub

    <Fact>
    Public Sub TheConsentsGivenBecomeTheirCodesInTheMappingsOrder()
        Dim candidatura = Elemento("<Matricula_V2><Consentimentos><ConsentimentoC>sim</ConsentimentoC>" &
                                   "<ConsentimentoA>true</ConsentimentoA><ConsentimentoB>não</ConsentimentoB></Consentimentos></Matricula_V2>")
        Assert.Equal({"CNS_8", "CNS_2"}, MatriculasBaseBase.ParseConsentimentosFromXml(candidatura))
        Assert.Null(MatriculasBaseBase.ParseConsentimentosFromXml(Elemento("<Matricula_V2/>")))
    End Sub

    <Fact>
    Public Sub TheDocumentTypeComesFromTheNumberBeforeThePortalsCode()
        Dim tipos = MatriculasBaseBase.DaTipoDoc()
        Assert.Equal(55, MatriculasBaseBase.GetTipoDoc("12345678", "12", tipos))
        Assert.Equal(CInt(TipoIdentificacaoEnum.BI), MatriculasBaseBase.GetTipoDoc("1234567", "4", tipos))
        Assert.Equal(9, MatriculasBaseBase.GetTipoDoc("P-998877", "4", tipos))
        Assert.Null(MatriculasBaseBase.GetTipoDoc("P-998877", "7", tipos))
    End Sub

    Private Shared Function Elemento(xml As String) As XmlElement
        Dim d As New XmlDocument()
        d.LoadXml(xml)
        Return d.DocumentElement
    End Function

End Class
