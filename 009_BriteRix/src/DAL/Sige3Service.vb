' Pushes students and their classes from the local school database into a SIGE3 school web
' service, and keeps a per-school, per-year table that maps local escalão names to SIGE3 escalões.
' CreateUsers and CreateUser load the service's years, classes and escalões into instance fields
' first. They then resolve or create the year and class for each student, save the student as a
' service user, and attach group, escalão and class in that order. DaAnoSige, DaTurmaSige and
' DaEscalaoSige read and refresh those shared fields, so they rely on the loading step having run.
' DaEquivalenciaEscaloesSIGE3 and GravaEquivalenciaEscaloesSIGE3 read and write the mapping that
' DaEscalaoSige consumes.
Imports BriteRix.DAL
Imports BriteRix.Sige3ws
Imports BriteRix.DALDTOs
Imports SubSonic
Imports BriteRix.DALIDENT

Namespace DAL

    Public Class Sige3Service
        Implements ISige3Service

        '30-08-2016
        Private AnosSige As List(Of WSAno)
        Private TurmasSige As List(Of WSTurma)
        Private EscaloesSige As List(Of WSEscalao)

        ''' <summary>
        ''' Chooses the implementation from the service's reported database version: Sige3Service_36
        ''' is returned whenever the version string does not contain ".35.", and this class is
        ''' returned otherwise.
        ''' </summary>
        Public Shared Function getWs(url As String) As ISige3Service
            If CheckVersaoSige3_36(url) Then
                Return New Sige3Service_36()
            End If

            Return New Sige3Service()
        End Function

        ''' <summary>
        ''' Makes a live GetDatabaseVersion call against the given URL, so any failure to reach the
        ''' service surfaces from getWs itself.
        ''' </summary>
        Private Shared Function CheckVersaoSige3_36(url As String) As Boolean

            Dim version As String
            Dim ws As BriteRix.Sige3ws.SIGE3WebService = New BriteRix.Sige3ws.SIGE3WebService()

            ws.Url = url

            version = ws.GetDatabaseVersion()

            ' InStr returns 0 when the text is absent, so a version such as "x.35.y" gives False
            ' and anything without ".35." gives True.
            Return InStr(version, ".35.", CompareMethod.Text) = 0

        End Function


        ''' <summary>
        ''' Walks the service's cycles in the order returned and gives the ID of the first whose ID
        ''' appears in ListaIDs, or 0 when none matches. For example, cycles 1 to 5 with the list
        ''' {5, 105, 501} give 5, while the list {6, 106, 601} gives 0.
        ''' </summary>
        Private Function GetCicloSige(WSCiclo() As WSCiclo, ListaIDs As List(Of Integer)) As Integer


            Dim ciclo As WSCiclo
            For Each ciclo In WSCiclo
                If ListaIDs.Contains(CInt(ciclo.ID)) Then
                    Return CInt(ciclo.ID)
                End If
            Next

            Return 0

        End Function

        ''' <summary>
        ''' Copies every year returned by GetAllAno into a new list so it can be stored in AnosSige
        ''' and searched repeatedly without further calls.
        ''' </summary>
        Private Function DaListaAnosSige(ws As BriteRix.Sige3ws.SIGE3WebService) As List(Of WSAno)


            Dim lista As List(Of WSAno) = New List(Of WSAno)
            Dim ano As WSAno


            For Each ano In ws.GetAllAno()
                lista.Add(ano)
            Next

            Return lista

        End Function

        ''' <summary>
        ''' Same copying as for years, used to fill and refresh TurmasSige.
        ''' </summary>
        Private Function DaListaTurmasSige(ws As BriteRix.Sige3ws.SIGE3WebService) As List(Of WSTurma)

            Dim lista As List(Of WSTurma) = New List(Of WSTurma)
            Dim Turma As WSTurma


            For Each Turma In ws.GetAllTurma
                lista.Add(Turma)
            Next

            Return lista

        End Function

        ''' <summary>
        ''' Builds its own service client from the URL rather than taking one, so it can be called
        ''' on its own; both sync methods use it to fill EscaloesSige.
        ''' </summary>
        Public Function DaListaEscaloesSige(url As String) As List(Of WSEscalao)

            Dim ws As BriteRix.Sige3ws.SIGE3WebService = New BriteRix.Sige3ws.SIGE3WebService()
            ws.Url = url
            Dim lista As List(Of WSEscalao) = New List(Of WSEscalao)
            Dim escalao As WSEscalao

            For Each escalao In ws.GetAllEscalao
                lista.Add(escalao)
            Next

            Return lista

        End Function

        ''' <summary>
        ''' Finds a year by exact name in the supplied list, or creates it through SalvarAno. After
        ''' creating, it reloads AnosSige and searches again, so the caller gets the service's copy
        ''' with its assigned ID.
        ''' </summary>
        Private Function DaAnoSige(ws As BriteRix.Sige3ws.SIGE3WebService, ListaAnosSige As List(Of WSAno), Ano As String) As WSAno

            For Each t In ListaAnosSige
                If t.Nome = Ano Then
                    Return t
                End If
            Next

            ' Reached only when no year has this name; ExternalID is left blank because the year
            ' has no local counterpart.
            Dim wa As New WSAno()
            wa.ExternalID = ""
            wa.Nome = Ano
            Dim i As ResultOfInt64 = ws.SalvarAno(wa, True)


            ' Replaces the shared cache. Callers pass AnosSige itself, so the next call in the
            ' same run sees the new year instead of creating it again.
            AnosSige = DaListaAnosSige(ws)

            For Each t In AnosSige
                If t.Nome = Ano Then
                    Return t
                End If
            Next

            ' Falls back to the unsaved object when the reloaded list still has no year with this
            ' name.
            Return wa

        End Function

        ''' <summary>
        ''' A class matches only when year ID, name, cycle ID and regime ID are all equal. Otherwise
        ''' a new class is saved and then fetched back by the ID that SalvarTurma returns.
        ''' </summary>
        Private Function DaTurmaSige(ws As BriteRix.Sige3ws.SIGE3WebService, ListaTurmasSige As List(Of WSTurma), Ano As WSAno, Turma As String, Ciclo As Integer, Regime As WSRegimeEnsino) As WSTurma

            For Each t In ListaTurmasSige
                If t.Ano.ID = Ano.ID And t.Nome = Turma And t.Ciclo.ID = Ciclo And t.Regime.ID = Regime.ID Then
                    Return t
                End If
            Next

            Dim wturma As New WSTurma()
            ' The cycle is fetched from the service by ID, so the saved class refers to the
            ' service's own cycle record.
            wturma.Ciclo = ws.GetCiclo(Ciclo)
            wturma.ExternalID = ""
            wturma.Ano = Ano
            wturma.Nome = Turma
            wturma.Regime = Regime


            Dim i As ResultOfInt64 = ws.SalvarTurma(wturma, True)

            ' Refreshing the shared cache means later students of the same class find it in the
            ' loop above, so it is created only once per run.
            TurmasSige = DaListaTurmasSige(ws)

            Return ws.GetTurma(i.Value)

        End Function




        ''' <summary>
        ''' For each local class, loads its students and their identity records, ensures the SIGE3
        ''' year and class exist, and saves each student as a service user. Each user is added to
        ''' group 1, given an escalão and placed in the class. Returns the number of students
        ''' processed together with an empty message.
        ''' </summary>
        Public Function CreateUsers(url As String, ListaT As List(Of DTOTurmas), ExportarEscaloesSase As Boolean, ExportarAutorizacaoSaida As Boolean, IDEscola As Integer, AnoLectivo As Integer, DTOEquivEsc As DTOConfigEscalaoSIGE3, Utilizador As String, EnderecoIP As String) As Tuple(Of Integer, String) Implements ISige3Service.CreateUsers


            ' Criar grupo de utilizadores PREVIAMENTE

            Dim Ta As New TurmaService
            Dim UT As New UtilService
            ' Called only to learn whether lookup by external ID 1 succeeds. isProfessor stays
            ' False if it throws, and that disables the later step that keeps an existing user's
            ' escalão.
            Dim UTglobal As Sige3ws.WSUtilizador
            Dim uid As ResultOfInt64


            Dim ws As BriteRix.Sige3ws.SIGE3WebService = New BriteRix.Sige3ws.SIGE3WebService
            ws.Url = url

            Dim isProfessor As Boolean = False

            Try
                UTglobal = ws.GetUtilizadorByExternalID(1)
                isProfessor = True
            Catch ex As Exception

            End Try

            ' Loading order matters: DaAnoSige, DaTurmaSige and DaEscalaoSige all search these
            ' fields.
            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(url)

            ' 1 - Ciclo() Préescolar
            ' 2 - Ciclo()1º Ciclo Ensino Básico
            ' 3 - Ciclo()2º Ciclo Ensino Básico
            ' 4 - Ciclo()3º Ciclo Ensino Básico
            ' 5 - Ciclo()Secundário
            Dim ListaCiclos As WSCiclo() = ws.GetAllCiclo

            ' CICLO E ANO
            Dim CicloInovarSecundário As Integer = GetCicloSige(ListaCiclos, {5, 105, 501}.ToList)

            ' Both lookups accept several possible ID spellings of the cycle. A found
            ' integrated-arts cycle overrides secondary below, so every class in this run uses the
            ' same cycle.
            Dim CicloInovarArtísticoIntegrado As Integer = GetCicloSige(ListaCiclos, {6, 106, 601}.ToList)

            Dim Conta As Integer = 0

            Dim regime As WSRegimeEnsino = New WSRegimeEnsino
            ' The same regime, "Profissional" when present, is used for every class created in
            ' this run.
            regime = DaRegimeTurmaProfissional(ws)

            For Each TT In ListaT

                ' Stays an empty class when the local class name is blank, and its ID is still
                ' passed to UtilizadorAdicionarTurma.
                Dim Tur As New WSTurma

                Dim Ano1 As New WSAno()
                Dim Ciclo1 As Integer = CicloInovarSecundário
                If CicloInovarArtísticoIntegrado <> 0 Then
                    Ciclo1 = CicloInovarArtísticoIntegrado
                End If

                Dim TurmaInovar As New Turma(TT.PK_Turma)

                Dim listaAlunosTurma As List(Of DTOListaAlunosDirectorTurma) = Ta.DaListaAlunosTurma(TT.PK_Turma)
                Dim ls As New List(Of Integer)
                ' Distinct student keys let the identity records be read in one query instead of
                ' once per enrolment row.
                ls = listaAlunosTurma.Select(Function(XX) XX.FK_Aluno).Distinct.ToList
                Dim listaIdent As List(Of IdentAluno) = DaListaIdentificacoes(ls)

                '  GRAVAR TURMAS - NA MESMA COM MESMO ANO EM CADA CICLO
                ' Se for secundário e tiver turmas 10º, 11º e 12ª anos mesmo NO SIGE ( porque este n funciona pra organização dos alunos por anos...)
                Select Case TurmaInovar.Fk_Ano
                    ' Only local years 14, 15 and 16 map to SIGE3 years "10", "11" and "12". For
                    ' any other value Ano1 remains a freshly constructed WSAno that was never
                    ' loaded from the service.
                    Case 14 ' = 2 do Secundário antigo
                        Ano1 = DaAnoSige(ws, AnosSige, "10")

                    Case 15 ' = 3 do Secundário antigo
                        Ano1 = DaAnoSige(ws, AnosSige, "11")

                    Case 16 ' = 4 do Secundário antigo
                        Ano1 = DaAnoSige(ws, AnosSige, "12")

                End Select

                For Each A In listaAlunosTurma

                    Dim ide As IdentAluno = Nothing
                    Dim id As Integer = A.FK_Aluno

                    ' For an Integer, Nothing means 0, so rows with student key 0 are skipped and
                    ' never counted.
                    If id <> Nothing Then
                        ide = listaIdent.Find(Function(V) V.Pk_IdentAluno = id)
                    End If

                    If ide IsNot Nothing Then

                        Dim turmaN As String = TT.Nome_Turma

                        If turmaN <> "" Then
                            ' Called for every student, but after the first creation the class is
                            ' found in the refreshed TurmasSige cache.
                            Tur = DaTurmaSige(ws, TurmasSige, Ano1, turmaN, Ciclo1, regime)
                        End If

                        Dim nproc As Integer = ide.NumeroProcesso
                        Dim UT1 As New WSUtilizador
                        If ide.NascimentoHasValue Then
                            UT1.DataNascimento = ide.Nascimento
                        End If
                        UT1.Nome = ide.Nome
                        UT1.Processo = nproc

                        If ide.NFiscalHasValue Then
                            UT1.NContribuinte = ide.NFiscal
                        End If

                        ' SE QUISER AUTORIZAÇÂO SAÌDA
                        UT1.Sexo = ide.Sexo = "M"
                        ' Only CRLF pairs are replaced, so the address is sent on one line when it
                        ' uses Windows line breaks.
                        UT1.Morada = Replace(ide.Residencia, vbCrLf, " ")

                        Dim mat As Matricula = New Matricula(A.IDMatricula)

                        ' A Matricula constructed from a key that matches no row stays new. In
                        ' that case the exit-permission fields are left at their defaults.
                        If Not mat.IsNew Then

                            If mat.AutorizaSairLivreHasValue Then
                                UT1.SaidaLivre = mat.AutorizaSairLivre
                            End If
                            If mat.AutorizaSairTempoHasValue Then
                                UT1.SaidaUltimoTempo = mat.AutorizaSairTempo
                            End If

                            If mat.AutorizaSairAlmocoHasValue Then
                                ' The single lunch-exit permission is copied to all seven weekday
                                ' flags, since the local enrolment has no per-day value.
                                UT1.PodeSairHoraAlmocoDom = mat.AutorizaSairAlmoco
                                UT1.PodeSairHoraAlmocoQua = mat.AutorizaSairAlmoco
                                UT1.PodeSairHoraAlmocoQui = mat.AutorizaSairAlmoco
                                UT1.PodeSairHoraAlmocoSab = mat.AutorizaSairAlmoco
                                UT1.PodeSairHoraAlmocoSeg = mat.AutorizaSairAlmoco
                                UT1.PodeSairHoraAlmocoSex = mat.AutorizaSairAlmoco
                                UT1.PodeSairHoraAlmocoTer = mat.AutorizaSairAlmoco
                            End If
                        End If

                        Dim pkaluno As String = CStr(ide.Pk_IdentAluno)
                        ' The local identity key becomes the service's external ID. This is the
                        ' value that GetUtilizadorByExternalID looks up below and that links later
                        ' runs to the same user.
                        UT1.ExternalID = pkaluno

                        Dim EscalaoID As Integer = 0


                        ' When local escalões are not exported, the escalão already stored on the
                        ' service user is read before saving, so it is set again afterwards rather
                        ' than replaced by the normal one.
                        If ExportarEscaloesSase = False And isProfessor = True Then
                            Dim UserSige As WSUtilizador

                            UserSige = ws.GetUtilizadorByExternalID(pkaluno)
                            If UserSige IsNot Nothing Then
                                EscalaoID = UserSige.Escalao.ID

                            End If

                        End If

                        ' Saves the user and returns its service ID in uid.Value. The group,
                        ' escalão and class calls that follow all need that ID.
                        uid = ws.SalvarUtilzador2(UT1)

                        ' ANTIGO SPL: 4 - CRIAR UM GRUPO COM NOME 'ALUNOS'
                        ' NOVO SUBSONIC: JÀ ESTÂ CRIADO
                        ws.AddGroupToUserAsync(uid.Value, 1)


                        ' SE QUISER UTILIZAR OS ESCALOES DO INOVAR PARA O SASE
                        If ExportarEscaloesSase = True Then
                            ' A blank escalão maps to the configured normal escalão. A named one
                            ' goes through DaEscalaoSige, which may return an object with ID 0
                            ' when nothing matches.
                            If mat.EscalaoAse IsNot DBNull.Value Then
                                If Trim(mat.EscalaoAse) = "" Then
                                    EscalaoID = DTOEquivEsc.PK_EscalaoSIGENormal
                                Else
                                    EscalaoID = DaEscalaoSige(ws, mat.EscalaoAse, DTOEquivEsc).ID

                                End If
                            End If
                        End If


                        ' 21-04-2017
                        ' SE AINDA N FOR ALUNO CRIADO OU SE CRIADO E N TEM DEFINIDO O ESCALAO, USO O NORMAL
                        If EscalaoID = 0 Then
                            ' Covers new users, existing users without an escalão, and unmatched
                            ' names. When no normal escalão is configured this value is also 0,
                            ' and the next check skips setting it.
                            EscalaoID = DTOEquivEsc.PK_EscalaoSIGENormal
                        End If


                        If EscalaoID <> 0 And uid.Value <> 0 Then
                            ws.SetEscalaoAsync(uid.Value, EscalaoID)
                        End If

                        ' Runs even when the class name was blank; then the ID comes from the
                        ' empty WSTurma created for this class.
                        ws.UtilizadorAdicionarTurma(uid.Value, Tur.ID)

                        Conta = Conta + 1
                    End If
                Next

                ' GRAVA LOG POR TURMA ACTUALIZADA
                UT.GravaLOGSige(TT.PK_Turma, TurmaInovar.AnoLectivo, "ACTUALIZAR ALUNOS E TURMAS", Utilizador, EnderecoIP)

            Next

            ' The message part of the tuple is always empty here; only the count varies.
            Return Tuple.Create(Conta, "")

        End Function


        ''' <summary>
        ''' Single-student version of CreateUsers. It always applies the local escalão from the
        ''' enrolment, with no export flag and no preserving of an existing one. It takes the class
        ''' name from the Turma record's Designacao and returns 1 when the student's identity record
        ''' is found, otherwise 0.
        ''' </summary>
        Public Function CreateUser(url As String, PKTurma As Integer, PKALuno As Integer, IDEscola As Integer, AnoLectivo As Integer, DTOEquivEsc As DTOConfigEscalaoSIGE3, Utilizador As String, EnderecoIP As String) As Integer Implements ISige3Service.CreateUser


            ' Criar grupo de utilizadores PREVIAMENTE

            Dim Ta As New TurmaService
            Dim UT As New UtilService
            Dim Tu As New MatriculaService
            Dim uid As ResultOfInt64

            Dim ws As BriteRix.Sige3ws.SIGE3WebService = New BriteRix.Sige3ws.SIGE3WebService
            ws.Url = url

            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(url)

            ' 1 - Ciclo() Préescolar
            ' 2 - Ciclo()1º Ciclo Ensino Básico
            ' 3 - Ciclo()2º Ciclo Ensino Básico
            ' 4 - Ciclo()3º Ciclo Ensino Básico
            ' 5 - Ciclo()Secundário
            Dim ListaCiclos As WSCiclo() = ws.GetAllCiclo

            ' CICLO E ANO
            Dim CicloInovarSecundário As Integer = GetCicloSige(ListaCiclos, {5, 105, 501}.ToList)

            Dim CicloInovarArtísticoIntegrado As Integer = GetCicloSige(ListaCiclos, {6, 106, 601}.ToList)

            Dim Conta As Integer = 0

            ' The enrolment is located from the student and class keys, because no enrolment ID is
            ' passed in.
            Dim IDMatricula As Integer = Tu.DaIDMatriculaAluno(PKALuno, PKTurma)

            Dim regime As WSRegimeEnsino = New WSRegimeEnsino
            regime = DaRegimeTurmaProfissional(ws)

            Dim Tur As New WSTurma

            Dim Ano1 As New WSAno()
            Dim Ciclo1 As Integer = CicloInovarSecundário
            If CicloInovarArtísticoIntegrado <> 0 Then
                Ciclo1 = CicloInovarArtísticoIntegrado
            End If

            Dim TurmaInovar As New Turma(PKTurma)

            ' Loads identities for the whole class and then picks this student from them, so the
            ' lookup works the same way as in CreateUsers.
            Dim listaAlunosTurma As List(Of DTOListaAlunosDirectorTurma) = Ta.DaListaAlunosTurma(PKTurma)
            Dim ls As New List(Of Integer)
            ls = listaAlunosTurma.Select(Function(XX) XX.FK_Aluno).Distinct.ToList
            Dim listaIdent As List(Of IdentAluno) = DaListaIdentificacoes(ls)
            ' GRAVAR TURMAS - NA MESMA COM MESMO ANO EM CADA CICLO
            ' Se for secundário e tiver turmas 10º, 11º e 12ª anos mesmo NO SIGE ( porque este n funciona pra organização dos alunos por anos...)
            Select Case TurmaInovar.Fk_Ano
                Case 14 ' = 2 do Secundário antigo
                    Ano1 = DaAnoSige(ws, AnosSige, "10")
                Case 15 ' = 3 do Secundário antigo
                    Ano1 = DaAnoSige(ws, AnosSige, "11")
                Case 16 ' = 4 do Secundário antigo
                    Ano1 = DaAnoSige(ws, AnosSige, "12")
            End Select


            Dim ide As IdentAluno = Nothing

            Dim id As Integer = PKALuno
            ' A student key of 0 equals Nothing for an Integer, so nothing is saved and 0 is
            ' returned.
            If id <> Nothing Then
                ide = listaIdent.Find(Function(V) V.Pk_IdentAluno = id)
            End If

            If ide IsNot Nothing Then

                Dim TurmaAluno As Turma = New Turma(PKTurma)
                ' The class name comes from Designacao, whereas CreateUsers uses the DTO's
                ' Nome_Turma.
                Dim turmaN As String = TurmaAluno.Designacao

                If turmaN <> "" Then
                    Tur = DaTurmaSige(ws, TurmasSige, Ano1, turmaN, Ciclo1, regime)
                End If

                Dim nproc As Integer = ide.NumeroProcesso
                Dim UT1 As New WSUtilizador
                If ide.NascimentoHasValue Then
                    UT1.DataNascimento = ide.Nascimento
                End If
                UT1.Nome = ide.Nome
                UT1.Processo = nproc

                If ide.NFiscalHasValue Then
                    UT1.NContribuinte = ide.NFiscal
                End If

                ' SE QUISER AUTORIZAÇÂO SAÌDA
                UT1.Sexo = ide.Sexo = "M"
                UT1.Morada = Replace(ide.Residencia, vbCrLf, " ")

                Dim mat As Matricula = New Matricula(IDMatricula)

                If Not mat.IsNew Then

                    If mat.AutorizaSairLivreHasValue Then
                        UT1.SaidaLivre = mat.AutorizaSairLivre
                    End If
                    If mat.AutorizaSairTempoHasValue Then
                        UT1.SaidaUltimoTempo = mat.AutorizaSairTempo
                    End If

                    If mat.AutorizaSairAlmocoHasValue Then
                        UT1.PodeSairHoraAlmocoDom = mat.AutorizaSairAlmoco
                        UT1.PodeSairHoraAlmocoQua = mat.AutorizaSairAlmoco
                        UT1.PodeSairHoraAlmocoQui = mat.AutorizaSairAlmoco
                        UT1.PodeSairHoraAlmocoSab = mat.AutorizaSairAlmoco
                        UT1.PodeSairHoraAlmocoSeg = mat.AutorizaSairAlmoco
                        UT1.PodeSairHoraAlmocoSex = mat.AutorizaSairAlmoco
                        UT1.PodeSairHoraAlmocoTer = mat.AutorizaSairAlmoco
                    End If
                End If


                ' The external ID is the local identity key, matching what CreateUsers writes, so
                ' both methods update the same service user.
                UT1.ExternalID = CStr(ide.Pk_IdentAluno)

                uid = ws.SalvarUtilzador2(UT1)

                ' ANTIGO SPL: 4 - CRIAR UM GRUPO COM NOME 'ALUNOS'
                ' NOVO SUBSONIC: JÀ ESTÂ CRIADO
                ws.AddGroupToUserAsync(uid.Value, 1)

                ' SE QUISER UTILIZAR OS ESCALOES DO INOVAR PARA O SASE

                Dim EscalaoID As Integer = 0
                ' Unlike CreateUsers there is no ExportarEscaloesSase check: a present, non-blank
                ' local escalão is always mapped through DaEscalaoSige.
                If mat.EscalaoAse IsNot DBNull.Value Then
                    If Trim(mat.EscalaoAse) = "" Then
                        EscalaoID = DTOEquivEsc.PK_EscalaoSIGENormal
                    Else
                        EscalaoID = DaEscalaoSige(ws, mat.EscalaoAse, DTOEquivEsc).ID

                    End If
                End If


                ' 21-04-2017
                ' SE AINDA N FOR ALUNO CRIADO OU SE CRIADO E N TEM DEFINIDO O ESCALAO, USO O NORMAL
                If EscalaoID = 0 Then
                    EscalaoID = DTOEquivEsc.PK_EscalaoSIGENormal
                End If

                If EscalaoID <> 0 And uid.Value <> 0 Then
                    ws.SetEscalaoAsync(uid.Value, EscalaoID)
                End If

                ws.UtilizadorAdicionarTurma(uid.Value, Tur.ID)

                Conta = Conta + 1

                ' GRAVA LOG
                UT.GravaLOGSige(PKTurma, TurmaInovar.AnoLectivo, "ACTUALIZAR ALUNO", Utilizador, EnderecoIP)


            End If


            Return Conta

        End Function


        ''' <summary>
        ''' Asks the service to move every student to "no class" and writes a log entry with class 0
        ''' only when the service reports success.
        ''' </summary>
        Public Function ColocaAlunosSemTurma(url As String, AnoLectivo As Integer, Utilizador As String, EnderecoIP As String) As Boolean Implements ISige3Service.ColocaAlunosSemTurma

            Dim UT As New UtilService

            Dim ws As BriteRix.Sige3ws.SIGE3WebService = New BriteRix.Sige3ws.SIGE3WebService
            ws.Url = url

            If ws.PassarTodasParaSemTurma() Then
                UT.GravaLOGSige(0, AnoLectivo, "ANULAR TURMAS", Utilizador, EnderecoIP)
                Return True
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' Any exception, whether from setting the URL or from the GetAllAno probe, is reported as
        ''' False instead of being thrown.
        ''' </summary>
        Public Function VerificaLigacaoWebServiceSigeOK(url As String) As Boolean Implements ISige3Service.VerificaLigacaoWebServiceSigeOK

            Dim ws As BriteRix.Sige3ws.SIGE3WebService = New BriteRix.Sige3ws.SIGE3WebService
            Try
                ws.Url = url

                ws.GetAllAno()
                Return True
            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Prefers the regime whose trimmed, uppercased name is "PROFISSIONAL". Otherwise it takes
        ''' the first regime from a second GetAllRegimeEnsino call, and if that list is empty it
        ''' returns a new, unsaved object.
        ''' </summary>
        Private Function DaRegimeTurmaProfissional(ws As BriteRix.Sige3ws.SIGE3WebService) As Sige3ws.WSRegimeEnsino
            Dim r As WSRegimeEnsino = New WSRegimeEnsino
            For Each RE As WSRegimeEnsino In ws.GetAllRegimeEnsino()
                If UCase(Trim(RE.Nome)) = "PROFISSIONAL" Then
                    Return RE
                End If
            Next
            For Each RE As WSRegimeEnsino In ws.GetAllRegimeEnsino()
                r = RE
                Exit For
            Next
            Return r
        End Function

        ''' <summary>
        ''' Resolves a local escalão name to a SIGE3 escalão through several steps. It tries the
        ''' saved mapping for the name, then letter or POPH names matched after removing the word
        ''' "Escalão"/"Escalao", then a normal/ordinário escalão whose ID equals the configured
        ''' normal ID, then an exact case-insensitive name, and finally the normal ID. Example: "b"
        ''' with no mapping matches a SIGE3 escalão named "Escalão B". Everything searches
        ''' EscaloesSige, which must already be loaded.
        ''' </summary>
        Private Function DaEscalaoSige(ws As BriteRix.Sige3ws.SIGE3WebService, Escalao As String, EquivEscaloesSIGE3 As DTOConfigEscalaoSIGE3) As WSEscalao

            ' busca a ligação dos escaloes para este nome de escalão:

            Dim wt As WSEscalao = New WSEscalao
            Dim idEscalaoSige As Integer = 0
            If EquivEscaloesSIGE3 IsNot Nothing Then
                ' A mapping for the name that points to an escalão missing from EscaloesSige does
                ' not stop the search; it continues to the name-based rules.
                For Each Ep As DTOEquivaEscalaoSIGE3 In EquivEscaloesSIGE3.Lista_Escaloes
                    If Ep.Nome_EscalaoInovar = Escalao Then
                        For Each EE As WSEscalao In EscaloesSige
                            If EE.ID = Ep.PK_EscalaoSIGE Then
                                Return EE
                            End If
                        Next

                    End If
                Next
                ' The configured normal ID is only known when a mapping object is supplied.
                ' Without one it stays 0, and the normal-escalão steps can only match an escalão
                ' with ID 0.
                idEscalaoSige = EquivEscaloesSIGE3.PK_EscalaoSIGENormal
            End If

            Select Case UCase(Trim(Escalao))

                Case "A", "B", "C", "POPHA", "POPHB", "POPH A", "POPH B" ' DEPOIS PODE SER FEITO CONFIGURÁVEL

                    For Each ESC As WSEscalao In EscaloesSige
                        ' Removing both spellings of the word leaves just the letter or label, so
                        ' "Escalão A" and "Escalao A" both compare as "A".
                        Dim nome As String = Trim(Replace(Replace(ESC.Nome, "Escalão", ""), "Escalao", ""))
                        If UCase(nome) = UCase(Trim(Escalao)) Then
                            Return ESC
                        End If

                    Next

                Case Else

                    For Each ESC As WSEscalao In EscaloesSige
                        Dim nome As String = Trim(Replace(Replace(ESC.Nome, "Escalão", ""), "Escalao", ""))

                        'NORMAL/ORDINÁRIO
                        If (UCase(nome) = "NORMAL" Or UCase(nome) = "ORDINÁRIO" Or UCase(nome) = "ORDINARIO") And ESC.ID = idEscalaoSige Then
                            Return ESC
                        End If
                    Next

            End Select

            For Each ESC As WSEscalao In EscaloesSige
                If UCase(ESC.Nome) = UCase(Escalao) Then
                    Return ESC
                End If

            Next

            'NORMAL
            For Each ESC As WSEscalao In EscaloesSige
                If ESC.ID = idEscalaoSige Then
                    Return ESC
                End If

            Next


            ' Reached when nothing matches; the returned object was never loaded from the service.
            Return wt


        End Function

        ''' <summary>
        ''' One SubSonic query with an IN clause over the given student keys, ordered by name,
        ''' returning plain IdentAluno objects.
        ''' </summary>
        Private Function DaListaIdentificacoes(LIDAluno As List(Of Integer)) As List(Of IdentAluno)

            Dim CollAlunoInovar As IdentAlunoCollection = _
            DALIDENT.DB.Select.From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(LIDAluno).OrderAsc(IdentAluno.Columns.Nome).ExecuteAsCollection(Of IdentAlunoCollection)()

            Return CollAlunoInovar.GetList()

        End Function


        ''' <summary>
        ''' Builds the escalão mapping shown for configuration in three steps. It collects the
        ''' distinct non-blank local escalão names used in enrolments of that school year, reads the
        ''' school's header row for the year, and reads that header's saved mappings. Names without
        ''' a saved mapping are appended with key 0, SIGE3 ID -1 and name "--", ready to be
        ''' configured and saved.
        ''' </summary>
        Public Function DaEquivalenciaEscaloesSIGE3(IDEscola As Integer, AnoLectivo As Integer) As DTOConfigEscalaoSIGE3

            Dim Dominio As DataSet
            Dim DominioSIGE3 As DataSet

            Dim ListaEquivEscSIGE3 As New List(Of DTOEquivaEscalaoSIGE3)
            Dim ListaNomeEscalaoInovar As New List(Of String)
            Dim ListaNomeEscalaoInovarGuardada As New List(Of String)
            Dim _PK_EquivEscalaoSIGE3 As Integer = 0
            Dim _PK_IDEscalaoSIGENormal As Integer = 0
            Dim _Nome_EscalaoSIGENormal As String = ""

            Dim rowEsc As DataRow
            Dim DR As DataRow


            ' BUSCA ESCALOES EXISTENTES NO INOVAR PARA CONSULTÀ-LOS NO BOTÃO DE OPCOES - NÂO ESTÀ GRAVADO
            Dominio = DB.Select(New Aggregate(Matricula.EscalaoAseColumn, "Escalao", AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet
            ' The query groups by escalão and filters only on the class's school year, not on the
            ' school. Null and blank values are dropped, and Contains keeps each name once.
            For Each rowEsc In Dominio.Tables(0).Rows
                If rowEsc("Escalao") IsNot DBNull.Value Then
                    If Trim(rowEsc("Escalao")) <> "" Then
                        If Not ListaNomeEscalaoInovar.Contains(rowEsc("Escalao")) Then
                            ListaNomeEscalaoInovar.Add(rowEsc("Escalao"))
                        End If
                    End If

                End If

            Next


            DominioSIGE3 = DALIDENT.DB.Select(EquivEscalaoSIGE3.Columns.Pk_EquivEscalaoSIGE3, EquivEscalaoSIGE3.Columns.IDEscalaoNormalSIGE3, EquivEscalaoSIGE3.Columns.EscalaoNormalSIGE3).From(EquivEscalaoSIGE3.Schema).Where(EquivEscalaoSIGE3.Columns.Fk_Escola).IsEqualTo(IDEscola).And(EquivEscalaoSIGE3.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet
            ' If several header rows exist for the school and year, the last one read wins. If
            ' none exist, the key and normal ID stay 0 and the name stays "".
            For Each DR In DominioSIGE3.Tables(0).Rows

                _PK_EquivEscalaoSIGE3 = CInt(DR("Pk_EquivEscalaoSIGE3"))
                _PK_IDEscalaoSIGENormal = CInt(DR("IDEscalaoNormalSIGE3"))
                _Nome_EscalaoSIGENormal = DR("EscalaoNormalSIGE3")

            Next

            ' With no header row this queries for foreign key 0.
            DominioSIGE3 = DALIDENT.DB.Select(EquivEscalaoSIGE3Escalo.Columns.Pk_EquivEscalaoSIGE3Escaloes, EquivEscalaoSIGE3Escalo.Columns.EscalaoInovar, EquivEscalaoSIGE3Escalo.Columns.IDEscalaoSIGE3, EquivEscalaoSIGE3Escalo.Columns.EscalaoSIGE3).From(EquivEscalaoSIGE3Escalo.Schema).Where(EquivEscalaoSIGE3Escalo.Columns.Fk_EquivEscalaoSIGE3).IsEqualTo(_PK_EquivEscalaoSIGE3).ExecuteDataSet
            For Each DR In DominioSIGE3.Tables(0).Rows

                If ListaNomeEscalaoInovar.Contains(DR("EscalaoInovar")) Then
                    ' Names that already have a saved mapping are removed here, so only unmapped
                    ' names reach the placeholder loop below.
                    ListaNomeEscalaoInovar.Remove(DR("EscalaoInovar"))
                End If
                ListaNomeEscalaoInovarGuardada.Add(DR("EscalaoInovar"))
                ListaEquivEscSIGE3.Add(New DTOEquivaEscalaoSIGE3(DR("Pk_EquivEscalaoSIGE3Escaloes"), DR("IDEscalaoSIGE3"), DR("EscalaoSIGE3"), DR("EscalaoInovar")))

            Next

            ' ADICIONA NOVOS ESCALOES NÂO EXISTENTES NO SIGE3 MAS EXISTENTES NOS DADOS EXISTENTES
            For i = 0 To ListaNomeEscalaoInovar.Count - 1
                ' The -1 ID marks an unmapped escalão. DaEscalaoSige will not find -1 among the
                ' SIGE3 escalões and falls back to its name rules.
                ListaEquivEscSIGE3.Add(New DTOEquivaEscalaoSIGE3(0, -1, "--", ListaNomeEscalaoInovar(i)))
            Next


            Return New DTOConfigEscalaoSIGE3(_PK_EquivEscalaoSIGE3, _PK_IDEscalaoSIGENormal, _Nome_EscalaoSIGENormal, ListaEquivEscSIGE3)

        End Function


        ''' <summary>
        ''' Saves the header first and then each mapping row. The order is required, because each
        ''' row's foreign key is read from the header after Save, which gives a new header (key 0)
        ''' its assigned key.
        ''' </summary>
        Public Sub GravaEquivalenciaEscaloesSIGE3(IDEscola As Integer, AnoLectivo As Integer, D As DTOConfigEscalaoSIGE3)

            ' Loading by key means an existing header is updated. A key of 0 matches no row, so a
            ' new header is inserted.
            Dim ELinha As New EquivEscalaoSIGE3(D.PK_ConfigSige)
            ELinha.Fk_Escola = IDEscola
            ELinha.AnoLectivo = AnoLectivo
            ELinha.IDEscalaoNormalSIGE3 = D.PK_EscalaoSIGENormal
            ELinha.EscalaoNormalSIGE3 = D.Nome_EscalaoSIGENormal
            ELinha.Save()

            For Each R As DTOEquivaEscalaoSIGE3 In D.Lista_Escaloes
                ' Rows with key 0, including the "--" placeholders, are inserted as new mappings.
                ' Rows with existing keys are updated in place.
                Dim ELinhaEscalao As New EquivEscalaoSIGE3Escalo(R.PK_EquivEscaloes)
                ELinhaEscalao.Fk_EquivEscalaoSIGE3 = ELinha.Pk_EquivEscalaoSIGE3
                ELinhaEscalao.IDEscalaoSIGE3 = R.PK_EscalaoSIGE
                ELinhaEscalao.EscalaoSIGE3 = R.Nome_EscalaoSIGE
                ELinhaEscalao.EscalaoInovar = R.Nome_EscalaoInovar
                ELinhaEscalao.Save()
            Next

        End Sub


    End Class


End Namespace
