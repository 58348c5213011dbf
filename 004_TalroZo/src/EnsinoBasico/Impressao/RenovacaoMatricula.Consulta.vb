' Builds a renewal-of-enrolment form for the students of one class and returns it as a single
' exported document, with one page per printed enrolment. Print_FromConsulta loads the class
' enrolments, optionally limited to chosen students. For each enrolment it gathers identity,
' address, photo, renewal choices, any pending guardian or student data-update request, the
' renewal questionnaire and the subject history. It then fills one EBBM00.Formula, adds the
' questionnaire sections as subreports and appends the page to a ReportBook. Enrolments with no
' renewal record or no questionnaire are skipped, and an empty book yields Nothing instead of an
' exported file.
Imports i9.Services.CredentialManager.Secrets
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.DataStructRegular
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Enums
Imports MilaLia.Core.Extensions.Strings
Imports MilaLia.Core.Shared
Imports MilaLia.Reporting
Imports TalroZo.Consulta
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.Audit
Imports MilaLia.Avaliacoes
Imports MilaLia.Core.Extensions.Objects
Imports MilaLia.Notificacoes
Imports Relatorios.Alunos
Imports Relatorios.Profissional.SubConsentimentos
Imports Telerik.Reporting
Imports MilaLia.Core.Extensions.Dates

Namespace EnsinoBasico.Impressao
Partial Public Class RenovacaoMatricula


    ''' <summary>
    ''' Requires _data.AlunosId to be a list, because its Count is read before filtering. Returns
    ''' Nothing when no enrolment produced a page; otherwise returns the bytes of the whole
    ''' ReportBook, exported in _data.ContentType.
    ''' </summary>
    Private Function Print_FromConsulta(ByVal _data As Input) As Byte()

        ' The professional layout is used only when the request asks for it and the subsystem also
        ' reports having it; otherwise the regular layout below is built.
        If _data.EProfissional AndAlso SubSistema.TemProfissional(False) Then
            Return Print_FromConsultaPro(_data)
        End If


        Dim employeeController As DALENSINOBASICO.MatriculaCollection
        ' Every enrolment whose Fk_Turma is the requested class is selected, including past or
        ' inactive ones; the per-student situation filter inside the loop depends on this.
        Dim selectMatriculas = DB.Select _
                                                        .From(Matricula.Schema) _
                                                        .Where(Matricula.Columns.Fk_Turma).IsEqualTo(_data.TurmaId)

        ' An empty AlunosId list means the whole class; a non-empty list narrows the query with an
        ' IN on Fk_Aluno.
        If _data.AlunosId.Count > 0 Then
            selectMatriculas = selectMatriculas.And(Matricula.Columns.Fk_Aluno).In(_data.AlunosId)
        End If

        employeeController = selectMatriculas.ExecuteAsCollection(Of MatriculaCollection)()

        Dim report = New ReportBook()

        Dim tservice = New TurmaServiceNovoLayout
        Dim testservice = New MatriculaService
        Dim utilSvc = New GLOBAL_.UtilService
        Dim impresoesservice = New ImpressoesServiceNovoLayout

        Dim consultaApi = New Administracao.API
        ' Preferences are loaded once for the whole run; only MostraAnoBoletimMatricula is read,
        ' to decide whether the next school year is computed.
        Dim preferencias As Administracao.Preferences = consultaApi.Load()

        Dim turmaSvc As TurmaService = New TurmaService()

        ' The class configuration is read once, since every enrolment belongs to _data.TurmaId;
        ' its TurmaFinanciada flag feeds EFinanciado.
        Dim configTurma As ConfigTipologiaTurma = New DadosExtraTurmaService().[Get](Of ConfigTipologiaTurma)(_data.TurmaId)

        ' This label becomes the signature title (with ":" appended) unless the questionnaire asks
        ' for the administrative-services signature, which replaces it further down.
        Dim designacaoAnoLetivo As String = UtilService.GetDirectorDesignation(turmaSvc.GetFKAnoDaTurma(_data.TurmaId))

        For Each aluno As Matricula In employeeController
            ' An Id of 0 means no renewal record exists for this enrolment, so the student is
            ' skipped before any identity data is loaded.
            Dim dadosRenovacao = New RenovacaoServiceNew().GetDadosRenovacaoParaRMAT(aluno.Pk_Matricula)
            If dadosRenovacao.Id = 0 Then Continue For

            Dim ia As New IdentAluno(aluno.Fk_Aluno)

            'quando há mais que uma matricula, temos que imprimir só a matricula activa
            If employeeController.Count > 1 AndAlso Not aluno.Fk_SituacaoDaMatricula.IsIn(New GLOBAL_.UtilService().GetSituacoesMatriculado) Then Continue For

            ' The student's postal code row is used twice: once for the printed address as
            ' Codigo-CP3 followed by Localidade, and once to detect an address change in the
            ' update request.
            Dim cp As New T_Codigos_Postai(ia.Id_Codigo_Postal)

            Dim imagem As New DALIMAGENS.Imagem(DALIMAGENS.Imagem.Columns.Fk_Aluno, aluno.Fk_Aluno)
            Dim turma As New Turma(aluno.Fk_Turma)

            Dim alunoSvc As New AlunoService()
            Dim y As DTOMoradaNaturalidadeAluno = alunoSvc.Get_DadosMoradaNaturalidade(aluno.Fk_Aluno)
            ' The photo is resized to 200 before it goes into the form's Foto field.
            Dim imagemRedimensionada As Byte() = imagem.ImagemX.TryResizeImage(200)


            ' The identity document number is chosen in a fixed order: OutroDocIdent when it is
            ' non-empty, then Bi when it has a value, then Cedula, then Passaporte. If none is
            ' present the field stays empty.
            Dim docIdent As String = ""
            If Not String.IsNullOrEmpty(ia.OutroDocIdent) Then
                docIdent = ia.OutroDocIdent
            ElseIf ia.BiHasValue Then
                docIdent = ia.Bi
            ElseIf Not ia.Cedula Is DBNull.Value Then
                docIdent = ia.Cedula
            ElseIf Not ia.Passaporte Is DBNull.Value Then
                docIdent = ia.Passaporte
            End If
            Dim validade As String = ""
            ' Only years after 1900 are printed, so a default or placeholder validity date leaves
            ' the field blank.
            If ia.ValidadeDocIdent.Year > 1900 Then
                validade = ia.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
            End If

            Dim anoSeguinte As String
            ' The abbreviated name of the student's current level goes into AnoAnterior; the
            ' next-year name (AnoSeguinte) is worked out later from the preferences and the
            ' questionnaire.
            anoSeguinte = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(aluno.Fk_Nivel)

            ' The returned lookup must contain the keys "LEI" and "LEII", which fill the two
            ' foreign-language fields of the form.
            Dim l = impresoesservice.DaDadosParaEB017eEB100(aluno.Pk_Matricula)


            Dim fEb00 As New Relatorios.Alunos.EBBM00


            Dim infoEE = New MatriculaService().DaDadosEncarregadoEducacaoPelaMatricula(aluno.Pk_Matricula)
            ' The lookup key joins the student id and the following school year. For Fk_Aluno 57
            ' and AnoLetivo N, it becomes "PedirAlteracaoDeIdentifcacaoRenovacao#57#" followed by
            ' N + 1.
            Dim atualizarDados = AtualizarInformacaoRenovacaoService.GetUpdateRequestByKey("PedirAlteracaoDeIdentifcacaoRenovacao#" & aluno.Fk_Aluno & "#" & (_data.AnoLetivo + 1))
            ' Only the first stored request is used. When none exists, atualizarDadosEE is Nothing
            ' and the whole change-detection block below is skipped.
            Dim atualizarDadosEE = If(atualizarDados.Any, atualizarDados.FirstOrDefault().Value, Nothing)

            ' Maps each TipoIdentificacaoEnum value to its description, so the guardian's
            ' requested document type id can be printed as text.
            Dim dicTiposDocIdentidade As New Dictionary(Of Int32, String)()
            For Each i As TipoIdentificacaoEnum In [Enum].GetValues(GetType(TipoIdentificacaoEnum))
                dicTiposDocIdentidade(i) = GetDescription(i)
            Next


            ' The school-year strings are built from the class year. For a class AnoLectivo of 7,
            ' AnoLectivo becomes "7/8" and AnoLectivoSeguinte becomes "8/9". NifEE and EmailEE
            ' start empty and are overwritten only when the update request changes them.
            Dim dadosFormula As New Relatorios.Alunos.EBBM00.Formula() With {.Foto = imagemRedimensionada _
                                ,
                                .Comentario = _data.Comentario _
                                ,
                                .NumProcesso = ia.NumeroProcesso.ToString() _
                                ,
                                .Naturalidade = y.Naturalidade.Freguesia _
                                ,
                                .ResidenciaAluno = ia.Residencia _
                                ,
                                .TelefoneAluno = ia.TELEFONE1 _
                                ,
                                .TelemovelAluno = ia.Telemovel _
                                ,
                                .Email = ia.Email _
                                ,
                                .NifEE = "" _
                                ,
                                .EmailEE = "" _
                                ,
                                .NomeAluno = ia.Nome _
                                ,
                                .BoletimNoTitulo = _data.BoletimNoTitulo _
                                ,
                                .AnoLectivo = String.Join("/", turma.AnoLectivo, turma.AnoLectivo + 1) _
                                ,
                                .AnoLectivoSeguinte = String.Join("/", turma.AnoLectivo + 1, turma.AnoLectivo + 2) _
                                ,
                                .TituloTextoRodape = _data.TituloTextoRodape _
                                ,
                                .TextoRodape = _data.TextoRodape _
                                ,
                                .TurmaAnterior = turma.Designacao _
                                ,
                                .TituloExtra = _data.TituloExtra _
                                ,
                                .Id = _data.Id _
                                ,
                                .NumBI = docIdent _
                                ,
                                .DataNascimento = ia.Nascimento.To_ddmmyyyy_ZeroPadded _
            , .NomePai = ia.Pai _
                                ,
                                .NomeMae = ia.Mae _
                                ,
                                .NEE = aluno.AlunoComNEE _
                                ,
                                .DataValidade = validade _
                                ,
                                .NIF = ia.NFiscal _
                                ,
                                .NISS = ia.SubsidioNumero _
                                ,
                                .AnoAnterior = anoSeguinte _
                                ,
                                .LEI = l("LEI") _
                                ,
                                .LEII = l("LEII") _
                                ,
                                .CodigoPostal = cp.Codigo & "-" & cp.CP3 & " " & cp.Localidade _
                                ,
                                .MostraAnoTurma = _data.MostraAnoSeguinte _
                                ,
                                .NRSigo = ia.NumSigo _
                                ,
                                .TituloDT = designacaoAnoLetivo & ":" _
                                ,
                                .EFinanciado = configTurma.TurmaFinanciada _
                                ,
                                .MostraEnquadramento = _data.ComEnquadramento _
                                ,
                                .MostraConsentimentos = _data.ComConsentimentos _
                                ,
                                .LegendaFolhaSeparada = _data.LegendaFolhaSeparada
                               }

            If preferencias.MostraAnoBoletimMatricula Then
            End If

            ' The five school preferences from the renewal record are copied one-to-one into
            ' NomeEscola1 through NomeEscola5.
            dadosFormula.NomeEscola1 = dadosRenovacao.Escola1
            dadosFormula.NomeEscola2 = dadosRenovacao.Escola2
            dadosFormula.NomeEscola3 = dadosRenovacao.Escola3
            dadosFormula.NomeEscola4 = dadosRenovacao.Escola4
            dadosFormula.NomeEscola5 = dadosRenovacao.Escola5


            ' Sibling details from the transfer part of the renewal record are copied as they are.
            dadosFormula.TemIrmaoNasEscolas = dadosRenovacao.EscolaTransferenciaTemIrmaos
            dadosFormula.IdadeIrmao = dadosRenovacao.EscolaTransferenciaIdadeIrmao
            dadosFormula.AnoEscolaridadeIrmao = dadosRenovacao.EscolaTransferenciaAnoIrmao
            dadosFormula.EscolaIrmao = dadosRenovacao.EscolaTransferenciaNomeEscola
            dadosFormula.NomeIrmao = dadosRenovacao.EscolaTransferenciaNomeIrmao

            dadosFormula.TituloObservacoes = "Observações"

            ' When moral and religious education is requested, a description other than "Católica"
            ' ticks OutraConfissao and prints that description, while "Católica" ticks EMRC. For
            ' any other status, NaoTemEduMoralERelegiosa is True only when the status is Nao, so
            ' other statuses leave all three boxes unticked.
            If dadosRenovacao.TemEMR = EMRStatus.Sim Then
                If dadosRenovacao.EMRDescricao <> "Católica" Then
                    dadosFormula.OutraConfissao = True
                    dadosFormula.NomeOutraConfissao = dadosRenovacao.EMRDescricao
                Else
                    dadosFormula.EMRC = True
                End If
            Else
                dadosFormula.NaoTemEduMoralERelegiosa = dadosRenovacao.TemEMR = EMRStatus.Nao
            End If

            ' Each language box is ticked by an exact, case-sensitive text comparison with _6LE,
            ' so a value with different spelling or casing ticks none of them.
            dadosFormula.OfertaEscola1 = dadosRenovacao._6OfertaEscola
            dadosFormula.Frances = dadosRenovacao._6LE = "Francês"
            dadosFormula.Espanhol = dadosRenovacao._6LE = "Espanhol"
            dadosFormula.Alemao = dadosRenovacao._6LE = "Alemão"
            dadosFormula.Curso10Ano1 = dadosRenovacao._9Curso
            dadosFormula.LinguaEstrangeira10Ano = dadosRenovacao._9LE
            dadosFormula.Disciplina1 = dadosRenovacao._9Especifica1
            dadosFormula.Disciplina2 = dadosRenovacao._9Especifica2
            dadosFormula.Disciplina3 = dadosRenovacao._9Especifica3

            ' Null specific subjects become empty strings, and each one is trimmed. Empty ones are
            ' then dropped, so "Física", "" and "Química" join as "Física, Química".
            Dim t10_2 = New List(Of String) From {UnNullifyString(dadosRenovacao._9Especifica1).Trim(), UnNullifyString(dadosRenovacao._9Especifica2).Trim(), UnNullifyString(dadosRenovacao._9Especifica3).Trim()}
            t10_2.RemoveAll(Function(x) x = "")

            dadosFormula.ObservacoesDisSec = String.Join(", ", t10_2)

            ' An improvement request embedded in the observations is moved to ObservacoesDisSec.
            ' For "abc Pedido de melhoria a: Matemática" the parts are "abc " and "Matemática", so
            ' Observacoes keeps "abc " and ObservacoesDisSec gets a new line plus "Pedido de
            ' melhoria a: Matemática". If the text begins with the marker, only one part remains
            ' and Observacoes ends up empty.
            If dadosRenovacao.Observacoes IsNot Nothing AndAlso dadosRenovacao.Observacoes.Contains("Pedido de melhoria a: ") Then
                Dim partesObservacoes = dadosRenovacao.Observacoes.Split(New String() {"Pedido de melhoria a: "}, StringSplitOptions.RemoveEmptyEntries)
                dadosRenovacao.Observacoes = ""
                If partesObservacoes.Count > 1 Then
                    dadosRenovacao.Observacoes = partesObservacoes.First
                End If
                If Not String.IsNullOrEmpty(dadosFormula.ObservacoesDisSec) Then
                    dadosFormula.ObservacoesDisSec &= Environment.NewLine
                End If
                dadosFormula.ObservacoesDisSec &= "Pedido de melhoria a: " & partesObservacoes.Last

            End If

            ' Assigned after the split above, so the printed observations no longer contain the
            ' improvement request.
            dadosFormula.Observacoes = dadosRenovacao.Observacoes


            ' Each guardian field on the form is filled only when the requested value differs from
            ' the stored one, so the form shows just the changes the guardian asked for.
            If atualizarDadosEE IsNot Nothing Then
                Dim objInfoEE = atualizarDadosEE.DadosAluno.InfoEE
                If infoEE.Nome <> objInfoEE.Nome Then dadosFormula.NomeEE = objInfoEE.Nome
                If infoEE.Email <> objInfoEE.EMail Then dadosFormula.EmailEE = objInfoEE.EMail
                If infoEE.Telefone <> objInfoEE.Telefone Then dadosFormula.TelefoneEE = objInfoEE.Telefone
                If infoEE.Nif <> objInfoEE.NIF Then dadosFormula.NifEE = objInfoEE.NIF.ToString
                If infoEE.Tipo <> objInfoEE.IDTipo Then dadosFormula.Parentesco = New Parentesco_Misi(objInfoEE.IDTipo).Parentesco
                If infoEE.DataNascimento <> objInfoEE.DataNasc Then dadosFormula.DataNascimentoEE = objInfoEE.DataNasc.To_ddmmyyyy_ZeroPadded("")
                If infoEE.IdTipoDoc <> objInfoEE.IdTipoDocIdent Then
                    ' Try returns Nothing for an id that is not in the enum, which leaves the
                    ' document type blank.
                    dadosFormula.TipoDocumentoIdentificacaoEE = dicTiposDocIdentidade.Try(objInfoEE.IdTipoDocIdent, Nothing)
                End If

                If infoEE.DocIdent <> objInfoEE.NumDocIdent Then dadosFormula.NumeroDocumentoIdentificacaoEE = objInfoEE.NumDocIdent

                If infoEE.Sns <> objInfoEE.Sns Then dadosFormula.SNSEE = objInfoEE.Sns
                If infoEE.Niss <> objInfoEE.Niss Then dadosFormula.NISSEE = objInfoEE.Niss

                ' The employment-situation change is printed only when the request asks for that
                ' section.
                If _data.ComEnquadramento AndAlso infoEE.CodigoEnquadramento <> objInfoEE.Enquadramento Then
                    dadosFormula.EnquadramentoEE = objInfoEE.Enquadramento
                End If

                ' One Consentimento is built per entry of the consent list, checked when its id is
                ' among the ones the guardian accepted. If any were accepted, only the checked
                ' entries are kept; otherwise the full list stays, with every entry unchecked.
                If _data.ComConsentimentos Then
                    Dim concordas = objInfoEE.Consentimentos.Where(Function(x) x.Checked).Select(Function(x) x.Id).ToList
                    dadosFormula.ConsentimentosEE = EnumsIgefe.Consentimento _
                        .Lista(New List(Of String)()) _
                        .Select(Function(x) New Relatorios.Profissional.SubConsentimentos.Consentimento(concordas, x)) _
                        .ToList()
                    If concordas IsNot Nothing AndAlso concordas.Any Then
                        dadosFormula.ConsentimentosEE = dadosFormula.ConsentimentosEE.Where(Function(x) x.Checked).ToList()
                    End If
                End If

                ' The same compare-and-fill rule is applied to the student's phone, mobile, civil
                ' identification number, document validity and e-mail from the update request.
                If ia.TELEFONE1 <> atualizarDadosEE.DadosAluno.InfoOutros.Telefone Then dadosFormula.TelefoneAtualizacaoDadosAluno = atualizarDadosEE.DadosAluno.InfoOutros.Telefone
                If ia.Telemovel <> atualizarDadosEE.DadosAluno.InfoOutros.Telemovel Then dadosFormula.TelemovelAtualizacaoDadosAluno = atualizarDadosEE.DadosAluno.InfoOutros.Telemovel

                If ia.OutroDocIdent <> atualizarDadosEE.DadosAluno.InfoIndentificacaoCivil.NumeroIdentificacaoCivil Then dadosFormula.NumBIAct = atualizarDadosEE.DadosAluno.InfoIndentificacaoCivil.NumeroIdentificacaoCivil

                ' Both dates are formatted before being compared, so a difference only in the time
                ' of day is not treated as a change.
                If ia.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded <> atualizarDadosEE.DadosAluno.InfoIndentificacaoCivil.DataValidadeIdentificacaoCivil.To_ddmmyyyy_ZeroPadded("") Then dadosFormula.DataValidadeAct = atualizarDadosEE.DadosAluno.InfoIndentificacaoCivil.DataValidadeIdentificacaoCivil.To_ddmmyyyy_ZeroPadded("")

                If ia.Email <> atualizarDadosEE.DadosAluno.InfoOutros.EMail Then dadosFormula.EmailAlunoAct = atualizarDadosEE.DadosAluno.InfoOutros.EMail

                ' The guardian's current postal code is rebuilt as Codigo-CP3 so it can be
                ' compared with the requested CP text. A change in the street, the code or the
                ' locality prints the full new address.
                Dim codigo = New T_Codigos_Postai(infoEE.Fk_CodigoPostal)
                Dim codigopostal As String = codigo.Codigo & "-" & codigo.CP3

                If infoEE.Residencia <> objInfoEE.Morada OrElse (codigopostal <> objInfoEE.CP) OrElse codigo.Localidade <> objInfoEE.Localidade Then
                    dadosFormula.MoradaEE = objInfoEE.Morada & " " & objInfoEE.CP & " " & objInfoEE.Localidade
                End If

                ' Same rule for the student's address, using the postal row loaded at the top of
                ' the loop.
                Dim codigopostalAluno As String = cp.Codigo & "-" & cp.CP3
                If ia.Residencia <> atualizarDadosEE.DadosAluno.InfoMorada.Residencia OrElse codigopostalAluno <> atualizarDadosEE.DadosAluno.InfoMorada.CodigoPostal OrElse cp.Localidade <> atualizarDadosEE.DadosAluno.InfoMorada.Localidade Then
                    dadosFormula.ResidenciaAlunoAct = atualizarDadosEE.DadosAluno.InfoMorada.Residencia & " " & atualizarDadosEE.DadosAluno.InfoMorada.CodigoPostal & " " & atualizarDadosEE.DadosAluno.InfoMorada.Localidade
                End If
                ' Each exit authorization prints "X" only when it is explicitly True; False and
                ' Nothing both print an empty string.
                dadosFormula.Livre = If(atualizarDadosEE.DadosAluno.InfoOutros.AutorizaSairLivre = True, "X", "")
                dadosFormula.UltimoTempo = If(atualizarDadosEE.DadosAluno.InfoOutros.AutorizaSairTempo = True, "X", "")
                dadosFormula.Furos = If(atualizarDadosEE.DadosAluno.InfoOutros.AutorizaSairFuros = True, "X", "")
                dadosFormula.Intervalos = If(atualizarDadosEE.DadosAluno.InfoOutros.AutorizaSairIntervalos = True, "X", "")
                dadosFormula.Acompanhado = If(atualizarDadosEE.DadosAluno.InfoOutros.AutorizaSairAcompanhado = True, "X", "")
                dadosFormula.HoraAlmoco = If(atualizarDadosEE.DadosAluno.InfoOutros.AutorizaSairAlmoco = True, "X", "")


                ' The per-weekday lunch exits are read only when both the container and its
                ' dictionary exist. Each day is indexed by DayOfWeek, from Monday to Saturday;
                ' Sunday is not used.
                If atualizarDadosEE.DadosAluno.InfoOutros.SaidasAHoraDeAlmoco IsNot Nothing AndAlso atualizarDadosEE.DadosAluno.InfoOutros.SaidasAHoraDeAlmoco.SaidasParaAlmoco IsNot Nothing Then
                    dadosFormula.HoraAlmocoSegunda = If(atualizarDadosEE.DadosAluno.InfoOutros.SaidasAHoraDeAlmoco.SaidasParaAlmoco(DayOfWeek.Monday) = True, "X", "")
                    dadosFormula.HoraAlmocoTerca = If(atualizarDadosEE.DadosAluno.InfoOutros.SaidasAHoraDeAlmoco.SaidasParaAlmoco(DayOfWeek.Tuesday) = True, "X", "")
                    dadosFormula.HoraAlmocoQuarta = If(atualizarDadosEE.DadosAluno.InfoOutros.SaidasAHoraDeAlmoco.SaidasParaAlmoco(DayOfWeek.Wednesday) = True, "X", "")
                    dadosFormula.HoraAlmocoQuinta = If(atualizarDadosEE.DadosAluno.InfoOutros.SaidasAHoraDeAlmoco.SaidasParaAlmoco(DayOfWeek.Thursday) = True, "X", "")
                    dadosFormula.HoraAlmocoSexta = If(atualizarDadosEE.DadosAluno.InfoOutros.SaidasAHoraDeAlmoco.SaidasParaAlmoco(DayOfWeek.Friday) = True, "X", "")
                    dadosFormula.HoraAlmocoSabado = If(atualizarDadosEE.DadosAluno.InfoOutros.SaidasAHoraDeAlmoco.SaidasParaAlmoco(DayOfWeek.Saturday) = True, "X", "")

                End If
            End If


            ' The questionnaire is fetched for the current AnoLetivo, and its sections, signature
            ' type and weighting date shape the rest of the page.
            Dim questionario = New QRenovacaoService().GetQuestionarioParaAluno(aluno.Fk_Aluno, _data.AnoLetivo)

            ' A student without a questionnaire gets no form, and the other students are still
            ' printed.
            If questionario Is Nothing Then Continue For

            ' AnoSeguinte is computed only when the preference is enabled; otherwise the form
            ' keeps whatever default the Formula has.
            If preferencias.MostraAnoBoletimMatricula Then
                ' For this group of levels, the next year depends on age. An age of 6 or more on
                ' the reference day in AnoLetivo + 1 gives the name of level 5. Otherwise, the age
                ' at the end of that year is mapped to a level id, and a result of 0 or less
                ' leaves AnoSeguinte unset.
                If aluno.Fk_Nivel.IsIn(1, 2, 3, 4, 39, 40, 41) Then
                    Dim idadeaniversarioipss = New GLOBAL_.UtilService().CalculaIdade(ia.Nascimento, New Date(_data.AnoLetivo + 1, 9, 15))
                    Dim idadefimano = New GLOBAL_.UtilService().CalculaIdade(ia.Nascimento, New Date(_data.AnoLetivo + 1, 12, 31))
                    If idadeaniversarioipss >= 6 Then
                        dadosFormula.AnoSeguinte = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(5)
                    Else
                        Dim idano = QRenovacaoService.GetIdAnoPelaIdade(idadefimano)
                        If idano > 0 Then
                            dadosFormula.AnoSeguinte = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(idano)
                        End If
                    End If
                Else
                    ' Other levels first assume promotion to Fk_Nivel + 1. After the
                    ' questionnaire's weighting date has passed, the actual outcome may take that
                    ' back.
                    Dim ano = aluno.Fk_Nivel + 1
                    dadosFormula.AnoSeguinte = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(ano)

                    If Now.Date > questionario.DataParaPonderacaoDoAverbamento Then

                        Dim ano_aavanzar = aluno.Fk_Nivel + 1
                        ' Quando o ano seguinte é x1
                        If aluno.Fk_Nivel.IsIn(14, 15, 16) Then
                            ' For levels 14, 15 and 16, the outcome comes from the evaluation row
                            ' of this enrolment in this class. If the row exists and its
                            ' Fk_AvaliacaoMatricula is not 1 or 3, the level goes back one, so
                            ' Fk_Nivel 15 goes 16 and then back to 15. With no row, the promotion
                            ' stands.
                            Dim avaliacao = DB.Select _
                                                                                            .From(AvaliacaoMatriculaTurma.Schema) _
                                                                                            .Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(aluno.Pk_Matricula) _
                                                                                            .And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(_data.TurmaId).ExecuteSingle(Of AvaliacaoMatriculaTurma)()
                            If avaliacao IsNot Nothing AndAlso Not avaliacao.Fk_AvaliacaoMatricula.IsIn(1, 3) Then
                                'CASO NÃO TRANSITE, FICA LOGO NO ANO DE CORRENTE
                                If Not ano_aavanzar = 14 Then
                                    ano_aavanzar -= 1
                                End If
                            End If
                        Else
                            ' Other levels look at TransitaExtenso, ignoring case. Only "TRANSITA"
                            ' or "APROVADO" keep the promotion; Nothing or any other text goes
                            ' back to the current level.
                            If Not (aluno.TransitaExtenso IsNot Nothing AndAlso aluno.TransitaExtenso.ToUpper().IsIn("TRANSITA", "APROVADO")) Then
                                'CASO NÃO TRANSITE, FICA LOGO NO ANO DE CORRENTE
                                ano_aavanzar -= 1
                            End If
                        End If

                        ' Overwrites the provisional name set just before with the
                        ' outcome-adjusted level.
                        dadosFormula.AnoSeguinte = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(ano_aavanzar)
                    End If
                End If


            End If
            'preenchimento da informação sobre disciplinas do último ano cursado

            'nos anos de melhoria devemos vir buscar melhoria
            Dim t151_ = New EnsinoSecundario.ImpressoesService().DaHabilitacoesParaImpressaoRMAT(aluno.Fk_Aluno, True, True, False, _data.AnoLetivo)
            ' The two history calls differ only in their flags. The first list is the base, and
            ' the second contributes only subjects that are not already present.
            Dim t10_ = New EnsinoSecundario.ImpressoesService().DaHabilitacoesParaImpressaoRMAT(aluno.Fk_Aluno, False, False, True, _data.AnoLetivo)

            Dim t151 As List(Of Disciplina) = t151_.ToTypedList(Of Disciplina)()
            Dim t10 As List(Of Disciplina) = t10_.ToTypedList(Of Disciplina)()

            ' The deep clone means the " X" marks appended below change the copied items, not the
            ' list returned by the service.
            Dim clist = t151.DeepClone()

            For Each d10 In t10
                Dim d10_ = d10
                ' A subject from the second list is added only when no item in the merged list has
                ' a Final equal to its Disciplina.
                Dim r = clist.Find(Function(x) x.Final = d10_.Disciplina)
                If (r Is Nothing) Then
                    clist.Add(d10_)
                End If
            Next
            Dim listadisciplinas As New List(Of Relatorios.Alunos.EBBM00.Formula.Disciplina)

            For Each act In clist
                Dim actr = act
                ' Failed subjects are matched by comparing their Disciplina with the item's Final.
                ' Subjects with no match are copied unchanged.
                Dim reprovada = dadosRenovacao.DisciplinasReprovadas.Find(Function(x) x.Disciplina = actr.Final)
                If reprovada Is Nothing Then
                    listadisciplinas.Add(New Relatorios.Alunos.EBBM00.Formula.Disciplina() With {.Disciplina = act.Disciplina, .Exame = actr.Exame, .Final = act.Final, .Ano10 = act.Ano10, .Ano11 = act.Ano11, .Ano12 = act.Ano12})
                Else

                    'Apenas é possível valorizar o ano, caso o ano já tenha dados não é possível que este se preenchga com a excepção do exame.
                    Select Case aluno.Fk_Nivel
                        Case 14
                            If reprovada.melhoria And actr.Ano10 <> "" Then
                            Else
                                If reprovada.melhoria = False Then
                                    actr.Ano10 &= " X"
                                End If
                            End If
                        Case 15
                            If reprovada.melhoria And actr.Ano11 <> "" Then
                            Else
                                If reprovada.melhoria = False Then
                                    actr.Ano11 &= " X"
                                End If
                            End If
                        Case 16
                            If reprovada.melhoria And actr.Ano12 <> "" Then
                            Else
                                If reprovada.melhoria = False Then
                                    actr.Ano12 &= " X"
                                End If
                            End If

                    End Select

                    ' act and actr refer to the same item, so reading act.Ano10, act.Ano11 and
                    ' act.Ano12 here picks up the " X" appended above.
                    listadisciplinas.Add(New Relatorios.Alunos.EBBM00.Formula.Disciplina() With {.Disciplina = act.Disciplina, .Exame = actr.Exame, .Final = act.Final, .Ano10 = act.Ano10, .Ano11 = act.Ano11, .Ano12 = act.Ano12})
                End If
            Next

            ' A questionnaire signed by the administrative services replaces the class-based
            ' signature title set in the initial Formula.
            If questionario.TipoAssinatura = QRenovacaoTipoAssinatura.Servicos Then
                dadosFormula.TituloDT = "Os Serviços Administrativos:"
            End If

            If _data.ComEnquadramento Then
                ' The employment-situation options are appended as unchecked entries to
                ' ConsentimentosEE, after any consent entries added from the update request.
                EnumsIgefe.Enquadramento.Lista().ForEach(Sub(x) dadosFormula.ConsentimentosEE.Add(New Relatorios.Profissional.SubConsentimentos.Consentimento() With {.Checked = False, .Name = x.Descricao}))

            End If
            dadosFormula.DisciplinasDesejadasSecundario.AddRange(listadisciplinas)

            'FIM   
            Dim resposta = New QRenovacaoService().GetResposta(questionario.ID, aluno.Fk_Aluno)
            ' The formula is applied with a flag telling the report whether it is being produced
            ' for Excel export.
            fEb00.SetFormula(dadosFormula, _data.ContentType = DownloadContentType.Excel)
            ' Fields are hidden according to this questionnaire after the formula is set, so the
            ' hiding acts on the filled report.
            EscondeCampos(questionario, fEb00)

            ' These descriptions name the sections that have a fixed place on the form; they are
            ' used both to exclude them here and to select each one below.
            Dim seccoesVar = {GetDescription(Seccao.Ident), GetDescription(Seccao.Atualizacao), GetDescription(Seccao.Matricula), GetDescription(Seccao.Frequencia), GetDescription(Seccao.Transferencia), GetDescription(Seccao.Saida), GetDescription(Seccao.OutrosDados)}

            ' Every questionnaire section whose name is not in the fixed list goes into a generic
            ' subreport (ReportEnum.Nenhum), together with the student's answers.
            Dim section = questionario.Seccoes.Where(Function(x) Not seccoesVar.Contains(x.Nome)).ToList()

            AddSubReportQuestionarioComRespostas(section, False, fEb00, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Nenhum, resposta)


            'Todas as resposta pessoais colocadas todas no sitio devido
            Dim selector = questionario.Seccoes.Where(Function(x) x.Nome = GetDescription(Seccao.Ident)).ToList()
            'Nome, data nascimento, morada, etc...
            ClearSeccao(selector)
            ' Each fixed section is cleared and then added in its own slot of the form, which
            ' keeps a set order: identification, update, enrolment, attendance, transfer, guardian
            ' exit, other documents. A name that matches no section passes an empty list.
            AddSubReportQuestionarioComRespostas(selector, False, fEb00, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Identificacao, resposta)

            selector = questionario.Seccoes.Where(Function(x) x.Nome = GetDescription(Seccao.Atualizacao)).ToList()
            ClearSeccao(selector)
            AddSubReportQuestionarioComRespostas(selector, False, fEb00, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Atualizacao, resposta)

            selector = questionario.Seccoes.Where(Function(x) x.Nome = GetDescription(Seccao.Matricula)).ToList()
            ClearSeccao(selector)
            AddSubReportQuestionarioComRespostas(selector, False, fEb00, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Matricula, resposta)

            selector = questionario.Seccoes.Where(Function(x) x.Nome = GetDescription(Seccao.Frequencia)).ToList()
            ClearSeccao(selector)
            AddSubReportQuestionarioComRespostas(selector, False, fEb00, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Frequencia, resposta)

            selector = questionario.Seccoes.Where(Function(x) x.Nome = GetDescription(Seccao.Transferencia)).ToList()
            ClearSeccao(selector)
            AddSubReportQuestionarioComRespostas(selector, False, fEb00, Relatorios.Alunos.EBBM00.Formula.ReportEnum.Transferencia, resposta)

            selector = questionario.Seccoes.Where(Function(x) x.Nome = GetDescription(Seccao.Saida)).ToList()
            ClearSeccao(selector)
            AddSubReportQuestionarioComRespostas(selector, False, fEb00, Relatorios.Alunos.EBBM00.Formula.ReportEnum.SaidaEE, resposta)


            ' FirstOrDefault() gives Nothing when the questionnaire has no OutrosDados section,
            ' and like the earlier selectors an empty list is accepted.
            Dim section_ = questionario.Seccoes.Where(Function(x) x.Nome = GetDescription(Seccao.OutrosDados)).ToList()
            Dim enom = section_.FirstOrDefault()
            ClearSeccao(section_)
            ' Other-documents answers go to the OutrosDocumentos slot, following the same
            ' clear-then-add order as the sections above.
            AddSubReportQuestionarioComRespostas(section_, False, fEb00, Relatorios.Alunos.EBBM00.Formula.ReportEnum.OutrosDocumentos, resposta)

            ' Visibility is set once all subreports are attached, and before the page is added to
            ' the book.
            fEb00.SetVisibilidade()
            report.AddPage(fEb00)
        Next


        ' When every enrolment was skipped, Nothing is returned instead of exporting an empty
        ' book.
        If report.Reports.Count = 0 Then Return Nothing

        ' All pages are exported together in the requested content type.
        Return report.Export(_data.ContentType)

    End Function

End Class
End Namespace
