' Builds the data behind the school insurance printouts for a run-over accident and for the
' expense reports tied to it. Two functions load the same accident view and student record, then
' find the school and course through whichever enrolment module applies. One fills a long
' positional print DTO with text and "X" marks. The other packs rows into DataTables inside a
' report DTO. A third function turns one requisition's invoices into expense rows, using the
' expense type description when an invoice has no text of its own. The expense map for an economic
' year groups paid invoices by requisition and student, sums the amount asked of the regional
' directorate per category, and appends negated mirror rows for requisitions whose RDF documents
' were reversed.
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOs
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data


Namespace SASE
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Utility service read only by DadosParaSSE01oAtropelamento, for the postal-code lookup and
    ''' for the age passed to the print DTO.
    ''' </summary>
    Dim servicoUtil As GLOBAL_.UtilService

#Region "SASE"

    ''' <param name="Pk_Aluno">id do aluno</param>
    ''' <param name="_IdSinistro">Identificador do sinistro.</param>
    ''' <param name="anoLectivo">Ano lectivo em que foi efectuado.</param>
    Public Function DadosParaSSE01oAtropelamento(Pk_Aluno As Integer,
                                          _IdSinistro As Integer,
                                          anoLectivo As Integer,
                                          inovarAlunos As Boolean,
                                          inovarprofissional As Boolean,
                                          inovarefa As Boolean,
                                          NomeEscolaSede As String) As DALDTOsSASE.DTOAcidenteEscolarAtropelamentoPrint

        Dim viewSinistro As Atropelamento_View
        ' Any exception thrown by LoadAtropelamento is replaced by a message asking the user to
        ' choose a run-over to print. The original exception is not kept.
        Try
            viewSinistro = (New SinistroService).LoadAtropelamento(_IdSinistro, anoLectivo)
        Catch ex As Exception
            Throw New Exception("Tem que escolher um atropelamento para impressão.")
        End Try
        ' Detalhes holds the run-over specific data used by most fields below: driver, vehicle,
        ' insurer, witnesses, escort and student timetable.
        Dim detArop As DetalhesAtropelamento = viewSinistro.Detalhes
        Dim aluno As New DALIDENT.IdentAluno(Pk_Aluno)

        Dim LocalAcidente As String = New SinistroLocalAcindente(viewSinistro.Sinistro.FkLocalSinistro).LocalAcidente

        ' Escort code "1" is shown as the literal "Sozinho" without a lookup. Any other code takes
        ' its description from the SinistroAcompanhamentoAluno record.
        Dim Ocorrencia As String = If(detArop.AcompanhamentoAluno = "1", "Sozinho", New SinistroAcompanhamentoAluno(detArop.AcompanhamentoAluno).AcompanhamentoAluno)

        Dim DataNasc As Date = aluno.Nascimento
        ' Age in whole years is the year difference, minus one when this year's birthday has not
        ' yet come. Example: born on day 20 of month 5, and today is day 10 of month 3 fourteen
        ' years later, so 14 - 1 = 13. On day 20 of month 5 it stays 14.
        Dim _idade As Integer = DateTime.Now.Year - DataNasc.Year
        If ((DateTime.Now.Month < DataNasc.Month) Or ((DateTime.Now.Month = DataNasc.Month) And (DateTime.Now.Day < DataNasc.Day))) Then
            _idade -= 1
        End If

        ' The AnoLectivo record is found by its Ano column equal to anoLectivo, and its
        ' AnoLectivoX text goes to the DTO.
        Dim objAnoLectivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, anoLectivo)
        ' School header fields (name, address, phone, fax, print locality) come from the Escola
        ' record loaded with key 1. Its Fk_Dre selects the Dre whose Descricao follows "Direção
        ' Regional de Educação " on the form.
        Dim esc As New DALIDENT.Escola(1)
        Dim dre As New DALIDENT.Dre(esc.Fk_Dre)

        'ano e curso
        Dim nomeEscolaAno As String = ""
        Dim desigAnoCurso As String = ""

        ' Select Case True runs only the first case whose expression is True. Each case needs both
        ' the module flag and the matching enrolment flag on the accident. When none match, both
        ' strings stay empty.
        Select Case True
            Case inovarAlunos AndAlso viewSinistro.Sinistro.Matricula_Basico
                Dim servBasico As New EnsinoBasico.CurriculosService()
                Dim turma As New DALENSINOBASICO.Turma(viewSinistro.Sinistro.FK_Turma)
                Dim escola As New DALIDENT.EscolasAgrupamento(turma.Fk_Escola)
                nomeEscolaAno = escola.NomeEscola
                desigAnoCurso = servBasico.DaCursoDaTurma(viewSinistro.Sinistro.FK_Turma).Nome
            ' Professional enrolments take the school name from the NomeEscolaSede argument rather
            ' than from a lookup.
            Case inovarprofissional AndAlso viewSinistro.Sinistro.Matricula_Profissional
                Dim servProfissional As New BriteRix.DAL.CursoService()
                Dim matricula As New BriteRix.DAL.Matricula(viewSinistro.Sinistro.FK_Matricula)
                Dim encEducacao As New BriteRix.DAL.EncarregadoEducacao(matricula.EncarregadoEducacao)
                nomeEscolaAno = NomeEscolaSede
                desigAnoCurso = servProfissional.DaNomeCursoPelaTurma(viewSinistro.Sinistro.FK_Turma)
            ' The EFA case sets only the school name, so the course designation stays empty.
            Case inovarefa AndAlso viewSinistro.Sinistro.Matricula_EFA
                Dim _turma As InovarDal.EFAOrmModel.Turma = InovarDal.DataAcessFactorys.EFAFactory.GetTurmaById(viewSinistro.Sinistro.FK_Turma)
                Dim escola As New DALIDENT.EscolasAgrupamento(_turma.IdEscola)
                nomeEscolaAno = escola.NomeEscola
        End Select

        Dim corpoLesionadoCabeca As String = ""
        Dim corpoLesionadoTorax As String = ""
        Dim corpoLesionadoPes As String = ""
        Dim corpoLesionadoOlhos As String = ""
        Dim corpoLesionadoMaos As String = ""
        Dim corpoLesionadoPernas As String = ""
        Dim corpoLesionadoPescoco As String = ""
        Dim corpoLesionadoBracos As String = ""
        Dim Outras As String = ""
        ' The injured body location code becomes "X" marks in the form's boxes. Codes 1, 2, 4 and
        ' 5 all mark the head, 3 the eyes, 6 both arms and hands, 7 both legs and feet, 8 the
        ' thorax and 9 Outras. Any other value leaves every box blank.
        Select Case viewSinistro.Sinistro.FkLocalCorpoLesionado
            Case 1 'Cabeça
                corpoLesionadoCabeca = "X"
            Case 2
                corpoLesionadoCabeca = "X"
            Case 3
                corpoLesionadoOlhos = "X"
            Case 4
                corpoLesionadoCabeca = "X"
            Case 5
                corpoLesionadoCabeca = "X"
            Case 6
                corpoLesionadoBracos = "X"
                corpoLesionadoMaos = "X"
            Case 7
                corpoLesionadoPernas = "X"
                corpoLesionadoPes = "X"
            Case 8 'tronco
                corpoLesionadoTorax = "X"
            Case 9
                Outras = "X"
        End Select

        'sexo
        Dim sexoMasculino As String = ""
        Dim sexoFeminino As String = ""
        ' Any value other than "M", including an empty one, marks the female box.
        If aluno.Sexo = "M" Then
            sexoMasculino = "X"
        Else
            sexoFeminino = "X"
        End If

        'residencia
        Dim residencia As String = aluno.Residencia
        ' Only when the student has a postal code, " CP4-CP3 Localidade" is appended to the
        ' residence text. For example, CP4 "A", CP3 "B" and localidade "C" give residence & " A-B
        ' C".
        If aluno.Id_Codigo_PostalHasValue Then
            Dim cp As DTOCodigoPostal = servicoUtil.DaDadosCodigoPostal(aluno.Id_Codigo_Postal)
            Dim strCP4 As String = cp.CP4
            Dim strCP3 As String = cp.CP3
            Dim strLoc As String = cp.Localidade
            Dim txt As String = String.Concat(strCP4, "-", strCP3, " ", strLoc)
            residencia = residencia & " " & txt
        End If

        'Quem acompanha o aluno
        Dim meioTransporteSozinho As String = ""
        Dim meioTransporteAcompanhante As String = ""
        Dim meioTransporteConcelhia As String = ""

        ' The escort code marks at most one of three transport boxes: "1" alone, "3" accompanied,
        ' "2" the concelhia transport box. Other codes leave all three blank.
        Select Case detArop.AcompanhamentoAluno
            Case "1" 'SOZINHO
                meioTransporteSozinho = "X"
            Case "3" 'Acompanhado
                meioTransporteAcompanhante = "X"
            Case "2" 'Autoca
                meioTransporteConcelhia = "X"
        End Select

        ' Arguments are positional and must keep the order of the DTO constructor's parameters.
        ' Empty strings and False fill slots this form leaves unset. The date uses the zero-padded
        ' day-month-year extension and the hour uses ToShortTimeString, which follows the current
        ' culture. The age comes from servicoUtil.CalculaIdade against today's date.
        Return New DALDTOsSASE.DTOAcidenteEscolarAtropelamentoPrint(
                                                    meioTransporteAcompanhante,
                                                    meioTransporteConcelhia,
                                                    False,
                                                    esc.NomeEscola, viewSinistro.Sinistro.Ano_Turma,
                                                    objAnoLectivo.AnoLectivoX,
                                                    detArop.ApoliceVeiculo,
                                                    corpoLesionadoBracos,
                                                    corpoLesionadoCabeca,
                                                    "",
                                                    detArop._CausaProvavelAcidente,
                                                    detArop.CompanhiaSegurosVeiculo,
                                                    desigAnoCurso,
                                                    detArop.DanosNoVeiculo,
                                                    viewSinistro.Sinistro.Data.To_ddmmyyyy_ZeroPadded,
                                                    detArop.DistanciaCasaEscola,
                                                    "Direção Regional de Educação " & dre.Descricao,
                                                    esc.Morada,
                                                    detArop.EnderecoAtropelante,
                                                    detArop.EntidadeEmissoraAtropelante,
                                                    detArop.EntidadeQueTomouNotaDoAtropelamento,
                                                    detArop.EstadoCivilAtropelante,
                                                    esc.Fax,
                                                    sexoMasculino,
                                                    viewSinistro.Sinistro.Data.ToShortTimeString,
                                                    detArop.HorarioSaidaAluno,
                                                    detArop.HorarioEntradaAluno,
                                                    viewSinistro.Sinistro.Hospital,
                                                    servicoUtil.CalculaIdade(aluno.Nascimento, Now.Date),
                                                    detArop.NLicConducaoAtropelante,
                                                    LocalAcidente,
                                                    esc.LocalidadeImpressao,
                                                    corpoLesionadoMaos,
                                                    detArop.MatriculaAtropelante,
                                                    residencia,
                                                    sexoFeminino,
                                                    Outras,
                                                    aluno.Nome,
                                                    detArop.NomeAtropelante,
                                                    esc.NomeEscola,
                                                    viewSinistro.Sinistro.Numero,
                                                    aluno.NumeroProcesso,
                                                    corpoLesionadoOlhos,
                                                    corpoLesionadoPernas,
                                                    corpoLesionadoPes,
                                                    corpoLesionadoPescoco,
                                                    detArop.NomeProprietarioVeiculo,
                                                    meioTransporteSozinho,
                                                    esc.Telefone,
                                                    detArop._Testemunha1Telefone,
                                                    detArop._Testemunha2Telefone,
                                                    detArop._Testemunha3Telefone,
                                                    detArop.Testemunha1Nome,
                                                    detArop.Testemunha2Nome,
                                                    detArop.Testemunha3Nome,
                                                    detArop.TipoLesao,
                                                    detArop.TipoVeiculo,
                                                    corpoLesionadoTorax,
                                                    viewSinistro.Sinistro.Nome_Turma,
                                                    detArop.Testemunha1Endereco,
                                                    detArop.Testemunha2Endereco,
                                                    detArop.Testemunha3Endereco)
    End Function

    ''' <param name="Pk_Aluno">id do aluno</param>
    ''' <param name="_IdSinistro">Identificador do sinistro.</param>
    ''' <param name="anoLectivo">Ano lectivo em que foi efectuado.</param>
    Public Function DaDadosParaSSE03(Pk_Aluno As Integer,
                                          _IdSinistro As Integer,
                                          anoLectivo As Integer,
                                          inovarAlunos As Boolean,
                                          inovarprofissional As Boolean,
                                          inovarefa As Boolean,
                                          NomeEscolaSede As String) As DALDTOsSASE.DTOReportsAtropelamento

        ' Returns Nothing when either id is zero, before any table is built or data loaded, so
        ' callers must handle a Nothing result.
        If Pk_Aluno = 0 Or _IdSinistro = 0 Then Return Nothing

        ' These column names and types are the schema the report binds to. The row added later
        ' fills them by position, so its values must follow this exact column order.
        Dim dtSinistro As New DataTable
        dtSinistro.Columns.Add("DataAcidente", GetType(Date))
        dtSinistro.Columns.Add("HoraAcidente", GetType(String))
        dtSinistro.Columns.Add("LocalAcidente", GetType(String))
        dtSinistro.Columns.Add("EntidadeOcorrencia", GetType(String))

        dtSinistro.Columns.Add("Nome", GetType(String))
        dtSinistro.Columns.Add("Endereco", GetType(String))
        dtSinistro.Columns.Add("EstadoCivil", GetType(String))
        dtSinistro.Columns.Add("Profissao", GetType(String))
        dtSinistro.Columns.Add("LicencaConducao", GetType(String))
        dtSinistro.Columns.Add("Entidade", GetType(String))
        dtSinistro.Columns.Add("Matricula", GetType(String))


        dtSinistro.Columns.Add("TipoVeiculo", GetType(String))
        dtSinistro.Columns.Add("DanosAcidente", GetType(String))
        dtSinistro.Columns.Add("Proprietario", GetType(String))
        dtSinistro.Columns.Add("EnderecoProprietario", GetType(String))
        dtSinistro.Columns.Add("CompanhiaSeguros", GetType(String))
        dtSinistro.Columns.Add("Apolice", GetType(String))
        dtSinistro.Columns.Add("Causas", GetType(String))

        dtSinistro.Columns.Add("Nome1", GetType(String))
        dtSinistro.Columns.Add("Endereco1", GetType(String))
        dtSinistro.Columns.Add("Profissao1", GetType(String))

        dtSinistro.Columns.Add("Nome2", GetType(String))
        dtSinistro.Columns.Add("Endereco2", GetType(String))
        dtSinistro.Columns.Add("Profissao2", GetType(String))

        dtSinistro.Columns.Add("Nome3", GetType(String))
        dtSinistro.Columns.Add("Endereco3", GetType(String))
        dtSinistro.Columns.Add("Profissao3", GetType(String))

        dtSinistro.Columns.Add("TipoLesao", GetType(String))
        dtSinistro.Columns.Add("Hospital", GetType(String))

        ' Student block of the report. It receives exactly one row, built from the accident view
        ' and the student record.
        Dim dtAluno As New DataTable
        dtAluno.Columns.Add("NumAcidente", GetType(Integer))
        dtAluno.Columns.Add("NumProcesso", GetType(Integer))
        dtAluno.Columns.Add("Nome", GetType(String))
        dtAluno.Columns.Add("Turma", GetType(String))
        dtAluno.Columns.Add("Ano", GetType(String))
        dtAluno.Columns.Add("Curso", GetType(String))
        dtAluno.Columns.Add("Idade", GetType(Integer))
        dtAluno.Columns.Add("Sexo", GetType(String))
        dtAluno.Columns.Add("Morada", GetType(String))
        dtAluno.Columns.Add("HorAlunoDas", GetType(String))
        dtAluno.Columns.Add("HorAlunoAs", GetType(String))
        dtAluno.Columns.Add("DistAlunoEscola", GetType(String))


        ' The expense table only gets its columns here and goes into the returned DTO with no
        ' rows.
        Dim dtDespesas As New DataTable
        dtDespesas.Columns.Add("Factura", GetType(Integer))
        dtDespesas.Columns.Add("Discriminacao", GetType(String))
        dtDespesas.Columns.Add("Importancia", GetType(Double))
        dtDespesas.Columns.Add("Comparticipacao", GetType(Double))
        dtDespesas.Columns.Add("QuantiaDRE", GetType(Double))
        dtDespesas.Columns.Add("NumRequisicao", GetType(Integer))

        Dim viewSinistro As Atropelamento_View
        Try
            ' As in the print function, any loading failure becomes the same "choose a run-over"
            ' message and the original exception is dropped.
            viewSinistro = (New SinistroService).LoadAtropelamento(_IdSinistro, anoLectivo)
        Catch ex As Exception
            Throw New Exception("Tem que escolher um atropelamento para impressão.")
        End Try
        Dim detArop As DetalhesAtropelamento = viewSinistro.Detalhes
        Dim aluno As New DALIDENT.IdentAluno(Pk_Aluno)

        Dim LocalAcidente As String = New SinistroLocalAcindente(viewSinistro.Sinistro.FkLocalSinistro).LocalAcidente

        ' Escort description for the report: code "1" is the literal "Sozinho", and other codes
        ' are looked up. The value is passed to the report DTO.
        Dim Ocorrencia As String = If(detArop.AcompanhamentoAluno = "1", "Sozinho", New SinistroAcompanhamentoAluno(detArop.AcompanhamentoAluno).AcompanhamentoAluno)

        Dim DataNasc As Date = aluno.Nascimento
        ' Same whole-years age rule as in the print function. Here the result fills the Idade
        ' column directly.
        Dim _idade As Integer = DateTime.Now.Year - DataNasc.Year
        If ((DateTime.Now.Month < DataNasc.Month) Or ((DateTime.Now.Month = DataNasc.Month) And (DateTime.Now.Day < DataNasc.Day))) Then
            _idade -= 1
        End If

        'ano e curso
        Dim nomeEscolaAno As String = ""
        Dim desigAnoCurso As String = ""

        ' Only the module flags are tested here, not the accident's enrolment type. With several
        ' modules enabled, the first listed case wins: basic, then professional, then EFA.
        Select Case True
            Case inovarAlunos
                Dim servBasico As New EnsinoBasico.CurriculosService()
                Dim turma As New DALENSINOBASICO.Turma(viewSinistro.Sinistro.FK_Turma)
                Dim escola As New DALIDENT.EscolasAgrupamento(turma.Fk_Escola)
                nomeEscolaAno = escola.NomeEscola
                desigAnoCurso = servBasico.DaCursoDaTurma(viewSinistro.Sinistro.FK_Turma).Nome
            Case inovarprofissional
                Dim servProfissional As New BriteRix.DAL.CursoService()
                Dim turma As New BriteRix.DAL.Turma(viewSinistro.Sinistro.FK_Turma)
                ' The professional class's own school is used when Fk_EscolaAgrupamento is set and
                ' positive. Otherwise the school name falls back to NomeEscolaSede.
                If turma.Fk_EscolaAgrupamentoHasValue AndAlso turma.Fk_EscolaAgrupamento > 0 Then
                    Dim escola As New DALIDENT.EscolasAgrupamento(turma.Fk_EscolaAgrupamento)
                    nomeEscolaAno = escola.NomeEscola
                Else
                    nomeEscolaAno = NomeEscolaSede
                End If
                desigAnoCurso = servProfissional.DaNomeCursoPelaTurma(viewSinistro.Sinistro.FK_Turma)
            Case inovarefa
                Dim _turma As InovarDal.EFAOrmModel.Turma = InovarDal.DataAcessFactorys.EFAFactory.GetTurmaById(viewSinistro.Sinistro.FK_Turma)
                Dim escola As New DALIDENT.EscolasAgrupamento(_turma.IdEscola)
                nomeEscolaAno = escola.NomeEscola
        End Select


        ' Single accident row. DataAcidente gets the date part of the accident timestamp and
        ' HoraAcidente its time of day. The Causas column is filled from Observacoes.
        dtSinistro.Rows.Add(New Object() {viewSinistro.Sinistro.Data.Date,
                                          viewSinistro.Sinistro.Data.TimeOfDay,
                                          LocalAcidente,
                                          detArop.EntidadeQueTomouNotaDoAtropelamento,
                                          detArop.NomeAtropelante,
                                          detArop.EnderecoAtropelante,
                                          detArop.EstadoCivilAtropelante,
                                          detArop.ProfissaoAtropelante,
                                          detArop.NLicConducaoAtropelante,
                                          detArop.EntidadeEmissoraAtropelante,
                                          detArop.MatriculaAtropelante,
                                          detArop.TipoVeiculo,
                                          detArop.DanosNoVeiculo,
                                          detArop.NomeProprietarioVeiculo,
                                          detArop.EnderecoPropreatarioVeiculo,
                                          detArop.CompanhiaSegurosVeiculo,
                                          detArop.ApoliceVeiculo,
                                          detArop.Observacoes,
                                          detArop.Testemunha1Nome,
                                          detArop.Testemunha1Endereco,
                                          detArop.Testemunha1Profissao,
                                          detArop.Testemunha2Nome,
                                          detArop.Testemunha2Endereco,
                                          detArop.Testemunha2Profissao,
                                          detArop.Testemunha3Nome,
                                          detArop.Testemunha3Endereco,
                                          detArop.Testemunha3Profissao,
                                          detArop.TipoLesao,
                                          viewSinistro.Sinistro.Hospital})

        ' Sex is written out as "Masculino" or "Feminino", with anything other than "M" treated as
        ' female. HorAlunoDas takes the entry time and HorAlunoAs the exit time.
        dtAluno.Rows.Add(New Object() {
                     viewSinistro.Sinistro.Numero,
                     aluno.NumeroProcesso,
                     aluno.Nome,
                     viewSinistro.Sinistro.Nome_Turma,
                     viewSinistro.Sinistro.Ano_Turma,
                     desigAnoCurso,
                     _idade,
                     If(aluno.Sexo = "M", "Masculino", "Feminino"),
                     aluno.Residencia,
                     detArop.HorarioEntradaAluno,
                     detArop.HorarioSaidaAluno,
                     detArop.DistanciaCasaEscola})

        ' The report DTO gets the accident id, lesion type, resolved school name, escort
        ' description and the three tables. The two False arguments fill its boolean slots.
        Dim rept As New DALDTOsSASE.DTOReportsAtropelamento(viewSinistro.Sinistro.Id,
                                                            False,
                                                            detArop.TipoLesao,
                                                            False,
                                                            dtSinistro,
                                                            dtAluno,
                                                            nomeEscolaAno,
                                                            Ocorrencia,
                                                            dtDespesas)
        Return rept
    End Function


    ''' <summary>
    ''' Imprime as requisicoes
    ''' </summary>
    ''' <param name="idRequisicao">id da requisicao</param>
    Public Function DaListaDadosReportSSE02(idRequisicao As Integer) As DataTable
        ' Columns report SSE02 binds to. This table is returned even when it has no rows.
        Dim dtDespesas As New DataTable
        dtDespesas.Columns.Add("NumFactura", GetType(String))
        dtDespesas.Columns.Add("DiscriminacaoDespesa", GetType(String))
        dtDespesas.Columns.Add("Quantia", GetType(Decimal))
        dtDespesas.Columns.Add("Comparticipacao", GetType(Decimal))
        dtDespesas.Columns.Add("QuantiaSolicitarDRE", GetType(Decimal))
        dtDespesas.Columns.Add("DataRequisicao", GetType(String))

        ' An id of zero returns the empty schema table without touching the database.
        If idRequisicao = 0 Then Return dtDespesas

        Dim objRequisicao As RequisicaoPorSinistro = New RequisicaoPorSinistro(idRequisicao)
        Dim dr As String = ""
        ' The requisition date is filled only when the record exists. Otherwise every row carries
        ' an empty date string.
        If Not objRequisicao.IsNew Then
            dr = objRequisicao.Data.ToShortDateString()
        End If

        ' Loads every invoice whose requisition foreign key equals idRequisicao. No matches leaves
        ' the table empty.
        Dim colFacturaRequisicao As FacturaDeRequisicaoPorSinistroCollection = DB.Select().From(FacturaDeRequisicaoPorSinistro.Schema).Where(FacturaDeRequisicaoPorSinistro.Columns.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistro).IsEqualTo(idRequisicao).ExecuteAsCollection(Of FacturaDeRequisicaoPorSinistroCollection)()
        For Each factura As FacturaDeRequisicaoPorSinistro In colFacturaRequisicao
            ' A blank Discriminacao falls back to the description of the invoice's expense type.
            Dim discriminacaoD As String = If(factura.Discriminacao = "", GetDiscriminacaoDespesa(factura.Fk_TipoDiscriminacaoDespesa), factura.Discriminacao)
            ' Values follow the column order above, and every row repeats the same requisition
            ' date.
            dtDespesas.Rows.Add(factura.Numero, discriminacaoD, factura.Valor, factura.Comparticipacao, factura.QuantiaSolicitar, dr)
        Next
        Return dtDespesas
    End Function
    ''' <summary>
    ''' Loads the TipoDiscriminacaoDespesa record by id and returns its Descricao for use as invoice
    ''' text.
    ''' </summary>
    Private Function GetDiscriminacaoDespesa(idtipo As Integer) As String
        Dim TDP As TipoDiscriminacaoDespesa = New TipoDiscriminacaoDespesa(idtipo)
        Return TDP.Descricao
    End Function


    ''' <summary>
    ''' Imprime o mapa de despesas
    ''' </summary>
    ''' <param name="anoeconomico">ano economico</param>
    Public Function DaListaDadosReportSSE04(anoeconomico As Integer, lmeses As List(Of Int32)) As DataTable
        Dim srv As New GLOBAL_.UtilService
        ' Output schema of the expense map. The rows built below always put 0 in Centro, and
        ' RegistoEstornado is 1 for a reversed requisition, 0 otherwise.
        Dim pDT As New DataTable
        pDT.Columns.Add("Nome", GetType(String))
        pDT.Columns.Add("Requisicao", GetType(Integer))
        pDT.Columns.Add("Acidente", GetType(Integer))
        pDT.Columns.Add("DataAcidente", GetType(String))
        pDT.Columns.Add("Transporte", GetType(Double))
        pDT.Columns.Add("Hospital", GetType(Double))
        pDT.Columns.Add("Centro", GetType(Double))
        pDT.Columns.Add("Farmacia", GetType(Double))
        pDT.Columns.Add("Estomatologia", GetType(Double))
        pDT.Columns.Add("Fisioterapia", GetType(Double))
        pDT.Columns.Add("Medico", GetType(Double))
        pDT.Columns.Add("OutrasTexto", GetType(String))
        pDT.Columns.Add("OutrasValor", GetType(Double))
        pDT.Columns.Add("RegistoEstornado", GetType(Integer))

        ' Distinct includes the invoice key, so each invoice yields one row joined to its
        ' requisition and accident. Nreq_FKAluno joins the requisition number and student id with
        ' "##": requisition 12 and student 345 give "12##345", the grouping key used below.
        Dim sql As String = DB.Select("Distinct " &
                                      FacturaDeRequisicaoPorSinistro.Columns.Pk_FacturaDeRequisicaoPorSinistro, Sinistro.NumeroColumn.QualifiedName + " as NumeroSinistro", Sinistro.Columns.DataHora + " as Data", Sinistro.Columns.Fk_Aluno + " as FK_Aluno",
                                        RequisicaoPorSinistro.NumeroColumn.QualifiedName + " as NReq",
                                        FacturaDeRequisicaoPorSinistro.Columns.Discriminacao + " as Discriminacao",
                                        FacturaDeRequisicaoPorSinistro.Columns.Valor + " as Valor",
                                        FacturaDeRequisicaoPorSinistro.Columns.Comparticipacao + " Comparticipacao",
                                        FacturaDeRequisicaoPorSinistro.NumeroDocumentoGeralColumn.QualifiedName + " NumRDF ",
                                        FacturaDeRequisicaoPorSinistro.Columns.Fk_TipoDiscriminacaoDespesa + " as Tipo ",
                                         "CAST(" + RequisicaoPorSinistro.NumeroColumn.QualifiedName + " AS VARCHAR(50)) + '##' + CAST(" & Sinistro.Fk_AlunoColumn.QualifiedName & " AS VARCHAR(50)) AS Nreq_FKAluno ").
            From(Sinistro.Schema).
            InnerJoin(RequisicaoPorSinistro.Fk_RequisicaoPorSinistro_SinistroColumn, Sinistro.Pk_SinistroColumn).
            InnerJoin(FacturaDeRequisicaoPorSinistro.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistroColumn, RequisicaoPorSinistro.Pk_RequisicaoPorSinistroColumn).BuildSqlStatement()

        ' Only invoices whose DataPagamento falls in the given year and in one of the listed
        ' months are kept. The year is a query parameter, and the months are written in by
        ' BuildIN.
        sql &= " where Year (" & FacturaDeRequisicaoPorSinistro.Columns.DataPagamento & ") = @anoeconomico "
        sql &= " and Month (" & FacturaDeRequisicaoPorSinistro.Columns.DataPagamento & ") in " & GLOBAL_.UtilService.BuildIN(lmeses, "")

        Dim t As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sql, Parameter(Of Integer)("anoeconomico", anoeconomico))

        ' Names for all distinct students are fetched in one call into a dictionary keyed by
        ' student id, read later through intAluno.
        Dim alunos As List(Of Integer) = t.Distinct("Fk_Aluno").ToList()
        Dim alunosService As New GLOBAL_.AlunoService()
        Dim dic = alunosService.DaDicionarioNomesAlunosPorListaPKs(alunos)
        ' Each distinct requisition/student pair becomes one output row.
        Dim aRequisicoesConcat As List(Of String) = t.Distinct(Of String)("Nreq_FKAluno")

        ' RDF numbers of zero or less are dropped, so only real documents are checked for
        ' reversal.
        Dim aRequisicoesRDf As List(Of Integer) = t.Distinct("NumRDF").ToList()
        aRequisicoesRDf.RemoveAll(Function(x) x <= 0)

        Dim aRequisicoesRDf_Estornadas As New List(Of Int32)
        ' Reversal detection has two steps. First it finds Encargo rows of the same economic year
        ' that carry these RDF numbers. Then it finds Encargo rows whose Fk_EncargoEstornado
        ' points at any of them. It is skipped entirely when there are no RDF numbers.
        If aRequisicoesRDf.Count > 0 Then
            sql = "SELECT " + Encargo.Pk_EncargoColumn.QualifiedName + ", " + Encargo.NumeroRDFColumn.QualifiedName + " "
            sql &= "FROM " + Tables.Encargo + "  "
            sql &= "WHERE (" + Encargo.AnoEconomicoColumn.QualifiedName + " = @anoeconomico) AND (" + Encargo.NumeroRDFColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(aRequisicoesRDf, "") + ") "

            Dim tRDF As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sql, Parameter(Of Integer)("anoeconomico", anoeconomico))

            Dim f As List(Of Integer) = tRDF.Distinct("Pk_Encargo").ToList()

            If f.Count > 0 Then
                sql = "SELECT " + Encargo.Fk_EncargoEstornadoColumn.QualifiedName + " "
                sql &= "FROM " + Tables.Encargo + "  "
                sql &= "WHERE (" + Encargo.Fk_EncargoEstornadoColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(f, "") + ") "

                Dim tResultado As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sql, EmptyParam)
                For Each r As DataRow In tResultado.Rows
                    ' Each reversing row is mapped back through tRDF to the original encargo, so
                    ' the reversed document's NumeroRDF can be recorded.
                    Dim nrRs() As DataRow = tRDF.Select("PK_Encargo = " & DataRows.Try(r, "Fk_EncargoEstornado", 0))
                    If nrRs IsNot Nothing AndAlso nrRs.Count > 0 Then
                        aRequisicoesRDf_Estornadas.Add(DataRows.Try(nrRs(0), "NumeroRDF", 0))
                    End If
                Next
            End If

        End If

        For Each reqC As String In aRequisicoesConcat
            Dim valorNreq As Double = 0
            Dim TransporteNreq As Double = 0
            Dim HospitalNreq As Double = 0
            Dim FarmaciaNreq As Double = 0
            Dim StomatologiaNreq As Double = 0
            Dim FisioterapiaNreq As Double = 0
            Dim MedicoNreq As Double = 0
            Dim OutrasTextoNreq As String = ""
            Dim OutrasValorNreq As Double = 0

            ' Splits the grouping key back into its parts: "12##345" becomes requisition 12 and
            ' student 345.
            Dim strs() As String = Split(reqC, "##")
            Dim intReq As Integer = CInt(strs(0))
            Dim intAluno As Integer = CInt(strs(1))


            ' All invoices of this requisition/student pair. The key came from t, so at least one
            ' row is always found.
            Dim facs As DataRow() = t.Select("Nreq_FKAluno = '" & reqC & "'")
            ' Set to 1 when any invoice in the group carries a reversed RDF number, which marks
            ' the whole requisition row as reversed.
            Dim estornadas As Integer = 0
            For Each linha As DataRow In facs
                Dim vTotal As Double = DataRows.Try(Of Double)(linha, "Valor", 0)
                Dim compartComp As Double = DataRows.Try(Of Double)(linha, "Comparticipacao", 0)
                ' The amount asked of the directorate is the invoice value minus the co-payment.
                ' For example, 80 and 30 give 50, which is added to the column for the invoice's
                ' type.
                Dim quantiaDRE As Double = vTotal - compartComp
                Dim tipo As Integer = DataRows.Try(linha, "Tipo", 0)

                If aRequisicoesRDf_Estornadas.Contains(DataRows.Try(linha, "NumRDF", 0)) Then
                    estornadas = 1
                End If

                Select Case tipo
                    Case 1 'tipo Transporte
                        TransporteNreq += quantiaDRE
                    Case 2 'Hospital
                        HospitalNreq += quantiaDRE
                    Case 3
                        FarmaciaNreq += quantiaDRE
                    Case 4
                        StomatologiaNreq += quantiaDRE
                    Case 5
                        FisioterapiaNreq += quantiaDRE
                    Case 6
                        MedicoNreq += quantiaDRE
                    ' Types 7 and 8 share the Outras columns. Type 7 writes "Óculos" as the text,
                    ' and type 8 uses the invoice's Discriminacao. With several such invoices the
                    ' amounts add up, but only the last one's text remains.
                    Case 7, 8 'OUTRAS
                        OutrasValorNreq += quantiaDRE
                        OutrasTextoNreq = If(tipo = 7, "Óculos", DataRows.Try(Of String)(linha, "Discriminacao", ""))
                End Select
                valorNreq += quantiaDRE
            Next

            ' The accident date and number are taken from the group's first invoice row. All rows
            ' of one requisition come from the same accident join.
            Dim f1 As DataRow = facs(0)
            Dim dataSinistro As Date = DataRows.Try(Of Date)(f1, "Data", Nothing)

            pDT.Rows.Add(
                         dic.Item(intAluno),
                         intReq,
                         DataRows.Try(f1, "NumeroSinistro", 0),
                         dataSinistro.To_ddmmyyyy_ZeroPadded(),
                         TransporteNreq,
                         HospitalNreq,
                         0,
                         FarmaciaNreq,
                         StomatologiaNreq,
                         FisioterapiaNreq,
                         MedicoNreq,
                         OutrasTextoNreq,
                         OutrasValorNreq,
                         estornadas)
        Next

        ' Select returns a fixed array, so rows appended in this loop are not visited again. Each
        ' reversed row gets a mirror row with the same identifiers, every amount negated and the
        ' flag at 0, so the pair sums to zero. For example, Transporte 50 is paired with -50.
        Dim refDefinitions As DataRow() = pDT.Select("RegistoEstornado = 1")
        Dim temEstornoReferencia As Boolean = False
        For Each r As DataRow In refDefinitions
            temEstornoReferencia = True
            pDT.Rows.Add(
                         DataRows.Try(Of String)(r, "Nome", ""),
                         DataRows.Try(Of Integer)(r, "Requisicao", 0),
                         DataRows.Try(Of Integer)(r, "Acidente", 0),
                         DataRows.Try(Of String)(r, "DataAcidente", ""),
                         DataRows.Try(Of Double)(r, "Transporte", 0) * -1,
                         DataRows.Try(Of Double)(r, "Hospital", 0) * -1,
                         DataRows.Try(Of Double)(r, "Centro", 0) * -1,
                         DataRows.Try(Of Double)(r, "Farmacia", 0) * -1,
                         DataRows.Try(Of Double)(r, "Estomatologia", 0) * -1,
                         DataRows.Try(Of Double)(r, "Fisioterapia", 0) * -1,
                         DataRows.Try(Of Double)(r, "Medico", 0) * -1,
                         DataRows.Try(Of String)(r, "OutrasTexto", ""),
                         DataRows.Try(Of Double)(r, "OutrasValor", 0) * -1,
                         0)
        Next

        Dim pDTFinalTable As DataTable = Nothing
        ' Only when mirror rows were added is the table sorted by Requisicao, which places each
        ' mirror row beside the rows of its requisition. Otherwise the rows keep their build
        ' order.
        If temEstornoReferencia Then
            pDTFinalTable = pDT.Sort("Requisicao", True).ToTable()
        Else
            pDTFinalTable = pDT
        End If
        Return pDTFinalTable
    End Function
#End Region

End Class
End Namespace
