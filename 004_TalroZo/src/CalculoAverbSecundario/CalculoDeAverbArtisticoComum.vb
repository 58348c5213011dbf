' Computes the end-of-year result for an enrolment under the artistic matrix. FillContext loads
' the course matrix, merges the enrolment grades into the habilitation list and counts negatives.
' GetAverbamento then writes a per-subject result into each merged entry and derives the enrolment
' result from those entries. FillContext must run first, because GetAverbamento reads the matrix,
' the merged list and the negative count that FillContext sets. The negative count decides whether
' a year grade of 8 or 9 still passes, and the per-subject results feed the exam and negative
' counts that MatrizSecArtisticoComum.CalculaAverbamentoMatricula turns into the final value.
Imports TalroZo.EnsinoSecundario

Namespace CalculoAverbSecundario
Public Class CalculoDeAverbArtisticoComum
    Private anoMatricula As Anos
    Private matriz As MatrizSecArtisticoComum

    ''' <summary>
    ''' Set by FillContext from ContaNumeroNegativas; CalcularAverbamentoSemExame compares it with 2
    ''' to choose the pass threshold.
    ''' </summary>
    Private numeroNegativas As Integer

    Private disciplinasDaMatricula As List(Of DTODisciplinasDaMatricula)
    ''' <summary>
    ''' Merged list built by FillContext; it is empty when no matrix was found for the course.
    ''' </summary>
    Private _disciplinas As List(Of DTODisciplinaDaHabilitacao)

    Public ReadOnly Property disciplinas As List(Of DTODisciplinaDaHabilitacao)
        Get
            Return _disciplinas
        End Get
    End Property

    ''' <summary>
    ''' Devolve a nota de averbamento Final
    ''' e fica o campo Averbamento das disciplinas preenchidas
    ''' </summary>
    ''' <returns></returns>
    Public Function GetAverbamento() As AverbFinalMatricula
        ' Without a matrix FillContext leaves the list empty, so the enrolment is reported as
        ' NaoTransita without evaluating any subject.
        If matriz Is Nothing Then
            Return AverbFinalMatricula.NaoTransita
        End If
        Dim disciplinasAverb As String = ""
        For Each d As DTODisciplinaDaHabilitacao In _disciplinas
            ' Each subject's result is written into its own entry before the year calculation,
            ' which counts entries by Averbamento.
            d.Averbamento = CalculaTransicaoDisciplina(d.Disciplina)
            disciplinasAverb += d.ToString & vbCrLf
        Next
        Return CalculaTransicaoDeAno()
    End Function

    Public Function HabilToString() As String
        Dim Str As String = ""
        For Each d As DTODisciplinaDaHabilitacao In _disciplinas
            Str += d.ToString & vbCrLf
        Next
        Return Str

    End Function

    ''' <summary>
    ''' Must be called before GetAverbamento or HabilToString; calling it again replaces the
    ''' enrolment, year, matrix, merged list and negative count.
    ''' </summary>
    Public Sub FillContext(idAno As Anos, codigoInternoCurso As Integer, disciplinasMatricula As List(Of DTODisciplinasDaMatricula),
                           habilitacoes As List(Of DTODisciplinaDaHabilitacao))
        Me.disciplinasDaMatricula = disciplinasMatricula
        anoMatricula = idAno
        matriz = MatrizSecArtisticoComum.CarregaMatrizDoCurso(codigoInternoCurso)

        If matriz Is Nothing Then
            _disciplinas = New List(Of DTODisciplinaDaHabilitacao)
        Else
            matriz.AdicionaOfertaEscolaCurso(Me.disciplinasDaMatricula)
            matriz.AdicionaOfertaEscolaCurso(habilitacoes)
            Me._disciplinas = FundeHabilitacoesComMatricula(habilitacoes)
            ' Counted after the merge, so the current year's grade just copied from the enrolment
            ' is the one judged.
            Me.numeroNegativas = ContaNumeroNegativas()

        End If
    End Sub

    Private Function CalculaTransicaoDeAno() As AverbFinalMatricula
        ' Builds the set of subjects left out of the counts: those flagged Complemento, those with
        ' situation 8, two fixed DTODisciplina values, and, outside the twelfth year, enrolment
        ' subjects the matrix does not offer for this year. Union drops duplicates by
        ' DTODisciplina equality.
        Dim disciplinasSemMatriz As IEnumerable(Of DTODisciplina) = disciplinasDaMatricula.Where(Function(x) x.Complemento).Select(Function(x) x.Disciplina)

        disciplinasSemMatriz = disciplinasSemMatriz.Union(
                disciplinasDaMatricula.Where(Function(x) x.IDSituacao = 8).Select(Function(x) x.Disciplina)
            )
        ' As disciplinas realizadas em EFA C.S. estão no tipo integração
        ' o modulo Complemento  é optativo


        disciplinasSemMatriz = disciplinasSemMatriz.Union({New DTODisciplina(1006, 0, 27)}) ' Disciplina tutoria
        disciplinasSemMatriz = disciplinasSemMatriz.Union({New DTODisciplina(1006, 0, 0)})
        ' Critério nacional: Estágio Integração Européia- ignorar caso não exista apenas no Décimo.

        If Not anoMatricula = Anos.Doze Then
            ' In the twelfth year, subjects not offered by the matrix still count.
            disciplinasSemMatriz = disciplinasSemMatriz.Union _
                    (disciplinasDaMatricula.Where _
                         (Function(x) Not matriz.DisciplinaOferecida(x.Disciplina, anoMatricula)).Select(Function(x) x.Disciplina))
        End If

        ' Example: three merged entries marked AdmitidoExame, NaoAprovado and NaoProgride, none
        ' excluded, give 1 exam and 2 negatives.
        Dim disciplinasOnde = _disciplinas.Where(Function(x) disciplinasSemMatriz.Contains(x.Disciplina) = False)
        Dim numeroExames = disciplinasOnde.Where(Function(x) x.Averbamento = Averbamentos.AdmitidoExame).Count
        Dim numeroNegativas = disciplinasOnde.Where(Function(x) {Averbamentos.NaoAprovado, Averbamentos.NaoProgride _
                                                        }.Contains(x.Averbamento)).Count

        Return MatrizSecArtisticoComum.CalculaAverbamentoMatricula(anoMatricula, numeroExames, numeroNegativas)
    End Function


    ''' <summary>
    ''' Looks the subject up again in the merged list; the first entry with an equal Disciplina is
    ''' used.
    ''' </summary>
    Private Function CalculaTransicaoDisciplina(ByVal disciplina As DTODisciplina) As Integer
        Dim dHabil As DTODisciplinaDaHabilitacao = _disciplinas.Find(Function(x) x.Disciplina = disciplina)

        Return CalcularAverbamentoSemExame(dHabil)
    End Function

    ''' <summary>
    ''' Checks run in order and the first match wins: an external exam above 9, a numeric final
    ''' grade above 9, or a final grade "E" or "E)" pass. Two consecutive negatives block progress.
    ''' Otherwise the enrolment-year grade is compared with 8 when the negative count is at most 2,
    ''' or with 10 when it is higher. Example: with 3 negatives a year grade of 9 gives NaoAprovado,
    ''' while with 2 negatives the same 9 passes.
    ''' </summary>
    Private Function CalcularAverbamentoSemExame(ByVal dHabil As DTODisciplinaDaHabilitacao) As Integer
        If dHabil.ExameExterno > 9 Then
            Return Averbamentos.Transferido
        End If

        ' mudar quando surgir excepções
        If IsNumeric(dHabil.NotaFinal) AndAlso CDbl(dHabil.NotaFinal) > 9 Then
            Return Averbamentos.Transferido
        End If
        If Not IsNumeric(dHabil.NotaFinal) AndAlso {"E", "E)"}.Contains(dHabil.NotaFinal) Then
            Return Averbamentos.Transferido
        End If

        If TemDuasNegativasSeguidas(dHabil) Then
            Return Averbamentos.NaoProgride
        End If

        Dim aproveitaMenos As Integer = 10

        If Not numeroNegativas > 2 Then
            aproveitaMenos = 8
        End If

        ' Reads the grade for the enrolment year through the entry's Anos-indexed default
        ' property; a non-numeric value passes.
        Dim anoFinal As String = dHabil(anoMatricula)

        If Not IsNumeric(anoFinal) Then
            Return Averbamentos.Transferido
        Else
            Dim notaAnoFinal As Integer = CInt(anoFinal)
            If notaAnoFinal >= aproveitaMenos Then
                Return Averbamentos.Transferido
            Else
                Return Averbamentos.NaoAprovado
            End If
        End If

    End Function

    ''' <summary>
    ''' Example: grades 8, 15, 7 give False, because the 10th and 12th years being negative alone
    ''' does not count.
    ''' </summary>
    Private Shared Function TemDuasNegativasSeguidas(ByVal dHabil As DTODisciplinaDaHabilitacao) As Boolean
        Dim v10 As Boolean = DisciplinaNegativa(dHabil.Nota10)
        Dim v11 As Boolean = DisciplinaNegativa(dHabil.Nota11)
        Dim v12 As Boolean = DisciplinaNegativa(dHabil.Nota12)

        Return (v10 And v11) Or (v11 And v12)
    End Function

    ''' <summary>
    ''' Only a numeric value strictly between 0 and 10 is negative, so the "0" fill-in never counts
    ''' here.
    ''' </summary>
    Private Shared Function DisciplinaNegativa(ByVal nota As String) As Boolean
        Return IsNumeric(nota) _
               AndAlso CDbl(nota) < 10 _
               AndAlso CDbl(nota) > 0
    End Function


    ''' <summary>
    ''' Each enrolment subject found in the cloned list with situation 1 or 8 gets the
    ''' enrolment-year grade from Nota3P and its IDLMN. For subjects with a mandatory 11th or
    ''' 12th-year exam, the exam grade goes to ExameExterno or Exame according to NotaExameExterno.
    ''' Subjects not found are appended with only the current year's grade.
    ''' </summary>
    Private Function FundeHabilitacoesComMatricula(ByVal disciplinasHabil As List(Of DTODisciplinaDaHabilitacao)) _
            As List(Of DTODisciplinaDaHabilitacao)

        Dim disciplinas = Clone(disciplinasHabil)
        For Each dm As DTODisciplinasDaMatricula In disciplinasDaMatricula
            Dim dh = disciplinas.Find(Function(x) x.Disciplina = dm.Disciplina)
            If Not dh Is Nothing Then
                If New Integer() {1, 8}.Contains(dm.IDSituacao) Then '   veio a calhar
                    Select Case anoMatricula
                        Case Anos.Dez
                            dh.Nota10 = dm.Nota3P
                        Case Anos.Onze
                            dh.Nota11 = dm.Nota3P
                        Case Anos.Doze
                            dh.Nota12 = dm.Nota3P
                    End Select
                    dh.IDLMN = dm.ID_LMN
                    If dh.SujeitaExameObrigatorio11 Or dh.SujeitaExameObrigatorio12 Then
                        If dm.NotaExameExterno Then
                            dh.ExameExterno = dm.NotaExame
                        Else
                            dh.Exame = dm.NotaExame
                        End If

                    End If

                End If
            Else
                '  Disciplinhas sem avaliação como "Vestigio" é que não ficam para a habilitação.
                '  Estas disciplinas são da matricula com o MacauService.AnosFuturoEstudoExterior
                Dim notaExame = 0
                ' NotaExame lands in nota when the exam is external and in notaExame otherwise;
                ' the other one stays 0.
                Dim nota = 0
                If dm.NotaExameExterno Then
                    nota = dm.NotaExame
                Else
                    notaExame = dm.NotaExame

                End If
                disciplinas.Add(New DTODisciplinaDaHabilitacao(dm.Disciplina,
                                                               If(anoMatricula = Anos.Dez, dm.Nota3P, ""),
                                                               If(anoMatricula = Anos.Onze, dm.Nota3P, ""),
                                                               If(anoMatricula = Anos.Doze, dm.Nota3P, ""), 0, "0",
                                                               notaExame, nota, False, False, dm.ID_LMN))

            End If

        Next
        ' Empty year grades become "0" so later numeric checks read them as zero.
        disciplinas.ForEach(Sub(x) x.Nota10 = If(x.Nota10 = "", "0", x.Nota10))
        disciplinas.ForEach(Sub(x) x.Nota11 = If(x.Nota11 = "", "0", x.Nota11))
        disciplinas.ForEach(Sub(x) x.Nota12 = If(x.Nota12 = "", "0", x.Nota12))

        Return disciplinas
    End Function

    Private Function ContaNumeroNegativas() As Integer
        ' Because of the "0" fill-in, an offered subject with no grade for the year counts as a
        ' negative with grade 0.
        Dim dls = From dh In _disciplinas
                  Where matriz.DisciplinaOferecida(dh.Disciplina, anoMatricula)
                  Where IsNumeric(dh(anoMatricula))
                  Where CInt(dh(anoMatricula)) < 10

        'numero de disciplinas com negativa nao pode diferir da matriz, por causa de DAC.
        Return dls.Count
    End Function


End Class
End Namespace
