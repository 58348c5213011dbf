' Builds a Telerik ReportBook of EBBM00 renewal forms, one page per distinct enrollment row found
' for the requested class, optionally narrowed to chosen students, and exports it as bytes in the
' requested content type. For each row the loop loads the student, the postcode, the image and the
' class record, fills an EBBM00.Formula, and then looks up the QRenovacao questionnaire for the
' input school year and the student's year. The questionnaire's sections, together with the
' student's answers, are attached as subreports. A student with no matching questionnaire gets no
' page. Input carries the options, and GetTituloAssinatura maps a questionnaire and level to a
' signature title.
Imports TalroZo.EnsinoBasico.Impressao
Imports Relatorios.Alunos
Imports InovarDal.QuestionariosCommonObjects
Imports MilaLia.Reporting
Imports QRCoder
Imports BriteRix
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace EnsinoBasico.Impressao
    Partial Public Class RenovacaoMatricula


#Region "Print"
        Private Function Print_FromConsultaPro(data As RenovacaoMatricula.Input) As Byte()

            ' The joins go Turma → OfertaCurricular → OfertaTurno → LinhaMatricula → Matricula, so
            ' an enrollment with several LinhaMatricula rows appears once per line. DISTINCT over
            ' the selected columns collapses these into one row per enrollment.
            Dim query As SubSonic.SqlQuery = DAL.DB.Select("DISTINCT " & DAL.Turma.Columns.Fk_Ano, DAL.Turma.Columns.Designacao, DAL.Turma.Columns.AnoLectivo, DAL.Matricula.Columns.Fk_Aluno, DAL.Matricula.Columns.Pk_Matricula,
                 DAL.Matricula.Columns.AlunoComNEE).From(DAL.Turma.Schema).InnerJoin(DAL.OfertaCurricular.Fk_TurmaColumn, DAL.Turma.Pk_TurmaColumn).InnerJoin(
                 DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(
                 DAL.LinhaMatricula.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(
                 DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn).Where(DAL.Turma.Columns.Pk_Turma).IsEqualTo(data.TurmaId)

            ' An empty AlunosId keeps every student of the class, while a non-empty one adds an IN
            ' filter. The property must not be Nothing, because Count is read unconditionally.
            If (data.AlunosId.Count > 0) Then
                query.And(DAL.Matricula.Columns.Fk_Aluno).In(data.AlunosId)
            End If

            ' Only the first table of the result set is read. Pages follow its row order, and the
            ' query sets no ORDER BY.
            Dim dt As DataTable = query.ExecuteDataSet().Tables(0)

            ' criar template
            Dim book = New Telerik.Reporting.ReportBook
            Dim oService = New TurmaServiceNovoLayout
            Dim srvMatricula = New MatriculaService

            Dim ut = New GLOBAL_.UtilService
            ' srvImpressao supplies the LEI and LEII values for each enrollment further down.
            Dim srvImpressao = New ImpressoesServiceNovoLayout

            For Each row As DataRow In dt.Rows

                ' The second argument of Try is the fallback for each column: 0 for the numbers
                ' and False for the NEE flag.
                Dim ano As Integer = row.Try(DAL.Turma.Columns.Fk_Ano, 0)
                Dim designacao As String = row.Try(DAL.Turma.Columns.Designacao)
                Dim anoletivo As Integer = row.Try(DAL.Turma.Columns.AnoLectivo, 0)

                Dim fk_aluno As Integer = row.Try(DAL.Matricula.Columns.Fk_Aluno, 0)
                Dim fk_matricula As Integer = row.Try(DAL.Matricula.Columns.Pk_Matricula, 0)
                Dim com_nee As Boolean = row.Try(DAL.Matricula.Columns.AlunoComNEE, False)

                ' Years 14, 15 and 16 are remapped to 101, 102 and 103 before they are used for
                ' the year name and the questionnaire lookup. The targets never match 14–16, so
                ' the three checks cannot chain. For example, 15 becomes 102, and with
                ' MostraAnoSeguinte it later becomes 103.
                If ano = 14 Then ano = 101
                If ano = 15 Then ano = 102
                If ano = 16 Then ano = 103

                ' Every record used for the page is loaded per row. The Turma is always
                ' data.TurmaId, and it supplies the school year and designation printed on the
                ' form.
                Dim aluno As New InovarDal.DALIDENT.IdentAluno(fk_aluno)
                Dim codigo_postal As New InovarDal.DALMISI.T_Codigos_Postai(aluno.Id_Codigo_Postal)
                Dim imagem As New InovarDal.DALIMAGENS.Imagem(InovarDal.DALIMAGENS.Imagem.Columns.Fk_Aluno, fk_aluno)
                Dim t As New DAL.Turma(data.TurmaId)

                Dim dadosAlunoRes = New AlunoService().Get_DadosMoradaNaturalidade(fk_aluno)

                Dim foto = imagem.ImagemX.TryResizeImage(200)

                '------------------------------------------------
                'EE
                '------------------------------------------------

                Dim nEE As String = ""
                Dim nifEE As String = ""
                Dim emailEE As String = ""
                Dim telefoneEE As String = ""

                '################################################
                '---------- Alteração Relatório -----------------
                '################################################

                Dim numBI = ""
                ' The first available document wins: OutroDocIdent if non-empty, then Bi if
                ' BiHasValue, then Cedula, then Passaporte, each checked against DBNull. If none
                ' is present, the value stays "".
                If Not String.IsNullOrEmpty(aluno.OutroDocIdent) Then
                    numBI = aluno.OutroDocIdent
                ElseIf aluno.BiHasValue Then
                    numBI = aluno.Bi
                ElseIf aluno.Cedula IsNot DBNull.Value Then
                    numBI = aluno.Cedula
                ElseIf aluno.Passaporte IsNot DBNull.Value Then
                    numBI = aluno.Passaporte
                End If

                Dim dataValidade = ""
                ' A validity date in year 1900 or earlier, including the DateTime default of year
                ' 1, is treated as absent and prints as "".
                If aluno.ValidadeDocIdent.Year > 1900 Then
                    dataValidade = aluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
                End If

                ' This is computed from the remapped year before the optional +1 below, so it
                ' names the current year.
                Dim anoAnterior As String = ano.GetNomeAnoAbreviadoTurma()

                '' adicionar LEI LEII
                Dim LEI_LEII As Dictionary(Of String, String) = srvImpressao.DaDadosParaEB017eEB100(fk_matricula)
                Dim oReport As New EBBM00
                Dim f As EBBM00.Formula = New EBBM00.Formula()
                f.Foto = foto
                f.Comentario = data.Comentario
                f.NumProcesso = aluno.NumeroProcesso.ToString()



                f.Naturalidade = dadosAlunoRes.Naturalidade.Freguesia
                f.ResidenciaAluno = aluno.Residencia
                ' VB string equality treats Nothing as "", so either an empty or a missing mobile
                ' number falls back to TELEFONE1.
                f.TelefoneAluno = If(aluno.Telemovel = "", aluno.TELEFONE1, aluno.Telemovel)
                f.Email = aluno.Email

                f.NomeEE = nEE
                f.TelefoneEE = telefoneEE
                f.NifEE = nifEE
                f.EmailEE = emailEE

                f.NomeAluno = aluno.Nome
                f.BoletimNoTitulo = data.BoletimNoTitulo
                ' A class AnoLectivo of N prints as "N/N+1", and the following year prints as
                ' "N+1/N+2".
                f.AnoLectivo = String.Join("/", t.AnoLectivo, t.AnoLectivo + 1)

                f.AnoLectivoSeguinte = String.Join("/", t.AnoLectivo + 1, t.AnoLectivo + 2)
                f.TituloTextoRodape = data.TituloTextoRodape
                f.TextoRodape = data.TextoRodape
                f.TurmaAnterior = t.Designacao

                f.Id = data.Id

                '------------------------------------------------------
                ' Alteração 2017-01-18
                '------------------------------------------------------
                f.NumBI = numBI
                f.DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded
                f.NomePai = aluno.Pai
                f.NomeMae = aluno.Mae
                f.NEE = com_nee
                f.DataValidade = dataValidade
                f.NIF = aluno.NFiscal
                f.NISS = aluno.SubsidioNumero
                f.AnoAnterior = anoAnterior
                f.LEI = LEI_LEII("LEI")
                f.LEII = LEI_LEII("LEII")
                ' This prints as "Codigo-CP3 Localidade".
                f.CodigoPostal = codigo_postal.Codigo & "-" & codigo_postal.CP3 & " " & codigo_postal.Localidade
                f.Parentesco = ""

                f.MostraAnoTurma = data.MostraAnoSeguinte
                f.NRSigo = aluno.NumSigo
                f.EFinanciado = True

                f.MostraConsentimentos = True
                f.MostraEnquadramento = True
                f.LegendaFolhaSeparada = data.LegendaFolhaSeparada

                ' The lookup uses data.AnoLetivo from the input, not the class record's year,
                ' together with the remapped year. When it returns Nothing, the whole Else branch
                ' is skipped, so SetFormula and AddPage never run and the student is left out of
                ' the book.
                Dim q As QRenovacao = New QRenovacaoService().GetQuestionario(data.AnoLetivo, ano)

                If q Is Nothing Then
                    ' existe q LECTIVO ??
                Else

                    ' This is the same text GetTituloAssinatura returns for Servicos. For any
                    ' other type, TituloDT keeps whatever the Formula already holds.
                    If q.TipoAssinatura = QRenovacaoTipoAssinatura.Servicos Then
                        f.TituloDT = "Os Serviços Administrativos:"
                    End If

                    ' ano is incremented only after anoAnterior and the questionnaire lookup have
                    ' used it, so both still see the current year. ano is re-read from each row,
                    ' so the change does not leak into the next student.
                    If data.MostraAnoSeguinte Then
                        ano = ano + 1
                        Dim anoSeguinte As String = ano.GetNomeAnoAbreviadoTurma()
                        f.AnoSeguinte = anoSeguinte
                    End If

                    If data.ComEnquadramento Then
                        ' The list is copied into f.Enquadramentos before SetFormula so that it
                        ' reaches the report.
                        EnumsIgefe.Enquadramento.Lista().ForEach(Sub(e) f.Enquadramentos.Add(e))
                    End If

                    ' Every field of f is set before this call. The second argument is True only
                    ' for PDF output.
                    oReport.SetFormula(f, data.ContentType = DownloadContentType.Pdf)

                    ' adicionar questionario

                    Dim resposta = New QRenovacaoService().GetResposta(q.ID, fk_aluno)

                    ' It runs on the report before any questionnaire subreport is attached.
                    EscondeCampos(q, oReport)

                    ' The seven section names are listed here. The Desenvolvimento_Curricular
                    ' subreport receives every section whose Nome matches one of them, in
                    ' q.Seccoes order, before each section is filtered and cleared on its own.
                    Dim seccoes_nomes_desenvolvimento_curricular As String() = {Seccao.Ident.GetDescription(),
                                                                                Seccao.Atualizacao.GetDescription(),
                                                                                Seccao.Matricula.GetDescription(),
                                                                                Seccao.Frequencia.GetDescription(),
                                                                                Seccao.Transferencia.GetDescription(),
                                                                                Seccao.Saida.GetDescription(),
                                                                                Seccao.OutrosDados.GetDescription()}

                    Dim seccoes_desenvolvimento_curricular = q.Seccoes.Where(Function(x) seccoes_nomes_desenvolvimento_curricular.Contains(x.Nome)).ToList()

                    AddSubReportQuestionarioComRespostas(
                    seccoes_desenvolvimento_curricular, False, oReport, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Desenvolvimento_Curricular, resposta)

                    ' From here on, each section gets its own list, ClearSeccao, then its own
                    ' subreport. The combined call above is made before any ClearSeccao runs.
                    Dim qSeccoes_identificacao = q.Seccoes.Where(Function(x) x.Nome = Seccao.Ident.GetDescription()).ToList()
                    ClearSeccao(qSeccoes_identificacao)

                    AddSubReportQuestionarioComRespostas(
                 qSeccoes_identificacao, False, oReport, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Identificacao, resposta)

                    Dim qSeccoes_atualizacao = q.Seccoes.Where(Function(x) x.Nome = Seccao.Atualizacao.GetDescription()).ToList()
                    ClearSeccao(qSeccoes_atualizacao)

                    AddSubReportQuestionarioComRespostas(
                    qSeccoes_atualizacao, False, oReport, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Atualizacao, resposta)

                    Dim qSeccoes_matricula = q.Seccoes.Where(Function(x) x.Nome = Seccao.Matricula.GetDescription()).ToList()
                    ClearSeccao(qSeccoes_matricula)

                    AddSubReportQuestionarioComRespostas(
                qSeccoes_matricula, False, oReport, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Matricula, resposta)

                    Dim qSeccoes_Frequencia = q.Seccoes.Where(Function(x) x.Nome = Seccao.Frequencia.GetDescription()).ToList()
                    ClearSeccao(qSeccoes_Frequencia)

                    AddSubReportQuestionarioComRespostas(
                qSeccoes_Frequencia, False, oReport, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Frequencia, resposta)

                    Dim qSeccoes_Transferencia = q.Seccoes.Where(Function(x) x.Nome = Seccao.Transferencia.GetDescription()).ToList()
                    ClearSeccao(qSeccoes_Transferencia)

                    AddSubReportQuestionarioComRespostas(
                qSeccoes_Transferencia, False, oReport, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Transferencia, resposta)

                    ' Saida follows the same filter, clear and add order as the sections before
                    ' it.
                    Dim qSeccoes_saida = q.Seccoes.Where(Function(x) x.Nome = Seccao.Saida.GetDescription()).ToList()
                    ClearSeccao(qSeccoes_saida)

                    AddSubReportQuestionarioComRespostas(
                qSeccoes_saida, False, oReport, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Saida, resposta)

                    ' OutrosDados is the last of the seven names and gets its own subreport like
                    ' the others.
                    Dim q_seccoes_outros_dadosl = q.Seccoes.Where(Function(x) x.Nome = Seccao.OutrosDados.GetDescription()).ToList()
                    ClearSeccao(q_seccoes_outros_dadosl)

                    AddSubReportQuestionarioComRespostas(
                q_seccoes_outros_dadosl, False, oReport, Relatorios.Alunos.EBBM00.Formula.ReportEnum.OutrosDados, resposta)


                    ' Visibility is applied only after all eight subreports are attached, and
                    ' before the page joins the book.
                    oReport.SetVisibilidade()
                    book.AddPage(oReport)

                End If

            Next

            ' The whole book is exported in a single call. If no row produced a page, an empty
            ' book is passed.
            Return Export(book, data.ContentType)
        End Function

        ''' <summary>
        ''' Servicos always yields the fixed administrative title. Any other type yields the
        ''' director designation for the given level with ":" appended.
        ''' </summary>
        Private Function GetTituloAssinatura(q As QRenovacao, nivel As Integer) As String
            If (q.TipoAssinatura = QRenovacaoTipoAssinatura.Servicos) Then
                Return "Os Serviços Administrativos:"
            End If

            Return UtilService.GetDirectorDesignation(nivel) + ":"
        End Function

#End Region

        ''' <summary>
        ''' Request options, built by the caller and read by Print_FromConsultaPro.
        ''' </summary>
        Public Class Input
            Public Property Id As String
            Public Property ContentType As DownloadContentType
            Public Property TurmaId As Integer
            ''' <summary>
            ''' Student ids used to narrow the class. An empty list means the whole class.
            ''' </summary>
            Public Property AlunosId As List(Of Integer)
            Public Property Comentario As String
            Public Property BoletimNoTitulo As Boolean
            Public Property TituloTextoRodape As String
            Public Property TextoRodape As String
            Public Property TituloExtra As String
            Public Property MostraAnoSeguinte As Boolean
            Public Property AnoLetivo As Integer
            Public Property ImpressaoSemDados As Boolean
            Public Property QuestionariosPaginaSeguinte As Boolean
            Public Property Nivel As Integer
            Public Property EProfissional As Boolean
            Public Property comFolhaEmBrancoSeparar As Boolean
            Public Property IdQuestionario As String
            Public Property EEPrePreenchido As Boolean
            Public Property ComEnquadramento As Boolean
            Public Property ComConsentimentos As Boolean
            Public Property LegendaFolhaSeparada As Boolean

            ''' <summary>
            ''' AlunosId starts as an empty list, so the Count check never meets Nothing unless a
            ''' caller replaces it. LegendaFolhaSeparada defaults to True, and the other flags set
            ''' here default to False.
            ''' </summary>
            Public Sub New()
                AlunosId = New List(Of Integer)
                ImpressaoSemDados = False
                QuestionariosPaginaSeguinte = False
                comFolhaEmBrancoSeparar = False
                EEPrePreenchido = False
                ComEnquadramento = False
                ComConsentimentos = False
                LegendaFolhaSeparada = True
            End Sub
        End Class

    End Class


End Namespace
