Imports InovarDal.QuestionariosCommonObjects
Imports Relatorios.Alunos
Imports Telerik.Reporting
Imports MilaLia.Core.Extensions
Imports MilaLia.Reporting

Namespace EnsinoBasico.Impressao
    Partial Public Class RenovacaoMatricula

        ' The questionnaire's sections that have a fixed part of the form, in the order Print_QuestionarioEspecifico
        ' places them.
        Private Shared ReadOnly PartesDasSeccoes As New List(Of Tuple(Of Seccao, EBBM00.Formula.ReportEnum)) From {
            Tuple.Create(Seccao.Ident, EBBM00.Formula.ReportEnum.Beneficios),
            Tuple.Create(Seccao.Atualizacao, EBBM00.Formula.ReportEnum.Atualizacao),
            Tuple.Create(Seccao.Matricula, EBBM00.Formula.ReportEnum.DadosBasicos),
            Tuple.Create(Seccao.Frequencia, EBBM00.Formula.ReportEnum.Frequencia),
            Tuple.Create(Seccao.Transferencia, EBBM00.Formula.ReportEnum.Transferencia),
            Tuple.Create(Seccao.Saida, EBBM00.Formula.ReportEnum.Saida),
            Tuple.Create(Seccao.OutrosDados, EBBM00.Formula.ReportEnum.Outros)}

        ''' <summary>
        ''' The normal print: the questionnaire of the class's year for the school year (the vocational years 14 to 16
        ''' read as 101 to 103, as the vocational print reads them), printed as Print_QuestionarioEspecifico prints a
        ''' given one; Nothing when the year has none.
        ''' </summary>
        Private Function Print_Normal(data As RenovacaoMatricula.Input) As Byte()
            ' The questionnaire is looked up by school year and by the level AnoDoQuestionario
            ' gives, so for a vocational class in year 15 it asks for level 102.
            Dim q = New QRenovacaoService().GetQuestionario(data.AnoLetivo, AnoDoQuestionario(data))
            ' A year without a questionnaire prints nothing, and the caller gets Nothing instead
            ' of a file.
            If q Is Nothing Then Return Nothing
            ' The ID found is put into the input for the call, and the caller's own value is
            ' restored in Finally, so the input leaves this method as it came even when the print
            ' throws.
            Dim anterior = data.IdQuestionario
            data.IdQuestionario = q.ID
            Try
                Return Print_QuestionarioEspecifico(data)
            Finally
                data.IdQuestionario = anterior
            End Try
        End Function

        ''' <summary>
        ''' The blank form (no student's data): the school years, the texts of the print options and the
        ''' questionnaire's sections without answers, one page per student chosen (one when none is).
        ''' </summary>
        Private Function Print_Empty(data As RenovacaoMatricula.Input) As Byte()
            Dim srv As New QRenovacaoService()
            ' An explicit IdQuestionario wins over the year lookup; q may still be Nothing, and
            ' then the form is printed without any sections.
            Dim q = If(Not String.IsNullOrEmpty(data.IdQuestionario), srv.GetQuestionarioById(data.IdQuestionario), srv.GetQuestionario(data.AnoLetivo, AnoDoQuestionario(data)))
            Dim book As New ReportBook()
            ' A missing or empty list of students gives one page, and 3 students give 3 pages;
            ' every page is built from the same input, so the pages are identical.
            Dim paginas = Math.Max(1, If(data.AlunosId, New List(Of Integer)).Count)
            For i = 1 To paginas
                Dim relatorio As New EBBM00()
                ' A school year N is shown as "N/N+1" and the following year as "N+1/N+2".
                Dim f As New EBBM00.Formula With {
                    .Comentario = data.Comentario,
                    .BoletimNoTitulo = data.BoletimNoTitulo,
                    .AnoLectivo = String.Join("/", data.AnoLetivo, data.AnoLetivo + 1),
                    .AnoLectivoSeguinte = String.Join("/", data.AnoLetivo + 1, data.AnoLetivo + 2),
                    .TituloTextoRodape = data.TituloTextoRodape,
                    .TextoRodape = data.TextoRodape,
                    .TituloExtra = data.TituloExtra,
                    .Id = data.Id,
                    .MostraConsentimentos = data.ComConsentimentos,
                    .MostraEnquadramento = data.ComEnquadramento,
                    .LegendaFolhaSeparada = data.LegendaFolhaSeparada}
                ' Only questionnaires signed by the services change the title; any other
                ' questionnaire, or none, keeps the formula's default.
                If q IsNot Nothing AndAlso q.TipoAssinatura = QRenovacaoTipoAssinatura.Servicos Then f.TituloDT = QRenovacao.TituloServicos
                If data.ComEnquadramento Then EnumsIgefe.Enquadramento.Lista().ForEach(Sub(e) f.Enquadramentos.Add(e))
                ' The second argument is True only for the Download content type; EscondeCampos
                ' later reads the formula from the report's DataSource, so it has to come after
                ' this call.
                relatorio.SetFormula(f, data.ContentType = MilaLia.Core.[Shared].DownloadContentType.Download)
                If q IsNot Nothing Then
                    EscondeCampos(q, relatorio)
                    ' Sections are matched to a part of the form by a name equal to the enum's
                    ' description. Several sections with that name go into the same part, and a
                    ' name with no match gives an empty list.
                    For Each parte In PartesDasSeccoes
                        Dim nome = parte.Item1.GetDescription()
                        Dim seccoes = q.Seccoes.Where(Function(x) x.Nome = nome).ToList()
                        ' ClearSeccao filters the questionnaire's own sections in place, so every
                        ' page reuses the already filtered lists; running the filter again keeps
                        ' the same questions.
                        ClearSeccao(seccoes)
                        ' False keeps each part on the form's page, and no answers are filled.
                        AddSubReportQuestionario(seccoes, False, relatorio, parte.Item2)
                    Next
                End If
                ' Visibility is set last, after the data and the parts are in place, so that the
                ' boxes of the fields EscondeCampos emptied end up hidden.
                relatorio.SetVisibilidade()
                book.AddPage(relatorio)
            Next
            Return Export(book, data)
        End Function

        ''' <summary>The year (level) whose questionnaire the print takes: the class's, or the one the options give.</summary>
        Private Shared Function AnoDoQuestionario(data As RenovacaoMatricula.Input) As Integer
            Dim ano As Integer
            ' When a class is given, its year is read from the vocational or the basic class
            ' record; without a class the level from the options is used.
            If data.TurmaId > 0 Then
                ano = If(data.EProfissional, New BriteRix.DAL.Turma(data.TurmaId).Fk_Ano, New InovarDal.DALENSINOBASICO.Turma(data.TurmaId).Fk_Ano)
            Else
                ano = data.Nivel
            End If
            ' Only vocational years 14 to 16 are shifted, so 14 becomes 101 and 16 becomes 103,
            ' while 17 and every non-vocational year stay as they are.
            If data.EProfissional AndAlso ano >= 14 AndAlso ano <= 16 Then ano += 87
            Return ano
        End Function

        ''' <summary>
        ''' Fills the guardian's fields of the form from the enrolment's guardian (idEE), from the vocational records
        ''' or the identification ones: name, contacts, NIF, address, kinship, birth date, identity document, SNS and
        ''' NISS; for a vocational guardian also the framing (comEnquadramento) and the consents given (comConsentimentos).
        ''' </summary>
        Private Sub FillData_EE(f As EBBM00.Formula, lstEE As List(Of InovarDal.DALIDENT.EncarregadoEducacao), lstEEProf As List(Of BriteRix.DAL.EncarregadoEducacao),
                                eProfissional As Boolean, idEE As Integer, comConsentimentos As Boolean, comEnquadramento As Boolean)
            ' Without a guardian id the form keeps whatever guardian fields it already has.
            If idEE <= 0 Then Exit Sub
            If eProfissional Then
                ' A Nothing list is treated as empty; a guardian who isn't in it leaves the form
                ' untouched.
                Dim ee = If(lstEEProf, New List(Of BriteRix.DAL.EncarregadoEducacao)).FirstOrDefault(Function(x) x.Pk_EncarregadoEducacao = idEE)
                If ee Is Nothing Then Exit Sub
                PreencheEE(f, ee.Nome, ee.Tipo, ee.Residencia, ee.Fk_CodigoPostal, ee.Telefone, ee.Telemovel, ee.Email, ee.Nif, ee.DataNascimento, ee.TipoDocumentoIdentificacao, ee.DocIdent, ee.Sns, ee.Niss)
                If comEnquadramento Then f.EnquadramentoEE = ee.CodigoEnquadramento
                If comConsentimentos AndAlso Not String.IsNullOrEmpty(ee.PlataformaConsentimento) Then
                    ' Both commas and semicolons separate the consents, and each entry is trimmed
                    ' with empty entries dropped, so "a, b;;c" gives a, b and c.
                    Dim dados = ee.PlataformaConsentimento.Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) x.Trim()).ToList()
                    ' One line is made for each consent in the full list, and each line is given
                    ' the guardian's entries; which lines come out marked is decided by the
                    ' Consentimento constructor.
                    f.ConsentimentosEE = EnumsIgefe.Consentimento.Lista(New List(Of String)).
                        Select(Function(x) New Relatorios.Profissional.SubConsentimentos.Consentimento(dados, x)).ToList()
                End If
            Else
                ' Identification guardians have no framing or consents, so only the shared fields
                ' are filled.
                Dim ee = If(lstEE, New List(Of InovarDal.DALIDENT.EncarregadoEducacao)).FirstOrDefault(Function(x) x.Pk_EncarregadoEducacao = idEE)
                If ee Is Nothing Then Exit Sub
                PreencheEE(f, ee.Nome, ee.Tipo, ee.Residencia, ee.Fk_CodigoPostal, ee.Telefone, ee.Telemovel, ee.Email, ee.Nif, ee.DataNascimento, ee.IdTipoDoc, ee.DocIdent, ee.Sns, ee.Niss)
            End If
        End Sub

        Private Shared Sub PreencheEE(f As EBBM00.Formula, nome As String, tipo As Integer, residencia As String, idCodigoPostal As Integer, telefone As String, telemovel As String,
                                      email As String, nif As Integer, dataNascimento As Date, tipoDoc As Integer, docIdent As String, sns As String, niss As String)
            f.NomeEE = nome
            ' The mobile number is preferred, and the landline is used only when there is no
            ' mobile.
            f.TelefoneEE = If(String.IsNullOrEmpty(telemovel), telefone, telemovel)
            f.EmailEE = email
            ' A NIF of zero or less prints as blank.
            f.NifEE = If(nif > 0, nif.ToString(), "")
            Dim cp As New InovarDal.DALMISI.T_Codigos_Postai(idCodigoPostal)
            ' A postal code record that is still new means it wasn't found, so only the residence
            ' is shown; otherwise the line reads "<residence> <Codigo>-<CP3> <Localidade>".
            f.MoradaEE = If(cp.IsNew, residencia, residencia & " " & cp.Codigo & "-" & cp.CP3 & " " & cp.Localidade)
            If tipo > 0 Then f.Parentesco = New InovarDal.DALMISI.Parentesco_Misi(tipo).Parentesco
            ' Years up to 1900 count as no birth date, which covers the default Date with year 1,
            ' so the field stays blank.
            If dataNascimento.Year > 1900 Then f.DataNascimentoEE = dataNascimento.To_ddmmyyyy_ZeroPadded()
            ' Only values defined in TipoIdentificacaoEnum get a description; any other value
            ' leaves the document type as it was.
            If [Enum].IsDefined(GetType(TipoIdentificacaoEnum), tipoDoc) Then f.TipoDocumentoIdentificacaoEE = CType(tipoDoc, TipoIdentificacaoEnum).GetDescription()
            f.NumeroDocumentoIdentificacaoEE = docIdent
            f.SNSEE = sns
            f.NISSEE = niss
        End Sub

    End Class
End Namespace
