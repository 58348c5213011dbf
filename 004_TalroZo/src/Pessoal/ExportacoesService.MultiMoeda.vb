' Builds the per-employee entries of an ISO 20022 salary credit-transfer file for one currency,
' and checks an XML file against an XSD schema while collecting error messages and the nearby file
' lines. Validation relies on shared fields. ValidaXSD_SemGlobalTypes sets Reader so the
' ValidacaoXSD callback can read the current line number. CaminhoFicheiroXML and
' NumeroLinhasParaErrosXML must be set beforehand so the callback quotes the right lines. Neither
' error list is cleared in this code, so both keep growing across calls.
Imports System.Xml



Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.DALDTOs.ContextoMapas
Imports TalroZo.DALDTOsPESSOAL.WsDTOs
Imports TalroZo.DALDTOs.ContextoCalculo

Imports TalroZo.GLOBAL_

Imports System.IO
Imports System.Xml.Schema

Imports MilaLia.Core.Extensions

Imports MilaLia.Auxilio.DALDTOs.FAT

Namespace Pessoal

Partial Public Class ExportacoesService

#Region "Globals"
    ''' <summary>
    ''' Kept as a field so ValidacaoXSD can ask for the current line; each validation replaces it.
    ''' </summary>
    Dim Reader As XmlTextReader
    Dim CaminhoFicheiroXML As String
    Dim ListaErros As New List(Of String)
    ''' <summary>
    ''' Holds one context snippet per recorded error; at 20 entries, further errors are dropped and
    ''' reading stops, and since nothing here clears it, the cap spans calls.
    ''' </summary>
    Dim ListaErrosComXml As New List(Of String)
    ''' <summary>
    ''' Number of lines before the error line at which each context snippet starts.
    ''' </summary>
    Dim NumeroLinhasParaErrosXML As Integer

#End Region

#Region "Funcoes"

    ''' <summary>
    ''' Each transaction becomes one CdtTrfTxInf element with id, amount, creditor BIC, name, IBAN
    ''' and purpose SALA, returned in list order.
    ''' </summary>
    Public Function CreateTxLines_MultiMoeda(idFicheiro As String, Moeda As String, tx As List(Of DALDTOsPESSOAL.DTOLinhaFicheiroBancoMultiMoeda), SeparadorDecimal As String) As List(Of XElement)
        Dim res As New List(Of XElement)
        tx.ForEach(Sub(t)
                       Dim el = New XElement("CdtTrfTxInf")

                       Dim el_sub = New XElement("PmtId")
                       Dim el_sub_sub = New XElement("EndToEndId")
                       ' The sequence number comes from IndexOf, the position of the first equal
                       ' item, so ids such as "F1 EUR 0" and "F1 EUR 1" differ only while the
                       ' items are distinct.
                       el_sub_sub.Add(idFicheiro & " " & Moeda & " " & tx.IndexOf(t))

                       el_sub.Add(el_sub_sub)
                       el.Add(el_sub)

                       el_sub = New XElement("Amt")
                       el_sub_sub = New XElement("InstdAmt")
                       el_sub_sub.Add(New XAttribute("Ccy", Moeda))
                       ' The amount is padded to its decimals with the given separator, then any
                       ' comma becomes a dot, as XML decimals require.
                       el_sub_sub.Add(Replace(UtilService.ColocaZerosNasCasasDecimais(t.Valor_Receber, SeparadorDecimal), ",", "."))
                       el_sub.Add(el_sub_sub)
                       el.Add(el_sub)

                       el_sub = New XElement("CdtrAgt")
                       el_sub_sub = New XElement("FinInstnId")
                       Dim el_sub_sub_sub = New XElement("BIC")

                       el_sub_sub_sub.Add(t._BICSWIFTFuncionario)
                       el_sub_sub.Add(el_sub_sub_sub)
                       el_sub.Add(el_sub_sub)
                       el.Add(el_sub)

                       el_sub = New XElement("Cdtr")
                       el_sub_sub = New XElement("Nm")
                       ' Accents are removed, then the name is cut to its first 70 characters.
                       el_sub_sub.Add(Mid(t.Nome_Funcionario.StripAccents, 1, 70))
                       el_sub.Add(el_sub_sub)
                       el.Add(el_sub)

                       el_sub = New XElement("CdtrAcct")
                       el_sub_sub = New XElement("Id")
                       el_sub_sub_sub = New XElement("IBAN")

                       el_sub_sub_sub.Add(t._IBANFuncionario)
                       el_sub_sub.Add(el_sub_sub_sub)
                       el_sub.Add(el_sub_sub)
                       el.Add(el_sub)

                       el_sub = New XElement("Purp")
                       el_sub_sub = New XElement("Cd")
                       el_sub_sub.Add("SALA")
                       el_sub.Add(el_sub_sub)
                       el.Add(el_sub)

                       res.Add(el)
                   End Sub)
        Return res
    End Function

    Private Function ValidaXSD_SemGlobalTypes(ByVal XMLPath As String, ByVal FichStruct As String) As Boolean
        Dim VXSD As Boolean
        ' Success means no messages were added during this call, so errors already in the list do
        ' not make it fail.
        Dim nErrosAntes As Integer = ListaErros.Count

        Reader = New XmlTextReader(XMLPath)
        ' With no resolver, the reader does not fetch external references.
        Reader.XmlResolver = Nothing
        Dim schemaReader As New StreamReader(FichStruct)
        Dim schema As New XmlSchema
        Dim schema01 As New XmlSchema
        Try
            ' Errors in the schema itself reach the same callback.
            schema = System.Xml.Schema.XmlSchema.Read(schemaReader, AddressOf ValidacaoXSD)
        Finally
            schemaReader.Close()
        End Try

        Dim filterSettings As New XmlReaderSettings
        filterSettings.ValidationType = ValidationType.Schema
        filterSettings.Schemas.Add(schema)
        filterSettings.Schemas.Add(schema01)
        AddHandler filterSettings.ValidationEventHandler, AddressOf ValidacaoXSD


        Dim validatingReader As XmlReader = Nothing
        Try
            validatingReader = XmlReader.Create(Reader, filterSettings)
            While validatingReader.Read()
                ' Stops early once 20 snippets exist; the result is still False if this call added
                ' any error.
                If ListaErrosComXml.Count = 20 Then
                    Exit While
                End If
            End While
        Finally
            If validatingReader IsNot Nothing Then validatingReader.Close()
            Reader.Close()
        End Try

        VXSD = (ListaErros.Count = nErrosAntes)
        Return VXSD
    End Function

    Private Sub ValidacaoXSD(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        If ListaErrosComXml.Count = 20 Then Exit Sub

        ListaErros.Add(e.Message)
        Dim linha As Integer = Reader.LineNumber
        Dim nLinhaOK As Integer = linha

        ' If stepping back would go below zero, the snippet starts at index linha instead.
        If linha - NumeroLinhasParaErrosXML >= 0 Then
            nLinhaOK = linha - NumeroLinhasParaErrosXML
        End If
        ' The file at CaminhoFicheiroXML, not the validated path, is reread for every error.
        Dim SL_XML() As String = File.ReadAllLines(CaminhoFicheiroXML)
        Dim erro As String = ""
        For iLinha As Integer = nLinhaOK To linha + 10
            Try
                If iLinha + 1 = linha Then
                    erro = erro & "## " & SL_XML(iLinha) & " ##" & vbNewLine
                Else
                    erro = erro & SL_XML(iLinha) & vbNewLine
                End If

            Catch ex As Exception

            End Try

        Next
        ListaErrosComXml.Add(erro)
    End Sub

#End Region

End Class

End Namespace
