' Exports pupils from the local enrolment databases to a remote SIGE3 web service as users, each
' placed in a year, a class, an escalão and the pupil group. Each export method opens a
' SIGE3WebService client on the given url and reloads the service's years, classes and escalões
' into the three instance fields. It then resolves cycle IDs from the service's cycle list,
' queries local enrolment rows and matches each row to an IdentAluno record. For each match it
' finds or creates the year and class remotely, saves the user, and then adds group, escalão and
' class in that order. getWs chooses between this class and Sige3_36Service from the database
' version the service reports, and the escalão equivalences are read and saved per school and
' school year.
#Region "Imports"

Imports InovarDal
Imports InovarDal.DALIDENT
Imports SubSonic
Imports BriteRix.Sige3ws
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALEducacaoFormacaoAdultos
Imports System.IO
Imports TalroZo.DALDTOs
Imports InovarDal.DALCreche
Imports InovarDal.DALPreEscolar
Imports MilaLia.Core.Extensions.Data
#End Region

Namespace GLOBAL_
    ''' <summary>
    ''' The three list fields are shared by every method of one instance. Each export method reloads
    ''' them at its start, and DaAnoSige and DaTurmaSige replace them after creating a record, so
    ''' they must be filled before any lookup helper runs.
    ''' </summary>
    Public Class Sige3Service
        Implements ISige3Service
        ''' <summary>
        ''' Cached years of the service. Callers pass this field to DaAnoSige, which reassigns it
        ''' after creating a year, so the next call in the same loop already sees the new year.
        ''' </summary>
        Private AnosSige As List(Of WSAno)
        ''' <summary>
        ''' Cached classes of the service, passed to DaTurmaSige and reloaded there after a class is
        ''' created successfully.
        ''' </summary>
        Private TurmasSige As List(Of WSTurma)
        ''' <summary>
        ''' Cached escalões, read directly by DaEscalaoSige, so it must be loaded (the export
        ''' methods do this through DaListaEscaloesSige) before any escalão lookup.
        ''' </summary>
        Private EscaloesSige As List(Of WSEscalao)

        ''' <summary>
        ''' Dependendo da versao .dll devolve o serviço normal ou o de uma versão 3.36
        ''' </summary>
        Public Shared Function getWs(url As String) As ISige3Service
            ' Any failure while reading the version makes the check return False, so an
            ' unreachable service gets the plain Sige3Service.
            If CheckVersaoSige3_36(url) Then
                Return New Sige3_36Service
            Else
                Return New Sige3Service
            End If
        End Function

        ''' <summary>
        ''' Asks the service for its database version and returns True only when the text does not
        ''' contain ".35.". InStr with CompareMethod.Text ignores case and returns 0 when not found.
        ''' For example, "3.35.2" gives position 2, so False and the plain service; "3.36.0" gives
        ''' 0, so True and Sige3_36Service.
        ''' </summary>
        Private Shared Function CheckVersaoSige3_36(url As String) As Boolean
            Try
                Dim ws As New SIGE3WebService
                ws.Url = url

                Dim versao As String = ws.GetDatabaseVersion()
                Return InStr(versao, ".35.", CompareMethod.Text) = 0
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Sends the pupil's process number and external key to the service before the user is
        ''' saved. Any exception is swallowed so that one failed key update does not stop the export
        ''' loop.
        ''' </summary>
        Private Sub SincronizaExternalID(ByVal ws As SIGE3WebService, ByVal ExternalID As String, ByVal Processo As Integer)
            Try
                ws.ActualizarChaveUtilizador(Processo, ExternalID)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Returns the ID of the first cycle in the service's array, in array order, whose ID
        ''' appears in ListaIDs. With no match it returns 0, the default of IDCiclo. Example: the
        ''' service lists cycles 101 and 2, and the list is {2, 102, 201}; 101 is skipped and 2 is
        ''' returned.
        ''' </summary>
        Private Function GetCicloSige(ByVal WSCiclo() As WSCiclo, ByVal ListaIDs As List(Of Integer)) As Integer
            Dim Ciclo As WSCiclo
            Dim IDCiclo As Integer
            For Each Ciclo In WSCiclo
                If ListaIDs.Contains(CInt(Ciclo.ID)) Then
                    IDCiclo = CInt(Ciclo.ID)
                    Exit For
                End If
            Next
            Return IDCiclo
        End Function

        ''' <summary>
        ''' Copies the service's year array into a new List so that it can be stored in AnosSige and
        ''' searched by DaAnoSige.
        ''' </summary>
        Private Function DaListaAnosSige(ByVal ws As SIGE3WebService) As List(Of WSAno)
            Dim l As New List(Of WSAno)
            Dim A As WSAno
            For Each A In ws.GetAllAno()
                l.Add(A)
            Next
            Return l
        End Function

        ''' <summary>
        ''' Same copy for the service's classes, used to fill TurmasSige initially and again after
        ''' DaTurmaSige creates a class.
        ''' </summary>
        Private Function DaListaTurmasSige(ByVal ws As SIGE3WebService) As List(Of WSTurma)
            Dim l As New List(Of WSTurma)
            Dim t As WSTurma
            For Each t In ws.GetAllTurma()
                l.Add(t)
            Next
            Return l
        End Function

        ''' <summary>
        ''' Opens its own client on url and returns the service's escalões as a list. It does not
        ''' store them; the export methods assign the result to EscaloesSige themselves.
        ''' </summary>
        Public Function DaListaEscaloesSige(url As String) As List(Of WSEscalao)
            Dim ws As New SIGE3WebService
            ws.Url = url

            Dim l As New List(Of WSEscalao)
            Dim A As WSEscalao
            For Each A In ws.GetAllEscalao()
                l.Add(A)
            Next
            Return l
        End Function

        ''' <summary>
        ''' Finds a year by exact, case-sensitive Nome match. If there is none, it saves a new year
        ''' with an empty ExternalID, reloads AnosSige from the service and searches again. If the
        ''' year still isn't found, for example because the save failed, it returns the unsaved
        ''' NovoAno, whose ID stays at its default.
        ''' </summary>
        Private Function DaAnoSige(ByVal ws As SIGE3WebService, ByVal ListaAnosSige As List(Of WSAno), Ano As String) As WSAno

            For Each A In ListaAnosSige
                If A.Nome = Ano Then
                    Return A
                End If
            Next

            ''Caso nao existe cria  o ano

            Dim NovoAno As New WSAno
            NovoAno.ExternalID = ""
            NovoAno.Nome = Ano
            Dim ok = ws.SalvarAno(NovoAno, True)

            ' Refreshing the shared field is what lets the next DaAnoSige call (callers pass
            ' AnosSige again) find this year without creating a duplicate.
            AnosSige = DaListaAnosSige(ws)

            For Each A In AnosSige
                If A.Nome = Ano Then
                    Return A
                End If
            Next
            Return NovoAno ' devera retornar sempre
        End Function

        ''' <summary>
        ''' Resolves the remote class for a local class in two passes over the cached list. The
        ''' first pass matches on ExternalID equal to the local IDTurma together with the same
        ''' cycle; the second matches on year ID, name and cycle. If neither pass finds the class,
        ''' it creates one and returns it. IDTurma is stored as the new class's ExternalID, so later
        ''' calls for the same local class take the ExternalID path.
        ''' </summary>
        Private Function DaTurmaSige(ByVal ws As SIGE3WebService, ByVal ListaTurmasSige As List(Of WSTurma), ByVal Ano As WSAno, ByVal Turma As String, ByVal Ciclo As Integer, ByVal Regime As WSRegimeEnsino, ByVal IDTurma As Integer) As WSTurma

            ' When either the cached list or the year is Nothing, the search is skipped and a new
            ' class is always created.
            If ListaTurmasSige IsNot Nothing And Ano IsNot Nothing Then
                For Each A In ListaTurmasSige
                    If A.ExternalID IsNot Nothing Then
                        ' Only numeric ExternalIDs are compared, and the comparison is on strings.
                        ' IDTurma 42 becomes "42", so a stored "042" would not match.
                        If IsNumeric(A.ExternalID) Then
                            If A.ExternalID = CStr(IDTurma) AndAlso A.Ciclo IsNot Nothing AndAlso A.Ciclo.ID = Ciclo Then
                                Return A          ' devolve a turma com aquele ID
                            End If
                        End If
                    End If
                    If A Is Nothing Then
                    ElseIf A.Regime IsNot Nothing Then
                        If A.Regime.Nome IsNot Nothing Then
                            ' Classes whose regime name, uppercased, is "PROFISSIONAL" are
                            ' excluded from the name match only. They can still be returned by the
                            ' ExternalID check above, which runs first.
                            If UCase(A.Regime.Nome) = "PROFISSIONAL" Then
                                Continue For
                            End If
                        End If
                    End If
                    ' Entries missing a year, name or cycle can't be compared by name and are
                    ' skipped.
                    If A.Ano Is Nothing Or A.Nome Is Nothing Or A.Ciclo Is Nothing Then
                        Continue For
                    End If
                    ' Second-pass match. For example, with year ID 7, name "ESA 10A" and cycle 3,
                    ' a cached class is returned only if all three agree exactly, including the
                    ' school prefix in the name.
                    If A.Ano.ID = Ano.ID And A.Nome = Turma And A.Ciclo.ID = Ciclo Then
                        Return A
                    End If
                Next
            End If

            ' Creation path. The cycle is fetched from the service by ID and left unset if
            ' GetCiclo returns Nothing; the regime is set only when one was given.
            Dim NovaTurma As New WSTurma
            Dim c As WSCiclo = ws.GetCiclo(Ciclo)
            If c IsNot Nothing Then
                NovaTurma.Ciclo = c
            End If
            NovaTurma.ExternalID = CStr(IDTurma)
            NovaTurma.Ano = Ano
            NovaTurma.Nome = Turma

            If Regime IsNot Nothing Then
                NovaTurma.Regime = Regime
            End If
            Dim IDTurmaSIGE As ResultOfInt64
            IDTurmaSIGE = ws.SalvarTurma(NovaTurma, True)
            ' When the save fails, the unsaved NovaTurma is returned. Its ID keeps its default,
            ' and callers pass that ID on to UtilizadorAdicionarTurma.
            If Not IDTurmaSIGE.Ok Then
                Return NovaTurma
            End If
            ' The cache is reloaded before the class is fetched by its new ID. This way the
            ' returned object and later lookups both reflect what the server stored.
            TurmasSige = DaListaTurmasSige(ws)
            Return ws.GetTurma(IDTurmaSIGE.Value)
        End Function

#Region "EFA"

        ''' <summary>
        ''' Exports the pupils of one adult education (EFA) class, or only one pupil of it when
        ''' IDAluno is non-zero. It returns the number of users saved and an empty message, or stops
        ''' at the first failed save and returns the count so far with the service's message. Every
        ''' row goes into the year "EFA"; the cycle comes from the course's Niveis text.
        ''' </summary>
        Public Function CreateUsers_PelaTurmaEFA(url As String, NomeEscolaTurma As String, IDTurma As Integer, exportarAutorizacaoSaida As Boolean, atualizaFoto As Boolean, Utilizador As String, IP As String, PBar As MilaLia.Core.Shared.ProgressReporter, Optional IDAluno As Integer = 0) As Tuple(Of Integer, String) Implements ISige3Service.CreateUsers_PelaTurmaEFA
            Dim ws As New SIGE3WebService
            ws.Url = url
            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(url)
            Dim IDCicloEFAeCEF12 As Integer
            Dim IDCicloEFA3 As Integer
            Dim IDCicloEFA45 As Integer
            Dim IDCicloEFA67 As Integer
            Dim IDCicloEFA89 As Integer
            Dim Ciclos() As WSCiclo = ws.GetAllCiclo()

            ' Each variable receives the first service cycle whose ID is in its list, or 0 if none
            ' match. Only the last four are used below.
            IDCicloEFAeCEF12 = GetCicloSige(Ciclos, {1, 101}.ToList)
            IDCicloEFA3 = GetCicloSige(Ciclos, {2, 102, 201}.ToList)
            IDCicloEFA45 = GetCicloSige(Ciclos, {3, 103, 301}.ToList)
            IDCicloEFA67 = GetCicloSige(Ciclos, {4, 104, 401}.ToList)
            IDCicloEFA89 = GetCicloSige(Ciclos, {5, 105, 501}.ToList)

            ' Identities of every EFA enrolment in the class, ordered by name. Query rows whose
            ' student is not in this list are skipped entirely.
            Dim l As List(Of IdentAluno) = DaListaIdentificacoesEFA(IDTurma)
            Dim total As Integer = 0
            Dim dtAlunos As New Data.DataTable
            Dim s As SqlQuery = DALEducacaoFormacaoAdultos.DB.Select(
                New Aggregate(DALEducacaoFormacaoAdultos.Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                New Aggregate(DALEducacaoFormacaoAdultos.Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy),
                New Aggregate(DALEducacaoFormacaoAdultos.Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                New Aggregate(DALEducacaoFormacaoAdultos.Curso.NiveisColumn, "Niveis", AggregateFunction.GroupBy),
                New Aggregate(DALEducacaoFormacaoAdultos.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy)
            ).From(DALEducacaoFormacaoAdultos.Curso.Schema).InnerJoin(DALEducacaoFormacaoAdultos.Turma.Fk_CursoColumn, DALEducacaoFormacaoAdultos.Curso.Pk_CursoColumn).InnerJoin(DALEducacaoFormacaoAdultos.Matricula.Fk_TurmaColumn, DALEducacaoFormacaoAdultos.Turma.Pk_TurmaColumn)
            ' With IDAluno 0, every row of class IDTurma is exported. Otherwise the rows are that
            ' student's EFA enrolments in class IDTurma. Only students found in l, who are
            ' enrolled in IDTurma, pass the ident check below.
            If IDAluno = 0 Then
                ' Exportação de alunos EFA por Turma
                dtAlunos = s.Where(DALEducacaoFormacaoAdultos.Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet.Tables(0)
            Else
                ' Exportação de um Aluno (Id= IDAluno)
                dtAlunos = s.Where(DALEducacaoFormacaoAdultos.Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(DALEducacaoFormacaoAdultos.Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet.Tables(0)
            End If

            ' The regime sent with any class created below: the service's "NORMAL" regime, or its
            ' first regime if none has that name.
            Dim reg As New WSRegimeEnsino
            reg = DaRegimeTurmaNormal(url)
            Dim Grupos As New List(Of WSUtilizadorGrupo)
            ' Group 1 is used when the service has no group of type aluno. Otherwise the first
            ' such group wins because of Exit For.
            Dim IDGrupoAluno As Integer = 1
            For Each G As WSUtilizadorGrupo In ws.GetAllGrupo()
                If G.Tipo = UtilizadorGrupoTipos.aluno Then
                    IDGrupoAluno = CInt(G.ID)
                    Grupos.Add(G)
                    Exit For
                End If
            Next

            ' The year falls back to the fixed value unless an active AnoLectivo record exists;
            ' IsNew is False when the constructor found and loaded one.
            Dim AnoLectivo As Integer = 2012
            Dim AnoLectivoActivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Activo, True)
            If Not AnoLectivoActivo.IsNew Then
                AnoLectivo = AnoLectivoActivo.Ano
            End If

            ' The equivalence configuration is read for school 1 and the chosen year through a
            ' fresh instance. Only its PK_EscalaoSIGENormal is used here, so every EFA user gets
            ' that same escalão when it is non-zero.
            Dim EquivEscaloesSIGE3 As DTOConfigEscalaoSIGE3 = New Sige3Service().DaEquivalenciaEscaloesSIGE3(1, AnoLectivo)
            For Each dr As Data.DataRow In dtAlunos.Rows

                ''Aqui temos o aluno nao me parece folha que esteja Matriculado na Turma e nao seja Anulada
                Dim WSTurma As New WSTurma
                Dim WSAno As New WSAno
                Dim IDCiclo As Integer = 0
                ' Maps the course's Niveis text to a cycle: "1" to the EFA3 cycle, "1 2" or "2" to
                ' EFA45, "2 3" or "3" to EFA67, and "4" to EFA89. Any other text leaves IDCiclo at
                ' 0, and so does "" when the column is missing or null, since that is the default
                ' given to dr.Try.
                Select Case dr.Try("Niveis", "")
                    Case "1"
                        IDCiclo = IDCicloEFA3
                    Case "1 2"
                        IDCiclo = IDCicloEFA45
                    Case "2"
                        IDCiclo = IDCicloEFA45
                    Case "2 3"
                        IDCiclo = IDCicloEFA67
                    Case "3"
                        IDCiclo = IDCicloEFA67
                    Case "4"
                        IDCiclo = IDCicloEFA89
                End Select

                ' Every EFA row uses the same year, so the first row creates "EFA" remotely if
                ' needed and later rows find it in the refreshed cache.
                WSAno = DaAnoSige(ws, AnosSige, "EFA")
                Dim ident As IdentAluno = Nothing
                Dim pIDAluno As Integer = dr("IDAluno")
                ' An IDAluno of 0 is never looked up, so such rows are skipped like unmatched
                ' ones.
                If (pIDAluno <> 0) Then ident = l.Find(Function(V) V.Pk_IdentAluno = pIDAluno)

                If ident IsNot Nothing Then

                    ' The local identity key (converted to text) and the process number are pushed
                    ' before the save, and any failure here is ignored.
                    SincronizaExternalID(ws, ident.Pk_IdentAluno, ident.NumeroProcesso)
                    Dim NomeTurma = ""
                    If dr("Designacao") IsNot DBNull.Value Then
                        NomeTurma = dr("Designacao")
                    End If
                    Dim NomeTurmaSige As String = ""
                    ' Prefix rule. NomeEscolaTurma "ESA" with Designacao "10A" gives "ESA 10A",
                    ' while a blank or all-space prefix gives just "10A". This composed name is
                    ' what DaTurmaSige matches and stores.
                    If Trim(NomeEscolaTurma) = "" Then
                        NomeTurmaSige = NomeTurma
                    Else
                        NomeTurmaSige = NomeEscolaTurma & " " & NomeTurma
                    End If
                    ''temos de seleccionar as Turmas
                    If NomeTurma <> "" Then
                        ' With an empty Designacao, no class is resolved and WSTurma stays a new
                        ' empty object. Its default ID is still sent to UtilizadorAdicionarTurma
                        ' below.
                        WSTurma = DaTurmaSige(ws, TurmasSige, WSAno, NomeTurmaSige, IDCiclo, reg, IDTurma)
                    End If
                    Dim Ok As Boolean = True


                    Dim Processo As Integer = ident.NumeroProcesso

                    ' The EFA export does not read exit permissions from the enrolment; every free
                    ' exit, last-period exit and lunch exit flag is set to True.
                    Dim u As New WSUtilizador
                    u.ExternalID = ident.Pk_IdentAluno
                    If ident.NascimentoHasValue Then u.DataNascimento = ident.Nascimento
                    u.Nome = ident.Nome
                    u.Processo = Processo
                    If ident.NFiscalHasValue Then u.NContribuinte = ident.NFiscal
                    ' Only the exact value "M" maps to True; any other value, including empty,
                    ' maps to False.
                    If ident.Sexo = "M" Then
                        u.Sexo = True
                    Else
                        u.Sexo = False
                    End If
                    ' Only CR+LF pairs become spaces; a lone LF or CR stays in the address.
                    u.Morada = Replace(ident.Residencia, vbCrLf, " ")
                    u.SaidaLivre = True
                    u.SaidaUltimoTempo = True

                    u.PodeSairHoraAlmocoDom = True
                    u.PodeSairHoraAlmocoQua = True
                    u.PodeSairHoraAlmocoQui = True
                    u.PodeSairHoraAlmocoSab = True
                    u.PodeSairHoraAlmocoSeg = True
                    u.PodeSairHoraAlmocoSex = True
                    u.PodeSairHoraAlmocoTer = True

                    Dim IDUtilizador As ResultOfInt64
                    ' The result carries Ok, Value (the remote user ID) and Message. Each
                    ' follow-up call depends on Value, so they run only when Ok is True.
                    IDUtilizador = ws.SalvarUtilzador2(u)
                    If IDUtilizador.Ok Then

                        ws.AddGroupToUser(IDUtilizador.Value, IDGrupoAluno)
                        total = total + 1
                        Dim IDEscalao As Integer = EquivEscaloesSIGE3.PK_EscalaoSIGENormal
                        ' SetEscalao is skipped when either the configured normal escalão or the
                        ' returned user ID is 0. The class is still added either way.
                        If IDEscalao <> 0 And IDUtilizador.Value <> 0 Then
                            ws.SetEscalao(IDUtilizador.Value, IDEscalao)
                        End If
                        ws.UtilizadorAdicionarTurma(IDUtilizador.Value, WSTurma.ID)
                    Else 'se ocorrer uma excecao retorna o resultado com a excecao, assim nao fica em erro
                        ' Users saved in earlier iterations stay in the service; total counts only
                        ' those.
                        Return Tuple.Create(total, IDUtilizador.Message)
                    End If


                End If
            Next
            ' An empty message means every matched row was saved. A class with no matching
            ' identities returns (0, "").
            Return Tuple.Create(total, "")
        End Function

#End Region

#Region "Exportação geral (todos níveis de ensino)"

        ''' <summary>
        ''' Exports the enrolments of one local class at any teaching level. Each row's level
        ''' (IDNivel) and year (IDAno) choose the remote year name and cycle. Exit permissions come
        ''' from the enrolment, and the escalão comes either from the pupil's SASE value or from
        ''' what the service already holds. Like the EFA export, it returns the count saved, or
        ''' stops at the first failed save with the service's message.
        ''' </summary>
        Public Function CreateUsers_PelaTurma(
                                              url As String _
                                              , NomeEscolaTurma As String _
                                              , IDTurma As Integer _
                                              , ExportarEscaloesSase As Boolean _
                                              , IdEscola As Integer _
                                              , AnoLectivo As Integer _
                                              , DTOEquivEsc As DTOConfigEscalaoSIGE3 _
                                              , exportarAutorizacaoSaida As Boolean _
                                              , AtualizarFoto As Boolean _
                                              , PBar As MilaLia.Core.Shared.ProgressReporter _
                                              ) As Tuple(Of Integer, String) Implements ISige3Service.CreateUsers_PelaTurma

            Dim ws As New SIGE3WebService
            ws.Url = url
            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(url)
            Dim ClienteEstaEmExperiencia As Boolean = False
            ' ClienteEstaEmExperiencia becomes True only if looking up external ID "1" returns
            ' without throwing; any exception leaves it False. The flag is used below, together
            ' with ExportarEscaloesSase, to decide whether to copy the current remote escalão.
            Try ' com serial em Experiencia da Menos Erro
                Dim WSUtilizador As WSUtilizador = ws.GetUtilizadorByExternalID("1")
                ClienteEstaEmExperiencia = True
            Catch ex As Exception
            End Try

            ''Vamos ver o Ciclo
            Dim IDCicloPre As Integer
            Dim IDCicloBasico1 As Integer
            Dim IDCicloBasico2 As Integer
            Dim IDCicloBasico3 As Integer
            Dim IDCicloProfissional1 As Integer
            Dim Ciclos() As WSCiclo = ws.GetAllCiclo()

            ' Same cycle lists as the EFA export, each resolved to the first matching service
            ' cycle or 0.
            IDCicloPre = GetCicloSige(Ciclos, {1, 101}.ToList)
            IDCicloBasico1 = GetCicloSige(Ciclos, {2, 102, 201}.ToList)
            IDCicloBasico2 = GetCicloSige(Ciclos, {3, 103, 301}.ToList)
            IDCicloBasico3 = GetCicloSige(Ciclos, {4, 104, 401}.ToList)
            IDCicloProfissional1 = GetCicloSige(Ciclos, {5, 105, 501}.ToList)

            Dim Grupos As New List(Of WSUtilizadorGrupo)
            Dim IDGrupoAluno As Integer = 1
            For Each G As WSUtilizadorGrupo In ws.GetAllGrupo()
                If G.Tipo = UtilizadorGrupoTipos.aluno Then
                    IDGrupoAluno = CInt(G.ID)
                    Grupos.Add(G)
                    Exit For
                End If
            Next

            ' Identities of every enrolment in the class whatever its situation. The query below
            ' filters by situation, so this list only decides which of the query's rows have a
            ' pupil record.
            Dim l As List(Of IdentAluno) = DaListaIdentificacoes(IDTurma)
            Dim total As Integer = 0


            'Exportar as matriculas
            Dim s As SqlQuery = DALENSINOBASICO.DB.Select(
                          New Aggregate(DALENSINOBASICO.Matricula.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.EscalaoAseColumn, "EscalaoSASE", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.AutorizaSairAlmocoColumn, "AutorizaAlmoco", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.AutorizaSairLivreColumn, "AutorizaLivre", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.AutorizaSairTempoColumn, "AutorizaUltimoTempo", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Curso.Fk_NivelEnsinoColumn, "IDNivel", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.AnoLectivoColumn, AggregateFunction.GroupBy)
                     ).From(DALENSINOBASICO.Turma.Schema) _
                     .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                     .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                     .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                     .InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn) _
                     .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
                     .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 4, 6, 7, 8, 9)

            ' All selected columns are grouped, which makes the rows distinct. A pupil produces
            ' more than one row only when the joins through OfertaCurricular, MatrizCurricular and
            ' Curso give different values, such as two IDNivel values. Each such row saves the
            ' user again.
            Dim dtMatriculas As Data.DataSet = s.ExecuteDataSet


            ''Metodo Que Devolve o sRegimeEnsino   3-Profisional 4-Normal 5-Ensino Recorrente
            Dim reg As New WSRegimeEnsino
            reg = DaRegimeTurmaNormal(url)


            For Each drL As Data.DataRow In dtMatriculas.Tables(0).Rows 'Matricula

                ''Aqui temos o aluno nao me parece folha que esteja Matriculado na Turma e nao seja Anulada
                Dim WSTurma As New WSTurma
                Dim WSAno As New WSAno
                ' Starts at the literal 3, not a resolved cycle. Levels 6 to 13 and 18 to 22 don't
                ' set a cycle, so classes for them are matched or created with cycle ID 3.
                Dim IDCiclo As Integer = 3
                ' Level-to-year table. Levels 3, 4 and 5 take the year from IDAno minus an offset:
                ' level 3 with IDAno 10 gives 10 - 9 = 1, so "6"; level 4 with IDAno 13 gives 2,
                ' so "9". An IDAno outside a level's cases, or an unknown level, leaves WSAno as
                ' an empty object with no ID.
                Select Case CInt(drL("IDNivel"))
                    Case 1
                        WSAno = DaAnoSige(ws, AnosSige, "PRE")
                        ''Ciclo
                        IDCiclo = IDCicloPre

                    Case 2
                        WSAno = DaAnoSige(ws, AnosSige, "1º CICLO") ' Problema no SIGE - 1 CICLO E 1º CICLO
                        IDCiclo = IDCicloBasico1
                    Case 3
                        Select Case CInt(drL("IDAno")) - 9
                            Case 0
                                WSAno = DaAnoSige(ws, AnosSige, "5")
                            Case 1
                                WSAno = DaAnoSige(ws, AnosSige, "6")
                        End Select
                        IDCiclo = IDCicloBasico2
                    Case 4
                        Select Case CInt(drL("IDAno")) - 11
                            Case 0
                                WSAno = DaAnoSige(ws, AnosSige, "7")
                            Case 1
                                WSAno = DaAnoSige(ws, AnosSige, "8")
                            Case 2
                                WSAno = DaAnoSige(ws, AnosSige, "9")
                        End Select
                        IDCiclo = IDCicloBasico3
                    Case 5
                        Select Case CInt(drL("IDAno")) - 14
                            Case 0
                                WSAno = DaAnoSige(ws, AnosSige, "10")
                            Case 1
                                WSAno = DaAnoSige(ws, AnosSige, "11")
                            Case 2
                                WSAno = DaAnoSige(ws, AnosSige, "12")
                        End Select
                        IDCiclo = IDCicloProfissional1
                    ' Levels 14 to 17 all go to year "9" in the third basic cycle, whatever the
                    ' IDAno.
                    Case 14, 15, 16, 17
                        WSAno = DaAnoSige(ws, AnosSige, "9")
                        IDCiclo = IDCicloBasico3
                    Case 6
                        WSAno = DaAnoSige(ws, AnosSige, "OP-I")
                    Case 7
                        WSAno = DaAnoSige(ws, AnosSige, "P-CIDSE")
                    Case 8
                        WSAno = DaAnoSige(ws, AnosSige, "P-CIDDOV")
                    Case 9
                        WSAno = DaAnoSige(ws, AnosSige, "P-CIDPP")
                    Case 10
                        WSAno = DaAnoSige(ws, AnosSige, "P-CIDOCUP")
                    Case 11
                        WSAno = DaAnoSige(ws, AnosSige, "OP-II")
                    Case 12
                        WSAno = DaAnoSige(ws, AnosSige, "OP-III")
                    Case 13
                        WSAno = DaAnoSige(ws, AnosSige, "OP-PROF")

                    Case 18
                        WSAno = DaAnoSige(ws, AnosSige, "PROFIJ N1")
                    Case 19
                        WSAno = DaAnoSige(ws, AnosSige, "PROFIJ N2 T2")
                    Case 20
                        WSAno = DaAnoSige(ws, AnosSige, "PROFIJ N2 T3")
                    Case 21
                        WSAno = DaAnoSige(ws, AnosSige, "PROFIJ N3")
                    Case 22
                        WSAno = DaAnoSige(ws, AnosSige, "CRECHE")
                    Case 23
                        ' EFA - USAMOS O 10º 
                        WSAno = DaAnoSige(ws, AnosSige, "10")
                        IDCiclo = IDCicloProfissional1
                    Case 24, 25
                        ' Cursos CEF
                        WSAno = DaAnoSige(ws, AnosSige, "11")
                        IDCiclo = IDCicloProfissional1
                End Select
                Dim ident As IdentAluno = Nothing
                Dim pIDAluno As Integer = drL("IDAluno")
                If (pIDAluno <> 0) Then ident = l.Find(Function(V) V.Pk_IdentAluno = pIDAluno)

                If ident IsNot Nothing Then

                    ' The local key as text (1234 becomes "1234"). It is used for the key sync, as
                    ' the saved user's ExternalID, and for reading the current remote user below.
                    Dim ExternalID As String = ident.Pk_IdentAluno
                    SincronizaExternalID(ws, ExternalID, ident.NumeroProcesso)
                    Dim NomeTurma = ""
                    If drL("Designacao") IsNot DBNull.Value Then
                        NomeTurma = drL("Designacao")
                    End If
                    Dim NomeTurmaSige As String = ""
                    If Trim(NomeEscolaTurma) = "" Then
                        NomeTurmaSige = NomeTurma
                    Else
                        NomeTurmaSige = NomeEscolaTurma & " " & NomeTurma
                    End If
                    ''temos de seleccionar as Turmas
                    If NomeTurma <> "" Then
                        WSTurma = DaTurmaSige(ws, TurmasSige, WSAno, NomeTurmaSige, IDCiclo, reg, IDTurma)
                    End If
                    If True Then

                        ''Criamos o User
                        Dim Ok As Boolean = True
                        Dim Processo As Integer = ident.NumeroProcesso

                        Dim u As New WSUtilizador
                        If ident.NascimentoHasValue Then u.DataNascimento = ident.Nascimento
                        u.Nome = ident.Nome
                        u.Processo = Processo
                        If ident.NFiscalHasValue Then u.NContribuinte = ident.NFiscal
                        If ident.Sexo = "M" Then
                            u.Sexo = True
                        Else
                            u.Sexo = False
                        End If
                        u.Morada = Replace(ident.Residencia, vbCrLf, " ")
                        ' Each permission is copied only when the enrolment value is not null; a
                        ' null leaves the WSUtilizador default. The lunch permission is applied to
                        ' all seven weekdays alike.
                        If Not drL("AutorizaLivre") Is DBNull.Value Then
                            u.SaidaLivre = drL("AutorizaLivre")
                        End If
                        If Not drL("AutorizaUltimoTempo") Is DBNull.Value Then
                            u.SaidaUltimoTempo = drL("AutorizaUltimoTempo")
                        End If

                        If Not drL("AutorizaAlmoco") Is DBNull.Value Then
                            u.PodeSairHoraAlmocoDom = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoQua = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoQui = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoSab = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoSeg = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoSex = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoTer = drL("AutorizaAlmoco")
                        End If

                        u.ExternalID = ExternalID
                        Dim IDEscalao As Integer = 0
                        ' When SASE escalões are not exported and the trial flag is set, the
                        ' pupil's current remote escalão is read before saving. It is then applied
                        ' again with SetEscalao afterwards, so the export keeps the escalão the
                        ' service already had.
                        If ExportarEscaloesSase = False And ClienteEstaEmExperiencia = True Then
                            ' Atualiza os Escaloes na tabela Utilizadores
                            ' Os clientes em Experiencia nao podem acertar com essa tabela
                            ' Para nao darem opsoes em modo experiencia
                            Dim WSUtilizador As WSUtilizador = ws.GetUtilizadorByExternalID(ExternalID)
                            If WSUtilizador IsNot Nothing Then
                                IDEscalao = CInt(WSUtilizador.Escalao.ID)
                            End If
                        End If
                        Dim IDUtilizador As ResultOfInt64
                        IDUtilizador = ws.SalvarUtilzador2(u)
                        If IDUtilizador.Ok Then 'se ocorrer uma excecao ws.salvarUtilizador retorna o resultado com a excecao, assim o condição pode validar o retorno

                            ws.AddGroupToUser(IDUtilizador.Value, IDGrupoAluno)
                            total = total + 1
                            ' SASE export. A null value leaves IDEscalao as it was, a blank value
                            ' takes the configured normal escalão, and any other value is resolved
                            ' by DaEscalaoSige through the equivalence table and the cached
                            ' escalões.
                            If ExportarEscaloesSase Then
                                If Not drL("EscalaoSASE") Is DBNull.Value Then
                                    If Trim(DataRows.Try(Of String)(drL, "EscalaoSASE", "")) = "" Then
                                        IDEscalao = DTOEquivEsc.PK_EscalaoSIGENormal
                                    Else
                                        IDEscalao = CInt(DaEscalaoSige(url, DataRows.Try(Of String)(drL, "EscalaoSASE", ""), DTOEquivEsc).ID)
                                    End If
                                End If
                            End If
                            ' Any remaining 0, including an empty WSEscalao returned by
                            ' DaEscalaoSige, falls back to the configured normal escalão. If that
                            ' is also 0, no escalão is set.
                            If IDEscalao = 0 Then
                                IDEscalao = DTOEquivEsc.PK_EscalaoSIGENormal
                            End If
                            If IDEscalao <> 0 And IDUtilizador.Value <> 0 Then
                                ws.SetEscalao(IDUtilizador.Value, IDEscalao)
                            End If
                            ' The class is added even when no class was resolved, in which case
                            ' the empty WSTurma's default ID is sent.
                            ws.UtilizadorAdicionarTurma(IDUtilizador.Value, WSTurma.ID)
                        Else 'se este metodo ws.salvarUtilizador retornar o resultado com a excecao, ocorreu uma excecao, então retornamos uma tupla com um ok = false, a mensagem de erro
                            Return Tuple.Create(total, IDUtilizador.Message)
                        End If

                    End If
                End If
            Next
            Return Tuple.Create(total, "")
        End Function

        ''' <summary>
        ''' Exports one enrolment by its ID. The class comes from the enrolment, and the name prefix
        ''' comes from the school abbreviations keyed by the class's school. The first item of the
        ''' returned tuple is the remote ID of the last user saved, not a count, and stays 0 when
        ''' nothing was saved. Escalão handling always uses the SASE value with the normal fallback.
        ''' </summary>
        Public Function CreateUser(url As String, IDMatricula As Integer, IDEscola As Integer, AnoLectivo As Integer, DTOEquivEsc As DTOConfigEscalaoSIGE3, exportarAutorizacaoSaida As Boolean, ExportarEscaloesSase As Boolean, AtualizaFoto As Boolean, PBar As MilaLia.Core.Shared.ProgressReporter) As Tuple(Of Integer, String) Implements ISige3Service.CreateUser
            Dim log As New TalroZo.EnsinoBasico.LogService("", "")
            Dim AcronimoEscola As String = ""
            Dim Turma As InovarDal.DALENSINOBASICO.Turma
            Dim Abreviaturas As Dictionary(Of Integer, String)

            Dim ws As New SIGE3WebService
            ws.Url = url
            ''Vamos ver o Ciclo
            Dim IDCicloPre As Integer
            Dim IDCicloBasico1 As Integer
            Dim IDCicloBasico2 As Integer
            Dim IDCicloBasico3 As Integer
            Dim IDCicloProfissional1 As Integer
            Dim Ciclos() As WSCiclo = ws.GetAllCiclo()

            IDCicloPre = GetCicloSige(Ciclos, {1, 101}.ToList)
            IDCicloBasico1 = GetCicloSige(Ciclos, {2, 102, 201}.ToList)
            IDCicloBasico2 = GetCicloSige(Ciclos, {3, 103, 301}.ToList)
            IDCicloBasico3 = GetCicloSige(Ciclos, {4, 104, 401}.ToList)
            IDCicloProfissional1 = GetCicloSige(Ciclos, {5, 105, 501}.ToList)


            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(url)

            ' Loads the enrolment and then its class; the class supplies the year for the
            ' abbreviations, the school key and the local class ID used as ExternalID.
            Dim Matricula As New DALENSINOBASICO.Matricula(IDMatricula)
            Turma = New DALENSINOBASICO.Turma(Matricula.Fk_Turma)
            Abreviaturas = log.DaListaAbreviaturasEscolaSIGE(IDEscola, Turma.AnoLectivo)
            ' When the class's school has no abbreviation, AcronimoEscola stays empty and the
            ' remote class name is the bare designation.
            If Abreviaturas.ContainsKey(Turma.Fk_Escola) Then
                AcronimoEscola = Abreviaturas(Turma.Fk_Escola)
            End If


            ' Identities of all enrolments in the enrolment's class; the pupil of IDMatricula is
            ' found here by key.
            Dim l As List(Of IdentAluno) = DaListaIdentificacoes(Turma.Pk_Turma)
            Dim total As Integer = 0


            'Exportar as matriculas
            Dim dtMatriculas As Data.DataSet = DALENSINOBASICO.DB.Select(
                          New Aggregate(DALENSINOBASICO.Matricula.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.EscalaoAseColumn, "EscalaoSASE", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.AutorizaSairAlmocoColumn, "AutorizaAlmoco", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.AutorizaSairLivreColumn, "AutorizaLivre", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.AutorizaSairTempoColumn, "AutorizaUltimoTempo", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Curso.Fk_NivelEnsinoColumn, "IDNivel", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.AnoLectivoColumn, AggregateFunction.GroupBy)
                     ).From(DALENSINOBASICO.Turma.Schema) _
                     .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                     .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                     .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                     .InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn) _
                     .Where(
                     DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet

            ''Metodo Que Devolve o sRegimeEnsino   3-Profisional 4-Normal 5-Ensino Recorrente
            Dim reg As New WSRegimeEnsino
            ' Same regime choice as the other exports. The enrolment query above filters only by
            ' Pk_Matricula, with no situation filter, so an enrolment in any situation is
            ' exported.
            reg = DaRegimeTurmaNormal(url)


            Dim Grupos As New List(Of WSUtilizadorGrupo)
            Dim IDGrupoAluno As Integer = 1
            For Each G As WSUtilizadorGrupo In ws.GetAllGrupo()
                If G.Tipo = UtilizadorGrupoTipos.aluno Then
                    IDGrupoAluno = CInt(G.ID)
                    Grupos.Add(G)
                    Exit For
                End If
            Next


            ' Usually one row, but more when the joins give distinct level values for the same
            ' enrolment. In that case the user is saved once per row.
            For Each drL As Data.DataRow In dtMatriculas.Tables(0).Rows 'Matricula

                ''Aqui temos o aluno nao me parece folha que esteja Matriculado na Turma e nao seja Anulada
                Dim WSTurma As New WSTurma
                Dim WSAno As New WSAno
                Dim IDCiclo As Integer = 3
                ' This level-to-year table is a separate copy of the one in CreateUsers_PelaTurma,
                ' so a change to either does not reach the other.
                Select Case CInt(drL("IDNivel"))
                    Case 1
                        WSAno = DaAnoSige(ws, AnosSige, "PRE")
                        ''Ciclo
                        IDCiclo = IDCicloPre

                    Case 2
                        WSAno = DaAnoSige(ws, AnosSige, "1º CICLO") ' Problema no SIGE - 1 CICLO E 1º CICLO
                        IDCiclo = IDCicloBasico1
                    Case 3
                        Select Case CInt(drL("IDAno")) - 9
                            Case 0
                                WSAno = DaAnoSige(ws, AnosSige, "5")
                            Case 1
                                WSAno = DaAnoSige(ws, AnosSige, "6")
                        End Select
                        IDCiclo = IDCicloBasico2
                    Case 4
                        Select Case CInt(drL("IDAno")) - 11
                            Case 0
                                WSAno = DaAnoSige(ws, AnosSige, "7")
                            Case 1
                                WSAno = DaAnoSige(ws, AnosSige, "8")
                            Case 2
                                WSAno = DaAnoSige(ws, AnosSige, "9")
                        End Select
                        IDCiclo = IDCicloBasico3
                    Case 5
                        Select Case CInt(drL("IDAno")) - 14
                            Case 0
                                WSAno = DaAnoSige(ws, AnosSige, "10")
                            Case 1
                                WSAno = DaAnoSige(ws, AnosSige, "11")
                            Case 2
                                WSAno = DaAnoSige(ws, AnosSige, "12")
                        End Select
                        IDCiclo = IDCicloProfissional1
                    Case 14, 15, 16, 17
                        WSAno = DaAnoSige(ws, AnosSige, "9")
                        IDCiclo = IDCicloBasico3
                    Case 6
                        WSAno = DaAnoSige(ws, AnosSige, "OP-I")
                    Case 7
                        WSAno = DaAnoSige(ws, AnosSige, "P-CIDSE")
                    Case 8
                        WSAno = DaAnoSige(ws, AnosSige, "P-CIDDOV")
                    Case 9
                        WSAno = DaAnoSige(ws, AnosSige, "P-CIDPP")
                    Case 10
                        WSAno = DaAnoSige(ws, AnosSige, "P-CIDOCUP")
                    Case 11
                        WSAno = DaAnoSige(ws, AnosSige, "OP-II")
                    Case 12
                        WSAno = DaAnoSige(ws, AnosSige, "OP-III")
                    Case 13
                        WSAno = DaAnoSige(ws, AnosSige, "OP-PROF")
                    Case 18
                        WSAno = DaAnoSige(ws, AnosSige, "PROFIJ N1")
                    Case 19
                        WSAno = DaAnoSige(ws, AnosSige, "PROFIJ N2 T2")
                    Case 20
                        WSAno = DaAnoSige(ws, AnosSige, "PROFIJ N2 T3")
                    Case 21
                        WSAno = DaAnoSige(ws, AnosSige, "PROFIJ N3")
                    Case 22
                        WSAno = DaAnoSige(ws, AnosSige, "CRECHE")
                    Case 23
                        ' CEF-EFA - USAMOS O 10º
                        WSAno = DaAnoSige(ws, AnosSige, "10")
                        IDCiclo = IDCicloProfissional1
                    Case 24, 25
                        ' 24-CEF-CURSO PROFISSIONAL / 25-PROFIC
                        WSAno = DaAnoSige(ws, AnosSige, "11")
                        IDCiclo = IDCicloProfissional1
                End Select
                Dim ident As IdentAluno = Nothing
                Dim pIDAluno As Integer = drL("IDAluno")
                If (pIDAluno <> 0) Then ident = l.Find(Function(V) V.Pk_IdentAluno = pIDAluno)

                If ident IsNot Nothing Then
                    Dim ExternalID As String = ident.Pk_IdentAluno
                    SincronizaExternalID(ws, ExternalID, ident.NumeroProcesso)
                    Dim NomeTurma = ""
                    If drL("Designacao") IsNot DBNull.Value Then
                        NomeTurma = drL("Designacao")
                    End If
                    Dim NomeTurmaSige As String = ""
                    ' The prefix comes from the school abbreviation found above instead of a
                    ' caller-supplied name.
                    If Trim(AcronimoEscola) = "" Then
                        NomeTurmaSige = NomeTurma
                    Else
                        NomeTurmaSige = AcronimoEscola & " " & NomeTurma
                    End If
                    ''temos de seleccionar as Turmas
                    If NomeTurma <> "" Then
                        ' The local class key is passed as the ExternalID to match or store for
                        ' the remote class.
                        WSTurma = DaTurmaSige(ws, TurmasSige, WSAno, NomeTurmaSige, IDCiclo, reg, Turma.Pk_Turma)
                    End If
                    If True Then

                        ''Criamos o User
                        Dim Ok As Boolean = True
                        Dim Processo As Integer = ident.NumeroProcesso

                        Dim u As New WSUtilizador
                        If ident.NascimentoHasValue Then u.DataNascimento = ident.Nascimento
                        u.Nome = ident.Nome
                        u.Processo = Processo
                        If ident.NFiscalHasValue Then u.NContribuinte = ident.NFiscal
                        If ident.Sexo = "M" Then
                            u.Sexo = True
                        Else
                            u.Sexo = False
                        End If
                        u.Morada = Replace(ident.Residencia, vbCrLf, " ")
                        If Not drL("AutorizaLivre") Is DBNull.Value Then
                            u.SaidaLivre = drL("AutorizaLivre")
                        End If
                        If Not drL("AutorizaUltimoTempo") Is DBNull.Value Then
                            u.SaidaUltimoTempo = drL("AutorizaUltimoTempo")
                        End If

                        If Not drL("AutorizaAlmoco") Is DBNull.Value Then
                            u.PodeSairHoraAlmocoDom = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoQua = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoQui = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoSab = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoSeg = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoSex = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoTer = drL("AutorizaAlmoco")
                        End If
                        u.ExternalID = ExternalID
                        Dim IDUtilizador As ResultOfInt64
                        IDUtilizador = ws.SalvarUtilzador2(u)
                        If IDUtilizador.Ok Then 'se ocorrer uma excecao ws.salvarUtilizador retorna o resultado com a excecao, assim o condição pode validar o retorno

                            ws.AddGroupToUser(IDUtilizador.Value, IDGrupoAluno)
                            ' The return value carries the saved user's ID. For example, a saved
                            ' ID of 5120 makes the method return (5120, "") if this is the only
                            ' row. CInt throws an OverflowException for IDs above
                            ' Integer.MaxValue.
                            total = CInt(IDUtilizador.Value)

                            Dim IDEscalao As Integer = 0
                            ' In this method the SASE value is always exported: null leaves 0,
                            ' blank gives the normal escalão, and other values are resolved by
                            ' DaEscalaoSige.
                            If Not drL("EscalaoSASE") Is DBNull.Value Then
                                If Trim(DataRows.Try(Of String)(drL, "EscalaoSASE", "")) = "" Then
                                    IDEscalao = DTOEquivEsc.PK_EscalaoSIGENormal
                                Else
                                    IDEscalao = CInt(DaEscalaoSige(url, DataRows.Try(Of String)(drL, "EscalaoSASE", ""), DTOEquivEsc).ID)
                                End If
                            End If
                            If IDEscalao = 0 Then
                                IDEscalao = DTOEquivEsc.PK_EscalaoSIGENormal
                            End If
                            If IDEscalao <> 0 And IDUtilizador.Value <> 0 Then
                                ws.SetEscalao(IDUtilizador.Value, IDEscalao)
                            End If
                            ws.UtilizadorAdicionarTurma(IDUtilizador.Value, WSTurma.ID)
                        Else 'se este metodo ws.salvarUtilizador retornar o resultado com a excecao, ocorreu uma excecao, então retornamos uma tupla com um ok = false, a mensagem de erro
                            Return Tuple.Create(total, IDUtilizador.Message)
                        End If


                    End If
                End If
            Next

            ' When the pupil of the enrolment has no identity record, no user is saved and the
            ' first item stays 0.
            Return Tuple.Create(total, "")
        End Function
#End Region
        ''' <summary>
        ''' Opens its own client on url and returns the boolean from PassarTodasParaSemTurma.
        ''' Exceptions from the call are not caught here.
        ''' </summary>
        Public Function ColocaAlunosSemTurma(ByVal url As String) As Boolean
            Dim ws As New SIGE3WebService
            ws.Url = url
            Dim ResultadoDelete As Boolean
            ResultadoDelete = ws.PassarTodasParaSemTurma
            If ResultadoDelete Then
                ''retorna true se a eliminação for bem sucedida, ou seja passar todas as turmas para nenhuma
                Return True
            Else

                Return False
            End If


        End Function

        ''' <summary>
        ''' Setting the Url and fetching all years sits inside the Try, so any failure of either,
        ''' such as a malformed url or an unreachable service, gives False.
        ''' </summary>
        Public Function VerificaLigacaoWebServiceSigeOK(url As String) As Boolean
            Dim ws As New SIGE3WebService
            Try
                ws.Url = url
                ws.GetAllAno()
                Return True
            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' The same two calls through a client the caller has opened (the operations are the same in
        ''' both versions of the service).
        ''' </summary>
        Public Function ColocaAlunosSemTurma(ByVal ws As Sige3ws36.SIGE3WebServiceSoap) As Boolean Implements ISige3Service.ColocaAlunosSemTurma
            Return ws.PassarTodasParaSemTurma
        End Function

        ''' <summary>
        ''' The same check on a client the caller supplies; no Url is set here, so the caller's
        ''' client must already point at the service.
        ''' </summary>
        Public Function VerificaLigacaoWebServiceSigeOK(ws As Sige3ws36.SIGE3WebServiceSoap) As Boolean Implements ISige3Service.VerificaLigacaoWebServiceSigeOK
            Try
                ws.GetAllAno()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' This version of the service takes no parents' data (only the 3.36 one does).
        ''' </summary>
        Public Function UpdateFiliacaoSige(url As String, IDTurma As Integer, TurmaRegular As Boolean, TurmaProfissional As Boolean) As List(Of String) Implements ISige3Service.UpdateFiliacaoSige
            ' Makes no service call; it returns a fixed two-item list, the message followed by an
            ' empty string.
            Return {"A versão do SIGE3 não permite exportar a filiação", ""}.ToList
        End Function

        ''' <summary>
        ''' Returns the first regime whose trimmed, uppercased name is "NORMAL". Otherwise it
        ''' returns the first regime of a second GetAllRegimeEnsino call, or a new empty
        ''' WSRegimeEnsino when the service lists none.
        ''' </summary>
        Private Function DaRegimeTurmaNormal(url As String) As WSRegimeEnsino
            Dim ws As New SIGE3WebService
            ws.Url = url
            Dim reg As New WSRegimeEnsino
            For Each S In ws.GetAllRegimeEnsino
                ''se devolver o 3-Profissional 4-Normal 5-Ensino Recorrente
                If UCase(Trim(S.Nome)) = "NORMAL" Then Return S
            Next
            For Each S In ws.GetAllRegimeEnsino
                Return S
            Next

            Return reg

        End Function

        ''' <summary>
        ''' Resolves a local escalão text to a cached SIGE3 escalão in this order: a configured
        ''' equivalence, the A/B/C/POPH names with the word "Escalão" removed, the normal escalão,
        ''' an exact full name, and finally the configured normal ID. If nothing matches, it returns
        ''' a new empty WSEscalao. With no configuration (Nothing, as the Profij export passes),
        ''' IDEscalaoNormal stays 0.
        ''' </summary>
        Private Function DaEscalaoSige(url As String, Escalao As String, EquivEscaloesSIGE3 As DTOConfigEscalaoSIGE3) As WSEscalao
            Dim ws As New SIGE3WebService
            ws.Url = url
            Dim Esc As New WSEscalao
            Dim IDEscalaoNormal As Integer = 0
            If Not EquivEscaloesSIGE3 Is Nothing Then
                For Each e In EquivEscaloesSIGE3.Lista_Escaloes
                    ' Equivalence names match case-sensitively. An entry whose PK_EscalaoSIGE is
                    ' not among the cached escalões, such as the -1 placeholder built by
                    ' DaEquivalenciaEscaloesSIGE3, doesn't end the search; the lookup continues to
                    ' later entries and then to the name rules.
                    If e.Nome_EscalaoInovar = Escalao Then
                        For Each nss In EscaloesSige
                            If nss.ID = e.PK_EscalaoSIGE Then
                                Return nss
                            End If
                        Next
                    End If
                Next
                IDEscalaoNormal = EquivEscaloesSIGE3.PK_EscalaoSIGENormal
            End If

            Dim nome = ""
            Select Case UCase(Trim(Escalao))
                ' For these inputs, each cached name has "Escalão" and "Escalao" removed and is
                ' trimmed before a case-insensitive comparison. For example, the cached "Escalão
                ' A" becomes "A" and matches an input of " a ".
                Case "A", "B", "C", "POPHA", "POPHB", "POPH A", "POPH B"
                    For Each s In EscaloesSige
                        nome = Trim(Replace(Replace(s.Nome, "Escalão", ""), "Escalao", ""))
                        If UCase(nome) = UCase(Trim(Escalao)) Then
                            Return s
                        End If
                    Next
                ' Any other input returns a cached escalão whose stripped name is NORMAL,
                ' ORDINÁRIO or ORDINARIO, but only if its ID equals the configured normal ID. With
                ' no configuration, only an escalão with ID 0 could match.
                Case Else

                    '' procurar o escalao que seja Normal e que esteja associado ao mesmo IDEscalao do Escalao-Normal (esta fora do primeiro For)
                    For Each s In EscaloesSige
                        'Escalao
                        nome = Trim(Replace(Replace(s.Nome, "Escalão", ""), "Escalao", ""))
                        If (UCase(nome) = "NORMAL" Or UCase(nome) = "ORDINÁRIO" Or UCase(nome) = "ORDINARIO") And s.ID = IDEscalaoNormal Then
                            Return s
                        End If
                    Next
            End Select
            ' Fallback on the full cached name compared case-insensitively, without stripping, so
            ' "Escalão Especial" in the data matches input "ESCALÃO ESPECIAL".
            For Each s In EscaloesSige
                If UCase(s.Nome) = UCase(Escalao) Then
                    Return s
                End If
            Next
            ' Last resort before the empty object: the escalão whose ID is the configured normal
            ' ID, whatever its name.
            For Each s In EscaloesSige
                If s.ID = IDEscalaoNormal Then
                    Return s
                End If
            Next
            ' Callers take CInt of this object's ID, which keeps its default;
            ' CreateUsers_PelaTurma and CreateUser then replace a 0 with the normal escalão.
            Return Esc
        End Function

        ''' <summary>
        ''' Collects the pupil key of every enrolment in the class, in any situation, and loads the
        ''' matching IdentAluno records ordered by name. Several enrolments of the same pupil
        ''' collapse to one key because of the group by.
        ''' </summary>
        Private Function DaListaIdentificacoes(IDTurma As Integer) As List(Of IdentAluno)
            Dim LID As New List(Of Integer)

            For Each drL As DataRow In DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy)).From(DALENSINOBASICO.Matricula.Schema).Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet.Tables(0).Rows  'Matricula
                LID.Add(drL("IDAluno"))
            Next
            Dim alunos As IdentAlunoCollection = DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(LID).OrderAsc(IdentAluno.Columns.Nome).ExecuteAsCollection(Of IdentAlunoCollection)()
            Return alunos.GetList
        End Function

        ''' <summary>
        ''' The EFA counterpart. It loads the adult education enrolments of the class as a
        ''' collection, so a pupil with several enrolments adds the same key more than once before
        ''' the In query.
        ''' </summary>
        Private Function DaListaIdentificacoesEFA(IDTurma As Integer) As List(Of IdentAluno)
            Dim LID As New List(Of Integer)

            Dim matriculasEFA As DALEducacaoFormacaoAdultos.MatriculaCollection = New DALEducacaoFormacaoAdultos.MatriculaCollection().Where(DALEducacaoFormacaoAdultos.Matricula.Columns.Fk_Turma, IDTurma).Load()

            For Each mat As DALEducacaoFormacaoAdultos.Matricula In matriculasEFA
                LID.Add(mat.Fk_Aluno)
            Next
            Dim alunos As IdentAlunoCollection = DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(LID).OrderAsc(IdentAluno.Columns.Nome).ExecuteAsCollection(Of IdentAlunoCollection)()
            Return alunos.GetList
        End Function

#Region "Profij"
        ''' <summary>
        ''' Exports a Profij class. It differs from CreateUsers_PelaTurma in several ways: the cycle
        ''' lists have two IDs each, the level-to-year table is its own, and the enrolment query has
        ''' no situation filter. An escalão is set only for a non-blank SASE value, with no normal
        ''' fallback. The tuple's first item is a count, and the method stops at the first failed
        ''' save.
        ''' </summary>
        Public Function CreateUsers_PelaTurmaProfij(url As String, NomeEscolaTurma As String, IDTurma As Integer) As Tuple(Of Integer, String) Implements ISige3Service.CreateUsers_PelaTurmaProfij
            Dim ws As New SIGE3WebService
            ws.Url = url
            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(url)
            Dim IDCicloPre As Integer
            Dim IDCicloBasico1 As Integer
            Dim IDCicloBasico2 As Integer
            Dim IDCicloBasico3 As Integer
            Dim IDCicloProfissional1 As Integer
            Dim Ciclos() As WSCiclo = ws.GetAllCiclo()


            IDCicloPre = GetCicloSige(Ciclos, {1, 101}.ToList)
            ' With two-item lists, a service whose matching cycle ID is only the third value used
            ' elsewhere (such as 201) yields 0 here.
            IDCicloBasico1 = GetCicloSige(Ciclos, {2, 102}.ToList)
            IDCicloBasico2 = GetCicloSige(Ciclos, {3, 103}.ToList)
            IDCicloBasico3 = GetCicloSige(Ciclos, {4, 104}.ToList)
            IDCicloProfissional1 = GetCicloSige(Ciclos, {5, 105}.ToList)

            ' Same aluno group lookup as the other exports, defaulting to group 1 when the service
            ' has none of that type.
            Dim IDGrupoAluno As Integer = 1
            For Each G As WSUtilizadorGrupo In ws.GetAllGrupo()
                If G.Tipo = UtilizadorGrupoTipos.aluno Then
                    IDGrupoAluno = CInt(G.ID)
                    Exit For
                End If
            Next

            Dim l As List(Of IdentAluno) = DaListaIdentificacoes(IDTurma)
            Dim total As Integer = 0


            'Exportar as matriculas
            Dim dtMatriculas As Data.DataSet = DALENSINOBASICO.DB.Select(
                          New Aggregate(DALENSINOBASICO.Matricula.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.EscalaoAseColumn, "EscalaoSASE", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.AutorizaSairAlmocoColumn, "AutorizaAlmoco", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.AutorizaSairLivreColumn, "AutorizaLivre", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Matricula.AutorizaSairTempoColumn, "AutorizaUltimoTempo", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Curso.Fk_NivelEnsinoColumn, "IDNivel", AggregateFunction.GroupBy),
                          New Aggregate(DALENSINOBASICO.Turma.AnoLectivoColumn, AggregateFunction.GroupBy)
                     ).From(DALENSINOBASICO.Turma.Schema) _
                     .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                     .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                     .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                     .InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn) _
                     .Where(
                     DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet


            ''Metodo Que Devolve o sRegimeEnsino   3-Profisional 4-Normal 5-Ensino Recorrente
            Dim reg As New WSRegimeEnsino
            reg = DaRegimeTurmaNormal(url)


            For Each drL As Data.DataRow In dtMatriculas.Tables(0).Rows 'Matricula

                ''Aqui temos o aluno nao me parece folha que esteja Matriculado na Turma e nao seja Anulada
                Dim WSTurma As New WSTurma
                Dim WSAno As New WSAno
                Dim IDCiclo As Integer = 3
                ' The level offset is applied before the table. Example: IDNivel 21 with IDAno 37
                ' gives case 3, then 37 - 36 = 1, so year "11" in the professional cycle. A level
                ' outside 18 to 21 leaves an empty year and cycle ID 3.
                Select Case CInt(drL("IDNivel")) - 18 '18-EFA CRECHE/19-EFA 1AB/20-EFA 2ABC/21-EFA 3ABC
                    Case 0 '18-EFA CRECHE
                        Dim pID_Ano As Integer = drL("IDAno")
                        Select Case pID_Ano
                            ' Only IDAno 32 gets a year at this level; any other IDAno leaves
                            ' WSAno empty while the cycle is still set.
                            Case 32 'EFACRE3 - equivalente ao 6
                                WSAno = DaAnoSige(ws, AnosSige, "6")
                        End Select
                        IDCiclo = IDCicloBasico3
                    Case 1 '19-EFA 1AB
                        ' IDAno 33 gives "8" and 34 gives "9". IDAno 32, noted beside the case,
                        ' falls outside both cases and leaves the year empty.
                        Select Case CInt(drL("IDAno")) - 33 ' 1B - 34 / 1AB - 33 /1A - 32
                            Case 0
                                WSAno = DaAnoSige(ws, AnosSige, "8")
                            Case 1
                                WSAno = DaAnoSige(ws, AnosSige, "9")
                        End Select
                        IDCiclo = IDCicloBasico3
                    Case 2 '20-EFA 2ABC
                        Dim pID_Ano As Integer = drL("IDAno")
                        Select Case pID_Ano
                            Case 35 ' 2AB - 35
                                WSAno = DaAnoSige(ws, AnosSige, "9")
                        End Select
                        IDCiclo = IDCicloProfissional1
                    Case 3 '21-EFA 3ABC
                        Select Case CInt(drL("IDAno")) - 36
                            Case 0 ' 3C - 36
                                WSAno = DaAnoSige(ws, AnosSige, "10")
                            Case 1 ' 3B -37
                                WSAno = DaAnoSige(ws, AnosSige, "11")
                            Case 2 ' 3A - 38
                                WSAno = DaAnoSige(ws, AnosSige, "12")
                        End Select
                        IDCiclo = IDCicloProfissional1
                End Select
                Dim ident As IdentAluno = Nothing
                Dim pIDAluno As Integer = drL("IDAluno")
                If (pIDAluno <> 0) Then ident = l.Find(Function(V) V.Pk_IdentAluno = pIDAluno)

                If ident IsNot Nothing Then

                    SincronizaExternalID(ws, ident.Pk_IdentAluno, ident.NumeroProcesso)
                    Dim NomeTurma = ""
                    If drL("Designacao") IsNot DBNull.Value Then
                        NomeTurma = drL("Designacao")
                    End If
                    Dim NomeTurmaSige As String = ""
                    If Trim(NomeEscolaTurma) = "" Then
                        NomeTurmaSige = NomeTurma
                    Else
                        NomeTurmaSige = NomeEscolaTurma & " " & NomeTurma
                    End If

                    ''temos de seleccionar as Turmas
                    If NomeTurma <> "" Then
                        WSTurma = DaTurmaSige(ws, TurmasSige, WSAno, NomeTurmaSige, IDCiclo, reg, IDTurma)
                    End If
                    If True Then

                        ''Criamos o User
                        Dim Ok As Boolean = True
                        Dim Processo As Integer = ident.NumeroProcesso

                        Dim u As New WSUtilizador
                        If ident.NascimentoHasValue Then u.DataNascimento = ident.Nascimento
                        u.Nome = ident.Nome
                        u.Processo = Processo
                        If ident.NFiscalHasValue Then u.NContribuinte = ident.NFiscal
                        If ident.Sexo = "M" Then
                            u.Sexo = True
                        Else
                            u.Sexo = False
                        End If
                        u.Morada = Replace(ident.Residencia, vbCrLf, " ")
                        If Not drL("AutorizaLivre") Is DBNull.Value Then
                            u.SaidaLivre = drL("AutorizaLivre")
                        End If
                        If Not drL("AutorizaUltimoTempo") Is DBNull.Value Then
                            u.SaidaUltimoTempo = drL("AutorizaUltimoTempo")
                        End If

                        If Not drL("AutorizaAlmoco") Is DBNull.Value Then
                            u.PodeSairHoraAlmocoDom = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoQua = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoQui = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoSab = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoSeg = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoSex = drL("AutorizaAlmoco")
                            u.PodeSairHoraAlmocoTer = drL("AutorizaAlmoco")
                        End If
                        u.ExternalID = ident.Pk_IdentAluno
                        Dim IDUtilizador As ResultOfInt64
                        IDUtilizador = ws.SalvarUtilzador2(u)
                        If IDUtilizador.Ok Then 'se ocorrer uma excecao ws.salvarUtilizador retorna o resultado com a excecao, assim o condição pode validar o retorno
                            ' This uses the aluno group looked up above, as the other exports do.
                            ws.AddGroupToUser(IDUtilizador.Value, IDGrupoAluno)
                            total = total + 1

                            Dim IDEscalao As Integer = 0
                            If Not drL("EscalaoSASE") Is DBNull.Value Then
                                ' A null or blank SASE value leaves IDEscalao at 0, so no escalão
                                ' is set. DaEscalaoSige runs with no configuration, so its
                                ' normal-escalão rules can only match ID 0.
                                If Trim(DataRows.Try(Of String)(drL, "EscalaoSASE", "")) <> "" Then
                                    IDEscalao = CInt(DaEscalaoSige(url, DataRows.Try(Of String)(drL, "EscalaoSASE", ""), Nothing).ID)
                                End If
                            End If
                            If IDEscalao <> 0 And IDUtilizador.Value <> 0 Then
                                ws.SetEscalao(IDUtilizador.Value, IDEscalao)
                            End If
                            ws.UtilizadorAdicionarTurma(IDUtilizador.Value, WSTurma.ID)
                        Else 'se este metodo ws.salvarUtilizador retornar o resultado com a excecao, ocorreu uma excecao, então retornamos uma tupla com um ok = false, a mensagem de erro
                            Return Tuple.Create(total, IDUtilizador.Message)
                        End If

                    End If
                End If
            Next
            Return Tuple.Create(total, "")
        End Function
#End Region

#Region " Equivalência entre anos do Inovar e dos Escalões do Sige"

        ''' <summary>
        ''' Builds the escalão equivalence view for a school and year. It gathers the distinct
        ''' non-blank escalão values on enrolments in that year's classes, with no school filter in
        ''' that query, and reads the school's configuration row. Configured pairs are then added,
        ''' and each local value without a pair gets a placeholder. Example: enrolments use "A", "B"
        ''' and "C" and the configuration pairs "A" and "B"; the result holds those two pairs plus
        ''' ("C", ID -1, "--").
        ''' </summary>
        Public Function DaEquivalenciaEscaloesSIGE3(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As DTOConfigEscalaoSIGE3

            Dim lista As New List(Of DTOEquivaEscalaoSIGE3)
            Dim l_EscaloesInovar As New List(Of String)
            Dim l_EscaloesEquivInovar As New List(Of String)

            Dim IDEscalaoNormalSIGE3 As Integer = 0
            Dim PkConfig As Integer = 0
            Dim NomeEscalaoNormalSIGE3 As String = ""
            ' Alunos do ano lectivo com escalão associado
            For Each dr As DataRow In DALENSINOBASICO.DB.Select(New Aggregate(DALENSINOBASICO.Matricula.EscalaoAseColumn, "Escalao", AggregateFunction.GroupBy)).From(DALENSINOBASICO.Turma.Schema).InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0).Rows
                If dr("Escalao") Is DBNull.Value Then
                    Continue For
                ElseIf Trim(dr("Escalao")) = "" Then
                    Continue For
                Else
                    ' Values are compared as exact, case-sensitive strings, so "a" and "A" become
                    ' separate entries.
                    If Not l_EscaloesInovar.Contains(dr("Escalao")) Then
                        l_EscaloesInovar.Add(dr("Escalao"))
                    End If
                End If
            Next
            ' Equivalencias Escaloes SIGE3 / Escaloes INOVAR
            For Each dr As DataRow In DALIDENT.DB.Select(
            DALIDENT.EquivEscalaoSIGE3.Columns.Pk_EquivEscalaoSIGE3 _
            , DALIDENT.EquivEscalaoSIGE3.Columns.IDEscalaoNormalSIGE3 _
            , DALIDENT.EquivEscalaoSIGE3.Columns.EscalaoNormalSIGE3 _
            ).From(DALIDENT.EquivEscalaoSIGE3.Schema).Where(DALIDENT.EquivEscalaoSIGE3.Columns.Fk_Escola).IsEqualTo(IDEscola).And(DALIDENT.EquivEscalaoSIGE3.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0).Rows
                ' With several configuration rows the last one read wins. With none, PkConfig, the
                ' normal ID and the name keep their initial 0 and "", and the pairs query below
                ' looks for entries under key 0.
                PkConfig = dr("Pk_EquivEscalaoSIGE3")
                IDEscalaoNormalSIGE3 = dr("IDEscalaoNormalSIGE3")
                NomeEscalaoNormalSIGE3 = dr("EscalaoNormalSIGE3")
            Next

            For Each dr As DataRow In DALIDENT.DB.Select(
            DALIDENT.EquivEscalaoSIGE3Escalo.Columns.Pk_EquivEscalaoSIGE3Escaloes _
            , DALIDENT.EquivEscalaoSIGE3Escalo.Columns.EscalaoInovar _
            , DALIDENT.EquivEscalaoSIGE3Escalo.Columns.IDEscalaoSIGE3 _
            , DALIDENT.EquivEscalaoSIGE3Escalo.Columns.EscalaoSIGE3 _
            ).From(DALIDENT.EquivEscalaoSIGE3Escalo.Schema).Where(DALIDENT.EquivEscalaoSIGE3Escalo.Columns.Fk_EquivEscalaoSIGE3).IsEqualTo(PkConfig).ExecuteDataSet.Tables(0).Rows
                ' Removing a configured name from the pending list is what keeps it from also
                ' getting a placeholder below.
                If l_EscaloesInovar.Contains(dr("EscalaoInovar")) Then
                    l_EscaloesInovar.Remove(dr("EscalaoInovar"))
                End If
                l_EscaloesEquivInovar.Add(dr("EscalaoInovar"))
                lista.Add(New DTOEquivaEscalaoSIGE3(dr("Pk_EquivEscalaoSIGE3Escaloes"), dr("IDEscalaoSIGE3"), dr("EscalaoSIGE3"), dr("EscalaoInovar")))
            Next

            If l_EscaloesInovar.Count <> 0 Then
                For index As Integer = 0 To l_EscaloesInovar.Count - 1
                    ' Placeholders carry key 0, SIGE ID -1 and the name "--".
                    ' GravaEquivalenciaEscaloesSIGE3 saves them as they come back unless the
                    ' caller has changed them.
                    lista.Add(New DTOEquivaEscalaoSIGE3(0, -1, "--", l_EscaloesInovar(index)))
                Next
            End If

            Return New DTOConfigEscalaoSIGE3(PkConfig, IDEscalaoNormalSIGE3, NomeEscalaoNormalSIGE3, lista)
        End Function

        ''' <summary>
        ''' Writes the configuration row and then every pair in D. The parent's Save must come
        ''' first, because each pair takes its foreign key from conf.Pk_EquivEscalaoSIGE3 after that
        ''' save. Each record is built from its key in the DTO, so entries keyed 0 such as the
        ''' placeholders are saved as records of their own.
        ''' </summary>
        Public Sub GravaEquivalenciaEscaloesSIGE3(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, D As DTOConfigEscalaoSIGE3)

            Dim conf As New EquivEscalaoSIGE3(D.PK_ConfigSige)
            conf.Fk_Escola = IDEscola
            conf.AnoLectivo = AnoLectivo
            conf.IDEscalaoNormalSIGE3 = D.PK_EscalaoSIGENormal
            conf.EscalaoNormalSIGE3 = D.Nome_EscalaoSIGENormal
            conf.Save()

            For Each EquivEsc In D.Lista_Escaloes
                ' Every entry of Lista_Escaloes is written back, including unchanged ones; nothing
                ' here removes pairs that are absent from the list.
                Dim co As New EquivEscalaoSIGE3Escalo(EquivEsc.PK_EquivEscaloes)
                co.Fk_EquivEscalaoSIGE3 = conf.Pk_EquivEscalaoSIGE3
                co.IDEscalaoSIGE3 = EquivEsc.PK_EscalaoSIGE
                co.EscalaoSIGE3 = EquivEsc.Nome_EscalaoSIGE
                co.EscalaoInovar = EquivEsc.Nome_EscalaoInovar
                co.Save()
            Next

        End Sub
#End Region

    End Class
End Namespace
