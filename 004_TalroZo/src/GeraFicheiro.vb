' Builds the student export XML for a school and year, checks it against two XSD files, zips it
' with a stored password, and either returns the zip path or uploads it through a SOAP service.
' GeraFicheiro and GeraFicheiro_0M follow the same order: reset the error lists, build and save
' the document, validate, zip, then return or send. Validation state lives in module fields shared
' by ValidaXSDVersao2, the ValidacaoXSD callback and ConstruirErros. Because these fields are
' module-wide, each export overwrites the error lists of the previous one. Callers read the
' outcome from the integer keys of the returned dictionary.
Imports System.Xml
Imports System.Xml.Schema
Imports System.IO
Imports System.Text
Imports TalroZo.DALDTOs

Public Module GeraFicheiro

    ''' <summary>
    ''' Created by ValidaXSDVersao2 over the saved file; ValidacaoXSD reads its LineNumber while the
    ''' validating reader advances, and the export functions close it in their Finally blocks.
    ''' </summary>
    Dim Reader As XmlTextReader
    ''' <summary>
    ''' Set just before the document is saved; ConstruirErros reopens this path to cut context
    ''' around each error line, so the XML must still exist until validation ends.
    ''' </summary>
    Dim CaminhoXML As String
    ''' <summary>
    ''' Kept parallel to ListaErros: ValidacaoXSD adds to both together, so index i of each
    ''' describes the same error.
    ''' </summary>
    Private LinhasErro As New List(Of Integer)
    Private ListaErros As New List(Of String)
    ''' <summary>
    ''' One text block per entry of LinhasErro, filled by ConstruirErros after validation finishes.
    ''' </summary>
    Private ListaErrosComXml As New List(Of String)

    ''' <summary>
    ''' Returns a dictionary keyed by outcome: 1 sent (empty list), 2 zip built but not sent (zip
    ''' path), 3 failure messages, and on validation failure also 4 with the schema messages and 5
    ''' with the XML context blocks. Exceptions from the service calls, file saving or the upload
    ''' are not caught here and reach the caller.
    ''' </summary>
    Function GeraFicheiro(IDEscola As Integer, NomeEscolaImpressao As String, Caminho As String, FichStruct As String, FichGlobalTypes As String, NomeFicheiro As String, CodigoEscola As String, AnoLectivoInteiro As Integer, AnoLectivoTexto As String, Momento As Integer, ExportarProfissional As Boolean, ExportarRecorrente As Boolean, DataInicioAnoLectivo As DateTime, DataFimAnoLectivo As DateTime, NomeResp As String, EmailResp As String, TelefResp As String, FaxResp As String, Software As String, DataMaxima As String, SoGerarFicheiro As Boolean, ListaAlunosBasico As List(Of DTODadosAlunoMISI), ListaAlunosSecundario As List(Of DTODadosAlunoMISI), ListaAlunosProfissional As List(Of DTODadosAlunoMISI), ListaAlunosRecorrente As List(Of DTODadosAlunoMISI), ListaAlunosEFA As List(Of DTODadosAlunoMISI), ListaClassificacoesBasico As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)), ListaClassificacoesSecundario As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)), ListaClassificacoesProfissional As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)), ListaClassificacoesRecorrente As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)), ListaDisciplinasAlunosEFA As Dictionary(Of Integer, List(Of DTODisciplinaProfessorTurmaMISI)), ListaTProfissional As List(Of DTOTurmaMISI), ListaTRecorrente As List(Of DTOTurmaMISI), ListaTBasico As List(Of DTOTurmaMISI), ListaTSecundario As List(Of DTOTurmaMISI), ListaTEFA As List(Of DTOTurmaMISI), ListaFaltasBasico As Dictionary(Of Integer, List(Of DTOFaltasMISI)), ListaFaltasSecundario As Dictionary(Of Integer, List(Of DTOFaltasMISI)), ListaFaltasProfissional As Dictionary(Of Integer, List(Of DTOFaltasMISI)), ListaFaltasRecorrente As Dictionary(Of Integer, List(Of DTOFaltasMISI)), ListaAlunosDecLei357 As List(Of DTODadosAlunoMISI)) As Dictionary(Of Integer, List(Of String))
        Dim result As New Dictionary(Of Integer, List(Of String))
        Dim Mensagens As New List(Of String)
        Dim D As New GLOBAL_.MISIService
        Dim ListaDeTurmasNormalMisi As New Dictionary(Of Integer, List(Of String))
        Dim ListaDeTurmasProfMisi As New Dictionary(Of Integer, List(Of String))
        Dim ListaDeTurmasRecoMISi As New Dictionary(Of Integer, List(Of String))

        ' Grouped class lists for regular classes are always fetched; the vocational and recurrent
        ' ones stay as empty dictionaries when their flag is False, and are passed downstream in
        ' that state.
        ListaDeTurmasNormalMisi = D.DaListaTurmasAgrupadasParaExportacaoMISI(IDEscola, AnoLectivoInteiro, False, False)
        If ExportarProfissional Then
            ListaDeTurmasProfMisi = D.DaListaTurmasAgrupadasParaExportacaoMISI(IDEscola, AnoLectivoInteiro, True, False)
        End If
        If ExportarRecorrente Then
            ListaDeTurmasRecoMISi = D.DaListaTurmasAgrupadasParaExportacaoMISI(IDEscola, AnoLectivoInteiro, False, True)
        End If

        ' Cleared before anything can fail, so a result from this call never carries errors left
        ' over from an earlier export.
        LinhasErro = New List(Of Integer)
        ListaErros = New List(Of String)
        ListaErrosComXml = New List(Of String)

        Dim Escola As XElement = EscolaBasico.Extracao(DateTime.Now.Date, NomeResp, EmailResp, TelefResp, FaxResp, Software)
        Dim Alunos As List(Of XElement) = AlunosMISI.DadosAlunos(IDEscola, AnoLectivoInteiro, Momento, DataInicioAnoLectivo, DataFimAnoLectivo, DataMaxima, ListaAlunosBasico, ListaAlunosSecundario, ListaAlunosEFA, ListaAlunosProfissional, ListaAlunosRecorrente, ListaClassificacoesBasico, ListaClassificacoesSecundario, ListaClassificacoesProfissional, ListaClassificacoesRecorrente, ListaDisciplinasAlunosEFA, ListaFaltasBasico, ListaFaltasSecundario, ListaFaltasProfissional, ListaFaltasRecorrente, ListaDeTurmasNormalMisi, ListaDeTurmasProfMisi, ListaAlunosDecLei357, ListaDeTurmasRecoMISi)
        ' A Nothing or empty student list ends the export with code 3 before any file is written.
        If Alunos Is Nothing Then
            Mensagens.Add("Não existem Alunos para exportar")
            result.Add(3, Mensagens)
            Return result
        ElseIf Alunos.Count = 0 Then
            Mensagens.Add("Não existem Alunos para exportar")
            result.Add(3, Mensagens)
            Return result
        End If
        Dim Turmas As List(Of XElement) = TurmasMISI.DadosTurmas(IDEscola, AnoLectivoInteiro, ListaTBasico, ListaTSecundario, ListaTProfissional, ListaTRecorrente, ListaTEFA, ListaDeTurmasNormalMisi, ListaDeTurmasProfMisi)
        Dim ListaPreEscolar As List(Of XElement) = PreEscolar.DadosPreEscolar(IDEscola, Momento)

        ' The root element combines the school header, students, classes and pre-school entries
        ' into the document that is validated below.
        Dim Root As XElement = EscolaBasico.Root(CodigoEscola, AnoLectivoTexto, Momento, Escola, Alunos, Turmas, ListaPreEscolar)

        ' XDocument.Save writes with the encoding named in this declaration, so the file on disk
        ' is ISO-8859-1, not UTF-8.
        Dim Doc As New XDocument(New XDeclaration("1.0", "ISO-8859-1", "yes"), Root)
        CaminhoXML = Caminho & "\" & NomeFicheiro
        Doc.Save(CaminhoXML)

        ' The Finally closes the XmlTextReader even if schema loading or reading throws, releasing
        ' the file so it can be deleted afterwards.
        Try
            Call ValidaXSDVersao2(CaminhoXML, FichStruct, FichGlobalTypes)
        Finally
            If Reader IsNot Nothing Then Reader.Close()
        End Try

        ' Validation errors are collected rather than thrown; the XML is removed (ignoring delete
        ' failures), and keys 4, 5 and 3 are all returned together.
        If ListaErros.Count <> 0 Then
            result.Add(4, ListaErros)
            result.Add(5, ListaErrosComXml)
            Try
                System.IO.File.Delete(CaminhoXML)
            Catch ex As Exception
            End Try
            Mensagens.Add("Falhou a Validação do Ficheiro XML")
            result.Add(3, Mensagens)
            Return result
        End If

        ' Replace changes every occurrence of "xml", case-sensitively: "alunos.xml" gives
        ' "alunos.zip", and "xml_alunos.xml" gives "zip_alunos.zip".
        Dim CaminhoZip As String = Caminho & "\" & Replace(NomeFicheiro, "xml", "zip")
        ' The zip password comes from the stored MISI_ZIP_IMPORT login; the ?. yields Nothing when
        ' no such login exists. Here the XML delete is outside a Try, so an I/O error during it
        ' propagates.
        If Not Zip.Compress(Caminho, NomeFicheiro, Replace(NomeFicheiro, "xml", "zip"), i9.Services.CredentialManager.Service.GetLogin(i9.Services.CredentialManager.LoginKeys.MISI_ZIP_IMPORT.Id)?.Password) Then
            System.IO.File.Delete(CaminhoXML)

            Mensagens.Add("Erro ao Compactar o Ficheiro")
            result.Add(3, Mensagens)
            Return result
        End If

        ' After a successful zip, the zip file stays on disk on every path; only the XML is
        ' deleted.
        If SoGerarFicheiro Then
            Try
                System.IO.File.Delete(CaminhoXML)
            Catch ex As Exception
            End Try
            Mensagens.Add(CaminhoZip)
            result.Add(2, Mensagens)
            Return result
        End If

        ' EnviaFicheiroAlunos answers "true#" or "false#detail"; splitting on "#" gives the flag
        ' in Envio(0), which the If converts from text to Boolean, and the detail in Envio(1).
        Dim Envio() As String = Split(EnviaFicheiroAlunos(CaminhoZip), "#")
        If Envio(0) Then
            Try
                System.IO.File.Delete(CaminhoXML)
            Catch ex As Exception
            End Try

            result.Add(1, Mensagens)
            Return result
        Else
            Try
                System.IO.File.Delete(CaminhoXML)
            Catch ex As Exception
            End Try

            Mensagens.Add(Envio(1))
            result.Add(3, Mensagens)
            Return result
        End If
    End Function

    ''' <summary>
    ''' Same pipeline as GeraFicheiro but with the _0M builders: no class elements and no
    ''' classification, absence or grouped-class data, and the same result keys returned as Object.
    ''' </summary>
    Function GeraFicheiro_0M(IDEscola As Integer, NomeEscolaImpressao As String, Caminho As String, FichStruct As String, FichGlobalTypes As String, NomeFicheiro As String, CodigoEscola As String, AnoLectivoInteiro As Integer, AnoLectivoTexto As String, Momento As Integer, ExportarProfissional As Boolean, DataInicioAnoLectivo As DateTime, DataFimAnoLectivo As DateTime, NomeResp As String, EmailResp As String, TelefResp As String, FaxResp As String, Software As String, DataMaxima As String, SoGerarFicheiro As Boolean, ListaAlunosBasico As List(Of DTODadosAlunoMISI), ListaAlunosSecundario As List(Of DTODadosAlunoMISI), ListaAlunosProfissional As List(Of DTODadosAlunoMISI), ListaAlunosRecorrente As List(Of DTODadosAlunoMISI), ListaAlunosEFA As List(Of DTODadosAlunoMISI), ListaAlunosDecLei357 As List(Of DTODadosAlunoMISI)) As Object
        Dim result As New Dictionary(Of Integer, List(Of String))
        Dim Mensagens As New List(Of String)

        LinhasErro = New List(Of Integer)
        ListaErros = New List(Of String)
        ListaErrosComXml = New List(Of String)
        Dim Escola As XElement = EscolaBasico.Extracao(DateTime.Now.Date, NomeResp, EmailResp, TelefResp, FaxResp, Software)
        Dim Alunos As List(Of XElement) = AlunosMISI.DadosAlunos_0M(IDEscola, AnoLectivoInteiro, Momento, DataInicioAnoLectivo, DataFimAnoLectivo, DataMaxima, ListaAlunosBasico, ListaAlunosSecundario, ListaAlunosProfissional, ListaAlunosRecorrente, ListaAlunosEFA, ListaAlunosDecLei357)
        If Alunos Is Nothing Then
            Mensagens.Add("Não existem Alunos para exportar")
            result.Add(3, Mensagens)
            Return result
        ElseIf Alunos.Count = 0 Then
            Mensagens.Add("Não existem Alunos para exportar")
            result.Add(3, Mensagens)
            Return result
        End If

        Dim ListaPreEscolar As List(Of XElement) = PreEscolar.DadosPreEscolar_0M(IDEscola, Momento)

        ' The root element built here has no class section, unlike the one built by GeraFicheiro.
        Dim Root As XElement = EscolaBasico.Root_0M(CodigoEscola, AnoLectivoTexto, Momento, Escola, Alunos, ListaPreEscolar)

        Dim Doc As New XDocument(New XDeclaration("1.0", "ISO-8859-1", "yes"), Root)
        CaminhoXML = Caminho & "\" & NomeFicheiro
        Doc.Save(CaminhoXML)

        Try
            Call ValidaXSDVersao2(CaminhoXML, FichStruct, FichGlobalTypes)
        Finally
            If Reader IsNot Nothing Then Reader.Close()
        End Try

        If ListaErros.Count <> 0 Then
            result.Add(4, ListaErros)
            result.Add(5, ListaErrosComXml)
            Try
                System.IO.File.Delete(CaminhoXML)
            Catch ex As Exception
            End Try
            Mensagens.Add("Falhou a Validação do Ficheiro XML")
            result.Add(3, Mensagens)
            Return result
        End If

        Dim CaminhoZip As String = Caminho & "\" & Replace(NomeFicheiro, "xml", "zip")

        If Not Zip.Compress(Caminho, NomeFicheiro, Replace(NomeFicheiro, "xml", "zip"), i9.Services.CredentialManager.Service.GetLogin(i9.Services.CredentialManager.LoginKeys.MISI_ZIP_IMPORT.Id)?.Password) Then
            System.IO.File.Delete(CaminhoXML)

            Mensagens.Add("Erro ao Compactar o Ficheiro")
            result.Add(3, Mensagens)
            Return result
        End If

        If SoGerarFicheiro Then
            Try
                System.IO.File.Delete(CaminhoXML)
            Catch ex As Exception
            End Try
            Mensagens.Add(CaminhoZip)
            result.Add(2, Mensagens)
            Return result
        End If

        ' Success returns key 1 with an empty message list; failure returns key 3 with the
        ' service's error detail.
        Dim Envio() As String = Split(EnviaFicheiroAlunos(CaminhoZip), "#")
        If Envio(0) Then
            Try
                System.IO.File.Delete(CaminhoXML)
            Catch ex As Exception
            End Try

            result.Add(1, Mensagens)
            Return result
        Else
            Try
                System.IO.File.Delete(CaminhoXML)
            Catch ex As Exception
            End Try
            Mensagens.Add(Envio(1))
            result.Add(3, Mensagens)
            Return result
        End If
    End Function

    ''' <summary>
    ''' Reads the whole zip into memory, sends it with a token whose password hash is the same
    ''' stored login used to protect the zip, and encodes the outcome as "true#" or "false#"
    ''' followed by the service's error detail.
    ''' </summary>
    Function EnviaFicheiroAlunos(Caminho As String) As String
        Dim Token As New ISIS.AuthenticationToken()
        Token.userID = "<USER_ID>"
        Token.passwordHash = i9.Services.CredentialManager.Service.GetLogin(i9.Services.CredentialManager.LoginKeys.MISI_ZIP_IMPORT.Id)?.Password
        Dim Ficheiro As New ISIS.AlunosInput()
        Ficheiro.zipFile = My.Computer.FileSystem.ReadAllBytes(Caminho)
        Dim Request As New ISIS.sendAlunos(Token, Ficheiro)

        Dim PortTrans As New ISIS.UploadSoapClient
        Dim Response As ISIS.sendAlunos1 = Nothing
        ' Close is called only after a successful call; on any exception the client is aborted
        ' instead and the exception is rethrown to the caller.
        Try
            Response = PortTrans.SendAlunos(Request)
            PortTrans.Close()
        Catch
            PortTrans.Abort()
            Throw
        End Try
        ' A missing errorDetail is treated as success, whatever else the response holds.
        Dim ErrorDetail As String = Response.sendAlunosResult.errorDetail
        If ErrorDetail Is Nothing Then
            Return "true#"
        Else
            Return "false#" & ErrorDetail
        End If

    End Function

    ''' <summary>
    ''' Handles both schema-loading and document-validation events. Once 100 messages are stored,
    ''' later ones are dropped, which keeps ListaErros and LinhasErro the same length.
    ''' </summary>
    Private Sub ValidacaoXSD(sender As Object, e As ValidationEventArgs)
        If ListaErros.Count = 100 Then
            Exit Sub
        End If
        ListaErros.Add(e.Message)
        ' Reader.LineNumber is the position of the underlying text reader when the event fires,
        ' which ConstruirErros uses as the centre of its context window.
        LinhasErro.Add(Reader.LineNumber)

    End Sub

    ''' <summary>
    ''' Loads the two schema files, attaches ValidacaoXSD as the handler, and reads the whole
    ''' document through a validating reader so every error is reported through the callback rather
    ''' than thrown.
    ''' </summary>
    Private Function ValidaXSDVersao2(ByVal XMLPath As String, ByVal FichStruct As String, ByVal FichGlobalTypes As String) As Boolean
        Reader = New XmlTextReader(XMLPath)
        Dim erros As Boolean

        Dim TReaderStruct As New StreamReader(FichStruct)
        Dim TReaderGlobal As New StreamReader(FichGlobalTypes)

        Dim schemaStruct As New XmlSchema
        Dim schemaGlobal As New XmlSchema

        Try
            ' Problems in the schema files themselves also go to ValidacaoXSD and are counted as
            ' document errors.
            schemaStruct = XmlSchema.Read(TReaderStruct, AddressOf ValidacaoXSD)
            schemaGlobal = XmlSchema.Read(TReaderGlobal, AddressOf ValidacaoXSD)
        Finally
            TReaderStruct.Close()
            TReaderGlobal.Close()
        End Try

        Dim ReaderSettings As New XmlReaderSettings()

        ReaderSettings.ValidationType = ValidationType.Schema
        ReaderSettings.Schemas.Add(schemaStruct)
        ReaderSettings.Schemas.Add(schemaGlobal)

        AddHandler ReaderSettings.ValidationEventHandler, AddressOf ValidacaoXSD

        ' The validating reader wraps the module-level Reader, so both advance together and line
        ' numbers stay in step with validation.
        Dim ReaderValidator As XmlReader = XmlReader.Create(Reader, ReaderSettings)

        ' Reading to the end is what drives validation; the nodes themselves are discarded.
        While ReaderValidator.Read()
            If ListaErrosComXml.Count = 100 Then
                Exit While
            End If
        End While
        ' Runs after the reader has finished, so it sees the full set of error lines.
        ConstruirErros()
        Return erros
    End Function


    Private Sub ConstruirErros()
        If LinhasErro.Count = 0 Then
            Exit Sub
        End If

        For Each Linhas In LinhasErro
            Dim NovoErroXML As New StringBuilder()
            Dim Contador As Integer = 0
            Dim NomeAluno As String = ""
            Dim NumID As String = ""
            Using sReader As New StreamReader(CaminhoXML)
                Dim Linha As String = "will be ignored"
                While Linha IsNot Nothing
                    Linha = sReader.ReadLine()
                    If Linha Is Nothing Then
                        Exit While
                    End If
                    Contador += 1

                    'Nome do aluno com erro 
                    If Linha.Contains("<Nome>") Then
                        ' Takes the text between the first ">" and the next "<":
                        ' "<Nome>Ana</Nome>" gives "Ana". These checks run before the window test
                        ' so a name far above the error is still remembered.
                        Dim LinhaSplit() As String = Linha.Split(">")
                        Dim NomeSplit() As String = LinhaSplit(1).Split("<")
                        NomeAluno = NomeSplit(0)
                    End If

                    'ID do aluno com erro 
                    If Linha.Contains("<BI Tipo=") Then
                        Dim LinhaSplit() As String = Linha.Split(">")
                        Dim NumIDSplit() As String = LinhaSplit(1).Split("<")
                        NumID = NumIDSplit(0)
                    End If

                    If Contador < (Linhas - 30) Then
                        Continue While
                    End If

                    If Contador > (Linhas + 10) Then
                        Exit While
                    End If

                    If Contador = Linhas Then
                        ' The name and ID are the last ones seen at or before the error line; if
                        ' no name was seen, no header line is written.
                        If NomeAluno <> "" Then

                            NovoErroXML.AppendLine("Nome do aluno com erro: " & NomeAluno & ", Numero Identificação:" & NumID)

                        End If


                        NovoErroXML.AppendLine("## " & Linha & " ##")
                    Else
                        NovoErroXML.AppendLine(Linha)
                    End If

                End While



            End Using
            ' One block per entry of LinhasErro, so index i here matches index i of ListaErros.
            ListaErrosComXml.Add(NovoErroXML.ToString)

        Next
    End Sub
End Module
