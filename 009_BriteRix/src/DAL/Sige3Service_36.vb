' Pushes student records from the local database into a SIGE3 web service through its SOAP client,
' creating or updating the SIGE user, ano, turma, group membership and escalão for each one.
' CreateUser handles a single student and CreateUsers walks a list of turmas, collecting
' per-student save errors instead of stopping. Both first load SIGE cycles, anos, turmas and
' escalões, and keep the last three in instance fields that DaAnoSige, DaTurmaSige and
' DaEscalaoSige read or refresh, so those fields must be filled before the helpers run. Each
' public method builds its own client pointed at the given URL, and the two export methods close
' it through FechaCliente. ColocaAlunosSemTurma and VerificaLigacaoWebServiceSigeOK each make a
' single call to the same service.
Imports BriteRix.Sige3ws36
Imports BriteRix.DALDTOs


Namespace DAL
    Public Class Sige3Service_36
        Implements ISige3Service

        ''' <summary>
        ''' Cached SIGE ano list, loaded by CreateUser and CreateUsers and replaced by DaAnoSige
        ''' after it saves a new ano.
        ''' </summary>
        Private AnosSige As List(Of WSAno)
        ''' <summary>
        ''' Cached SIGE turma list. DaTurmaSige replaces it after creating a turma, and callers pass
        ''' this field on every call, so a turma created for one student is found by the next lookup
        ''' instead of being created again.
        ''' </summary>
        Private TurmasSige As List(Of WSTurma)
        ''' <summary>
        ''' Cached SIGE escalão list read by DaEscalaoSige. It must be loaded before that method
        ''' runs, which CreateUser and CreateUsers do at their start.
        ''' </summary>
        Private EscaloesSige As List(Of WSEscalao)

        ''' <summary>
        ''' Closes the SOAP client. If Close throws, as it does on a faulted WCF channel, Abort
        ''' tears the channel down so the error does not reach the caller.
        ''' </summary>
        Private Sub FechaCliente(ws As SIGE3WebServiceSoapClient)
            Try
                ws.Close()
            Catch ex As Exception
                ws.Abort()
            End Try
        End Sub

        ''' <summary>
        ''' Sends the local key as the SIGE key of the user with the given process number. Any
        ''' exception is swallowed, so a failed update never stops the export that calls it.
        ''' </summary>
        Private Sub SincronizaExternalID(ws As SIGE3WebServiceSoap, ExternalID As String, Processo As Integer)
            Try
                ws.ActualizarChaveUtilizador(Processo, ExternalID)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Returns the ID of the first group whose Tipo is aluno, in the order GetAllGrupo returns
        ''' them, or 0 when there is none. The result is later passed to AddGroupToUser.
        ''' </summary>
        Private Function DaIDGrupoAlunosSige(ws As SIGE3WebServiceSoap) As Integer
            Dim Lista As New List(Of WSUtilizadorGrupo)

            For Each gr As WSUtilizadorGrupo In ws.GetAllGrupo()
                If gr.Tipo = UtilizadorGrupoTipos.aluno Then
                    Return gr.ID
                End If
            Next

            Return 0
        End Function

        ''' <summary>
        ''' Returns the SIGE establishment whose IDMISI equals the school code of the class. It
        ''' returns 0 when the class has no school or none matches, and callers treat 0 as "leave the
        ''' establishment unset". A failed service call throws.
        ''' </summary>
        Private Function GetIDsEscolasMISI_SIGE(ws As SIGE3WebServiceSoap, IDTurma As Integer) As Integer
            Dim CodigoEscolaAgrupamento As Integer
            Dim IDEscolaSige As Integer
            Dim TemCodigoEscola As Boolean = False

            Dim Tur As New Turma(IDTurma)
            If Tur.Fk_EscolaAgrupamentoHasValue = False Then
                Return 0
            End If
            Dim objEscola As New BriteRix.DALIDENT.EscolasAgrupamento(Tur.Fk_EscolaAgrupamento)
            ' Only a record that is not new and has a numeric CodigoEscola supplies a code: "1234"
            ' becomes 1234, while "12A" leaves TemCodigoEscola False and the method returns 0.
            If objEscola.IsNew = False Then
                If objEscola.CodigoEscola IsNot Nothing Then
                    If IsNumeric(objEscola.CodigoEscola) Then
                        CodigoEscolaAgrupamento = objEscola.CodigoEscola
                        TemCodigoEscola = True
                    End If
                End If
            End If

            If TemCodigoEscola = False Then
                Return 0
            End If
            Try
                ' When several establishments share the same IDMISI, the first one returned by the
                ' service is used.
                For Each EstabSIGE As WSEstablecimento In ws.GetAllEstablecimento()
                    If CodigoEscolaAgrupamento = EstabSIGE.IDMISI Then
                        IDEscolaSige = EstabSIGE.ID
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Throw
            End Try


            Return IDEscolaSige
        End Function

        ''' <summary>
        ''' Copies the array from GetAllAno into a List so it can be stored in AnosSige and
        ''' searched. The next two methods do the same for turmas and escalões.
        ''' </summary>
        Private Function DaListaAnosSige(ws As SIGE3WebServiceSoap) As List(Of WSAno)
            Dim Lista As New List(Of WSAno)

            For Each Ano As WSAno In ws.GetAllAno()
                Lista.Add(Ano)
            Next

            Return Lista
        End Function

        Private Function DaListaTurmasSige(ws As SIGE3WebServiceSoap) As List(Of WSTurma)
            Dim Lista As New List(Of WSTurma)

            For Each Turma As WSTurma In ws.GetAllTurma()
                Lista.Add(Turma)
            Next

            Return Lista
        End Function

        Private Function DaListaEscaloesSige(ws As SIGE3WebServiceSoap) As List(Of WSEscalao)
            Dim Lista As New List(Of WSEscalao)

            For Each Escalao As WSEscalao In ws.GetAllEscalao()
                Lista.Add(Escalao)
            Next

            Return Lista
        End Function

        ''' <summary>
        ''' Picks the regime whose trimmed name is "PROFISSIONAL" in any case, e.g. " Profissional
        ''' ". If none matches, it falls back to the first regime of a second GetAllRegimeEnsino
        ''' call, and if the service returns none, to an empty WSRegimeEnsino.
        ''' </summary>
        Private Function DaRegimeTurmaProfissional(ws As SIGE3WebServiceSoap) As WSRegimeEnsino
            Dim Regime As New WSRegimeEnsino
            For Each Reg As WSRegimeEnsino In ws.GetAllRegimeEnsino()
                If UCase(Trim(Reg.Nome)) = "PROFISSIONAL" Then
                    Return Reg
                End If
            Next
            For Each Reg As WSRegimeEnsino In ws.GetAllRegimeEnsino()
                Regime = Reg
                Exit For
            Next
            Return Regime
        End Function

        ''' <summary>
        ''' Maps a local escalão text to a SIGE escalão, trying these in order: the configured
        ''' equivalence list, a name match by case, an exact full-name match, and finally the
        ''' configured normal ID. It reads the EscaloesSige field, so that list must be loaded
        ''' first. If nothing matches it returns a new WSEscalao, and callers replace an ID of 0
        ''' with the normal escalão.
        ''' </summary>
        Private Function DaEscalaoSige(ws As SIGE3WebServiceSoap, Escalao As String, EquivEscaloesSIGE3 As BriteRix.DALDTOs.DTOConfigEscalaoSIGE3) As WSEscalao
            Dim Escal As New WSEscalao
            Dim IDEscalao As Integer = 0

            ' A configured equivalence whose Nome_EscalaoInovar equals the input exactly, with
            ' case and spaces counting, and whose PK_EscalaoSIGE exists in EscaloesSige is
            ' returned at once. PK_EscalaoSIGENormal is kept in IDEscalao for the later fallbacks,
            ' and IDEscalao stays 0 when the configuration is Nothing.
            If EquivEscaloesSIGE3 IsNot Nothing Then
                For Each EquivEsc As BriteRix.DALDTOs.DTOEquivaEscalaoSIGE3 In EquivEscaloesSIGE3.Lista_Escaloes
                    If EquivEsc.Nome_EscalaoInovar = Escalao Then
                        For Each EscalaoSige In EscaloesSige
                            If EscalaoSige.ID = EquivEsc.PK_EscalaoSIGE Then
                                Return EscalaoSige
                            End If
                        Next
                    End If
                Next
                IDEscalao = EquivEscaloesSIGE3.PK_EscalaoSIGENormal
            End If

            ' Letters and POPH variants are matched case-insensitively against SIGE names with the
            ' words "Escalão" and "Escalao" removed. Input "b" matches an escalão named "Escalão
            ' B", and "POPH A" matches "Escalão POPH A"; these branches differ only in which
            ' inputs reach them.
            Select Case UCase(Trim(Escalao))
                Case "A"
                    For Each EscalaoSige In EscaloesSige
                        Dim NomProgramEsc As String = Trim(Replace(Replace(EscalaoSige.Nome, "Escalão", ""), "Escalao", ""))
                        If UCase(NomProgramEsc) = UCase(Trim(Escalao)) Then
                            Return EscalaoSige
                        End If
                    Next
                Case "B"
                    For Each EscalaoSige In EscaloesSige
                        Dim NomProgramEsc As String = Trim(Replace(Replace(EscalaoSige.Nome, "Escalão", ""), "Escalao", ""))
                        If UCase(NomProgramEsc) = UCase(Trim(Escalao)) Then
                            Return EscalaoSige
                        End If
                    Next
                Case "C"
                    For Each EscalaoSige In EscaloesSige
                        Dim NomProgramEsc As String = Trim(Replace(Replace(EscalaoSige.Nome, "Escalão", ""), "Escalao", ""))
                        If UCase(NomProgramEsc) = UCase(Trim(Escalao)) Then
                            Return EscalaoSige
                        End If
                    Next
                Case "POPHA", "POPHB", "POPH A", "POPH B"
                    For Each EscalaoSige In EscaloesSige
                        Dim NomProgramEsc As String = Trim(Replace(Replace(EscalaoSige.Nome, "Escalão", ""), "Escalao", ""))
                        If UCase(NomProgramEsc) = UCase(Trim(Escalao)) Then
                            Return EscalaoSige
                        End If
                    Next
                ' Any other input picks an escalão whose stripped name is Normal, Ordinário or
                ' Ordinario and whose ID equals the configured normal ID. With no configuration
                ' (IDEscalao 0), this branch only matches an escalão with ID 0.
                Case Else
                    For Each EscalaoSige In EscaloesSige
                        Dim NomProgramEsc As String = Trim(Replace(Replace(EscalaoSige.Nome, "Escalão", ""), "Escalao", ""))
                        If ((UCase(NomProgramEsc) = "NORMAL") Or (UCase(NomProgramEsc) = "ORDINÁRIO") Or (UCase(NomProgramEsc) = "ORDINARIO")) And EscalaoSige.ID = IDEscalao Then
                            Return EscalaoSige
                        End If
                    Next
            End Select


            ' Falls back to a case-insensitive match on the full SIGE name, with no stripping or
            ' trimming: input "Escalão A" matches "ESCALÃO A".
            For Each EscalaoSige In EscaloesSige
                If UCase(EscalaoSige.Nome) = UCase(Escalao) Then
                    Return EscalaoSige
                End If
            Next

            ' Last resort: the escalão whose ID is the configured normal ID.
            For Each EscalaoSige In EscaloesSige
                If EscalaoSige.ID = IDEscalao Then
                    Return EscalaoSige
                End If
            Next

            Return Escal
        End Function


        ''' <summary>
        ''' Loads, in a single query, the IdentAluno rows whose Pk_IdentAluno is in the list,
        ''' ordered by Nome. Callers then find each student in memory with List.Find.
        ''' </summary>
        Private Function DaListaIdentificacoes(LIDAluno As List(Of Integer)) As List(Of DALIDENT.IdentAluno)
            Dim Rec As DALIDENT.IdentAlunoCollection
            Rec = DALIDENT.DB.Select.From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(LIDAluno).OrderAsc(DALIDENT.IdentAluno.Columns.Nome).ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)

            Return Rec.GetList
        End Function

        ''' <summary>
        ''' Returns the cached ano whose Nome equals Ano exactly. If it is absent, this saves a new
        ''' ano with that name and an empty ExternalID, reloads AnosSige and returns the reloaded
        ''' entry, so its ID comes from the service. If the reloaded list still lacks it, the
        ''' unsaved local object is returned.
        ''' </summary>
        Private Function DaAnoSige(ws As SIGE3WebServiceSoap, ListaAnosSige As List(Of WSAno), Ano As String) As WSAno
            For Each AnoSige In ListaAnosSige
                If AnoSige.Nome = Ano Then
                    Return AnoSige
                End If
            Next

            Dim Ano10 As New WSAno
            Ano10.ExternalID = ""
            Ano10.Nome = Ano
            Dim code As ResultOfInt64 = ws.SalvarAno(Ano10, True)

            ' Reloading replaces the shared AnosSige field. Callers pass that field, so the next
            ' call finds the new ano in its first loop without saving again.
            AnosSige = DaListaAnosSige(ws)

            For Each AnoSige In AnosSige
                If AnoSige.Nome = Ano Then
                    Return AnoSige
                End If
            Next

            Return Ano10
        End Function


        ''' <summary>
        ''' Finds the SIGE turma that matches on ano ID, name, cycle ID and regime ID, or creates
        ''' one. A found turma is given ExternalID "Prof_" plus pkTurma if it differs, and a new one
        ''' is created with it; pkTurma 57 gives "Prof_57".
        ''' </summary>
        Private Function DaTurmaSige(ws As SIGE3WebServiceSoap, ListaTurmasSige As List(Of WSTurma), Ano As WSAno, Turma As String, Ciclo As Integer, Regime As WSRegimeEnsino, IDEscolaSige As Integer, pkTurma As Integer) As WSTurma

            For Each tur As WSTurma In ListaTurmasSige
                If tur.Ano.ID = Ano.ID And tur.Nome = Turma And tur.Ciclo.ID = Ciclo And tur.Regime.ID = Regime.ID Then
                    ' An existing turma is re-saved with the establishment whenever one was
                    ' resolved, and saved again if its ExternalID differs, so a match can cost up
                    ' to two SalvarTurma calls.
                    If IDEscolaSige <> 0 Then
                        tur.EstablecimentoID = IDEscolaSige
                        ws.SalvarTurma(tur, False)
                    End If

                    If tur.ExternalID <> "Prof_" & pkTurma Then
                        tur.ExternalID = "Prof_" & pkTurma
                        ws.SalvarTurma(tur, False)
                    End If
                    Return tur
                End If
            Next

            ' With no match, a new turma is built with the cycle fetched by ID, the given ano,
            ' name and regime. The establishment is set only when it is non-zero.
            Dim NovaTur As New WSTurma
            NovaTur.Ciclo = ws.GetCiclo(Ciclo)
            NovaTur.ExternalID = "Prof_" & pkTurma
            If IDEscolaSige <> 0 Then
                NovaTur.EstablecimentoID = IDEscolaSige
            End If
            NovaTur.Ano = Ano
            NovaTur.Nome = Turma
            NovaTur.Regime = Regime

            Dim resultcode As ResultOfInt64 = ws.SalvarTurma(NovaTur, True)

            ' TurmasSige is reloaded so the next student of the same turma matches the new entry
            ' instead of creating a duplicate. The returned object is fetched by the ID that the
            ' save reported.
            TurmasSige = DaListaTurmasSige(ws)

            Return ws.GetTurma(resultcode.Value)

        End Function


        ''' <summary>
        ''' Calls PassarTodasParaSemTurma once. The "ANULAR TURMAS" log entry, with turma key 0, is
        ''' written only when the service returns True.
        ''' </summary>
        Public Function ColocaAlunosSemTurma(url As String, AnoLectivo As Integer, Utilizador As String, EnderecoIP As String) As Boolean Implements ISige3Service.ColocaAlunosSemTurma
            Dim objUtil As New UtilService

            Dim ws As New Sige3ws36.SIGE3WebServiceSoapClient
            ws.Endpoint.Address = New System.ServiceModel.EndpointAddress(url)

            If ws.PassarTodasParaSemTurma = True Then
                objUtil.GravaLOGSige(0, AnoLectivo, "ANULAR TURMAS", Utilizador, EnderecoIP)
                Return True
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' Returns the ID of the first cycle whose upper-cased name contains the given text,
        ''' compared as text, so "SECUND" matches a name such as "Ensino Secundário". Return Nothing
        ''' in an Integer function yields 0, which callers read as not found.
        ''' </summary>
        Private Function GetCicloSige(WSCiclo As Sige3ws36.WSCiclo(), Ciclo As String) As Integer
            For Each Cic As Sige3ws36.WSCiclo In WSCiclo
                If InStr(UCase(Cic.Nome), Ciclo, CompareMethod.Text) Then
                    Return Cic.ID
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Exports one student (PKALuno) of turma PKTurma. It loads the SIGE lookups, resolves the
        ''' ano, turma and establishment, fills or creates the SIGE user from IdentAluno and
        ''' Matricula data, and saves it, then adds the alunos group, the escalão and the turma. It
        ''' returns 1 when the user was saved and linked, and 0 when PKALuno is 0, is not among the
        ''' turma's students, or the save fails.
        ''' </summary>
        Public Function CreateUser(url As String, PKTurma As Integer, PKALuno As Integer, IDEscola As Integer, AnoLectivo As Integer, DTOEquivEsc As DALDTOs.DTOConfigEscalaoSIGE3, Utilizador As String, EnderecoIP As String) As Integer Implements ISige3Service.CreateUser
            Dim result As Integer = 0
            Dim IDTur As Integer = 0
            Dim IDCiclo_Secundario, IDCiclo_Profi As Integer
            Dim Ciclos As Sige3ws36.WSCiclo()

            Dim objTurmaService As New TurmaService
            Dim objUtilService As New UtilService
            Dim objMatricula As New MatriculaService

            Dim ws As New Sige3ws36.SIGE3WebServiceSoapClient
            ws.Endpoint.Address = New System.ServiceModel.EndpointAddress(url)

            Ciclos = ws.GetAllCiclo
            IDCiclo_Secundario = GetCicloSige(Ciclos, "SECUND")
            IDCiclo_Profi = GetCicloSige(Ciclos, "PROFI")

            ' These loads fill the shared fields that DaAnoSige, DaTurmaSige and DaEscalaoSige
            ' read, so they must run before any of those helpers.
            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(ws)

            Dim contador As Integer = 0
            Dim IDGrupoAlunos As Integer = DaIDGrupoAlunosSige(ws)
            Dim IDMatricula As Integer = objMatricula.DaIDMatriculaAluno(PKALuno, PKTurma)

            Dim RegimeEnsino As New WSRegimeEnsino
            RegimeEnsino = DaRegimeTurmaProfissional(ws)

            Dim TurmaSIGE As New WSTurma
            Dim SigeAno As New WSAno

            ' Cycle preference is the PROFI cycle, then the SECUND cycle, and 3 only when the
            ' service has neither.
            Dim IDCicloDefault As Integer = 3
            If IDCiclo_Profi <> 0 Then
                IDCicloDefault = IDCiclo_Profi
            ElseIf IDCiclo_Secundario <> 0 Then
                IDCicloDefault = IDCiclo_Secundario
            End If

            Dim Tur As New Turma(PKTurma)
            Dim ListaDTOAlunos As List(Of DTOListaAlunosDirectorTurma) = objTurmaService.DaListaAlunosTurma(PKTurma)

            Dim ListaIDAlunos As New List(Of Integer)
            ' Distinct FK_Aluno values of the turma's students, used to load all their IdentAluno
            ' rows in one query.
            ListaIDAlunos = (From IDAluno As Integer In (From p In ListaDTOAlunos Select p.FK_Aluno).Distinct).ToList

            Dim ListaIDs As List(Of DALIDENT.IdentAluno) = DaListaIdentificacoes(ListaIDAlunos)

            ' Only Fk_Ano 14, 15 and 16 map to SIGE anos named "10", "11" and "12", which are
            ' created if missing. Any other value leaves SigeAno as an empty WSAno, and
            ' DaTurmaSige then matches and saves against that object.
            Select Case Tur.Fk_Ano
                Case 14
                    SigeAno = DaAnoSige(ws, AnosSige, "10")
                Case 15
                    SigeAno = DaAnoSige(ws, AnosSige, "11")
                Case 16
                    SigeAno = DaAnoSige(ws, AnosSige, "12")
            End Select

            Dim IDENT As DALIDENT.IdentAluno = Nothing

            If PKALuno <> 0 Then
                IDENT = ListaIDs.Find(Function(V As DALIDENT.IdentAluno) V.Pk_IdentAluno = PKALuno)
            End If

            ' Everything below runs only when PKALuno is non-zero and is one of the turma's
            ' students; otherwise nothing is sent and 0 is returned.
            If IDENT IsNot Nothing Then
                SincronizaExternalID(ws, IDENT.Pk_IdentAluno, IDENT.NumeroProcesso)

                Dim TurInovar As New Turma(PKTurma)
                Dim NomeTurmaInovar As String = TurInovar.Designacao
                Dim IDEscolaSige As Integer = GetIDsEscolasMISI_SIGE(ws, PKTurma)
                ' With an empty Designacao no turma is resolved, so TurmaSIGE stays a new WSTurma
                ' and UtilizadorAdicionarTurma receives its default ID at the end.
                If NomeTurmaInovar <> "" Then
                    TurmaSIGE = DaTurmaSige(ws, TurmasSige, SigeAno, NomeTurmaInovar, IDCicloDefault, RegimeEnsino, IDEscolaSige, TurInovar.Pk_Turma)
                End If

                Dim NumeroProcesso As Integer = IDENT.NumeroProcesso
                ' An existing SIGE user is looked up by the local key as ExternalID and updated in
                ' place. A new one is built only when none exists.
                Dim UtilizadorSIGE As WSUtilizador = ws.GetUtilizadorByExternalID(IDENT.Pk_IdentAluno)
                If UtilizadorSIGE Is Nothing Then
                    UtilizadorSIGE = New WSUtilizador
                End If
                If IDENT.NascimentoHasValue Then
                    UtilizadorSIGE.DataNascimento = IDENT.Nascimento
                End If
                UtilizadorSIGE.Nome = IDENT.Nome
                UtilizadorSIGE.Processo = NumeroProcesso
                If IDENT.NFiscalHasValue Then
                    UtilizadorSIGE.NContribuinte = IDENT.NFiscal
                End If
                ' Sexo is True only for the exact value "M". Morada has its line breaks replaced
                ' by spaces, so "Rua 1", CRLF, "Lote 2" becomes "Rua 1 Lote 2".
                UtilizadorSIGE.Sexo = (IDENT.Sexo = "M")
                UtilizadorSIGE.Morada = Replace(IDENT.Residencia, vbCrLf, " ")
                UtilizadorSIGE.BI = IDENT.OutroDocIdent
                ' Postal fields are filled from T_Codigos_Postai only where the SIGE user has them
                ' empty, so values already in SIGE are kept. Both Localidade and
                ' CodigoPostalDesignacao take the Localidade column.
                If IDENT.Id_Codigo_PostalHasValue Then
                    Dim CP As New T_Codigos_Postai(IDENT.Id_Codigo_Postal)
                    If UtilizadorSIGE.CodigoPostal = "" Then
                        UtilizadorSIGE.CodigoPostal = objUtilService.TryGetValue(Of String)(CP.Codigo, "")
                    End If
                    If UtilizadorSIGE.CodigoPostalExtencao = "" Then
                        UtilizadorSIGE.CodigoPostalExtencao = objUtilService.TryGetValue(Of String)(CP.CP3, "")
                    End If
                    If UtilizadorSIGE.CodigoPostalDesignacao = "" Then
                        UtilizadorSIGE.CodigoPostalDesignacao = objUtilService.TryGetValue(Of String)(CP.Localidade, "")
                    End If
                    If UtilizadorSIGE.Localidade = "" Then
                        UtilizadorSIGE.Localidade = objUtilService.TryGetValue(Of String)(CP.Localidade, "")
                    End If
                End If

                ' Exit authorisations come from the Matricula found by DaIDMatriculaAluno. Each
                ' flag that has no value is sent as False, and none are set when no Matricula row
                ' loads.
                Dim Mat As New Matricula(IDMatricula)
                If Mat.IsNew = False Then
                    If Mat.AutorizaSairLivreHasValue Then
                        UtilizadorSIGE.SaidaLivre = Mat.AutorizaSairLivre
                    Else
                        UtilizadorSIGE.SaidaLivre = False
                    End If
                    If Mat.AutorizaSairTempoHasValue Then
                        UtilizadorSIGE.SaidaUltimoTempo = Mat.AutorizaSairTempo
                    Else
                        UtilizadorSIGE.SaidaUltimoTempo = False
                    End If
                    If Mat.AutorizaSairAlmocoHasValue Then
                        ' Exceptions from setting AutorizaSaidaAlmoco are ignored, so the save
                        ' continues with whatever value the field already held.
                        Try
                            UtilizadorSIGE.AutorizaSaidaAlmoco = Mat.AutorizaSairAlmoco
                        Catch ex As Exception

                        End Try
                    Else
                        Try
                            UtilizadorSIGE.AutorizaSaidaAlmoco = False
                        Catch ex As Exception

                        End Try
                    End If
                    ' Per-weekday lunch exits, Monday to Saturday, are read from the Matricula's
                    ' Extra data only when lunch exits are allowed. Otherwise the weekday fields
                    ' keep their current values.
                    If UtilizadorSIGE.AutorizaSaidaAlmoco Then
                        Dim ExtraMat As New GLOBAL_.DadosMatriculaExtra(Mat.Extra)
                        UtilizadorSIGE.AutorizaSaidaAlmocoSeg = ExtraMat.SaidasParaAlmoco(DayOfWeek.Monday)
                        UtilizadorSIGE.AutorizaSaidaAlmocoTer = ExtraMat.SaidasParaAlmoco(DayOfWeek.Tuesday)
                        UtilizadorSIGE.AutorizaSaidaAlmocoQua = ExtraMat.SaidasParaAlmoco(DayOfWeek.Wednesday)
                        UtilizadorSIGE.AutorizaSaidaAlmocoQui = ExtraMat.SaidasParaAlmoco(DayOfWeek.Thursday)
                        UtilizadorSIGE.AutorizaSaidaAlmocoSex = ExtraMat.SaidasParaAlmoco(DayOfWeek.Friday)
                        UtilizadorSIGE.AutorizaSaidaAlmocoSab = ExtraMat.SaidasParaAlmoco(DayOfWeek.Saturday)
                    End If
                End If

                ' Pk_IdentAluno is written as ExternalID, converted to text (812 becomes "812"),
                ' which is the key GetUtilizadorByExternalID uses on the next export.
                UtilizadorSIGE.ExternalID = IDENT.Pk_IdentAluno
                If IDEscolaSige <> 0 Then
                    UtilizadorSIGE.EstablecimentoID = IDEscolaSige
                End If
                Dim resultcode As BriteRix.Sige3ws36.ResultOfInt64 = ws.SalvarUtilzador2(UtilizadorSIGE)
                ' A failed save closes the client and returns 0 without adding the group, escalão
                ' or turma.
                If resultcode.Ok = False Then
                    FechaCliente(ws)
                    Return result
                End If

                ws.AddGroupToUser(resultcode.Value, IDGrupoAlunos)

                ' Escalão choice: DBNull leaves 0, blank text takes PK_EscalaoSIGENormal, and
                ' other text goes through DaEscalaoSige. Any 0 result then falls back to
                ' PK_EscalaoSIGENormal, so DTOEquivEsc must not be Nothing here.
                Dim IDEscalaoAluno As Integer = 0
                If Not Mat.EscalaoAse Is DBNull.Value Then
                    If Trim(Mat.EscalaoAse) = "" Then
                        IDEscalaoAluno = DTOEquivEsc.PK_EscalaoSIGENormal
                    Else
                        IDEscalaoAluno = DaEscalaoSige(ws, Mat.EscalaoAse, DTOEquivEsc).ID
                    End If
                End If
                If IDEscalaoAluno = 0 Then
                    IDEscalaoAluno = DTOEquivEsc.PK_EscalaoSIGENormal
                End If

                ' SetEscalao is called only when both the escalão ID and the saved user ID are
                ' non-zero, so with no normal escalão configured (0) nothing is set.
                If IDEscalaoAluno <> 0 And resultcode.Value <> 0 Then
                    ws.SetEscalao(resultcode.Value, IDEscalaoAluno)
                End If

                ws.UtilizadorAdicionarTurma(resultcode.Value, TurmaSIGE.ID)

                result += 1
                ' The log entry uses the turma's own AnoLectivo, not the AnoLectivo argument.
                objUtilService.GravaLOGSige(PKTurma, Tur.AnoLectivo, "ACTUALIZAR ALUNO", Utilizador, EnderecoIP)

            End If

            FechaCliente(ws)
            Return result
        End Function


        ''' <summary>
        ''' Exports every student of each turma in ListaT and returns the number of users saved plus
        ''' a text of save errors. Unlike CreateUser, a failed save is recorded and the loop moves
        ''' on to the next student, and the two flags decide whether exit authorisations and
        ''' escalões are sent. A log entry is written for each turma after its students, whatever
        ''' their outcome.
        ''' </summary>
        Public Function CreateUsers(url As String, ListaT As List(Of DTOTurmas), ExportarEscaloesSase As Boolean, ExportarAutorizacaoSaida As Boolean, IDEscola As Integer, AnoLectivo As Integer, DTOEquivEsc As DALDTOs.DTOConfigEscalaoSIGE3, Utilizador As String, EnderecoIP As String) As Tuple(Of Integer, String) Implements ISige3Service.CreateUsers
            Dim result As Integer = 0
            Dim IDTur As Integer = 0
            Dim IDCiclo_Secundario, IDCiclo_Profi As Integer
            Dim Ciclos As Sige3ws36.WSCiclo()

            Dim objTurmaService As New TurmaService
            Dim objMatricula As New MatriculaService
            Dim objUtilService As New UtilService

            Dim ws As New Sige3ws36.SIGE3WebServiceSoapClient
            ws.Endpoint.Address = New System.ServiceModel.EndpointAddress(url)

            Ciclos = ws.GetAllCiclo
            IDCiclo_Secundario = GetCicloSige(Ciclos, "SECUND")
            IDCiclo_Profi = GetCicloSige(Ciclos, "PROFI")
            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(ws)

            Dim contador As Integer = 0

            ' Holds one block per failed save. It is returned as the second tuple item and is
            ' empty when every save succeeded.
            Dim strErros As String = ""
            Dim IDGrupoAlunos As Integer = DaIDGrupoAlunosSige(ws)

            Dim RegimeEnsino As New WSRegimeEnsino
            RegimeEnsino = DaRegimeTurmaProfissional(ws)

            ' Each turma gets fresh SigeTurma and SigeAno objects, so a turma with an empty name
            ' does not inherit the previous turma's SIGE turma.
            For Each T As DTOTurmas In ListaT

                Dim SigeTurma As New WSTurma
                Dim SigeAno As New WSAno
                Dim IDCicloDefault As Integer = 3
                If IDCiclo_Profi <> 0 Then
                    IDCicloDefault = IDCiclo_Profi
                ElseIf IDCiclo_Secundario <> 0 Then
                    IDCicloDefault = IDCiclo_Secundario
                End If

                Dim Tur As New Turma(T.PK_Turma)
                ' Students whose Matricula ID appears in this list are skipped entirely in the
                ' loop below.
                Dim AlunosEmIncompatAnula As List(Of Integer) = objMatricula.GetMatriculasAM_TR_MT(T.PK_Turma)


                Dim ListaDTOAlunos As List(Of DTOListaAlunosDirectorTurma) = objTurmaService.DaListaAlunosTurma(T.PK_Turma)

                Dim ListaIDAlunos As New List(Of Integer)
                ListaIDAlunos = (From IDAluno As Integer In (From p In ListaDTOAlunos Select p.FK_Aluno).Distinct).ToList

                Dim ListaIDs As List(Of DALIDENT.IdentAluno) = DaListaIdentificacoes(ListaIDAlunos)

                ' Postal codes for all of the turma's students are fetched in one query and
                ' matched to each student in memory by Id.
                Dim ListaCod As T_Codigos_PostaiCollection = DB.Select.From(T_Codigos_Postai.Schema).Where(T_Codigos_Postai.Columns.Id).In((From p In ListaIDs Select p.Id_Codigo_Postal).Distinct.ToList).ExecuteAsCollection(Of T_Codigos_PostaiCollection)

                Select Case Tur.Fk_Ano
                    Case 14
                        SigeAno = DaAnoSige(ws, AnosSige, "10")
                    Case 15
                        SigeAno = DaAnoSige(ws, AnosSige, "11")
                    Case 16
                        SigeAno = DaAnoSige(ws, AnosSige, "12")
                End Select

                For Each A As DTOListaAlunosDirectorTurma In ListaDTOAlunos

                    ' Students whose IDMatricula is in AlunosEmIncompatAnula take the empty branch
                    ' and are neither created nor updated in SIGE.
                    If AlunosEmIncompatAnula.Contains(A.IDMatricula) Then

                    Else
                        Dim IDENT As DALIDENT.IdentAluno = Nothing
                        If A.FK_Aluno <> 0 Then
                            IDENT = ListaIDs.Find(Function(V As DALIDENT.IdentAluno) V.Pk_IdentAluno = A.FK_Aluno)
                        End If

                        If IDENT IsNot Nothing Then
                            SincronizaExternalID(ws, IDENT.Pk_IdentAluno, IDENT.NumeroProcesso)

                            Dim NomeTurmaInovar As String = T.Nome_Turma
                            ' The turma name comes from the DTO's Nome_Turma, and the
                            ' establishment is resolved again for each student of the turma.
                            Dim IDEscolaSige As Integer = GetIDsEscolasMISI_SIGE(ws, T.PK_Turma)
                            If NomeTurmaInovar <> "" Then
                                ' After the first student creates a missing turma, TurmasSige
                                ' holds it, so later students of the same turma match it instead
                                ' of creating another.
                                SigeTurma = DaTurmaSige(ws, TurmasSige, SigeAno, NomeTurmaInovar, IDCicloDefault, RegimeEnsino, IDEscolaSige, T.PK_Turma)
                            End If

                            Dim NumeroProcesso As Integer = IDENT.NumeroProcesso
                            Dim UtilizadorSIGE As WSUtilizador = ws.GetUtilizadorByExternalID(IDENT.Pk_IdentAluno)
                            If UtilizadorSIGE Is Nothing Then
                                UtilizadorSIGE = New WSUtilizador
                            End If
                            If IDENT.NascimentoHasValue Then
                                UtilizadorSIGE.DataNascimento = IDENT.Nascimento
                            End If
                            UtilizadorSIGE.Nome = IDENT.Nome
                            UtilizadorSIGE.Processo = NumeroProcesso
                            If IDENT.NFiscalHasValue Then
                                UtilizadorSIGE.NContribuinte = IDENT.NFiscal
                            End If
                            UtilizadorSIGE.Sexo = (IDENT.Sexo = "M")
                            UtilizadorSIGE.Morada = Replace(IDENT.Residencia, vbCrLf, " ")
                            UtilizadorSIGE.BI = IDENT.OutroDocIdent
                            ' Follows the same fill-only-if-empty rule as CreateUser but reads the
                            ' preloaded ListaCod. A student whose postal code Id is not in it
                            ' keeps the SIGE postal fields unchanged.
                            If Not ListaCod Is Nothing Then
                                If IDENT.Id_Codigo_PostalHasValue Then
                                    Dim codp As Integer = IDENT.Id_Codigo_Postal
                                    Dim Loc = From p In ListaCod
                                             Where p.Id = codp

                                    If Not Loc Is Nothing Then
                                        If Loc.Count <> 0 Then
                                            If UtilizadorSIGE.CodigoPostal = "" Then
                                                UtilizadorSIGE.CodigoPostal = objUtilService.TryGetValue(Of String)(Loc(0).Codigo, "")
                                            End If
                                            If UtilizadorSIGE.CodigoPostalExtencao = "" Then
                                                UtilizadorSIGE.CodigoPostalExtencao = objUtilService.TryGetValue(Of String)(Loc(0).CP3, "")
                                            End If
                                            If UtilizadorSIGE.CodigoPostalDesignacao = "" Then
                                                UtilizadorSIGE.CodigoPostalDesignacao = objUtilService.TryGetValue(Of String)(Loc(0).Localidade, "")
                                            End If
                                            If UtilizadorSIGE.Localidade = "" Then
                                                UtilizadorSIGE.Localidade = objUtilService.TryGetValue(Of String)(Loc(0).Localidade, "")
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            Dim Mat As New Matricula(A.IDMatricula)
                            ' Exit authorisations are sent only when ExportarAutorizacaoSaida is
                            ' True; otherwise an existing SIGE user keeps its current values.
                            If ExportarAutorizacaoSaida Then
                                If Mat.IsNew = False Then
                                    If Mat.AutorizaSairLivreHasValue Then
                                        UtilizadorSIGE.SaidaLivre = Mat.AutorizaSairLivre
                                    Else
                                        UtilizadorSIGE.SaidaLivre = False
                                    End If
                                    If Mat.AutorizaSairTempoHasValue Then
                                        UtilizadorSIGE.SaidaUltimoTempo = Mat.AutorizaSairTempo
                                    Else
                                        UtilizadorSIGE.SaidaUltimoTempo = False
                                    End If
                                    If Mat.AutorizaSairAlmocoHasValue Then
                                        Try
                                            UtilizadorSIGE.AutorizaSaidaAlmoco = Mat.AutorizaSairAlmoco
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        Try
                                            UtilizadorSIGE.AutorizaSaidaAlmoco = False
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    If UtilizadorSIGE.AutorizaSaidaAlmoco Then
                                        Dim ExtraMat As New GLOBAL_.DadosMatriculaExtra(Mat.Extra)
                                        UtilizadorSIGE.AutorizaSaidaAlmocoSeg = ExtraMat.SaidasParaAlmoco(DayOfWeek.Monday)
                                        UtilizadorSIGE.AutorizaSaidaAlmocoTer = ExtraMat.SaidasParaAlmoco(DayOfWeek.Tuesday)
                                        UtilizadorSIGE.AutorizaSaidaAlmocoQua = ExtraMat.SaidasParaAlmoco(DayOfWeek.Wednesday)
                                        UtilizadorSIGE.AutorizaSaidaAlmocoQui = ExtraMat.SaidasParaAlmoco(DayOfWeek.Thursday)
                                        UtilizadorSIGE.AutorizaSaidaAlmocoSex = ExtraMat.SaidasParaAlmoco(DayOfWeek.Friday)
                                        UtilizadorSIGE.AutorizaSaidaAlmocoSab = ExtraMat.SaidasParaAlmoco(DayOfWeek.Saturday)
                                    End If
                                End If
                            End If

                            Dim externalID As String = IDENT.Pk_IdentAluno
                            UtilizadorSIGE.ExternalID = externalID
                            If IDEscolaSige <> 0 Then
                                UtilizadorSIGE.EstablecimentoID = IDEscolaSige
                            End If
                            Dim resultcode As BriteRix.Sige3ws36.ResultOfInt64 = ws.SalvarUtilzador2(UtilizadorSIGE)
                            ' On failure, a block such as "#### Processo » 512; Nome » ... ####"
                            ' followed by the service message is appended, with a blank line
                            ' between blocks. The student is then skipped without the group,
                            ' escalão or turma.
                            If resultcode.Ok = False Then
                                If Trim(strErros) = "" Then
                                    strErros = "#### Processo » " & IDENT.NumeroProcesso & "; Nome » " & IDENT.Nome & " ####" & vbCrLf & resultcode.Message & vbCrLf
                                Else
                                    strErros = strErros & vbCrLf & "#### Processo » " & IDENT.NumeroProcesso & "; Nome » " & IDENT.Nome & " ####" & vbCrLf & resultcode.Message & vbCrLf
                                End If
                                Continue For
                            End If

                            ws.AddGroupToUser(resultcode.Value, IDGrupoAlunos)

                            Dim IDEscalaoAluno As Integer = 0
                            ' Escalões follow the same choice as in CreateUser, but only when
                            ' ExportarEscaloesSase is True; otherwise SetEscalao is not called
                            ' here.
                            If ExportarEscaloesSase Then
                                If Not Mat.EscalaoAse Is DBNull.Value Then
                                    If Trim(Mat.EscalaoAse) = "" Then
                                        IDEscalaoAluno = DTOEquivEsc.PK_EscalaoSIGENormal
                                    Else
                                        IDEscalaoAluno = DaEscalaoSige(ws, Mat.EscalaoAse, DTOEquivEsc).ID
                                    End If
                                End If
                                If IDEscalaoAluno = 0 Then
                                    IDEscalaoAluno = DTOEquivEsc.PK_EscalaoSIGENormal
                                End If
                                If IDEscalaoAluno <> 0 And resultcode.Value <> 0 Then
                                    ws.SetEscalao(resultcode.Value, IDEscalaoAluno)
                                End If
                            End If
                            If AlunosEmIncompatAnula.Contains(A.IDMatricula) Then
                                ws.SetEscalao(resultcode.Value, DTOEquivEsc.PK_EscalaoSIGENormal)
                            End If


                            ' Adds the user to the SIGE turma resolved for this DTO. With an empty
                            ' Nome_Turma, that is a new WSTurma with its default ID.
                            ws.UtilizadorAdicionarTurma(resultcode.Value, SigeTurma.ID)

                            result += 1

                        End If
                    End If


                Next

                ' One log entry is written per turma with the turma's AnoLectivo, even if every
                ' save in it failed.
                objUtilService.GravaLOGSige(T.PK_Turma, Tur.AnoLectivo, "ACTUALIZAR ALUNOS E TURMAS", Utilizador, EnderecoIP)
            Next
            FechaCliente(ws)
            ' Item1 counts the users saved and linked to their turma; Item2 holds the accumulated
            ' error text.
            Return Tuple.Create(Of Integer, String)(result, strErros)
        End Function

        ''' <summary>
        ''' Reports whether the service at url answers GetAllAno. Any exception from the client or
        ''' the call gives False.
        ''' </summary>
        Public Function VerificaLigacaoWebServiceSigeOK(url As String) As Boolean Implements ISige3Service.VerificaLigacaoWebServiceSigeOK
            Dim ws As New Sige3ws36.SIGE3WebServiceSoapClient
            ws.Endpoint.Address = New System.ServiceModel.EndpointAddress(url)

            Try
                Dim listaAnos = ws.GetAllAno()
                Return True
            Catch ex As Exception
                Return False
            End Try

        End Function
    End Class

End Namespace
