' Moves staff records from the local database into the SIGE web service and turns SIGE door-access
' records into attendance checks. The export methods read Pessoal rows and pack birth date, postal
' code, address and sex into one '#'-separated string. They pass that string to per-group senders,
' which create or update SIGE users, add them to the professor or funcionario group and can push a
' photo. Each send is logged under a fixed log type, and GetLogExportacaoSIGE_InovarPessoal later
' finds those entries by matching their text. SaveRegistoLogControloAcessos must run before
' CheckFaltasPorControloAcesso, because the check reads only the stored access tables and skips
' failures already saved through SaveRegistosTratadosLogControloAcessos.
Imports InovarDal
Imports InovarDal.DALVENC
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.FGlobal
Imports MilaLia.Core.Shared
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.SIGE3WebServiceConn
Imports BriteRix.Sige3ws36
Imports SubSonic

Namespace Pessoal

    Partial Public Class UtilsSIGE

#Region "Enum"

        ''' <summary>
        ''' Members are sent as the type argument to GetAllUtilizadorByTipo and
        ''' GetUtilizadorParaInovarASE. Here only professor and funcionario are passed, and their
        ''' numeric values go to the service unchanged.
        ''' </summary>
        Private Enum TipoUtilizadoresSIGE
            visitante = -2
            professor = -3
            funcionario = -4
            aluno = -5
            motorista = -6
            fornecedor = -7
            outro = -8
        End Enum

#End Region

#Region "Métodos"

#Region "Get"

        ''' <summary>
        ''' Builds a flat list of SIGE users of the funcionario and professor types, as
        ''' DtoUtilizadorSIGE objects. The connection is opened once, read, and always closed in the
        ''' Finally, even when a service call throws. Nothing is filtered by AnoLetivo, so every
        ''' user of the two types is returned.
        ''' </summary>
        Public Function GetListaUtilizadoresSIGE(WebsServURL As String, AnoLetivo As Integer, PBar As TaskBarEx.FrmProgressBar) As List(Of DtoUtilizadorSIGE)
            Dim lUtilizadoresSIGE As New List(Of DtoUtilizadorSIGE)

            ' The bar is given the range 1 to 3, and steps 1 and 2 are reported below. A Nothing
            ' PBar simply skips every progress call, so the method also runs without a form.
            If PBar IsNot Nothing Then PBar.SetMinMaxProgressBar(1, 3)
            If PBar IsNot Nothing Then PBar.ReportProgress(1, "A abrir ligação ao SIGE", "A abrir ligação ao SIGE")
            ' The connection is opened before the Try, so a failure to open throws straight to the
            ' caller and the Finally never runs against a client that was never created.
            Dim _sige As SIGE3WebServiceSoapClient = New Sige3Connection().OpenConnection(WebsServURL)

            Try
            If PBar IsNot Nothing Then PBar.ReportProgress(2, "A obter utilizadores do SIGE", "A obter utilizadores do SIGE")
            ' Funcionario users are fetched first and professor users are appended, so the
            ' returned list keeps that order: all funcionario users, then all professor users.
            Dim _sigeDocentes As List(Of WSUtilizador) = _sige.GetAllUtilizadorByTipo(TipoUtilizadoresSIGE.funcionario).ToList()
            _sigeDocentes.AddRange(_sige.GetAllUtilizadorByTipo(TipoUtilizadoresSIGE.professor).ToList())

            Dim _sigeAnos As List(Of WSAnoLectivo) = _sige.GetAnosLectivos().ToList()

            For Each u In _sigeDocentes
                Dim _tipo As String = "P"
                ' Only the funcionario type maps to "F". Every other type returned, including
                ' professor, is marked "P".
                If u.Tipo = UtilizadorTipos.funcionario Then
                    _tipo = "F"
                End If

                Dim _temPlano As Boolean = True
                Dim _anoID = u.AnolectivoID
                Dim _anoLetivo As Integer = 0
                If _anoID.HasValue Then
                    _anoLetivo = _anoID.Value
                End If

                ' A user whose EstablecimentoID is 0 is flagged with no plan (False). Any other
                ' value, including negative ones, leaves the flag True.
                If u.EstablecimentoID = 0 Then
                    _temPlano = False
                End If

                lUtilizadoresSIGE.Add(New DtoUtilizadorSIGE(u.ID, u.ExternalID, u.Processo, u.Nome, u.NContribuinte, u.CardNumber, _tipo, _temPlano))

            Next
            Finally
                ' If Close throws, for example on a faulted channel, Abort tears the client down
                ' without the graceful shutdown. The inner Try keeps that failure from escaping
                ' the Finally and replacing the result or an earlier exception.
                Try
                    _sige.Close()
                Catch
                    _sige.Abort()
                End Try
            End Try

            Return lUtilizadoresSIGE
        End Function

        ''' <summary>
        ''' For each tuple (current ExternalID, new ExternalID, Pessoal key), finds the matching
        ''' SIGE user and rewrites its ExternalID. Each tuple has its own Try, so one failure is
        ''' logged and the loop moves on to the next. Every outcome is written to the local log with
        ''' the type "ENVIO FUNCIONARIO PARA SIGE - ALT EXTERNAL_ID", which
        ''' GetLogExportacaoSIGE_InovarPessoal searches later.
        ''' </summary>
        Public Sub UpdateExternalId_NoSige(ExternalID_Atual_Anterior As List(Of Tuple(Of String, String, Integer)), UtilizadorLOG As String, WebServURL As String)
            Dim tipoLog As String = "ENVIO FUNCIONARIO PARA SIGE - ALT EXTERNAL_ID"
            Dim registoLog As String = ""

            Dim _sige As SIGE3WebServiceSoapClient = New Sige3Connection().OpenConnection(WebServURL)

            For Each newEID In ExternalID_Atual_Anterior
                Dim _externalIDAtual As String = newEID.Item1
                Dim _novoExternalID As String = newEID.Item2
                Dim _nifPessoal_Docente As String = newEID.Item2
                Dim _fkPessoal_Docente As Integer = newEID.Item3

                Try
                    Dim _gCMD As New TabelasGeraisService
                    Dim _utilizadorPrimavera As WSUtilizador = Nothing

                    ' With no current ExternalID, the user is looked up through
                    ' GetUtilizadorParaInovarASE with the tuple's second item as NIF, but only
                    ' when that value is neither blank nor "0". Otherwise no lookup is made, and
                    ' the user is reported as not found.
                    If Trim(_externalIDAtual) = "" Then
                        If Trim(_nifPessoal_Docente) <> "" AndAlso _nifPessoal_Docente <> "0" Then
                            _utilizadorPrimavera = _sige.GetUtilizadorParaInovarASE(_fkPessoal_Docente, -9999, _nifPessoal_Docente, "----QQQQQQQ", "")
                        End If
                    Else
                        _utilizadorPrimavera = _sige.GetUtilizadorByExternalID(_externalIDAtual)
                    End If

                    ' A returned user with ID 0 is treated the same as Nothing, so both cases log
                    ' the failure and leave SIGE untouched.
                    If _utilizadorPrimavera Is Nothing OrElse _utilizadorPrimavera.ID = 0 Then 'Não existe no sige
                        registoLog = "Não conseguiu atualizar externalID do NIF:" & (_nifPessoal_Docente & "")
                        _gCMD.SaveRegistoLOG(Now.Year, tipoLog, registoLog, Nothing, UtilizadorLOG)
                    Else
                        ' The message keeps the "; ExternalID_Atual:x; Novo_ExternalID:y" layout
                        ' exactly, because GetLogExportacaoSIGE_InovarPessoal matches those
                        ' fragments with LIKE. The log is written before the save, so an entry
                        ' exists even if SalvarUtilzador2 then throws.
                        registoLog = "Alterou Utilizador do SIGE PK:" & CStr(_utilizadorPrimavera.ID) & "; ExternalID_Atual:" & _externalIDAtual & "; Novo_ExternalID:" & (_novoExternalID & "")
                        _gCMD.SaveRegistoLOG(Now.Year, tipoLog, registoLog, Nothing, UtilizadorLOG)

                        _utilizadorPrimavera.ExternalID = _novoExternalID
                        _sige.SalvarUtilzador2(_utilizadorPrimavera)
                    End If
                Catch ex As Exception
                    ' Errors are logged under a separate type that
                    ' GetLogExportacaoSIGE_InovarPessoal does not query. registoLog is prepended
                    ' so the error entry carries whatever message was built before the failure.
                    Dim tipoLogErro As String = "ENVIO FUNCIONARIO PARA SIGE - EXTERNAL_ID (ERRO)"

                    Dim _gCMD As New TabelasGeraisService
                    _gCMD.SaveRegistoLOG(Now.Year, tipoLogErro, registoLog & vbNewLine & "-> Erro: " & vbNewLine & ex.ToString, Nothing, UtilizadorLOG)
                End Try
            Next
        End Sub

#End Region

#Region "Salvar"

        ''' <summary>
        ''' Exports the given staff to SIGE in two passes, first those with Docente "S" and then
        ''' those with "N". Rows with any other flag are ignored. Both passes share one connection
        ''' and one start time, and all errors are gathered into a single text. An empty return
        ''' means both passes reported success or had nobody to send.
        ''' </summary>
        Public Function ExportacaoInovarPessoalSIGE3(lPessoal As List(Of DTOListaPessoal), PrefixoProcesso As String, url As String, AtualizarFoto As Boolean, PBar As TaskBarEx.FrmProgressBar, UtilizadorLOG As String) As String
            Dim _Erro As String = ""
            Dim _gs As New TalroZo.GLOBAL_.UtilService
            Dim _sige As SIGE3WebServiceSoapClient = New Sige3Connection().OpenConnection(url)


            ' The split uses only the Docente flag. The full Pessoal rows are then reloaded from
            ' the database by key, so the DTOListaPessoal objects contribute nothing beyond
            ' PK_Pessoal and that flag.
            Dim listaDocentes As List(Of Integer) = (From x In lPessoal Where x.Docente = "S" Select x.PK_Pessoal).ToList()
            Dim listaNaoDocentes As List(Of Integer) = (From x In lPessoal Where x.Docente = "N" Select x.PK_Pessoal).ToList()

            Dim ctrlTime As DateTime = Now
            Dim CntParaBarraProgresso As Integer = listaDocentes.Count + listaNaoDocentes.Count
            ' The progress range is laid out so that docentes take steps from 2 onward and
            ' non-docentes start at the docente count plus 3. The +4 leaves headroom at both ends.
            ' For example, 5 docentes and 3 others give a range of 1 to 12.
            If PBar IsNot Nothing Then PBar.SetMinMaxProgressBar(1, CntParaBarraProgresso + 4)

            If listaDocentes.Count <> 0 Then
                Dim dtosListaDocentes As New List(Of DTOProfessores)

                Dim lProfsDocentes As List(Of DALVENC.Pessoal) = DB.Select().From(DALVENC.Pessoal.Schema).Where(DALVENC.Pessoal.Columns.Pk_Pessoal).In(listaDocentes).ExecuteAsCollection(Of PessoalCollection)().ToList()

                ' Collects the distinct postal-code ids so that all postal codes are fetched in
                ' one query instead of one query per person.
                Dim lidCodPostal As List(Of Integer) = Lists.Distinct(lProfsDocentes, DALVENC.Pessoal.Columns.Id_CodPostal).ToList()
                ' Adding -1 to an empty list keeps the IN clause from being empty. An empty list
                ' would produce "IN ()", which SQL Server rejects. A -1 id simply matches no
                ' postal code.
                If lidCodPostal.Count = 0 Then lidCodPostal.Add(-1)
                Dim lcp As List(Of T_Codigos_Postai) = DB.Select().From(T_Codigos_Postai.Schema).Where(T_Codigos_Postai.Columns.Id_Codigo_Postal).In(lidCodPostal).ExecuteAsCollection(Of T_Codigos_PostaiCollection)().ToList()

                For Each p In lProfsDocentes
                    ' People without a Cf value are skipped here and never reach the exporter, so
                    ' they produce no "missing NIF" error. They simply do not appear in the
                    ' result.
                    If p.CfHasValue Then

                        Dim strCodigoPostal As String = ""
                        Dim DtNascimento As String = _gs.TryGetValue(p.Data_Nas, "")
                        If p.Id_CodPostalHasValue Then
                            strCodigoPostal = GetCodigoPostal(p.Id_CodPostal, lcp)
                        End If
                        Dim morada As String = p.Morada
                        Dim sexo As String = p.Sexo

                        ' Packs the data as date#code#cp3#locality#address#sex. GetCodigoPostal
                        ' supplies "code#cp3#locality", and "##" stands in when there is none, so
                        ' the split still yields six parts. For example, date D, no postal code,
                        ' address A and sex M give "D###A#M", which splits into D, "", "", "", A,
                        ' M. A '#' inside the address or date would shift every later field.
                        Dim strNomeReduzido As String = DtNascimento & "#" & If(strCodigoPostal = "", "##", strCodigoPostal) & "#" & morada & "#" & sexo

                        dtosListaDocentes.Add(New DTOProfessores(p.Nome, strNomeReduzido, CStr(p.Cf), p.Email, 0, p.Numproc, p.Telemovel, p.DescrIdentificacao, False, p.Pk_Pessoal, False))
                    End If
                Next

                Try
                    ' The docente exporter collects per-person errors instead of stopping, and
                    ' they are joined one per line. Progress starts at step 2 to match the layout
                    ' set above.
                    Dim lerror As List(Of String) = ExportacaoDocentesSIGE3(dtosListaDocentes, PrefixoProcesso, _sige, AtualizarFoto, 2, ctrlTime, PBar, UtilizadorLOG)
                    Dim strErro As String = String.Join(vbNewLine, lerror)
                    If lerror.Count > 0 Then
                        _Erro = strErro
                    End If
                Catch ex As Exception
                    If Trim(_Erro) = "" Then
                        _Erro = ex.ToString
                    Else
                        _Erro &= vbNewLine & ex.ToString
                    End If
                End Try

            End If

            If listaNaoDocentes.Count <> 0 Then
                Dim dtosListaDocentes As New List(Of DTOProfessores)

                Dim lPessoalND As List(Of DALVENC.Pessoal) = DB.Select().From(DALVENC.Pessoal.Schema).Where(DALVENC.Pessoal.Columns.Pk_Pessoal).In(listaNaoDocentes).ExecuteAsCollection(Of PessoalCollection)().ToList()

                Dim lidCodPostal As List(Of Integer) = Lists.Distinct(lPessoalND, DALVENC.Pessoal.Columns.Id_CodPostal).ToList()
                If lidCodPostal.Count = 0 Then lidCodPostal.Add(-1)
                Dim lcp As List(Of T_Codigos_Postai) = DB.Select().From(T_Codigos_Postai.Schema).Where(T_Codigos_Postai.Columns.Id_Codigo_Postal).In(lidCodPostal).ExecuteAsCollection(Of T_Codigos_PostaiCollection)().ToList()

                For Each p In lPessoalND
                    If p.CfHasValue Then
                        Dim strCodigoPostal As String = ""
                        Dim DtNascimento As String = _gs.TryGetValue(p.Data_Nas, "")
                        If p.Id_CodPostalHasValue Then
                            strCodigoPostal = GetCodigoPostal(p.Id_CodPostal, lcp)
                        End If
                        Dim morada As String = p.Morada
                        Dim sexo As String = p.Sexo

                        Dim strNomeReduzido As String = DtNascimento & "#" & If(strCodigoPostal = "", "##", strCodigoPostal) & "#" & morada & "#" & sexo

                        dtosListaDocentes.Add(New DTOProfessores(p.Nome, strNomeReduzido, CStr(p.Cf), p.Email, 0, p.Numproc, p.Telemovel, p.DescrIdentificacao, False, p.Pk_Pessoal, False))
                    End If
                Next

                Try
                    ' Non-docente progress starts after the docente steps, at docente count plus
                    ' 3. The step is counted from all docentes selected, including those skipped
                    ' for having no Cf.
                    Dim erroND As String = ExportacaoNaoDocentesSIGE3(dtosListaDocentes, PrefixoProcesso, _sige, AtualizarFoto, (listaDocentes.Count + 3), ctrlTime, PBar, UtilizadorLOG)
                    ' The non-docente exporter returns a fixed success sentence instead of an
                    ' error list. Any other text is an error, and the comparison ignores case, so
                    ' it must match the sentence returned by ExportacaoNaoDocentesSIGE3.
                    If UCase(erroND) <> UCase("Operação concluida com sucesso.") Then
                        If Trim(_Erro) = "" Then
                            _Erro = erroND
                        Else
                            _Erro &= vbNewLine & erroND
                        End If
                    End If
                Catch ex As Exception
                    If Trim(_Erro) = "" Then
                        _Erro = ex.ToString
                    Else
                        _Erro &= vbNewLine & ex.ToString
                    End If
                End Try

            End If

            Return _Erro
        End Function

        ''' <summary>
        ''' Creates or updates one SIGE professor user per DTO, matched by NIF. It then adds the
        ''' user to the professor-type group and, if asked, uploads the stored photo. Per-person
        ''' failures are collected and the loop continues, so one bad record never stops the batch.
        ''' A failed connection probe or a missing group returns a single-message list at once.
        ''' </summary>
        Public Function ExportacaoDocentesSIGE3(lDocentes As List(Of DTOProfessores), PrefixoSige As String, ws As SIGE3WebServiceSoap, AtualizarFoto As Boolean, CntParaBarraProgresso As Integer, Inicio As DateTime, PBar As TaskBarEx.FrmProgressBar, UtilizadorLOG As String) As List(Of String)

            ' GetCodeVersion serves only as a cheap probe. If the service is unreachable, the
            ' method returns one error message before any user is touched.
            Try : ws.GetCodeVersion() : Catch ex As Exception : Return {"Erro na conexão com o SIGE3." & vbNewLine & vbNewLine & ex.ToString()}.ToList() : End Try

            Dim lstGrupo = ws.GetAllGrupo().ToList()
            ' The group is found by its type, not by its name or id. The first group of professor
            ' type is used, and its ID is later passed to AddGroupToUser.
            Dim grupoProfessore = lstGrupo.Find(Function(x) x.Tipo = UtilizadorGrupoTipos.professor)

            If grupoProfessore Is Nothing Then Return {"Não existe no SIGE o grupo docente."}.ToList

            Dim _errosGravacao As New List(Of String)
            Dim contadorPBar As Integer = CntParaBarraProgresso
            Dim cntPessoal As Integer = 1
            Dim cntTotPessoal As Integer = lDocentes.Count
            For Each professor As DTOProfessores In lDocentes

                ' Uses non-short-circuit Or, but a Nothing string also equals "" in Visual Basic,
                ' so both checks agree. People without a NIF are listed as errors and get no
                ' progress step.
                If professor.NumeroContribuinte Is Nothing Or professor.NumeroContribuinte = "" Then
                    _errosGravacao.Add(professor.Nome & " - Não tem o NIF preenchido.")
                Else
                    ' A Nothing result means the NIF is not yet in SIGE, so a new WSUtilizador is
                    ' built and saved as a new user. Either way the ExternalID is set to the NIF,
                    ' which keeps later lookups by ExternalID aligned with the NIF.
                    Dim u_k As WSUtilizador = ws.GetUtilizadorParaInovarASE(TipoUtilizadoresSIGE.professor, 0, professor.NumeroContribuinte, professor.NumeroContribuinte, "")
                    Dim isNewUserSIGE As Boolean = u_k Is Nothing
                    If u_k Is Nothing Then u_k = New WSUtilizador()
                    u_k.ExternalID = professor.NumeroContribuinte

                    ' Unpacks the string built by ExportacaoInovarPessoalSIGE3. Part 0 is the
                    ' birth date, parts 1 to 3 are the postal code, extension and locality, part 4
                    ' is the address and part 5 is the sex. Part 3 fills both
                    ' CodigoPostalDesignacao and Localidade. For example, "D#C#E#L#A#F" sets
                    ' CodigoPostal to C, CodigoPostalExtencao to E, both locality fields to L,
                    ' Morada to A and Sexo to False.
                    If professor.NomeReduzido <> "" Then
                        If professor.NomeReduzido.Contains("#") Then
                            Dim str() As String
                            str = Split(professor.NomeReduzido, "#")
                            u_k.DataNascimento = UtilService.CDateMinha(str(0))
                            If UBound(str) > 1 Then u_k.CodigoPostal = str(1)
                            If UBound(str) >= 2 Then u_k.CodigoPostalExtencao = str(2)
                            If UBound(str) >= 3 Then u_k.CodigoPostalDesignacao = str(3)
                            If UBound(str) >= 3 Then u_k.Localidade = str(3)
                            If UBound(str) >= 4 Then u_k.Morada = str(4)

                            If UBound(str) >= 5 Then
                                If Trim(str(5)) <> "" Then
                                    ' Sexo is True only for "M". Any other non-blank letter
                                    ' becomes False, and a blank part leaves the existing value
                                    ' untouched.
                                    u_k.Sexo = If(Trim(str(5)) = "M", True, False)
                                End If
                            End If

                        Else
                            ' Without a '#', the whole string is treated as the birth date.
                            u_k.DataNascimento = UtilService.CDateMinha(professor.NomeReduzido)
                        End If
                    End If

                    ' The prefix and the key are concatenated as text and converted to Long. For
                    ' example, prefix "9" and key 123 give 9123. A prefix that is not made of
                    ' digits makes the conversion throw, which aborts the whole pass in the
                    ' caller's Catch.
                    Dim UsernameString As Long = professor.PK_Professor
                    If Trim(PrefixoSige) <> "" Then
                        UsernameString = PrefixoSige & professor.PK_Professor
                    End If

                    ' An existing SIGE user keeps its Processo number unless it is 0. A computed
                    ' value of 0 is never written.
                    If isNewUserSIGE OrElse (u_k.Processo = 0) Then
                        If UsernameString <> 0 Then
                            u_k.Processo = UsernameString
                        End If
                    End If

                    u_k.Email = professor.Email
                    u_k.Nome = professor.Nome
                    u_k.BI = professor.NumID
                    u_k.NContribuinte = professor.NumeroContribuinte
                    u_k.Telemovel = professor.Telefone

                    u_k.Tipo = UtilizadorTipos.professor

                    Dim sigeResult As ResultOfInt64 = Nothing
                    ' The save and the group assignment run in full a second time if the first
                    ' attempt throws. Business failures reported through Ok = False are not
                    ' retried: they add an error and skip to the next person, and they also skip
                    ' the photo and the progress report.
                    Try
                        Dim r2 = ws.SalvarUtilzador2(u_k)
                        ' Every save attempt is logged with the result "True", or with "False
                        ' Erro:" followed by the service message. The log records the Processo
                        ' sent, not the SIGE id.
                        SaveRegistoLOG(professor.Nome, u_k.Processo, professor.FK_Pessoal, r2.Ok & If(r2.Ok = True, "", " Erro:" & r2.Message), UtilizadorLOG)
                        If r2.Ok = False Then
                            _errosGravacao.Add("Docente '" & professor.Nome & "' - " & r2.Message)
                            Continue For
                        End If

                        ' r2.Value is the SIGE id of the saved user. It is used for the group link
                        ' and, through sigeResult, for the photo upload.
                        Dim r3 = ws.AddGroupToUser(r2.Value, grupoProfessore.ID)
                        If r3.Ok = False Then
                            _errosGravacao.Add("Docente '" & professor.Nome & "' - " & r3.Message)
                            Continue For
                        End If

                        sigeResult = r2
                    Catch ex As Exception
                        Try
                            Dim r2 = ws.SalvarUtilzador2(u_k)
                            SaveRegistoLOG(professor.Nome, u_k.Processo, professor.FK_Pessoal, r2.Ok & If(r2.Ok = True, "", " Erro:" & r2.Message), UtilizadorLOG)
                            If r2.Ok = False Then
                                _errosGravacao.Add("Docente '" & professor.Nome & "' - " & r2.Message)
                                Continue For
                            End If

                            Dim r3 = ws.AddGroupToUser(r2.Value, grupoProfessore.ID)
                            If r3.Ok = False Then
                                _errosGravacao.Add("Docente '" & professor.Nome & "' - " & r3.Message)
                                Continue For
                            End If

                            sigeResult = r2
                        Catch exa As Exception
                            _errosGravacao.Add("Docente '" & professor.Nome & "' - " & exa.ToString)
                        End Try
                    End Try

                    ' The photo is sent only after both the save and the group link succeed. A
                    ' missing image, or bytes that fail IsValidImage, are skipped silently, and
                    ' the AlterarFoto result is not checked.
                    If AtualizarFoto AndAlso sigeResult IsNot Nothing Then
                        Dim bytesFoto() As Byte = (New ImagensService).GetFotoPessoal(professor.FK_Pessoal)
                        If bytesFoto IsNot Nothing AndAlso bytesFoto.IsValidImage() Then
                            Dim alterarFotoRequest As New AlterarFotoRequest(sigeResult.Value, bytesFoto)
                            ws.AlterarFoto(alterarFotoRequest)
                        End If
                    End If

                    ' Progress advances once per person who has a NIF and did not hit a Continue
                    ' For. A person whose retry also threw still advances it.
                    If PBar IsNot Nothing Then PBar.ReportProgress(contadorPBar, UtilService.GetContagemDiferencaEntreHoras(Inicio, Now) & " » OK do SIGE (" & professor.Nome & ")", "A comunicar com o SIGE ... registo " & cntPessoal & " de " & cntTotPessoal & " ...")
                    contadorPBar += 1
                    cntPessoal += 1
                End If
            Next


            Return _errosGravacao
        End Function

        ''' <summary>
        ''' Does the same job as ExportacaoDocentesSIGE3 for the funcionario type and group, with
        ''' two differences. The first failure returns its message at once, so the remaining people
        ''' are not sent. People without a NIF are skipped without any message. Full success returns
        ''' the fixed sentence that ExportacaoInovarPessoalSIGE3 tests for.
        ''' </summary>
        Private Function ExportacaoNaoDocentesSIGE3(lNDocentes As List(Of DTOProfessores), PrefixoSige As String, ws As SIGE3WebServiceSoap, AtualizarFoto As Boolean, CntParaBarraProgresso As Integer, Inicio As DateTime, PBar As TaskBarEx.FrmProgressBar, UtilizadorLOG As String) As String

            Try
                ws.GetCodeVersion()
            Catch ex As Exception
                Return "Erro na conexão com o SIGE3." & vbNewLine & vbNewLine & ex.ToString()
            End Try

            Dim lstGrupo = ws.GetAllGrupo().ToList()
            Dim grupoProfessore = lstGrupo.Find(Function(x) x.Tipo = UtilizadorGrupoTipos.funcionario)

            ' The name grupoProfessore is reused here, but the lookup is by the funcionario group
            ' type.
            If grupoProfessore Is Nothing Then Return "Não existe no SIGE o grupo funcionário."

            Dim cntTot As Integer = lNDocentes.Count
            Dim contadorPBar As Integer = CntParaBarraProgresso
            Dim cnt As Integer = 1
            For Each professor In lNDocentes
                If Not (professor.NumeroContribuinte Is Nothing) AndAlso professor.NumeroContribuinte <> "" Then
                    ' The lookup uses the funcionario type code, so the same NIF is looked up
                    ' under the type being sent.
                    Dim u_k As WSUtilizador = ws.GetUtilizadorParaInovarASE(TipoUtilizadoresSIGE.funcionario, 0, professor.NumeroContribuinte, professor.NumeroContribuinte, "")
                    Dim isNewUserSIGE As Boolean = u_k Is Nothing
                    If u_k Is Nothing Then u_k = New WSUtilizador()
                    u_k.ExternalID = professor.NumeroContribuinte

                    If professor.NomeReduzido <> "" Then
                        If professor.NomeReduzido.Contains("#") Then
                            Dim str() As String
                            str = Split(professor.NomeReduzido, "#")
                            u_k.DataNascimento = UtilService.CDateMinha(str(0))
                            If UBound(str) > 1 Then u_k.CodigoPostal = str(1)
                            If UBound(str) >= 2 Then u_k.CodigoPostalExtencao = str(2)
                            If UBound(str) >= 3 Then u_k.CodigoPostalDesignacao = str(3)
                            If UBound(str) >= 3 Then u_k.Localidade = str(3)
                            If UBound(str) >= 4 Then u_k.Morada = str(4)

                            If UBound(str) >= 5 Then
                                If Trim(str(5)) <> "" Then
                                    u_k.Sexo = If(Trim(str(5)) = "M", True, False)
                                End If
                            End If

                        Else
                            u_k.DataNascimento = UtilService.CDateMinha(professor.NomeReduzido)
                        End If
                    End If

                    Dim UsernameString As Long = professor.PK_Professor
                    If Trim(PrefixoSige) <> "" Then
                        UsernameString = PrefixoSige & professor.PK_Professor
                    End If

                    If isNewUserSIGE OrElse (u_k.Processo = 0) Then
                        If UsernameString <> 0 Then
                            u_k.Processo = UsernameString
                        End If
                    End If

                    u_k.Email = professor.Email
                    u_k.Nome = professor.Nome
                    u_k.BI = professor.NumID
                    u_k.NContribuinte = professor.NumeroContribuinte
                    u_k.Telemovel = professor.Telefone

                    u_k.Tipo = UtilizadorTipos.funcionario

                    Dim sigeResult As ResultOfInt64 = Nothing
                    Try
                        Dim r2 = ws.SalvarUtilzador2(u_k)
                        SaveRegistoLOG(professor.Nome, u_k.Processo, professor.FK_Pessoal, r2.Ok & If(r2.Ok = True, "", " Erro:" & r2.Message), UtilizadorLOG)
                        ' Returning here ends the whole non-docente pass. Everyone after this
                        ' person in the list is left unsent.
                        If r2.Ok = False Then
                            Return "Funcionário(a) '" & professor.Nome & "' - " & r2.Message
                        End If

                        Dim r3 = ws.AddGroupToUser(r2.Value, grupoProfessore.ID)
                        If r3.Ok = False Then
                            Return "Funcionário(a) '" & professor.Nome & "' - " & r3.Message
                        End If

                        sigeResult = r2
                    Catch ex As Exception
                        Try
                            Dim r2 = ws.SalvarUtilzador2(u_k)
                            SaveRegistoLOG(professor.Nome, u_k.Processo, professor.FK_Pessoal, r2.Ok & If(r2.Ok = True, "", " Erro:" & r2.Message), UtilizadorLOG)
                            If r2.Ok = False Then
                                Return "Funcionário(a) '" & professor.Nome & "' - " & r2.Message
                            End If

                            Dim r3 = ws.AddGroupToUser(r2.Value, grupoProfessore.ID)
                            If r3.Ok = False Then
                                Return "Funcionário(a) '" & professor.Nome & "' - " & r3.Message
                            End If

                            sigeResult = r2
                        Catch exa As Exception
                            ' Returns only the exception text, without the person's name. The
                            ' caller shows this text as the pass's error.
                            Return exa.ToString
                        End Try
                    End Try

                    If AtualizarFoto AndAlso sigeResult IsNot Nothing Then
                        Dim bytesFoto() As Byte = (New ImagensService).GetFotoPessoal(professor.FK_Pessoal)
                        If bytesFoto IsNot Nothing AndAlso bytesFoto.IsValidImage() Then
                            Dim r4 As New AlterarFotoRequest(sigeResult.Value, bytesFoto)
                            ws.AlterarFoto(r4)
                        End If
                    End If

                    If PBar IsNot Nothing Then PBar.ReportProgress(contadorPBar, UtilService.GetContagemDiferencaEntreHoras(Inicio, Now) & " » OK do SIGE (" & professor.Nome & ")", "A comunicar com o SIGE ... registo " & cnt & " de " & cntTot & " ...")
                    contadorPBar += 1
                    cnt += 1

                End If
            Next

            ' The caller compares this exact sentence, ignoring case, so changing it turns every
            ' success into a reported error.
            Return "Operação concluida com sucesso."
        End Function

        ''' <summary>
        ''' Builds the "code#cp3#locality" part of the packed string from the preloaded postal-code
        ''' list. It returns "" when the id is 0 or not in the list, and the caller then puts "##"
        ''' in its place.
        ''' </summary>
        Private Function GetCodigoPostal(IDCP As Integer, LCP As List(Of T_Codigos_Postai)) As String
            Dim _strCodigoPostal As String = ""

            If IDCP <> 0 Then
                Dim _cp As T_Codigos_Postai = LCP.Find(Function(y) y.Id_Codigo_Postal = IDCP)
                If _cp IsNot Nothing Then
                    ' Each DBNull field still contributes its '#', so the result always has three
                    ' segments. For example, a null CP3 with code C and locality L gives "C##L".
                    If _cp.Codigo IsNot DBNull.Value Then
                        _strCodigoPostal = _cp.Codigo & "#"
                    Else
                        _strCodigoPostal = "#"
                    End If

                    If _cp.CP3 IsNot DBNull.Value Then
                        _strCodigoPostal = _strCodigoPostal & _cp.CP3 & "#"
                    Else
                        _strCodigoPostal = _strCodigoPostal & "#"
                    End If

                    If _cp.Localidade IsNot DBNull.Value Then
                        _strCodigoPostal = _strCodigoPostal & _cp.Localidade
                    End If
                End If
            End If

            Return _strCodigoPostal
        End Function

        ''' <summary>
        ''' Writes one send result under the type "ENVIO FUNCIONARIO PARA SIGE". The text must keep
        ''' its "Enviou para o SIGE PK:&lt;key&gt;;" start, because
        ''' GetLogExportacaoSIGE_InovarPessoal finds a person's entries by that prefix.
        ''' </summary>
        Private Sub SaveRegistoLOG(NomePessoal_Docente As String, NumeroProcesso As Integer, PKPessoal_Docente As Integer, ResultadoSige As String, UtilizadorLOG As String)
            Dim tipoLog As String = "ENVIO FUNCIONARIO PARA SIGE"
            Dim registoLog As String = "Enviou para o SIGE PK:" & CStr(PKPessoal_Docente) & "; Nome:" & NomePessoal_Docente & "; Processo:" & NumeroProcesso & "; Resultado:" & (ResultadoSige & "")

            Dim _gCMD As New TabelasGeraisService
            _gCMD.SaveRegistoLOG(Now.Year, tipoLog, registoLog, Nothing, UtilizadorLOG)
        End Sub

#End Region

#Region "Save"

        ''' <summary>
        ''' Returns a person's SIGE export history, newest first, as display lines. It merges the
        ''' send entries found by Pessoal key with the ExternalID-change entries found by NIF. It
        ''' depends on the message layouts written by SaveRegistoLOG and UpdateExternalId_NoSige.
        ''' </summary>
        Public Function GetLogExportacaoSIGE_InovarPessoal(FKPessoal As Integer, NIF As String) As List(Of String)

            Dim LTextoLog As New List(Of String)

            ' Quotes in the NIF are doubled because it is pasted into the SQL text. The key is an
            ' Integer and goes in unquoted.
            Dim _nifSQL As String = Replace(NIF, "'", "''")

            Dim strSQL As String = ""

            strSQL = "SELECT " & D_Log.RegistoLOGColumn.QualifiedName & ", " & D_Log.CreatedOnColumn.QualifiedName & ", " & D_Log.CreatedByColumn.QualifiedName & " "
            strSQL &= "FROM " & Tables.D_Log & " "
            ' The ';' after the key stops partial matches. For example, key 12 matches "PK:12;"
            ' but not "PK:123;".
            strSQL &= "WHERE (" & D_Log.TipoLOGColumn.QualifiedName & " = 'ENVIO FUNCIONARIO PARA SIGE') AND (" & D_Log.RegistoLOGColumn.QualifiedName & " LIKE 'Enviou para o SIGE PK:" & FKPessoal & ";%') "

            strSQL &= "UNION "

            strSQL &= "SELECT " & D_Log.RegistoLOGColumn.QualifiedName & ", " & D_Log.CreatedOnColumn.QualifiedName & ", " & D_Log.CreatedByColumn.QualifiedName & " "
            strSQL &= "FROM " & Tables.D_Log & " "
            ' The current ID is followed by ';' in the message, and the new ID comes last, so the
            ' second pattern has no trailing wildcard. The NIF is found as either the old or the
            ' new ExternalID.
            strSQL &= "WHERE (" & D_Log.TipoLOGColumn.QualifiedName & " = 'ENVIO FUNCIONARIO PARA SIGE - ALT EXTERNAL_ID') AND " &
                "((" & D_Log.RegistoLOGColumn.QualifiedName & " LIKE '%; ExternalID_Atual:" & _nifSQL & ";%') OR (" & D_Log.RegistoLOGColumn.QualifiedName & " LIKE '%; Novo_ExternalID:" & _nifSQL & "')) "

            ' UNION also removes rows that are duplicated in all three columns before sorting
            ' newest first.
            strSQL &= "ORDER BY " & D_Log.CreatedOnColumn.QualifiedName & " DESC "


            Dim DT_result As DataTable = SQL.Q(SubsonicProviderHelpers.VencimentosP, strSQL, SQL.EmptyParam)

            For Each oRow As DataRow In DT_result.Rows()

                ' Each entry becomes a header line with the date, time and author, followed by an
                ' indented message. A missing CreatedOn shows as 1900-01-01.
                Dim strLinha As String = " » " & Dates.To_ddmmyyyyhhmmss(DataRows.Try(Of Date)(oRow, "CreatedON", #1/1/1900#)) & " (" & DataRows.Try(Of String)(oRow, "CreatedBY", "") & ")"
                strLinha &= vbNewLine & "    - " & DataRows.Try(Of String)(oRow, "RegistoLog", "") & vbNewLine

                LTextoLog.Add(strLinha)
            Next

            Return LTextoLog
        End Function

        ''' <summary>
        ''' Downloads SIGE access events for active staff over a date range and stores them one day
        ''' at a time, as a header row per day and user group with a detail row per event. Days
        ''' already stored for the same group are soft-deleted first, so running the same range
        ''' again replaces the stored data instead of duplicating it. CheckFaltasPorControloAcesso
        ''' reads only the non-deleted rows.
        ''' </summary>
        Public Sub SaveRegistoLogControloAcessos(DiaInicio As Date, DiaFim As Date, BaseURI As String, PessoalDocente As Boolean, PessoalNaoDocente As Boolean, ByVal PBar As TaskBarEx.FrmProgressBar, UtilizadorLOG As String)
            Dim _strTipoUtilizadores As String = "D_ND"

            Dim strSQL As String = ""
            strSQL = "SELECT " & DALVENC.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALVENC.Pessoal.NumprocColumn.QualifiedName & ", " & DALVENC.Pessoal.NomeColumn.QualifiedName & ", " & DALVENC.Pessoal.CfColumn.QualifiedName & " "
            strSQL &= "FROM " & Tables.Pessoal & " "
            strSQL &= "WHERE (" & DALVENC.Pessoal.ActivoColumn.QualifiedName & " = 1) AND (ISNULL(" & DALVENC.Pessoal.DeletedColumn.QualifiedName & ", 0) = 0) "

            ' The group code is "D" or "ND" when exactly one flag is set. When both flags are
            ' True, or both are False, no Docente filter is added and the code stays "D_ND". The
            ' code is stored on each day header and used to find the headers to replace.
            If PessoalDocente = False OrElse PessoalNaoDocente = False Then
                If PessoalDocente = True Then
                    _strTipoUtilizadores = "D"
                    strSQL &= "AND (" & DALVENC.Pessoal.DocenteColumn.QualifiedName & " = 'S') "
                End If

                If PessoalNaoDocente = True Then
                    _strTipoUtilizadores = "ND"
                    strSQL &= "AND (" & DALVENC.Pessoal.DocenteColumn.QualifiedName & " = 'N') "
                End If
            End If

            Dim DT_Pessoal As DataTable = SQL.Q(SubsonicProviderHelpers.VencimentosP, strSQL, SQL.EmptyParam)
            ' With no matching staff or no configured access points, nothing is downloaded and no
            ' days are touched.
            If DT_Pessoal.Rows.Count = 0 Then Exit Sub

            ' The staff Cf values are sent as the SIGE ExternalIDs, which ties in with the export
            ' setting each user's ExternalID to the NIF.
            Dim LCriterioIDSIGE As List(Of String) = DataTables.ColumnAsList(Of String)(DT_Pessoal, "CF")

            Dim LPontosAcesso As Dictionary(Of Long, String) = New TabelasGeraisService().GetPostosAcessoSige()
            If LPontosAcesso.Count = 0 Then Exit Sub

            Dim LIDPontosAcessoSIGE As List(Of Long) = LPontosAcesso.Keys.ToList

            Dim _ReqSIGE As New UnicardRestService.RequestAcessos
            _ReqSIGE.ExternalIDS = LCriterioIDSIGE
            _ReqSIGE.De = DiaInicio.Date
            ' The request ends at 23:59:59 on the last day, so the whole last day is fetched.
            _ReqSIGE.Ate = New Date(DiaFim.Year, DiaFim.Month, DiaFim.Day, 23, 59, 59)
            _ReqSIGE.IDsPontosDeAcesso = LIDPontosAcessoSIGE

            Dim LResultadoAcessosSIGE As List(Of UnicardRestService.ApiAcesso) = UnicardRestService.DaAcessos(BaseURI, _ReqSIGE)
            ' The zero-day case is bumped to 1 only to give the progress bar a sensible range. The
            ' loop below runs from 0 to the real difference, so the last day is always included.
            ' For example, the 1st to the 3rd gives a difference of 2 and three passes.
            Dim _totalDiasAExportar As Long = DateDiff(DateInterval.Day, DiaInicio.Date, DiaFim.Date)

            If _totalDiasAExportar = 0 Then _totalDiasAExportar = 1
            Dim DiaIteram As Date = DiaInicio.Date

            If PBar IsNot Nothing Then PBar.SetMinMaxProgressBar(1, _totalDiasAExportar + 1)
            Dim _cntProcesso As Integer = 1
            For _diaAtual As Long = 0 To DateDiff(DateInterval.Day, DiaInicio.Date, DiaFim.Date)
                _cntProcesso += 1

                Dim _gsql As New TalroZo.GLOBAL_.UtilService

                strSQL = "SELECT " & D_LogCtrAcessoSige.Pk_LogCtrAcessoSigeColumn.QualifiedName & " "
                strSQL &= "FROM " & Tables.D_LogCtrAcessoSige & " "
                ' Finds the live headers for this day and group. Only the date part of Dia is
                ' compared, through SQLDateEqual.
                strSQL &= "WHERE (" & D_LogCtrAcessoSige.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & _gsql.SQLDateEqual(D_LogCtrAcessoSige.DiaColumn.QualifiedName, DiaIteram.Date) & ") "
                strSQL &= "AND (" & D_LogCtrAcessoSige.TipoUtilizadoresColumn.QualifiedName & " = '" & _strTipoUtilizadores & "') "

                If PBar IsNot Nothing Then PBar.ReportProgress(_cntProcesso, "", "A carregar acessos do dia - " & Dates.To_ddmmyyyy_ZeroPadded(DiaIteram) & " (" & _cntProcesso & " de " & _totalDiasAExportar & ")")

                Dim DT_Existe As DataTable = SQL.Q(SubsonicProviderHelpers.VencimentosP, strSQL, SQL.EmptyParam)
                ' Stored headers are soft-deleted, with DeletedOn and DeletedBy set, instead of
                ' removed. Their detail rows stay in the table but drop out of
                ' CheckFaltasPorControloAcesso, which also requires the header to be non-deleted.
                If DT_Existe.Rows.Count > 0 Then

                    Dim LDTPK As List(Of Integer) = DataTables.ColumnAsList(DT_Existe, "Pk_LogCtrAcessoSige")


                    strSQL = "UPDATE " & Tables.D_LogCtrAcessoSige & " SET " &
                        "" & D_LogCtrAcessoSige.DeletedOnColumn.QualifiedName & " = GETDATE(), " &
                        "" & D_LogCtrAcessoSige.DeletedByColumn.QualifiedName & " = '" & Replace(UtilizadorLOG, "'", "''") & "' " &
                        "WHERE (" & D_LogCtrAcessoSige.Pk_LogCtrAcessoSigeColumn.QualifiedName & " IN " & UtilService.BuildIN(LDTPK, "") & ") "
                    SQL.X(SubsonicProviderHelpers.VencimentosP, strSQL, SQL.EmptyParam)
                End If

                ' A header is saved for every day in the range, even one with no events, which
                ' marks the day as downloaded.
                Dim log As New D_LogCtrAcessoSige(0)
                log.Dia = DiaIteram
                log.TipoUtilizadores = _strTipoUtilizadores
                log.Save(UtilizadorLOG)

                ' Events are assigned to days by the calendar date of their timestamp, so each
                ' event falls into exactly one day's header.
                Dim lPessoalAcessos = (From x In LResultadoAcessosSIGE Where x.Data.Date = DiaIteram.Date)
                For Each pa In lPessoalAcessos
                    Dim _pkPessoal As Integer = 0
                    Dim _nomePessoal As String = ""
                    Dim _nif As String = ""

                    Dim _cf As Long = 0
                    ' Only numeric ExternalIDs can match a staff row. Others keep _cf at 0, so the
                    ' event is stored with Fk_Pessoal 0 and an empty name and NIF, and
                    ' CheckFaltasPorControloAcesso never selects it by person.
                    If IsNumeric(pa.UtilizadorExternalID) Then _cf = pa.UtilizadorExternalID

                    Dim _rowPessoal() As DataRow = DT_Pessoal.Select("CF = " & _cf & "")
                    If Not (_rowPessoal Is Nothing) AndAlso _rowPessoal.Count > 0 Then
                        _pkPessoal = DataRows.Try(_rowPessoal(0), "PK_Pessoal", 0)
                        _nomePessoal = DataRows.Try(Of String)(_rowPessoal(0), "Nome", "")
                        _nif = DataRows.Try(Of String)(_rowPessoal(0), "CF", "0")
                    End If

                    Dim log1 As New D_LogCtrAcessoSigeDetail(0)
                    ' Uses the key of the header saved just above, so the header must be saved
                    ' before any detail row.
                    log1.Fk_LogCtrAcessoSige = log.Pk_LogCtrAcessoSige
                    log1.Idsige = pa.ID
                    log1.Dia = pa.Data
                    log1.Autorizado = pa.Autorizado
                    log1.Local = pa.Local
                    log1.PontoAcesso = pa.PontoAcesso
                    log1.Resultado = pa.Resultado
                    log1.Sentido = pa.Sentido
                    log1.UtilizadorExternalID = pa.UtilizadorExternalID

                    log1.Fk_Pessoal = _pkPessoal
                    log1.Nome = _nomePessoal
                    log1.Nif = _nif


                    log1.Save(UtilizadorLOG)
                Next

                DiaIteram = DiaIteram.AddDays(1)
            Next


        End Sub

        ''' <summary>
        ''' Stores one failure that has been marked as handled. CheckEntradasSaidas hides any later
        ''' failure that matches it on person, day, the "start - end" schedule text and the entry
        ''' and exit texts. Horario, Entrada and Saida must therefore be passed exactly as they
        ''' appear in the reported failure.
        ''' </summary>
        Public Sub SaveRegistosTratadosLogControloAcessos(FKPessoal As Integer, Dia As Date, Horario As String, Entrada As String, Saida As String, UtilizadorLOG As String)
            Dim log As New D_LogCtrAcessoSIGETratado(0)
            log.Fk_Pessoal = FKPessoal
            log.Dia = Dia.Date
            log.Horario = Horario
            log.Entrada = Entrada
            log.Saida = Saida
            log.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Loads every handled record for one day, for all staff, as (person, day, schedule text,
        ''' entry text, exit text) tuples. CheckEntradasSaidas calls it once per scheduled day of
        ''' each person.
        ''' </summary>
        Private Function GetRegistosTratadosLogControloAcessos(Dia As Date) As List(Of Tuple(Of Integer, Date, String, String, String))
            Dim LRegistosTratados As New List(Of Tuple(Of Integer, Date, String, String, String))

            Dim strSQL As String = "SELECT * "
            strSQL &= "FROM " & Tables.D_LogCtrAcessoSIGETratado & " "
            ' Compares Dia with a plain date literal. The save stores only the date part, so the
            ' values match.
            strSQL &= "WHERE (" & D_LogCtrAcessoSIGETratado.DiaColumn.QualifiedName & " = '" & Dates.ToSqlDate(Dia) & "') "

            Dim DT_LogTratado As DataTable = SQL.Q(SubsonicProviderHelpers.VencimentosP, strSQL, SQL.EmptyParam)

            For Each oRow As DataRow In DT_LogTratado.Rows()
                Dim pkPessoal As Integer = DataRows.Try(oRow, "FK_Pessoal", 0)
                Dim diaRegisto As Date = DataRows.Try(Of Date)(oRow, "Dia", #1/1/1900#).Date
                Dim horaRegisto As String = DataRows.Try(Of String)(oRow, "Horario", "")
                Dim HoraEntrada As String = DataRows.Try(Of String)(oRow, "Entrada", "")
                Dim HoraSaida As String = DataRows.Try(Of String)(oRow, "Saida", "")

                LRegistosTratados.Add(Tuple.Create(pkPessoal, diaRegisto, horaRegisto, HoraEntrada, HoraSaida))
            Next

            Return LRegistosTratados
        End Function

        ''' <summary>
        ''' For each active staff member, gathers the schedule over the range and compares it with
        ''' the stored access events. It returns each person with the list of schedule blocks or
        ''' events to report. Docentes get their teaching schedule added from the other database,
        ''' matched by NIF. Everyone who has at least one schedule row gets an entry, even with an
        ''' empty list. When nobody has a schedule, the dictionary comes back empty.
        ''' </summary>
        Public Function CheckFaltasPorControloAcesso(DiaInicio As Date, DiaFim As Date, PessoalDocente As Boolean, PessoalNaoDocente As Boolean, UsaProfissional As Boolean, anoLetivo As Integer, ProfissionalSumariosHoraInicioFim As Boolean, SoAtividadesNaoLetivas As Boolean, MinutosTolerancia As Integer, PBar As TaskBarEx.FrmProgressBar, ApenasRegistosIncongruentes As Boolean) As Dictionary(Of DTOListaPessoal, List(Of DTOHorarioDocenteConjunto))
            Dim _gsql As New TalroZo.GLOBAL_.UtilService

            Dim R_Faltas As New Dictionary(Of DTOListaPessoal, List(Of DTOHorarioDocenteConjunto))

            'Obtem o pessoal 
            Dim _strSQL As String = "SELECT " & DALVENC.Pessoal.Pk_PessoalColumn.QualifiedName & ", " & DALVENC.Pessoal.NumprocColumn.QualifiedName & ", " & DALVENC.Pessoal.NomeColumn.QualifiedName & ", " & DALVENC.Pessoal.CfColumn.QualifiedName & ", "
            _strSQL &= "" & DALVENC.Pessoal.DocenteColumn.QualifiedName & ", " & DALVENC.Pessoal.EmailColumn.QualifiedName & ", " & DALVENC.Pessoal.NumeroMinimoHorasTrabColumn.QualifiedName & " "
            _strSQL &= "FROM " & Tables.Pessoal & " "
            _strSQL &= "WHERE (" & DALVENC.Pessoal.ActivoColumn.QualifiedName & " = 1) AND (ISNULL(" & DALVENC.Pessoal.DeletedColumn.QualifiedName & ", 0) = 0) "

            ' The filter works as in SaveRegistoLogControloAcessos: both flags set, or neither,
            ' means no Docente filter.
            If PessoalDocente = False OrElse PessoalNaoDocente = False Then
                If PessoalNaoDocente = True Then
                    _strSQL &= "AND (" & DALVENC.Pessoal.DocenteColumn.QualifiedName & " = 'N') "
                End If

                If PessoalDocente = True Then
                    _strSQL &= "AND (" & DALVENC.Pessoal.DocenteColumn.QualifiedName & " = 'S') "
                End If
            End If

            Dim DT_PessoalValidar As DataTable = SQL.Q(SubsonicProviderHelpers.VencimentosP, _strSQL, SQL.EmptyParam)

            If DT_PessoalValidar.Rows.Count = 0 Then Return R_Faltas

            Dim LPessoal As New List(Of DTOListaPessoal)
            For Each oRow As DataRow In DT_PessoalValidar.Rows
                LPessoal.Add(New DTOListaPessoal(DataRows.Try(oRow, "PK_Pessoal", 0), DataRows.Try(oRow, "NumProc", 0), DataRows.Try(Of String)(oRow, "Nome", ""), DataRows.Try(Of String)(oRow, "Docente", ""), DataRows.Try(Of String)(oRow, "CF", "0"), DataRows.Try(Of String)(oRow, "Email", ""), "", False))
            Next

            Dim lFKPessoal As List(Of Integer) = (From x In LPessoal Select x.PK_Pessoal).Distinct().ToList()

            'obtem o horario do pessoal
            _strSQL = "SELECT " & H_HorarioPessoal.Pk_HorarioPessoalColumn.QualifiedName & ", " & H_HorarioPessoal.Fk_PessoalColumn.QualifiedName & ", " & H_HorarioPessoal.DiaColumn.QualifiedName & ", " & H_HorarioPessoal.HoraInicioColumn.QualifiedName & ", "
            ' HoraInicioNumerico turns "08:30" into 830 so CheckEntradasSaidas can sort blocks by
            ' start time numerically.
            _strSQL &= "" & H_HorarioPessoal.HoraTermoColumn.QualifiedName & ", " & H_HorarioPessoal.ObservacoesColumn.QualifiedName & ", CAST(REPLACE(" & H_HorarioPessoal.HoraInicioColumn.QualifiedName & ",':','') AS INT) AS HoraInicioNumerico "
            _strSQL &= "FROM " & Tables.H_HorarioPessoal & " "
            _strSQL &= "WHERE (" & H_HorarioPessoal.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(lFKPessoal, "") & ") AND (" & H_HorarioPessoal.DeletedOnColumn.QualifiedName & " IS NULL) "
            _strSQL &= "AND (" & _gsql.SQLIsBetween(H_HorarioPessoal.DiaColumn.QualifiedName, DiaInicio.Date, DiaFim.Date) & ")"

            Dim DTHorariosPrimavera As DataTable = SQL.Q(SubsonicProviderHelpers.VencimentosP, _strSQL, SQL.EmptyParam)

            'Obtem o horario do Inovar Sals
            If PessoalDocente = True Then
                ' Reached only when docentes are requested. Teaching schedules come from the
                ' HorariosService rather than H_HorarioPessoal.
                Dim LHorarioEnsinoBasico As New TalroZo.EnsinoBasico.HorariosService

                _strSQL = "SELECT " & DALIDENT.Professor.Pk_ProfessorColumn.QualifiedName & ", " & DALIDENT.Professor.NumeroContribuinteColumn.QualifiedName & " "
                _strSQL &= "FROM " & DALIDENT.Tables.Professor & " "
                _strSQL &= "WHERE (ISNULL(" & DALIDENT.Professor.ApagadoColumn.QualifiedName & ",0) = 0) "

                ' Professors are read from a separate database (BdItem.InovarSals), and the only
                ' link to Pessoal is the NIF.
                Dim DTProfessores As DataTable = SQL.Q(BdItem.InovarSals, _strSQL, SQL.EmptyParam)
                Dim Cnt As Integer = DTProfessores.Rows.Count

                If PBar IsNot Nothing Then PBar.SetMinMaxProgressBar(1, If(Cnt = 0, 1, Cnt) + 4)
                Dim CntParaBarraProgresso As Integer = 1

                ' A docente with Cf "0", or with no professor row for that NIF, gets no teaching
                ' schedule added. Only the first matching professor row is used.
                For Each oRowPrimavera As DataRow In DT_PessoalValidar.Select("Docente = 'S'")
                    Dim _nifPrimavera As String = DataRows.Try(Of String)(oRowPrimavera, "CF", "0")

                    If _nifPrimavera <> "0" Then
                        Dim DTProfessor() As DataRow = DTProfessores.Select("NumeroContribuinte = '" & _nifPrimavera & "'")

                        If DTProfessor IsNot Nothing AndAlso DTProfessor.Count <> 0 Then
                            Dim _FKProfessorEBasico As Integer = DataRows.Try(DTProfessor(0), "Pk_Professor", 0)

                            CntParaBarraProgresso += 1
                            If PBar IsNot Nothing Then PBar.ReportProgress(CntParaBarraProgresso, "", "A carregar horário " & DataRows.Try(Of String)(oRowPrimavera, "Numproc", "0") & " - " & DataRows.Try(Of String)(oRowPrimavera, "Nome", "") & " (" & CntParaBarraProgresso & " de " & Cnt & ")")

                            Dim L_Dtos As List(Of DTOHorarioDocenteConjunto) = LHorarioEnsinoBasico.Get_HorarioDocenteConjuntoAgrupado(_FKProfessorEBasico, DiaInicio.Date, DiaFim.Date)
                            If UsaProfissional = True Then
                                L_Dtos.AddRange(TalroZo.GLOBAL_.Profissional.ProfissionalHorariosService.Get_HorarioDocenteConjuntoAgrupado(_FKProfessorEBasico, DiaInicio.Date, DiaFim.Date, anoLetivo, ProfissionalSumariosHoraInicioFim))
                            End If

                            If SoAtividadesNaoLetivas = True Then
                                ' With SoAtividadesNaoLetivas, entries with
                                ' FK_ActividadeNaoLectiva 0 are removed, which keeps only
                                ' non-teaching activities.
                                L_Dtos.RemoveAll(Function(x) x.FK_ActividadeNaoLectiva = 0)
                            End If

                            For Each p In L_Dtos
                                Dim _disciplina As String = p.DisciplinaExtenso
                                ' Non-teaching activities show their Cargo, when it is filled,
                                ' instead of the subject name. This text becomes the block's
                                ' Disciplina, which CheckEntradasSaidas uses to merge blocks.
                                If p.FK_ActividadeNaoLectiva > 0 AndAlso p.Cargo <> "" Then _disciplina = p.Cargo

                                ' Values are added by position, so they must follow the column
                                ' order of the schedule SELECT: key, person, day, start, end,
                                ' observations, numeric start. -9999 marks rows that did not come
                                ' from H_HorarioPessoal.
                                DTHorariosPrimavera.Rows.Add(-9999, DataRows.Try(oRowPrimavera, "Pk_Pessoal", 0), p.Dia.Date, p.HoraInicio, p.HoraTermo, _disciplina, CInt(Replace(p.HoraInicio, ":", "")))
                            Next
                        End If
                    End If
                Next
            End If

            If DTHorariosPrimavera.Rows.Count = 0 Then Return R_Faltas

            ' Only people who have schedule rows are checked. People with access events but no
            ' schedule never appear in the result.
            Dim LFKPessoalHorarios As List(Of Integer) = DataTables.Distinct(DTHorariosPrimavera, "Fk_Pessoal").ToList

            'obter todos os acessos do pessoal
            _strSQL = "SELECT " & D_LogCtrAcessoSige.DiaColumn.QualifiedName & " AS DiaBase, " & D_LogCtrAcessoSigeDetail.DiaColumn.QualifiedName & " AS DiaDetalhe, " & D_LogCtrAcessoSigeDetail.SentidoColumn.QualifiedName & ", " & D_LogCtrAcessoSigeDetail.Fk_PessoalColumn.QualifiedName & ", "
            ' PicagemJaAnalisada and DisciplinaJaAnalisada start as 0 and "" on every event.
            ' CheckEntradasSaidas writes to them to record which subject an event has already been
            ' matched to.
            _strSQL &= "" & D_LogCtrAcessoSigeDetail.PontoAcessoColumn.QualifiedName & ", CAST(0 AS BIT) AS PicagemJaAnalisada, CAST('' AS VARCHAR(100)) AS DisciplinaJaAnalisada, " & D_LogCtrAcessoSigeDetail.IdsigeColumn.QualifiedName & " "
            _strSQL &= "FROM " & Tables.D_LogCtrAcessoSigeDetail & " INNER JOIN "
            _strSQL &= "" & Tables.D_LogCtrAcessoSige & " ON " & D_LogCtrAcessoSigeDetail.Fk_LogCtrAcessoSigeColumn.QualifiedName & " = " & D_LogCtrAcessoSige.Pk_LogCtrAcessoSigeColumn.QualifiedName & " "
            ' Only authorised events under non-deleted details and headers count, and the range is
            ' applied to the header's day, not to the event's own timestamp.
            _strSQL &= "WHERE (" & D_LogCtrAcessoSigeDetail.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(lFKPessoal, "") & ") AND (" & D_LogCtrAcessoSigeDetail.AutorizadoColumn.QualifiedName & " <> 0) AND (" & D_LogCtrAcessoSigeDetail.DeletedOnColumn.QualifiedName & " IS NULL) AND "
            _strSQL &= "(" & D_LogCtrAcessoSige.DeletedOnColumn.QualifiedName & " IS NULL) AND (" & _gsql.SQLIsBetween(D_LogCtrAcessoSige.DiaColumn.QualifiedName, DiaInicio.Date, DiaFim.Date) & ") "

            Dim DTLogs As DataTable = SQL.Q(SubsonicProviderHelpers.VencimentosP, _strSQL, SQL.EmptyParam)
            ' Both scratch columns are made writable so that CheckEntradasSaidas can mark rows
            ' inside this shared table.
            DTLogs.Columns("PicagemJaAnalisada").ReadOnly = False
            DTLogs.Columns("DisciplinaJaAnalisada").ReadOnly = False

            Dim DTFerias As New DataTable


            Dim CntProcessar As Integer = LFKPessoalHorarios.Count
            If PBar IsNot Nothing Then PBar.SetMinMaxProgressBar(1, If(CntProcessar = 0, 1, CntProcessar) + 4)

            Dim CntBarraProgresso As Integer = 1
            For Each _keyFKPessoal As Integer In LFKPessoalHorarios
                Dim LDtosDatasFalhou As New List(Of DTOHorarioDocenteConjunto)

                CntBarraProgresso += 1
                Dim _dtoPessoal As DTOListaPessoal = LPessoal.FirstOrDefault(Function(x) x.PK_Pessoal = _keyFKPessoal)

                ' The person's NumeroMinimoHorasTrab, or 0 when it is missing, is passed on as the
                ' daily minimum. A value of 0 turns off the hour checks in CheckEntradasSaidas.
                Dim _valorHorasDiaria As Double = DataRows.Try(Of Double)(DT_PessoalValidar.Select("PK_Pessoal = " & _keyFKPessoal & "")(0), DALVENC.Pessoal.Columns.NumeroMinimoHorasTrab, 0)

                If PBar IsNot Nothing Then PBar.ReportProgress(CntBarraProgresso, "", "A validar acessos " & _dtoPessoal.NumProcesso & " - " & _dtoPessoal.Nome & " (" & CntBarraProgresso & " de " & CntProcessar & ")")

                ' LDtosDatasFalhou is filled in place. DTLogs is shared across people, so marks
                ' set for one person stay on the table, but they only affect that person's rows.
                CheckEntradasSaidas(DTHorariosPrimavera, _keyFKPessoal, _dtoPessoal.NumProcesso, _dtoPessoal.Nome, DTLogs, MinutosTolerancia, LDtosDatasFalhou, ApenasRegistosIncongruentes, DTFerias, _valorHorasDiaria)

                If R_Faltas.ContainsKey(_dtoPessoal) = False Then
                    ' Results are sorted by DataInicio, newest first.
                    R_Faltas.Add(_dtoPessoal, (From x In LDtosDatasFalhou Order By x.DataInicio Descending).ToList())
                End If
            Next

            Return R_Faltas
        End Function

        ''' <summary>
        ''' Fills LDatasFalhou for one person. When ApenasRegistosIncongruentes is False, every
        ''' access event is listed with no schedule check. Otherwise, each scheduled day's blocks
        ''' are merged and each block is compared with the day's entry and exit events, within
        ''' MinutosTolerancia. Failures already marked as handled are dropped, and a summary row is
        ''' added when the hours recorded fall below MinimoHorasDiarias.
        ''' </summary>
        Private Sub CheckEntradasSaidas(DTHorarios As DataTable, FKPessoal As Integer, Processo As Integer, Nome As String, DTAcessos As DataTable, MinutosTolerancia As Integer, LDatasFalhou As List(Of DTOHorarioDocenteConjunto), ApenasRegistosIncongruentes As Boolean, DTFerias As DataTable, MinimoHorasDiarias As Double)
            Dim LdiasComPonto As New List(Of Date)
            ' Schedule rows are sorted by numeric start time and events by full timestamp. The
            ' merging and the choice of entry and exit both depend on this order.
            Dim LRowsHorario() As DataRow = DTHorarios.Select("FK_Pessoal = " & FKPessoal & "", "HoraInicioNumerico ASC")
            Dim LRowsAcessos() As DataRow = DTAcessos.Select("FK_Pessoal = " & FKPessoal & "", "DiaDetalhe ASC")

            'isto serve para limitar a repetição de registos com utilização repetida 
            'o objetivo é validar as saidas e entradas
            'como o horario já está carregado, há apenas que validar as falhas
            'por isso ignoram-se as repetições assim mantendo a lista o mais pequena possivel
            If ApenasRegistosIncongruentes = False Then
                ' Each event becomes a report row with key -99999, its time as both start and end,
                ' and "access point - direction" on both sides of "##**".
                For Each oRow As DataRow In LRowsAcessos
                    Dim _dia As Date = DataRows.Try(Of Date)(oRow, "DiaDetalhe", #1/1/1900#)
                    Dim _Sentido As String = DataRows.Try(Of String)(oRow, "Sentido", "")
                    Dim _PontoAcesso As String = DataRows.Try(Of String)(oRow, "PontoAcesso", "") & " - " & _Sentido

                    ' Builds hh:mm:ss with zero padding. For example, 8:05:03 becomes "08:05:03".
                    Dim _HoraInserir As String = If(_dia.Hour < 10, "0", "") & _dia.Hour & ":" & If(_dia.Minute < 10, "0", "") & _dia.Minute & ":" & If(_dia.Second < 10, "0", "") & _dia.Second

                    ' An event at the same day and second as one already listed is added only
                    ' once.
                    If LDatasFalhou.Exists(Function(x) x.Dia = _dia.Date AndAlso x.HoraInicio = _HoraInserir) = False Then
                        Dim _dtoHAuxRelatorio As New DTOHorarioDocenteConjunto(-99999, _dia.Date, _HoraInserir, _HoraInserir, -1, _PontoAcesso & "##**" & _PontoAcesso, FKPessoal, 0, 0, 0, 0, 0, "", "", 0, 0, _HoraInserir, "", "", 0, "", 0)
                        LDatasFalhou.Add(_dtoHAuxRelatorio)
                    End If
                Next
            Else
                ' Collects the distinct dates that have schedule rows. Only these days are
                ' checked, so events on unscheduled days are never judged.
                For Each oRow As DataRow In LRowsHorario
                    Dim _dia As Date = DataRows.Try(Of Date)(oRow, "Dia", #1/1/1900#).Date

                    If LdiasComPonto.Contains(_dia) = False Then
                        LdiasComPonto.Add(_dia)
                    End If
                Next

                Dim LDiasComFalhas As New List(Of Date)

                For Each _diaComPonto In LdiasComPonto
                    Dim _LDtosHorarioDia As New List(Of HorasInicioFim)
                    ' Loaded once per day, and used below to hide failures that were already
                    ' handled.
                    Dim _LRegistosTratados As List(Of Tuple(Of Integer, Date, String, String, String)) = GetRegistosTratadosLogControloAcessos(_diaComPonto.Date)
                    Dim _KeyValueHoras As New Dictionary(Of Date, String)

                    'obtem as horas de inicio do horario 
                    For Each oRowP As DataRow In LRowsHorario
                        Dim _dia As Date = DataRows.Try(Of Date)(oRowP, "Dia", #1/1/1900#).Date

                        If _dia = _diaComPonto Then
                            Dim _HoraInicio As String = DataRows.Try(Of String)(oRowP, "HoraInicio", "")

                            Dim _HoraFim As String = DataRows.Try(Of String)(oRowP, "HoraTermo", "")

                            ' Assumes start and end times in "HH:MM" form: the first two
                            ' characters are the hour and the last two the minutes.
                            Dim curDateDia As Date = New Date(_dia.Year, _dia.Month, _dia.Day, Left(_HoraInicio, 2), Right(_HoraInicio, 2), 0)

                            Dim _Disciplina As String = DataRows.Try(Of String)(oRowP, "Observacoes", "")

                            Dim dtoH As New DTOHorarioDocenteConjunto(DataRows.Try(oRowP, "PK_HorarioPessoal", 0), DataRows.Try(Of Date)(oRowP, "Dia", #1/1/1900#).Date, DataRows.Try(Of String)(oRowP, "HoraInicio", ""), DataRows.Try(Of String)(oRowP, "HoraTermo", ""), -1, "", FKPessoal, 0, 0, 0, 0, 0, _Disciplina, "", 0, 0, _Disciplina, "", "", 0, "", 0)

                            If _LDtosHorarioDia.Count = 0 Then
                                _LDtosHorarioDia.Add(New HorasInicioFim(curDateDia, _HoraInicio, _HoraFim, dtoH))
                            Else
                                ' A block whose start equals the end of an earlier block with the
                                ' same Disciplina extends that block instead of being added. For
                                ' example, 09:00-10:00 and 10:00-11:00 of the same subject become
                                ' one block, 09:00-11:00. The DTO's HoraTermo is updated too, so
                                ' reports show the merged range.
                                Dim hf As HorasInicioFim = _LDtosHorarioDia.FirstOrDefault(Function(x) x._HoraFim = _HoraInicio AndAlso x._dtoH.Disciplina = _Disciplina)

                                If hf IsNot Nothing Then
                                    hf._HoraFim = _HoraFim
                                    hf._dtoH.HoraTermo = _HoraFim
                                Else
                                    _LDtosHorarioDia.Add(New HorasInicioFim(curDateDia, _HoraInicio, _HoraFim, dtoH))
                                End If
                            End If
                        End If
                    Next

                    For Each div In _LDtosHorarioDia.OrderBy(Function(x) x._DiaCompleto)
                        ' curDateDia and diaDateDiaFim are the block's start and end on the
                        ' checked day. All tolerance and difference checks below measure against
                        ' them.
                        Dim curDateDia As Date = New Date(_diaComPonto.Year, _diaComPonto.Month, _diaComPonto.Day, Left(div._HoraInicio, 2), Right(div._HoraInicio, 2), 0)
                        Dim diaDateDiaFim As Date = New Date(_diaComPonto.Year, _diaComPonto.Month, _diaComPonto.Day, Left(div._HoraFim, 2), Right(div._HoraFim, 2), 0)

                        'obtem os registos da picagem para o dia de cada hora
                        Dim _obtevEntrada As Boolean = False
                        ' _marcouSaida stops exit processing once an exit at or after the block
                        ' end is found. jaExisteSaida and _obtevEntrada make sure a late exit or a
                        ' late entry is recorded only once.
                        Dim _marcouSaida As Boolean = False
                        Dim jaExisteSaida As Boolean = False

                        Dim DataHoraEntrada As Date = #1/1/1900#.Date
                        Dim DataHoraSaida As Date = #1/1/1900#.Date

                        Dim _pontoEntrada As String = ""
                        Dim _pontoSaida As String = ""
                        Dim _pontoSemSentido As String = ""

                        'obtem as Datas de entrada e Saida da identidade
                        For Each oRowLog As DataRow In LRowsAcessos
                            ' Events are grouped by the header day (DiaBase) under which they were
                            ' downloaded, and their exact time is read from DiaDetalhe.
                            Dim _diaLog As Date = DataRows.Try(Of Date)(oRowLog, "DiaBase", #1/1/1900#).Date

                            If _diaLog = _diaComPonto Then
                                Dim diaDateHoraRegisto As Date = DataRows.Try(Of Date)(oRowLog, "DiaDetalhe", #1/1/1900#)

                                ' Records every event time of the day, across all blocks, with its
                                ' direction. The daily hours total further down uses this map.
                                If _KeyValueHoras.ContainsKey(diaDateHoraRegisto) = False Then
                                    _KeyValueHoras.Add(diaDateHoraRegisto, UCase(DataRows.Try(Of String)(oRowLog, "Sentido", "")))
                                End If

                                ' An event already matched to a block of the same subject is
                                ' skipped, so one event cannot count for two blocks of one
                                ' subject. It can still count for a different subject.
                                Dim jaExistePicagemAnalizadaParaAtividade As Boolean = (DataRows.Try(oRowLog, "PicagemJaAnalisada", 0) <> 0 AndAlso DataRows.Try(Of String)(oRowLog, "DisciplinaJaAnalisada", "") = div._dtoH.Disciplina)

                                If jaExistePicagemAnalizadaParaAtividade = False Then
                                    Select Case UCase(DataRows.Try(Of String)(oRowLog, "Sentido", ""))
                                        ' The first entry is always taken. While the entry held is
                                        ' at or before the block start, a later entry also at or
                                        ' before the start replaces it, so the last entry before
                                        ' the start is kept. An entry after the start is accepted
                                        ' only within ±MinutosTolerancia. Otherwise its time is
                                        ' noted once as a late entry and the event is skipped. For
                                        ' example, with a start of 09:00 and 5 minutes of
                                        ' tolerance, 08:50 then 09:03 leaves 09:03, while 09:20 is
                                        ' only noted.
                                        Case "ENTRADA"
                                            'entrada
                                            If DataHoraEntrada.Date = #1/1/1900#.Date Then DataHoraEntrada = diaDateHoraRegisto
                                            'ultima entrada registada
                                            If DataHoraEntrada <= curDateDia Then
                                                If diaDateHoraRegisto <= curDateDia Then
                                                    DataHoraEntrada = diaDateHoraRegisto
                                                Else
                                                    'entrada está fora da hora de inicio do horario do pessoal
                                                    If (diaDateHoraRegisto.IsBetween(curDateDia.AddMinutes(-1 * MinutosTolerancia), curDateDia.AddMinutes(MinutosTolerancia))) Then
                                                        DataHoraEntrada = diaDateHoraRegisto
                                                    Else
                                                        'regista que entrou com atraso (se ainda não estiver mencionado que entrou)
                                                        If diaDateHoraRegisto > curDateDia AndAlso _obtevEntrada = False Then
                                                            _pontoEntrada = DataRows.Try(Of String)(oRowLog, "PontoAcesso", "") & " - " & FormatCamposHoras(diaDateHoraRegisto.Hour) & ":" & FormatCamposHoras(diaDateHoraRegisto.Minute) & ":" & FormatCamposHoras(diaDateHoraRegisto.Second)
                                                            _obtevEntrada = True
                                                        End If

                                                        Continue For
                                                    End If
                                                End If
                                            End If

                                            _pontoEntrada = DataRows.Try(Of String)(oRowLog, "PontoAcesso", "") & " - " & FormatCamposHoras(DataHoraEntrada.Hour) & ":" & FormatCamposHoras(DataHoraEntrada.Minute) & ":" & FormatCamposHoras(DataHoraEntrada.Second)
                                        ' The first exit is taken, or any exit later than the
                                        ' current entry. Once the exit held reaches the block end,
                                        ' the search stops. If an earlier exit is already held, a
                                        ' later exit past the end is only noted once, as text.
                                        Case "SAÍDA"
                                            'saidas

                                            If _marcouSaida = False Then
                                                'verifica se existe hora de saida preenchida
                                                If DataHoraSaida.Date = #1/1/1900#.Date OrElse DataHoraSaida < DataHoraEntrada Then DataHoraSaida = diaDateHoraRegisto

                                                ' The exit is taken and the search stops once the
                                                ' exit held is at or after the block end. For
                                                ' example, with an end of 11:00, an exit at 11:02
                                                ' closes the block.
                                                If DataHoraSaida >= diaDateDiaFim Then
                                                    DataHoraSaida = diaDateHoraRegisto
                                                    _marcouSaida = True

                                                    _pontoSaida = DataRows.Try(Of String)(oRowLog, "PontoAcesso", "") & " - " & FormatCamposHoras(DataHoraSaida.Hour) & ":" & FormatCamposHoras(DataHoraSaida.Minute) & ":" & FormatCamposHoras(DataHoraSaida.Second)
                                                Else
                                                    'regista que saiu com atraso (se ainda não estiver mencionado que saiu (nova hora de saida encontrada))
                                                    If diaDateHoraRegisto > diaDateDiaFim AndAlso jaExisteSaida = False Then
                                                        _pontoSaida = DataRows.Try(Of String)(oRowLog, "PontoAcesso", "") & " - " & FormatCamposHoras(diaDateHoraRegisto.Hour) & ":" & FormatCamposHoras(diaDateHoraRegisto.Minute) & ":" & FormatCamposHoras(diaDateHoraRegisto.Second)
                                                        jaExisteSaida = True

                                                        Continue For
                                                    End If
                                                End If

                                                _pontoSaida = DataRows.Try(Of String)(oRowLog, "PontoAcesso", "") & " - " & FormatCamposHoras(DataHoraSaida.Hour) & ":" & FormatCamposHoras(DataHoraSaida.Minute) & ":" & FormatCamposHoras(DataHoraSaida.Second)
                                            End If
                                        ' Any direction other than "ENTRADA" or "SAÍDA"
                                        ' (upper-cased, accented) is kept as text. It is shown
                                        ' only when no entry or exit text exists.
                                        Case Else
                                            _pontoSemSentido = DataRows.Try(Of String)(oRowLog, "PontoAcesso", "") & " - Sentido " & DataRows.Try(Of String)(oRowLog, "Sentido", "")
                                    End Select
                                End If
                            End If
                        Next

                        ' Both differences are in whole minutes, positive when the person was
                        ' early. For example, a start of 09:00 with entry 09:10 gives -10, and an
                        ' end of 11:00 with exit 10:58 gives 2.
                        Dim DiffEntradaAGuardar As Long = DateDiff(DateInterval.Minute, DataHoraEntrada, curDateDia)
                        Dim DiffSaidaAGuardar As Long = DateDiff(DateInterval.Minute, DataHoraSaida, diaDateDiaFim)

                        ' The block fails when the entry is later than the tolerance or the exit
                        ' earlier than it. With 5 minutes of tolerance, the -10 above fails and
                        ' the 2 passes. A block with no exit keeps the 1900 date, so its exit
                        ' difference is huge and it always fails.
                        If DiffEntradaAGuardar < (MinutosTolerancia * -1) OrElse DiffSaidaAGuardar > MinutosTolerancia Then
                            If _pontoEntrada = "" AndAlso _pontoSaida = "" AndAlso _pontoSemSentido <> "" Then
                                div._dtoH.GrupoApoio = _pontoSemSentido & "##**" & _pontoSemSentido
                            Else
                                ' GrupoApoio carries "entry##**exit". The same text is split below
                                ' and compared with the handled records, and it is what the report
                                ' shows.
                                div._dtoH.GrupoApoio = _pontoEntrada & "##**" & _pontoSaida
                            End If

                            Dim _horarioFalha As String = div._dtoH.HoraInicio & " - " & div._dtoH.HoraTermo
                            Dim _LArrayGrupoApoio() As String = Split(div._dtoH.GrupoApoio, "##**")
                            Dim _diaFalha As Date = _diaComPonto

                            ' The failure is hidden only when a handled record matches all five
                            ' values exactly.
                            If _LRegistosTratados.Exists(Function(x) x.Item1 = FKPessoal AndAlso x.Item2 = _diaFalha.Date AndAlso x.Item3 = _horarioFalha AndAlso x.Item4 = _LArrayGrupoApoio(0) AndAlso x.Item5 = _LArrayGrupoApoio(1)) = False Then
                                'Valida se está dentro do valor de horas diarias
                                'se não estiver (hora de saida a maior que hora de entrada) é gerado erro da semana trabalhada
                                If MinimoHorasDiarias = 0 OrElse DateDiff(DateInterval.Hour, DataHoraEntrada, DataHoraSaida) < MinimoHorasDiarias Then
                                    AddRegistoFalhou(LDatasFalhou, div._dtoH)

                                    ' Days with a reported block are left out of the daily hours
                                    ' total below.
                                    If LDiasComFalhas.Contains(_diaComPonto) = False Then
                                        LDiasComFalhas.Add(_diaComPonto)
                                    End If
                                End If

                            End If
                        Else
                            ' For a passing block, marks its chosen entry and exit events with the
                            ' block's subject. A later block of the same subject on that day then
                            ' cannot reuse them.
                            For Each oRowLog As DataRow In LRowsAcessos
                                If DataRows.Try(Of Date)(oRowLog, "DiaDetalhe", #1/1/1900#) = DataHoraEntrada AndAlso UCase(DataRows.Try(Of String)(oRowLog, "Sentido", "")) = "ENTRADA" Then
                                    oRowLog("PicagemJaAnalisada") = 1
                                    oRowLog("DisciplinaJaAnalisada") = div._dtoH.Disciplina
                                End If

                                If DataRows.Try(Of Date)(oRowLog, "DiaDetalhe", #1/1/1900#) = DataHoraSaida AndAlso UCase(DataRows.Try(Of String)(oRowLog, "Sentido", "")) = "SAÍDA" Then
                                    oRowLog("PicagemJaAnalisada") = 1
                                    oRowLog("DisciplinaJaAnalisada") = div._dtoH.Disciplina
                                End If
                            Next
                        End If
                    Next

                    ' Valida as horas do dia e outras passagens (aulas de outras disciplinas)
                    If MinimoHorasDiarias > 0 AndAlso _KeyValueHoras.Count > 0 Then
                        ' Adds up the time between each entry and the next exit, walking the day's
                        ' events in time order and skipping days that already have failures.
                        ' Repeated directions are not paired: an exit adds the time since the
                        ' previous event of any kind. For example, ENTRADA 08:00, SAÍDA 12:00,
                        ' ENTRADA 13:00, SAÍDA 16:30 gives 7.5 hours, and ENTRADA 08:00, ENTRADA
                        ' 08:05, SAÍDA 12:00 gives about 3.92.
                        Dim _ultimaHoraRegisto As DateTime = DateTime.MinValue
                        Dim _TotalHoras As Double = 0.0
                        Dim _ultimoSentido As String = ""
                        Dim _aindaNaoExisteDiasSemAula As Boolean = False
                        'valida cada key (dia) para adicionar caso não esteja na resposta de dias existente
                        For Each _key In _KeyValueHoras.Keys.OrderBy(Function(x) x)
                            'verifica se o dia da key já está na lista de dias com falhas, se não, contabiliza as horas
                            If LDiasComFalhas.Contains(_key.Date) = False Then
                                ' The flag records that at least one event fell on a day without
                                ' failures, so the summary check applies only then.
                                _aindaNaoExisteDiasSemAula = True
                                'calcula as horas utilizadas do dia
                                Select Case _KeyValueHoras(_key)
                                    Case "ENTRADA"
                                        'se já tem entrada ou não tem sequencia (entrada, saida) 
                                        If _ultimoSentido = "SAÍDA" Then
                                            _ultimoSentido = "ENTRADA"
                                        ElseIf _ultimoSentido = "" Then
                                            _ultimoSentido = "ENTRADA"
                                        End If
                                    Case "SAÍDA"
                                        If _ultimoSentido = "ENTRADA" Then
                                            _ultimoSentido = "SAÍDA"
                                            ' Only the time of day is subtracted, which assumes
                                            ' both events are on the same date.
                                            _TotalHoras += (_key.TimeOfDay - _ultimaHoraRegisto.TimeOfDay).TotalHours
                                        ElseIf _ultimoSentido = "" Then
                                            _ultimoSentido = "SAÍDA"
                                        End If
                                End Select

                                _ultimaHoraRegisto = _key
                            End If
                        Next

                        If _aindaNaoExisteDiasSemAula = True Then
                            ' The total is rounded to two decimals before it is compared, so 7.999
                            ' counts as 8.00.
                            If UtilService.Arredonda(_TotalHoras, 2, False) < MinimoHorasDiarias Then
                                Dim _horainicioauxrelatorio As String = "00:00"
                                Dim _horafimauxrelatorio As String = "00:00"

                                ' The last matching schedule row wins. Rows are in start-time
                                ' order, so the summary shows the latest-starting block of that
                                ' day.
                                For Each oRowP As DataRow In LRowsHorario
                                    Dim _dia As Date = DataRows.Try(Of Date)(oRowP, "Dia", #1/1/1900#)

                                    If _dia.Date = _diaComPonto.Date Then
                                        _horainicioauxrelatorio = DataRows.Try(Of String)(oRowP, "HoraInicio", "")
                                        _horafimauxrelatorio = DataRows.Try(Of String)(oRowP, "HoraTermo", "")
                                    End If
                                Next

                                ' The summary row uses key -9999999 and "N/A" for entry and exit,
                                ' and puts the hours recorded into the subject field. It is added
                                ' directly, without the day-and-start check of AddRegistoFalhou.
                                Dim _dtoHAuxRelatorio As New DTOHorarioDocenteConjunto(-9999999, _diaComPonto.Date, _horainicioauxrelatorio, _horafimauxrelatorio, 0, "N/A##**N/A", FKPessoal, 0, 0, 0, 0, 0, "Horas registadas: " & UtilService.Arredonda(_TotalHoras, 2, False), "", 0, 0, "", "", "", 0, "", 0)
                                LDatasFalhou.Add(_dtoHAuxRelatorio)
                            End If
                        End If
                    End If
                Next

            End If
        End Sub

        ''' <summary>
        ''' Adds a failure unless one with the same day and start time is already listed. Two blocks
        ''' starting at the same time on the same day are therefore reported once, and the first one
        ''' added is kept.
        ''' </summary>
        Private Sub AddRegistoFalhou(LDatasFalhou As List(Of DTOHorarioDocenteConjunto), DtoH As DTOHorarioDocenteConjunto)
            If LDatasFalhou.Count = 0 Then
                LDatasFalhou.Add(DtoH)
            Else
                Dim Dia As Date = DtoH.Dia
                Dim HoraInicio As String = DtoH.HoraInicio

                If LDatasFalhou.Exists(Function(x) x.Dia = Dia AndAlso x.HoraInicio = HoraInicio) = False Then
                    LDatasFalhou.Add(DtoH)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Compares only the date parts of Data_Falta and DiaValidar, and a missing Data_Falta
        ''' falls back to 1900-01-01.
        ''' </summary>
        Private Function CheckDiaDeFeriasFuncionario(DTFerias As DataTable, FKPessoal As Integer, DiaValidar As Date) As Boolean
            For Each oRow As DataRow In DTFerias.Select("ID_Funcionario = " & FKPessoal & " AND ")
                Dim Dia As Date = DataRows.Try(Of Date)(oRow, "Data_Falta", #1/1/1900#).Date

                If DiaValidar.Date = Dia.Date Then Return True
            Next

            Return False
        End Function

        ''' <summary>
        ''' Pads a time part to two digits for the entry and exit texts. For example, 7 becomes "07"
        ''' and 42 stays "42".
        ''' </summary>
        Private Function FormatCamposHoras(Valor As Integer) As String
            Dim _hora As String = ""

            If Valor < 10 Then
                _hora = "0" & Valor
            Else
                _hora = Valor
            End If

            Return _hora
        End Function

        ''' <summary>
        ''' One merged schedule block for a day. _DiaCompleto is the block's start and sets the
        ''' order of checking. _HoraFim grows when a following block of the same subject is merged
        ''' in. _dtoH is the DTO placed in the report, and its HoraTermo and GrupoApoio are changed
        ''' in place.
        ''' </summary>
        Private Class HorasInicioFim
            Public Property _DiaCompleto As Date
            Public Property _HoraInicio As String
            Public Property _HoraFim As String
            Public Property _dtoH As DTOHorarioDocenteConjunto

            Public Sub New(DiaCompleto As Date, HoraInicio As String, HoraFim As String, dtoH As DTOHorarioDocenteConjunto)
                _DiaCompleto = DiaCompleto
                _HoraInicio = HoraInicio
                _HoraFim = HoraFim
                _dtoH = dtoH
            End Sub
        End Class

#End Region

#End Region

    End Class

End Namespace
