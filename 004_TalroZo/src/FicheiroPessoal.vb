' Builds the school staff export as XML, checks it against two XSD files, zips it with a stored
' credential and either returns the zip path or uploads it through a SOAP service. Each
' GeraFicheiro variant follows the same order: build the elements, wrap them with Root, save,
' validate, close the shared reader, compress, then send. Validation fills module-level error
' lists through ValidacaoXSD, which reads the shared Reader's current line and the saved file
' named by CaminhoXML, so both must be set before ValidaXSDVersao runs.
' VerificaDadosExportacaoMISI is a separate pre-check that lists missing or malformed staff data
' in a DataTable.
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.Zip
Imports i9.Services.CredentialManager

''' <summary>
''' Module-level fields are shared by every caller; each GeraFicheiro variant replaces both error
''' lists at its start so errors from an earlier run do not carry over.
''' </summary>
Public Module FicheiroPessoal

#Region "Variaveis"

    ''' <summary>
    ''' Set by ValidaXSDVersao and read by ValidacaoXSD to find the line being validated when an
    ''' error fires; the generating function closes it after validation.
    ''' </summary>
    Private Reader As XmlTextReader
    ''' <summary>
    ''' One schema message per validation or schema-read error, returned under key 4.
    ''' </summary>
    Private ListaErros As New List(Of String)
    ''' <summary>
    ''' Matches ListaErros entry by entry, but holds the employee name and the saved XML lines
    ''' around the error; returned under key 5 and capped at 20 entries by ValidacaoXSD.
    ''' </summary>
    Private ListaErrosComXml As New List(Of String)
    ''' <summary>
    ''' Full path of the saved XML file; ValidacaoXSD rereads this file to build the context text.
    ''' </summary>
    Private CaminhoXML As String

#End Region

#Region "XML"

#Region "Gerar"

    ''' <summary>
    ''' Result keys: 1 sent and accepted (empty list), 2 file only generated (zip path), 3 failure
    ''' message, 4 and 5 validation errors without and with XML context. A validation failure
    ''' returns keys 4, 5 and 3 together; every other path returns one key.
    ''' </summary>
    Public Function GeraFicheiro(ByVal D As DTOExpPessoalMISI, ByVal SoftwareVersao As String, ByVal Caminho As String, ByVal NomeFicheiro As String, ByVal FichStruct As String, ByVal FichGlobalTypes As String, ByVal SoGerarFicheiro As Boolean) As Dictionary(Of Integer, List(Of String))
        Dim RetornoProcedimento As New Dictionary(Of Integer, List(Of String))
        Dim Mensagem As New List(Of String)
        ListaErros = New List(Of String)
        ListaErrosComXml = New List(Of String)


        ' Each builder returns the child elements for one section; the 2014, 2021 and 2022
        ' variants differ from this one only in which builders they call here.
        Dim Escola As List(Of XElement) = InfoEscola.XMLPessoal_Escola(D, SoftwareVersao)
        Dim Docente As List(Of XElement) = InfoPessoalDocente.XMLPessoal_Docente(D)
        Dim N_Docente As List(Of XElement) = InfoPessoalNDocente.XMLPessoal_NDocente(D)
        Dim Financeira As List(Of XElement) = InfoFinanceira.XMLPessoal_Financeira(D)
        Dim XRoot As XElement = Root(Escola, Docente, N_Docente, Financeira)

        ' Ficheiro XML

        Dim oDocument As XDocument
        ' XDocument.Save writes the file in the encoding named in this declaration.
        oDocument = New XDocument(New XDeclaration("1.0", "ISO-8859-1", "yes"), UtilXml.RemoveAllNamespaces(XRoot, "AgrupamentoPessoal"))


        ' Caminho is joined with a backslash, so it is expected without a trailing separator.
        CaminhoXML = Caminho & "\" & NomeFicheiro
        oDocument.Save(CaminhoXML)

        ' The file is validated from disk, after saving, so line numbers in the error context
        ' match the saved text.
        Call ValidaXSDVersao(CaminhoXML, FichStruct, FichGlobalTypes)

        ' Reader was opened inside ValidaXSDVersao; closing it here releases the XML file before
        ' it is deleted or compressed.
        Reader.Close()

        ' Validation errors stop the run before compression; the XML is deleted and nothing is
        ' sent.
        If ListaErros.Count <> 0 Then
            RetornoProcedimento.Add(4, ListaErros)
            RetornoProcedimento.Add(5, ListaErrosComXml)
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            Mensagem.Add("Falhou a Validação do Ficheiro XML")
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If

        Dim NomeFichZip As String
        ' Replace changes every "xml" in the name, case-sensitively: "Pessoal_2022.xml" becomes
        ' "Pessoal_2022.zip".
        NomeFichZip = Caminho & "\" & Replace(NomeFicheiro, "xml", "zip")

        ' The null-conditional leaves the password Nothing when no login is stored under this key;
        ' the same credential is used again when sending.
        Dim passwordMISI As String = Service.GetLogin(LoginKeys.MISI_ZIP_IMPORT.Id)?.Password
        ' Compress receives the folder, the XML name and the zip name separately; a False result
        ' deletes the XML and ends the run with key 3.
        If Not Compress(Caminho, NomeFicheiro, Replace(NomeFicheiro, "xml", "zip"), passwordMISI) Then
            File.Delete(CaminhoXML)
            Mensagem.Add("Erro ao Compactar o Ficheiro")
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If

        ' In generate-only mode the zip stays on disk and its full path is returned under key 2;
        ' the XML is removed either way.
        If SoGerarFicheiro Then
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            Mensagem.Add(NomeFichZip)
            RetornoProcedimento.Add(2, Mensagem)
            Return RetornoProcedimento
        End If

        ' EnviaFicheiroPessoal returns "true#" or "false#" plus a message; after Split, index 0
        ' holds the flag and index 1 the message, so text after a second "#" in the message is not
        ' passed on.
        Dim resenvio As String() = Split(EnviaFicheiroPessoal(NomeFichZip), "#")
        ' The string "true" or "false" is converted to Boolean here by the language's implicit
        ' conversion.
        If resenvio(0) Then
            ' Apaga fich. após envio.
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            ' ENVIADO E IMPORTADO COM SUCESSO
            RetornoProcedimento.Add(1, Mensagem)
            Return RetornoProcedimento
        Else
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            ' Não enviado ou erro na execução da importação.
            Mensagem.Add(resenvio(1))
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If
    End Function

    ''' <summary>
    ''' Same flow as GeraFicheiro, with the 2014 builders for teaching, non-teaching and financial
    ''' sections.
    ''' </summary>
    Public Function GeraFicheiro_2014(ByVal D As DTOExpPessoalMISI, ByVal SoftwareVersao As String, ByVal Caminho As String, ByVal NomeFicheiro As String, ByVal FichStruct As String, ByVal FichGlobalTypes As String, ByVal SoGerarFicheiro As Boolean) As Dictionary(Of Integer, List(Of String))
        Dim RetornoProcedimento As New Dictionary(Of Integer, List(Of String))
        Dim Mensagem As New List(Of String)
        ListaErros = New List(Of String)
        ListaErrosComXml = New List(Of String)


        Dim Escola As List(Of XElement) = InfoEscola.XMLPessoal_Escola(D, SoftwareVersao)
        Dim Docente As List(Of XElement) = InfoPessoalDocente.XMLPessoal_Docente_2014(D)
        Dim N_Docente As List(Of XElement) = InfoPessoalNDocente.XMLPessoal_NDocente_2014(D)
        Dim Financeira As List(Of XElement) = InfoFinanceira.XMLPessoal_Financeira_2014(D)
        Dim XRoot As XElement = Root(Escola, Docente, N_Docente, Financeira)

        ' Ficheiro XML

        Dim oDocument As XDocument
        oDocument = New XDocument(New XDeclaration("1.0", "ISO-8859-1", "yes"), UtilXml.RemoveAllNamespaces(XRoot, "AgrupamentoPessoal"))


        CaminhoXML = Caminho & "\" & NomeFicheiro
        oDocument.Save(CaminhoXML)

        Call ValidaXSDVersao(CaminhoXML, FichStruct, FichGlobalTypes)

        Reader.Close()

        If ListaErros.Count <> 0 Then
            RetornoProcedimento.Add(4, ListaErros)
            RetornoProcedimento.Add(5, ListaErrosComXml)
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            Mensagem.Add("Falhou a Validação do Ficheiro XML")
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If

        Dim NomeFichZip As String
        NomeFichZip = Caminho & "\" & Replace(NomeFicheiro, "xml", "zip")

        Dim passwordMISI As String = Service.GetLogin(LoginKeys.MISI_ZIP_IMPORT.Id)?.Password
        If Not Compress(Caminho, NomeFicheiro, Replace(NomeFicheiro, "xml", "zip"), passwordMISI) Then
            File.Delete(CaminhoXML)
            Mensagem.Add("Erro ao Compactar o Ficheiro")
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If

        If SoGerarFicheiro Then
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            Mensagem.Add(NomeFichZip)
            RetornoProcedimento.Add(2, Mensagem)
            Return RetornoProcedimento
        End If

        Dim resenvio As String() = Split(EnviaFicheiroPessoal(NomeFichZip), "#")
        If resenvio(0) Then
            ' Apaga fich. após envio.
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            ' ENVIADO E IMPORTADO COM SUCESSO
            RetornoProcedimento.Add(1, Mensagem)
            Return RetornoProcedimento
        Else
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            ' Não enviado ou erro na execução da importação.
            Mensagem.Add(resenvio(1))
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If
    End Function

    ''' <summary>
    ''' Same flow as GeraFicheiro, with the 2021 builders for both staff sections.
    ''' </summary>
    Public Function GeraFicheiro_2021(ByVal D As DTOExpPessoalMISI, ByVal SoftwareVersao As String, ByVal Caminho As String, ByVal NomeFicheiro As String, ByVal FichStruct As String, ByVal FichGlobalTypes As String, ByVal SoGerarFicheiro As Boolean) As Dictionary(Of Integer, List(Of String))
        Dim RetornoProcedimento As New Dictionary(Of Integer, List(Of String))
        Dim Mensagem As New List(Of String)
        ListaErros = New List(Of String)
        ListaErrosComXml = New List(Of String)


        Dim Escola As List(Of XElement) = InfoEscola.XMLPessoal_Escola(D, SoftwareVersao)
        Dim Docente As List(Of XElement) = InfoPessoalDocente.XMLPessoal_Docente_2021(D)
        Dim N_Docente As List(Of XElement) = InfoPessoalNDocente.XMLPessoal_NDocente_2021(D)
        Dim Financeira As List(Of XElement) = InfoFinanceira.XMLPessoal_Financeira_2014(D) ' mantém o do 2014, pq os protocolos de validação não mudaram 
        Dim XRoot As XElement = Root(Escola, Docente, N_Docente, Financeira)

        ' Ficheiro XML

        Dim oDocument As XDocument
        oDocument = New XDocument(New XDeclaration("1.0", "ISO-8859-1", "yes"), UtilXml.RemoveAllNamespaces(XRoot, "AgrupamentoPessoal"))


        CaminhoXML = Caminho & "\" & NomeFicheiro
        oDocument.Save(CaminhoXML)

        Call ValidaXSDVersao(CaminhoXML, FichStruct, FichGlobalTypes)

        Reader.Close()

        If ListaErros.Count <> 0 Then
            RetornoProcedimento.Add(4, ListaErros)
            RetornoProcedimento.Add(5, ListaErrosComXml)
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            Mensagem.Add("Falhou a Validação do Ficheiro XML")
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If

        Dim NomeFichZip As String
        NomeFichZip = Caminho & "\" & Replace(NomeFicheiro, "xml", "zip")

        Dim passwordMISI As String = Service.GetLogin(LoginKeys.MISI_ZIP_IMPORT.Id)?.Password
        If Not Compress(Caminho, NomeFicheiro, Replace(NomeFicheiro, "xml", "zip"), passwordMISI) Then
            File.Delete(CaminhoXML)
            Mensagem.Add("Erro ao Compactar o Ficheiro")
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If

        If SoGerarFicheiro Then
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            Mensagem.Add(NomeFichZip)
            RetornoProcedimento.Add(2, Mensagem)
            Return RetornoProcedimento
        End If

        Dim resenvio As String() = Split(EnviaFicheiroPessoal(NomeFichZip), "#")
        If resenvio(0) Then
            ' Apaga fich. após envio.
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            ' ENVIADO E IMPORTADO COM SUCESSO
            RetornoProcedimento.Add(1, Mensagem)
            Return RetornoProcedimento
        Else
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            ' Não enviado ou erro na execução da importação.
            Mensagem.Add(resenvio(1))
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If
    End Function

    ''' <summary>
    ''' Same flow as GeraFicheiro, with the 2021 staff builders and the 2022 financial builder.
    ''' </summary>
    Public Function GeraFicheiro_2022(ByVal D As DTOExpPessoalMISI, ByVal SoftwareVersao As String, ByVal Caminho As String, ByVal NomeFicheiro As String, ByVal FichStruct As String, ByVal FichGlobalTypes As String, ByVal SoGerarFicheiro As Boolean) As Dictionary(Of Integer, List(Of String))
        Dim RetornoProcedimento As New Dictionary(Of Integer, List(Of String))
        Dim Mensagem As New List(Of String)
        ListaErros = New List(Of String)
        ListaErrosComXml = New List(Of String)


        Dim Escola As List(Of XElement) = InfoEscola.XMLPessoal_Escola(D, SoftwareVersao)
        Dim Docente As List(Of XElement) = InfoPessoalDocente.XMLPessoal_Docente_2021(D)
        Dim N_Docente As List(Of XElement) = InfoPessoalNDocente.XMLPessoal_NDocente_2021(D)
        ' Unlike the other variants, the financial builder also receives the export year.
        Dim Financeira As List(Of XElement) = InfoFinanceira.XMLPessoal_Financeira_2022(D, D.Ano_Exportacao)
        Dim XRoot As XElement = Root(Escola, Docente, N_Docente, Financeira)

        ' Ficheiro XML

        Dim oDocument As XDocument
        oDocument = New XDocument(New XDeclaration("1.0", "ISO-8859-1", "yes"), UtilXml.RemoveAllNamespaces(XRoot, "AgrupamentoPessoal"))


        CaminhoXML = Caminho & "\" & NomeFicheiro
        oDocument.Save(CaminhoXML)

        Call ValidaXSDVersao(CaminhoXML, FichStruct, FichGlobalTypes)

        Reader.Close()

        If ListaErros.Count <> 0 Then
            RetornoProcedimento.Add(4, ListaErros)
            RetornoProcedimento.Add(5, ListaErrosComXml)
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            Mensagem.Add("Falhou a Validação do Ficheiro XML")
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If

        Dim NomeFichZip As String
        NomeFichZip = Caminho & "\" & Replace(NomeFicheiro, "xml", "zip")

        Dim passwordMISI As String = Service.GetLogin(LoginKeys.MISI_ZIP_IMPORT.Id)?.Password
        If Not Compress(Caminho, NomeFicheiro, Replace(NomeFicheiro, "xml", "zip"), passwordMISI) Then
            File.Delete(CaminhoXML)
            Mensagem.Add("Erro ao Compactar o Ficheiro")
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If

        If SoGerarFicheiro Then
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            Mensagem.Add(NomeFichZip)
            RetornoProcedimento.Add(2, Mensagem)
            Return RetornoProcedimento
        End If

        Dim resenvio As String() = Split(EnviaFicheiroPessoal(NomeFichZip), "#")
        If resenvio(0) Then
            ' Apaga fich. após envio.
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            ' ENVIADO E IMPORTADO COM SUCESSO
            RetornoProcedimento.Add(1, Mensagem)
            Return RetornoProcedimento
        Else
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try
            ' Não enviado ou erro na execução da importação.
            Mensagem.Add(resenvio(1))
            RetornoProcedimento.Add(3, Mensagem)
            Return RetornoProcedimento
        End If
    End Function

    ''' <summary>
    ''' Assembles the root element from the four prepared lists; an empty list leaves its container
    ''' element empty but still present.
    ''' </summary>
    Public Function Root(ByVal Escola As List(Of XElement), ByVal Docentes As List(Of XElement), ByVal NDocentes As List(Of XElement), ByVal Financeira As List(Of XElement)) As XElement
        Dim xroot As XElement
        ' XML literal: each embedded list is inserted as a sequence of child elements in the order
        ' given, with teaching and non-teaching staff nested under Pessoal.
        xroot = <AgrupamentoPessoal xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance">
                    <%= Escola %>
                    <Pessoal>
                        <PessoalDocente>
                            <%= Docentes %>
                        </PessoalDocente>
                        <PessoalNaoDocente>
                            <%= NDocentes %>
                        </PessoalNaoDocente>
                    </Pessoal>
                    <%= Financeira %>
                </AgrupamentoPessoal>
        Return xroot
    End Function

#End Region

#Region "Envia"

    ''' <summary>
    ''' Reads the whole zip into memory and sends it in one SOAP request; never throws, since any
    ''' exception becomes a "false#" result.
    ''' </summary>
    Private Function EnviaFicheiroPessoal(ByVal Caminho As String) As String
        ' Funçao para enviar o ficheiro - retorna "true#" se enviado com sucesso e "false#" seguido do erro se o envio falhar.
        ' Envio do ficheiro.
        Dim AuthenticationToken As New ISIS.AuthenticationToken()
        AuthenticationToken.userID = "YOUR_USER_ID"

        ' The password hash comes from the same stored credential used for the zip password.
        AuthenticationToken.passwordHash = Service.GetLogin(LoginKeys.MISI_ZIP_IMPORT.Id)?.Password


        Dim ReqInput As New ISIS.ReqPessoalInput()
        ReqInput.zipFile = My.Computer.FileSystem.ReadAllBytes(Caminho)
        Dim sendReq As New ISIS.sendReqPessoal(AuthenticationToken, ReqInput)
        Dim client As New ISIS.UploadSoapClient

        Try
            Dim resISIS As ISIS.sendReqPessoal1 = client.SendReqPessoal(sendReq)
            ' The service signals success by leaving errorDetail empty; any text there is returned
            ' as the failure reason.
            If resISIS.sendReqPessoalResult.errorDetail Is Nothing Then
                Return "true#"
            Else
                Dim mystr As String = resISIS.sendReqPessoalResult.errorDetail
                Return "false#" & mystr
            End If
        Catch ex As Exception
            ' ex.ToString includes the stack trace, so the caller's key 3 message can be long.
            Return "false#" & ex.ToString
        Finally
            ' Close can throw when the channel is faulted; Abort then releases it without waiting.
            Try
                client.Close()
            Catch
                client.Abort()
            End Try
        End Try
    End Function

#End Region

#Region "Validação"

    ''' <summary>
    ''' Loads both XSD files into one schema set and reads the saved XML through a validating reader
    ''' built on the shared Reader, so every error is reported through ValidacaoXSD with a usable
    ''' line number.
    ''' </summary>
    Private Function ValidaXSDVersao(ByVal XMLPath As String, ByVal FichStruct As String, ByVal FichGlobalTypes As String) As Boolean
        Dim validated As Boolean = True
        ' Assigned before the schemas are read, because ValidacaoXSD reads Reader.LineNumber and
        ' the schema reads below report through that same handler.
        Reader = New XmlTextReader(XMLPath)

        Dim FReader1 As New StreamReader(FichStruct)
        Dim FReader2 As New StreamReader(FichGlobalTypes)
        Dim schema1 As New XmlSchema
        Dim schema2 As New XmlSchema

        ' Errors while parsing the schema files are also routed to ValidacaoXSD and end up in
        ' ListaErros.
        schema1 = XmlSchema.Read(FReader1, AddressOf ValidacaoXSD)
        schema2 = XmlSchema.Read(FReader2, AddressOf ValidacaoXSD)
        FReader1.Close()
        FReader2.Close()

        Dim settings As New XmlReaderSettings()
        settings.ValidationType = ValidationType.Schema
        settings.Schemas.Add(schema1)
        settings.Schemas.Add(schema2)

        ' With a handler attached, validation errors are reported as events rather than thrown, so
        ' the read loop runs through the whole file and collects all of them.
        AddHandler settings.ValidationEventHandler, AddressOf ValidacaoXSD
        ' Second handler only records that at least one error occurred.
        AddHandler settings.ValidationEventHandler, Sub(s, e) validated = False
        ' Wrapping Reader rather than the path keeps Reader's line position in step with the
        ' validation.
        Dim validatingReader As XmlReader = XmlReader.Create(Reader, settings)

        ' Empty loop: reading to the end is what drives validation.
        While validatingReader.Read()
        End While

        Return validated
    End Function

    ''' <summary>
    ''' Handles each validation event by storing the message and a text block with the nearest
    ''' preceding employee name and up to 41 lines of the saved XML around the error line.
    ''' </summary>
    Private Sub ValidacaoXSD(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)

        ' Once 20 context entries exist, later events are ignored entirely, so ListaErros stops
        ' growing too.
        If ListaErrosComXml.Count = 20 Then Exit Sub
        ListaErros.Add(e.Message)

        ' LineNumber is 1-based, while the lines array below is 0-based.
        Dim LinhaComErro As Integer = Reader.LineNumber()
        Dim LineI As Integer = 0
        If (LinhaComErro - 30) >= 0 Then
            LineI = LinhaComErro - 30
        End If
        ' The whole saved file is reread on every event.
        Dim lines() As String = IO.File.ReadAllLines(CaminhoXML)

        Dim NomeFuncionar As String = ""

        Dim Texto As String = ""

        ' Scans upward for the nearest name element, starting from index LinhaComErro (the line
        ' after the error) and clamped to the last line.
        For i As Integer = Math.Min(LinhaComErro, lines.Length - 1) To 0 Step -1
            If LTrim(lines(i)).StartsWith("<Nome>") Then
                ' Strips spaces and both tags: "    <Nome>ABC</Nome>" yields "ABC".
                NomeFuncionar = Replace(Replace(RTrim(LTrim(lines(i))), "<Nome>", ""), "</Nome>", "")
                Texto = " »»»» NOME: " & NomeFuncionar & " ««««" & ControlChars.NewLine
                Exit For
            End If
        Next


        ' Walks indices from LineI to LinhaComErro + 10; indices past the end throw and are
        ' silently skipped by the Try.
        For i As Integer = LineI To LinhaComErro + 10
            Try
                ' Index i holds 1-based line i + 1, so this marks the error line itself with "##"
                ' on both sides.
                If i + 1 = LinhaComErro Then
                    Texto = Texto & "## " & lines(i) & " ##" & ControlChars.NewLine
                Else
                    Texto = Texto & lines(i) & ControlChars.NewLine
                End If
            Catch ex As Exception

            End Try

        Next
        ListaErrosComXml.Add(Texto)
    End Sub

#End Region


#Region "VerificacaoDados"


    ''' <summary>
    ''' Returns one row per detected data problem (Tipo, Processo, Nome, Observacoes), covering
    ''' teaching staff, non-teaching staff and employees with a processed salary for the export
    ''' month who are absent from the export lists.
    ''' </summary>
    Public Function VerificaDadosExportacaoMISI(ByVal D As DTOExpPessoalMISI, ByVal IDEscola As Integer) As DataTable
        Dim DtbRet As New DataTable

        ' Column order matches the argument order of every Rows.Add call below.
        DtbRet.Columns.Add("Tipo", GetType(String))
        DtbRet.Columns.Add("Processo", GetType(Integer))
        DtbRet.Columns.Add("Nome", GetType(String))
        DtbRet.Columns.Add("Observacoes", GetType(String))

        DtbRet.AcceptChanges()

        Dim FuncionariosDocentes As List(Of DTOExpPessoalMISIFuncionario) = D.Pessoal_Docente
        Dim FuncionariosNDocentes As List(Of DTOExpPessoalMISIFuncionario) = D.Pessoal_NaoDocente

        ' True selects the teaching contract codes for the export year; they limit which processed
        ' salaries are expected below.
        Dim lstVinculosDocentes As List(Of Integer) = (New Pessoal.ExportacoesService()).DaListaCodVinculosME(True, True, D.Ano_Exportacao)
        ' IDs of teaching staff with a processed salary for the export month; IDs still left after
        ' the loop are reported as missing from the file.
        Dim ListaFuncionariosDocentesVenc As List(Of Integer) = (New Pessoal.UtilVencimentosService()).GetFuncionariosComVencimentoProcessado(IDEscola, D.Ano_Exportacao, D.Mes_Exportacao, True, lstVinculosDocentes, True)

        Dim lstVinculosNDocentes As List(Of Integer) = (New Pessoal.ExportacoesService()).DaListaCodVinculosME(False, True, D.Ano_Exportacao)

        Dim ListaFuncionariosNDocentesVenc As List(Of Integer) = (New Pessoal.UtilVencimentosService()).GetFuncionariosComVencimentoProcessado(IDEscola, D.Ano_Exportacao, D.Mes_Exportacao, False, lstVinculosNDocentes, True)

        '
        ' Verifica docentes com vencimento processado... Remove o que vai na lista ...
        '
        ' Verifica Docentes
        '
        For Each Dc As DTOExpPessoalMISIFuncionario In FuncionariosDocentes

            ' Done before the export flag check, so an employee present in the list but marked not
            ' to export is still counted as present.
            If ListaFuncionariosDocentesVenc.Contains(Dc.PK_Pessoal) Then
                ListaFuncionariosDocentesVenc.Remove(Dc.PK_Pessoal)
            End If

            ' Only employees marked for export get the field checks below.
            If Not Dc.Exportar_Funcionario Then
                Continue For
            End If

            ' Registo biográfico
            If Trim(Dc.Nome_Funcionario) = "" Then DtbRet.Rows.Add("DOCENTES SEM NOME", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            ' An identification type of 0 is reported as missing, and then the identification
            ' number is not checked.
            If Dc.Tipo_Identificacao = 0 Then
                DtbRet.Rows.Add("DOCENTES SEM TIPO DE IDENTIFICAÇÃO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            Else
                If Dc.Numero_Identificacao = "" Or Dc.Numero_Identificacao = "0" Then DtbRet.Rows.Add("DOCENTES SEM NÚMERO DE IDENTIFICAÇÃO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            End If
            If Trim(Dc.Data_Nascimento) = "" Then DtbRet.Rows.Add("DOCENTES SEM DATA DE NASCIMENTO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            If Trim(Dc.Sigla_Nacionalidade) = "" Then DtbRet.Rows.Add("DOCENTES SEM NACIONALIDADE", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            If Trim(Dc.Sexo_Funcionario) = "" Then DtbRet.Rows.Add("DOCENTES SEM SEXO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            If Trim(Dc.NIF_Funcionario) = "" Then
                DtbRet.Rows.Add("DOCENTES SEM NIF", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            Else
                ' ValidaNIF takes the text, so a NIF with a letter or other non-digit is reported as
                ' invalid.
                If Not ValidaNIF(Dc.NIF_Funcionario) Then DtbRet.Rows.Add("DOCENTES COM NIF INVÁLIDO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            End If
            If Trim(Dc.Morada_Funcionario) = "" Then DtbRet.Rows.Add("DOCENTES SEM MORADA", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            ' Phone rule: more than 9 characters is invalid; blank is accepted; otherwise it must
            ' be numeric. "912345678" passes, "91234567890" fails on length.
            If Len(Dc.Telefone_Funcionario) > 9 Then
                DtbRet.Rows.Add("DOCENTES COM TELEFONE INVÁLIDO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            Else
                If Trim(Dc.Telefone_Funcionario) = "" Then
                Else
                    If Not IsNumeric(Dc.Telefone_Funcionario) Then DtbRet.Rows.Add("DOCENTES COM TELEFONE INVÁLIDO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                End If
            End If

            ' For these code fields both blank and "0" count as missing.
            If Trim(Dc.Codigo_Freguesia) = "" Or Dc.Codigo_Freguesia = "0" Then DtbRet.Rows.Add("DOCENTES SEM FREGUESIA DE RESIDÊNCIA", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            If Trim(Dc.Codigo_Concelho) = "" Or Dc.Codigo_Concelho = "0" Then DtbRet.Rows.Add("DOCENTES SEM CONCELHO DE RESIDÊNCIA", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            If Trim(Dc.Codigo_Distrito) = "" Or Dc.Codigo_Distrito = "0" Then DtbRet.Rows.Add("DOCENTES SEM DISTRITO DE RESIDÊNCIA", Dc.Numero_Processo, Dc.Nome_Funcionario, "")

            ' Habilitações
            If Dc.Habilitacoes_Academicas.Count = 0 Then
                ' Teaching staff must have at least one academic qualification; non-teaching staff
                ' below may have none.
                DtbRet.Rows.Add("DOCENTES SEM HABILITAÇÕES ACADÉMICAS", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            Else
                ' Each qualification is checked on its own, so one employee can add several rows
                ' of the same type.
                For Each Hab As DTOExpPessoalMISIHabilitacao In Dc.Habilitacoes_Academicas
                    If Trim(Hab.Codigo_FormacaoAcademica) = "" Or Hab.Codigo_FormacaoAcademica = "0" Then DtbRet.Rows.Add("DOCENTES SEM FORMAÇÃO ACADÉMICA", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                    If Trim(Hab.Codigo_Curso) = "" Or Hab.Codigo_Curso = "0" Then DtbRet.Rows.Add("DOCENTES SEM CURSO SUPERIOR", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                    If Trim(Hab.Codigo_Universidade) = "" Or Hab.Codigo_Universidade = "0" Then DtbRet.Rows.Add("DOCENTES SEM UNIVERSIDADE", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                    If Trim(Hab.Classificacao_Curso) = "" Then DtbRet.Rows.Add("DOCENTES SEM CLASSIFICAÇÃO DO CURSO SUPERIOR", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                    If Trim(Hab.Data_Conclusao) = "" Then DtbRet.Rows.Add("DOCENTES SEM DATA DE CONCLUSÃO DO CURSO SUPERIOR", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                Next
            End If

            ' Internships are optional; when present, each is checked.
            If Dc.Qualificacoes_Profissionais.Count <> 0 Then
                For Each Qp As DTOExpPessoalMISIEstagio In Dc.Qualificacoes_Profissionais
                    If Trim(Qp.Codigo_Estagio) = "" Or Qp.Codigo_Estagio = "0" Then DtbRet.Rows.Add("DOCENTES SEM TIPO DE eSTÁGIO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                    ' Code "1" is checked only for its type; designation, grade, date and
                    ' supervising entity are required for every other code.
                    If Qp.Codigo_Estagio = "1" Then
                        Continue For
                    Else
                        If Trim(Qp.Descricao_Estagio) = "" Then DtbRet.Rows.Add("DOCENTES SEM DESIGNAÇÃO DO ESTÁGIO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                        If Trim(Qp.Classificacao_Estagio) = "" Or Qp.Classificacao_Estagio = "0" Then DtbRet.Rows.Add("DOCENTES SEM CLASSIFICAÇÃO DO ESTÁGIO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                        If Trim(Qp.DataConclusao_Estagio) = "" Then DtbRet.Rows.Add("DOCENTES SEM DATA DE CONCLUSÃO DO ESTÁGIO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                        If Trim(Qp.Entidade_Estagio) = "" Then DtbRet.Rows.Add("DOCENTES SEM ENTIDADE ORIENTADORA DO ESTÁGIO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                    End If
                Next
            End If

            ' Situaçao
            If Trim(Dc.Codigo_CategoriaProf) = "" Or Dc.Codigo_CategoriaProf = "0" Then DtbRet.Rows.Add("DOCENTES SEM CATEGORIA PROFISSIONAL", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            If Trim(Dc.Codigo_GrupoDocencia) = "" Or Dc.Codigo_GrupoDocencia = "0" Then DtbRet.Rows.Add("DOCENTES SEM GRUPO DE DOCÊNCIA", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            If Trim(Dc.Codigo_Situacao) = "" Or Dc.Codigo_Situacao = "0" Then DtbRet.Rows.Add("DOCENTES SEM SITUAÇÃO NA ESCOLA", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            ' Situation "9999" additionally requires the code of the school where the person
            ' teaches.
            If Dc.Codigo_Situacao = "9999" And (Trim(Dc.CodigoEscola_Exerce) = "" Or Dc.CodigoEscola_Exerce = "0") Then DtbRet.Rows.Add("DOCENTES SEM ESCOLA ONDE LECCIONA", Dc.Numero_Processo, Dc.Nome_Funcionario, "")

            ' Contratação
            Select Case Dc.Codigo_CategoriaProf
                ' Only these category codes require a contract start date.
                Case "5", "6", "11", "12", "17", "18", "23", "24"
                    If Trim(Dc.Data_InicioContrato) = "" Then DtbRet.Rows.Add("DOCENTES SEM DATA DE INÍCIO DO CONTRATO", Dc.Numero_Processo, Dc.Nome_Funcionario, "Verifique Data e(ou) Vínculo/Categoria Profissional ")
                Case Else
            End Select


            ' Vencimento

            If Trim(Dc.Indice_Vencimento) = "" Or Dc.Indice_Vencimento = "0" Then DtbRet.Rows.Add("DOCENTES SEM ÍNDICE", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            If Trim(Dc.Actividade_Vencimento) = "" Or Dc.Actividade_Vencimento = "0" Then DtbRet.Rows.Add("DOCENTES SEM ATIVIDADE", Dc.Numero_Processo, Dc.Nome_Funcionario, "")

            ' Substituição Tempotária
            If Dc.Substituicao_Temporaria Then

                ' The substitution fields are required only when the temporary substitution flag
                ' is set.
                If Trim(Dc.NIF_DocenteSubstituido) = "" Or Dc.NIF_DocenteSubstituido = "0" Then DtbRet.Rows.Add("DOCENTES SEM NIF DO PROFESSOR QUE SUBSTITUI", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                If Trim(Dc.Inicio_Substituicao) = "" Then DtbRet.Rows.Add("DOCENTES SEM DATA DE INÍCIO DA SUBSTITUIÇÃO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
                If Trim(Dc.Fim_Substituicao) = "" Then DtbRet.Rows.Add("DOCENTES SEM DATA DE TERMO DA SUBSTITUIÇÃO", Dc.Numero_Processo, Dc.Nome_Funcionario, "")
            End If

            ' Faltas
            For Each F As DTOExpPessoalMISIFaltas In Dc.Faltas_MesAnterior
                ' Only absence types "01", "06" and "07" need a medical licence number and a
                ' health service code; other types pass unchecked.
                Select Case F.Tipo_Falta
                    Case "01", "06", "07"
                        If Trim(F.Cedula_Medica) = "" Or F.Cedula_Medica = "0" Then DtbRet.Rows.Add("DOCENTES SEM INFORMAÇÃO NAS FALTAS", Dc.Numero_Processo, Dc.Nome_Funcionario, "Cédula Médica - " & F._Observacoes)
                        ' A licence number longer than 5 characters is reported separately from a
                        ' missing one, so "0" gives one row and "123456" gives another.
                        If F.Cedula_Medica.Length > 5 Then DtbRet.Rows.Add("DOCENTES COM CÉDULA MÉDICA INVÁLIDA", Dc.Numero_Processo, Dc.Nome_Funcionario, F.Cedula_Medica & " (máximo 5 algarismos)")
                        ' OrElse stops at the first true test; a non-numeric service code such as
                        ' "A1" is reported as missing information.
                        If Trim(F.Servico_Saude) = "" OrElse F.Servico_Saude = "0" OrElse Not IsNumeric(F.Servico_Saude) Then
                            DtbRet.Rows.Add("DOCENTES SEM INFORMAÇÃO NAS FALTAS", Dc.Numero_Processo, Dc.Nome_Funcionario, "Serviço de Saúde - " & F.Servico_Saude & " - " & F._Observacoes & "")
                        End If
                    Case Else

                End Select
            Next
        Next
        '
        ' Verifica os restantes que faltam ...
        '
        For Each Id As Integer In ListaFuncionariosDocentesVenc
            ' Each ID left after the loop is loaded from the database to get its process number
            ' and name.
            Dim P = New InovarDal.DALPESSOAL.Pessoal(Id)
            DtbRet.Rows.Add("DOCENTES COM VENCIMENTO PROCESSADO EM FALTA NO FICHEIRO", P.Numproc, P.Nome, "Verificar dados do Registo Biográfico")

        Next
        DtbRet.AcceptChanges()

        ' Funcionários
        For Each Nd As DTOExpPessoalMISIFuncionario In FuncionariosNDocentes

            ' Same presence bookkeeping as for teaching staff, against the non-teaching list.
            If ListaFuncionariosNDocentesVenc.Contains(Nd.PK_Pessoal) Then
                ListaFuncionariosNDocentesVenc.Remove(Nd.PK_Pessoal)
            End If

            If Not Nd.Exportar_Funcionario Then
                Continue For
            End If

            ' Registo biográfico
            If Trim(Nd.Nome_Funcionario) = "" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM NOME", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            If Nd.Tipo_Identificacao = 0 Then
                DtbRet.Rows.Add("FUNCIONÁRIOS SEM TIPO DE IDENTIFICAÇÃO", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            Else
                If Nd.Numero_Identificacao = "" Or Nd.Numero_Identificacao = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM NÚMERO DE IDENTIFICAÇÃO", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            End If
            If Trim(Nd.Data_Nascimento) = "" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM DATA DE NASCIMENTO", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            If Trim(Nd.Sigla_Nacionalidade) = "" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM NACIONALIDADE", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            If Trim(Nd.Sexo_Funcionario) = "" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM SEXO", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            If Trim(Nd.NIF_Funcionario) = "" Then
                DtbRet.Rows.Add("FUNCIONÁRIOS SEM NIF", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            Else
                If Not ValidaNIF(Nd.NIF_Funcionario) Then DtbRet.Rows.Add("FUNCIONÁRIOS COM NIF INVÁLIDO", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            End If
            If Trim(Nd.Morada_Funcionario) = "" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM MORADA", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            If Len(Nd.Telefone_Funcionario) > 9 Then
                DtbRet.Rows.Add("FUNCIONÁRIOS COM TELEFONE INVÁLIDO", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            Else
                If Trim(Nd.Telefone_Funcionario) = "" Then
                Else
                    If Not IsNumeric(Nd.Telefone_Funcionario) Then DtbRet.Rows.Add("FUNCIONÁRIOS COM TELEFONE INVÁLIDO", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
                End If
            End If

            ' Postal code is required only for non-teaching staff.
            If Trim(Nd.CodigoPostal_Localidade) = "" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM CÓDIGO POSTAL", Nd.Numero_Processo, Nd.Nome_Funcionario, "")

            If Trim(Nd.Codigo_Freguesia) = "" Or Nd.Codigo_Freguesia = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM FREGUESIA DE RESIDÊNCIA", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            If Trim(Nd.Codigo_Concelho) = "" Or Nd.Codigo_Concelho = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM CONCELHO DE RESIDÊNCIA", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            If Trim(Nd.Codigo_Distrito) = "" Or Nd.Codigo_Distrito = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM DISTRITO DE RESIDÊNCIA", Nd.Numero_Processo, Nd.Nome_Funcionario, "")

            ' Habilitações
            If Nd.Habilitacoes_Academicas.Count > 0 Then
                ' Only the academic training code is checked for non-teaching qualifications.
                For Each Hab As DTOExpPessoalMISIHabilitacao In Nd.Habilitacoes_Academicas
                    If Trim(Hab.Codigo_FormacaoAcademica) = "" Or Hab.Codigo_FormacaoAcademica = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM FORMAÇÃO ACADÉMICA", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
                Next
            End If

            ' Situaçao
            'Vinculos

            If Trim(Nd.Codigo_NovaCategoriaProf) = "" Or Nd.Codigo_NovaCategoriaProf = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM CATEGORIA PROFISSIONAL", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            ' Non-teaching checks use the new category code and also require a contract code.
            If Trim(Nd.Codigo_Vinculo) = "" Or Nd.Codigo_Vinculo = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM VINCULO", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            If Nd.Codigo_Situacao = "9999" And (Trim(Nd.CodigoEscola_Exerce) = "" Or Nd.CodigoEscola_Exerce = "0") Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM ESCOLA ONDE EXERCE", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            If Trim(Nd.Codigo_Situacao) = "" Or Nd.Codigo_Situacao = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM SITUAÇÃO NA ESCOLA", Nd.Numero_Processo, Nd.Nome_Funcionario, "")

            ' Contratação
            If Not {"1", "10"}.Contains(Nd.Codigo_Vinculo) Then
                ' Every contract code except "1" and "10" requires a contract start date,
                ' including a blank code.
                If Trim(Nd.Data_InicioContrato) = "" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM DATA DE INÍCIO DO CONTRATO", Nd.Numero_Processo, Nd.Nome_Funcionario, "")
            End If

            ' Vencimento
            If Trim(Nd.Actividade_Vencimento) = "" Or Nd.Actividade_Vencimento = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM ATIVIDADE", Nd.Numero_Processo, Nd.Nome_Funcionario, "")


            ' Faltas
            For Each F As DTOExpPessoalMISIFaltas In Nd.Faltas_MesAnterior
                Select Case F.Tipo_Falta
                    Case "01", "06", "07"
                        If Trim(F.Cedula_Medica) = "" Or F.Cedula_Medica = "0" Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM INFORMAÇÃO NAS FALTAS", Nd.Numero_Processo, Nd.Nome_Funcionario, "Cédula Médica - " & F._Observacoes)
                        If F.Cedula_Medica.Length > 5 Then DtbRet.Rows.Add("FUNCIONÁRIOS COM CÉDULA MÉDICA INVÁLIDA", Nd.Numero_Processo, Nd.Nome_Funcionario, F.Cedula_Medica & " (máximo 5 algarismos)")
                        If Trim(F.Servico_Saude) = "" OrElse F.Servico_Saude = "0" OrElse Not IsNumeric(F.Servico_Saude) Then DtbRet.Rows.Add("FUNCIONÁRIOS SEM INFORMAÇÃO NAS FALTAS", Nd.Numero_Processo, Nd.Nome_Funcionario, "Serviço de Saúde - " & F.Servico_Saude & " - " & F._Observacoes & "")

                    Case Else

                End Select
            Next
        Next

        '
        ' Verifica os restantes que faltam ...
        '
        For Each Id As Integer In ListaFuncionariosNDocentesVenc
            ' Non-teaching employees with a processed salary but absent from the export list are
            ' reported the same way.
            Dim P = New InovarDal.DALPESSOAL.Pessoal(Id)
            DtbRet.Rows.Add("FUNCIONÁRIOS COM VENCIMENTO PROCESSADO EM FALTA NO FICHEIRO", P.Numproc, P.Nome, "Verificar dados do Registo Biográfico")

        Next

        ' AcceptChanges only marks the rows as unchanged; all rows stay in the returned table.
        DtbRet.AcceptChanges()
        Return DtbRet
    End Function

#End Region

#End Region

End Module
