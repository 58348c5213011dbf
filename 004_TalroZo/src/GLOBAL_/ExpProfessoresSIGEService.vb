' Exports Inovar staff to the SIGE3 web service as SIGE users identified by their NIF, saving
' either a new or an existing user and placing it in the teacher or staff group.
' ExportacaoInovarPessoalSIGE3 is the Pessoal entry point. It opens one client and loads Pessoal
' rows and postal codes, then packs birth date, postal code, address and sex into a '#'-separated
' field of each DTO. It hands teachers and then staff to the two exporters, which share the
' client, start time and progress reporter. Each exporter probes the connection, finds the group,
' then looks up, fills, saves and groups each person, optionally sends a photo, and logs every
' save through SaveRegistoLog. GetLogExportacaoSIGE_InovarPessoal reads those log records back,
' together with the ExternalID changes written by UpdateExternalId_NoSige.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.WebServices
Imports MilaLia.Core.WebServices.SIGE3
Imports TalroZo.DALDTOs
Imports BriteRix.Sige3ws36
Imports TalroZo.SIGE3WebServiceConn

Namespace GLOBAL_
    ''' <summary>
    ''' Serviço de integração do Inovar com o SIGE
    ''' </summary>
    Public Class ExpProfessoresSIGEService

#Region "SIGE3"
        ''' <summary>
        ''' Returns one message per teacher that could not be exported, so an empty list means every
        ''' teacher with a NIF was saved and added to the group. Connection or missing-group
        ''' problems come back as a single-item list. Unlike the staff export, a failure on one
        ''' teacher is recorded and the loop moves on to the next.
        ''' </summary>
        Public Function ExportacaoDocentesSIGE3(lDocentes As List(Of DTOProfessores), PrefixoSige As String, ws As SIGE3WebServiceSoap, ExportacaoInovarPessoal As Boolean, AtualizarFoto As Boolean, CntParaBarraProgresso As Integer, Inicio As Date, PBar As MilaLia.Core.Shared.ProgressReporter, UtilizadorLOG As String) As List(Of String)
            Try
                ' The version call only probes the connection and its value is unused. Any
                ' exception ends the export before anything is read or written.
                Dim v = ws.GetCodeVersion()
            Catch ex As Exception
                Return ({"Erro na conexão com o SIGE3." & vbCrLf & vbCrLf & ex.ToString()}).ToList()
            End Try

            'Encontramos o grupo de Docente
            Dim Grupos = ws.GetAllGrupo.ToList
            ' Users are put in the first SIGE group whose type is professor; without such a group
            ' nothing is exported.
            Dim GrupoUtilizador As WSUtilizadorGrupo = Grupos.Find(Function(x) x.Tipo = UtilizadorGrupoTipos.professor)
            If GrupoUtilizador Is Nothing Then
                Return {"Não existe no SIGE o grupo docente."}.ToList()
            End If

            ' Lista com o Resultado
            Dim l As New List(Of String)

            ' The progress position starts where the caller says, so both exporters can share one
            ' reporter. It and Contador only advance for teachers that reach the end of the loop,
            ' because every Continue For skips the increments.
            Dim CntBarraProgresso = CntParaBarraProgresso
            Dim Contador = 1, Total = lDocentes.Count

            ' Outside the Inovar Pessoal program, an empty prefix is filled from the Pessoal
            ' configuration when that subsystem exists; a prefix passed in is kept.
            If ExportacaoInovarPessoal = False Then
                If SubSistema.TemPessoal Then
                    If PrefixoSige = "" Then
                        PrefixoSige = New TalroZo.Pessoal.ConfiguracoesService().GetPrefixoProcessoExportarSige.Item1
                    End If
                End If
            End If

            For Each d As DTOProfessores In lDocentes

                ' A NIF is required because it is both the SIGE lookup key and the ExternalID; a
                ' teacher without one gets a message and takes no progress step.
                If d.NumeroContribuinte Is Nothing Or d.NumeroContribuinte = "" Then
                    l.Add(d.Nome & " - Não tem o NIF preenchido.")
                    Continue For
                End If

                ' Looks the user up by NIF; Nothing means no SIGE user was found, so a fresh
                ' WSUtilizador is filled and handed to the save below.
                Dim utilizador = ws.GetUtilizadorParaInovarASE(-3, -9999, d.NumeroContribuinte, d.NumeroContribuinte, "")
                Dim isNew = utilizador Is Nothing

                If isNew Then
                    utilizador = New WSUtilizador
                End If

                utilizador.ExternalID = d.NumeroContribuinte

                ' NomeReduzido carries the packed data built in ExportacaoInovarPessoalSIGE3:
                ' birth date, postal code, extension, locality, address and sex, separated by '#'.
                ' For example, D#4700#123#Braga#Rua X#M (D being the birth date) fills every
                ' field, while D###Rua X#F sets empty postal fields. Text without '#' is taken
                ' whole as a birth date.
                If d.NomeReduzido <> "" Then
                    If d.NomeReduzido.Contains("#") Then
                        Dim aData() = Split(d.NomeReduzido, "#")
                        utilizador.DataNascimento = UtilService.CDateMinha(aData(0))
                        If UBound(aData) > 1 Then utilizador.CodigoPostal = aData(1)
                        If UBound(aData) >= 2 Then utilizador.CodigoPostalExtencao = aData(2)
                        If UBound(aData) >= 3 Then
                            utilizador.CodigoPostalDesignacao = aData(3)
                            utilizador.Localidade = aData(3)
                        End If
                        If UBound(aData) >= 4 Then utilizador.Morada = aData(4)
                        If UBound(aData) >= 5 Then
                            ' A blank sex field leaves the stored value untouched; 'M' sets True
                            ' and any other non-blank text sets False.
                            If Trim(aData(5)) <> "" Then
                                utilizador.Sexo = Trim(aData(5)) = "M"
                            End If
                        End If
                    Else
                        utilizador.DataNascimento = UtilService.CDateMinha(d.NomeReduzido)
                    End If
                End If

                ' Fica com o número de Processo do Docente
                Dim NumProcesso As Integer = 0
                Dim NumProcessoWS As Int64 = 0
                ' The process number comes from PK_Professor in the Pessoal export and from
                ' _NumeroProcesso otherwise. NumProcesso keeps the plain value for the log, while
                ' NumProcessoWS gets the prefix prepended as text and converted to Int64, so
                ' prefix '9' and 123 give 9123.
                If ExportacaoInovarPessoal Then
                    If d.PK_Professor <> 0 Then
                        NumProcessoWS = d.PK_Professor
                        NumProcesso = d.PK_Professor
                        If Trim(PrefixoSige) <> "" Then NumProcessoWS = PrefixoSige & d.PK_Professor
                    End If
                Else
                    If d._NumeroProcesso > 0 Then
                        NumProcessoWS = d._NumeroProcesso
                        NumProcesso = d._NumeroProcesso
                        If Trim(PrefixoSige) <> "" Then NumProcessoWS = PrefixoSige & d._NumeroProcesso
                    End If
                End If

                ' An existing SIGE process number is kept. It is set only for new users or ones
                ' whose Processo is 0, and a zero NumProcessoWS leaves it unset.
                If isNew OrElse utilizador.Processo = 0 Then
                    If NumProcessoWS <> 0 Then
                        utilizador.Processo = NumProcessoWS
                    End If

                    ' Tipo is assigned only when the user is new here; any exception from the
                    ' assignment is swallowed.
                    If isNew Then
                        Try
                            utilizador.Tipo = UtilizadorTipos.professor
                        Catch ex As Exception

                        End Try
                    End If
                End If

                ' These contact and identity fields are overwritten on every export, with whatever
                ' the DTO holds, empty values included.
                utilizador.Email = d.Email
                utilizador.Nome = d.Nome
                utilizador.BI = d.NumID
                utilizador.NContribuinte = d.NumeroContribuinte
                utilizador.Telemovel = d.Telefone

                ' UtilSIGE stays Nothing unless both the save and the group assignment succeed,
                ' and that is what gates the photo update below.
                Dim UtilSIGE As ResultOfInt64 = Nothing
                Try
                    ' Every save attempt, successful or not, is logged through SaveRegistoLog
                    ' before its result is checked, using FK_Pessoal or PK_Professor as key
                    ' depending on the program.
                    Dim SigeUtilizadorID = ws.SalvarUtilzador2(utilizador)
                    SaveRegistoLog(ExportacaoInovarPessoal, d.Nome & If(PrefixoSige = "", "", " (Processo Prefixo: " & PrefixoSige & ")"), NumProcesso, If(ExportacaoInovarPessoal, d.FK_Pessoal, d.PK_Professor), SigeUtilizadorID.Ok & If(SigeUtilizadorID.Ok, "", " Erro:" & SigeUtilizadorID.Message), UtilizadorLOG)
                    If SigeUtilizadorID.Ok = False Then
                        l.Add("Docente '" & d.Nome & "' - " & SigeUtilizadorID.Message)
                        Continue For
                    End If

                    ' Adiciona o utilizador ao grupo
                    Dim ok = ws.AddGroupToUser(SigeUtilizadorID.Value, GrupoUtilizador.ID)
                    If ok.Ok = False Then
                        l.Add("Docente '" & d.Nome & "' - " & ok.Message)
                        Continue For
                    End If

                    UtilSIGE = SigeUtilizadorID
                Catch ex As Exception
                    Try
                        Dim SigeUtilizadorID = ws.SalvarUtilzador2(utilizador)
                        SaveRegistoLog(ExportacaoInovarPessoal, d.Nome & If(PrefixoSige = "", "", " (Processo Prefixo: " & PrefixoSige & ")"), NumProcesso, If(ExportacaoInovarPessoal, d.FK_Pessoal, d.PK_Professor), SigeUtilizadorID.Ok & If(SigeUtilizadorID.Ok, "", " Erro:" & SigeUtilizadorID.Message), UtilizadorLOG)
                        If SigeUtilizadorID.Ok = False Then
                            l.Add("Docente '" & d.Nome & "' - " & SigeUtilizadorID.Message)
                            Continue For
                        End If

                        ' Adiciona o utilizador ao grupo
                        Dim ok = ws.AddGroupToUser(SigeUtilizadorID.Value, GrupoUtilizador.ID)
                        If ok.Ok = False Then
                            l.Add("Docente '" & d.Nome & "' - " & ok.Message)
                            Continue For
                        End If

                        UtilSIGE = SigeUtilizadorID
                    Catch ex1 As Exception
                        l.Add("Docente '" & d.Nome & "' - " & ex1.ToString())
                    End Try
                End Try

                ' Actualiza a foto
                If AtualizarFoto AndAlso UtilSIGE IsNot Nothing Then
                    ' The photo is read from the Pessoal record through FK_Pessoal and sent only
                    ' when present and a valid image; the SIGE response is not inspected.
                    Dim us = New UtilService()
                    Dim imageP = us.GetFotoPessoal(d.FK_Pessoal)
                    If imageP IsNot Nothing Then
                        If imageP.IsValidImage Then
                            ' Create request
                            Dim request = New AlterarFotoRequest(CLng(UtilSIGE.Value), CType(imageP, Byte()))

                            ' Update photo
                            Dim photoResult = ws.AlterarFoto(request)
                        End If
                    End If
                End If

                ' The progress text shows the time elapsed since Inicio and 'registo N de Total',
                ' where Total counts every teacher passed in, skipped ones included.
                If PBar IsNot Nothing Then
                    PBar.ReportProgress(CntBarraProgresso, UtilService.GetContagemDiferencaEntreHoras(Inicio, Now) & " » OK do SIGE (" & d.Nome & ")", "A comunicar com o SIGE ... registo " & Contador & " de " & Total & " ...")
                End If

                CntBarraProgresso = CntBarraProgresso + 1
                Contador = Contador + 1
            Next

            Return l
        End Function

        ''' <summary>
        ''' Mirrors the teacher export for non-teaching staff but returns a single string. The first
        ''' failure ends the whole run and is returned, so later people are not exported; the fixed
        ''' success text is returned only when the loop finishes. ExportacaoInovarPessoalSIGE3
        ''' compares against that exact text, case-insensitively.
        ''' </summary>
        Private Function ExportacaoNaoDocentesSIGE3(lNDocentes As List(Of DTOProfessores), PrefixoSige As String, ws As SIGE3WebServiceSoap, AtualizarFoto As Boolean, CntParaBarraProgresso As Integer, Inicio As Date, PBar As MilaLia.Core.Shared.ProgressReporter, UtilizadorLOG As String) As String
            Try
                Dim v = ws.GetCodeVersion()
            Catch ex As Exception
                Return "Erro na conexão com o SIGE3." & vbCrLf & vbCrLf & ex.ToString()
            End Try

            'Encontramos o grupo de funcionário
            Dim Grupos = ws.GetAllGrupo.ToList
            ' Staff go into the first group typed funcionario, and the run stops if there is none.
            Dim GrupoUtilizador As WSUtilizadorGrupo = Grupos.Find(Function(x) x.Tipo = UtilizadorGrupoTipos.funcionario)
            If GrupoUtilizador Is Nothing Then
                Return "Não existe no SIGE o grupo funcionário."
            End If

            Dim Total = lNDocentes.Count
            Dim CntBarraProgresso = CntParaBarraProgresso
            Dim Contador = 1

            For Each d As DTOProfessores In lNDocentes
                ' Null and empty NIFs are skipped silently here, with no message, no log entry and
                ' no progress step.
                If d.NumeroContribuinte Is Nothing Then
                    Continue For
                End If

                If d.NumeroContribuinte = "" Then
                    Continue For
                End If

                ' Same lookup as for teachers but with different fixed arguments; the packed
                ' NomeReduzido below is unpacked exactly as in the teacher export.
                Dim utilizador = ws.GetUtilizadorParaInovarASE(-4, 0, d.NumeroContribuinte, d.NumeroContribuinte, "")
                Dim isNew = utilizador Is Nothing

                If isNew Then
                    utilizador = New WSUtilizador
                End If

                utilizador.ExternalID = d.NumeroContribuinte

                If d.NomeReduzido <> "" Then
                    If d.NomeReduzido.Contains("#") Then
                        Dim aData() = Split(d.NomeReduzido, "#")
                        utilizador.DataNascimento = UtilService.CDateMinha(aData(0))
                        If UBound(aData) > 1 Then utilizador.CodigoPostal = aData(1)
                        If UBound(aData) >= 2 Then utilizador.CodigoPostalExtencao = aData(2)
                        If UBound(aData) >= 3 Then
                            utilizador.CodigoPostalDesignacao = aData(3)
                            utilizador.Localidade = aData(3)
                        End If
                        If UBound(aData) >= 4 Then utilizador.Morada = aData(4)
                        If UBound(aData) >= 5 Then
                            If Trim(aData(5)) <> "" Then
                                utilizador.Sexo = Trim(aData(5)) = "M"
                            End If
                        End If
                    Else
                        utilizador.DataNascimento = UtilService.CDateMinha(d.NomeReduzido)
                    End If
                End If

                ' Fica com o número de Processo do Docente
                Dim NumProcesso As Integer
                Dim NumProcessoWS As Int64 = 0
                ' Here the process number always comes from PK_Professor, with the same
                ' text-prefix rule as for teachers.
                If d.PK_Professor <> 0 Then
                    NumProcessoWS = d.PK_Professor
                    NumProcesso = d.PK_Professor
                    If Trim(PrefixoSige) <> "" Then NumProcessoWS = PrefixoSige & d.PK_Professor
                End If

                ' Unlike the teacher export, Tipo is also set to funcionario on existing users
                ' whose Processo is 0.
                If isNew OrElse utilizador.Processo = 0 Then
                    If NumProcessoWS <> 0 Then
                        utilizador.Processo = NumProcessoWS
                    End If

                    Try
                        utilizador.Tipo = UtilizadorTipos.funcionario
                    Catch ex As Exception

                    End Try
                End If

                utilizador.Email = d.Email
                utilizador.Nome = d.Nome
                utilizador.BI = d.NumID
                utilizador.NContribuinte = d.NumeroContribuinte
                utilizador.Telemovel = d.Telefone

                Dim UtilSIGE As ResultOfInt64 = Nothing
                Try
                    Dim SigeUtilizadorID = ws.SalvarUtilzador2(utilizador)
                    ' Logging always goes to the Pessoal log (first argument True) with FK_Pessoal
                    ' as the key, since the one call of this method in the class comes from the
                    ' Pessoal export.
                    SaveRegistoLog(True, d.Nome & If(PrefixoSige = "", "", " (Processo Prefixo: " & PrefixoSige & ")"), NumProcesso, d.FK_Pessoal, SigeUtilizadorID.Ok & If(SigeUtilizadorID.Ok, "", " Erro:" & SigeUtilizadorID.Message), UtilizadorLOG)
                    If SigeUtilizadorID.Ok = False Then
                        Return "Funcionário(a) '" & d.Nome & "' - " & SigeUtilizadorID.Message
                    End If

                    ' Adiciona o utilizador ao grupo
                    Dim ok = ws.AddGroupToUser(SigeUtilizadorID.Value, GrupoUtilizador.ID)
                    If ok.Ok = False Then
                        Return "Funcionário(a) '" & d.Nome & "' - " & ok.Message
                    End If

                    UtilSIGE = SigeUtilizadorID
                Catch ex As Exception
                    ' A thrown exception repeats the save and group assignment once; a second
                    ' exception returns its full text and ends the run.
                    Try
                        Dim SigeUtilizadorID = ws.SalvarUtilzador2(utilizador)
                        SaveRegistoLog(True, d.Nome & If(PrefixoSige = "", "", " (Processo Prefixo: " & PrefixoSige & ")"), NumProcesso, d.FK_Pessoal, SigeUtilizadorID.Ok & If(SigeUtilizadorID.Ok, "", " Erro:" & SigeUtilizadorID.Message), UtilizadorLOG)
                        If SigeUtilizadorID.Ok = False Then
                            Return "Funcionário(a) '" & d.Nome & "' - " & SigeUtilizadorID.Message
                        End If

                        ' Adiciona o utilizador ao grupo
                        Dim ok = ws.AddGroupToUser(SigeUtilizadorID.Value, GrupoUtilizador.ID)
                        If ok.Ok = False Then
                            Return "Funcionário(a) '" & d.Nome & "' - " & ok.Message
                        End If

                        UtilSIGE = SigeUtilizadorID
                    Catch ex1 As Exception
                        Return ex1.ToString()
                    End Try
                End Try

                ' Actualiza a foto
                If AtualizarFoto AndAlso UtilSIGE IsNot Nothing Then
                    Dim us = New UtilService()
                    Dim imageP = us.GetFotoPessoal(d.FK_Pessoal)
                    If imageP IsNot Nothing Then
                        If imageP.IsValidImage Then
                            ' Create request
                            Dim request = New AlterarFotoRequest(CLng(UtilSIGE.Value), CType(imageP, Byte()))

                            ' Update photo
                            Dim photoResult = ws.AlterarFoto(request)
                        End If
                    End If
                End If

                If PBar IsNot Nothing Then
                    PBar.ReportProgress(CntBarraProgresso, UtilService.GetContagemDiferencaEntreHoras(Inicio, Now) & " » OK do SIGE (" & d.Nome & ")", "A comunicar com o SIGE ... registo " & Contador & " de " & Total & " ...")
                End If

                CntBarraProgresso = CntBarraProgresso + 1
                Contador = Contador + 1
            Next

            ' This exact text is the success signal checked by ExportacaoInovarPessoalSIGE3, so
            ' changing it here means changing it there too.
            Return "Operação concluida com sucesso."
        End Function

        ''' <summary>
        ''' Builds 'code#extension#locality' for the id from the preloaded list, leaving a slot
        ''' empty when its column is DBNull; code 4700 with no extension and locality Braga gives
        ''' '4700##Braga'. An id of 0, or one not in the list, returns an empty string, which the
        ''' caller turns into '##' so the packed field positions stay the same.
        ''' </summary>
        Private Function GetCodigoPostal(IDCP As Integer, LCP As List(Of T_Codigos_Postai)) As String
            ' Codigo postal
            Dim StrCodPostal = ""
            If IDCP <> 0 Then
                Dim cp = LCP.Find(Function(y) y.Id = IDCP)
                If Not cp Is Nothing Then
                    If cp.Codigo IsNot DBNull.Value Then
                        StrCodPostal = cp.Codigo & "#"
                    Else
                        StrCodPostal = "#"
                    End If

                    If cp.CP3 IsNot DBNull.Value Then
                        StrCodPostal &= cp.CP3 & "#"
                    Else
                        StrCodPostal &= "#"
                    End If

                    If cp.Localidade IsNot DBNull.Value Then
                        StrCodPostal &= cp.Localidade
                    End If
                End If
            End If
            Return StrCodPostal
        End Function

        ''' <summary>
        ''' Splits the selected people into teachers and staff and loads their Pessoal rows and
        ''' postal codes in bulk, then feeds packed DTOs to the two exporters in that order over one
        ''' SIGE client. Returns an empty string when nothing went wrong; otherwise it returns the
        ''' teacher messages joined by line breaks, followed by the staff failure text.
        ''' </summary>
        Public Function ExportacaoInovarPessoalSIGE3(lPessoal As List(Of DTOListaPessoal), PrefixoProcessoD As String, PrefixoProcessoND As String, url As String, AtualizarFoto As Boolean, PBar As MilaLia.Core.Shared.ProgressReporter, UtilizadorLOG As String) As String
            Dim l As String = ""

            Dim us As New UtilService()
            Dim ws As SIGE3WebServiceSoapClient = Nothing
            Try
                ws = New Sige3Connection().OpenConnection(url)
            Catch ex As Exception
                Return ex.ToString()
            End Try

            ' Rows whose Docente is neither 'S' nor 'N' are in neither list and are not exported.
            Dim lTipoD = (From x In lPessoal Where x.Docente = "S" Select x.PK_Pessoal).ToList
            Dim lTipoND = (From x In lPessoal Where x.Docente = "N" Select x.PK_Pessoal).ToList

            Dim inicio = Now
            Dim Total = lTipoD.Count + lTipoND.Count

            ' The range leaves room around both batches: teachers report from position 2 and staff
            ' from the teacher count plus 3. With 5 teachers and 3 staff the range is 1 to 12,
            ' teachers use 2 to 6 and staff use 8 to 10.
            If PBar IsNot Nothing Then
                PBar.SetMinMax(1, Total + 4)
            End If

            If lTipoD.Count <> 0 Then
                Dim LDocentes As New List(Of DTOProfessores)

                Dim lP = InovarDal.DALPESSOAL.DB.Select.From(InovarDal.DALPESSOAL.Pessoal.Schema).Where(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal).In(lTipoD).ExecuteAsCollection(Of PessoalCollection)().ToList()
                ' Only the distinct postal-code ids are fetched, in one query, so GetCodigoPostal
                ' can search in memory. The -1 keeps the IN list from being empty when no row has
                ' a postal code.
                Dim LCPID As List(Of Integer) = lP.Distinct(InovarDal.DALPESSOAL.Pessoal.Columns.Id_CodPostal).ToList
                If LCPID.Count = 0 Then
                    LCPID.Add(-1)
                End If
                Dim LCP = InovarDal.DALMISI.DB.Select.From(T_Codigos_Postai.Schema).Where(T_Codigos_Postai.Columns.Id).In(LCPID).ExecuteAsCollection(Of T_Codigos_PostaiCollection)().ToList()

                For Each r In lP
                    ' People without Cf are left out before the exporters see them, so they
                    ' produce no message.
                    If Not r.CfHasValue Then
                        Continue For
                    End If

                    Dim StrCodPostal = ""
                    ' The birth date is taken as text, empty when it cannot be read, and the
                    ' exporter parses it back with CDateMinha.
                    Dim StrDataNasc = us.TryGetValue(Of String)(r.Data_Nas, "")

                    If r.Id_CodPostalHasValue Then
                        StrCodPostal = GetCodigoPostal(r.Id_CodPostal, LCP)
                    End If

                    Dim StrMorada = r.Morada
                    Dim StrSexo = r.Sexo

                    ' This '#' layout must match the unpacking in the exporters. An absent postal
                    ' code becomes '##' so that address stays at index 4 and sex at index 5, as in
                    ' D###Rua X#M versus D#4700#123#Braga#Rua X#M.
                    Dim StrDadosSIGE = StrDataNasc & "#" & If(StrCodPostal = "", "##", StrCodPostal) & "#" & StrMorada & "#" & StrSexo

                    LDocentes.Add(New DTOProfessores(r.Nome, StrDadosSIGE, CStr(r.Cf), r.EmailInstitucional, 0, r.Numproc, r.TelemovelInstitucional, r.NumeroIdentificacao, False, r.Pk_Pessoal, False, r.Numproc, ""))
                Next

                ' Teachers are exported with ExportacaoInovarPessoal True, so their process number
                ' comes from PK_Professor and their log goes to the Pessoal log under FK_Pessoal.
                Dim l1 = ExportacaoDocentesSIGE3(LDocentes, PrefixoProcessoD, ws, True, AtualizarFoto, 2, inicio, PBar, UtilizadorLOG)
                Dim StrMsg = String.Join(vbCrLf, l1)
                If l1.Count > 0 Then
                    l = StrMsg
                End If
            End If

            If lTipoND.Count <> 0 Then
                Dim LNDocentes As New List(Of DTOProfessores)

                Dim lP2 = InovarDal.DALPESSOAL.DB.Select.From(InovarDal.DALPESSOAL.Pessoal.Schema).Where(InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal).In(lTipoND).ExecuteAsCollection(Of PessoalCollection)().ToList()
                Dim LCPID2 As List(Of Integer) = lP2.Distinct(InovarDal.DALPESSOAL.Pessoal.Columns.Id_CodPostal).ToList
                If LCPID2.Count = 0 Then
                    LCPID2.Add(-1)
                End If
                Dim LCP2 = InovarDal.DALMISI.DB.Select.From(T_Codigos_Postai.Schema).Where(T_Codigos_Postai.Columns.Id).In(LCPID2).ExecuteAsCollection(Of T_Codigos_PostaiCollection)().ToList()

                For Each r In lP2
                    If Not r.CfHasValue Then
                        Continue For
                    End If

                    Dim StrCodPostal = ""
                    Dim StrDataNasc = us.TryGetValue(Of String)(r.Data_Nas, "")

                    If r.Id_CodPostalHasValue Then
                        StrCodPostal = GetCodigoPostal(r.Id_CodPostal, LCP2)
                    End If

                    Dim StrMorada = r.Morada
                    Dim StrSexo = r.Sexo

                    Dim StrDadosSIGE = StrDataNasc & "#" & If(StrCodPostal = "", "##", StrCodPostal) & "#" & StrMorada & "#" & StrSexo

                    LNDocentes.Add(New DTOProfessores(r.Nome, StrDadosSIGE, CStr(r.Cf), r.EmailInstitucional, 0, r.Numproc, r.TelemovelInstitucional, r.NumeroIdentificacao, False, r.Pk_Pessoal, False, r.Numproc, ""))
                Next

                ' Staff start on the progress bar after the teacher slots plus a gap. Only a
                ' result different from the success text is added to the returned messages, after
                ' a line break if teacher messages exist.
                Dim RND = ExportacaoNaoDocentesSIGE3(LNDocentes, PrefixoProcessoND, ws, AtualizarFoto, lTipoD.Count + 3, inicio, PBar, UtilizadorLOG)
                If UCase(RND) <> UCase("Operação concluida com sucesso.") Then
                    If Trim(l) = "" Then
                        l = RND
                    Else
                        l = l & vbCrLf & RND
                    End If
                End If
            End If

            Return l
        End Function

        ''' <summary>
        ''' Writes one record of type 'ENVIO FUNCIONARIO PARA SIGE', to the Pessoal log stamped with
        ''' the current year or, outside that program, to the EnsinoBasico log. The text starts with
        ''' 'Enviou para o SIGE PK:' followed by the key and ';', the prefix
        ''' GetLogExportacaoSIGE_InovarPessoal searches for, so changing this format hides these
        ''' records from that query.
        ''' </summary>
        Private Sub SaveRegistoLog(InovarPessoal As Boolean, NomePessoal_Docente As String, NumeroProcesso As Integer, PKPessoal_Docente As Integer, ResultadoSige As String, UtilizadorLOG As String)
            Const p1 = "ENVIO FUNCIONARIO PARA SIGE"
            ' ResultadoSige arrives as 'True' or as 'False Erro:' plus the SIGE message, because
            ' callers concatenate the Boolean Ok flag into the text.
            Dim p = "Enviou para o SIGE PK:" & PKPessoal_Docente & "; Nome:" & NomePessoal_Docente & "; Processo:" & NumeroProcesso & "; Resultado:" & If(ResultadoSige, "")

            If InovarPessoal Then
                Dim tabelasGerais As New TalroZo.Pessoal.TabelasGeraisService
                tabelasGerais.SaveRegistoLOG(Date.Now.Year, p1, p, Nothing, UtilizadorLOG)
            Else
                Dim gestData As New TalroZo.EnsinoBasico.LogService(UtilizadorLOG, "")
                gestData.SetLog(p1, p, Nothing, "")
            End If
        End Sub

        ''' <summary>
        ''' Reads the export history of one person from the Pessoal database: send records whose
        ''' text starts with that person's key, plus ExternalID-change records naming the NIF as
        ''' current or new id. UNION drops exact duplicates and rows come newest first, each turned
        ''' into a header line with date and author followed by the indented record text.
        ''' </summary>
        Public Function GetLogExportacaoSIGE_InovarPessoal(FKPessoal As Integer, NIF As String) As List(Of String)
            Dim l As New List(Of String)
            ' Single quotes are doubled so the NIF stays inside the SQL string literals below.
            Dim NIFSql = Replace(NIF, "'", "''")
            Dim p = "SELECT " & D_Log.RegistoLOGColumn.QualifiedName & ", " & D_Log.CreatedOnColumn.QualifiedName & ", " & D_Log.CreatedByColumn.QualifiedName & " "
            p &= "FROM " & Tables.D_Log & " "
            ' The ';' after the key keeps PK 12 from also matching records for PK 123.
            p &= "WHERE (" & D_Log.TipoLOGColumn.QualifiedName & " = 'ENVIO FUNCIONARIO PARA SIGE') AND (" & D_Log.RegistoLOGColumn.QualifiedName & " LIKE 'Enviou para o SIGE PK:" & FKPessoal & ";%') "
            p &= "UNION "
            p &= "SELECT " & D_Log.RegistoLOGColumn.QualifiedName & ", " & D_Log.CreatedOnColumn.QualifiedName & ", " & D_Log.CreatedByColumn.QualifiedName & " "
            p &= "FROM " & Tables.D_Log & " "
            ' The current id may appear anywhere as '; ExternalID_Atual:' followed by ';', but the
            ' new id only at the end of the text, matching the order UpdateExternalId_NoSige
            ' writes them in. Records typed '(ERRO)' are not included.
            p &= "WHERE (" & D_Log.TipoLOGColumn.QualifiedName & " = 'ENVIO FUNCIONARIO PARA SIGE - ALT EXTERNAL_ID') AND ((" & D_Log.RegistoLOGColumn.QualifiedName & " LIKE '%; ExternalID_Atual:" & NIFSql & ";%') OR (" & D_Log.RegistoLOGColumn.QualifiedName & " LIKE '%; Novo_ExternalID:" & NIFSql & "')) "
            p &= "ORDER BY " & D_Log.CreatedOnColumn.QualifiedName & " DESC "

            Dim t = SQL.Q(MilaLia.Core.Shared.BdItem.Pessoal, p, SQL.EmptyParam)

            For Each row As DataRow In t.Rows
                ' Missing dates fall back to a fixed default date and missing text to empty, so a
                ' row with nulls still produces an entry.
                Dim txt = " » " & row.Try(Of Date)("CreatedON", New Date(1900, 1, 1, 0, 0, 0)).To_ddmmyyyyhhmmss() & " (" & row.Try(Of String)("CreatedBY", "") & ")"
                txt &= vbCrLf & "    - " & row.Try(Of String)("RegistoLog", "") & vbCrLf

                l.Add(txt)
            Next

            Return l
        End Function

        ''' <summary>
        ''' For each pair of current and new ExternalID, finds the SIGE user by the current one,
        ''' logs the change and saves the user with the new id. A connection failure returns without
        ''' logging, and a pair whose user is not found ends the method, so later pairs are not
        ''' processed.
        ''' </summary>
        Public Sub UpdateExternalId_NoSige(ProgramaInovarPessoal As Boolean, ExternalID_Atual_Anterior As List(Of Tuple(Of String, String)), UtilizadorLOG As String, WebServURL As String)
            Dim p1 = "ENVIO FUNCIONARIO PARA SIGE - ALT EXTERNAL_ID"
            Dim p = ""

            Dim ws As SIGE3WebServiceSoapClient = Nothing
            Try
                ws = New Sige3Connection().OpenConnection(WebServURL)
            Catch ex As Exception
                Return
            End Try

            For Each ot In ExternalID_Atual_Anterior
                Dim ExternalID_Atual = ot.Item1
                Dim NovoExternalID = ot.Item2

                Try
                    Dim sigeUtil = ws.GetUtilizadorByExternalID(ExternalID_Atual)
                    If sigeUtil Is Nothing OrElse sigeUtil.ID = 0 Then
                        Return
                    End If

                    ' The change is logged before the save, so a save that throws leaves this
                    ' record followed by an error record; the value returned by the save is not
                    ' checked.
                    p = If("Alterou Utilizador do SIGE PK:" & sigeUtil.ID & "; ExternalID_Atual:" & ExternalID_Atual & "; Novo_ExternalID:" & NovoExternalID, "")

                    If ProgramaInovarPessoal Then
                        Dim tabelasGerais As New TalroZo.Pessoal.TabelasGeraisService
                        tabelasGerais.SaveRegistoLOG(Date.Now.Year, p1, p, Nothing, UtilizadorLOG)
                    Else
                        Dim gestData As New TalroZo.EnsinoBasico.LogService(UtilizadorLOG, "")
                        gestData.SetLog(p1, p, Nothing, "")
                    End If

                    sigeUtil.ExternalID = NovoExternalID
                    ws.SalvarUtilzador2(sigeUtil)
                Catch ex As Exception
                    ' Exceptions are logged with the '(ERRO)' type and the loop goes on. p holds
                    ' the text built for this pair, or the previous pair's text (empty for the
                    ' first) when the lookup itself threw.
                    Dim p1Erro = "ENVIO FUNCIONARIO PARA SIGE - EXTERNAL_ID (ERRO)"

                    If ProgramaInovarPessoal Then
                        Dim tabelasGerais As New TalroZo.Pessoal.TabelasGeraisService
                        tabelasGerais.SaveRegistoLOG(Date.Now.Year, p1Erro, p & vbCrLf & "-> Erro: " & vbCrLf & ex.ToString(), Nothing, UtilizadorLOG)
                    Else
                        Dim gestData As New TalroZo.EnsinoBasico.LogService(UtilizadorLOG, "")
                        gestData.SetLog(p1Erro, p & vbCrLf & "-> Erro: " & vbCrLf & ex.ToString(), Nothing, "")
                    End If
                End Try
            Next
        End Sub
#End Region

    End Class

End Namespace
