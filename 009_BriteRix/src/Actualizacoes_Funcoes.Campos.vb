' Adds a missing column to a database table, then gives the rows already in that table a starting
' value chosen by table and column. CriaCampo first asks VerificaExisteCampoTabela whether the
' column is present. Only when it is absent does it run ALTER TABLE ... ADD and then the matching
' UPDATE statements, so each back-fill runs once, at the moment the column first appears. Every
' statement goes through ExecuteSQL or GetDataSet, using the default connection string of the
' provider named by NomeProvider. Some columns get a placeholder first and are then handed to
' helpers in other update classes that write the real values.
Imports BriteRix.DAL
Imports MilaLia.Core.BaseDados
Imports SubSonic
Imports MilaLia.Core.Dal

Partial Public Class Actualizacoes_Funcoes

#Region "Criação de Campos nas Tabelas"

    ''' <summary>
    ''' Tamanho is appended after the column name exactly as given, so it must carry the whole SQL
    ''' type clause, such as "INT" or "NVARCHAR(50)". A table and column pair that is not listed
    ''' below still gets its column, but no back-fill. Several branches read other columns (NumBI,
    ''' Cod_MISI, MatriculaActiva, AlunoComNEE, MarcacaoSumariosDiaria, CreatedOn,
    ''' ID_Freguesia_Residencia). Those columns must already exist before this method is called for
    ''' the dependent column.
    ''' </summary>
    Public Shared Sub CriaCampo(ByVal Campo As String, ByVal Tabela As String, ByVal Tamanho As String, ByVal NomeProvider As String)
        ' When the column already exists, nothing at all runs, including the helper calls. Calling
        ' this again for the same table and column therefore leaves the data untouched.
        If Not Actualizacoes_Funcoes.VerificaExisteCampoTabela(Tabela, Campo, NomeProvider) Then
            ' For example, Campo "Faltou" with Tamanho "BIT" on M_MatriculaAlunoAssiduidadeFCT
            ' builds "ALTER TABLE M_MatriculaAlunoAssiduidadeFCT ADD Faltou  BIT ". The extra
            ' spaces do not change the statement.
            Dim VarSQL As String = "ALTER TABLE " & Tabela & " ADD " & Campo & "  " & Tamanho & " "
            ' This must run before any UPDATE below, because every one of them names the new
            ' column.
            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, VarSQL)

            Dim SQL As String
            ' SQL starts empty. A table or column with no matching Case never executes it.
            SQL = ""

            ' The outer Select picks the table and the inner Select picks the column. The same
            ' column name can get different values under different tables: TipoSumario becomes 0
            ' in P_ProfessorSumario but 'FCT' in M_SumarioOrientadorAluno.
            Select Case Tabela

                Case "I_IdentAluno"
                    Select Case Campo
                        Case "ID_Freguesia_Residencia_Antiga"
                            ' Copies each row's current ID_Freguesia_Residencia into the new
                            ' column, so the existing value survives in it. This fails if that
                            ' source column is missing.
                            SQL = "UPDATE " & Tabela & " SET ID_Freguesia_Residencia_Antiga = ID_Freguesia_Residencia "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                    End Select
                Case "P_Professor"
                    Select Case Campo
                        Case "Telefone"
                            ' Existing rows get an empty string instead of the NULL that ADD
                            ' leaves.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "NumBI", "ProfessorExterno"
                            ' There is no WHERE clause, so every row in the table gets 0, here and
                            ' in the other single-value updates below.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "NumeroIdentificacao"
                            ' Copying from NumBI must come before the DROP COLUMN on the next
                            ' statement. In the reverse order the values would be lost and this
                            ' UPDATE would fail on a missing column.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = NumBI "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            ' After this, NumBI no longer exists on P_Professor. Adding NumBI
                            ' again later goes through the "NumBI" case above, which only sets it
                            ' to 0.
                            SQL = "ALTER TABLE " & Tabela & " DROP COLUMN NumBI "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "D_EncarregadoEducacao"
                    Select Case Campo
                        ' Each column in this list gets 0 in every existing row of
                        ' D_EncarregadoEducacao, so none of them is left NULL.
                        Case "NIF", "FK_Nacionalidade", "FK_Naturalidade", "FK_Distrito",
                             "FK_Concelho", "FK_Freguesia", "FK_FormacaoProfissional",
                             "FK_Profissao", "FK_SituacaoEmprego"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "M_LinhaMatriculaModulo"
                    Select Case Campo
                        Case "ProvaRecuperacao", "NotaPorEquivalencia"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "D_Configuracao"
                    Select Case Campo
                        ' The new column in this list starts at 0 for every configuration row. The
                        ' list also holds NumeroMaximoMinutosParaFazerSumario, so it is not only
                        ' true/false columns.
                        Case "UsaProgramaWinga", "UsaProgramaGestRec", "UsaProgramaGestRecP", "MarcacaoSumariosDiaria",
                              "OrdemTurmaPeloNumeroMatricula", "MostraEnderecoHTTP", "SumariosPorHoraInicioFim", "ProfessorPodeApagarSumario", "FaltasRecupParaLimiteFaltas",
                              "UsarGamaIPs", "SumariosPeloHorario", "ProfessorPodeApagarFaltas",
                              "SMTPUseDefaultCredentials", "MostraConfigSMTP", "UsaProgramaSIGE2", "UsaProgramaSIGE3",
                              "DCPodeMexerSumarios", "DTPodeMarcarFaltas", "NumeroMaximoMinutosParaFazerSumario", "DCMexeHabilitacoes",
                              "ConfigurarTipoSumario"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        ' The new column in this list starts at 1 for every configuration row.
                        Case "SumariosObrigatoriosFaltas", "OrdemNaturalModulos", "MostraLicencaNosRelatorios",
                               "OrdemPautasAlfabetica", "LimitarSumariosAosTemposModulos", "DTPodeApagarFaltas",
                               "ProfessorPodeMudarModuloSumario"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "EnderecoHTTP"
                            ' The same fixed text is written into every configuration row.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 'http://www.updates-server.example/updates/EnsinoProfissional2/' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "NumMinutosUmTempo"
                            ' Every configuration row gets the fixed value 45.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 45 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "NumeroMaximoDiasParaFazerSumario"
                            ' The column is first set to 0 for all rows, and the steps below may
                            ' raise it to 1.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Dim Ds As DataSet
                            ' GROUP BY returns one row per distinct MarcacaoSumariosDiaria value.
                            ' That column must already exist when this column is added.
                            SQL = "SELECT MarcacaoSumariosDiaria FROM D_Configuracao GROUP BY MarcacaoSumariosDiaria"
                            Ds = GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            ' Rows.Count is converted to Boolean, so an empty result (0 rows)
                            ' skips the rest and leaves the value at 0.
                            If Ds.Tables(0).Rows.Count Then
                                ' A NULL in the first grouped row also leaves the value at 0.
                                If Ds.Tables(0).Rows(0).Item("MarcacaoSumariosDiaria") IsNot DBNull.Value Then
                                    ' Only the first grouped row is read. If every row holds 1,
                                    ' that single group is True and all rows get 1. If the table
                                    ' holds both 0 and 1, only the group that happens to come
                                    ' first decides, because GROUP BY alone sets no order.
                                    If CBool(Ds.Tables(0).Rows(0).Item("MarcacaoSumariosDiaria")) Then
                                        ' There is no WHERE clause, so a True result changes every
                                        ' configuration row, not only the rows that have daily
                                        ' marking.
                                        SQL = "UPDATE D_Configuracao SET NumeroMaximoDiasParaFazerSumario = 1 "
                                        ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                                    End If
                                End If
                            End If

                        Case "PortaSMTP"
                            ' The port is written as quoted text, not as a number.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '587' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            ' Adding PortaSMTP also fills the server, login and password columns
                            ' of every row in one statement. Those columns must already exist, or
                            ' this UPDATE fails after the port has been written.
                            SQL = "UPDATE " & Tabela & " SET SMTP = 'smtp.gmail.com', LoginSMTP = 'noreply.updates@mail.example', PasswSMTP = 'SMTP_PASSWORD' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "SMTPEnableSSL"
                            ' Every configuration row gets 1.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "WebServiceSIGE3"
                            ' Existing rows get an empty string.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)


                    End Select

                Case "P_ProfessorSumario"
                    Select Case Campo
                        ' Both columns in this list start at 0 in every summary row.
                        Case "FK_DistribuicaoModulo", "TipoSumario"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "HoraInicio"
                            ' The column is blanked first, so that ColocaHorasNosSumarios runs
                            ' against a column with no NULLs.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            ' This helper gets no provider name, only a Boolean: True when
                            ' HoraInicio is added and False when HoraFim is added.
                            Actualizacoes_Funcoes2.ColocaHorasNosSumarios(True)

                        Case "HoraFim"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            ' This is the same helper as for HoraInicio, called with False.
                            Actualizacoes_Funcoes2.ColocaHorasNosSumarios(False)

                        Case "SumarioAulasConjuntas"
                            ' Existing summaries get an empty string.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                    End Select

                Case "M_Turma"
                    Select Case Campo
                        Case "DTDiaSemanaAtende", "FK_TempoLectivoDTTempoAtende"
                            ' Both columns start at 0 in every M_Turma row.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "FK_EscolaAgrupamento"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ' 0 is written first, and ColocaFKEscolaAgrupamento_Turmas then runs.
                            ' Like ColocaHorasNosSumarios, it receives no provider name.
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Actualizacoes_Funcoes3.ColocaFKEscolaAgrupamento_Turmas()

                        Case "ExportarTurmaParaMISI", "ExportarFSE"
                            ' Both export flags start at 1 for every existing class.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "M_SumarioOrientadorAluno"
                    Select Case Campo
                        Case "TipoSumario"
                            ' In this table TipoSumario is text, and every existing row is marked
                            ' 'FCT'.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 'FCT' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "HoraInicioSumario", "HoraFimSumario"
                            ' Both time columns get the text '00:00', not NULL.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '00:00' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "FK_TipoSumario"
                            ' Existing rows get 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                    End Select

                Case "C_Disciplina"
                    Select Case Campo
                        Case "Cod_MISI"
                            ' Every subject gets 0 before ColocaCodigosDisciplinasMISI runs with
                            ' the same provider.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Actualizacoes_MISI.ColocaCodigosDisciplinasMISI(NomeProvider)

                        Case "PodeMexerCodMISI"
                            ' Every row is set to 1, and the next statement resets the rows that
                            ' already have a code. For example, a subject with Cod_MISI 0 ends at
                            ' 1, and one with Cod_MISI 12 ends at 0. Cod_MISI must exist, so it
                            ' has to be added before this column.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 WHERE (Cod_MISI <> 0)"
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "ParametroDisciplinaMISI"
                            ' Existing subjects get an empty string.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                    End Select

                Case "M_MatriculaComportamentoAluno"
                    Select Case Campo
                        Case "FK_Disciplina", "FK_Turma"
                            ' Both columns in this Case start at 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            ' The helper runs only when FK_Turma is the column being added, not
                            ' when FK_Disciplina is.
                            If Campo = "FK_Turma" Then
                                Actualizacoes_Funcoes2.ColocaDisciplinaTurmaComportamentoAluno(NomeProvider)
                            End If
                    End Select

                Case "M_OfertaCurricular"
                    Select Case Campo
                        Case "NumMaxFaltInjustificadas"
                            ' Existing offers get 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "C_CursoContratoFormacao"
                    Select Case Campo
                        Case "AnoLectivoInicio", "AnoLectivoFim"
                            ' Both year columns start at 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            ' ColocaAnoLectivoInicioFimContratoCurso runs only when AnoLectivoFim
                            ' is the column being added.
                            If Campo = "AnoLectivoFim" Then
                                Actualizacoes_Funcoes2.ColocaAnoLectivoInicioFimContratoCurso(NomeProvider)
                            End If
                    End Select

                Case "M_EquipaPedagogicaActas"
                    Select Case Campo
                        Case "ActaBloqueada"
                            ' Every existing record gets 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "M_EquipaPedagogicaSinteses"
                    Select Case Campo
                        Case "Periodo"
                            ' Every existing synthesis gets 1.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "M_Habilitacao"
                    Select Case Campo
                        Case "AnoLectivoConclusao"
                            ' Existing qualifications get an empty string here, while the three
                            ' columns below get 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "MCD_DecLei139", "MediaCurso_DecLei139", "MediaAcessoES_DecLei139"
                            ' Each of the three columns gets 0 in every row.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "C_ModuloCurricular"
                    Select Case Campo
                        Case "CodigoInterno"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ' 0 is written first, then GeraTabela_TMP_ModuloCurricular runs with
                            ' the same provider.
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Actualizacoes_Scripts_Modulos.GeraTabela_TMP_ModuloCurricular(NomeProvider)
                    End Select

                Case "C_Curso"
                    Select Case Campo
                        Case "Cod_ME"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ' Every course starts at 0 before ColocaCodigosCursos fills codes
                            ' through the same provider.
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Actualizacoes_MISI.ColocaCodigosCursos(NomeProvider)
                    End Select

                Case "M_Matricula"
                    Select Case Campo
                        Case "EscalaoEIniciativas", "EscolaEnsinoRegular_Patrocinio", "Grau_Patrocinio", "Encaminhamento_Cooperacao"
                            ' Each text column in this list starts as an empty string.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                        Case "MatriculaActiva", "ExportarParaFSE"
                            ' Existing enrolments start with these flags at 1.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                        Case "IDRegime_Patrocinio", "Capitacao_Desenvolvimento", "Despacho50_2005", "EscalaoAbonoFamilia",
                             "AlunoComNEE", "RepresentantePais", "DelegadoTurma", "SubDelegadoTurma", "AlunoCEI"
                            ' Each column in this list starts at 0 in every enrolment.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "DataMatricula"
                            ' Copies each enrolment's own CreatedOn value, row by row, into
                            ' DataMatricula.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = CreatedOn "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "FK_Averbamento"
                            ' No UPDATE runs here: the new column keeps whatever ADD gave it, and
                            ' CriaRegistosAverbamentoMatricula does the rest.
                            Actualizacoes_Funcoes3.CriaRegistosAverbamentoMatricula(NomeProvider)

                        Case "ExportarMISI"
                            ' Every row is set to 1, and the next statement clears the inactive
                            ' ones. An enrolment with MatriculaActiva 1 ends at 1, and one with 0
                            ' ends at 0. MatriculaActiva must already exist.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 WHERE (MatriculaActiva = 0) "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                        Case "CodigoMISI_NEE"
                            ' Only rows with AlunoComNEE = 1 get 0. Every other row keeps what ADD
                            ' gave it.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 WHERE (AlunoComNEE = 1) "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "D_MapaApuramentoMISI"
                    Select Case Campo
                        Case "TotalRefeicoesEscalaoA", "TotalRefeicoesEscalaoB", "NaoTemCantina"
                            ' Each column in this list starts at 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "D_AccoesFormacaoMISI"
                    Select Case Campo
                        Case "AccaoRealizada"
                            ' Every existing action is marked 1.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "D_Escola"
                    Select Case Campo
                        Case "CodigoEscola"
                            ' Every school gets 0 first. A row that the loop below skips keeps
                            ' this 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Dim Ds As DataSet
                            ' One row per distinct pair. For example, rows (7, private), (7, not
                            ' private) and (9, not private) lead to three separate UPDATEs.
                            SQL = "SELECT FK_EscolaMISI, EscolaPrivada FROM D_Escola GROUP BY FK_EscolaMISI, EscolaPrivada"
                            Ds = GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            For Each Linha As DataRow In Ds.Tables(0).Rows
                                ' A pair whose EscolaPrivada is NULL is skipped, so those schools
                                ' keep CodigoEscola 0.
                                If Linha.Item("EscolaPrivada") IsNot DBNull.Value Then
                                    If CBool(Linha.Item("EscolaPrivada")) Then
                                        ' The code comes from an EscolasPrivadoMISI built from the
                                        ' school id and is joined into the SQL without quotes, so
                                        ' it goes in as a numeric literal.
                                        Dim MISIP As EscolasPrivadoMISI = New EscolasPrivadoMISI(CInt(Linha.Item("FK_EscolaMISI")))
                                        ' The UPDATE is limited to the D_Escola rows with this
                                        ' (FK_EscolaMISI, EscolaPrivada) pair, so each school
                                        ' receives its own code.
                                        SQL = "UPDATE D_Escola SET CodigoEscola = " & MISIP.Codigo & " WHERE (FK_EscolaMISI = " & CInt(Linha.Item("FK_EscolaMISI")) & ") AND (EscolaPrivada = 1) "
                                    Else
                                        ' For schools that are not private, the code comes from
                                        ' EscolasMISI.Cod_Escola, built from the same id.
                                        Dim MISI As EscolasMISI = New EscolasMISI(CInt(Linha.Item("FK_EscolaMISI")))
                                        SQL = "UPDATE D_Escola SET CodigoEscola = " & MISI.Cod_Escola & " WHERE (FK_EscolaMISI = " & CInt(Linha.Item("FK_EscolaMISI")) & ") AND (EscolaPrivada = 0) "
                                    End If
                                    ' Runs the UPDATE built by whichever branch applied, once for
                                    ' each pair that was not skipped.
                                    ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                                End If

                            Next

                        Case "ImprimeFreguesiaNosMapas"
                            ' Every school gets 1.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "D_ProtocoloEmpresa"
                    Select Case Campo
                        Case "FK_Protocolo"
                            ' Existing rows get 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "P_SumarioDTurmaDCurso"
                    Select Case Campo
                        Case "FK_Turma"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ' 0 is written first, then ColocaFKTurmaSumariosDTDC fills the class
                            ' through the same provider.
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Actualizacoes_Funcoes2.ColocaFKTurmaSumariosDTDC(NomeProvider)
                    End Select

                Case "M_EstatutoAlunoMedidasCorrectivas"
                    Select Case Campo
                        Case "FaltasJustificadasRecupera", "FaltasInJustificadasRecupera"
                            ' Both columns start at 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "M_ProvaRecuperacao"
                    Select Case Campo
                        Case "FK_EpocaRecuperacao", "FaltouProva"
                            ' Both columns start at 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            ' ColocaFKEpocaRecuperacao runs only when FK_EpocaRecuperacao is the
                            ' column being added.
                            If Campo = "FK_EpocaRecuperacao" Then
                                Actualizacoes_Funcoes2.ColocaFKEpocaRecuperacao(NomeProvider)
                            End If
                    End Select

                Case "D_CalendarioEpocaRecuperacao"
                    Select Case Campo
                        Case "SalaProva"
                            ' Existing rows get an empty string.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "M_MatriculaAlunoPAPJuri"
                    Select Case Campo
                        Case "Nota"
                            ' Existing jury records get 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "H_HorarioDatas"
                    Select Case Campo
                        Case "FK_OfertaCurricular"
                            ' 0 is written first. A row with no matching M_OfertaTurno keeps it
                            ' after the join update below.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            ' The UPDATE ... FROM ... INNER JOIN statement copies
                            ' FK_OfertaCurricular from the M_OfertaTurno row whose PK_OfertaTurno
                            ' equals the row's FK_OfertaTurno. VarSQL is reused to build it.
                            VarSQL = "UPDATE H_HorarioDatas SET H_HorarioDatas.FK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular "
                            VarSQL += "FROM H_HorarioDatas INNER JOIN M_OfertaTurno ON H_HorarioDatas.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno"
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, VarSQL)
                    End Select

                Case "M_ActasDireccaoCurso"
                    Select Case Campo
                        Case "AnoLectivo"
                            ' Every record gets the same fixed value before
                            ' ColocaAnoLectivoActasDC runs.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 2010 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)

                            Actualizacoes_Funcoes3.ColocaAnoLectivoActasDC(NomeProvider)

                    End Select

                Case "D_AnoLectivo"
                    Select Case Campo
                        Case "NumMinutosTempoLetivo"
                            ' Every school year gets the fixed value 45.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 45 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                        Case "DisponivelParaConsulta", "PublicarNotas1P", "PublicarNotas2P", "PublicarNotas3P"
                            ' Each of these columns starts at 1.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 1 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                        Case "BloquearNotasPelaAssiduidade"
                            ' Existing years start with this setting at 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                        Case "ValorMinimoAssiduidadeParaNotas"
                            ' Every school year gets the fixed value 90.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 90 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "M_MatriculaAlunoAssiduidadeFCT"
                    Select Case Campo
                        Case "Faltou"
                            ' Existing attendance rows get 0.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                    End Select

                Case "D_CronogramaPAP"
                    Select Case Campo
                        Case "FK_Curso"
                            ' 0 is written first, then ColocaCursoNoCronogramaPAP runs.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Actualizacoes_Funcoes3.ColocaCursoNoCronogramaPAP(NomeProvider)
                    End Select

                Case "M_DistribuicaoModulo"
                    Select Case Campo
                        Case "CargaHorariaTempos"
                            ' 0 is written first, then ColocaTemposNaDistribuicaoModulo fills the
                            ' values.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = 0 "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Actualizacoes_Funcoes3.ColocaTemposNaDistribuicaoModulo(NomeProvider)
                    End Select

                Case "D_AgrupamentosMISI"
                    Select Case Campo
                        Case "CodConcelho"
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ' The column is blanked before the object below is created, so its
                            ' Save runs while CodConcelho already exists.
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)
                            Dim Ag As New AgrupamentosMisiUpdate
                            ' A new AgrupamentosMisiUpdate is created and saved immediately, with
                            ' no properties set in this method.
                            Ag.Save()
                    End Select

                Case "D_DisciplinasMISI"
                    Select Case Campo
                        Case "BasVocacional", "Sec_Artistico_ArtesVisuaisEAudioVisuais",
                             "Sec_Artistico_Musica", "Sec_Artistico_Danca",
                             "Sec_Recorrente_ArtesVisuaisEAudioVisuais",
                             "Sec_Vocacional"
                            ' Each column in this list starts as an empty string in every row.
                            SQL = "UPDATE " & Tabela & " SET " & Campo & " = '' "
                            ExecuteSQL(DataService.GetInstance(NomeProvider).DefaultConnectionString, SQL)


                    End Select
            End Select

        End If


    End Sub

#End Region

End Class
