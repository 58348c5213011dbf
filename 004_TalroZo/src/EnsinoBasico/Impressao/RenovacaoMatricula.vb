' Builds enrolment-renewal print output as a byte array for a list of students in one class. Print
' picks one of four builders from the input flags; only the consulta path catches and logs errors.
' Print_QuestionarioEspecifico loads student identity and postal-code lookups once. It then reads
' the previous enrolments from either the professional or the regular data layer, and can also
' load the guardians. For each student it fills an EBBM00 report, hides fields and attaches the
' questionnaire's sections as sub-reports, then adds the page to a ReportBook that is exported
' once at the end.
Imports Relatorios.Common
Imports Telerik.Reporting
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataStructRegular
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports MilaLia.Reporting
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.QuestionariosCommonObjects
Imports Relatorios.Alunos

Namespace EnsinoBasico.Impressao

    Partial Public Class RenovacaoMatricula

        Private _parentescos As Dictionary(Of Int32, String)


        ''' <summary>
        ''' Dispatches to one builder and returns its bytes. The consulta flag is checked first, so
        ''' when it is set ImpressaoSemDados and IdQuestionario are ignored. Otherwise an empty
        ''' print takes priority over a questionnaire id, so a request with both prints the empty
        ''' form.
        ''' </summary>
        Public Function Print(data As RenovacaoMatricula.Input, consulta As Boolean) As Byte()

            If consulta Then
                ' Only this branch catches exceptions. A failure is logged and the caller gets
                ' Nothing rather than an exception, while the other three builders let their
                ' exceptions propagate.
                Try

                    Return Print_FromConsulta(data)

                Catch ex As Exception
                    Dim log As New LogService("RM_Consulta", "")
                    ' The log entry carries the first student id of the request and the full
                    ' exception text, including the stack trace, under a fixed identifier and the
                    ' "RM_Consulta" source.
                    log.SetLog("379238ce-b987-4612-949a-34472987bfdc", "Gerar RMAT - IdMatricula: " & data.AlunosId.First & " - Erro: " & ex.ToString, Nothing, "")
                    Return Nothing
                End Try
            Else

                If data.ImpressaoSemDados Then

                    Return Print_Empty(data)

                ElseIf data.IdQuestionario IsNot Nothing AndAlso data.IdQuestionario <> "" Then

                    ' Reached only when IdQuestionario is a non-empty string; both Nothing and ""
                    ' fall through to Print_Normal.
                    Return Print_QuestionarioEspecifico(data)

                Else

                    Return Print_Normal(data)

                End If
            End If


        End Function

        ''' <summary>
        ''' Produces one report page per id in data.AlunosId, in that order, built from the
        ''' questionnaire named by data.IdQuestionario. Shared lookups are loaded before the loop,
        ''' so each iteration only does per-student work.
        ''' </summary>
        Private Function Print_QuestionarioEspecifico(data As RenovacaoMatricula.Input) As Byte()

            ' Collects every student's report so that a single Export call at the end returns one
            ' document for the whole request.
            Dim book As New ReportBook()
            Dim turmaNovoLayoutSrv As New TurmaServiceNovoLayout()
            Dim matriculaSrv As New MatriculaService()
            Dim utilSrv As New UtilService()
            Dim impressoesSrv As New ImpressoesServiceNovoLayout()
            Dim questSrv As New QRenovacaoService()

            ' Returns Nothing, not an empty document, when the list has no items, before any
            ' database work is done.
            If Not data.AlunosId.HasItems() Then Return Nothing

            'Cache para preencher os campos dos alunos
            Dim galmelioMoradaNaturalidade = UtilService.DaIdentAlunos(data.AlunosId)
            ' Postal codes are fetched once for the distinct postal-code ids of all students, so
            ' the loop does dictionary lookups instead of one query per student.
            Dim residencias = UtilService.HashCodigoPostal(galmelioMoradaNaturalidade.Values.Distinct(Function(x) x.Id_Codigo_Postal))

            ' Both stay "" unless a branch below fills them; dadosTurmaExtra is only set in the
            ' regular (non-professional) branch.
            Dim nomeTurmaAnterior = ""
            Dim dadosTurmaExtra = ""

            Dim matriculas = New DataTable()
            ' In the professional branch this becomes True only when
            ' SubSistema.TemProfissional(False) succeeds; in the regular branch it comes from the
            ' class's typology configuration.
            Dim EFinanciado = False

            ' Two guardian lists exist because the two data layers have different
            ' EncarregadoEducacao types; at most one of them is filled, chosen by EProfissional.
            Dim lstEncarregadoEducacao As New List(Of GalmelioDal.DALIDENT.EncarregadoEducacao)

            Dim lstEncarregadoEducacaoProf As New List(Of BriteRix.DAL.EncarregadoEducacao)

            If data.EProfissional Then

                ' When this check fails, matriculas stays an empty DataTable and the class name
                ' stays "". Every student then gets no previous year, NEE False and EFinanciado
                ' False.
                If SubSistema.TemProfissional(False) Then

                    EFinanciado = True

                    Dim turmaProf = New BriteRix.DAL.Turma(data.TurmaId)

                    nomeTurmaAnterior = turmaProf.Designacao

                    ' Joins Turma to OfertaCurricular, OfertaTurno, LinhaMatricula and Matricula
                    ' to reach the class's enrolments, and aliases columns to the same names as
                    ' the regular query so the loop reads both alike. DISTINCT collapses the
                    ' repeated rows the joins give when an enrolment has several lines. Descending
                    ' Pk_Matricula order makes the first row per student the most recent
                    ' enrolment.
                    matriculas = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Turma.Columns.Fk_Ano & " FK_Nivel",
                                                                     BriteRix.DAL.Matricula.Columns.Fk_Aluno & " FK_Aluno",
                                                                     BriteRix.DAL.Matricula.Columns.Pk_Matricula & " FK_Matricula",
                                                                     BriteRix.DAL.Matricula.Columns.AlunoComNEE & " NEE",
                                                                     BriteRix.DAL.Matricula.Columns.EncarregadoEducacao).
                                        From(BriteRix.DAL.Turma.Schema).
                                        InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn).
                                        InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
                                        InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn).
                                        InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn).
                                        Where(BriteRix.DAL.Turma.Columns.Pk_Turma).IsEqualTo(data.TurmaId).
                                        And(BriteRix.DAL.Matricula.Columns.Fk_Aluno).In(data.AlunosId).
                                        OrderDesc(BriteRix.DAL.Matricula.Columns.Pk_Matricula).
                                        ExecuteDataSet().Tables(0)

                    If data.EEPrePreenchido Then

                        ' Distinct guardian ids from the enrolment rows; the guardian query runs
                        ' only when there is at least one, so no empty IN list is sent.
                        Dim TableEE As List(Of Integer) = matriculas.Distinct("EncarregadoEducacao").ToList()

                        If (TableEE.Count > 0) Then

                            lstEncarregadoEducacaoProf = BriteRix.DAL.DB.Select().From(BriteRix.DAL.EncarregadoEducacao.Schema).
                                                                       Where(BriteRix.DAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(TableEE).
                                                                       ExecuteAsCollection(Of BriteRix.DAL.EncarregadoEducacaoCollection).ToList

                        End If

                    End If
                End If

            Else


                'Turma anterior
                Dim turmaNormal = New GalmelioDal.DALENSINOBASICO.Turma(data.TurmaId)
                nomeTurmaAnterior = turmaNormal.Designacao
                dadosTurmaExtra = turmaNormal.DadosExtra

                ' Parses the class's DadosExtra into the typology settings; only TurmaFinanciada
                ' is used, to set EFinanciado.
                Dim configTipologia As ConfigTipologiaTurma = New DadosExtraTurmaService().Get(Of ConfigTipologiaTurma)(turmaNormal.DadosExtra)

                EFinanciado = configTipologia.TurmaFinanciada

                ' Reads the same columns straight from Matricula filtered by class and student
                ' ids, with the same descending order, so FirstOrDefault in the loop again picks
                ' the latest enrolment.
                matriculas = GalmelioDal.DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Nivel & " FK_Nivel",
                                                                 Matricula.Columns.Fk_Aluno & " FK_Aluno",
                                                                 Matricula.Columns.Pk_Matricula & " FK_Matricula",
                                                                 Matricula.Columns.AlunoComNEE & " NEE",
                                                                 Matricula.Columns.Fk_EncarregadoEducacao & " EncarregadoEducacao").
                                From(Matricula.Schema).
                                Where(Matricula.Columns.Fk_Turma).IsEqualTo(data.TurmaId).
                                And(Matricula.Columns.Fk_Aluno).In(data.AlunosId).
                                OrderDesc(Matricula.Columns.Pk_Matricula).
                                ExecuteDataSet().Tables(0)


                ' Guardians are fetched only when the form must come pre-filled; otherwise the
                ' list stays empty and FillData_EE is never called.
                If data.EEPrePreenchido Then

                    Dim TableEE As List(Of Integer) = matriculas.Distinct("EncarregadoEducacao").ToList()

                    If (TableEE.Count > 0) Then
                        'Get EE objects
                        lstEncarregadoEducacao = GalmelioDal.DALIDENT.DB.Select().From(GalmelioDal.DALIDENT.EncarregadoEducacao.Schema).
                                                                Where(GalmelioDal.DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(TableEE).
                                                                ExecuteAsCollection(Of GalmelioDal.DALIDENT.EncarregadoEducacaoCollection).ToList

                    End If
                End If
            End If

            ' Every requested id gets a page, including ids that are missing from the identity
            ' lookup or from the enrolment rows.
            For Each alunoId As Integer In data.AlunosId

                ' Try falls back to a new, empty IdentAluno, and then to an empty postal-code
                ' record, so a missing student still prints with blank fields instead of failing.
                Dim aluno = galmelioMoradaNaturalidade.Try(alunoId, New IdentAluno)
                Dim residencia = residencias.Try(aluno.Id_Codigo_Postal, New GalmelioDal.DALMISI.T_Codigos_Postai)

                '--------------------------------------------
                '           Preenchimento manual
                '--------------------------------------------

                Dim img = New GalmelioDal.DALIMAGENS.Imagem(GalmelioDal.DALIMAGENS.Imagem.Columns.Fk_Aluno, alunoId)

                ' A separate per-student service call supplies the birthplace parish; it is not
                ' covered by the lookup loaded before the loop.
                Dim moradaNaturalidadeAluno = New AlunoService().Get_DadosMoradaNaturalidade(alunoId)

                ' The stored photo is passed through TryResizeImage with 200 before it is placed
                ' in the formula.
                Dim foto As Byte() = TryResizeImage(img.ImagemX, 200)
                Dim numBI As String = ""


                ' The first document found wins, in this order: other identity document, BI,
                ' Cedula, Passaporte. If none is present, NumBI stays "".
                If Not String.IsNullOrEmpty(aluno.OutroDocIdent) Then

                    numBI = aluno.OutroDocIdent

                ElseIf aluno.BiHasValue Then

                    numBI = aluno.Bi

                ElseIf Not aluno.Cedula Is DBNull.Value Then

                    numBI = aluno.Cedula

                ElseIf Not aluno.Passaporte Is DBNull.Value Then
                    numBI = aluno.Passaporte

                End If


                Dim dataValidadeDoc As String = ""

                ' The validity date is printed only when its year is after 1900, so an unset
                ' DateTime (year 1) prints as "".
                If aluno.ValidadeDocIdent.Year > 1900 Then

                    dataValidadeDoc = aluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded

                End If

                Dim anoLetivoAnterior As String = ""
                Dim eNEE As Boolean = False

                'Linha da matricula do aluno no ano letivo anterior
                Dim linhaMatricula = matriculas.Select("FK_Aluno = " & alunoId).FirstOrDefault
                ' FirstOrDefault takes the student's row with the highest Pk_Matricula because of
                ' the query order. With no row, the previous-year text stays "" and NEE stays
                ' False.
                If (linhaMatricula IsNot Nothing) Then

                    Dim idAnoLetivoAnterior As Integer = linhaMatricula.Try("FK_Nivel", 0)

                    ' In professional classes the level ids 14, 15 and 16 read from Fk_Ano are
                    ' replaced by 101, 102 and 103 before the name lookup. Any other value is
                    ' looked up unchanged, as it is in regular classes.
                    If (data.EProfissional) Then

                        If idAnoLetivoAnterior = 14 Then
                            idAnoLetivoAnterior = 101
                        End If

                        If idAnoLetivoAnterior = 15 Then
                            idAnoLetivoAnterior = 102
                        End If

                        If idAnoLetivoAnterior = 16 Then
                            idAnoLetivoAnterior = 103
                        End If

                    End If

                    anoLetivoAnterior = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(idAnoLetivoAnterior)
                    ' A missing or unconvertible NEE value defaults to False.
                    eNEE = linhaMatricula.Try(Of Boolean)("NEE", False)

                End If

                ' A new report per student keeps each page's formula and sub-reports separate
                ' before it is added to the book.
                Dim relatorio = New EBBM00()
                Dim turmaSrv = New TurmaService()

                ' Parsed from the same dadosTurmaExtra on every iteration, so every student's page
                ' gets the same DT title.
                Dim configImpressao As ConfigTurmaImpressao = New DadosExtraTurmaService().Get(Of ConfigTurmaImpressao)(dadosTurmaExtra)


                Dim titDT As String

                ' A non-empty DT from the class's print settings is used as it is. Otherwise the
                ' title is derived from the class's year through GetFKAnoDaTurma.
                If (configImpressao.DT <> "") Then
                    titDT = configImpressao.DT
                Else
                    titDT = UtilService.GetDirectorDesignation(turmaSrv.GetFKAnoDaTurma(data.TurmaId))
                End If


                '###################################
                'Preencho os valores
                '###################################

                Dim formulaAluno = New EBBM00.Formula With {.Foto = foto,
                                                            .Comentario = data.Comentario,
                                                            .NumProcesso = aluno.NumeroProcesso.ToString(),
                                                            .Naturalidade = moradaNaturalidadeAluno.Naturalidade.Freguesia,
                                                            .ResidenciaAluno = aluno.Residencia,
                                                            .TelefoneAluno = aluno.TELEFONE1,
                                                            .TelemovelAluno = aluno.Telemovel,
                                                            .Email = aluno.Email,
                                                            .NomeEE = "",
                                                            .TelefoneEE = "",
                                                            .NifEE = "",
                                                            .EmailEE = "",
                                                            .NomeAluno = aluno.Nome,
                                                            .BoletimNoTitulo = data.BoletimNoTitulo,
                                                            .AnoLectivo = String.Join("/", data.AnoLetivo, (data.AnoLetivo + 1)),
                                                            .AnoLectivoSeguinte = String.Join("/", (data.AnoLetivo + 1), (data.AnoLetivo + 2)),
                                                            .TituloTextoRodape = data.TituloTextoRodape,
                                                            .TextoRodape = data.TextoRodape,
                                                            .TurmaAnterior = nomeTurmaAnterior,
                                                            .Id = data.Id,
                                                            .NumBI = numBI,
                                                            .DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded,
                                                            .NomePai = aluno.Pai,
                                                            .NomeMae = aluno.Mae,
                                                            .NEE = eNEE,
                                                            .DataValidade = dataValidadeDoc,
                                                            .NIF = aluno.NFiscal,
                                                            .NISS = aluno.SubsidioNumero,
                                                            .AnoAnterior = anoLetivoAnterior,
                                                            .LEI = "",
                                                            .LEII = "",
                                                            .CodigoPostal = residencia.Codigo & "-" & residencia.CP3 & " " & residencia.Localidade,
                                                            .Parentesco = "",
                                                            .MostraAnoTurma = data.MostraAnoSeguinte,
                                                            .NRSigo = aluno.NumSigo,
                                                            .TituloDT = titDT,
                                                            .EFinanciado = EFinanciado,
                                                            .MostraConsentimentos = data.ComConsentimentos,
                                                            .MostraEnquadramento = data.ComEnquadramento,
                                                            .LegendaFolhaSeparada = data.LegendaFolhaSeparada
                                                    }
                '###################################
                'Preencho os dados do EE
                '###################################

                If data.EEPrePreenchido Then
                    ' The guardian fields were left blank in the formula; FillData_EE fills them
                    ' from the preloaded list using the enrolment's guardian id, or 0 when the
                    ' column has no value.
                    Dim idEE As Integer = linhaMatricula.Try("EncarregadoEducacao", 0)
                    ' Only the list that matches the data layer is passed, with True for
                    ' professional; the other list argument is Nothing.
                    If data.EProfissional Then
                        FillData_EE(formulaAluno, Nothing, lstEncarregadoEducacaoProf, True, idEE, data.ComConsentimentos, data.ComEnquadramento)
                    Else
                        FillData_EE(formulaAluno, lstEncarregadoEducacao, Nothing, False, idEE, data.ComConsentimentos, data.ComEnquadramento)
                    End If
                End If
                '###################################
                'Preencho as secções do questionario
                '###################################

                Dim quest As QRenovacao = questSrv.GetQuestionarioById(data.IdQuestionario)

                ' Runs after the formula is built, so a questionnaire signed by the services
                ' replaces the DT title chosen above.
                If quest.TipoAssinatura = QRenovacaoTipoAssinatura.Servicos Then
                    formulaAluno.TituloDT = "Os Serviços Administrativos:"
                End If

                ' From the full enquadramento list, only the co-financing entry is added, and only
                ' when ComEnquadramento is requested.
                If data.ComEnquadramento Then
                    EnumsIgefe.Enquadramento.Lista().ForEach(Sub(item)
                                                                 'Só selecciono o co-financiamento
                                                                 If item.Id = EnumEnquadramento.CoFinanciamento Then
                                                                     formulaAluno.Enquadramentos.Add(item)
                                                                 End If
                                                             End Sub)
                End If

                ' The second argument is True only when the request's content type is Download.
                relatorio.SetFormula(formulaAluno, data.ContentType = MilaLia.Core.[Shared].DownloadContentType.Download)

                ' Field hiding follows SetFormula, so it acts on a report that already holds the
                ' student's values.
                EscondeCampos(quest, relatorio)

                'Limpo as secções que não querem 
                Dim seccoesImpressao As String() = New String() {Seccao.Ident.GetDescription,
                                                                 Seccao.Atualizacao.GetDescription,
                                                                 Seccao.Matricula.GetDescription,
                                                                 Seccao.Frequencia.GetDescription,
                                                                 Seccao.Transferencia.GetDescription,
                                                                 Seccao.Saida.GetDescription,
                                                                 Seccao.OutrosDados.GetDescription
                                                                 }


                'A ordem de impressão determina a ordem da impressão dos campos
                'Quero só apresentar estas secções neste caso
                Dim seccoes As List(Of QSeccao) = quest.Seccoes.Where(Function(x) seccoesImpressao.Contains(x.Nome)).ToList()

                'Adiciono ao relatório as secções que nos quero ver publicadas
                AddSubReportQuestionario(seccoes, False, relatorio, EBBM00.Formula.ReportEnum.CadastroIdent)

                'Vou mostrar as secções do questionário
                'Limpo as secções que não querem 
                seccoes = quest.Seccoes.Where(Function(x) x.Nome = Seccao.Ident.GetDescription).ToList
                'Mantenho as secções que quero, limpando todos os valores do objecto
                ClearSeccao(seccoes)
                'Adiciono ao relatório as secções que nos quero ver publicadas
                AddSubReportQuestionario(seccoes, False, relatorio, EBBM00.Formula.ReportEnum.Beneficios)

                'Vou mostrar as secções do questionário
                'Limpo as secções que não querem 
                seccoes = quest.Seccoes.Where(Function(x) x.Nome = Seccao.Atualizacao.GetDescription).ToList
                'Mantenho as secções que quero, limpando todos os valores do objecto
                ClearSeccao(seccoes)
                'Adiciono ao relatório as secções que nos quero ver publicadas
                AddSubReportQuestionario(seccoes, False, relatorio, EBBM00.Formula.ReportEnum.Atualizacao)

                'Vou mostrar as secções do questionário
                'Limpo as secções que não querem 
                seccoes = quest.Seccoes.Where(Function(x) x.Nome = Seccao.Matricula.GetDescription).ToList
                'Mantenho as secções que quero, limpando todos os valores do objecto
                ClearSeccao(seccoes)
                'Adiciono ao relatório as secções que nos quero ver publicadas
                AddSubReportQuestionario(seccoes, False, relatorio, EBBM00.Formula.ReportEnum.DadosBasicos)

                ' Same pattern as the blocks above: filter the questionnaire's sections by name,
                ' clear their values and attach them to one fixed sub-report. Ident feeds
                ' Beneficios, Atualizacao feeds Atualizacao, Matricula feeds DadosBasicos, and
                ' here Frequencia feeds Frequencia. A name with no match passes an empty list.
                ' Only the first call, to CadastroIdent, receives the seven sections without
                ' ClearSeccao.
                seccoes = quest.Seccoes.Where(Function(x) x.Nome = Seccao.Frequencia.GetDescription).ToList()

                ClearSeccao(seccoes)

                AddSubReportQuestionario(seccoes, False, relatorio, EBBM00.Formula.ReportEnum.Frequencia)

                'Vou mostrar as secções do questionário
                'Limpo as secções que não querem 
                seccoes = quest.Seccoes.Where(Function(x) x.Nome = Seccao.Transferencia.GetDescription).ToList
                'Mantenho as secções que quero, limpando todos os valores do objecto
                ClearSeccao(seccoes)
                'Adiciono ao relatório as secções que nos quero ver publicadas
                AddSubReportQuestionario(seccoes, False, relatorio, EBBM00.Formula.ReportEnum.Transferencia)


                'Vou mostrar as secções do questionário
                'Limpo as secções que não querem 
                seccoes = quest.Seccoes.Where(Function(x) x.Nome = Seccao.Saida.GetDescription).ToList
                'Mantenho as secções que quero, limpando todos os valores do objecto
                ClearSeccao(seccoes)
                'Adiciono ao relatório as secções que nos quero ver publicadas
                AddSubReportQuestionario(seccoes, False, relatorio, EBBM00.Formula.ReportEnum.Saida)

                ' The last section, OutrosDados, goes to the Outros sub-report, again cleared
                ' first.
                seccoes = quest.Seccoes.Where(Function(x) x.Nome = Seccao.OutrosDados.GetDescription).ToList

                ClearSeccao(seccoes)

                AddSubReportQuestionario(seccoes, False, relatorio, EBBM00.Formula.ReportEnum.Outros)
                '###################################
                'Visibilidade dos campos [Caixa de texto]

                relatorio.SetVisibilidade()

                ' The page is added after SetVisibilidade, so visibility is set from the filled
                ' formula and sub-reports.
                book.AddPage(relatorio)

            Next

            ' Exports all pages in one call, using the same input the request carried.
            Return Export(book, data)
        End Function

    End Class
End Namespace
