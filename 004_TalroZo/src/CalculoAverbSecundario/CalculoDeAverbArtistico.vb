' Decides a student's year-end outcome in an artistic secondary course. It merges earlier
' habilitation grades with the current enrolment, judges each discipline, then counts outcomes for
' the whole year. FillContext must run first: it loads the course matrix, builds the merged list
' in _disciplinas and counts negatives, and GetAverbamento later reads all of these.
' GetAverbamento writes an Averbamento onto each merged entry through CalcularAverbamentoSemExame.
' It then passes the counts of exam-admitted and failing disciplines to
' MatrizSecArtistico.CalculaAverbamentoMatricula. When the course has no matrix, the list stays
' empty and the result is NaoTransita.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Numbers

Namespace CalculoAverbSecundario
Public Class CalculoDeAverbArtistico

    Private anoMatricula As Anos
    ''' <summary>
    ''' Nothing when the course has no matrix, in which case GetAverbamento returns NaoTransita
    ''' without judging any discipline.
    ''' </summary>
    Private matriz As MatrizSecArtistico
    ''' <summary>
    ''' Set in FillContext after the merge. A count above 2 raises the minimum grade for
    ''' non-terminal disciplines from 8 to 10.
    ''' </summary>
    Private numeroNegativas As Integer
    Private disciplinasDaMatricula As List(Of DTODisciplinasDaMatricula)
    ''' <summary>
    ''' True only for the course codes listed in FillContext. It enables the extra
    ''' terminal-discipline check at the start of CalcularAverbamentoSemExame.
    ''' </summary>
    Private validaNotasInferiores10 As Boolean

    Private _disciplinas As List(Of DTODisciplinaDaHabilitacao)

    ''' <summary>
    ''' Returns the merged list itself, so averbamentos written by GetAverbamento are visible
    ''' through it. The list is empty when the course has no matrix.
    ''' </summary>
    ReadOnly Property disciplinas As List(Of DTODisciplinaDaHabilitacao)
        Get
            Return _disciplinas
        End Get
    End Property

    ''' <summary>
    ''' Retorna um enum com o resultado do averbamento calculado.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAverbamento() As AverbFinalMatricula

        If matriz Is Nothing Then Return AverbFinalMatricula.NaoTransita

        Dim resultado As String = ""
        ' Every entry's Averbamento must be set here before CalculaTransicaoDeAno counts them.
        For Each dispHabil As DTODisciplinaDaHabilitacao In _disciplinas
            dispHabil.Averbamento = CalculaTransicaoDisciplina(dispHabil.Disciplina)
            resultado = resultado & dispHabil.ToString & vbCrLf
        Next
        Return CalculaTransicaoDeAno()

    End Function

    Public Function HabilToString() As String

        Dim resultado As String = ""
        For Each dispHabil As DTODisciplinaDaHabilitacao In _disciplinas
            resultado = resultado & dispHabil.ToString & vbCrLf
        Next
        Return resultado

    End Function

    ''' <summary>
    ''' Offers are added to the matrix before merging, and negatives are counted on the merged list.
    ''' The count therefore includes grades copied in from the enrolment.
    ''' </summary>
    Public Sub FillContext(idAno As Anos, codigoInternoCurso As Integer, disciplinasMatricula As List(Of DTODisciplinasDaMatricula), habilitacoes As List(Of DTODisciplinaDaHabilitacao), idAluno As Integer)

        validaNotasInferiores10 = codigoInternoCurso.IsIn(643, 644, 645, 646, 344, 345, 346, 347)

        disciplinasDaMatricula = disciplinasMatricula
        anoMatricula = idAno

        matriz = MatrizSecArtistico.CarregaMatrizDoCurso(codigoInternoCurso)

        If matriz Is Nothing Then
            _disciplinas = New List(Of DTODisciplinaDaHabilitacao)
            Exit Sub
        End If

        matriz.AdicionaOfertaEscolaCurso(habilitacoes, idAluno)
        matriz.AdicionaOfertaEscolaCurso(disciplinasDaMatricula)

        _disciplinas = FundeHabilitacoesComMatricula(habilitacoes)

        numeroNegativas = ContaNumeroNegativas()

    End Sub

    Private Function CalculaTransicaoDeAno() As AverbFinalMatricula

        ' Disciplines in this set are left out of the year counts: complementary ones, those with
        ' situation 8, four fixed disciplines and, below year twelve, those the matrix does not
        ' offer in this year. Membership relies on DTODisciplina equality.
        Dim codigosAdmitidosSemExame = (From x In disciplinasDaMatricula
                                        Where x.Complemento Or x.IDSituacao = 8
                                        Select x.Disciplina)

        codigosAdmitidosSemExame = codigosAdmitidosSemExame.Union({New DTODisciplina(12, 0, 27)}).Union({New DTODisciplina(11, 0, 3)}).Union({New DTODisciplina(1006, 0, 27)}).Union({New DTODisciplina(1006, 0, 0)})

        ' INTERVENÇÃO ( Matricula já não é oferecida mas está como transita para 11 ou 12 ano? )
        If anoMatricula <> Anos.Doze Then
            codigosAdmitidosSemExame = codigosAdmitidosSemExame.Union(From x In disciplinasDaMatricula
                                                                      Where matriz.DisciplinaOferecida(x.Disciplina, anoMatricula) = False
                                                                      Select x.Disciplina)
        End If

        ' Deferred query, evaluated again by each count below.
        Dim numDiscSemExame = (From x In _disciplinas
                               Where Not codigosAdmitidosSemExame.Contains(x.Disciplina))

        Dim admitidoExame = (From x In numDiscSemExame
                             Where x.Averbamento = Averbamentos.AdmitidoExame).Count


        Dim naoTransita = (From x In numDiscSemExame
                           Where {Averbamentos.NaoAprovado, Averbamentos.NaoProgride}.Contains(x.Averbamento)).Count

        Return MatrizSecArtistico.CalculaAverbamentoMatricula(anoMatricula, admitidoExame, naoTransita)

    End Function

    Private Function CalculaTransicaoDisciplina(disciplina As DTODisciplina) As Averbamentos

        Dim dispHabil = _disciplinas.Find(Function(x) x.Disciplina = disciplina)
        Return CalcularAverbamentoSemExame(dispHabil)

    End Function

    ''' <summary>
    ''' Non-numeric text gives False, and zero counts as passing because the merge writes "0" for
    ''' years with no grade. Example: "12" gives True, "9" gives False, "0" gives True.
    ''' </summary>
    Private Function TemNotaSuperior9(notaStr As String) As Boolean

        If IsNumeric(notaStr) = False Then Return False
        Dim nota As Double = CDbl(notaStr)
        If nota = 0 Then Return True
        Return nota > 9

    End Function


    ''' <summary>
    ''' Rules are tried in order and the first match wins. The early rules return before any CIF is
    ''' computed, so a final grade already above 9 is never recalculated.
    ''' </summary>
    Private Function CalcularAverbamentoSemExame(dHabil As DTODisciplinaDaHabilitacao) As Averbamentos

        ' For the listed courses, a terminal discipline of these types needs grades above 9 in
        ' tenth and eleventh and in twelfth. For example, Nota10 "12" with Nota11 "8" fails and
        ' clears CIF and NotaFinal.
        If matriz.DisciplinaTerminal(dHabil.Disciplina, anoMatricula) AndAlso
            dHabil.Disciplina.IDTipo.IsIn(23, 24, 25, 26) AndAlso
            validaNotasInferiores10 Then
            If (Not (TemNotaSuperior9(dHabil.Nota10) AndAlso TemNotaSuperior9(dHabil.Nota11))) OrElse (Not TemNotaSuperior9(dHabil.Nota12)) Then
                dHabil.CIF = 0
                dHabil.NotaFinal = ""
                Return Averbamentos.NaoProgride
            End If
        End If

        'Nota de exame > 9  => "Transita"
        If dHabil.ExameExterno > 9 Then Return Averbamentos.Transita

        ' #inovar-3512 Quando a nota já é uma final, IF garante que nao calculamos CIF
        If IsNumeric(dHabil.NotaFinal) AndAlso CDbl(dHabil.NotaFinal) > 9 Then
            Return Averbamentos.Transita
        ElseIf Not IsNumeric(dHabil.NotaFinal) AndAlso {"E", "E)"}.Contains(dHabil.NotaFinal) Then
            Return Averbamentos.Transita
        End If

        ' Two consecutive negative years (10 and 11, or 11 and 12) fail the discipline outright,
        ' and a terminal one cannot progress.
        If TemDuasNegativasSeguidas(dHabil) Then Return If(matriz.DisciplinaTerminal(dHabil.Disciplina, anoMatricula), Averbamentos.NaoProgride, Averbamentos.NaoAprovado)

        ' Example: with 3 negatives the minimum is 10, so a non-terminal 9 is NaoAprovado. With 2
        ' negatives the minimum is 8, so the same 9 is AdmitidoExame.
        Dim notMinima As Integer = 10
        If Not numeroNegativas > 2 Then notMinima = 8

        Dim notaAverb As String = dHabil(anoMatricula)

        Dim nota As Integer

        ' A year without a numeric grade is not treated as a failure.
        If IsNumeric(notaAverb) = False Then Return If(matriz.DisciplinaTerminal(dHabil.Disciplina, anoMatricula), Averbamentos.Transita, Averbamentos.AdmitidoExame)

        nota = CInt(notaAverb)

        If Not matriz.DisciplinaTerminal(dHabil.Disciplina, anoMatricula) Then Return If(nota >= notMinima, Averbamentos.AdmitidoExame, Averbamentos.NaoAprovado)

        ' A terminal discipline below 8 fails before any CIF is computed. From 8 up, the CIF over
        ' all the discipline's years decides.
        If nota < 8 Then Return Averbamentos.NaoProgride

        ' Não Avaliada irá ter que ter em conta a logica do Exame
        Dim numAnosDisc As Integer = matriz.DaListaAnosDisciplina(dHabil.Disciplina).Count
        Dim cifm As Double = MatrizSecCH.CalculaCIFDaDisciplina(dHabil.Nota10, dHabil.Nota11, dHabil.Nota12, 0, numAnosDisc)

        ' CInt rounds to the nearest integer, with halves going to even, so a CIF of 9.5 is stored
        ' as 10. The Transita check below uses the unrounded value.
        dHabil.CIF = CInt(cifm)
        dHabil.NotaFinal = cifm

        If cifm > 9 Then Return Averbamentos.Transita

        Return Averbamentos.NaoProgride

    End Function

    Private Shared Function TemDuasNegativasSeguidas(ByVal dHabil As DTODisciplinaDaHabilitacao) As Boolean
        Dim notaNeg10 = DisciplinaNegativa(dHabil.Nota10)
        Dim notaNeg11 = DisciplinaNegativa(dHabil.Nota11)
        Dim notaNeg12 = DisciplinaNegativa(dHabil.Nota12)
        ' Example: grades 8, 9, 14 give True, while 8, 0, 7 give False because 0 is not negative.
        Return (notaNeg10 And notaNeg11) Or (notaNeg11 And notaNeg12)
    End Function
    Private Shared Function DisciplinaNegativa(nota As String) As Boolean
        ' Negative means strictly between 0 and 10. Neither 0 nor non-numeric text counts as
        ' negative.
        Return IsNumeric(nota) AndAlso CDbl(nota) < 10 AndAlso CDbl(nota) > 0
    End Function

    ''' <summary>
    ''' Funde Disciplinas da Habilitação com Disciplinas da Matricula.
    ''' </summary>
    ''' <param name="disciplinasHabil">Lista de DTODisciplinaDaHabilitacao</param>
    ''' <returns>Lista de DTODisciplinaDaHabilitacao</returns>
    ''' <remarks></remarks>
    Private Function FundeHabilitacoesComMatricula(disciplinasHabil As List(Of DTODisciplinaDaHabilitacao)) As List(Of DTODisciplinaDaHabilitacao)

        ' Enrolment grades are written onto entries of this list, and disciplines found only in
        ' the enrolment are appended to it.
        Dim fusao As List(Of DTODisciplinaDaHabilitacao) = Clone(disciplinasHabil)
        Dim util As New GLOBAL_.UtilService()
        For Each dMatric In disciplinasDaMatricula

            Dim dHabil = fusao.Find(Function(x) x.Disciplina = dMatric.Disciplina)

            ' A discipline found only in the enrolment gets a new entry with its third-period
            ' grade in the current year's slot. Its exam grade is filed as external or internal
            ' according to NotaExameExterno.
            If dHabil Is Nothing Then

                Dim notaInterna As Integer = 0
                Dim notaExterna As Integer = 0

                If dMatric.NotaExameExterno Then
                    notaExterna = dMatric.NotaExame
                Else
                    notaInterna = dMatric.NotaExame
                End If

                fusao.Add(New DTODisciplinaDaHabilitacao(dMatric.Disciplina, If(anoMatricula = Anos.Dez, dMatric.Nota3P, ""), If(anoMatricula = Anos.Onze, dMatric.Nota3P, ""), If(anoMatricula = Anos.Doze, dMatric.Nota3P, ""), 0, "0", notaInterna, notaExterna, False, False, dMatric.ID_LMN))

            Else

                ' Only situations 1 and 8 update an existing entry. Other enrolments leave the
                ' habilitation grades as they were.
                If {1, 8}.Contains(dMatric.IDSituacao) Then

                    Select Case anoMatricula
                        Case Anos.Dez
                            dHabil.Nota10 = dMatric.Nota3P
                        Case Anos.Onze
                            dHabil.Nota11 = dMatric.Nota3P
                        Case Anos.Doze
                            dHabil.Nota12 = dMatric.Nota3P
                    End Select

                    ' Se a nota for positiva neste momento, temos que recalcular CIF, 
                    ' para garantir que nao estamos a ver transita num ano onde nao tem CIF.
                    If util.CInteger(dMatric.Nota3P) < 8 Then Continue For

                    ' CIF is recomputed from all three year grades. NotaFinal is set only when CIF
                    ' is above 9, and CalcularAverbamentoSemExame then accepts it as Transita.
                    Dim numAnosDisc As Integer = matriz.DaListaAnosDisciplina(dMatric.Disciplina).Count
                    dHabil.CIF = CInt(MatrizSecCH.CalculaCIFDaDisciplina(dHabil.Nota10, dHabil.Nota11, dHabil.Nota12, 0, numAnosDisc))

                    dHabil.IdLMN = dMatric.ID_LMN

                    If dHabil.CIF > 9 Then
                        dHabil.NotaFinal = dHabil.CIF
                    End If

                End If

            End If

        Next

        ' Blank grades become "0" so later numeric checks see a number. TemNotaSuperior9 treats
        ' "0" as passing, and DisciplinaNegativa treats it as not negative.
        fusao.ForEach(Sub(x) x.Nota10 = If(x.Nota10 = "", "0", x.Nota10))
        fusao.ForEach(Sub(x) x.Nota11 = If(x.Nota11 = "", "0", x.Nota11))
        fusao.ForEach(Sub(x) x.Nota12 = If(x.Nota12 = "", "0", x.Nota12))

        Return fusao

    End Function

    Private Function ContaNumeroNegativas() As Integer

        ' Only disciplines offered in the current year that have a numeric grade for it are
        ' candidates. CInt rounds grades, so "9.6" becomes 10 and is not counted.
        Dim negativas = From x In _disciplinas
                        Where matriz.DisciplinaOferecida(x.Disciplina, anoMatricula) AndAlso IsNumeric(x(anoMatricula))

        ' Numero de negativas sem cif
        Dim numNegSCif As Integer = (From dh In negativas
                                     Where dh.CIF = 0
                                     Where CInt(dh(anoMatricula)) < 10 AndAlso CInt(dh(anoMatricula)) > 0).Count

        ' Numero de negativas com cif
        Dim numNegCCif = (From dh In _disciplinas
                          Where matriz.DisciplinaOferecida(dh.Disciplina, anoMatricula)
                          Where dh.CIF.Between(1, 9)).Count

        ' A discipline is counted by its grade only while its CIF is 0, and by its CIF only when
        ' the CIF passes Between(1, 9), which excludes 0. No discipline is counted twice: a grade
        ' of 7 with CIF 0 counts once, and CIF 9 counts once.
        Return (numNegSCif + numNegCCif)

    End Function

End Class
End Namespace
