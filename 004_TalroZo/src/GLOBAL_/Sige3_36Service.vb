Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Web
Imports MilaLia.Core.Web.Jsons
Imports MilaLia.Core.Graphics
Imports BriteRix.Sige3ws36
Imports TalroZo.DALDTOs
Imports TalroZo.ValidationServices
Imports SubSonic

Namespace GLOBAL_
    ''' <summary>
    ''' Implements ISige3Service by opening a SIGE3 SOAP client from a URL and pushing local student
    ''' data into SIGE: users, their student group, class, escalão, exit authorisations, photo and
    ''' parent or guardian data, with SIGE years and classes created on demand. The user exports
    ''' return a tuple of the number of students saved and the accumulated error text. The three
    ''' list fields below act as a per-call cache of SIGE data that the helper lookups read and
    ''' refresh.
    ''' </summary>
    Public Class Sige3_36Service
        Implements ISige3Service

        Sub New()

        End Sub

        ''' <summary>
        ''' Each export method opens its own SIGE connection from its own url parameter, so the
        ''' instance returned here holds no connection and no cached lists yet.
        ''' </summary>
        Public Shared Function getWs(ByVal url As String) As ISige3Service
            Return New Sige3_36Service
        End Function

        ''' <summary>
        ''' Cache of SIGE years, filled by each public export method before any year lookup;
        ''' DaAnoSige replaces it with a reloaded list after it creates a year. The two fields below
        ''' follow the same pattern for classes, which DaTurmaSige refreshes, and escalões, which
        ''' are loaded once per export call. Because they are instance fields, every lookup made
        ''' during one export shares the same snapshot.
        ''' </summary>
        Dim AnosSige As List(Of WSAno)
        Dim TurmasSige As List(Of WSTurma)
        Dim EscaloesSige As List(Of WSEscalao)

        ''' <summary>
        ''' Translates a local year ID of the vocational levels into the SIGE year name that
        ''' GetAnoECicloSige passes to DaAnoSige for levels 30 to 35. Several IDs share a name: 49,
        ''' 53 and 56 all give "9". Any ID not listed, including 0 from a missing IDAno, also falls
        ''' to "9".
        ''' </summary>
        Private Function GetAnoVocacional(ByVal IDAno As Integer) As String
            Select Case IDAno
                Case 48
                    Return "6"
                Case 49
                    Return "9"
                Case 50
                    Return "5"
                Case 51
                    Return "6"
                Case 52
                    Return "8"
                Case 53
                    Return "9"
                Case 54
                    Return "7"
                Case 55
                    Return "8"
                Case 56
                    Return "9"
                Case 57
                    Return "12"
                Case 58
                    Return "11"
                Case 59
                    Return "12"
                Case 60
                    Return "10"
                Case 61
                    Return "11"
                Case 62
                    Return "12"
                Case Else
                    Return "9"
            End Select
        End Function


        ''' <summary>
        ''' Returns the SIGE establishment ID for the school of a local class, or 0 when none
        ''' matches. It reads the school's CodigoEscola from the regular Turma, or from the EFA
        ''' class when Efa is True, then scans every SIGE establishment for one whose IDMISI equals
        ''' that code. Callers pass the result to DaTurmaSige, where 0 means the class gets no
        ''' establishment.
        ''' </summary>
        Private Function GetIDsEscolasMISI_SIGE(ws As SIGE3WebServiceSoap, IDTurma As Integer, Efa As Boolean) As Integer

            ' Stays 0 when the school record is new, has no code or has a non-numeric code; the
            ' scan below still runs and then compares IDMISI against 0.
            Dim MISI = 0
            If Efa Then

                Dim oTurma = InovarDal.DataAcessFactorys.EFAFactory.GetTurmaById(IDTurma)

                Dim Escola = New EscolasAgrupamento(oTurma.IdEscola)
                If Escola.IsNew = False Then
                    If Not Escola.CodigoEscola Is Nothing Then
                        ' IsNumeric guards the implicit String-to-Integer conversion, so a code
                        ' containing letters leaves MISI at 0 instead of throwing a cast
                        ' exception.
                        If IsNumeric(Escola.CodigoEscola) Then MISI = Escola.CodigoEscola
                    End If
                End If

            Else

                Dim Turma As New Turma(IDTurma)
                Dim Escola = New EscolasAgrupamento(Turma.Fk_Escola)
                If Escola.IsNew = False Then
                    If Not Escola.CodigoEscola Is Nothing Then
                        If IsNumeric(Escola.CodigoEscola) Then MISI = Escola.CodigoEscola
                    End If
                End If

            End If

            ' Inicio ... Vai buscar lista de escolas MISI --> SIGE
            Try

                ' The full establishment list is fetched on every call and nothing caches it, so a
                ' loop that calls this once per student makes one request per student.
                Dim ListaEscolasSige = ws.GetAllEstablecimento()

                For Each EscolaSige As WSEstablecimento In ListaEscolasSige
                    ' The first establishment with a matching IDMISI wins; when none matches, the
                    ' method falls through and returns 0.
                    If MISI = EscolaSige.IDMISI Then Return EscolaSige.ID
                Next
            Catch ex As Exception
                ' Errors from the web service are rethrown unchanged, so they reach the caller's
                ' own handler, such as the per-row Catch of the class exports.
                Throw
            End Try
            ' FIM ... Vai buscar lista de escolas MISI --> SIGE

            Return 0

        End Function

        ''' <summary>
        ''' Copies the SIGE year array into a new List. The local AnosSige shadows the field of the
        ''' same name, so the field changes only where a caller assigns this result to it.
        ''' </summary>
        Private Function DaListaAnosSige(ws As SIGE3WebServiceSoap) As List(Of WSAno)

            Dim AnosSige As New List(Of WSAno)
            Dim list = ws.GetAllAno()

            For Each Ano As WSAno In list
                AnosSige.Add(Ano)
            Next

            Return AnosSige

        End Function

        ''' <summary>
        ''' Same copy for classes; the local TurmasSige shadows the field, which callers and
        ''' DaTurmaSige assign explicitly.
        ''' </summary>
        Private Function DaListaTurmasSige(ws As SIGE3WebServiceSoap) As List(Of WSTurma)

            Dim TurmasSige As New List(Of WSTurma)
            Dim list = ws.GetAllTurma()

            For Each Turma As WSTurma In list
                TurmasSige.Add(Turma)
            Next

            Return TurmasSige

        End Function

        ''' <summary>
        ''' Finds a SIGE year by exact Nome equality and, if it is absent, creates it on SIGE and
        ''' looks it up again. Callers pass the AnosSige field, and a creation reloads that field,
        ''' so the next call sees the new year and does not create a duplicate. Example: when
        ''' "PROFIJ N1" is missing, SalvarAno runs once, the list is refreshed, and later students
        ''' of that level match it directly.
        ''' </summary>
        Private Function DaAnoSige(ws As SIGE3WebServiceSoap, ListaAnosSige As List(Of WSAno), Ano As String) As WSAno

            For Each AnoSige As WSAno In ListaAnosSige
                If AnoSige.Nome = Ano Then Return AnoSige
            Next

            ' The new year has an empty ExternalID and is saved with the True flag, the same flag
            ' DaTurmaSige passes when it creates a class, while updates of an existing class pass
            ' False.
            Dim Aux1 As New WSAno
            Aux1.ExternalID = ""
            Aux1.Nome = Ano
            Dim Aux2 = ws.SalvarAno(Aux1, True)

            'Vai buscar outra vez os anos --> se calhar nem é preciso
            AnosSige = DaListaAnosSige(ws)

            ' Searches the freshly reloaded field rather than ListaAnosSige, because the parameter
            ' still points at the list captured before the year was created.
            For Each AnoSige As WSAno In AnosSige
                If AnoSige.Nome = Ano Then Return AnoSige
            Next

            ' Reached only when the new year is still not found by name after reloading. The
            ' returned object is the unsaved Aux1, whose ID keeps the WSAno default, and
            ' DaTurmaSige then compares classes against that ID.
            Return Aux1

        End Function

        ''' <summary>
        ''' Verifica se o Ano e a Turma existem ... se não existir, cria ...
        ''' </summary>
        Private Function DaTurmaSige(ws As SIGE3WebServiceSoap, ListaTurmasSige As List(Of WSTurma), Ano As WSAno, Turma As String, Ciclo As Integer, Regime As WSRegimeEnsino, IDTurma As Integer, IDEscolaSige As Integer, turmaEFA As Boolean) As WSTurma

            ' The search needs both the list and the year; without either, the method goes
            ' straight to creating a class. Callers pass the TurmasSige field, which this method
            ' reloads itself after a creation.
            If Not ListaTurmasSige Is Nothing And Not Ano Is Nothing Then

                ' Each SIGE class is tested first by external ID and then by year, name and cycle
                ' before the next class is tried. An earlier class matching the second rule is
                ' therefore returned ahead of a later class whose ExternalID matches.
                For Each TurmaSige As WSTurma In ListaTurmasSige

                    If Not TurmaSige.ExternalID Is Nothing Then
                        If IsNumeric(TurmaSige.ExternalID) Then
                            ' First rule: the SIGE class is linked to this local class, its
                            ' ExternalID holding IDTurma as text, and its cycle ID equals Ciclo.
                            ' Example: IDTurma 812 matches ExternalID "812" only when Ciclo.ID is
                            ' also the requested cycle.
                            If TurmaSige.ExternalID = CStr(IDTurma) AndAlso TurmaSige.Ciclo IsNot Nothing AndAlso TurmaSige.Ciclo.ID = Ciclo Then

                                If turmaEFA Then
                                    ' For EFA classes, the first 50 characters of the built name
                                    ' must also equal the SIGE name. A mismatch moves on to the
                                    ' next class without trying the second rule on this one.
                                    If Turma.SafeSubstring(0, 50) <> TurmaSige.Nome Then Continue For
                                End If

                                ' When the establishment is known, the matched class is given it
                                ' and saved with False, so an export that calls this once per
                                ' student saves the same class once per student. With IDEscolaSige
                                ' 0 the class is returned untouched.
                                If IDEscolaSige <> 0 Then ' O SIGE está a exigir em obrigatório o establecimento
                                    TurmaSige.EstablecimentoID = IDEscolaSige
                                    Call ws.SalvarTurma(TurmaSige, False)
                                End If

                                Return TurmaSige

                            End If
                        End If
                    End If

                    If TurmaSige Is Nothing Then Continue For
                    If Not TurmaSige.Regime Is Nothing Then
                        If Not TurmaSige.Regime.Nome Is Nothing Then
                            ' The second rule ignores SIGE classes whose regime name is
                            ' PROFISSIONAL in any letter case, so a regular class is never linked
                            ' to one of them by name. The first rule above has no such check.
                            If UCase(TurmaSige.Regime.Nome) = "PROFISSIONAL" Then Continue For
                        End If
                    End If
                    ' Classes lacking a year, name or cycle cannot be compared by the second rule
                    ' and are skipped.
                    If TurmaSige.Ano Is Nothing Or TurmaSige.Nome Is Nothing Or TurmaSige.Ciclo Is Nothing Then Continue For
                    ' Second rule: same SIGE year ID, exact built name and same cycle, i.e. a
                    ' class that exists on SIGE but is not linked by ExternalID.
                    If (TurmaSige.Ano.ID = Ano.ID) And (TurmaSige.Nome = Turma) And (TurmaSige.Ciclo.ID = Ciclo) Then
                        If IDEscolaSige <> 0 Then ' O SIGE está a exigir em obrigatório o establecimento
                            ' The link to the local class is written only together with the
                            ' establishment. With IDEscolaSige 0 the class keeps its ExternalID as
                            ' it was, so the next lookup matches it by name again.
                            TurmaSige.ExternalID = IDTurma
                            TurmaSige.EstablecimentoID = IDEscolaSige
                            Call ws.SalvarTurma(TurmaSige, False)
                        End If
                        Return TurmaSige
                    End If
                Next

            End If

            ' No match: builds a new class linked by ExternalID to the local class, with the given
            ' year, built name and regime. The regime is skipped only when Nothing is passed.
            Dim Aux1 As New WSTurma
            ' The cycle is assigned only when SIGE returns one for the requested ID; otherwise the
            ' new class is saved without a cycle.
            Dim CicloEnsinoSige = ws.GetCiclo(Ciclo)
            If Not CicloEnsinoSige Is Nothing Then
                Aux1.Ciclo = CicloEnsinoSige
            End If

            Aux1.ExternalID = IDTurma
            If IDEscolaSige <> 0 Then ' O SIGE está a exigir em obrigatório o establecimento
                Aux1.EstablecimentoID = IDEscolaSige
            End If


            Aux1.Ano = Ano

            Aux1.Nome = Turma

            If Not Regime Is Nothing Then
                Aux1.Regime = Regime
            End If

            ' The Value of the save result is used below as the ID of the class just saved.
            Dim Aux2 = ws.SalvarTurma(Aux1, True)

            ' Refreshes the field so that the next student of the same class, looked up with
            ' TurmasSige, matches this class by ExternalID instead of creating another one.
            TurmasSige = DaListaTurmasSige(ws)
            ' Returns the class as SIGE stores it rather than Aux1, so the caller gets the ID it
            ' needs for UtilizadorAdicionarTurma.
            Return ws.GetTurma(Aux2.Value)

        End Function


        ''' <summary>
        ''' Loads the identity records of every student with an enrolment in the local class, sorted
        ''' by name, whatever the enrolment situation.
        ''' </summary>
        Private Function DaListaIdentificacoes(IDTurma As Integer) As List(Of IdentAluno)

            Dim LIDS As New List(Of Integer)

            ' Grouping by the student key alone returns each student once, even when the student
            ' has several enrolments in the class.
            Dim Ds As DataSet = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy)). _
                                From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(IDTurma). _
                                ExecuteDataSet()

            For Each dr As DataRow In Ds.Tables(0).Rows
                LIDS.Add(dr("IDAluno"))
            Next

            ' IN over the collected keys, ordered by Nome; the result is a List, so callers can
            ' search it with Find.
            Dim LISTA = InovarDal.DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).[In](LIDS).OrderAsc(IdentAluno.Columns.Nome).ExecuteAsCollection(Of IdentAlunoCollection)

            Return LISTA.GetList

        End Function

        ''' <summary>
        ''' Same identity load for a list of student keys already built, used by the guardian
        ''' exports after they deduplicate the IDs.
        ''' </summary>
        Private Function DaListaIdentificacoes(LIDS As List(Of Integer)) As List(Of IdentAluno)

            Dim LISTA = InovarDal.DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).[In](LIDS).OrderAsc(IdentAluno.Columns.Nome).ExecuteAsCollection(Of IdentAlunoCollection)

            Return LISTA.GetList

        End Function

        ''' <summary>
        ''' EFA variant: student keys come from the EFA enrolments of the class. A student enrolled
        ''' twice appears twice in LIDS, and the IN clause still returns one record for that
        ''' student.
        ''' </summary>
        Private Function DaListaIdentificacoesEFA(IDTurma As Integer) As List(Of IdentAluno)

            Dim LIDS As New List(Of Integer)

            Dim LEFAS = InovarDal.DataAcessFactorys.EFAFactory.GetMatriculasTurma(IDTurma)

            For Each Matricula As InovarDal.EFAOrmModel.Matricula In LEFAS
                LIDS.Add(Matricula.IdAluno)
            Next

            Dim LISTA = InovarDal.DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).[In](LIDS).OrderAsc(IdentAluno.Columns.Nome).ExecuteAsCollection(Of IdentAlunoCollection)

            Return LISTA.GetList

        End Function

        ''' <summary>
        ''' Loads the guardian records for the given keys from the identity database, ordered by
        ''' name, for UpdateFiliacaoSige_Regular.
        ''' </summary>
        Private Function DaListaEncEducacao(LEEs As List(Of Integer)) As List(Of EncarregadoEducacao)

            Dim LISTA = InovarDal.DALIDENT.DB.Select().From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).[In](LEEs).OrderAsc(EncarregadoEducacao.Columns.Nome).ExecuteAsCollection(Of EncarregadoEducacaoCollection)
            Return LISTA.GetList

        End Function

        ''' <summary>
        ''' Same load from the professional-education DAL, whose guardian keys come from its own
        ''' enrolments in UpdateFiliacaoSige_Profissional.
        ''' </summary>
        Private Function DaListaEncEducacao_Profissional(LEEs As List(Of Integer)) As List(Of BriteRix.DAL.EncarregadoEducacao)

            Dim LISTA = BriteRix.DAL.DB.Select().From(BriteRix.DAL.EncarregadoEducacao.Schema).Where(BriteRix.DAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).[In](LEEs).OrderAsc(BriteRix.DAL.EncarregadoEducacao.Columns.Nome).ExecuteAsCollection(Of BriteRix.DAL.EncarregadoEducacaoCollection)
            Return LISTA.GetList

        End Function

        ''' <summary>
        ''' Picks the regime named NORMAL, compared after trimming and upper-casing, so " normal "
        ''' also matches.
        ''' </summary>
        Private Function DaRegimeTurmaNormal(ws As SIGE3WebServiceSoap) As WSRegimeEnsino

            Dim Retorno As New WSRegimeEnsino
            Dim list = ws.GetAllRegimeEnsino()

            For Each reg As WSRegimeEnsino In list
                If UCase(Trim(reg.Nome)) = "NORMAL" Then Return reg
            Next

            ' Without a NORMAL regime, a second request is made and its first regime is returned.
            ' An empty list leaves the blank WSRegimeEnsino created above, which DaTurmaSige still
            ' assigns to a new class because it is not Nothing.
            For Each reg As WSRegimeEnsino In ws.GetAllRegimeEnsino()
                Retorno = reg
                Exit For
            Next

            Return Retorno

        End Function

        ''' <summary>
        ''' Passes the Boolean result of SIGE's PassarTodasParaSemTurma straight through.
        ''' </summary>
        Public Function ColocaAlunosSemTurma(ByVal ws As SIGE3WebServiceSoap) As Boolean Implements ISige3Service.ColocaAlunosSemTurma

            If ws.PassarTodasParaSemTurma() Then
                Return True
            End If

            Return False

        End Function

        ''' <summary>
        ''' Returns the SIGE cycle ID whose name contains the token, falling back to fixed IDs 1 to
        ''' 5 for the five tokens the exports use. Any other token falls off the end of the function
        ''' and yields 0.
        ''' </summary>
        Private Function GetCicloSige(WSCiclo As WSCiclo(), Ciclo As String) As Integer

            For Each Cic As WSCiclo In WSCiclo
                ' InStr with CompareMethod.Text matches regardless of case, and the first cycle in
                ' SIGE's order that contains the token wins. For example, "SECUND" is found inside
                ' a name like "Ensino Secundário", and that cycle's ID is returned.
                If InStr(UCase(Cic.Nome), Ciclo, CompareMethod.Text) <> 0 Then Return Cic.ID
            Next

            ' Reached when no SIGE cycle name contains the token, so the result is never 0 for
            ' these five tokens, and the callers' nonzero checks always hold.
            Select Case Ciclo
                Case "PRÉ"
                    Return 1
                Case "1º"
                    Return 2
                Case "2º"
                    Return 3
                Case "3º"
                    Return 4
                Case "SECUND"
                    Return 5
            End Select

        End Function

        ''' <summary>
        ''' Exports a single enrolment. It resolves cycles, year, class and school, then saves the
        ''' student on SIGE with the student group, escalão and class, plus the photo and exit
        ''' authorisations when asked. Unlike the class export, the first failed save or photo ends
        ''' the method and returns the count reached with the message.
        ''' </summary>
        Public Function CreateUser(url As String, IDMatricula As Integer, IDEscola As Integer, AnoLectivo As Integer, DTOEquivEsc As DTOConfigEscalaoSIGE3, exportarAutorizacaoSaida As Boolean, ExportarEscaloesSase As Boolean, AtualizarFoto As Boolean, PBar As MilaLia.Core.Shared.ProgressReporter) As Tuple(Of Integer, String) Implements ISige3Service.CreateUser

            ' Despite its name, this counts students that were saved and added to the student
            ' group. It is the tuple's first item on every return path.
            Dim processosComErro As Integer = 0

            Try

                Dim horaInicio__ = Now

                If PBar IsNot Nothing Then
                    ' Progress runs from 1 to 7, and the steps reported below are 2 to 6.
                    PBar.SetMinMax(1, 7)
                End If

                Dim ws As SIGE3WebServiceSoapClient = Nothing

                Try
                    ' A connection failure returns 0 and the exception text before any SIGE call
                    ' is made.
                    ws = (New SIGE3WebServiceConn.Sige3Connection).OpenConnection(url)
                Catch ex As Exception
                    Return Tuple.Create(Of Integer, String)(0, ex.ToString)
                End Try

                If PBar IsNot Nothing Then PBar.ReportProgress(2, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » Abriu ligação com o SIGE" + vbCrLf + " - Vai verificar Ciclos de Ensino com o SIGE", "A abrir ligação com o SIGE")

                ' Cycle IDs are resolved once per export and passed to GetAnoECicloSige for every
                ' row.
                Dim wsCiclos() As WSCiclo = ws.GetAllCiclo()
                Dim IDCicloSigePre As Integer = GetCicloSige(wsCiclos, "PRÉ")
                Dim IDCicloSige1Ciclo As Integer = GetCicloSige(wsCiclos, "1º")
                Dim IDCicloSige2Ciclo As Integer = GetCicloSige(wsCiclos, "2º")
                Dim IDCicloSige3Ciclo As Integer = GetCicloSige(wsCiclos, "3º")
                Dim IDCicloSigeSec As Integer = GetCicloSige(wsCiclos, "SECUND")

                Dim servicoLog As New TalroZo.EnsinoBasico.LogService("", "")

                Dim EscolaAbreviatura As String = ""
                ' The guardian name read from this enrolment is passed to GetUtilizador together
                ' with True, while the class exports pass an empty name and False.
                Dim DTOEE As DTOEncEducacao = (New TalroZo.EnsinoBasico.MatriculaService).DaDadosEncarregadoEducacaoPelaMatricula(IDMatricula)

                If PBar IsNot Nothing Then
                    PBar.ReportProgress(3, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » OK do SIGE" + vbCrLf + " - Vai verificar Anos/Turmas/Escalões com o SIGE", "A verificar Anos/Turmas/Escalões SIGE")
                End If

                ' These fields must be filled before GetAnoECicloSige, DaTurmaSige and SetEscalao
                ' run below, since those read them.
                AnosSige = DaListaAnosSige(ws)
                TurmasSige = DaListaTurmasSige(ws)
                EscaloesSige = DaListaEscaloesSige(ws)

                Dim M As New Matricula(IDMatricula)
                Dim oTurma As Turma = New Turma(M.Fk_Turma)

                ' Abbreviation of the school of the enrolment's class for its year. When the
                ' school has none, the empty default goes to BuildNomeTurma.
                Dim DicAbr As Dictionary(Of Integer, String) = servicoLog.DaListaAbreviaturasEscolaSIGE(IDEscola, oTurma.AnoLectivo)

                If DicAbr.ContainsKey(oTurma.Fk_Escola) Then
                    EscolaAbreviatura = DicAbr(oTurma.Fk_Escola)
                End If

                Dim I As IdentAluno = New IdentAluno(M.Fk_Aluno)

                ' Postal-code hash built from this single student's postal-code ID and handed to
                ' GetUtilizador.
                Dim cpos = TalroZo.EnsinoBasico.UtilService.HashCodigoPostal(New Integer() {I.Id_Codigo_Postal})

                If PBar IsNot Nothing Then
                    PBar.ReportProgress(4, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » OK do SIGE" + vbCrLf + " - Vai carregar dados do aluno (Inovar)", "A carregar dados do aluno (Inovar)")
                End If

                ' Every column is grouped, so the query acts like a DISTINCT. The joins through
                ' OfertaCurricular and MatrizCurricular can repeat the enrolment once per
                ' curricular offer, and those repeats collapse to one row. Offers leading to
                ' courses of different levels still give one row each, and the student is exported
                ' once per row.
                Dim Ds As DataSet = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate(Matricula.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                           New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), _
                                           New Aggregate(Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy), _
                                           New Aggregate(Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy), _
                                           New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                                           New Aggregate(Matricula.EscalaoAseColumn, "EscalaoSASE", AggregateFunction.GroupBy), _
                                           New Aggregate(Matricula.AutorizaSairAlmocoColumn, "AutorizaAlmoco", AggregateFunction.GroupBy), _
                                           New Aggregate(Matricula.AutorizaSairLivreColumn, "AutorizaLivre", AggregateFunction.GroupBy), _
                                           New Aggregate(Matricula.AutorizaSairAcompanhadoColumn, "AutorizaSairAcompanhado", AggregateFunction.GroupBy), _
                                           New Aggregate(Matricula.AutorizaSairFurosColumn, "AutorizaSairFuros", AggregateFunction.GroupBy), _
                                           New Aggregate(Matricula.AutorizaSairIntervalosColumn, "AutorizaSairIntervalos", AggregateFunction.GroupBy), _
                                           New Aggregate(Matricula.AutorizaSairTempoColumn, "AutorizaUltimoTempo", AggregateFunction.GroupBy), _
                                           New Aggregate(Curso.Fk_NivelEnsinoColumn, "IDNivel", AggregateFunction.GroupBy), _
                                           New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)). _
                                          From(Turma.Schema). _
                                          InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn). _
                                          InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn). _
                                          InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn). _
                                          InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn). _
                                          Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet

                Dim RegimeTurmaNormal As New WSRegimeEnsino
                RegimeTurmaNormal = DaRegimeTurmaNormal(ws)

                Dim ListaGrupos As New List(Of WSUtilizadorGrupo)
                ' Falls back to group ID 1 when SIGE has no group of type aluno; otherwise the
                ' first such group is used.
                Dim pIDGrupoAluno As Integer = 1
                Dim pGrupos = ws.GetAllGrupo

                For Each G As WSUtilizadorGrupo In pGrupos
                    If G.Tipo = UtilizadorGrupoTipos.aluno Then
                        pIDGrupoAluno = G.ID
                        ListaGrupos.Add(G)
                        Exit For
                    End If
                Next

                For Each dr As DataRow In Ds.Tables(0).Rows

                    Dim TurmaAlunoSige As New WSTurma
                    Dim WSAno As New WSAno
                    Dim pIDCicloEnsino As Integer = 3

                    ' IDAno defaults to 0 when the row lacks it. That value matches none of
                    ' GetAnoECicloSige's year cases, so levels that switch on idAno keep a blank
                    ' WSAno.
                    Dim tupleAnoCiclo = GetAnoECicloSige(ws, AnoLectivo, dr("IDNivel"), Data.DataRows.Try(dr, "IDAno", 0), IDCicloSigePre, IDCicloSige1Ciclo, IDCicloSige2Ciclo, IDCicloSige3Ciclo, IDCicloSigeSec)
                    WSAno = tupleAnoCiclo.Item1
                    pIDCicloEnsino = tupleAnoCiclo.Item2

                    With I

                        If I IsNot Nothing Then

                            ' The local student key, as text, is the external ID that links the
                            ' SIGE user to this student; UpdateFiliacaoSige looks users up by the
                            ' same key.
                            Dim pExt As String = .Pk_IdentAluno

                            '3. Ver se Turma está no SIGE!!!
                            '4. Ver se Utilizador existe, senão cria
                            '5. Cria Turma do Utilizador

                            Dim NomeTurma As String = Data.DataRows.Try(Of String)(dr, "Designacao", "")
                            ' The SIGE class name combines the local designation with the school
                            ' abbreviation through BuildNomeTurma, and DaTurmaSige compares names
                            ' against this built form.
                            Dim NomeTurmaSige As String = Sige3_UserHelper.BuildNomeTurma(NomeTurma, EscolaAbreviatura)
                            ' Resolved from the enrolment's class, not from IDEscola; the result
                            ' is 0 when no establishment matches.
                            Dim IDsMISIturma As Integer = GetIDsEscolasMISI_SIGE(ws, oTurma.Pk_Turma, False)

                            If PBar IsNot Nothing Then
                                PBar.ReportProgress(5, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » Carregou dados do aluno (Inovar)" + vbCrLf + " - Vai enviar dados para o SIGE", "A preparar dados para envio")
                            End If

                            ' Without a designation, no class is looked up or created. The blank
                            ' WSTurma stays, so UtilizadorAdicionarTurma below receives its
                            ' default ID.
                            If NomeTurma <> "" Then
                                TurmaAlunoSige = DaTurmaSige(ws, TurmasSige, WSAno, NomeTurmaSige, pIDCicloEnsino, RegimeTurmaNormal, oTurma.Pk_Turma, IDsMISIturma, False)
                            End If

                            Dim Processo = .NumeroProcesso
                            ' GetUtilizador supplies the WSUtilizador filled for this student,
                            ' using the establishment ID and the postal-code hash prepared above.
                            Dim ResUt = Sige3_UserHelper.GetUtilizador(ws, I, pExt, IDsMISIturma, DTOEE.Nome, True, cpos)
                            Dim WSUt As WSUtilizador = ResUt.Item1
                            Dim IsEdit As Boolean = ResUt.Item2

                            ' Exit authorisations are taken from the Matricula entity here; the
                            ' class export passes the DataRow instead.
                            If exportarAutorizacaoSaida Then
                                Sige3_UserHelper.SetAutorizacoesSaida(WSUt, M)
                            End If

                            Dim ResSave = ws.SalvarUtilzador2(WSUt)
                            Dim IDUser As ResultOfInt64

                            ' A failed save stops the whole export at once, returning the students
                            ' saved so far and SIGE's message.
                            If ResSave.Ok Then
                                IDUser = ResSave
                            Else
                                Return Tuple.Create(Of Integer, String)(processosComErro, ResSave.Message)
                            End If

                            ' The user is added to the student group before being counted. If
                            ' AddGroupToUser throws, the count stays unchanged and the outer Catch
                            ' reports the error.
                            ws.AddGroupToUser(IDUser.Value, pIDGrupoAluno)
                            processosComErro += 1

                            If ExportarEscaloesSase = True Then
                                ' Hands the row's SASE escalão, the DTOEquivEsc configuration and
                                ' the EscaloesSige cache to SetEscalao for this user.
                                Sige3_UserHelper.SetEscalao(ws, dr("EscalaoSASE"), IDUser, DTOEquivEsc, EscaloesSige)
                            End If

                            ws.UtilizadorAdicionarTurma(IDUser.Value, TurmaAlunoSige.ID)

                            If AtualizarFoto = True Then
                                ' A failed photo also ends the export, although the user, group,
                                ' escalão and class were already saved.
                                Dim resSetFoto = Sige3_UserHelper.SetFoto(ws, .Pk_IdentAluno, IDUser.Value, .NumeroProcesso, .Nome)
                                If Not resSetFoto.IsValid Then
                                    Return Tuple.Create(Of Integer, String)(processosComErro, resSetFoto.Message)
                                End If
                            End If

                            If PBar IsNot Nothing Then
                                PBar.ReportProgress(6, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » OK do SIGE", "A comunicar com o SIGE")
                            End If

                        End If

                    End With

                Next

            Catch ex As Exception
                ' Any other exception, including those from the web service calls, returns the
                ' count reached and the full exception text.
                Return Tuple.Create(Of Integer, String)(processosComErro, ex.ToString)
            End Try
            ' Success path: the count and an empty message.
            Return Tuple.Create(Of Integer, String)(processosComErro, "")

        End Function

        ''' <summary>
        ''' Exports every enrolment of a local class that is not in situation 7, one student at a
        ''' time. A failure for one student is appended to a message and the loop continues. The
        ''' result pairs the number saved with all accumulated errors, and only a connection failure
        ''' returns early.
        ''' </summary>
        Public Function CreateUsers_PelaTurma(url As String, NomeEscolaTurma As String, IDTurma As Integer, ExportarEscaloesSase As Boolean, IdEscola As Integer, AnoLectivo As Integer, DTOEquivEsc As DTOConfigEscalaoSIGE3, exportarAutorizacaoSaida As Boolean, AtualizarFoto As Boolean, PBar As MilaLia.Core.Shared.ProgressReporter) As Tuple(Of Integer, String) Implements ISige3Service.CreateUsers_PelaTurma

            Dim servicoUtil = New UtilService()
            Dim processosComErro As Integer = 0
            Dim MsgErroGeralExportaçãoProcessos As String = ""

            Dim numeroProcessoEducando As Integer = 0

            Dim horaInicio__ = Now
            Dim NomeTurmaSigeActualTelerikReporting As String = (New TalroZo.EnsinoBasico.TurmaService).DaNomeTurmaParaImpressao(IDTurma, True)

            Dim dsMatriculas As System.Data.DataSet

            ' Same DISTINCT-style grouping as CreateUser, filtered by class and excluding
            ' enrolment situation 7. IDSituacao is added for the situation check below, and this
            ' query runs before the connection is opened.
            dsMatriculas = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate(Matricula.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                       New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                                       New Aggregate(Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy),
                                       New Aggregate(Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.EscalaoAseColumn, "EscalaoSASE", AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.AutorizaSairAlmocoColumn, "AutorizaAlmoco", AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.AutorizaSairLivreColumn, "AutorizaLivre", AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.AutorizaSairTempoColumn, "AutorizaUltimoTempo", AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.AutorizaSairAcompanhadoColumn, "AutorizaSairAcompanhado", AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.AutorizaSairFurosColumn, "AutorizaSairFuros", AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.AutorizaSairIntervalosColumn, "AutorizaSairIntervalos", AggregateFunction.GroupBy),
                                       New Aggregate(Curso.Fk_NivelEnsinoColumn, "IDNivel", AggregateFunction.GroupBy),
                                       New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy),
                                       New Aggregate(Matricula.ExtraColumn, "Extra", AggregateFunction.GroupBy)).
                                       From(Turma.Schema).
                                       InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                       InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                       InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                       InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                                       Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).ExecuteDataSet()
            ' Fixed progress maximum; per-student steps start at 5 and rise by one for each
            ' exported student.
            Dim numeroProcessos As Integer = 45

            If PBar IsNot Nothing Then
                PBar.SetMinMax(1, numeroProcessos)
            End If

            ' Muda estado para - Enviar para o SIGE
            Dim ws As SIGE3WebServiceSoapClient = Nothing
            Try
                ' On a connection failure nothing has been sent, and the tuple carries 0 and the
                ' exception text.
                ws = (New SIGE3WebServiceConn.Sige3Connection).OpenConnection(url)
            Catch ex As Exception
                Return Tuple.Create(Of Integer, String)(0, ex.ToString)
            End Try

            If PBar IsNot Nothing Then PBar.ReportProgress(2, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » Abriu ligação com o SIGE" + vbCrLf + " - Vai verificar Ciclos de Ensino com o SIGE", "A abrir ligação com o SIGE")

            Dim wsCiclos() As WSCiclo = ws.GetAllCiclo
            Dim IDCicloSigePre As Integer = GetCicloSige(wsCiclos, "PRÉ")
            Dim IDCicloSige1Ciclo As Integer = GetCicloSige(wsCiclos, "1º")
            Dim IDCicloSige2Ciclo As Integer = GetCicloSige(wsCiclos, "2º")
            Dim IDCicloSige3Ciclo As Integer = GetCicloSige(wsCiclos, "3º")
            Dim IDCicloSigeSec As Integer = GetCicloSige(wsCiclos, "SECUND")

            'Vou ter que buscar todos os anos (2010/2011/2012) logo aqui ... 
            AnosSige = DaListaAnosSige(ws)
            ' Loaded before the row loop, because GetAnoECicloSige, DaTurmaSige and SetEscalao
            ' read these fields. DaAnoSige and DaTurmaSige also refresh them as records are
            ' created.
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(ws)

            If PBar IsNot Nothing Then
                PBar.ReportProgress(3, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » OK do SIGE" + vbCrLf + " - Vai verificar Anos/Turmas/Escalões com o SIGE", "A verificar Anos/Turmas/Escalões SIGE")
            End If

            Dim ListaGrupos As New List(Of WSUtilizadorGrupo)
            Dim pIDGrupoAluno As Integer = 1
            ' As in CreateUser, the first group of type aluno is used, or ID 1 when SIGE has none.
            Dim pGrupos = ws.GetAllGrupo

            For Each G As WSUtilizadorGrupo In pGrupos
                If G.Tipo = UtilizadorGrupoTipos.aluno Then
                    pIDGrupoAluno = G.ID
                    ListaGrupos.Add(G)
                    Exit For
                End If
            Next

            ' Identity records of all students in the class, loaded once and searched by key for
            ' each row.
            Dim listaI As List(Of IdentAluno) = DaListaIdentificacoes(IDTurma)

            ' One postal-code hash for the whole class, shared by every GetUtilizador call.
            Dim cpos = TalroZo.EnsinoBasico.UtilService.HashCodigoPostal(listaI.Select(Function(x) x.Id_Codigo_Postal))

            Dim WSReg As New WSRegimeEnsino

            WSReg = DaRegimeTurmaNormal(ws)

            If PBar IsNot Nothing Then
                PBar.ReportProgress(4, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » OK do SIGE" + vbCrLf + " - Vai carregar dados dos alunos (Inovar) (" & NomeTurmaSigeActualTelerikReporting & ")", "A carregar dados do aluno (Inovar) (" & NomeTurmaSigeActualTelerikReporting & ")")
            End If

            Dim aa As Integer = 5

            For Each dr As DataRow In dsMatriculas.Tables(0).Rows
                ' Each row has its own Try, so an exception for one student is written into the
                ' message and the next row still runs.
                Try
                    Dim TurmaAlunoSige As New WSTurma
                    Dim WSAno As New WSAno
                    Dim pIDCicloEnsino As Integer = 3

                    Dim tupleAnoCiclo = GetAnoECicloSige(ws, AnoLectivo, dr("IDNivel"), Data.DataRows.Try(dr, "IDAno", 0), IDCicloSigePre, IDCicloSige1Ciclo, IDCicloSige2Ciclo, IDCicloSige3Ciclo, IDCicloSigeSec)
                    WSAno = tupleAnoCiclo.Item1
                    pIDCicloEnsino = tupleAnoCiclo.Item2

                    ' Reset per row, so an error raised before the student is found is reported
                    ' under process 0 and not under the previous student's number.
                    numeroProcessoEducando = 0

                    Dim auxI As IdentAluno = Nothing

                    Dim IDAluno As Integer = dr("IDAluno")
                    If IDAluno <> 0 Then
                        ' A row whose student key is 0, or has no identity record, is skipped
                        ' without any message.
                        auxI = listaI.Find(Function(V) V.Pk_IdentAluno = IDAluno)
                    End If

                    If auxI IsNot Nothing Then

                        numeroProcessoEducando = auxI.NumeroProcesso

                        ' emTFD is True for enrolment situations 2, 3, 7 and 10. A null situation
                        ' becomes 0 through TryGetValue and counts as False.
                        Dim emTFD = {2, 3, 7, 10}.Contains(servicoUtil.TryGetValue(Of Integer)(dr("IDSituacao"), 0))
                        Dim ext As String = auxI.Pk_IdentAluno
                        If emTFD Then
                            ' For those situations, only students already present on SIGE under
                            ' their external ID are updated. A student not found there is skipped,
                            ' so this export never creates such users.
                            Dim su = ws.GetUtilizadorByExternalID(ext)
                            If su Is Nothing Then
                                Continue For
                            End If
                        End If

                        Dim NomeTurma As String = ""

                        If Not dr("Designacao") Is DBNull.Value Then
                            NomeTurma = dr("Designacao")
                        End If

                        ' The name part comes from the NomeEscolaTurma supplied by the caller, not
                        ' from the abbreviation lookup that CreateUser does.
                        Dim NomeTurmaSige As String = Sige3_UserHelper.BuildNomeTurma(NomeTurma, NomeEscolaTurma)

                        ' IDTurma is the same for every row, so each call returns the same
                        ' establishment ID after fetching the full establishment list again.
                        Dim IDsMISIturma As Integer = GetIDsEscolasMISI_SIGE(ws, IDTurma, False)

                        If NomeTurma <> "" Then
                            ' The first student of a new class creates it on SIGE. DaTurmaSige
                            ' then reloads TurmasSige, so later rows find that class by
                            ' ExternalID.
                            TurmaAlunoSige = DaTurmaSige(ws, TurmasSige, WSAno, NomeTurmaSige, pIDCicloEnsino, WSReg, IDTurma, IDsMISIturma, False)
                        End If
                        Dim IsEdit As Boolean = True

                        Dim Processo = auxI.NumeroProcesso

                        '6. Ver se User existe, senão cria
                        Dim resutilizador = Sige3_UserHelper.GetUtilizador(ws, auxI, ext, IDsMISIturma, "", False, cpos)
                        ' Unlike CreateUser, no guardian name is passed and the last flag is
                        ' False.
                        Dim WSUt As WSUtilizador = resutilizador.Item1
                        Dim editado As Boolean = resutilizador.Item2

                        If exportarAutorizacaoSaida Then
                            ' Exit authorisations are read from the grouped row's columns.
                            Sige3_UserHelper.SetAutorizacoesSaida(WSUt, dr)
                        End If

                        Dim resSave = ws.SalvarUtilzador2(WSUt)

                        Dim IDUser As ResultOfInt64

                        If resSave.Ok Then
                            IDUser = resSave
                        Else
                            ' The first error starts the text without a leading line break, and
                            ' later ones are appended after vbCrLf. Each one is headed by the
                            ' process number and name.
                            If Trim(MsgErroGeralExportaçãoProcessos) = "" Then
                                MsgErroGeralExportaçãoProcessos = "#### Processo » " & auxI.NumeroProcesso & "; Nome » " & auxI.Nome & " ####" & vbCrLf & resSave.Message & vbCrLf
                            Else
                                MsgErroGeralExportaçãoProcessos = MsgErroGeralExportaçãoProcessos & vbCrLf & "#### Processo » " & auxI.NumeroProcesso & "; Nome » " & auxI.Nome & " ####" & vbCrLf & resSave.Message & vbCrLf
                            End If
                            ' The student is skipped after a failed save, but a class that
                            ' DaTurmaSige created above stays on SIGE.
                            Continue For
                        End If

                        ' A student is counted only after the save succeeds and the student group
                        ' is added.
                        ws.AddGroupToUser(IDUser.Value, pIDGrupoAluno)

                        'Processos onde exporto:
                        processosComErro += 1

                        'Coloca Escalão Sase
                        If ExportarEscaloesSase = True Then
                            ' The SASE mapping is skipped for students in the listed situations;
                            ' they get the configured regular normal escalão below instead.
                            If Not emTFD Then
                                Sige3_UserHelper.SetEscalao(ws, dr("EscalaoSASE"), IDUser, DTOEquivEsc, EscaloesSige)
                            End If
                        End If

                        If emTFD = True Then
                            ' DTOEquivEsc must not be Nothing when such a student is present,
                            ' because its PK_EscalaoSIGENormal_Regular is read here even when
                            ' ExportarEscaloesSase is False.
                            ws.SetEscalao(IDUser.Value, DTOEquivEsc.PK_EscalaoSIGENormal_Regular)
                        End If

                        'Adiciona Turma ao Utilizador
                        ws.UtilizadorAdicionarTurma(IDUser.Value, TurmaAlunoSige.ID)

                        'Coloca Foto
                        If AtualizarFoto = True Then
                            ' Photo failures are recorded without a process header and do not stop
                            ' the student, whose data is already saved.
                            Dim reso = Sige3_UserHelper.SetFoto(ws, IDAluno, IDUser.Value, auxI.NumeroProcesso, auxI.Nome)
                            If Not reso.IsValid Then
                                If Trim(MsgErroGeralExportaçãoProcessos) = "" Then
                                    MsgErroGeralExportaçãoProcessos = reso.Message & vbCrLf
                                Else
                                    MsgErroGeralExportaçãoProcessos = MsgErroGeralExportaçãoProcessos & vbCrLf & reso.Message & vbCrLf
                                End If
                            End If
                        End If

                        If PBar IsNot Nothing Then
                            ' aa, which starts at 5, is the progress position reported for this
                            ' student.
                            PBar.ReportProgress(aa, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » OK do SIGE (" & auxI.NumeroProcesso & ")", "A comunicar com o SIGE (Turma: " & NomeTurmaSige & " Proc.: " & auxI.NumeroProcesso & ")")
                        End If
                        aa += 1

                    End If

                Catch ex As Exception

                    ' The header uses numeroProcessoEducando, which is 0 when the failure happened
                    ' before the student was found.
                    If Trim(MsgErroGeralExportaçãoProcessos) = "" Then
                        MsgErroGeralExportaçãoProcessos = "#### Processo » " & numeroProcessoEducando & " ####" & vbCrLf & ex.ToString & vbCrLf
                    Else
                        MsgErroGeralExportaçãoProcessos = MsgErroGeralExportaçãoProcessos & vbCrLf & "#### Processo » " & numeroProcessoEducando & " ####" & vbCrLf & ex.ToString & vbCrLf
                    End If

                End Try

            Next

            ' Returns the number saved and every accumulated error. An empty message means no
            ' save, photo or exception error was recorded, though silently skipped rows leave no
            ' trace.
            Return Tuple.Create(Of Integer, String)(processosComErro, MsgErroGeralExportaçãoProcessos)

        End Function

        ''' <summary>
        ''' Exports the EFA students of a class, or the EFA enrolments of one student when IDAluno
        ''' is set, into the SIGE year named EFA. The cycle comes from the course's Niveis text, and
        ''' exit authorisations are granted rather than read. Every saved student gets the
        ''' configured regular normal escalão, and per-student failures are gathered as in
        ''' CreateUsers_PelaTurma.
        ''' </summary>
        Public Function CreateUsers_PelaTurmaEFA(url As String, NomeEscolaTurma As String, IDTurma As Integer, exportarAutorizacaoSaida As Boolean, atualizarFoto As Boolean, Utilizador As String, IP As String, PBar As MilaLia.Core.Shared.ProgressReporter, Optional IDAluno As Integer = 0) As Tuple(Of Integer, String) Implements ISige3Service.CreateUsers_PelaTurmaEFA

            Dim horaInicio__ = Now

            ' Inicio ... Vai buscar a Turma
            Dim sqlString = "select T.Id IDTurma, t.IdEscola IDEscola, t.NomeReferencial Designacao, t.Designacao Nome, Niveis, IdAluno IDAluno " & _
                "from EFA_Turma T " & _
                "join C_Curso On T.IdTipologia = Pk_Curso " & _
                "join EFA_Matricula M on T.Id = M.IdTurma "

            ' With IDAluno set, the rows cover every EFA class of that student, yet listaI, the
            ' school and the SIGE class below still come from IDTurma. A row is therefore exported
            ' only when the student is among IDTurma's enrolments.
            If IDAluno = 0 Then
                sqlString += "where T.Id = " & IDTurma
            Else
                sqlString += "where M.IdAluno = " & IDAluno
            End If

            ' Runs on the database chosen by BdItem 5 and returns one row per EFA enrolment,
            ' joined with its class and course, carrying the school, both class names and Niveis.
            Dim dt As DataTable = SQL.Q(CType(5, MilaLia.Core.Shared.BdItem), sqlString, SQL.EmptyParam)

            Dim numeroProcessos As Integer = 40

            If PBar IsNot Nothing Then
                PBar.SetMinMax(1, numeroProcessos)
            End If

            ' Muda estado para - Enviar para o SIGE
            Dim ws As SIGE3WebServiceSoapClient = Nothing
            Try
                ws = (New SIGE3WebServiceConn.Sige3Connection).OpenConnection(url)
            Catch ex As Exception
                Return Tuple.Create(Of Integer, String)(0, ex.ToString)
            End Try

            If PBar IsNot Nothing Then
                PBar.ReportProgress(2, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » Abriu ligação com o SIGE" + vbCrLf + " - Vai verificar Ciclos de Ensino com o SIGE", "A abrir ligação com o SIGE")
            End If

            Dim wsCiclos() As WSCiclo = ws.GetAllCiclo
            Dim IDCicloSigePre As Integer = GetCicloSige(wsCiclos, "PRÉ")
            Dim IDCicloSige1Ciclo As Integer = GetCicloSige(wsCiclos, "1º")
            Dim IDCicloSige2Ciclo As Integer = GetCicloSige(wsCiclos, "2º")
            Dim IDCicloSige3Ciclo As Integer = GetCicloSige(wsCiclos, "3º")
            Dim IDCicloSigeSec As Integer = GetCicloSige(wsCiclos, "SECUND")

            If PBar IsNot Nothing Then
                PBar.ReportProgress(3, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » OK do SIGE" + vbCrLf + " - Vai verificar Anos/Turmas/Escalões com o SIGE", "A verificar Anos/Turmas/Escalões SIGE")
            End If

            'Vou ter que buscar todos os anos (2010/2011/2012) logo aqui ... 
            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(ws)

            ' This designation is used only in the progress text.
            Dim NomeTurmaSigeActualTelerikReporting As String = InovarDal.DataAcessFactorys.EFAFactory.GetTurmaById(IDTurma).Designacao

            If PBar IsNot Nothing Then
                PBar.ReportProgress(4, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) & " » OK do SIGE" & vbCrLf & " - Vai carregar dados dos alunos (Inovar) (" & NomeTurmaSigeActualTelerikReporting & ")", "A carregar dados do aluno (Inovar) (" & NomeTurmaSigeActualTelerikReporting & ")")
            End If

            ' Student identities come from the EFA enrolments of IDTurma; a row whose student is
            ' not in this list is skipped.
            Dim listaI As List(Of IdentAluno) = DaListaIdentificacoesEFA(IDTurma)

            Dim cpos = TalroZo.EnsinoBasico.UtilService.HashCodigoPostal(listaI.Select(Function(x) x.Id_Codigo_Postal))

            Dim processosComErro As Integer = 0
            Dim MsgErroGeralExportaçãoProcessos As String = ""

            Dim WSReg As New WSRegimeEnsino

            WSReg = DaRegimeTurmaNormal(ws)

            Dim ListaGrupos As New List(Of WSUtilizadorGrupo)
            Dim pIDGrupoAluno As Integer = 1
            Dim pGrupos = ws.GetAllGrupo

            For Each G As WSUtilizadorGrupo In pGrupos
                If G.Tipo = UtilizadorGrupoTipos.aluno Then
                    pIDGrupoAluno = G.ID
                    ListaGrupos.Add(G)
                    Exit For
                End If
            Next

            ' Year of the active AnoLectivo record, or 2012 when none is active; it only selects
            ' which escalão configuration is read.
            Dim AnoLectivoAtual = 2012
            Dim al = New AnoLectivo(AnoLectivo.Columns.Activo, True)
            If Not al.IsNew Then
                AnoLectivoAtual = al.Ano
            End If
            ' Loads the escalão configuration of school ID 1 for that year; only its regular
            ' normal escalão is used below.
            Dim EquivalenciaEscala As DTOConfigEscalaoSIGE3 = DaEquivalenciaEscaloesSIGE3(1, AnoLectivoAtual)

            Dim aa As Integer = 5

            Dim servicoLog = New TalroZo.EducacaoFormacaoAdultos.LogService(Utilizador, IP)

            For Each dr As DataRow In dt.Rows

                Dim numeroProcessoEducando As Integer = 0

                Try

                    Dim TurmaAlunoSige As New WSTurma
                    Dim WSAno As New WSAno
                    Dim pIDCicloEnsino As Integer = 3

                    ' Maps the Niveis text to a cycle: "1" gives the 1st cycle, "1 2" or "2" the
                    ' 2nd, "2 3" or "3" the 3rd, and "4" secondary. Any other text, including a
                    ' missing value, takes the 3rd-cycle ID. Example: "2 3" gives
                    ' IDCicloSige3Ciclo.
                    Select Case Data.DataRows.Try(Of String)(dr, "Niveis", "")
                        Case "1"
                            If Not IDCicloSige1Ciclo = 0 Then pIDCicloEnsino = IDCicloSige1Ciclo
                        Case "1 2", "2"
                            If Not IDCicloSige2Ciclo = 0 Then pIDCicloEnsino = IDCicloSige2Ciclo
                        Case "2 3", "3"
                            If Not IDCicloSige3Ciclo = 0 Then pIDCicloEnsino = IDCicloSige3Ciclo
                        Case "4"
                            If Not IDCicloSigeSec = 0 Then pIDCicloEnsino = IDCicloSigeSec
                        Case Else
                            pIDCicloEnsino = IDCicloSige3Ciclo
                    End Select

                    ' Every EFA student uses the SIGE year named EFA, which is created on the
                    ' first call if SIGE has none.
                    WSAno = DaAnoSige(ws, AnosSige, "EFA")

                    Dim auxI As InovarDal.DALIDENT.IdentAluno = Nothing
                    Dim IDAlunoLinha As Integer = dr("IDAluno")
                    If IDAlunoLinha <> 0 Then auxI = listaI.Find(Function(V) V.Pk_IdentAluno = IDAlunoLinha)

                    If auxI IsNot Nothing Then

                        numeroProcessoEducando = auxI.NumeroProcesso

                        ' The class name joins the row's Nome, the EFA designation, with its
                        ' Designacao, the NomeReferencial column, without a separator. For
                        ' example, Nome "A" with Designacao "X1" gives "AX1".
                        Dim NomeTurma = Data.DataRows.Try(dr, "Nome")
                        If Not Data.DataRows.Try(dr, "Designacao") = "" Then
                            NomeTurma += Data.DataRows.Try(dr, "Designacao")
                        End If
                        Dim NomeTurmaSige As String = Sige3_UserHelper.BuildNomeTurma(NomeTurma, NomeEscolaTurma)

                        ' True makes the school come from the EFA class record.
                        Dim IDsMISIturma As Integer = GetIDsEscolasMISI_SIGE(ws, IDTurma, True)

                        If NomeTurma <> "" Then
                            ' The EFA flag adds the 50-character name check to DaTurmaSige's
                            ' ExternalID match.
                            TurmaAlunoSige = DaTurmaSige(ws, TurmasSige, WSAno, NomeTurmaSige, pIDCicloEnsino, WSReg, IDTurma, IDsMISIturma, True)
                        End If
                        Dim IsEdit As Boolean = True

                        Dim Processo = auxI.NumeroProcesso

                        '6. Ver se User existe, senão cria
                        Dim resUt = Sige3_UserHelper.GetUtilizador(ws, auxI, auxI.Pk_IdentAluno, IDsMISIturma, "", False, cpos)
                        Dim WSUt As WSUtilizador = resUt.Item1
                        Dim editado As Boolean = resUt.Item2

                        'Abrir Escolhas
                        If exportarAutorizacaoSaida Then
                            ' When the flag is on, free exit and last-period exit are granted to
                            ' every EFA student without reading any enrolment value.
                            WSUt.SaidaLivre = True
                            WSUt.SaidaUltimoTempo = True
                            ' An EFA enrolment holds no lunch authorisation, so EFA students get it
                            ' with the other exits, as Sige3Service's EFA export gives them.
                            WSUt.AutorizaSaidaAlmoco = True
                        End If

                        Dim resSave = ws.SalvarUtilzador2(WSUt)

                        Dim IDUser As Int64

                        If resSave.Ok Then
                            IDUser = resSave.Value
                        Else
                            If Trim(MsgErroGeralExportaçãoProcessos) = "" Then
                                MsgErroGeralExportaçãoProcessos = "#### Processo » " & auxI.NumeroProcesso & "; Nome » " & auxI.Nome & " ####" & vbCrLf & resSave.Message & vbCrLf
                            Else
                                MsgErroGeralExportaçãoProcessos = MsgErroGeralExportaçãoProcessos & vbCrLf & "#### Processo » " & auxI.NumeroProcesso & "; Nome » " & auxI.Nome & " ####" & vbCrLf & resSave.Message & vbCrLf
                            End If
                            Continue For
                        End If

                        ws.AddGroupToUser(IDUser, pIDGrupoAluno)

                        processosComErro += 1

                        ' The regular normal escalão from the configuration is set whenever both
                        ' it and the user ID are nonzero; EFA students get no SASE mapping.
                        Dim ID_Escalao_SIGE_Normal_Regular As Integer = EquivalenciaEscala.PK_EscalaoSIGENormal_Regular
                        If ID_Escalao_SIGE_Normal_Regular <> 0 And IDUser <> 0 Then
                            ws.SetEscalao(IDUser, ID_Escalao_SIGE_Normal_Regular)
                        End If

                        ws.UtilizadorAdicionarTurma(IDUser, TurmaAlunoSige.ID)

                        If atualizarFoto = True Then
                            Dim reso = Sige3_UserHelper.SetFoto(ws, IDAlunoLinha, IDUser, auxI.NumeroProcesso, auxI.Nome)
                            If Not reso.IsValid Then
                                If Trim(MsgErroGeralExportaçãoProcessos) = "" Then
                                    MsgErroGeralExportaçãoProcessos = reso.Message & vbCrLf
                                Else
                                    MsgErroGeralExportaçãoProcessos = MsgErroGeralExportaçãoProcessos & vbCrLf & reso.Message & vbCrLf
                                End If
                            End If
                        End If

                        ' An audit entry is written only when a user name was supplied.
                        If Trim(Utilizador) <> "" Then servicoLog.SetLog("ATUALIZOU ALUNOS SIGE", "Atualizou aluno PK:" & auxI.Pk_IdentAluno & ", Foto:" & atualizarFoto & "", Nothing, "")

                        If PBar IsNot Nothing Then
                            PBar.ReportProgress(aa, UtilService.GetContagemDiferencaEntreHoras(horaInicio__, Now) + " » OK do SIGE (" & auxI.NumeroProcesso & ")", "A comunicar com o SIGE (Turma: " & NomeTurmaSige & " Proc.: " & auxI.NumeroProcesso & ")")
                        End If
                        aa += 1

                    End If

                Catch ex As Exception

                    If Trim(MsgErroGeralExportaçãoProcessos) = "" Then
                        MsgErroGeralExportaçãoProcessos = "#### Processo » " & numeroProcessoEducando & " ####" & vbCrLf & ex.ToString & vbCrLf
                    Else
                        MsgErroGeralExportaçãoProcessos = MsgErroGeralExportaçãoProcessos & vbCrLf & "#### Processo » " & numeroProcessoEducando & " ####" & vbCrLf & ex.ToString & vbCrLf
                    End If

                End Try

            Next

            Return Tuple.Create(Of Integer, String)(processosComErro, MsgErroGeralExportaçãoProcessos)

        End Function

        ''' <summary>
        ''' Exports the students of a class at the levels handled below, with no progress reporting
        ''' and no per-row error handling. The first failed save returns the count so far with
        ''' SIGE's message. Any exception after the connection opens leaves the method.
        ''' </summary>
        Public Function CreateUsers_PelaTurmaProfij(url As String, NomeEscolaTurma As String, IDTurma As Integer) As Tuple(Of Integer, String) Implements ISige3Service.CreateUsers_PelaTurmaProfij

            Dim ws As SIGE3WebServiceSoapClient = Nothing

            Try
                ws = (New SIGE3WebServiceConn.Sige3Connection).OpenConnection(url)
            Catch ex As Exception
                Return Tuple.Create(Of Integer, String)(0, ex.ToString)
            End Try

            Dim wsCiclos() As WSCiclo = ws.GetAllCiclo
            Dim IDCicloSigePre As Integer = GetCicloSige(wsCiclos, "PRÉ")
            Dim IDCicloSige1Ciclo As Integer = GetCicloSige(wsCiclos, "1º")
            Dim IDCicloSige2Ciclo As Integer = GetCicloSige(wsCiclos, "2º")
            Dim IDCicloSige3Ciclo As Integer = GetCicloSige(wsCiclos, "3º")
            Dim IDCicloSigeSec As Integer = GetCicloSige(wsCiclos, "SECUND")

            'Vou ter que buscar todos os anos (2010/2011/2012) logo aqui ... 
            AnosSige = DaListaAnosSige(ws)
            TurmasSige = DaListaTurmasSige(ws)
            EscaloesSige = DaListaEscaloesSige(ws)

            Dim listaI As List(Of IdentAluno) = DaListaIdentificacoes(IDTurma)

            Dim cpos = TalroZo.EnsinoBasico.UtilService.HashCodigoPostal(listaI.Select(Function(x) x.Id_Codigo_Postal))

            Dim processosComErro As Integer = 0

            ' Unlike the other class exports, this query filters out no enrolment situation.
            Dim MatriculaDS As DataSet = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate(Matricula.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                                New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), _
                                                New Aggregate(Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy), _
                                                New Aggregate(Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy), _
                                                New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                                                New Aggregate(Matricula.EscalaoAseColumn, "EscalaoSASE", AggregateFunction.GroupBy), _
                                                New Aggregate(Matricula.AutorizaSairAlmocoColumn, "AutorizaAlmoco", AggregateFunction.GroupBy), _
                                                New Aggregate(Matricula.AutorizaSairLivreColumn, "AutorizaLivre", AggregateFunction.GroupBy), _
                                                New Aggregate(Matricula.AutorizaSairTempoColumn, "AutorizaUltimoTempo", AggregateFunction.GroupBy), _
                                                New Aggregate(Curso.Fk_NivelEnsinoColumn, "IDNivel", AggregateFunction.GroupBy), _
                                                New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)). _
                                               From(Turma.Schema). _
                                               InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn). _
                                               InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn). _
                                               InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn). _
                                               InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn). _
                                               Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

            Dim WSReg As New WSRegimeEnsino

            WSReg = DaRegimeTurmaNormal(ws)

            Dim pIDGrupoAluno As Integer = 1
            Dim pGrupos = ws.GetAllGrupo

            For Each G As WSUtilizadorGrupo In pGrupos
                If G.Tipo = UtilizadorGrupoTipos.aluno Then
                    pIDGrupoAluno = G.ID
                    Exit For
                End If
            Next

            For Each dr As DataRow In MatriculaDS.Tables(0).Rows

                Dim TurmaAlunoSige As New WSTurma
                Dim WSAno As New WSAno
                Dim pIDCicloEnsino As Integer = 3

                ' Maps level and local year to a SIGE year name and cycle; for example, level 21
                ' with year 37 gives year "11" in the secondary cycle. A year not listed for its
                ' level leaves the blank WSAno, and an unlisted level also keeps cycle 3. CInt
                ' throws on a null IDNivel or IDAno, ending the method.
                Select Case CInt(dr("IDNivel"))
                    Case 18
                        Select Case CInt(dr("IDAno"))
                            Case 32
                                WSAno = DaAnoSige(ws, AnosSige, "6")
                        End Select
                        If Not IDCicloSige2Ciclo = 0 Then
                            pIDCicloEnsino = IDCicloSige2Ciclo
                        End If
                    Case 19
                        Select Case CInt(dr("IDAno"))
                            Case 33
                                WSAno = DaAnoSige(ws, AnosSige, "8")
                            Case 34
                                WSAno = DaAnoSige(ws, AnosSige, "9")
                        End Select
                        If Not IDCicloSige3Ciclo = 0 Then
                            pIDCicloEnsino = IDCicloSige3Ciclo
                        End If
                    Case 20
                        Select Case CInt(dr("IDAno"))
                            Case 35
                                WSAno = DaAnoSige(ws, AnosSige, "9")
                        End Select
                        If Not IDCicloSige3Ciclo = 0 Then
                            pIDCicloEnsino = IDCicloSige3Ciclo
                        End If
                    Case 21
                        Select Case CInt(dr("IDAno"))
                            Case 36
                                WSAno = DaAnoSige(ws, AnosSige, "10")
                            Case 37
                                WSAno = DaAnoSige(ws, AnosSige, "11")
                            Case 38
                                WSAno = DaAnoSige(ws, AnosSige, "12")
                        End Select
                        If Not IDCicloSigeSec = 0 Then
                            pIDCicloEnsino = IDCicloSigeSec
                        End If
                End Select

                Dim auxI As IdentAluno = Nothing

                Dim IDAluno As Integer = dr("IDAluno")
                If Not IDAluno = 0 Then auxI = listaI.Find(Function(V) V.Pk_IdentAluno = IDAluno)

                If Not auxI Is Nothing Then

                    Dim NomeTurma As String = ""
                    If Not dr("Designacao") Is DBNull.Value Then
                        NomeTurma = dr("Designacao")
                    End If
                    Dim NomeTurmaSige As String = Sige3_UserHelper.BuildNomeTurma(NomeTurma, NomeEscolaTurma)
                    If NomeTurma <> "" Then
                        ' Establishment 0 means the class is never given an establishment and is
                        ' not saved again when matched.
                        TurmaAlunoSige = DaTurmaSige(ws, TurmasSige, WSAno, NomeTurmaSige, pIDCicloEnsino, WSReg, IDTurma, 0, False)
                    End If
                    Dim IsEdit As Boolean = True

                    Dim Processo = auxI.NumeroProcesso

                    ' Nothing is passed in the position where the other exports pass the
                    ' establishment ID.
                    Dim resutilizador = Sige3_UserHelper.GetUtilizador(ws, auxI, auxI.Pk_IdentAluno, Nothing, "", False, cpos)
                    Dim WSUt As WSUtilizador = resutilizador.Item1
                    Dim editado As Boolean = resutilizador.Item2


                    ' Exit authorisations are always copied from the row, defaulting to False when
                    ' a column is null or missing.
                    WSUt.SaidaLivre = Data.DataRows.Try(Of Boolean)(dr, "AutorizaLivre", False) 'DefaulValue
                    WSUt.SaidaUltimoTempo = Data.DataRows.Try(Of Boolean)(dr, "AutorizaUltimoTempo", False) 'DefaulValue
                    WSUt.AutorizaSaidaAlmoco = Data.DataRows.Try(Of Boolean)(dr, "AutorizaAlmoco", False) 'DefaulValue

                    Dim resSave = ws.SalvarUtilzador2(WSUt)

                    Dim IDUser As Int64
                    If resSave.Ok Then
                        IDUser = resSave.Value
                    Else
                        Return Tuple.Create(Of Integer, String)(processosComErro, resSave.Message)
                    End If

                    ws.AddGroupToUser(IDUser, pIDGrupoAluno)
                    processosComErro += 1
                    Dim IDEscSIGE As Integer = 0
                    ' The SASE escalão text is mapped to a SIGE escalão without a configuration
                    ' object, and only a nonzero SIGE ID is set.
                    If Not dr("EscalaoSASE") Is DBNull.Value Then
                        If Trim(Data.DataRows.Try(Of String)(dr, "EscalaoSASE", "")) <> "" Then
                            IDEscSIGE = Sige3_UserHelper.DaEscalaoSige(Data.DataRows.Try(Of String)(dr, "EscalaoSASE", ""), Nothing, EscaloesSige).ID
                        End If
                    End If

                    If Not IDEscSIGE = 0 And IDUser <> 0 Then
                        ws.SetEscalao(IDUser, IDEscSIGE)
                    End If

                    ws.UtilizadorAdicionarTurma(IDUser, TurmaAlunoSige.ID)

                End If

            Next

            ' Success returns the count with an empty message.
            Return Tuple.Create(Of Integer, String)(processosComErro, "")

        End Function

        ''' <summary>
        ''' Probes the connection with GetCodeVersion; any exception, whatever its cause, yields
        ''' False.
        ''' </summary>
        Public Function VerificaLigacaoWebServiceSigeOK(ws As SIGE3WebServiceSoap) As Boolean Implements ISige3Service.VerificaLigacaoWebServiceSigeOK

            Dim ret As Boolean

            Try
                ws.GetCodeVersion()
                ret = True
            Catch ex As Exception
                ret = False
            End Try

            Return ret

        End Function

        ''' <summary>
        ''' Resolves a local subject to a SIGE subject by exact equality between the SIGE name and
        ''' the local NomeExtenso. When no name matches, it creates the subject with the local key
        ''' as ExternalID and the local abbreviation as Sigla.
        ''' </summary>
        Public Function GetDisciplina(idDisciplina As Integer, lDisciplinas As List(Of WSDisciplina), ws As SIGE3WebServiceSoapClient) As WSDisciplina

            Dim Disciplina = New InovarDal.DALENSINOBASICO.Disciplina(idDisciplina)

            Dim DisciplinaSige = lDisciplinas.Find(Function(x) x.Nome = Disciplina.NomeExtenso)

            If DisciplinaSige Is Nothing Then
                Dim discSIGE3 = New WSDisciplina
                discSIGE3.Nome = Disciplina.NomeExtenso
                discSIGE3.ExternalID = Disciplina.Pk_Disciplina
                discSIGE3.Sigla = Disciplina.Sigla
                ' The new subject is read back by the ID in the save result. It is not added to
                ' lDisciplinas, so the caller's list stays as it was passed.
                Dim ir = ws.SalvarDisciplinaExternalID(discSIGE3)
                Return ws.GetDisciplina(ir.Value)
            Else
                Return DisciplinaSige
            End If

        End Function

        ''' <summary>
        ''' Dispatches on the two flags; TurmaRegular wins when both are True. With neither set, it
        ''' returns the same two-item "nothing to export" list that the worker methods use.
        ''' </summary>
        Public Function UpdateFiliacaoSige(url As String, IDTurma As Integer, TurmaRegular As Boolean, TurmaProfissional As Boolean) As List(Of String) Implements ISige3Service.UpdateFiliacaoSige

            If TurmaRegular = True Then
                Return UpdateFiliacaoSige_Regular(url, IDTurma)
            ElseIf TurmaProfissional = True Then
                Return UpdateFiliacaoSige_Profissional(url, IDTurma)
            End If

            Return {"Não existem Alunos / Enc. Educação a exportar", ""}.ToList

        End Function

        ''' <summary>
        ''' Sends the parent and guardian data of each student in a local class to that student's
        ''' existing SIGE user. The result has two items, a summary line and the concatenated
        ''' errors. On a connection failure it holds the exception text alone.
        ''' </summary>
        Public Function UpdateFiliacaoSige_Regular(url As String, IDTurma As Integer) As List(Of String)

            Dim ret As List(Of String)

            Dim ws As SIGE3WebServiceSoapClient = Nothing

            Try
                ws = (New SIGE3WebServiceConn.Sige3Connection).OpenConnection(url)
            Catch ex As Exception
                Return {ex.ToString}.ToList
            End Try

            ' One row per distinct student and guardian pair among enrolments not in situation 7.
            ' A student with different guardians on different enrolments therefore yields one row,
            ' and one save, per guardian.
            Dim Ds As DataSet = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                                               New Aggregate(Matricula.Fk_EncarregadoEducacaoColumn, "IDEE", AggregateFunction.GroupBy)). _
                                              From(Turma.Schema). _
                                              InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn). _
                                              InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn). _
                                              InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn). _
                                              InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn). _
                                              Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma). _
                                              And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7). _
                                              ExecuteDataSet

            ' The distinct key lists feed the two bulk loads below.
            Dim LIDAlunos = Data.DataTables.Distinct(Ds.Tables(0), "IDAluno").ToList
            Dim LIDEEs = Data.DataTables.Distinct(Ds.Tables(0), "IDEE").ToList

            ' With no student key or no guardian key at all, nothing is sent, and the fixed
            ' message returns with an empty error part.
            If LIDAlunos.Count = 0 OrElse LIDEEs.Count = 0 Then
                Return {"Não existem Alunos / Enc. Educação a exportar", ""}.ToList
            End If

            Dim LISTAEducandos = DaListaIdentificacoes(LIDAlunos).ToList
            Dim LISTAEncEducacao = DaListaEncEducacao(LIDEEs).ToList

            Dim contAlunos As Integer = 0
            Dim msgErro As String = ""
            Dim dicMsgsErro As New Dictionary(Of Integer, List(Of String))

            '4. Percorrer Lista e ir importando, mas antes de guardar, vai buscar os que existem na pesquisa, depois atualiza os campos e salva
            For Each dr As DataRow In Ds.Tables(0).Rows

                Dim IDAluno As Integer = Data.DataRows.Try(dr, "IDAluno", 0)
                Dim IDEE As Integer = Data.DataRows.Try(dr, "IDEE", 0)

                ' Rows whose student or guardian record is missing are skipped silently, and so
                ' are students without a SIGE user; this method never creates users.
                Dim I = LISTAEducandos.Find(Function(x) x.Pk_IdentAluno = IDAluno)
                If I Is Nothing Then Continue For

                Dim E = LISTAEncEducacao.Find(Function(x) x.Pk_EncarregadoEducacao = IDEE)
                If E Is Nothing Then Continue For

                ' The SIGE user is looked up by the local student key, the same external ID that
                ' the user exports set.
                Dim WsUser = ws.GetUtilizadorByExternalID(IDAluno)
                If WsUser Is Nothing Then Continue For
                'Inicio Preencher dados da Filiação
                Dim APai = ""
                Dim AMae = ""
                Dim CpospostaisPai As Integer = 0
                Dim CePai = ""
                Dim CpM4 = ""
                Dim CpM3 = ""
                Dim CpEeM = ""
                Dim LoE = ""
                Dim MoE = ""

                If I.Id_Codigo_PostalHasValue Then 'PODE SER NULLABLE E VIR VAZIO
                    CpospostaisPai = I.Id_Codigo_Postal
                End If

                If I.NFiscalPAIHasValue Then  'PODE SER NULLABLE E VIR VAZIO
                    APai = I.NFiscalPAI
                End If

                If I.NFiscalMAEHasValue Then  'PODE SER NULLABLE E VIR VAZIO
                    AMae = I.NFiscalMAE
                End If

                ' Postal codes are built from the first four characters of CP4, a hyphen and the
                ' first three of CP3. For example, "1234" and "567" give "1234-567", while an
                ' empty CP4 with CP3 "567" gives "-567". CePai ends up with the father's code and
                ' CpM4 with the mother's.
                If Not I.CP4Pai Is System.DBNull.Value Then
                    If I.CP4Pai <> "" Then
                        CePai = Left(I.CP4Pai, 4)
                    End If
                End If

                If Not I.CP3Pai Is System.DBNull.Value Then
                    If I.CP3Pai <> "" Then
                        CePai = CePai & "-" & Left(I.CP3Pai, 3)
                    End If
                End If

                ' CpEeM takes the father's locality and MoE the father's address. On the mother's
                ' side, CpM3 takes the locality and LoE the address, as the Filiacao assignments
                ' below show.
                If Not I.CPLocalidadePai Is System.DBNull.Value Then
                    If I.CPLocalidadePai <> "" Then
                        CpEeM = I.CPLocalidadePai
                    End If
                End If

                If Not I.MoradaPai Is System.DBNull.Value Then
                    If I.MoradaPai <> "" Then
                        MoE = I.MoradaPai
                    End If
                End If

                If Not I.CP4Mae Is System.DBNull.Value Then
                    If I.CP4Mae <> "" Then
                        CpM4 = Left(I.CP4Mae, 4)
                    End If
                End If

                If Not I.CP3Mae Is System.DBNull.Value Then
                    If I.CP3Mae <> "" Then
                        CpM4 = CpM4 & "-" & Left(I.CP3Mae, 3)
                    End If
                End If

                If Not I.CPLocalidadeMae Is System.DBNull.Value Then
                    If I.CPLocalidadeMae <> "" Then
                        CpM3 = I.CPLocalidadeMae
                    End If
                End If

                If Not I.MoradaMae Is System.DBNull.Value Then
                    If I.MoradaMae <> "" Then
                        LoE = I.MoradaMae
                    End If
                End If

                ' Every field comes from the student record except the guardian's name and e-mail,
                ' which come from E. TELEFONE1 goes to the home phone, TELEFONE2 to the father and
                ' TELEFONE3 to the mother.
                Dim Filiacao As New WSUtilizadorFiliacao

                Filiacao.CodigoPostalMae = CpM4
                Filiacao.CodigoPostalPai = CePai
                Filiacao.EmailMae = I.Email_Mae
                Filiacao.EmailPai = I.Email_Pai
                Filiacao.EncEducacao = E.Nome
                Filiacao.EncEmail = E.Email
                ' The filiation's ExternalID carries the "Inovar_" prefix, unlike the user's
                ' external ID, which is the bare student key.
                Filiacao.ExternalID = "Inovar_" & IDAluno
                Filiacao.LocalidadeMae = CpM3
                Filiacao.LocalidadePai = CpEeM
                Filiacao.Mae = I.Mae
                Filiacao.MoradaMae = LoE
                Filiacao.MoradaPai = MoE
                Filiacao.NIFMae = AMae
                Filiacao.NIFPai = APai
                Filiacao.Pai = I.Pai
                Filiacao.refUtilizador = WsUser.ID
                Filiacao.TelCasa = I.TELEFONE1
                Filiacao.TelefoneMae = I.TELEFONE3
                Filiacao.TelefonePai = I.TELEFONE2
                Filiacao.Telemovel = I.Telemovel
                Filiacao.TelemovelMae = I.Telemovel_Mae
                Filiacao.TelemovelPai = I.Telemovel_Pai

                ' Each successful save counts one. Each failure appends its message after a line
                ' break, so a non-empty error text starts with vbCrLf.
                Dim r = ws.SalvarUtilzadorFiliacao(Filiacao)
                If r.Ok Then
                    contAlunos = contAlunos + 1
                Else
                    msgErro = msgErro & vbCrLf & r.Message
                End If

            Next

            ret = New List(Of String)
            ' The total is the number of rows, i.e. student and guardian pairs, not the number of
            ' distinct students.
            ret.Add("Foram atualizados " & contAlunos & " Alunos num total de " & Ds.Tables(0).Rows.Count & "")
            ret.Add(msgErro)

            Return ret

        End Function

        ''' <summary>
        ''' Professional-education counterpart of UpdateFiliacaoSige_Regular. Enrolments and
        ''' guardians come from the professional DAL and student identities from the same identity
        ''' database, and the filiation is built and saved the same way.
        ''' </summary>
        Public Function UpdateFiliacaoSige_Profissional(url As String, IDTurma As Integer) As List(Of String)

            Dim ret As List(Of String)

            Dim ws As SIGE3WebServiceSoapClient = Nothing

            Try
                ws = (New SIGE3WebServiceConn.Sige3Connection).OpenConnection(url)
            Catch ex As Exception
                Return {ex.ToString}.ToList
            End Try

            ' Reaches enrolments through the curricular offer, shift and enrolment-line joins,
            ' keeps only lines in situation 1, and groups them into distinct student and guardian
            ' pairs.
            Dim Ds As DataSet = BriteRix.DAL.DB.Select(New Aggregate(BriteRix.DAL.Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                                                                New Aggregate(BriteRix.DAL.Matricula.EncarregadoEducacaoColumn, "IDEE", AggregateFunction.GroupBy)).From(BriteRix.DAL.Turma.Schema). _
                                                                InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn). _
                                                                InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn). _
                                                                InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn). _
                                                                InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn). _
                                                                Where(BriteRix.DAL.Turma.Columns.Pk_Turma).IsEqualTo(IDTurma). _
                                                                And(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1). _
                                                                ExecuteDataSet

            Dim LIDAlunos = Data.DataTables.Distinct(Ds.Tables(0), "IDAluno").ToList
            Dim LIDEEs = Data.DataTables.Distinct(Ds.Tables(0), "IDEE").ToList

            If LIDAlunos.Count = 0 OrElse LIDEEs.Count = 0 Then
                Return {"Não existem Alunos / Enc. Educação a exportar", ""}.ToList
            End If

            Dim LISTAEducandos = DaListaIdentificacoes(LIDAlunos).ToList
            ' Guardian keys here point to the professional DAL's guardian table, hence the
            ' separate loader.
            Dim LISTAEncEducacao = DaListaEncEducacao_Profissional(LIDEEs).ToList

            Dim contAlunos As Integer = 0
            Dim msgErro As String = ""
            Dim dicMsgsErro As New Dictionary(Of Integer, List(Of String))

            '4. Percorrer Lista e ir importando, mas antes de guardar, vai buscar os que existem na pesquisa, depois atualiza os campos e salva
            For Each dr As DataRow In Ds.Tables(0).Rows

                Dim IDAluno As Integer = Data.DataRows.Try(dr, "IDAluno", 0)
                Dim IDEE As Integer = Data.DataRows.Try(dr, "IDEE", 0)

                Dim I = LISTAEducandos.Find(Function(x) x.Pk_IdentAluno = IDAluno)
                If I Is Nothing Then Continue For

                Dim E = LISTAEncEducacao.Find(Function(x) x.Pk_EncarregadoEducacao = IDEE)
                If E Is Nothing Then Continue For

                ' As in the regular variant, students without a SIGE user are skipped.
                Dim WsUser = ws.GetUtilizadorByExternalID(IDAluno)
                If WsUser Is Nothing Then Continue For
                'Inicio Preencher dados da Filiação
                Dim APai = ""
                Dim AMae = ""
                Dim CpospostaisPai As Integer = 0
                Dim CePai = ""
                Dim CpM4 = ""
                Dim CpM3 = ""
                Dim CpEeM = ""
                Dim LoE = ""
                Dim MoE = ""

                If I.Id_Codigo_PostalHasValue Then 'PODE SER NULLABLE E VIR VAZIO
                    CpospostaisPai = I.Id_Codigo_Postal
                End If

                If I.NFiscalPAIHasValue Then  'PODE SER NULLABLE E VIR VAZIO
                    APai = I.NFiscalPAI
                End If

                If I.NFiscalMAEHasValue Then  'PODE SER NULLABLE E VIR VAZIO
                    AMae = I.NFiscalMAE
                End If

                If Not I.CP4Pai Is System.DBNull.Value Then
                    If I.CP4Pai <> "" Then
                        CePai = Left(I.CP4Pai, 4)
                    End If
                End If

                If Not I.CP3Pai Is System.DBNull.Value Then
                    If I.CP3Pai <> "" Then
                        CePai = CePai & "-" & Left(I.CP3Pai, 3)
                    End If
                End If

                If Not I.CPLocalidadePai Is System.DBNull.Value Then
                    If I.CPLocalidadePai <> "" Then
                        CpEeM = I.CPLocalidadePai
                    End If
                End If

                If Not I.MoradaPai Is System.DBNull.Value Then
                    If I.MoradaPai <> "" Then
                        MoE = I.MoradaPai
                    End If
                End If

                If Not I.CP4Mae Is System.DBNull.Value Then
                    If I.CP4Mae <> "" Then
                        CpM4 = Left(I.CP4Mae, 4)
                    End If
                End If

                If Not I.CP3Mae Is System.DBNull.Value Then
                    If I.CP3Mae <> "" Then
                        CpM4 = CpM4 & "-" & Left(I.CP3Mae, 3)
                    End If
                End If

                If Not I.CPLocalidadeMae Is System.DBNull.Value Then
                    If I.CPLocalidadeMae <> "" Then
                        CpM3 = I.CPLocalidadeMae
                    End If
                End If

                If Not I.MoradaMae Is System.DBNull.Value Then
                    If I.MoradaMae <> "" Then
                        LoE = I.MoradaMae
                    End If
                End If

                Dim Filiacao As New WSUtilizadorFiliacao

                Filiacao.CodigoPostalMae = CpM4
                Filiacao.CodigoPostalPai = CePai
                Filiacao.EmailMae = I.Email_Mae
                Filiacao.EmailPai = I.Email_Pai
                Filiacao.EncEducacao = E.Nome
                Filiacao.EncEmail = E.Email
                Filiacao.ExternalID = "Inovar_" & IDAluno
                Filiacao.LocalidadeMae = CpM3
                Filiacao.LocalidadePai = CpEeM
                Filiacao.Mae = I.Mae
                Filiacao.MoradaMae = LoE
                Filiacao.MoradaPai = MoE
                Filiacao.NIFMae = AMae
                Filiacao.NIFPai = APai
                Filiacao.Pai = I.Pai
                Filiacao.refUtilizador = WsUser.ID
                Filiacao.TelCasa = I.TELEFONE1
                Filiacao.TelefoneMae = I.TELEFONE3
                Filiacao.TelefonePai = I.TELEFONE2
                Filiacao.Telemovel = I.Telemovel
                Filiacao.TelemovelMae = I.Telemovel_Mae
                Filiacao.TelemovelPai = I.Telemovel_Pai

                Dim r = ws.SalvarUtilzadorFiliacao(Filiacao)
                If r.Ok Then
                    contAlunos = contAlunos + 1
                Else

                    msgErro = msgErro & vbCrLf & r.Message
                End If

            Next

            ret = New List(Of String)
            ret.Add("Foram atualizados " & contAlunos & " Alunos num total de " & Ds.Tables(0).Rows.Count & "")
            ret.Add(msgErro)

            Return ret

        End Function

        ''' <summary>
        ''' Looks up the SIGE user by the local student key, which serves as its external ID.
        ''' </summary>
        Public Function GetUser(idAluno As Integer, ws As SIGE3WebServiceSoapClient) As WSUtilizador

            Return ws.GetUtilizadorByExternalID(idAluno)

        End Function

        ''' <summary>
        ''' For one day, returns students with booked meals of period type 0 that consumed none. The
        ''' dictionary is keyed by process number, with the escalão name as value.
        ''' </summary>
        Public Function GetAlunosNaoAlmocaramDia(url As String, Dia As Date) As Dictionary(Of Integer, String)

            Dim Dic As New Dictionary(Of Integer, String)

            Dim ws As SIGE3WebServiceSoapClient = Nothing
            Try
                ws = (New SIGE3WebServiceConn.Sige3Connection).OpenConnection(url)
            Catch ex As Exception
                ' Unlike the exports, this method rethrows a connection failure to the caller.
                Throw
            End Try

            Dim tms = ws.GetTotaisRefeicoesByDia(Dia).ToList

            Dim Cod As Integer = 0

            ' A row passes only if Marcadas is nonzero, TipoPeriodo is 0, Consumidas is 0 and
            ' Processo parses as an integer, so the implicit conversion to the dictionary key
            ' cannot fail. And evaluates every condition for each row, TryParse included.
            For Each totais In tms.Where(Function(x) x.Marcadas <> 0 And x.TipoPeriodo = 0 And x.Consumidas = 0 And Int32.TryParse(x.Processo, Cod) = True)
                ' A process listed more than once keeps the escalão of its first row.
                If Not Dic.ContainsKey(totais.Processo) Then
                    Dic.Add(totais.Processo, totais.EscalaoNome)
                End If
            Next

            Return Dic

        End Function

        ''' <summary>
        ''' Maps a local education level and year ID to a SIGE year, found or created by name
        ''' through DaAnoSige, and to a SIGE cycle ID, returned together. Most levels take their
        ''' cycle from the IDs resolved by GetCicloSige, and only when that ID is nonzero. Levels
        ''' that set no cycle, such as 18 to 21, keep 3.
        ''' </summary>
        Private Function GetAnoECicloSige(ws As SIGE3WebServiceSoapClient, anoLetivo As Integer, nivel As Integer, idAno As Integer, IDCicloSigePre As Integer, IDCicloSige1Ciclo As Integer, IDCicloSige2Ciclo As Integer, IDCicloSige3Ciclo As Integer, IDCicloSigeSec As Integer) As Tuple(Of WSAno, Integer)

            Dim anoSige As New WSAno
            ' Default cycle ID when the level sets none. Likewise, the blank WSAno stays for any
            ' level or year ID not listed.
            Dim pIDCicloEnsino = 3

            Select Case nivel
                Case 1 'Pré-escolar
                    ' Before 2017, pre-school and 1st-cycle students share one SIGE year per
                    ' level; from 2017, each local year has its own. Example: level 1 with year ID
                    ' 2 gives "PRE" in 2016 and "P4" in 2017.
                    If anoLetivo < 2017 Then
                        anoSige = DaAnoSige(ws, AnosSige, "PRE")
                    Else
                        Select Case idAno
                            Case 1
                                anoSige = DaAnoSige(ws, AnosSige, "P3")
                            Case 2
                                anoSige = DaAnoSige(ws, AnosSige, "P4")
                            Case 3
                                anoSige = DaAnoSige(ws, AnosSige, "P5")
                            Case 4
                                anoSige = DaAnoSige(ws, AnosSige, "P6")
                        End Select
                    End If

                    If Not IDCicloSigePre = 0 Then
                        pIDCicloEnsino = IDCicloSigePre
                    End If
                Case 2 '1.Ciclo
                    If anoLetivo < 2017 Then
                        anoSige = DaAnoSige(ws, AnosSige, "1º CICLO")
                    Else
                        Select Case idAno
                            Case 5
                                anoSige = DaAnoSige(ws, AnosSige, "1")
                            Case 6
                                anoSige = DaAnoSige(ws, AnosSige, "2")
                            Case 7
                                anoSige = DaAnoSige(ws, AnosSige, "3")
                            Case 8
                                anoSige = DaAnoSige(ws, AnosSige, "4")
                        End Select
                    End If
                    If Not IDCicloSige1Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige1Ciclo
                    End If
                Case 3 '2ºCiclo
                    Select Case idAno
                        Case 9
                            anoSige = DaAnoSige(ws, AnosSige, "5")
                        Case 10
                            anoSige = DaAnoSige(ws, AnosSige, "6")
                    End Select
                    If Not IDCicloSige2Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige2Ciclo
                    End If
                Case 4 '3.Ciclo Regular
                    Select Case idAno
                        Case 11
                            anoSige = DaAnoSige(ws, AnosSige, "7")
                        Case 12
                            anoSige = DaAnoSige(ws, AnosSige, "8")
                        Case 13
                            anoSige = DaAnoSige(ws, AnosSige, "9")
                    End Select
                    If Not IDCicloSige3Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige3Ciclo
                    End If
                Case 5 'Ensino Secundário
                    Select Case idAno
                        Case 14
                            anoSige = DaAnoSige(ws, AnosSige, "10")
                        Case 15
                            anoSige = DaAnoSige(ws, AnosSige, "11")
                        Case 16
                            anoSige = DaAnoSige(ws, AnosSige, "12")
                    End Select

                    If Not IDCicloSigeSec = 0 Then
                        pIDCicloEnsino = IDCicloSigeSec
                    End If
                ' All recorrente levels go to SIGE year "9" in the 3rd cycle, whatever the local
                ' year.
                Case 14, 15, 16, 17 'Recorrente
                    anoSige = DaAnoSige(ws, AnosSige, "9")
                    If Not IDCicloSige3Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige3Ciclo
                    End If
                ' Levels 6 to 13 choose only a year name, so their cycle stays at the default 3.
                Case 6
                    anoSige = DaAnoSige(ws, AnosSige, "OP-I")
                Case 7 'Ocupacional -> CID - SE
                    anoSige = DaAnoSige(ws, AnosSige, "P-CIDSE")
                Case 8 'Ocupacional -> CID - DV
                    anoSige = DaAnoSige(ws, AnosSige, "P-CIDDOV")
                Case 9 'Ocupacional -> CID - PP
                    anoSige = DaAnoSige(ws, AnosSige, "P-CIDPP")
                Case 10 'Ocupacional -> CID - OCUP
                    anoSige = DaAnoSige(ws, AnosSige, "P-CIDOCUP")
                Case 11
                    anoSige = DaAnoSige(ws, AnosSige, "OP-II")
                Case 12
                    anoSige = DaAnoSige(ws, AnosSige, "OP-III")
                Case 13 'Ocupacional Profissional
                    anoSige = DaAnoSige(ws, AnosSige, "OP-PROF")
                ' PROFIJ levels use level-wide year names here, while CreateUsers_PelaTurmaProfij
                ' maps the same levels to numbered years by local year ID.
                Case 18
                    anoSige = DaAnoSige(ws, AnosSige, "PROFIJ N1")
                Case 19
                    anoSige = DaAnoSige(ws, AnosSige, "PROFIJ N2 T2")
                Case 20
                    anoSige = DaAnoSige(ws, AnosSige, "PROFIJ N2 T3")
                Case 21
                    anoSige = DaAnoSige(ws, AnosSige, "PROFIJ N3")
                Case 22
                    anoSige = DaAnoSige(ws, AnosSige, "CRECHE")
                    If Not IDCicloSigePre = 0 Then
                        pIDCicloEnsino = IDCicloSigePre
                    End If
                Case 23 'Educação Extra-escolar
                    anoSige = DaAnoSige(ws, AnosSige, "10")
                    If Not IDCicloSigeSec = 0 Then
                        pIDCicloEnsino = IDCicloSigeSec
                    End If
                Case 24, 25 ' Turma extra-curricular, Turma livre
                    anoSige = DaAnoSige(ws, AnosSige, "11")
                    If Not IDCicloSigeSec = 0 Then
                        pIDCicloEnsino = IDCicloSigeSec
                    End If
                Case 28
                    anoSige = DaAnoSige(ws, AnosSige, "6")
                    If Not IDCicloSige2Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige2Ciclo
                    End If
                Case 29
                    anoSige = DaAnoSige(ws, AnosSige, "9")
                    If Not IDCicloSige3Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige3Ciclo
                    End If
                Case 26
                    anoSige = DaAnoSige(ws, AnosSige, "6")
                    If Not IDCicloSige2Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige2Ciclo
                    End If
                ' Vocational stages get their year from GetAnoVocacional and differ only in cycle.
                ' For example, level 33 with year 60 gives "10" in the secondary cycle.
                Case 30 'Etapas 1;2;3
                    anoSige = DaAnoSige(ws, AnosSige, GetAnoVocacional(idAno))
                    If Not IDCicloSige2Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige2Ciclo
                    End If
                Case 31, 32 'Etapas 4;5
                    anoSige = DaAnoSige(ws, AnosSige, GetAnoVocacional(idAno))
                    If Not IDCicloSige3Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige3Ciclo
                    End If
                Case 33, 34, 35 'Etapas 6;7;8
                    anoSige = DaAnoSige(ws, AnosSige, GetAnoVocacional(idAno))
                    If Not IDCicloSigeSec = 0 Then
                        pIDCicloEnsino = IDCicloSigeSec
                    End If
                ' Level 36 maps year IDs 63 to 68 to PRE 0 through PRE 5, in the pre-school cycle.
                Case 36 'Creche
                    Select Case idAno
                        Case 63
                            anoSige = DaAnoSige(ws, AnosSige, "PRE 0")
                        Case 64
                            anoSige = DaAnoSige(ws, AnosSige, "PRE 1")
                        Case 65
                            anoSige = DaAnoSige(ws, AnosSige, "PRE 2")
                        Case 66
                            anoSige = DaAnoSige(ws, AnosSige, "PRE 3")
                        Case 67
                            anoSige = DaAnoSige(ws, AnosSige, "PRE 4")
                        Case 68
                            anoSige = DaAnoSige(ws, AnosSige, "PRE 5")

                    End Select
                    If Not IDCicloSigePre = 0 Then
                        pIDCicloEnsino = IDCicloSigePre
                    End If
                ' Level 37 spans two cycles, so the cycle is set per year. IDs 69 to 72 give years
                ' 1 to 4 in the 1st cycle, 73 and 74 give 5 and 6 in the 2nd, and any other ID
                ' leaves the blank year with cycle 3.
                Case 37
                    Select Case idAno
                        Case 69
                            anoSige = DaAnoSige(ws, AnosSige, "1")
                            If Not IDCicloSige1Ciclo = 0 Then
                                pIDCicloEnsino = IDCicloSige1Ciclo
                            End If
                        Case 70
                            anoSige = DaAnoSige(ws, AnosSige, "2")
                            If Not IDCicloSige1Ciclo = 0 Then
                                pIDCicloEnsino = IDCicloSige1Ciclo
                            End If
                        Case 71
                            anoSige = DaAnoSige(ws, AnosSige, "3")
                            If Not IDCicloSige1Ciclo = 0 Then
                                pIDCicloEnsino = IDCicloSige1Ciclo
                            End If
                        Case 72
                            anoSige = DaAnoSige(ws, AnosSige, "4")
                            If Not IDCicloSige1Ciclo = 0 Then
                                pIDCicloEnsino = IDCicloSige1Ciclo
                            End If
                        Case 73
                            anoSige = DaAnoSige(ws, AnosSige, "5")
                            If Not IDCicloSige2Ciclo = 0 Then
                                pIDCicloEnsino = IDCicloSige2Ciclo
                            End If
                        Case 74
                            anoSige = DaAnoSige(ws, AnosSige, "6")
                            If Not IDCicloSige2Ciclo = 0 Then
                                pIDCicloEnsino = IDCicloSige2Ciclo
                            End If
                    End Select
                Case 38
                    Select Case idAno
                        Case 75
                            anoSige = DaAnoSige(ws, AnosSige, "7")
                        Case 76
                            anoSige = DaAnoSige(ws, AnosSige, "8")
                        Case 77
                            anoSige = DaAnoSige(ws, AnosSige, "9")
                    End Select
                    If Not IDCicloSige3Ciclo = 0 Then
                        pIDCicloEnsino = IDCicloSige3Ciclo
                    End If
                Case 39
                    Select Case idAno
                        Case 78
                            anoSige = DaAnoSige(ws, AnosSige, "10")
                        Case 79
                            anoSige = DaAnoSige(ws, AnosSige, "11")
                        Case 80
                            anoSige = DaAnoSige(ws, AnosSige, "12")
                    End Select

                    If Not IDCicloSigeSec = 0 Then
                        pIDCicloEnsino = IDCicloSigeSec
                    End If
            End Select

            ' A blank WSAno returned from here reaches DaTurmaSige, which then compares and
            ' creates classes against its default ID.
            Return Tuple.Create(anoSige, pIDCicloEnsino)

        End Function

        ''' <summary>
        ''' Public copy of SIGE's escalões into a List. The exports store it in the EscaloesSige
        ''' field for SetEscalao and DaEscalaoSige.
        ''' </summary>
        Public Function DaListaEscaloesSige(ws As SIGE3WebServiceSoap) As List(Of WSEscalao)

            Dim EscaloesSige As New List(Of WSEscalao)
            Dim list = ws.GetAllEscalao()

            For Each Escal As WSEscalao In list
                EscaloesSige.Add(Escal)
            Next

            Return EscaloesSige

        End Function

        ''' <summary>
        ''' Saves the escalão equivalence configuration of a school and year: first the header
        ''' record, loaded by D.PK_ConfigSige and holding the three normal escalões, then each
        ''' mapping row linked to it.
        ''' </summary>
        Public Sub GravaEquivalenciaEscaloesSIGE3(IDEscola As Integer, AnoLectivo As Integer, D As DTOConfigEscalaoSIGE3, UtilizadorLOG As String)

            Dim R As New InovarDal.DALIDENT.EquivEscalaoSIGE3(D.PK_ConfigSige)
            R.Fk_Escola = IDEscola
            R.AnoLectivo = AnoLectivo
            R.IDEscalaoNormalSIGE3_Regular = D.PK_EscalaoSIGENormal_Regular
            R.EscalaoNormalSIGE3_Regular = D.Nome_EscalaoSIGENormal_Regular
            R.IDEscalaoNormalSIGE3_Profissional = D.PK_EscalaoSIGENormal_Profissional
            R.EscalaoNormalSIGE3_Profissional = D.Nome_EscalaoSIGENormal_Profissional
            R.IDEscalaoNormalSIGE3_Recorrente = D.PK_EscalaoSIGENormal_Recorrente
            R.EscalaoNormalSIGE3_Recorrente = D.Nome_EscalaoSIGENormal_Recorrente
            R.Save(UtilizadorLOG)

            ' The rows are saved after the header so that R.Pk_EquivEscalaoSIGE3 is set when they
            ' take it as their foreign key. Stored rows absent from D.Lista_Escaloes are left
            ' untouched.
            For Each e As DTOEquivaEscalaoSIGE3 In D.Lista_Escaloes
                Dim EE As New InovarDal.DALIDENT.EquivEscalaoSIGE3Escalo(e.PK_EquivEscaloes)
                EE.Fk_EquivEscalaoSIGE3 = R.Pk_EquivEscalaoSIGE3
                EE.IDEscalaoSIGE3 = e.PK_EscalaoSIGE
                EE.EscalaoSIGE3 = e.Nome_EscalaoSIGE
                EE.EscalaoInovar = e.Nome_EscalaoInovar
                EE.Save(UtilizadorLOG)
            Next

        End Sub

        ''' <summary>
        ''' Collects the distinct non-blank SASE escalão texts in use in a school year, in
        ''' first-seen order. They come first from basic-education enrolments, then from
        ''' professional ones when that subsystem exists, and optionally from recorrente ones.
        ''' </summary>
        Public Function GetEscaloesMatriculas(AnoLectivo As Integer, IncluirEscaloesRecorrente As Boolean) As List(Of String)

            Dim EscaloesInovar As New List(Of String)

            ' EB23/Secundário
            Dim Ds As DataSet = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate(Matricula.EscalaoAseColumn, "Escalao", AggregateFunction.GroupBy)). _
                                       From(Turma.Schema). _
                                       InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn). _
                                       Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo). _
                                       ExecuteDataSet

            For Each dr As DataRow In Ds.Tables(0).Rows

                Dim Escalao As String = Data.DataRows.Try(dr, "Escalao")

                ' Blank values are dropped, and List.Contains removes repeats, including repeats
                ' across the three sources.
                If String.IsNullOrWhiteSpace(Escalao) Then Continue For
                If Not EscaloesInovar.Contains(Escalao) Then EscaloesInovar.Add(Escalao)

            Next

            ' Professional enrolments are reached through the offer, shift and enrolment-line
            ' joins, as in UpdateFiliacaoSige_Profissional.
            If SubSistema.TemProfissional(False) = True Then

                Dim Ds2 As DataSet = BriteRix.DAL.DB.Select(New Aggregate(BriteRix.DAL.Matricula.EscalaoAseColumn, "Escalao", AggregateFunction.GroupBy)). _
                                        From(BriteRix.DAL.Turma.Schema). _
                                        InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn). _
                                        InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn). _
                                        InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn). _
                                        InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn). _
                                        Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo). _
                                        ExecuteDataSet

                For Each dr As DataRow In Ds2.Tables(0).Rows

                    Dim Escalao As String = Data.DataRows.Try(dr, "Escalao")

                    If String.IsNullOrWhiteSpace(Escalao) Then Continue For
                    If Not EscaloesInovar.Contains(Escalao) Then EscaloesInovar.Add(Escalao)

                Next

            End If

            ' Recorrente values are added only when requested and the subsystem is present;
            ' DaEquivalenciaEscaloesSIGE3 asks without them.
            If IncluirEscaloesRecorrente Then
                If SubSistema.TemRecorrente() = True Then

                    Dim _Ds As DataSet = InovarRecorrenteDAL.DAL.DB.Select(New Aggregate(InovarRecorrenteDAL.DAL.Matricula.EscalaoAseColumn, "Escalao", AggregateFunction.GroupBy)). _
                                            From(InovarRecorrenteDAL.DAL.Turma.Schema). _
                                            InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn). _
                                            InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn). _
                                            InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn). _
                                            InnerJoin(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn). _
                                            Where(InovarRecorrenteDAL.DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo). _
                                            ExecuteDataSet

                    For Each dr As DataRow In _Ds.Tables(0).Rows

                        Dim Escalao As String = Data.DataRows.Try(dr, "Escalao")

                        If String.IsNullOrWhiteSpace(Escalao) Then Continue For
                        If Not EscaloesInovar.Contains(Escalao) Then EscaloesInovar.Add(Escalao)

                    Next

                End If
            End If

            Return EscaloesInovar

        End Function

        ''' <summary>
        ''' Builds the equivalence DTO for a school and year from three parts: the stored header
        ''' values, the stored mapping rows, and a placeholder row for each escalão in use that has
        ''' no mapping.
        ''' </summary>
        Public Function DaEquivalenciaEscaloesSIGE3(IDEscola As Integer, AnoLectivo As Integer) As DTOConfigEscalaoSIGE3

            Dim lE As New List(Of DTOEquivaEscalaoSIGE3)
            Dim lEs As New List(Of String)

            Dim PK_ConfigSige As Integer = 0
            Dim EscalaoNormalSigeRegularPK As Integer = 0
            Dim EscalaoNormalSigeRegularDESC As String = ""
            Dim EscalaoNormalSigeProfissionalPK As Integer = 0
            Dim EscalaoNormalSigeProfissionalDESC As String = ""
            Dim EscalaoNormalSigeRecorrentePK As Integer = 0
            Dim EscalaoNormalSigeRecorrenteDESC As String = ""

            ' Vai buscar escaloes SIGE em uso

            Dim EscaloesEmUso As List(Of String) = GetEscaloesMatriculas(AnoLectivo, False)

            ' The header values keep their 0 and empty defaults when no configuration exists for
            ' the school and year.
            Dim Ds As DataSet = InovarDal.DALIDENT.DB.Select(EquivEscalaoSIGE3.Columns.Pk_EquivEscalaoSIGE3, EquivEscalaoSIGE3.Columns.IDEscalaoNormalSIGE3_Regular, EquivEscalaoSIGE3.Columns.EscalaoNormalSIGE3_Regular, _
                                       EquivEscalaoSIGE3.Columns.IDEscalaoNormalSIGE3_Profissional, EquivEscalaoSIGE3.Columns.EscalaoNormalSIGE3_Profissional, EquivEscalaoSIGE3.Columns.IDEscalaoNormalSIGE3_Recorrente, EquivEscalaoSIGE3.Columns.EscalaoNormalSIGE3_Recorrente). _
                               From(EquivEscalaoSIGE3.Schema). _
                               Where(EquivEscalaoSIGE3.Columns.Fk_Escola).IsEqualTo(IDEscola). _
                               And(EquivEscalaoSIGE3.Columns.AnoLectivo).IsEqualTo(AnoLectivo). _
                               ExecuteDataSet

            ' If several header rows exist, the last one read supplies every value.
            For Each dr As DataRow In Ds.Tables(0).Rows
                PK_ConfigSige = Data.DataRows.Try(dr, "Pk_EquivEscalaoSIGE3", 0)
                EscalaoNormalSigeRegularPK = Data.DataRows.Try(dr, EquivEscalaoSIGE3.Columns.IDEscalaoNormalSIGE3_Regular, 0)
                EscalaoNormalSigeRegularDESC = Data.DataRows.Try(dr, EquivEscalaoSIGE3.Columns.EscalaoNormalSIGE3_Regular)
                EscalaoNormalSigeProfissionalPK = Data.DataRows.Try(dr, EquivEscalaoSIGE3.Columns.IDEscalaoNormalSIGE3_Profissional, 0)
                EscalaoNormalSigeProfissionalDESC = Data.DataRows.Try(dr, EquivEscalaoSIGE3.Columns.EscalaoNormalSIGE3_Profissional)
                EscalaoNormalSigeRecorrentePK = Data.DataRows.Try(dr, EquivEscalaoSIGE3.Columns.IDEscalaoNormalSIGE3_Recorrente, 0)
                EscalaoNormalSigeRecorrenteDESC = Data.DataRows.Try(dr, EquivEscalaoSIGE3.Columns.EscalaoNormalSIGE3_Recorrente)

            Next

            ' Mapping rows of that header; when there is no header, the key used is 0.
            Dim Ds2 As DataSet = InovarDal.DALIDENT.DB.Select(EquivEscalaoSIGE3Escalo.Columns.Pk_EquivEscalaoSIGE3Escaloes, EquivEscalaoSIGE3Escalo.Columns.EscalaoInovar, EquivEscalaoSIGE3Escalo.Columns.IDEscalaoSIGE3, EquivEscalaoSIGE3Escalo.Columns.EscalaoSIGE3). _
                              From(EquivEscalaoSIGE3Escalo.Schema). _
                              Where(EquivEscalaoSIGE3Escalo.Columns.Fk_EquivEscalaoSIGE3).IsEqualTo(PK_ConfigSige). _
                              ExecuteDataSet

            For Each dr As DataRow In Ds2.Tables(0).Rows
                ' Each mapped escalão is struck from the in-use list. List.Remove takes out a
                ' single occurrence, which is enough because GetEscaloesMatriculas returns no
                ' duplicates.
                If EscaloesEmUso.Contains(dr("EscalaoInovar")) Then EscaloesEmUso.Remove(dr("EscalaoInovar"))
                lEs.Add(dr("EscalaoInovar"))
                lE.Add(New DTOEquivaEscalaoSIGE3(dr("Pk_EquivEscalaoSIGE3Escaloes"), dr("IDEscalaoSIGE3"), dr("EscalaoSIGE3"), dr("EscalaoInovar")))

            Next

            ' Escalões still in use but unmapped get key 0, SIGE ID -1 and name "--". Example:
            ' with "A", "B" and "C" in use and only "A" mapped, the stored "A" row is followed by
            ' placeholders for "B" and "C".
            For index = 0 To EscaloesEmUso.Count - 1
                lE.Add(New DTOEquivaEscalaoSIGE3(0, -1, "--", EscaloesEmUso(index)))
            Next

            ' The DTO carries the header key, and GravaEquivalenciaEscaloesSIGE3 loads its header
            ' by that key, so saving the DTO back writes to this configuration.
            Return New DTOConfigEscalaoSIGE3(PK_ConfigSige, EscalaoNormalSigeRegularPK, EscalaoNormalSigeRegularDESC, EscalaoNormalSigeProfissionalPK, EscalaoNormalSigeProfissionalDESC, EscalaoNormalSigeRecorrentePK, EscalaoNormalSigeRecorrenteDESC, lE)

        End Function

    End Class
End Namespace
