' Builds an enrolment form for each pupil of one class and returns the forms as one exported
' document, optionally recording which personal data it exposed. PrintReport loads the class's
' enrolments and filters them. For each enrolment it gathers identity, guardian, address, photo
' and school-year data, fills one EB017 form and adds it as a page of a single report book. It
' also collects the pupil, enrolment and guardian ids. The logging Print passes those ids to
' SaveRGPDLog once the report is built, so only pupils actually printed are logged, while the
' obsolete overload returns the same bytes with no log.
Imports Relatorios.Profissional.SubLegenda
Imports MembershipRolesProfiles.RGPD
Imports TalroZo.RGPD_Helper
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports Imagens = InovarDal.DALIMAGENS
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Reporting

Namespace EnsinoBasico.Impressao
    Public Class EB017

        ''' <summary>
        ''' Print options. Most flags map to a Mostra or Suprime field of the form formula, and the
        ''' Suprime fields take the negated value.
        ''' </summary>
        Public Class Input
            Public Property Id As String
            Public Property ContentType As MilaLia.Core.Shared.DownloadContentType
            Public Property TurmaId As Integer
            ''' <summary>
            ''' When empty, every enrolment of TurmaId is printed; otherwise only those whose pupil
            ''' id is in this list.
            ''' </summary>
            Public Property AlunosId As New List(Of Integer)
            Public Property Comentario As String
            Public Property BoletimNoTitulo As Boolean
            Public Property TituloTextoRodape As String
            Public Property TextoRodape As String
            Public Property MostraAnoSeguinte As Boolean
            Public Property MudancaEscola As Boolean
            Public Property ApenasDadosDoAlunoEEncEdc As Boolean
            Public Property MostraAutorizacaoSaida As Boolean
            Public Property MostraAutorizacaoSaida_Livre As Boolean
            Public Property MostraAutorizacaoSaida_HoraAlmoco As Boolean
            Public Property MostraAutorizacaoSaida_UltimoTempo As Boolean
            Public Property MostraAutorizacaoSaida_Acompanhado As Boolean
            Public Property MostraAutorizacaoSaida_Furos As Boolean
            Public Property MostraAutorizacaoSaida_Intervalos As Boolean
            Public Property TituloRodaPe As String
            Public Property MostraMoral As Boolean
            Public Property MostraEnquadramento As Boolean
            Public Property MostraConsentimentos As Boolean
            ''' <summary>
            ''' Defaults to True, unlike the other flags, which default to False.
            ''' </summary>
            Public Property LegendaFolhaSeparada As Boolean = True
        End Class

        ''' <summary>
        ''' Builds the report first, then logs, so the log receives exactly the pupils that reached
        ''' the report book.
        ''' </summary>
        Public Function Print(data As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade) As Byte()
            Dim res = PrintReport(data)
            ' MostraAutorizacaoSaida decides whether the exit authorisation is listed among the
            ' logged enrolment fields.
            SaveRGPDLog(data.MostraAutorizacaoSaida, res.AlunosAfectados, ip, modulo, vista, entUtilizador)
            Return res.Report
        End Function

        'serve apenas para outros que ainda não tiveram em conta o log do RGPD
        <Obsolete("Usar metodo com log RGPD")>
        Public Function Print(data As Input) As Byte()
            ' Returns the same document as the logging overload but writes no RGPD log entry.
            Return PrintReport(data).Report
        End Function

        ''' <summary>
        ''' Records, per entity type, the field names the printed form exposes, and hands them with
        ''' the affected ids to the shared RGPD log helper.
        ''' </summary>
        Private Sub SaveRGPDLog(mostraAutSaida As Boolean, alunosAfectados As List(Of IdsAlunoMatricula), ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade)
            Dim camposAfectados = New Dictionary(Of TipoEntidadeRGPD, List(Of String))
            camposAfectados.Add(TipoEntidadeRGPD.Aluno, {"Data de nascimento", "Doc. Ident", "NIF", "NISS", "Morada", "Contactos", "Foto do aluno", "Vacinas"}.ToList)
            camposAfectados.Add(TipoEntidadeRGPD.EE, {"Contactos"}.ToList)
            camposAfectados.Add(TipoEntidadeRGPD.Matricula, {"NEE"}.ToList)
            ' The Matricula list added just above must already exist, since this appends to it
            ' rather than creating the key.
            If (mostraAutSaida) Then camposAfectados(TipoEntidadeRGPD.Matricula).Add("Autorização de saída")
            SaveRGPDLogAlunosMatriculas(alunosAfectados, True, True, False, False, True, False, ip, modulo, vista, entUtilizador, camposAfectados)
        End Sub


        Private Function PrintReport(data As Input) As AlunosReportResult
            Dim alunosAfectados As New List(Of IdsAlunoMatricula)


            ' Starts from every enrolment of the class; the pupil filter is appended below only
            ' when pupils were chosen.
            Dim dtMatriculas = DB.Select.
                From(Matricula.Schema).
                Where(Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId)
            If data.AlunosId.Count > 0 Then dtMatriculas.And(Matricula.Columns.Fk_Aluno).In(data.AlunosId)
            Dim cltMatriculas = dtMatriculas.ExecuteAsCollection(Of MatriculaCollection)
            ' All forms become pages of this one book, so the export below produces a single file
            ' for the whole selection.
            Dim reportBook As New Telerik.Reporting.ReportBook()
            Dim turmaServ As New TurmaServiceNovoLayout, matServ As New MatriculaService, utilServ As New GLOBAL_.UtilService, impressoesServ As New ImpressoesServiceNovoLayout

            ' Looked up once per class; its NivelEnsino flags feed OpoCidAno and Vocacional on
            ' every form.
            Dim anosDaTurma = turmaServ.VerificaAnoTurmaPelaTurma(data.TurmaId)

            ' Maps each identification type value to its description, so the guardian's numeric
            ' document type can be printed as text.
            Dim tiposDocIdent = New Dictionary(Of Integer, String)
            For Each typ As TipoIdentificacaoEnum In [Enum].GetValues(GetType(TipoIdentificacaoEnum))
                tiposDocIdent(typ) = typ.GetDescription()
            Next
            For Each mat In cltMatriculas


                ' With several enrolments, those not in a "matriculado" situation are skipped. A
                ' query that returns exactly one enrolment prints it whatever its situation.
                If cltMatriculas.Count > 1 _
                    And Not mat.Fk_SituacaoDaMatricula.IsIn(New GLOBAL_.UtilService().GetSituacoesMatriculado()) Then
                    Continue For
                End If

                ' Each form's data is loaded per enrolment: guardian, identity, postal code,
                ' photo, class and residence.
                Dim dadosEe = matServ.DaDadosEncarregadoEducacaoPelaMatricula(mat.Pk_Matricula)
                Dim identos As New IdentAluno(mat.Fk_Aluno)
                Dim dtsCodigoPostal As New T_Codigos_Postai(identos.Id_Codigo_Postal)
                Dim fotoAluno As New Imagens.Imagem(Imagens.Imagem.Columns.Fk_Aluno, mat.Fk_Aluno)
                Dim turm As New Turma(mat.Fk_Turma)
                Dim DadosResidencia As DTOMoradaNaturalidadeAluno = New AlunoService().Get_DadosMoradaNaturalidade(mat.Fk_Aluno)

                ' The photo is resized before being placed on the form.
                Dim fotoAluno2 = fotoAluno.ImagemX.TryResizeImage(200)

                Dim docIdent As String = ""
                Dim validadeDocIdent As String = ""

                ' Document priority is OutroDocIdent, then Bi, Cedula, then Passaporte. An empty
                ' OutroDocIdent is skipped. With none of them, the number is printed
                ' blank.
                If Not String.IsNullOrEmpty(identos.OutroDocIdent) Then
                    docIdent = identos.OutroDocIdent
                ElseIf identos.BiHasValue Then
                    docIdent = identos.Bi
                ElseIf Not String.IsNullOrEmpty(identos.Cedula) Then
                    docIdent = identos.Cedula
                ElseIf Not String.IsNullOrEmpty(identos.Passaporte) Then
                    docIdent = identos.Passaporte
                End If

                ' A validity date in or before 1900 is treated as unset and printed blank.
                If identos.ValidadeDocIdent.Year > 1900 Then
                    validadeDocIdent = identos.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded()
                End If


                ' Short name of the pupil's current year, shown as the previous year on the form.
                Dim aAnterior = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(mat.Fk_Nivel)
                ' The returned dictionary must hold the keys "LEI" and "LEII"; the indexers in the
                ' formula throw if either is missing.
                Dim dadosMat As Dictionary(Of String, String) = impressoesServ.DaDadosParaEB017eEB100(mat.Pk_Matricula)

                Dim form As New Relatorios.Alunos.EB017

                Dim legendaEnquadramento As New List(Of Legenda)
                ' With the flag off, the legend stays an empty list rather than null.
                If data.MostraEnquadramento Then EnumsIgefe.Enquadramento.Lista().ForEach(Sub(x) legendaEnquadramento.Add(New Legenda(x.Id, x.Descricao)))

                ' AnoLectivo prints the class year and the following one, so a year N gives
                ' "N/N+1", and AnoLectivoSeguinte gives "N+1/N+2". Every consent is listed as "Id
                ' - Descricao" with False as its second argument.
                Dim formula As New Relatorios.Alunos.EB017.Formula With {
                .Foto = fotoAluno2,
                .LegendaEnquadramento = legendaEnquadramento,
                .Comentario = data.Comentario,
                .NumProcesso = identos.NumeroProcesso.ToString,
                .Naturalidade = DadosResidencia.Naturalidade.Freguesia,
                .ResidenciaAluno = identos.Residencia,
                .LocalidadeAluno = dtsCodigoPostal.Localidade,
                .TelefoneAluno = identos.TELEFONE1,
                .TelemovelAluno = identos.Telemovel,
                .Email = identos.Email,
                .NomeEE = dadosEe.Nome,
                .TelefoneEE = dadosEe.Telefone,
                .TelemovelEE = dadosEe.Telemovel,
                .DataNascimentoEE = dadosEe.DataNascimento.ToShortDateString(),
                .NISSEE = dadosEe.Niss,
                .SNSEE = dadosEe.Sns,
                .TipoDocumentoIdentificacaoEE = Dictionaries.Try(tiposDocIdent, dadosEe.IdTipoDoc),
                .NumeroDocumentoIdentificacaoEE = dadosEe.DocIdent,
                .NomeAluno = identos.Nome,
                .BoletimNoTitulo = data.BoletimNoTitulo,
                .AnoLectivo = String.Join("/", turm.AnoLectivo, turm.AnoLectivo + 1),
                .AnoLectivoSeguinte = String.Join("/", turm.AnoLectivo + 1, turm.AnoLectivo + 2),
                .TituloTextoRodape = data.TituloTextoRodape,
                .TextoRodape = data.TextoRodape,
                .TurmaAnterior = turm.Designacao,
                .Id = data.Id,
                .SuprimeAutorizacaoSaidaEscola = Not data.MostraAutorizacaoSaida,
                .NumBI = docIdent,
                .DataNascimento = identos.Nascimento.To_ddmmyyyy_ZeroPadded,
                .NomePai = identos.Pai,
                .NomeMae = identos.Mae,
                .NEE = mat.AlunoComNEE,
                .DataValidade = validadeDocIdent,
                .NIF = identos.NFiscal,
                .NISS = identos.SubsidioNumero,
                .AnoAnterior = aAnterior,
                .MudarDeEscola = data.MudancaEscola,
                .LEI = dadosMat("LEI"),
                .LEII = dadosMat("LEII"),
                .OitavoAno = mat.Fk_Nivel = EnumAnosEscolares.oitavoAno,
                .OpoCidAno = anosDaTurma(NivelEnsino.Oportunidade) OrElse anosDaTurma(NivelEnsino.Cidadania),
                .QuartoAno = mat.Fk_Nivel = EnumAnosEscolares.quartoAno,
                .SextoAno = mat.Fk_Nivel = EnumAnosEscolares.sextoAno,
                .CodigoPostal4 = dtsCodigoPostal.Codigo,
                .CodigoPostal3 = dtsCodigoPostal.CP3,
                .Vocacional = anosDaTurma(NivelEnsino.Vocacional),
                .Parentesco = dadosEe.Parentesco,
                .ApenasDadosAlunoEE = data.ApenasDadosDoAlunoEEncEdc,
                .MostraAnoTurma = data.MostraAnoSeguinte,
                .NRSIGO = identos.NumSigo,
                .SuprimeMoral = Not data.MostraMoral,
                .AutorizacaoSaida = New Relatorios.Alunos.SubAutorizacaoSaidaDaEscola.Formula With {
                    .Suprime_Acompanhado = Not data.MostraAutorizacaoSaida_Acompanhado,
                    .Suprime_Furos = Not data.MostraAutorizacaoSaida_Furos,
                    .Suprime_HoraAlmoco = Not data.MostraAutorizacaoSaida_HoraAlmoco,
                    .Suprime_Intervalos = Not data.MostraAutorizacaoSaida_Intervalos,
                    .Suprime_Livre = Not data.MostraAutorizacaoSaida_Livre,
                    .Suprime_UltimoTempo = Not data.MostraAutorizacaoSaida_UltimoTempo
                },
                .MostraConsentimentos = data.MostraConsentimentos,
                .MostraEnquadramento = data.MostraEnquadramento,
                .ConsentimentosEE = EnumsIgefe.Consentimento.Lista(New List(Of String)).Select(Function(x) New Relatorios.Profissional.SubConsentimentos.Consentimento(x.Id & " - " & x.Descricao, False)).ToList(),
                .LegendaFolhaSeparada = data.LegendaFolhaSeparada
                }

                With formula
                    ' AEC is shown only when QuartoAno is set, which means Fk_Nivel equals
                    ' the 4th year (key 8), as EA017 reads it.
                    .SuprimeAEC = Not .QuartoAno
                    ' An empty articulated-teaching formula is always attached.
                    .EnsinoArticulado = New Relatorios.Alunos.SubEnsinoArticulado.Formula
                End With

                ' The next year is worked out only when it will be shown.
                If data.MostraAnoSeguinte Then
                    Dim tituto = mat.TransitaExtenso
                    Dim ano As Integer = mat.Fk_Nivel
                    ' Only these four outcomes move the pupil on one year. Any other text keeps
                    ' the current year, so the next year printed equals the current one.
                    If tituto.IsIn("Aprovado", "Transita", "Apto", "Desenvolveu") Then
                        ano += 1
                    End If
                    Dim nome = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(ano)
                    ' Holds the short name of the year the pupil moves to, or of the current year
                    ' when it does not advance.
                    formula.AnoSeguinte = nome
                    ' This overrides the AEC rule set above, so the AEC part is always hidden when
                    ' the next year is the 5th (key 9), the first without AEC.
                    If ano = EnumAnosEscolares.quintoAno Then formula.SuprimeAEC = True
                End If

                ' The second argument is True only when exporting to Excel, letting the form
                ' adjust its layout for that format.
                form.SetFormula(formula, data.ContentType = MilaLia.Core.Shared.DownloadContentType.Excel)

                reportBook.AddPage(form)
                ' The final flag marks guardians whose type is the class teacher. These ids are
                ' what SaveRGPDLog later records.
                alunosAfectados.Add(New IdsAlunoMatricula(identos.Pk_IdentAluno, mat.Pk_Matricula, dadosEe.PK_EncarregadoEducacao, dadosEe.Tipo = TipoEncarregadoEducacao.ProfessorTurma))
            Next

            Dim res As New AlunosReportResult

            ' Export happens once, after the loop. If every enrolment was skipped, the book has no
            ' pages.
            res.Report = reportBook.Export(data.ContentType)
            res.AlunosAfectados = alunosAfectados
            Return res
        End Function

    End Class
End Namespace
