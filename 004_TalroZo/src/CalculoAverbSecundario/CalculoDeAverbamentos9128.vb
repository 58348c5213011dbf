' Computes a secondary-school enrolment's final transition record (averbamento) from its subject
' grades. FillContext must run first: it stores the enrolment context, merges the enrolment rows
' into the qualification's subject list (year grades, CIF, final grade) and counts negatives.
' GetAverbamento then gives every subject a code, either directly when the enrolment has no
' conditions or through CalculaTransicaoDisciplina, which picks exam-aware or exam-free rules.
' AplicaSituacaoPendente may then lower failing subjects, and CalculaTransicaoDeAno turns the
' remaining outcomes into the year result. Most steps write CIF and NotaFinal on the shared
' subject objects, so later steps read what earlier ones wrote.
Imports InovarDal.IdentOrmModel
Imports TalroZo.EnsinoSecundario
Imports MilaLia.Core.Extensions

Namespace CalculoAverbSecundario

    Public Class CalculoDeAverbamentos9128
        ''' <summary>
        ''' When True, every subject is judged by the exam-free rules, and the no-conditions block
        ''' in GetAverbamento is skipped.
        ''' </summary>
        Private ignoraExames As Boolean
        Private anoLetivo As Integer

        Private anoMatricula As Anos
        ''' <summary>
        ''' Computed once in FillContext, before any averbamento is set; it picks the acceptable
        ''' grade in CalcularAverbamentoSemExame (8 with at most two negatives, otherwise 10).
        ''' </summary>
        Private numeroNegativas As Integer
        ''' <summary>
        ''' Raw enrolment rows, kept so CalculaTransicaoDeAno can leave out complement rows and rows
        ''' in situation 8.
        ''' </summary>
        Private disciplinasDaMatricula As List(Of DTODisciplinasDaMatricula)
        Private myIdAluno As Integer

        ''' <summary>
        ''' Merged list built by FillContext; GetAverbamento and every private method read it, so
        ''' FillContext has to be called before them.
        ''' </summary>
        Private _disciplinas As List(Of DTODisciplinaDaHabilitacao)
        Public ReadOnly Property disciplinas As List(Of DTODisciplinaDaHabilitacao)
            Get
                Return _disciplinas
            End Get
        End Property

        Public Function GetAverbamento() As AverbFinalMatricula

            ' True when any subject has ID 1019 or 1022; in that case a count of 4 is also
            ' accepted below.
            Dim contaAdmitidoExame = If(_disciplinas.Any(Function(x) x.Disciplina.ID = 1019 OrElse x.Disciplina.ID = 1022), True, False)

            Dim contaNaoAprovados = _disciplinas.FindAll(Function(x) (x.Disciplina.ID = 168 OrElse x.Disciplina.ID = 1019 OrElse x.Disciplina.ID = 379 OrElse x.Disciplina.ID = 1022))
            Dim contaAdmitidoAExame = _disciplinas.FindAll(Function(x) (x.SujeitaExameObrigatorio11 = True Or x.SujeitaExameObrigatorio12 = True) AndAlso x.Disciplina.ID <> 168 AndAlso x.Disciplina.ID <> 379 AndAlso x.Disciplina.ID <> 1019 AndAlso x.Disciplina.ID <> 1022)
            ' Adds the four listed IDs to the other subjects flagged for a mandatory exam in 11th
            ' or 12th year. Example: 1019 present and count 5 gives semCondicoes True; count 4
            ' gives False.
            Dim count As Integer = contaNaoAprovados.Count + contaAdmitidoAExame.Count
            Dim semCondicoes As Boolean = count <> 3
            If contaAdmitidoExame Then
                semCondicoes = count <> 3 AndAlso count <> 4
            End If

            For Each dh As DTODisciplinaDaHabilitacao In _disciplinas

                ' Subject 1006 always gets None and skips all other rules; CalculaTransicaoDeAno
                ' also leaves it out.
                If dh.Disciplina.ID = 1006 Then
                    dh.Averbamento = Averbamentos.None
                    Continue For
                End If

                If Not ignoraExames Then
                    ' Applies only outside 10th year, and only when anoLetivo is after 2023 or is
                    ' 2023 with an 11th-year enrolment. Example: anoLetivo 2023 with 12th year
                    ' skips the block.
                    If anoMatricula <> Anos.Dez And (anoLetivo > 2023 Or (anoLetivo = 2023 And anoMatricula = Anos.Onze)) Then
                        If semCondicoes Then 'nao tem condições para nenhum prosseguimento :(
                            ' Without conditions, the CIF and final grade are cleared; a 12th-year
                            ' subject becomes NaoProgride and an 11th-year one AdmitidoExame.
                            dh.CIF = 0
                            dh.NotaFinal = ""
                            dh.Averbamento = If(anoMatricula = Anos.Doze, Averbamentos.NaoProgride, Averbamentos.AdmitidoExame)
                            Continue For
                        End If
                    End If
                End If

                ' The integer code returned is stored as the subject's Averbamentos value.
                dh.Averbamento = CalculaTransicaoDisciplina(dh.Disciplina)
            Next

            ' Must run after every subject has its code, because it reads them, and before the
            ' year count, which reads the codes it may change.
            AplicaSituacaoPendente()

            Dim averb = CalculaTransicaoDeAno()
            Return averb

        End Function

        ''' <summary>
        ''' Fields are set before the merge, which reads them, and negatives are counted after it,
        ''' because the count reads the merged CIF and final grades.
        ''' </summary>
        Public Sub FillContext(idAno As Anos, codigoInternoCurso As Integer, disciplinasMatricula As List(Of DTODisciplinasDaMatricula), habilitacoes As List(Of DTODisciplinaDaHabilitacao), anoLetivo As Integer, ignoraExame As Boolean, idAluno As Integer)
            Me.anoLetivo = anoLetivo
            ignoraExames = ignoraExame
            myIdAluno = idAluno
            disciplinasDaMatricula = disciplinasMatricula
            anoMatricula = idAno
            _disciplinas = FundeHabilitacoesComMatricula(disciplinasDaMatricula, habilitacoes, anoLetivo, anoMatricula, myIdAluno)
            numeroNegativas = ContaNumeroNegativas()
        End Sub

        ''' <summary>
        ''' For each enrolment row it looks for the same subject by DTODisciplina equality.
        ''' Ungrouped rows fall back to a match on ID and group, and grouped type 5/6 rows to a
        ''' match on ID, group and type. Matched rows update the grades; unmatched rows are appended
        ''' as new subjects.
        ''' </summary>
        Public Shared Function FundeHabilitacoesComMatricula(disciplinasDaMatricula As List(Of DTODisciplinasDaMatricula), disciplinasHabil As List(Of DTODisciplinaDaHabilitacao), anoLetivo As Integer, anoMatricula As Integer, idAluno As Integer) As List(Of DTODisciplinaDaHabilitacao)
            Dim novaHab As List(Of DTODisciplinaDaHabilitacao) = TalroZoExtensions.Clone(disciplinasHabil)

            Dim util As New GLOBAL_.UtilService

            For Each dMat In disciplinasDaMatricula

                Dim dH = novaHab.Find(Function(x) x.Disciplina = dMat.Disciplina)

                If dH Is Nothing And dMat.Disciplina.IDGrupo = 0 Then
                    dH = novaHab.Find(Function(x) x.Disciplina.ID = dMat.Disciplina.ID And x.Disciplina.IDGrupo = dMat.Disciplina.IDGrupo)

                    If dH IsNot Nothing Then

                        ' The fallback match is kept only when both types are 0 or both are
                        ' nonzero.
                        If dMat.Disciplina.IDTipo <> 0 AndAlso dH IsNot Nothing AndAlso dH.Disciplina.IDTipo = 0 Then
                            dH = Nothing
                        End If

                        If dMat.Disciplina.IDTipo = 0 AndAlso dH IsNot Nothing AndAlso dH.Disciplina.IDTipo <> 0 Then
                            dH = Nothing
                        End If

                    End If

                End If

                If dH Is Nothing And dMat.Disciplina.IDGrupo <> 0 And MilaLia.Core.Extensions.Collections.Lists.IsIn(dMat.Disciplina.IDTipo, 5, 6) Then
                    dH = novaHab.Find(Function(x) x.Disciplina.ID = dMat.Disciplina.ID And x.Disciplina.IDGrupo = dMat.Disciplina.IDGrupo And MilaLia.Core.Extensions.Collections.Lists.IsIn(x.Disciplina.IDTipo, 5, 6))
                End If

                If dH IsNot Nothing Then
                    ' Only rows in situation 1 or 8 change the merged data; any other matched row
                    ' still stops a duplicate from being appended.
                    If {1, 8}.Contains(dMat.IDSituacao) Then
                        Select Case anoMatricula
                            Case Anos.Dez
                                ' Keeps the higher of the two grades for the enrolment year,
                                ' compared as integers. Example: Nota11 "9" and Nota3P "12" leave
                                ' Nota11 as "12".
                                If util.CInteger(dMat.Nota3P) > util.CInteger(dH.Nota10) Then
                                    dH.Nota10 = dMat.Nota3P
                                End If
                            Case Anos.Onze
                                If util.CInteger(dMat.Nota3P) > util.CInteger(dH.Nota11) Then
                                    dH.Nota11 = dMat.Nota3P
                                End If
                            Case Anos.Doze
                                If util.CInteger(dMat.Nota3P) > util.CInteger(dH.Nota12) Then
                                    dH.Nota12 = dMat.Nota3P
                                End If
                        End Select

                        ' Below 8, or for subject 12, the grade update above stays but CIF and the
                        ' final grade are not recomputed.
                        If util.CInteger(dMat.Nota3P) < 8 Then Continue For
                        If dMat.Disciplina.ID = 12 Then Continue For
                        ' The number of weighted years in the subject's distribution matrix is
                        ' passed to the CIF calculation, and is 0 when there is no matrix.
                        Dim matrizOrm = InovarDal.DataAcessFactorys.HabSecundarioDistribuicaoFactory.GetByIdHabilitacaoSecundarioNotas(dH.Id)
                        Dim numMatrizAnosComPeso = 0
                        If matrizOrm IsNot Nothing Then
                            numMatrizAnosComPeso = matrizOrm.GetListaIdAno.Count
                        End If

                        dH.CIF = MatrizSecCH.CalculaCIFDaDisciplina(dH.Nota10, dH.Nota11, dH.Nota12, 0, numMatrizAnosComPeso)
                        dH.IdLMN = dMat.ID_LMN
                        ' For exam subjects the exam grade goes to the external or internal field;
                        ' with no exam grade the CIF stays and no final grade is set.
                        If dH.SujeitaExameObrigatorio11 Or dH.SujeitaExameObrigatorio12 Then
                            If dMat.NotaExame = 0 Then Continue For
                            If dMat.NotaExameExterno Then
                                dH.ExameExterno = dMat.NotaExame
                            Else
                                dH.Exame = dMat.NotaExame
                            End If

                            Dim ponderacaoDeExame = SecundarioService.GetPonderacaoExame(idAluno)
                            ' The last argument is True when the student's exam weighting is 25;
                            ' the CFD is taken from the CIF and dH.Exame.
                            Dim cfd = MatrizSecCH.CalculaCFDComExame(dH.CIF, dH.Exame, ponderacaoDeExame = 25)
                            ' The final grade is written only when it is above 9, so a failing
                            ' result leaves NotaFinal as it was for the later rules.
                            If cfd > 9 Then 'evitar que seja classificado como admitido a exame se já foi feito exame
                                dH.NotaFinal = cfd
                            End If
                        Else
                            If dH.CIF > 9 Then 'evitar que seja classificado como admitido a exame se já foi feito exame
                                dH.NotaFinal = dH.CIF
                            End If
                        End If
                    End If
                Else
                    ' New subject: the enrolment grade goes into the current year's field and the
                    ' other years stay empty; a numeric 12th-year grade is also passed as the
                    ' fifth argument, and the exam goes to the internal or external slot.
                    novaHab.Add(New DTODisciplinaDaHabilitacao(dMat.Disciplina, If(anoMatricula = Anos.Dez, dMat.Nota3P, ""), If(anoMatricula = Anos.Onze, dMat.Nota3P, ""), If(anoMatricula = Anos.Doze, dMat.Nota3P, ""), If(anoMatricula = Anos.Doze And IsNumeric(dMat.Nota3P), CInt(dMat.Nota3P), 0), "", If(dMat.NotaExameExterno, 0, dMat.NotaExame), If(dMat.NotaExameExterno, dMat.NotaExame, 0), False, False, dMat.ID_LMN))
                End If

            Next

            ' Empty year grades become "0", so later IsNumeric checks see them as numeric, while
            ' DisciplinaNegativa (which needs a grade above 0) does not count them.
            novaHab.ForEach(Sub(x)
                                x.Nota10 = If(x.Nota10 = "", "0", x.Nota10)
                            End Sub)
            novaHab.ForEach(Sub(x)
                                x.Nota11 = If(x.Nota11 = "", "0", x.Nota11)
                            End Sub)
            novaHab.ForEach(Sub(x)
                                x.Nota12 = If(x.Nota12 = "", "0", x.Nota12)
                            End Sub)

            Return novaHab
        End Function

        ''' <summary>
        ''' Leaves out complement rows, situation-8 rows and a fixed set of subjects, then counts
        ''' AdmitidoExame and failing codes among the rest.
        ''' </summary>
        Private Function CalculaTransicaoDeAno() As AverbFinalMatricula
            'com resolucao do Excel do DGE

            Dim disciplinasNaoParaAnaliseNaTransicaoDeAno = From x In disciplinasDaMatricula Where x.Complemento Or x.IDSituacao = 8 Select x.Disciplina
            ' The fixed exclusions rely on DTODisciplina equality for Union and Contains; subject
            ' 1006 is added with both type 7 and type 0.
            disciplinasNaoParaAnaliseNaTransicaoDeAno = disciplinasNaoParaAnaliseNaTransicaoDeAno.Union({New DTODisciplina(12, 0, 7)})
            disciplinasNaoParaAnaliseNaTransicaoDeAno = disciplinasNaoParaAnaliseNaTransicaoDeAno.Union({New DTODisciplina(11, 0, 3)})
            disciplinasNaoParaAnaliseNaTransicaoDeAno = disciplinasNaoParaAnaliseNaTransicaoDeAno.Union({New DTODisciplina(1006, 0, 7)})
            disciplinasNaoParaAnaliseNaTransicaoDeAno = disciplinasNaoParaAnaliseNaTransicaoDeAno.Union({New DTODisciplina(1006, 0, 0)})
            If anoMatricula <> Anos.Doze Then
                'disciplinas de complemento, nao contam para as negativas
                disciplinasNaoParaAnaliseNaTransicaoDeAno = disciplinasNaoParaAnaliseNaTransicaoDeAno.Union(From x In disciplinasDaMatricula Where x.Complemento Select x.Disciplina)
            End If
            ' The query runs lazily, when the Aggregate counts below evaluate it.
            Dim disciplinasParaAnaliseNaTransicaoDeAno = From x In _disciplinas Where Not disciplinasNaoParaAnaliseNaTransicaoDeAno.Contains(x.Disciplina)

            Dim contaAdmitidoExame = Aggregate x In disciplinasParaAnaliseNaTransicaoDeAno Where x.Averbamento = Averbamentos.AdmitidoExame Into Count()
            Dim contaNaoProgride = Aggregate x In disciplinasParaAnaliseNaTransicaoDeAno Where {Averbamentos.NaoAprovado, Averbamentos.NaoProgride}.Contains(x.Averbamento) Into Count()

            Dim matriz As MatrizSecCH = MatrizSecCH.CarregaMatrizDoCurso(278)
            ' The year result depends only on the enrolment year and the two counts.
            Return MatrizSecCH.CalculaAverbamentoMatricula(anoMatricula, contaAdmitidoExame, contaNaoProgride)

        End Function

        ''' <summary>
        ''' The subject is found by equality in the merged list, so the argument must come from that
        ''' list, as it does in GetAverbamento.
        ''' </summary>
        Private Function CalculaTransicaoDisciplina(disciplina As DTODisciplina) As Integer
            Dim dHabil As DTODisciplinaDaHabilitacao = _disciplinas.Find(Function(x) x.Disciplina = disciplina)
            Dim sujeita = dHabil.SujeitaExameObrigatorio11 OrElse dHabil.SujeitaExameObrigatorio12

            If ignoraExames Then
                Return CalcularAverbamentoSemExame(dHabil)
            Else
                ' Exam-aware rules run only for subjects flagged for a mandatory exam, and only
                ' when exams are not ignored.
                Return If(sujeita, CalcularAverbamentoComExame(dHabil), CalcularAverbamentoSemExame(dHabil))
            End If
        End Function

        ''' <summary>
        ''' An external exam above 9 or a final grade above 9 passes with 3. With no matrix it
        ''' returns 4 and, when the enrolment year is not weighted, 6. Before the last weighted year
        ''' the exam-free rules decide. Example: weighted years {11,12} with enrolment 11 goes
        ''' exam-free.
        ''' </summary>
        Private Function CalcularAverbamentoComExame(dHabil As DTODisciplinaDaHabilitacao) As Integer
            'se a disciplina estiver sujeita a exame obrigatorio (aquelas alteradas em 2015/16) e o aluno já tiver feito exame mas ficou sem a nota de exame no sistema, fazer a contra prova com as notas normais
            If dHabil.ExameExterno > 9 Then
                dHabil.NotaFinal = dHabil.ExameExterno
                Return 3
            End If

            If IsNumeric(dHabil.NotaFinal) Then
                If CDbl(dHabil.NotaFinal) > 9 Then Return 3
            End If
            Dim matrizOrm = InovarDal.DataAcessFactorys.HabSecundarioDistribuicaoFactory.GetByIdHabilitacaoSecundarioNotas(dHabil.Id)

            If matrizOrm Is Nothing Then
                dHabil.NotaFinal = ""
                Return 4
            End If

            Dim anosComPeso = matrizOrm.GetListaIdAno()

            If Not anosComPeso.Contains(anoMatricula) Then Return 6

            Dim numAnosComPeso = anosComPeso.Count
            If anoMatricula <> anosComPeso.Max Then
                'contra prova com as notas normais
                Return CalcularAverbamentoSemExame(dHabil)
            End If

            'tem que fazer exame:
            'verificar se não tinha direito e já era negativo sem necessidade de fazer exame
            '(idonea sem necessidade de ponderar com exame)
            Dim antesDoExame = CalcularAverbamentoSemExame(dHabil)
            ' In the last weighted year an exam-free failure of 4 stands without looking at the
            ' exam.
            If antesDoExame = 4 Then
                dHabil.NotaFinal = ""
                Return 4
            End If

            'não fez exame, faltou no exame
            If dHabil.Exame = 0 Then
                dHabil.NotaFinal = ""
                ' No exam grade returns 5 and clears the final grade.
                Return 5
            End If
            ' The CIF is recomputed over the weighted years and overwrites the one stored during
            ' the merge; the CFD then decides 3 (above 9) or 4.
            Dim cifm = MatrizSecCH.CalculaCIFDaDisciplina(dHabil.Nota10, dHabil.Nota11, dHabil.Nota12, 0, numAnosComPeso)
            Dim ponderacaoDeExame = SecundarioService.GetPonderacaoExame(myIdAluno)

            Dim cfd = MatrizSecCH.CalculaCFDComExame(cifm, dHabil.Exame, ponderacaoDeExame = 25)
            dHabil.CIF = cifm
            dHabil.NotaFinal = cfd
            If cfd > 9 Then Return 3
            Return 4

        End Function

        ''' <summary>
        ''' Returns 3 for a pass, 4 for a fail, 6 when the year has no weight, and 1 or 2 for years
        ''' before the last weighted one.
        ''' </summary>
        Private Function CalcularAverbamentoSemExame(dHabil As DTODisciplinaDaHabilitacao) As Integer
            'averbamento apenas se basea em dados disponiveis para as matriculas ate aquele ano , nota do 10, 11 e 12 ano, notas de exame em anos anteriores
            '--logo nao contabilizar nota de exame que ainda nao decorreu
            If dHabil.ExameExterno > 9 Then
                Return 3
            End If

            If IsNumeric(dHabil.NotaFinal) Then
                If CDbl(dHabil.NotaFinal) > 9 Then Return 3
            ElseIf Not IsNumeric(dHabil.NotaFinal) Then
                ' Text final grades "E" and "E)" count as a pass.
                If {"E", "E)"}.Contains(dHabil.NotaFinal) Then
                    Return 3
                End If
            End If
            Dim matrizOrm = InovarDal.DataAcessFactorys.HabSecundarioDistribuicaoFactory.GetByIdHabilitacaoSecundarioNotas(dHabil.Id)

            If matrizOrm Is Nothing Then
                Return 4
            End If

            Dim anosComPeso = matrizOrm.GetListaIdAno()

            If Not anosComPeso.Contains(anoMatricula) Then Return 6

            ' True when the enrolment year is the last weighted year of the subject.
            Dim disciplinaSujeitaExameObrigatorio As Boolean = anosComPeso.Max = anoMatricula

            'tem duas negativas seguidas
            If TemDuasNegativasSeguidas(dHabil) Then
                ' Negatives in both 10th and 11th give 4 in the last weighted year and 2
                ' otherwise.
                Return If(disciplinaSujeitaExameObrigatorio, 4, 2)
            End If

            Dim numAnosComPeso = anosComPeso.Count
            Dim negativaAceitavel = 10
            If numeroNegativas <= 2 Then
                negativaAceitavel = 8
            End If

            ' The Anos indexer returns the grade of the enrolment year.
            Dim notaNaMatricula As String = dHabil(anoMatricula)

            If Not IsNumeric(notaNaMatricula) Then
                ' A non-numeric year grade gives 3 in the last weighted year and 1 otherwise.
                Return If(disciplinaSujeitaExameObrigatorio, 3, 1)
            End If

            Dim notaNaMatriculaI As Integer = CInt(notaNaMatricula)

            ' Settings are read for school key 1; CalcularCIFRM chooses between a CIF over the
            ' available years and the current year's grade alone.
            Dim config = New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)
            'Se é RM
            If dHabil.Disciplina.ID = 12 Then
                If config.CalcularCIFRM Then
                    ' Counts years with a numeric nonzero grade. Example: "12", "0", "11" gives 2,
                    ' so the CIF uses two years.
                    Dim numDadosRM As Integer = 0
                    If IsNumeric(dHabil.Nota10) AndAlso dHabil.Nota10 <> "0" Then
                        numDadosRM += 1
                    End If
                    If IsNumeric(dHabil.Nota11) AndAlso dHabil.Nota11 <> "0" Then
                        numDadosRM += 1
                    End If
                    If IsNumeric(dHabil.Nota12) AndAlso dHabil.Nota12 <> "0" Then
                        numDadosRM += 1
                    End If

                    Dim cifm = MatrizSecCH.CalculaCIFDaDisciplina(dHabil.Nota10, dHabil.Nota11, dHabil.Nota12, 0, numDadosRM)

                    If cifm > 9 Then
                        dHabil.CIF = cifm
                        dHabil.NotaFinal = cifm
                        Return 3
                    End If
                    Return 4
                Else
                    If notaNaMatriculaI > 9 Then
                        dHabil.CIF = notaNaMatriculaI
                        dHabil.NotaFinal = notaNaMatriculaI
                        Return 3
                    Else
                        Return 4
                    End If
                End If
            Else
                If Not disciplinaSujeitaExameObrigatorio Then
                    ' Before the last weighted year. Example: 3 negatives and a grade of 9 gives 2
                    ' (9 < 10), while 2 negatives give 1 (9 >= 8).
                    Return If(notaNaMatriculaI >= negativaAceitavel, 1, 2)
                Else
                    ' In the last weighted year a grade under 8 fails at once; otherwise the CIF
                    ' over the weighted years decides, and a failing single-year CIF is stored as
                    ' 0.
                    If notaNaMatriculaI < 8 Then Return 4
                    Dim cifm = MatrizSecCH.CalculaCIFDaDisciplina(dHabil.Nota10, dHabil.Nota11, dHabil.Nota12, 0, numAnosComPeso)
                    dHabil.CIF = cifm
                    If numAnosComPeso = 1 AndAlso cifm < 10 Then dHabil.CIF = 0
                    dHabil.NotaFinal = If(cifm > 9, CStr(cifm), "0")
                    If cifm > 9 Then Return 3

                    Return 4
                End If
            End If
        End Function

        ''' <summary>
        ''' True only when both the 10th and the 11th year grades are negative.
        ''' </summary>
        Private Shared Function TemDuasNegativasSeguidas(dHabil As DTODisciplinaDaHabilitacao) As Boolean
            Dim nota_2_P_none_1 = DisciplinaNegativa(dHabil.Nota10)

            Dim nota_3_P_none_2 = DisciplinaNegativa(dHabil.Nota11)

            Dim nota_3_P_or_2_P_none_3 = DisciplinaNegativa(dHabil.Nota12)

            Return nota_2_P_none_1 And nota_3_P_none_2
        End Function

        Private Shared Function DisciplinaNegativa(nota As String) As Boolean
            ' A grade counts as negative only when it is numeric and strictly between 0 and 10, so
            ' "0", which marks a missing year, is not counted.
            Return IsNumeric(nota) AndAlso nota < 10 AndAlso nota > 0
        End Function

        ''' <summary>
        ''' Counts current-year negatives among subjects other than 12 whose matrix weights the
        ''' enrolment year, in three groups split by CIF range (0, 1–9, 10–20), so no subject is
        ''' counted twice.
        ''' </summary>
        Private Function ContaNumeroNegativas() As Integer

            Dim matrizes As New Dictionary(Of Integer, InovarDal.IdentOrmModel.HabSecundarioDistribuicacao)
            ' One matrix lookup per subject Id; subjects sharing an Id share the entry.
            _disciplinas.ForEach(Sub(x)
                                     matrizes(x.Id) = InovarDal.DataAcessFactorys.HabSecundarioDistribuicaoFactory.GetByIdHabilitacaoSecundarioNotas(x.Id)
                                 End Sub)

            Dim qBasica_or_ED_MORAL_ApoioEstudo = From dh In _disciplinas
                                                  Where dh.Disciplina.ID <> 12
                                                  Where matrizes.ContainsKey(dh.Id) AndAlso matrizes(dh.Id) IsNot Nothing AndAlso matrizes(dh.Id).GetListaIdAno.Contains(anoMatricula)
                                                  Where IsNumeric(dh(anoMatricula))
                                                  Where dh.CIF = 0
                                                  Where New GLOBAL_.UtilService().CDouble(dh.NotaFinal) = 0
                                                  Where CInt(dh(anoMatricula)) < 10

            ' Subjects with a failing CIF of 1–9 and no final grade.
            Dim somaComplemento_OA_AV = From dh In _disciplinas
                                        Where dh.Disciplina.ID <> 12
                                        Where matrizes.ContainsKey(dh.Id) AndAlso matrizes(dh.Id) IsNot Nothing AndAlso matrizes(dh.Id).GetListaIdAno.Contains(anoMatricula)
                                        Where New GLOBAL_.UtilService().CDouble(dh.NotaFinal) = 0
                                        Where dh.CIF.Between(1, 9)

            ' Exam subjects with a passing CIF and an exam taken but no final grade yet.
            Dim aprovadoComProva = From dh In _disciplinas
                                   Where dh.Disciplina.ID <> 12
                                   Where matrizes.ContainsKey(dh.Id) AndAlso matrizes(dh.Id) IsNot Nothing AndAlso matrizes(dh.Id).GetListaIdAno.Contains(anoMatricula)
                                   Where dh.SujeitaExameObrigatorio11 Or dh.SujeitaExameObrigatorio12
                                   Where dh.CIF.Between(10, 20)
                                   Where New GLOBAL_.UtilService().CDouble(dh.NotaFinal) = 0
                                   Where dh.Exame <> 0

            Return qBasica_or_ED_MORAL_ApoioEstudo.Count + somaComplemento_OA_AV.Count + aprovadoComProva.Count
        End Function


        ''' <summary>
        ''' Collects subjects of nonzero type that have a matrix and are failing, or pass with a
        ''' final grade under 10, or have no numeric final grade (other than "E"/"E)") and a year
        ''' grade under 10. With at least one AdmitidoExame and three or more subjects across both
        ''' groups, the collected ones are lowered. Example: 2 collected and 1 admitted makes 3, so
        ''' the rule applies.
        ''' </summary>
        Private Sub AplicaSituacaoPendente()
            '3 negativas + Uma com exame = admitido ao exame

            Dim disciplinasAdmit As New List(Of DTODisciplinaDaHabilitacao)

            For Each dh In _disciplinas
                If dh.Disciplina.IDTipo = 0 Then

                Else

                    Dim matriz = InovarDal.DataAcessFactorys.HabSecundarioDistribuicaoFactory.GetByIdHabilitacaoSecundarioNotas(dh.Id)

                    ' Subjects with no matrix are skipped here, so each one collected has a matrix
                    ' when it is looked up again below.
                    If matriz Is Nothing Then Continue For 'ou seja a disciplina nao existe para aquela matricula

                    If MilaLia.Core.Extensions.Collections.Lists.IsIn(dh.Averbamento, Averbamentos.NaoAprovado, Averbamentos.NaoProgride) Then
                        disciplinasAdmit.Add(dh)
                    End If
                    If MilaLia.Core.Extensions.Collections.Lists.IsIn(dh.Averbamento, Averbamentos.Progride, Averbamentos.Aprovado) Then
                        If IsNumeric(dh.NotaFinal) Then
                            If CInt(dh.NotaFinal) < 10 Then
                                disciplinasAdmit.Add(dh)
                            End If
                        Else
                            If MilaLia.Core.Extensions.Collections.Lists.IsIn(dh.NotaFinal, "E", "E)") Then

                            ElseIf IsNumeric(dh(anoMatricula)) Then
                                If CInt(dh(anoMatricula)) < 10 Then
                                    disciplinasAdmit.Add(dh)
                                End If

                            End If
                        End If
                    End If

                End If
            Next
            Dim disciplinaComExame = From x In _disciplinas Where MilaLia.Core.Extensions.Collections.Lists.IsIn(x.Averbamento, Averbamentos.AdmitidoExame)

            If disciplinaComExame.Count = 0 Then Exit Sub

            If disciplinasAdmit.Count + disciplinaComExame.Count < 3 Then Exit Sub

            For Each dh In disciplinasAdmit
                Dim matriz = InovarDal.DataAcessFactorys.HabSecundarioDistribuicaoFactory.GetByIdHabilitacaoSecundarioNotas(dh.Id)

                Dim maxAno = matriz.GetListaIdAno().Max = anoMatricula

                ' A collected subject becomes NaoProgride in its last weighted year and
                ' AdmitidoExame otherwise.
                dh.Averbamento = If(maxAno, Averbamentos.NaoProgride, Averbamentos.AdmitidoExame)
            Next

        End Sub


    End Class

End Namespace
