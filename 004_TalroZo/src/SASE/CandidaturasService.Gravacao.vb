' Saves candidaturas and their related data, and recalculates the escalão each one is given. The
' two save methods log the incoming data, overwrite a DALSASE.Candidatura loaded by key, save it,
' and then push the escalão to each enabled matrícula system. The detalhes save also writes
' agregado and alínea rows under the saved key. The escalão is found either from the capitação
' (CalculaValorCapitacao feeding CalculaIDEscalao) or from the abono de família level
' (CalculaIDEscalaoContinente). The remaining helpers read or delete agregados and delete a whole
' candidatura, removing its child rows before the parent row.
#Region "Imports"

Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsSASE
Imports TalroZo.GLOBAL_

#End Region

Namespace SASE
    Partial Public Class CandidaturasService

#Region "Gravar/Editar"

        ''' <summary>
        ''' Logs, saves every field of a candidatura from the menu form, and returns its key. The
        ''' log runs before any change, so it records the incoming DTO and observações rather than
        ''' the stored state.
        ''' </summary>
        Public Function GravaCandidaturaAluno(ByVal D As DTOCandidatura, ByVal Obs As DTOObservacoesCandidatura, _
                                              ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal EscolaContinente As Boolean, _
                                              ByVal Utilizador As String, ByVal UtilizadorLog As String, _
                                              ByVal AtualizaInovarAlunos As Boolean, ByVal GravarLogAlteracao As Boolean) As Integer
            'Grava Log
            If GravarLogAlteracao = True Then
                ' The log label is picked by searching Utilizador, while the log itself is written
                ' under UtilizadorLog.
                If Utilizador.Contains("ImportacaoDadosE360") Then
                    Me.SaveCandidaturaLOG(D.FK_Aluno, AnoLectivo, "ImportacaoDadosE360", D.PK_Candidatura, D, Obs, UtilizadorLog)
                Else
                    Me.SaveCandidaturaLOG(D.FK_Aluno, AnoLectivo, "GRAVAÇÃO NORMAL - MENU", D.PK_Candidatura, D, Obs, UtilizadorLog)
                End If
            End If

            ' Loads the stored record by key. Its old values stay readable until the assignments
            ' below overwrite them.
            Dim Cand As New DALSASE.Candidatura(D.PK_Candidatura)

            ' This check has to come before the assignments. Once Cand.AlunoNEE is set from the
            ' DTO, a NEE state that went from True to False could no longer be detected, and the
            ' NEE benefit alínea would stay attached.
            If Not Cand.IsNew Then
                'Verificar se existe mudança de estado de NEE, se sim apaga alinea do benefio NEE
                If Cand.AlunoNEEHasValue Then
                    If Cand.AlunoNEE = True AndAlso Not D.Aluno_NEE Then Me.ApagaCandidaturaBeneficioNEE(D.PK_Candidatura)
                End If
            End If
            Cand.Fk_Escola = IDEscola
            Cand.Fk_Aluno = D.FK_Aluno
            Cand.Fk_Matricula = D.FK_Matricula
            Cand.Fk_Ano = D.FK_AnoNaCandidatura
            Cand.Fk_Turma = D.FK_Turma
            Cand.NomeTurma = D.Nome_Turma
            Cand.Repetente = D.Aluno_Repetente
            Cand.AnoLectivo = AnoLectivo
            Cand.Fk_Escalao = D.FK_Escalao
            Cand.ValorCapitacao = D.Valor_Capitacao
            Cand.NumeroElementosAgregado = D.Elementos_Agregado
            Cand.MudouEscalaoManual = D.MudouEscalao_Manual
            Cand.FichaIncompleta = D.Ficha_Incompleta
            Cand.AlunoNEE = D.Aluno_NEE
            Cand.EmprestimoLivros = D.Emprestimo_Livros
            Cand.SemLivros = D.Sem_Livros
            Cand.Institucionalizado = D.Aluno_Institucionalizado
            Cand.Rsi = D.Aluno_RSI
            Cand.TemIrmaos = D.Tem_Irmaos
            Cand.Observacoes = D.Observacoes_Candidatura
            Cand.NaoAtribuirAse = D.NaoAtribuir_Ase
            Cand.EscAbonoFamilia = D.Escalao_AbonoFamilia
            Cand.MatriculaInovarAlunos = D.Matricula_GalmelioAlunos
            Cand.MatriculaInovarProfissional = D.Matricula_GalmelioProfissional
            Cand.MatriculaInovarEFA = D.Matricula_GalmelioEFA

            'Observações ao Escalão
            If Obs.DataUltimaAlteracao = "" Then
                Cand.DataUltimaAlteracaoHasValue = False
            Else
                Cand.DataUltimaAlteracao = UtilService.CDateMinha(Obs.DataUltimaAlteracao)
            End If
            Cand.ObservacoesAlteracao = Obs.ObsAlteracao

            ' Save must come first, because the matrícula updates below read their values back
            ' from the saved record.
            Cand.Save(UtilizadorLog)

            'Atualiza Escalao Matricula
            If Cand.Fk_Matricula <> 0 Then
                If AtualizaInovarAlunos Then
                    If Cand.MatriculaInovarAlunos Then
                        Dim _servInovar As New EnsinoBasico.MatriculaService
                        ' The date passed is today's date without a time part. This call takes
                        ' UtilizadorLog, while the two calls below take Utilizador.
                        _servInovar.SaveEscalao(Cand.Fk_Matricula, Cand.Fk_Escalao, Cand.EscAbonoFamilia, UtilizadorLog, "", Now.Date)
                    End If

                    If Cand.MatriculaInovarProfissional Then
                        UpdateEscalaoInovarProfissional(Cand.Fk_Matricula, Cand.Fk_Escalao, Cand.EscAbonoFamilia, Utilizador, Now.Date)
                    End If

                    If Cand.MatriculaInovarEFA Then
                        UpdateEscalaoInovarEFA(Cand.Fk_Matricula, Cand.Fk_Escalao, Cand.EscAbonoFamilia, Utilizador, Now.Date)
                    End If

                End If
            End If
            ' The key is read after Save, so a newly inserted record returns the key it was just
            ' given.
            Return Cand.Pk_Candidatura
        End Function

        ''' <summary>
        ''' Saves the escalão-related fields from the detalhes screen, together with the agregado
        ''' and alínea lists, and returns the candidatura key. School, pupil, matrícula, turma, ano
        ''' and repetente are left as stored.
        ''' </summary>
        Public Function GravaCandidaturaAlunoDetalhes(ByVal D As DTOCandidatura, _
                                                      ByVal LA As List(Of DTOCandidaturaAgregado), _
                                                      ByVal LAL As List(Of DTOAlineaCandidatura), _
                                                      ByVal EscolaContinente As Boolean, _
                                                      ByVal UtilizadorParaLogAlunos As String, _
                                                      ByVal UtilizadorLog As String, _
                                                      ByVal AtualizaInovarAlunos As Boolean) As Integer


            Dim Cand As New DALSASE.Candidatura(D.PK_Candidatura)

            ' The caller supplies no observações, so they are rebuilt from the stored record. A
            ' missing date becomes an empty string, and the log then shows the values as they
            ' already are.
            Dim Obs As New DTOObservacoesCandidatura(Cand.Pk_Candidatura, If(Cand.DataUltimaAlteracaoHasValue, Cand.DataUltimaAlteracao.ToShortDateString, ""), Cand.ObservacoesAlteracao)

            ' Uses the AnoLectivo from the stored record, because this method has no school-year
            ' parameter.
            Me.SaveCandidaturaLOG(D.FK_Aluno, Cand.AnoLectivo, "GRAVAÇÃO NORMAL - DETALHES", D.PK_Candidatura, D, Obs, UtilizadorLog)


            ' Same NEE check as in the menu save. It must run before Cand.AlunoNEE is overwritten
            ' a few lines below.
            If Not Cand.IsNew Then
                'Verificar se existe mudança de estado de NEE, se sim apaga alinea do benefio NEE
                If Cand.AlunoNEEHasValue Then
                    If Cand.AlunoNEE = True And Not D.Aluno_NEE Then Me.ApagaCandidaturaBeneficioNEE(D.PK_Candidatura)
                End If
            End If
            Cand.Fk_Escalao = D.FK_Escalao
            Cand.ValorCapitacao = D.Valor_Capitacao
            Cand.NumeroElementosAgregado = D.Elementos_Agregado
            Cand.MudouEscalaoManual = D.MudouEscalao_Manual
            Cand.FichaIncompleta = D.Ficha_Incompleta
            Cand.AlunoNEE = D.Aluno_NEE
            Cand.EmprestimoLivros = D.Emprestimo_Livros
            Cand.SemLivros = D.Sem_Livros
            Cand.Institucionalizado = D.Aluno_Institucionalizado
            Cand.Rsi = D.Aluno_RSI
            Cand.TemIrmaos = D.Tem_Irmaos
            Cand.Observacoes = D.Observacoes_Candidatura
            Cand.NaoAtribuirAse = D.NaoAtribuir_Ase
            Cand.EscAbonoFamilia = D.Escalao_AbonoFamilia
            Cand.MatriculaInovarAlunos = D.Matricula_GalmelioAlunos
            Cand.MatriculaInovarProfissional = D.Matricula_GalmelioProfissional
            Cand.MatriculaInovarEFA = D.Matricula_GalmelioEFA
            ' The candidatura is saved before its children, so each agregado and alínea below
            ' links to Cand.Pk_Candidatura.
            Cand.Save(UtilizadorLog)

            'Gravar Agregados
            For Each Ag As DTOCandidaturaAgregado In LA
                Dim _ag As New DALSASE.CandidaturasAgregado(Ag.PK_CandidaturaAgregado)
                _ag.Fk_Candidatura = Cand.Pk_Candidatura
                _ag.Fk_Parentesco = Ag.FK_Parentesco
                _ag.Nome = Ag.Nome_Agregado
                _ag.NumProcessoIrmao = Ag._NumeroProcessoIrmao
                _ag.RAnualSujeitoIRS = Ag.RendAnual_SujeitoIRS
                _ag.RAnualNaoSujeitoIRS = Ag.RendAnual_NSujeitoIRS
                _ag.DeducoesColecta = Ag.Deducoes_Colecta
                _ag.ColectaLiquida = Ag.Colecta_Liquida
                _ag.Save(UtilizadorLog)
            Next

            'Gravar Alineas
            For Each Al As DTOAlineaCandidatura In LAL
                Dim _Al As New DALSASE.CandidaturasAlinea(Al.PK_CandidaturaAlinea)
                _Al.Fk_Candidatura = Cand.Pk_Candidatura
                _Al.Fk_Alinea = Al.FK_Alinea
                _Al.Save(UtilizadorLog)
            Next

            ' When the escalão was not set by hand, the alínea that marks a manual change is
            ' removed, so it cannot outlive the flag.
            If D.MudouEscalao_Manual = False Then RemoveAlineaMudouManual(Cand.Pk_Candidatura)

            'Atualiza Escalao Matricula
            If Cand.Fk_Matricula <> 0 Then
                If AtualizaInovarAlunos Then
                    If Cand.MatriculaInovarAlunos Then
                        Dim _servInovar As New EnsinoBasico.MatriculaService
                        ' All three matrícula updates in this method are logged under
                        ' UtilizadorParaLogAlunos instead of UtilizadorLog.
                        _servInovar.SaveEscalao(Cand.Fk_Matricula, Cand.Fk_Escalao, Cand.EscAbonoFamilia, UtilizadorParaLogAlunos, "", Now.Date)
                    End If

                    If Cand.MatriculaInovarProfissional Then
                        UpdateEscalaoInovarProfissional(Cand.Fk_Matricula, Cand.Fk_Escalao, Cand.EscAbonoFamilia, UtilizadorParaLogAlunos, Now.Date)
                    End If

                    If Cand.MatriculaInovarEFA Then
                        UpdateEscalaoInovarEFA(Cand.Fk_Matricula, Cand.Fk_Escalao, Cand.EscAbonoFamilia, UtilizadorParaLogAlunos, Now.Date)
                    End If

                End If
            End If
            Return Cand.Pk_Candidatura
        End Function

        Public Sub ActualizaCampoAlunoRepetente(ByVal idaluno As Integer, ByVal repete As Boolean, ByVal UtilizadorLOG As String)
            ' Loads the student's most recent candidatura; nothing is saved when there is none.
            Dim dt As DataSet = DALSASE.DB.Select(DALSASE.Candidatura.Columns.Pk_Candidatura).From(DALSASE.Candidatura.Schema) _
                 .Where(DALSASE.Candidatura.Columns.Fk_Aluno).IsEqualTo(idaluno) _
                 .OrderDesc(DALSASE.Candidatura.Columns.AnoLectivo).ExecuteDataSet()
            ' Thanks to the descending sort, row 0 is the candidatura with the highest AnoLectivo.
            ' If one year holds several candidaturas, the query does not fix which of them comes
            ' first.
            If dt.Tables(0).Rows.Count = 0 OrElse dt.Tables(0).Rows(0)(0) Is DBNull.Value Then Exit Sub
            Dim Cand As New DALSASE.Candidatura(CInt(dt.Tables(0).Rows(0)(0)))
            Cand.Repetente = repete
            Cand.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Maps each candidatura of a school and year to the process numbers of the siblings listed
        ''' in its agregado. For example, two agregado rows of candidatura 7 with process numbers
        ''' 101 and 205 give {7: [101, 205]}.
        ''' </summary>
        Public Function GetListaIrmaosAgregado(ByVal IDEscola As Integer, ByVal AnoLetivo As Integer) As Dictionary(Of Integer, List(Of Integer))
            ' index = idCandidatura ; Value lista de Irmãos 
            Dim r As New Dictionary(Of Integer, List(Of Integer))

            ' The SQL is built from the DAL's qualified column names, while the school and year go
            ' in as parameters. Only agregado rows with a positive sibling process number are
            ' selected.
            Dim sel As String = "SELECT " & DALSASE.CandidaturasAgregado.NumProcessoIrmaoColumn.QualifiedName & ", " & DALSASE.Candidatura.Pk_CandidaturaColumn.QualifiedName & " "
            sel += "FROM " & DALSASE.Tables.CandidaturasAgregado & " INNER JOIN "
            sel += DALSASE.Tables.Candidatura & " ON " & DALSASE.CandidaturasAgregado.Fk_CandidaturaColumn.QualifiedName & " = " & DALSASE.Candidatura.Pk_CandidaturaColumn.QualifiedName & " "
            sel += "WHERE (" & DALSASE.Candidatura.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALSASE.Candidatura.AnoLectivoColumn.QualifiedName & " = @AnoLetivo) AND (" & DALSASE.CandidaturasAgregado.NumProcessoIrmaoColumn.QualifiedName & " > 0) "

            Dim _dt = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sel,
                                                                                MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                                                                                MilaLia.Core.SQL.Parameter(Of Integer)("AnoLetivo", AnoLetivo))

            For Each r_ As DataRow In _dt.Rows
                ' DataRows.Try falls back to 0 when a value cannot be read. Such rows are dropped
                ' by the zero check below.
                Dim idCand = MilaLia.Core.Extensions.Data.DataRows.Try(r_, "Pk_Candidatura", 0)
                Dim NumProcIrmao = MilaLia.Core.Extensions.Data.DataRows.Try(r_, "NumProcessoIrmao", 0)
                If NumProcIrmao = 0 Then
                    'Não Entra para a lista, não é irmão de ninguem
                Else
                    If r.ContainsKey(idCand) Then
                        r(idCand).Add(NumProcIrmao)
                    Else
                        ' The first sibling of a candidatura creates its list, and later siblings
                        ' are appended to it. A sibling that appears twice is added twice.
                        r.Add(idCand, {NumProcIrmao}.ToList)
                    End If
                End If
            Next

            Return r

        End Function

        ''' <summary>
        ''' Returns the agregado members of a candidatura. When it has none, it falls back first to
        ''' an earlier year's candidatura of the same pupil, and then to a default family built from
        ''' the pupil's identification record.
        ''' </summary>
        Public Function DaListaAgregadosCandidatura(ByVal IDCandidatura As Integer, ByVal IDAluno As Integer, ByVal AnoLectivo As Integer) As List(Of DTOCandidaturaAgregado)
            Dim r As New List(Of DTOCandidaturaAgregado)
            Dim dt As DataSet
            dt = DALSASE.DB.Select().From(DALSASE.CandidaturasAgregado.Schema) _
                 .Where(DALSASE.CandidaturasAgregado.Columns.Fk_Candidatura).IsEqualTo(IDCandidatura).ExecuteDataSet()

            For Each R_ As DataRow In dt.Tables(0).Rows
                ' Each row keeps its stored key, so saving the list back updates these rows
                ' instead of inserting new ones.
                r.Add(New DTOCandidaturaAgregado(DataRows.Try(R_, "PK_CandidaturaAgregado", 0),
                                                 DataRows.Try(R_, "FK_Parentesco", 0),
                                                 DataRows.Try(R_, "Nome", ""),
                                                 DataRows.Try(R_, "RAnualSujeitoIRS", 0R),
                                                 DataRows.Try(R_, "RAnualNaoSujeitoIRS", 0R),
                                                 DataRows.Try(R_, "DeducoesColecta", 0R),
                                                 DataRows.Try(R_, "ColectaLiquida", 0R),
                                                 DataRows.Try(R_, "NumProcessoIrmao", 0)
                                                 ))
            Next

            If r.Count = 0 Then
                'Não veio nada da candidatura, vamos ver se existiu em candidaturas anteriores do ano homologado
                Dim IDCandAnt As Integer = 0
                ' The inner join returns only earlier candidaturas that have agregado rows, and
                ' the descending sort puts the most recent earlier year first. A year before that
                ' one is therefore never chosen while a later one has members.
                dt = DALSASE.DB.Select(DALSASE.CandidaturasAgregado.Columns.Fk_Candidatura).From(DALSASE.CandidaturasAgregado.Schema) _
                 .InnerJoin(DALSASE.Candidatura.Pk_CandidaturaColumn, DALSASE.CandidaturasAgregado.Fk_CandidaturaColumn) _
                 .Where(DALSASE.Candidatura.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                 .And(DALSASE.Candidatura.Columns.AnoLectivo).IsLessThan(AnoLectivo) _
                 .OrderDesc(DALSASE.Candidatura.Columns.AnoLectivo).ExecuteDataSet()
                If dt.Tables(0).Rows.Count <> 0 Then
                    If dt.Tables(0).Rows(0)(0) IsNot DBNull.Value Then
                        IDCandAnt = CInt(dt.Tables(0).Rows(0)(0))
                    End If
                End If

                If IDCandAnt <> 0 Then
                    ' Passing False copies names and parentesco only, with every income and
                    ' deduction value set to zero.
                    r = DaListaAgregadosCandidaturaAnoLectivoAnterior(IDCandAnt, False)
                Else
                    Dim Ident As New DALIDENT.IdentAluno(IDAluno)
                    ' With no history at all, the list is seeded from the pupil's identification
                    ' record under parentesco ids 9, 1 and 2. A parent name that is blank or only
                    ' spaces is skipped. Every key is 0, so saving this list inserts new rows.
                    r.Add(New DTOCandidaturaAgregado(0, 9, Ident.Nome, 0, 0, 0, 0, 0))
                    If Trim(Ident.Pai) <> "" Then
                        r.Add(New DTOCandidaturaAgregado(0, 1, Ident.Pai, 0, 0, 0, 0, 0))
                    End If
                    If Trim(Ident.Mae) <> "" Then
                        r.Add(New DTOCandidaturaAgregado(0, 2, Ident.Mae, 0, 0, 0, 0, 0))
                    End If
                End If
            End If

            Return r
        End Function

        ''' <summary>
        ''' Copies the agregado rows of another candidatura. Every key is set to 0, so saving the
        ''' copy inserts new rows and leaves the source untouched.
        ''' </summary>
        Public Function DaListaAgregadosCandidaturaAnoLectivoAnterior(ByVal IDCandidatura As Integer, ByVal MantemValores As Boolean) As List(Of DTOCandidaturaAgregado)
            Dim r As New List(Of DTOCandidaturaAgregado)
            Dim dt As DataSet
            dt = DALSASE.DB.Select().From(DALSASE.CandidaturasAgregado.Schema) _
             .Where(DALSASE.CandidaturasAgregado.Columns.Fk_Candidatura).IsEqualTo(IDCandidatura).ExecuteDataSet()

            For Each row As DataRow In dt.Tables(0).Rows
                If MantemValores Then
                    r.Add(New DTOCandidaturaAgregado(0, DataRows.Try(row, "FK_Parentesco", 0),
                                                     DataRows.Try(row, "Nome", ""),
                                                     DataRows.Try(row, "RAnualSujeitoIRS", 0R),
                                                     DataRows.Try(row, "RAnualNaoSujeitoIRS", 0R),
                                                     DataRows.Try(row, "DeducoesColecta", 0R),
                                                     DataRows.Try(row, "ColectaLiquida", 0R),
                                                     DataRows.Try(row, "NumProcessoIrmao", 0)
                                                     ))
                Else 'Clona o ano anterior e deixa agregados com valor á zero
                    ' When MantemValores is False, only the parentesco and name are carried over.
                    ' Income, deductions and the sibling process number are all set to zero.
                    r.Add(New DTOCandidaturaAgregado(0, DataRows.Try(row, "FK_Parentesco", 0),
                                                     DataRows.Try(row, "Nome", ""),
                                                     0, 0, 0, 0, 0))
                End If
            Next

            Return r
        End Function

        Public Sub ApagaAgregadoCandidatura(ByVal IDCandidaturaAgregado As Integer)
            ' Deletes a single agregado row by its key.
            SubSonic.ActiveRecord(Of DALSASE.CandidaturasAgregado).Delete(IDCandidaturaAgregado)
        End Sub

        ''' <summary>
        ''' Builds a lookup from parentesco ID to its description, loaded from the DALMISI table.
        ''' </summary>
        Public Function DaListaGrausParentesco() As Dictionary(Of Integer, String)
            Dim r As New Dictionary(Of Integer, String)
            Dim dt As DataSet
            dt = DALMISI.DB.Select().From(DALMISI.Parentesco_Misi.Schema).ExecuteDataSet()

            For Each R_ As DataRow In dt.Tables(0).Rows
                ' Dictionary.Add throws if the table holds the same ID twice. The cell values are
                ' converted implicitly to Integer and String.
                r.Add(R_("ID"), R_("Parentesco"))
            Next

            Return r

        End Function

        ''' <summary>
        ''' Computes the monthly income per agregado member. Both income totals are added,
        ''' deductions and colecta are subtracted, and the result is divided by 12 months times the
        ''' number of members, rounded to 2 decimals. For example, (12000 + 6000 − (1200 + 600)) /
        ''' (12 × 3) = 16200 / 36 = 450.00.
        ''' </summary>
        Public Function CalculaValorCapitacao(ByVal TotalRendAnual As Double, ByVal TotalRendAnualBruto As Double, ByVal TotalDeducoes As Double, ByVal TotalColecta As Double, ByVal TotalElementosAgregado As Integer) As Double
            Dim r As Double = 0
            ' An agregado with zero members gives 0 instead of dividing by zero.
            If Not TotalElementosAgregado = 0 Then
                Dim TR As Double = TotalRendAnual + TotalRendAnualBruto
                Dim TD As Double = TotalDeducoes
                Dim TC As Double = TotalColecta
                r = Math.Round((TR - (TD + TC)) / (12 * TotalElementosAgregado), 2)
            End If
            Return r
        End Function

        ''' <summary>
        ''' Picks the escalão from the capitação. An incomplete form gives 0. An institucionalizado
        ''' or RSI pupil gets the escalão of type "I" or "I-NEE" for the level. Everyone else gets
        ''' the band whose limits contain the capitação.
        ''' </summary>
        Public Function CalculaIDEscalao(ByVal ValorCapitacao As Double, ByVal NEE As Boolean, ByVal FichaIncompleta As Boolean, ByVal Institucionalizado As Boolean, ByVal RSI As Boolean, ByVal IDAno As Integer, ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As Integer
            Dim dt As New DataSet
            Dim _Ser As New EscaloesService
            Dim _serUtil As New GLOBAL_.UtilService
            If FichaIncompleta Then
                Return 0
            Else
                ' Every lookup below filters by the teaching level of the given ano, not by the
                ' ano itself.
                Dim IDNivel As Integer = _serUtil.DaIDNivelEnsinoPeloIDAno(IDAno)
                If Institucionalizado = True Or RSI = True Then
                    If NEE Then
                        Return _Ser.DaIdEscalaoPeloTipo_Nivel(IDEscola, AnoLectivo, "I-NEE", IDNivel)
                    Else
                        Return _Ser.DaIdEscalaoPeloTipo_Nivel(IDEscola, AnoLectivo, "I", IDNivel)
                    End If
                Else
                    If NEE Then
                        ' Both limits are inclusive. For example, a capitação of 450 falls into a
                        ' band from 300.01 to 600. Bands are split by the EscalaoParaDeficientes
                        ' flag, so a NEE pupil and a non-NEE pupil with equal capitação can get
                        ' different escalões.
                        dt = DALSASE.DB.Select().From(DALSASE.Escalo.Schema).Where(DALSASE.Escalo.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                .And(DALSASE.Escalo.Columns.Fk_NivelEnsino).IsEqualTo(IDNivel) _
                                .And(DALSASE.Escalo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                .And(DALSASE.Escalo.Columns.EscalaoParaDeficientes).IsEqualTo(1) _
                                .And(DALSASE.Escalo.Columns.LimiteMinimo).IsLessThanOrEqualTo(ValorCapitacao) _
                                .And(DALSASE.Escalo.Columns.LimiteMaximo).IsGreaterThanOrEqualTo(ValorCapitacao) _
                                .ExecuteDataSet()
                    Else
                        dt = DALSASE.DB.Select().From(DALSASE.Escalo.Schema).Where(DALSASE.Escalo.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                .And(DALSASE.Escalo.Columns.Fk_NivelEnsino).IsEqualTo(IDNivel) _
                                .And(DALSASE.Escalo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                .And(DALSASE.Escalo.Columns.EscalaoParaDeficientes).IsEqualTo(0) _
                                .And(DALSASE.Escalo.Columns.LimiteMinimo).IsLessThanOrEqualTo(ValorCapitacao) _
                                .And(DALSASE.Escalo.Columns.LimiteMaximo).IsGreaterThanOrEqualTo(ValorCapitacao) _
                                .ExecuteDataSet()
                    End If


                    ' When no band contains the capitação, or the first cell is null, 0 is
                    ' returned. Otherwise the first column of the first row is converted
                    ' implicitly to Integer.
                    If dt.Tables(0).Rows.Count = 0 Then
                        Return 0
                    Else
                        If dt.Tables(0).Rows(0)(0) Is DBNull.Value Then
                            Return 0
                        Else
                            Return dt.Tables(0).Rows(0)(0)
                        End If
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Picks the escalão from the abono de família level instead of the capitação. It considers
        ''' only escalões marked available and continente, with the NEE flag chosen by the NEE
        ''' argument.
        ''' </summary>
        Public Function CalculaIDEscalaoContinente(ByVal AbonoFamilia As Integer,
                                                   ByVal NEE As Boolean,
                                                   ByVal NaoAtribuirAse As Boolean,
                                                   ByVal IDAno As Integer,
                                                   ByVal AnoLectivo As Integer,
                                                   ByVal IDEscola As Integer,
                                                   ByVal MatriculaProfissional As Boolean) As Integer

            Dim strSQL As String = ""
            Dim _ser As New EscaloesService
            Dim _Ser2 As New GLOBAL_.UtilService
            'Vai buscar fora o nivel de ensino do ano parametrizado
            If NaoAtribuirAse Then
                ' When the candidatura is marked not to receive ASE, 0 is returned before any
                ' query runs.
                Return 0
            Else
                Dim IDNivel As Integer = _Ser2.DaIDNivelEnsinoPeloIDAno(IDAno)
                strSQL = DALSASE.DB.Select(DALSASE.Escalo.Columns.Pk_Escalao, DALSASE.Escalo.Columns.Abreviatura).From(DALSASE.Escalo.Schema).BuildSqlStatement()
                ' The NEE filter is pasted into the SQL text as "<> 0" or "= 0". Year, level,
                ' school and abono level are passed as parameters.
                strSQL = strSQL & " WHERE " & DALSASE.Escalo.Columns.AnoLectivo & " = @AnoLectivo AND " &
                         DALSASE.Escalo.Columns.Fk_NivelEnsino & " = @IDNivel AND " &
                         DALSASE.Escalo.Columns.Fk_Escola & " = @IDEscola AND " &
                         DALSASE.Escalo.Columns.EscalaoParaDeficientes & If(NEE, " <> 0 ", " = 0") & " AND " &
                         DALSASE.Escalo.Columns.EscalaoAbonoFamilia & " = @AbonoFamilia AND " &
                         DALSASE.Escalo.Columns.Disponivel & " = 1  AND " &
                         DALSASE.Escalo.Columns.Continente & " <> 0 "


                Dim dt As DataTable
                dt = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, strSQL,
                                                                                         MilaLia.Core.SQL.Parameter(Of Integer)("AnoLectivo", AnoLectivo),
                                                                                         MilaLia.Core.SQL.Parameter(Of Integer)("IDNivel", IDNivel),
                                                                                         MilaLia.Core.SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                                                                                         MilaLia.Core.SQL.Parameter(Of Integer)("AbonoFamilia", AbonoFamilia))

                If dt.Rows.Count = 0 Then
                    Return 0
                Else
                    If dt.Rows(0)(0) Is DBNull.Value Then
                        Return 0
                    Else
                        ' A single match is returned directly. With several matches, the
                        ' abbreviation length breaks the tie.
                        If dt.Rows.Count = 1 Then
                            Return dt.Rows(0)(0)
                        Else
                            'Verifica abreviaturas
                            Dim IDEscRet As Integer
                            ' For the first group of anos, a matrícula profissional takes the
                            ' first escalão whose abbreviation is longer than 2 characters, and
                            ' any other matrícula takes one shorter than 2. The second group takes
                            ' one longer than 2. Other anos never return early.
                            For Each row As DataRow In dt.Rows
                                IDEscRet = row("PK_Escalao")
                                Dim AbrevEsc As String = row("Abreviatura")
                                Select Case IDAno
                                    Case 14, 15, 16
                                        'Apenas no Profissional
                                        If MatriculaProfissional Then
                                            If Len(AbrevEsc) > 2 Then Return IDEscRet
                                        Else
                                            'Se não Matricula Profissional, vai buscar pelo menor
                                            If Len(AbrevEsc) < 2 Then Return IDEscRet
                                        End If
                                    Case 18, 19, 20, 21, 22, 23, 42, 43, 44, 45
                                        'Apenas nas Artes
                                        If Len(AbrevEsc) > 2 Then Return IDEscRet
                                End Select
                            Next
                            ' When no row matched the length rule, IDEscRet still holds the key of
                            ' the last row read, and that key is returned.
                            Return IDEscRet
                        End If
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Loads the candidatura and passes its stored capitação, NEE, ficha incompleta,
        ''' institucionalizado and RSI values to the capitação-based overload.
        ''' </summary>
        Public Function CalculaIDEscalao(ByVal IDCandidatura As Integer, ByVal IDAno As Integer, ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As Integer
            Dim _candidatura As New DALSASE.Candidatura(IDCandidatura)
            Return Me.CalculaIDEscalao(_candidatura.ValorCapitacao,
                                       _candidatura.AlunoNEE,
                                       _candidatura.FichaIncompleta,
                                       _candidatura.Institucionalizado,
                                       _candidatura.Rsi,
                                       IDAno,
                                       AnoLectivo,
                                       IDEscola)
        End Function

        ''' <summary>
        ''' Recalculates and saves the escalão of every candidatura of a school and year, except
        ''' those whose escalão was changed by hand.
        ''' </summary>
        Public Sub RecalculaEscaloesCandidaturas(ByVal IDEscola As Integer,
                                                 ByVal AnoLectivo As Integer,
                                                 ByVal EscolaUsaInovarProfissional As Boolean,
                                                 ByVal LogUtilizador As String,
                                                 ByVal EscolaContinente As Boolean)
            Dim Continente_AnoLectivo_Fora9to12Cont As Boolean = False
            ' For a non-continente school from AnoLectivo 2017 onward, only candidaturas in an ano
            ' that CheckAnoInicialCicloEnsino accepts are recalculated. All others keep their
            ' escalão.
            If EscolaContinente = False Then
                If AnoLectivo >= 2017 Then
                    Continente_AnoLectivo_Fora9to12Cont = True
                End If
            End If


            Dim _ListaCand As List(Of DTOCandidatura) = Me.DaListaCandidaturasAnoLectivo(IDEscola, AnoLectivo, EscolaUsaInovarProfissional)
            Dim IDEscalao As Integer

            For Each _DTOCand As DTOCandidatura In _ListaCand
                'Recalcula os não mudaram o escalão manualmente.
                If _DTOCand.MudouEscalao_Manual = False Then
                    If Continente_AnoLectivo_Fora9to12Cont = True Then
                        If CheckAnoInicialCicloEnsino(_DTOCand.FK_AnoNaCandidatura) = False Then
                            Continue For
                        End If
                    End If
                    ' Every recalculation goes through the capitação-based CalculaIDEscalao. Each
                    ' candidatura is saved separately, so a failure part-way leaves the earlier
                    ' ones already changed.
                    IDEscalao = Me.CalculaIDEscalao(_DTOCand.PK_Candidatura, _DTOCand.FK_AnoNaCandidatura, AnoLectivo, IDEscola)
                    Dim _Cand As New DALSASE.Candidatura(_DTOCand.PK_Candidatura)
                    _Cand.Fk_Escalao = IDEscalao
                    _Cand.Save(LogUtilizador)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Deletes a candidatura with all its child rows. Alíneas and agregados go first, so none
        ''' is left pointing at a deleted candidatura.
        ''' </summary>
        Public Sub ApagaCandidaturaAluno(ByVal IDCandidatura As Integer)
            'Apaga Alineas
            Me.ApagaCandidaturaBeneficioNEE(IDCandidatura)
            ' Deletes by foreign key, which removes every alínea row of the candidatura at once.
            SubSonic.ActiveRecord(Of DALSASE.CandidaturasAlinea).Delete(DALSASE.CandidaturasAlinea.Columns.Fk_Candidatura, IDCandidatura)
            'Apaga Agregados
            SubSonic.ActiveRecord(Of DALSASE.CandidaturasAgregado).Delete(DALSASE.CandidaturasAgregado.Columns.Fk_Candidatura, IDCandidatura)
            'Apaga Candidatura
            SubSonic.ActiveRecord(Of DALSASE.Candidatura).Delete(IDCandidatura)
        End Sub

#End Region

    End Class
End Namespace
