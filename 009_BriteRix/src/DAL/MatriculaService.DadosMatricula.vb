' Persists and reads the enrolment (Matricula) data of a student, including its guardian,
' supplementary, statistical and observation fields, through SubSonic records. Each save method
' loads the record by its key, copies the given values and calls Save with the logging user.
' Integer flags use -1 to clear a nullable field, 1 for true and any other value for false. The
' deletion check and the deletion routine work on the same dependent tables: enrolment lines,
' their modules, absences and assessment records. A last query reports whether the student is
' enrolled in another course in the same school year.
Imports System.Data
Imports BriteRix.EOD
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports MilaLia.Core.EnumLog
Imports System.Web


Namespace DAL

    Partial Public Class MatriculaService

        ''' <summary>
        ''' Saves the guardian of an enrolment and creates it when the enrolment has none yet. The
        ''' guardian is loaded through the key stored on the enrolment, so an empty or unknown key
        ''' yields a new record that is filled and inserted.
        ''' </summary>
        Public Sub GravaDadosMatriculaEncEdu(ByVal IDMatricula As Integer, ByVal TipoEncEdu As Integer, ByVal Nome As String, ByVal Residencia As String, ByVal IDCodPostal As Integer, ByVal Telefone As String, ByVal Telemovel As String, ByVal Fax As String, ByVal Email As String, ByVal NIF As Integer, ByVal IDNacionalidade As Integer, ByVal IDNaturalidade As Integer, ByVal IDDistrito As Integer, ByVal IDConcelho As Integer, ByVal IDFreguesia As Integer, ByVal IDFormacaoProfissional As Integer, ByVal IDProfissao As Integer, ByVal IDSituacaoEmprego As Integer, ByVal UtilizadorLog As String)
            Dim encEdu As EncarregadoEducacao
            Dim matricula As Matricula
            Dim criaEncEdu As Boolean = False

            matricula = New Matricula(IDMatricula)
            encEdu = New EncarregadoEducacao(matricula.EncarregadoEducacao)
            ' The new-record state must be captured before Save, because after saving the record
            ' is no longer new and the link step below would be skipped.
            If encEdu.IsNew Then
                criaEncEdu = True
            End If
            encEdu.Tipo = TipoEncEdu
            encEdu.Nome = Nome
            encEdu.Residencia = Residencia
            encEdu.Fk_CodigoPostal = IDCodPostal
            encEdu.Telefone = Telefone
            encEdu.Telemovel = Telemovel
            encEdu.Fax = Fax
            encEdu.Email = Email
            encEdu.Nif = NIF
            encEdu.Fk_Nacionalidade = IDNacionalidade
            encEdu.Fk_Naturalidade = IDNaturalidade
            encEdu.Fk_Distrito = IDDistrito
            encEdu.Fk_Concelho = IDConcelho
            encEdu.Fk_Freguesia = IDFreguesia
            encEdu.Fk_FormacaoProfissional = IDFormacaoProfissional
            encEdu.Fk_Profissao = IDProfissao
            encEdu.Fk_SituacaoEmprego = IDSituacaoEmprego
            encEdu.Save(UtilizadorLog)

            ' The enrolment is only re-saved when a guardian was just created.
            ' Pk_EncarregadoEducacao is read after Save so that the key assigned on insert is
            ' stored. An existing guardian is already linked.
            If criaEncEdu Then
                matricula.EncarregadoEducacao = encEdu.Pk_EncarregadoEducacao
                matricula.Save(UtilizadorLog)
            End If
        End Sub

        ''' <summary>
        ''' Overwrites only the observations of the enrolment and saves it under the given user.
        ''' </summary>
        Public Sub GravaDadosMatriculaObservacoes(ByVal IDMatricula As Integer, ByVal Observacoes As String, ByVal UtilizadorLOG As String)
            Dim matricula As Matricula

            matricula = New Matricula(IDMatricula)
            matricula.Observacoes = Observacoes
            matricula.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Saves the supplementary enrolment fields in one pass. Tri-state integers clear the field
        ''' on -1, set true on 1, and set false on anything else. For example, SairLivre = 0 or 2
        ''' both store False. Date strings that are empty or blank leave the field null.
        ''' </summary>
        Public Sub GravaDadosMatriculaSuplementar(ByVal IDMatricula As Integer, ByVal SairLivre As Integer, ByVal SairAlmoco As Integer, ByVal SairTempo As Integer, ByVal Trabalhador As Boolean, ByVal AlunoNEE As Boolean, ByVal EscalaoASe As String, ByVal EscalaoEIniciativas As String, ByVal Transporte As Integer, ByVal Zona As Integer, ByVal ContratoME As Integer, ByVal IDRegime_Patrocinio As Integer, ByVal Escola_Patrocinio As String, ByVal Grau_Patrocinio As Integer, ByVal Capitacao_Desenvol As Double, ByVal Encaminhamento_Cooperacao As String, ByVal Inicio_Cooperacao As String, ByVal Validade_Cooperacao As String, ByVal EscalaoAbono As Integer, ByVal ExportarMISI As Boolean, ByVal ExportarFSE As Boolean, ByVal UtilizadorLOG As String, ByVal extra As String, ByVal CodigoMISINEE As Integer, ByVal CEI As Boolean)
            Dim matricula As Matricula

            matricula = New Matricula(IDMatricula)
            ' Setting the HasValue flag to False stores null instead of false, so "not answered"
            ' stays distinct from "not allowed".
            Select Case SairLivre
                Case -1
                    matricula.AutorizaSairLivreHasValue = False
                Case 1
                    matricula.AutorizaSairLivre = True
                Case Else
                    matricula.AutorizaSairLivre = False
            End Select
            Select Case SairAlmoco
                Case -1
                    matricula.AutorizaSairAlmocoHasValue = False
                Case 1
                    matricula.AutorizaSairAlmoco = True
                Case Else
                    matricula.AutorizaSairAlmoco = False
            End Select
            Select Case SairTempo
                Case -1
                    matricula.AutorizaSairTempoHasValue = False
                Case 1
                    matricula.AutorizaSairTempo = True
                Case Else
                    matricula.AutorizaSairTempo = False
            End Select
            matricula.TrabalhadorEstudante = Trabalhador
            matricula.AlunoComNEE = AlunoNEE
            matricula.EscalaoAse = EscalaoASe
            matricula.EscalaoEIniciativas = EscalaoEIniciativas
            matricula.EscalaoAbonoFamilia = EscalaoAbono
            Select Case Transporte
                Case -1
                    matricula.UsaTransporteHasValue = False
                Case 1
                    matricula.UsaTransporte = True
                Case Else
                    matricula.UsaTransporte = False
            End Select

            matricula.Zona = Zona
            matricula.Fk_ContratoME = ContratoME
            matricula.IDRegime_Patrocinio = IDRegime_Patrocinio
            matricula.EscolaEnsinoRegular_Patrocinio = Escola_Patrocinio
            matricula.Grau_Patrocinio = Grau_Patrocinio
            matricula.Capitacao_Desenvolvimento = Capitacao_Desenvol
            matricula.Encaminhamento_Cooperacao = Encaminhamento_Cooperacao
            ' Trim treats a whitespace-only date as empty. Otherwise the text is converted by
            ' UtilService.CDateMinha, and .Date drops any time part, so only the day is stored.
            If Trim(Inicio_Cooperacao) <> "" Then
                matricula.Inicio_Cooperacao = UtilService.CDateMinha(Inicio_Cooperacao).Date
            Else
                matricula.Inicio_CooperacaoHasValue = False
            End If
            If Trim(Validade_Cooperacao) <> "" Then
                matricula.Validade_Cooperacao = UtilService.CDateMinha(Validade_Cooperacao).Date
            Else
                matricula.Validade_CooperacaoHasValue = False
            End If
            matricula.ExportarMISI = ExportarMISI
            matricula.ExportarParaFSE = ExportarFSE
            matricula.Extra = extra
            'nee
            If AlunoNEE Then
                matricula.CodigoMISI_Nee = CodigoMISINEE
            Else
                matricula.CodigoMISI_NeeHasValue = False
            End If

            matricula.AlunoCEI = CEI
            matricula.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Saves the statistical fields of the enrolment. TemComputador and TemInternet use the
        ''' same -1 / 1 / other convention as the supplementary save, and the remaining values are
        ''' copied as given.
        ''' </summary>
        Public Sub GravaDadosMatriculaEstatistico(ByVal IDMatricula As Integer, ByVal TemComputador As Integer, ByVal TemInternet As Integer, ByVal HorasApoio As Double, ByVal AbandonouApoio As Boolean, ByVal Actividade As Boolean, ByVal HorasActividade As Integer, ByVal Despacho50_2005 As Integer, ByVal RepresentantePais As Boolean, ByVal DelegadoTurma As Boolean, ByVal SubDelegadoTurma As Boolean, ByVal UtilizadorLOG As String)
            Dim matricula As Matricula

            matricula = New Matricula(IDMatricula)
            Select Case TemComputador
                Case -1
                    matricula.TemComputadorHasValue = False
                Case 1
                    matricula.TemComputador = True
                Case Else
                    matricula.TemComputador = False
            End Select
            Select Case TemInternet
                Case -1
                    matricula.TemInternetHasValue = False
                Case 1
                    matricula.TemInternet = True
                Case Else
                    matricula.TemInternet = False
            End Select
            matricula.HorasApoio = HorasApoio
            matricula.AbandonouApoio = AbandonouApoio
            matricula.ActividadeOrientacao = Actividade
            matricula.HorasActividade = HorasActividade
            matricula.Despacho50_2005 = Despacho50_2005
            matricula.RepresentantePais = RepresentantePais
            matricula.DelegadoTurma = DelegadoTurma
            matricula.SubDelegadoTurma = SubDelegadoTurma
            matricula.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Changes the situation and its date on one enrolment line. An ID of 0 is ignored, so
        ''' callers can pass 0 when no line is selected. Save is called without a logging user,
        ''' unlike the other save methods here.
        ''' </summary>
        Public Sub AlteraEstadoSituacaoMatricula(ByVal IDLinhaMatricula As Integer, ByVal IDSituacao As Integer, ByVal DataSituacao As Date)
            Dim linhaMatricula As LinhaMatricula

            If IDLinhaMatricula = 0 Then Exit Sub
            linhaMatricula = New LinhaMatricula(IDLinhaMatricula)
            linhaMatricula.Fk_SituacaoMatricula = IDSituacao
            linhaMatricula.DataSituacao = DataSituacao
            linhaMatricula.Save()
        End Sub

        ''' <summary>
        ''' Returns the guardian's data as a flat list of strings, in a fixed order that callers
        ''' read by position. The order is type, name, residence, postal-code key, code, CP3,
        ''' locality, the phone fields, email, NIF, the foreign keys, and finally residence again
        ''' (21 entries per row).
        ''' </summary>
        Public Function DaDadosEncarregadoEducacao(ByVal IDEncEdu As Integer) As List(Of String)
            Dim dt As DataSet
            Dim dr As DataRow
            Dim listFinal As New List(Of String)
            ' The inner join with ParentescoMISI drops guardians whose type has no matching row,
            ' giving an empty list. The left join keeps guardians without a postal code, whose
            ' postal columns then come back null.
            dt = DB.Select(EncarregadoEducacao.Columns.Tipo, EncarregadoEducacao.Columns.Nome, EncarregadoEducacao.Columns.Residencia, _
                           EncarregadoEducacao.Columns.Fk_CodigoPostal, T_Codigos_Postai.Columns.Codigo, T_Codigos_Postai.Columns.CP3, T_Codigos_Postai.Columns.Localidade, _
                           EncarregadoEducacao.Columns.Telefone, EncarregadoEducacao.Columns.Telemovel, EncarregadoEducacao.Columns.Fax, EncarregadoEducacao.Columns.Email, _
                           EncarregadoEducacao.Columns.Nif, EncarregadoEducacao.Columns.Fk_Nacionalidade, EncarregadoEducacao.Columns.Fk_Naturalidade, EncarregadoEducacao.Columns.Fk_Distrito, _
                           EncarregadoEducacao.Columns.Fk_Concelho, EncarregadoEducacao.Columns.Fk_Freguesia, EncarregadoEducacao.Columns.Fk_FormacaoProfissional, EncarregadoEducacao.Columns.Fk_Profissao, _
                           EncarregadoEducacao.Columns.Fk_SituacaoEmprego, EncarregadoEducacao.Columns.Residencia _
                           ).From(EncarregadoEducacao.Schema) _
                            .InnerJoin(ParentescoMISI.Pk_ParentescoMISIColumn, EncarregadoEducacao.TipoColumn) _
                            .LeftOuterJoin(T_Codigos_Postai.IdColumn, EncarregadoEducacao.Fk_CodigoPostalColumn) _
                            .Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).IsEqualTo(IDEncEdu) _
                            .ExecuteDataSet
            ' Each null column is replaced by its default: "0" for numeric keys and "" for text.
            ' Positions therefore stay stable even when data is missing. An unknown ID returns an
            ' empty list.
            For Each dr In dt.Tables(0).Rows
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Tipo, "0"))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Nome, ""))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Residencia, ""))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fk_CodigoPostal, "0"))
                listFinal.Add(dr.Try(Of String)(T_Codigos_Postai.Columns.Codigo, ""))
                listFinal.Add(dr.Try(Of String)(T_Codigos_Postai.Columns.CP3, ""))
                listFinal.Add(dr.Try(Of String)(T_Codigos_Postai.Columns.Localidade, ""))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Telefone, ""))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Telemovel, ""))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fax, ""))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Email, ""))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Nif, ""))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fk_Nacionalidade, "0"))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fk_Naturalidade, "0"))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fk_Distrito, "0"))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fk_Concelho, "0"))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fk_Freguesia, "0"))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fk_FormacaoProfissional, "0"))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fk_Profissao, "0"))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Fk_SituacaoEmprego, "0"))
                listFinal.Add(dr.Try(Of String)(EncarregadoEducacao.Columns.Residencia, ""))
            Next dr
            Return listFinal
        End Function

        ''' <summary>
        ''' Returns True when the enrolment has no non-zero grade dated outside the school year. For
        ''' AnoLectivo = 2015 the range runs from "01-09-2015" to "31-08-2016", because + binds
        ''' tighter than &amp;, so AnoLectivo + 1 is 2016.
        ''' </summary>
        Private Function VerificaPodeApagarMatriculaAlunoRecupNotas(ByVal IDMatricula As Integer, ByVal AnoLectivo As Integer) As Boolean
            Dim strSql As String
            Dim dt As DataSet
            Dim inicioAno As Date = UtilService.CDateMinha("01-09-" & AnoLectivo)
            Dim FimAno As Date = UtilService.CDateMinha("31-08-" & AnoLectivo + 1)
            Dim podeApagar As Boolean = False

            ' The SQL is built from the SubSonic select text plus a hand-written WHERE. SQL Server
            ' CONVERT style 105 reads dates as dd-mm-yyyy. Rows with a null DataNota make NOT
            ' BETWEEN unknown and are not returned.
            strSql = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, LinhaMatriculaModulo.Columns.DataNota).From(LinhaMatricula.Schema).InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).BuildSqlStatement + _
            "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & LinhaMatriculaModulo.Columns.Nota & " <> 0 ) AND NOT (" & _
            LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" & inicioAno & "',105) AND CONVERT(DATETIME,'" & FimAno & "',105) ) "

            dt = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSql)
            ' Any returned row means a graded module exists outside the year, so the answer is
            ' False.
            If dt.Tables(0).Rows.Count = 0 Then
                podeApagar = True
            Else
                podeApagar = False
            End If
            Return podeApagar
        End Function

        ''' <summary>
        ''' Verifica se pode apagar a matrícula de aluno. Não pode ter notas ou faltas no ano lectivo.
        ''' </summary>
        Public Function VerificaPodeApagarMatriculaAluno(ByVal IDMatricula As Integer, ByVal AnoLectivo As Integer) As Boolean
            ' Both year bounds are built the same way as in the helper above. For example, 2015
            ' gives 1 September 2015 to 31 August 2016 inclusive.
            Dim dt As DataSet
            Dim inicioAno As Date = UtilService.CDateMinha("01-09-" & AnoLectivo)
            Dim FimAno As Date = UtilService.CDateMinha("31-08-" & AnoLectivo + 1)
            Dim podeApagar As Boolean = False

            'verificar notas
            dt = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, LinhaMatriculaModulo.Columns.DataNota) _
            .From(LinhaMatricula.Schema) _
            .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
            .And(LinhaMatriculaModulo.Columns.Nota).IsNotEqualTo(0) _
            .ExecuteDataSet

            ' Inside this loop podeApagar = True means a blocking grade was found: a non-zero
            ' grade dated within the year with no recovery test attached. The block after the loop
            ' turns that into the final False. Grades with no date are skipped.
            For Each dr As DataRow In dt.Tables(0).Rows
                If dr("DataNota") Is DBNull.Value Then

                Else
                    ' A grade in the year that has a ProvaRecuperacao row does not block deletion.
                    ' Only the first grade without one matters, hence Exit For.
                    If (UtilService.CDateMinha(dr("DataNota")) >= inicioAno) And (UtilService.CDateMinha(dr("DataNota")) <= FimAno) Then
                        'ver se é uma prova de recuperação
                        Dim provaRec As New ProvaRecuperacao(ProvaRecuperacao.Columns.Fk_LinhaMatriculaModulo, CInt(dr("Pk_LinhaMatriculaModulo")))
                        If provaRec.IsNew Then
                            podeApagar = True
                            Exit For
                        End If
                    End If
                End If
            Next

            ' Absences are only checked when no blocking grade was found. Any absence day within
            ' the year range forbids deletion, and none allows it.
            If podeApagar = False Then
                ' Só verifica faltas se podeApagar = false, se já encontrou notas neste ano lectivo não é preciso verificar as faltas agora

                ' verificar faltas
                Dim servFaltas As New FaltasService
                Dim listaDiasFaltas As List(Of Date) = servFaltas.DaListaDiasFaltasAluno(IDMatricula, inicioAno, FimAno)

                If listaDiasFaltas.Count = 0 Then
                    podeApagar = True
                Else
                    podeApagar = False
                End If
            Else
                podeApagar = False
            End If

            Return podeApagar
        End Function

        ''' <summary>
        '''Apaga a matrícula de aluno e todas as dependências
        ''' </summary>
        ''' <param name="IDMatricula">ID matrícula que quer apagar</param>
        ''' <param name="EnderecoIP">Endereço IP da máquina que está a ser utilizada</param>
        ''' <param name="UtilizadorLog">Utilizador que cria o registo de log</param>
        Public Sub ApagaMatriculaAluno(ByVal IDMatricula As Integer, ByVal ApagouPelosAuxilios As Boolean, ByVal EnderecoIP As String, ByVal UtilizadorLog As String)
            ' Writes the log entry first, with the student key read from the enrolment while it
            ' still exists. The auxiliary-deletion flag only changes the log action text.
            Dim logServ As New LogService
            Dim mat As New Matricula(IDMatricula)
            Dim strLog As String = "APAGOU MATRICULA"
            If ApagouPelosAuxilios Then
                strLog = "AUXILIO APAGOU MATRICULA"
            End If
            logServ.SaveLog(strLog, EnderecoIP, "Apagou Matricula PK: " & IDMatricula & " do Aluno: " & mat.Fk_Aluno, "", Nothing, UtilizadorLog)
            'Devem ser apagadas todas as tabelas dependentes de LinhaMatricula
            Dim dt As DataSet
            ' The first pass covers enrolment lines that have modules. The inner join returns a
            ' line once per module, and all of its modules are removed together on its first row.
            dt = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula).From(LinhaMatricula.Schema).InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                   .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet
            Dim dt2 As DataSet
            For Each dr As DataRow In dt.Tables(0).Rows
                ' Children are removed before their parents: modules, then the TempoTipoFalta rows
                ' found through the line's absences, then the absences and assessment records, and
                ' finally the line. This way no remaining row refers to a removed line or absence.
                ActiveRecord(Of LinhaMatriculaModulo).Delete(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula, dr("Pk_LinhaMatricula"))
                ' apagar TempoTipoFalta e LinhaMatriculaFalta
                ' apagar TempoTipoFalta
                dt2 = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta).From(TempoTipoFaltum.Schema).InnerJoin(LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn, TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn) _
                   .Where(LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula).IsEqualTo(dr("Pk_LinhaMatricula")).ExecuteDataSet
                Dim dr2 As DataRow
                For Each dr2 In dt2.Tables(0).Rows
                    ActiveRecord(Of TempoTipoFaltum).Delete(dr2("Pk_TempoTipoFalta"))
                Next dr2
                ' apagar linhafalta
                ActiveRecord(Of LinhaMatriculaFaltum).Delete(LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula, dr("Pk_LinhaMatricula"))

                ' apagar LinhaMatriculaRegistoAvaliacao
                ActiveRecord(Of LinhaMatriculaRegistoAvaliacao).Delete(LinhaMatriculaRegistoAvaliacao.Columns.Fk_LinhaMatricula, dr("Pk_LinhaMatricula"))

                ' por fim, apaga linhamatricula
                ActiveRecord(Of LinhaMatricula).Delete(dr("Pk_LinhaMatricula"))
            Next

            ' The second pass selects whatever lines remain for the enrolment, so lines without
            ' modules are removed too. It repeats the same child-first order, minus the module
            ' step.
            dt = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula).From(LinhaMatricula.Schema) _
                   .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet
            For Each dr As DataRow In dt.Tables(0).Rows
                ' apagar TempoTipoFalta
                dt2 = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta).From(TempoTipoFaltum.Schema).InnerJoin(LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn, TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn) _
                   .Where(LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula).IsEqualTo(dr("Pk_LinhaMatricula")).ExecuteDataSet
                For Each dr2 As DataRow In dt2.Tables(0).Rows
                    ActiveRecord(Of TempoTipoFaltum).Delete(dr2("Pk_TempoTipoFalta"))
                Next dr2
                ' apagar linhafalta
                ActiveRecord(Of LinhaMatriculaFaltum).Delete(LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula, dr("Pk_LinhaMatricula"))

                ' apagar LinhaMatriculaRegistoAvaliacao
                ActiveRecord(Of LinhaMatriculaRegistoAvaliacao).Delete(LinhaMatriculaRegistoAvaliacao.Columns.Fk_LinhaMatricula, dr("Pk_LinhaMatricula"))

                ' por fim, apaga linhamatricula
                ActiveRecord(Of LinhaMatricula).Delete(dr("Pk_LinhaMatricula"))
            Next

            ' Behaviour and transfer rows that point directly to the enrolment are removed before
            ' the enrolment row itself, which is deleted last.
            ActiveRecord(Of MatriculaComportamentoAluno).Delete(MatriculaComportamentoAluno.Columns.Fk_Matricula, IDMatricula)

            ActiveRecord(Of MatriculaTransferida).Delete(MatriculaTransferida.Columns.Fk_Matricula, IDMatricula)

            ActiveRecord(Of Matricula).Delete(IDMatricula)

        End Sub

        ''' <summary>
        ''' Returns a message when the student is enrolled, in the given school year, in a course
        ''' different from the one of the given class. Otherwise it returns an empty string.
        ''' </summary>
        Public Function VerificaAlunoMatriculadoOutroCurso(ByVal IDTurma As Integer, ByVal PK_Aluno As Integer, ByVal AnoLectivo As Integer) As String
            Dim dt, dt2 As DataSet
            Dim IDCurso As Integer
            Dim strRes As String

            ' Finds the course of the given class through its curricular offer, distribution and
            ' matrix. Grouping removes duplicates from the joins.
            dt = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                           New Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", AggregateFunction.GroupBy), _
                           New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy)).From(Turma.Schema) _
                            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn) _
                            .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
                            .ExecuteDataSet
            ' IDCurso stays 0 when the class has no curricular offer. In that case the second
            ' query matches every course the student has that year. If several courses match, the
            ' last row wins.
            IDCurso = 0
            For Each dr As DataRow In dt.Tables(0).Rows
                IDCurso = dr("IDCurso")
            Next

            ' Walks from the student's enrolment lines back through shift, offer, distribution and
            ' matrix to the course and class, keeping only other courses in the same school year.
            ' The first two selected columns are the course and class names used by position
            ' below.
            dt2 = DB.Select(New Aggregate(Curso.NomeColumn, "NomeCurso", AggregateFunction.GroupBy), _
                            New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), _
                            New Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", AggregateFunction.GroupBy), _
                            New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), _
                            New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy), _
                            New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(Turma.Schema) _
                             .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                             .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                             .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                             .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                             .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                             .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                             .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PK_Aluno) _
                             .And(MatrizCurricular.Columns.Fk_Curso).IsNotEqualTo(IDCurso) _
                             .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                             .ExecuteDataSet

            If dt2.Tables(0).Rows.Count <> 0 Then
                strRes = ""
                ' Only the first matching row is reported. IDAno values 14, 15 and 16 map to the
                ' labels shown, and any other or null value leaves the label empty, so the message
                ' reads "... na turma  <class>".
                If Not (dt2.Tables(0).Rows(0)("IDAno") Is DBNull.Value) Then
                    Select Case CInt(dt2.Tables(0).Rows(0)("IDAno"))
                        Case 14
                            strRes = "10(1)"
                        Case 15
                            strRes = "11(2)"
                        Case 16
                            strRes = "12(3)"
                    End Select
                End If

                Return "Aluno matriculado no curso " & dt2.Tables(0).Rows(0)(0).ToString & " na turma " & strRes & " " & dt2.Tables(0).Rows(0)(1).ToString
            Else
                Return ""
            End If

        End Function

    End Class

End Namespace
