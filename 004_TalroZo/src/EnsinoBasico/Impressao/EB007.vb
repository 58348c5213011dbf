' Builds one report book for a class (turma), with one page per enrolment, optionally limited to
' chosen students, and exports it in the requested content type. Each page is filled with student
' and guardian (EE) personal data, the school-year labels and the year-level boxes. PrintReport
' records the ids behind every page it adds, and Print passes exactly those ids to the RGPD access
' log. Input carries the caller's options; most "Mostra" flags are inverted into "Suprime" fields
' for the report.
Imports TalroZo.EnsinoBasico
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Reporting

Namespace EnsinoBasico.Impressao
Public Class EB007

#Region "Imprimir"

    ''' <summary>
    ''' Options for one print run; an empty AlunosId means every enrolment of TurmaId is considered.
    ''' </summary>
    Public Class Input
        Public Property Id As String
        Public Property ContentType As MilaLia.Core.Shared.DownloadContentType

        Public Property TurmaId As Int32
        Public Property AlunosId As List(Of Int32) = New List(Of Int32)

        Public Property Comentario As String
        Public Property MostraMoral As Boolean
        Public Property BoletimNoTitulo As Boolean
        Public Property TituloTextoRodape As String
        Public Property TextoRodape As String

        Public Property MudarEscola As Boolean
        Public Property ApenasDadosDoAlunoEEncEdc As Boolean

        Public Property MostraAutorizacaoSaida As Boolean
        Public Property MostraAutorizacaoSaida_Livre As Boolean
        Public Property MostraAutorizacaoSaida_HoraAlmoco As Boolean
        Public Property MostraAutorizacaoSaida_UltimoTempo As Boolean
        Public Property MostraAutorizacaoSaida_Acompanhado As Boolean
        Public Property MostraAutorizacaoSaida_Furos As Boolean
        Public Property MostraAutorizacaoSaida_Intervalos As Boolean
        Public Property MostraAEC As Boolean = True

        Public Property MostraEnquadramento As Boolean
        Public Property MostraConsentimentos As Boolean
        Public Property LegendaFolhaSeparada As Boolean = True
    End Class

    ''' <summary>
    ''' The report is built first so the affected ids are known; the RGPD log is written only if
    ''' PrintReport returns without throwing.
    ''' </summary>
    Public Function Print(data As Input, ip As String, modulo As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) As Byte()
        Dim result = PrintReport(data)
        SaveRGPDLog(data.MostraAutorizacaoSaida, result.AlunosAfectados, ip, modulo, vista, entUtilizador)
        Return result.Report
    End Function


    ''' <summary>
    ''' Lists, per entity type, the personal-data fields exposed by the report. "Autorização de
    ''' saída" is added to the Matricula list only when the exit authorisation is shown, and the
    ''' same flag is passed on positionally, so the log matches what was printed.
    ''' </summary>
    Private Sub SaveRGPDLog(mostraAutSaida As Boolean, alunosAfectados As List(Of IdsAlunoMatricula), ip As String, modulo As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        Dim campos As New Dictionary(Of RGPD_Helper.TipoEntidadeRGPD, List(Of String))
        campos(RGPD_Helper.TipoEntidadeRGPD.Aluno) = {"Morada", "Contactos", "Foto do aluno", "Vacinas"}.ToList
        campos(RGPD_Helper.TipoEntidadeRGPD.Matricula) = {"NEE"}.ToList
        campos(RGPD_Helper.TipoEntidadeRGPD.EE) = {"Morada", "Contactos", "NIF"}.ToList
        If mostraAutSaida Then
            campos(RGPD_Helper.TipoEntidadeRGPD.Matricula).Add("Autorização de saída")
        End If
        RGPD_Helper.SaveRGPDLogAlunosMatriculas(alunosAfectados, True, mostraAutSaida, False, False, True, False, ip, modulo, vista, entUtilizador, campos)
    End Sub

    Private Function PrintReport(data As Input) As AlunosReportResult

        Dim alunosAfectados = New List(Of IdsAlunoMatricula)

        'Varrer as matrículas
        Dim qr = New SubSonic.SqlQuery(DB.Select).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId)
        ' Narrows to the selected students only when some were given; otherwise all enrolments of
        ' the class are read.
        If data.AlunosId.Count > 0 Then qr.And(Matricula.Columns.Fk_Aluno).In(data.AlunosId)
        Dim matriculas = qr.ExecuteAsCollection(Of MatriculaCollection)

        'Report
        Dim reportBook As New Telerik.Reporting.ReportBook

        'Usado pelo report para verificar qual o ano da turma (pre, 1, 2, 3)
        Dim TurmaService As New TurmaServiceNovoLayout
        Dim MatriculaService As New MatriculaService
        ' Computed once per class and indexed by NivelEnsino below to decide the pre-school and
        ' first-year boxes.
        Dim HasAnoTurmaPre = TurmaService.VerificaAnoTurmaPelaTurma(data.TurmaId)
        Dim SituacoeMatriculado = (New GLOBAL_.UtilService).GetSituacoesMatriculado

        ' Loaded once; its AnoLectivo feeds both the age reference date and the school-year labels
        ' on every page.
        Dim turma = New DALENSINOBASICO.Turma(data.TurmaId)

        ' Identity records for all students are fetched in one call and looked up per enrolment
        ' inside the loop.
        Dim identsAlunos = UtilService.DaIdentAlunos(matriculas.[Select](Function(x) x.Fk_Aluno))

        ' Maps each document-type enum value to its description; a guardian document type absent
        ' from this map is printed as Nothing.
        Dim tiposDocIdent As New Dictionary(Of Int32, String)
        For Each tipo As TipoIdentificacaoEnum In System.Enum.GetValues(GetType(TipoIdentificacaoEnum))
            tiposDocIdent(tipo) = tipo.GetDescription
        Next

        For Each matriculaAtual In matriculas
            ' With more than one enrolment, those whose situation is not in the "matriculado" list
            ' are skipped; a single enrolment is printed whatever its situation.
            If matriculas.Count > 1 And Not Lists.IsIn(matriculaAtual.Fk_SituacaoDaMatricula, SituacoeMatriculado) Then Continue For

            Dim dadosEE = MatriculaService.DaDadosEncarregadoEducacaoPelaMatricula(matriculaAtual.Pk_Matricula)

            '17871
            Dim identAluno = Dictionaries.Try(identsAlunos, matriculaAtual.Fk_Aluno, New DALIDENT.IdentAluno)

            Dim Cp As New DALMISI.T_Codigos_Postai(identAluno.Id_Codigo_Postal)

            ' The student's picture is looked up by student id and then resized to 200 before
            ' reaching the report.
            Dim imagem = New DALIMAGENS.Imagem(DALIMAGENS.Imagem.Columns.Fk_Aluno, matriculaAtual.Fk_Aluno)

            Dim NomeAnoEscolar = New DALIDENT.NomeAnoEscolar(matriculaAtual.Fk_Nivel)
            Dim dadosMoradaNaturalidade = (New AlunoService).Get_DadosMoradaNaturalidade(matriculaAtual.Fk_Aluno)
            Dim ResultNaturalidade = dadosMoradaNaturalidade.Naturalidade

            Dim foto = TalroZoExtensions.TryResizeImage(imagem.ImagemX, 200)
            ' When the level's Fk_NivelEnsino is 1, the previous-year label is the fixed text
            ' "Pré-Escolar"; otherwise the level's abbreviated name is used.
            Dim nomeAnoAnterior = If(NomeAnoEscolar.Fk_NivelEnsino = 1, "Pré-Escolar", NomeAnoEscolar.NomeAbreviadoParaTurma)

            ' Age is measured on 15 September of the year after the class's AnoLectivo, so for
            ' AnoLectivo N the reference day falls in year N+1.
            Dim idadeEmCadernoDeInscricoes = (New GLOBAL_.UtilService).CalculaIdade(identAluno.Nascimento, New DateTime(turma.AnoLectivo + 1, 9, 15))
            ' True only when the class has a pre-school year and the student is at least 6 on that
            ' date. Such a student gets PreEscolar False and PriAno True, so the form shows first
            ' year instead of pre-school.
            Dim PreOculto = HasAnoTurmaPre(NivelEnsino.Pre) AndAlso idadeEmCadernoDeInscricoes >= 6

            Dim LegendaEnquadramento As New List(Of Relatorios.Profissional.SubLegenda.Legenda)
            ' Without MostraEnquadramento the legend stays an empty list, but it is still passed
            ' to the report.
            If data.MostraEnquadramento() Then
                EnumsIgefe.Enquadramento.Lista().ForEach(
                    Sub(l)
                        LegendaEnquadramento.Add(New Relatorios.Profissional.SubLegenda.Legenda(l.Id, l.Descricao))
                    End Sub
                )
            End If

            Dim rpt01 As Relatorios.Alunos.EB007 = New Relatorios.Alunos.EB007
            ' Fills every field of one page. The school-year labels join the years with "/",
            ' giving "N/N+1" for the current year and "N+1/N+2" for the next. Fk_Nivel 5, 6 and 7
            ' tick PriAno, SegAno and TerAno, and PriAno is also ticked by PreOculto. The consent
            ' list is built from an empty selection, with every entry unticked.
            rpt01.SetFormula(New Relatorios.Alunos.EB007.Formula With {
                             .Foto = foto,
                             .LegendaEnquadramento = LegendaEnquadramento,
                             .Comentario = data.Comentario,
                             .NumProcesso = identAluno.NumeroProcesso.ToString(),
                             .DistritoNaturalidade = ResultNaturalidade.Distrito,
                             .ConcelhoNaturalidade = ResultNaturalidade.Concelho,
                             .FreguesiaNaturalidade = ResultNaturalidade.Freguesia,
                             .ResidenciaAluno = identAluno.Residencia,
                             .LocalidadeAluno = Cp.Localidade,
                             .AlunoNEE = matriculaAtual.AlunoComNEE,
                             .TelefoneAluno = identAluno.TELEFONE1,
                             .TelemovelAluno = identAluno.Telemovel,
                             .EmailAluno = identAluno.Email,
                             .NomeEE = dadosEE.Nome,
                             .ResidenciaEE = dadosEE.Residencia,
                             .LocalidadeEE = dadosEE.Localidade,
                             .TelefoneEE = dadosEE.Telefone,
                             .TelemovelEE = dadosEE.Telemovel,
                             .EmailEE = dadosEE.Email,
                             .DataNascimentoEE = dadosEE.DataNascimento.ToShortDateString(),
                             .NISSEE = dadosEE.Niss,
                             .SNSEE = dadosEE.Sns,
                             .TipoDocumentoEE = Dictionaries.Try(tiposDocIdent, dadosEE.IdTipoDoc, Nothing),
                             .NumeroDocumentoIdentificacaoEE = dadosEE.DocIdent,
                             .NomeAluno = identAluno.Nome,
                             .SuprimeMoral = Not data.MostraMoral,
                             .BoletimNoTitulo = data.BoletimNoTitulo,
                             .AnoLectivoCorrente = String.Join("/", turma.AnoLectivo, turma.AnoLectivo + 1),
                             .AnoLectivoSeguinte = String.Join("/", turma.AnoLectivo + 1, turma.AnoLectivo + 2),
                             .TituloTextoRodape = data.TituloTextoRodape,
                             .TextoRodape = data.TextoRodape,
                             .AnoAnterior = nomeAnoAnterior,
                             .TurmaAnterior = turma.Designacao,
                             .Id = data.Id,
                             .NIFEE = dadosEE.Nif.ToString(),
                             .PreEscolar = HasAnoTurmaPre(NivelEnsino.Pre) AndAlso Not PreOculto,
                             .PriAno = If(matriculaAtual.Fk_Nivel = 5, True, PreOculto),
                             .SegAno = matriculaAtual.Fk_Nivel = 6,
                             .TerAno = matriculaAtual.Fk_Nivel = 7,
                             .MudarDeEscola = data.MudarEscola,
                             .PreencherMudancaEscola = False,
                             .ApenasDadosAlunoEE = data.ApenasDadosDoAlunoEEncEdc,
                             .SuprimeAutorizacaoSaidaEscola = Not data.MostraAutorizacaoSaida, 'NOtA: o report espera que seja enviado um IS SUPRIME_!!!!
                             .NRSIGO = identAluno.NumSigo,
                             .SuprimeAEC = Not data.MostraAEC,
                             .AutorizacaoSaida = New Relatorios.Alunos.SubAutorizacaoSaidaDaEscola.Formula With {
                                .Suprime_Acompanhado = Not data.MostraAutorizacaoSaida_Acompanhado,
                                .Suprime_Furos = Not data.MostraAutorizacaoSaida_Furos,
                                .Suprime_HoraAlmoco = Not data.MostraAutorizacaoSaida_HoraAlmoco,
                                .Suprime_Intervalos = Not data.MostraAutorizacaoSaida_Intervalos,
                                .Suprime_Livre = Not data.MostraAutorizacaoSaida_Livre,
                                .Suprime_UltimoTempo = Not data.MostraAutorizacaoSaida_UltimoTempo
                             },
                             .MostraConsentimentos = data.MostraConsentimentos(),
                             .MostraEnquadramento = data.MostraEnquadramento(),
                             .ConsentimentosEENovo = EnumsIgefe.Consentimento.Lista(New List(Of String)).Select(Function(x) New Relatorios.Profissional.SubConsentimentos.Consentimento(x.Id & " - " & x.Descricao, False)).ToList(),
                             .LegendaFolhaSeparada = data.LegendaFolhaSeparada
                             })

            ' Pages follow the order of the enrolment query.
            reportBook.AddPage(rpt01)
            ' Recorded only for pages actually added, so skipped enrolments never reach the RGPD
            ' log. The last argument tells whether the guardian's type is EncarregadoEducacao.
            alunosAfectados.Add(New IdsAlunoMatricula(identAluno.Pk_IdentAluno, matriculaAtual.Pk_Matricula, dadosEE.PK_EncarregadoEducacao, dadosEE.Tipo = TipoEncarregadoEducacao.EncarregadoEducacao))
        Next

        Dim result As New AlunosReportResult
        ' The whole book is exported once, after all pages have been added.
        result.Report = reportBook.Export(data.ContentType)
        result.AlunosAfectados = alunosAfectados
        Return result

    End Function

    ''' <summary>
    ''' Builds the same report but writes no RGPD log.
    ''' </summary>
    <Obsolete("Usar metodo com log RGPD")>
    Public Function Print(data As Input) As Byte()
        Return PrintReport(data).Report
    End Function

#End Region

End Class
End Namespace
