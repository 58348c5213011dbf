' Decides a secondary-school enrolment's transition for one year of a course. FillContext loads
' the course matrix, merges the student's prior subject records with the current enrolment's
' grades, and counts current negatives. It must run before GetAverbamento; otherwise there is no
' matrix and GetAverbamento returns NaoTransita. GetAverbamento gives each merged subject an
' integer outcome code, using the negative count to pick a pass threshold. It then counts outcomes
' over the subjects that take part in the decision and passes those counts to MatrizSecCT for the
' enrolment's result.
Imports MilaLia.Core.Extensions

Namespace CalculoAverbSecundario
Public Class CalculoDeAverbCT

#Region "Variaveis"

    Private anoMatricula As Anos
    Private matriz As MatrizSecCT
    ''' <summary>
    ''' Set by FillContext from the merged records; when it is 2 or less,
    ''' CalcularAverbamentoSemExame lowers its pass threshold from 10 to 8.
    ''' </summary>
    Private numeroNegativas As Integer
    Private disciplinasDaMatricula As List(Of DTODisciplinasDaMatricula)
    ''' <summary>
    ''' Stored only when a matrix was found; in year twelve a value below 10 adds one failure in
    ''' CalculaTransicaoDeAno.
    ''' </summary>
    Private notaPAT As Integer
    Private _disciplinas As List(Of DTODisciplinaDaHabilitacao)

    Public ReadOnly Property disciplinas As List(Of DTODisciplinaDaHabilitacao)
        Get
            Return _disciplinas
        End Get
    End Property

#End Region

#Region "Publicos"

    Public Sub New()
    End Sub

    Public Function GetAverbamento() As AverbFinalMatricula
        If matriz Is Nothing Then
            Return AverbFinalMatricula.NaoTransita
        End If

        Dim teste As String = ""
        For Each dh As DTODisciplinaDaHabilitacao In _disciplinas
            ' The outcome is written back onto each record, so the counts in CalculaTransicaoDeAno
            ' and the text from HabilToString depend on this loop having run.
            dh.Averbamento = CalculaTransicaoDisciplina(dh.Disciplina)
            teste &= dh.ToString() & vbNewLine
        Next

        Return CalculaTransicaoDeAno()
    End Function

    Public Function HabilToString() As String
        Dim teste As String = ""
        For Each dh As DTODisciplinaDaHabilitacao In _disciplinas
            teste &= dh.ToString() & vbNewLine
        Next
        Return teste
    End Function

#End Region

#Region "Privadas"

    ''' <summary>
    ''' The matrix must be loaded before merging, because the merge asks it for each subject's year
    ''' count, and negatives are counted over the merged list.
    ''' </summary>
    Public Sub FillContext(idAno As Anos, codigoInternoCurso As Integer, disciplinasMatricula As List(Of DTODisciplinasDaMatricula), habilitacoes As List(Of DTODisciplinaDaHabilitacao), notaPAT As Integer)
        Me.disciplinasDaMatricula = disciplinasMatricula
        Me.anoMatricula = idAno

        matriz = MatrizSecCT.CarregaMatrizDoCurso(codigoInternoCurso)

        If matriz Is Nothing Then
            _disciplinas = New List(Of DTODisciplinaDaHabilitacao)
        Else
            _disciplinas = FundeHabilitacoesComMatricula(habilitacoes)
            numeroNegativas = ContaNumeroNegativas()
            Me.notaPAT = notaPAT
        End If

    End Sub

    ''' <summary>
    ''' Counts exam admissions and failures among the subjects that are not excluded, then lets the
    ''' matrix map the year and these counts to the final result.
    ''' </summary>
    Private Function CalculaTransicaoDeAno() As AverbFinalMatricula

        ' Subjects marked as complement or in situation 8 never count toward the decision.
        Dim disciplinasSemExame = (From x In Me.disciplinasDaMatricula Where x.Complemento Or x.IDSituacao = 8 Select x.Disciplina)

        ' Union drops duplicates by the default equality of DTODisciplina, and that same equality
        ' drives the Contains filter below.
        disciplinasSemExame = disciplinasSemExame.Union({
            New DTODisciplina(12, 0, 7)
        })

        disciplinasSemExame = disciplinasSemExame.Union({
            New DTODisciplina(11, 0, 3)
        })

        disciplinasSemExame = disciplinasSemExame.Union({
            New DTODisciplina(1006, 0, 8)
        })

        disciplinasSemExame = disciplinasSemExame.Union({
            New DTODisciplina(1006, 0, 0)
        })

        ' Outside year twelve, subjects the matrix does not offer in the enrolment year are also
        ' excluded; in year twelve they still count.
        If Me.anoMatricula <> Anos.Doze Then
            disciplinasSemExame = disciplinasSemExame.Union((From x In Me.disciplinasDaMatricula
                                                             Where Not Me.matriz.DisciplinaOferecida(x.Disciplina, Me.anoMatricula)
                                                             Select x.Disciplina))
        End If

        ' This is a deferred query, so both Count calls below re-evaluate it against the outcomes
        ' set in GetAverbamento.
        Dim lhabilitacoesFiltradas = From x In _disciplinas Where Not disciplinasSemExame.Contains(x.Disciplina)
        Dim qtAdmitidas = lhabilitacoesFiltradas.Where(Function(x) x.Averbamento = Averbamentos.AdmitidoExame).Count()
        Dim qtNaoAverbadas = lhabilitacoesFiltradas.Where(Function(x) {Averbamentos.NaoAprovado, Averbamentos.NaoProgride}.Contains(x.Averbamento)).Count()

        ' Example: year twelve with 1 admitted, 2 failed and notaPAT 9 is passed on as 1 admitted
        ' and 3 failed.
        If anoMatricula = Anos.Doze AndAlso notaPAT < 10 Then
            qtNaoAverbadas += 1
        End If

        Return MatrizSecCT.CalculaAverbamentoMatricula(Me.anoMatricula, qtAdmitidas, qtNaoAverbadas)
    End Function

    ''' <summary>
    ''' Find returns the first record with an equal subject, so duplicate subjects all get the first
    ''' one's outcome.
    ''' </summary>
    Private Function CalculaTransicaoDisciplina(disciplina As DTODisciplina) As Integer
        Dim dHabil = _disciplinas.Find(Function(x) x.Disciplina = disciplina)
        Return CalcularAverbamentoSemExame(dHabil)
    End Function

    ''' <summary>
    ''' Returns 3 at once when the external exam or a numeric final grade exceeds 9, or the final
    ''' grade is "E" or "E)". Otherwise the code is chosen from 1 to 4 by terminality, consecutive
    ''' negatives and the current-year grade against the threshold.
    ''' </summary>
    Private Function CalcularAverbamentoSemExame(dHabil As DTODisciplinaDaHabilitacao) As Integer
        'Se tem 2 negativas seguidas o ciclo é automatico

        If dHabil.ExameExterno > 9 OrElse (IsNumeric(dHabil.NotaFinal) AndAlso CDbl(dHabil.NotaFinal) > 9) OrElse ({"E", "E)"}.Contains(dHabil.NotaFinal)) Then
            Return 3
        End If

        ' Terminality selects between codes 3 and 4 and codes 1 and 2 in the branches below.
        Dim teminal As Boolean = matriz.DisciplinaTerminal(dHabil.Disciplina, Me.anoMatricula)

        If TemDuasNegativasSeguidas(dHabil) Then
            Return If(teminal, 4, 2)
        End If

        ' Example: with 2 negatives the threshold is 8, so a non-terminal 8 gives 1 and a 7 gives
        ' 2; with 3 negatives a 9 gives 2.
        Dim notasMenoresQue As Integer = 10

        If numeroNegativas <= 2 Then
            notasMenoresQue = 8
        End If

        ' The indexer reads the enrolment year's grade; because the merge turned blanks into "0",
        ' a missing grade reads as 0.
        Dim notaDisciplina As String = dHabil(anoMatricula)

        If Not IsNumeric(notaDisciplina) Then
            Return If(teminal, 3, 1)
        End If

        Dim nota As Integer = CInt(notaDisciplina)

        Dim configC As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

        ' Subject 12 ignores the threshold and needs more than 9, either on its own grade or on a
        ' CIF when the configuration asks for one.
        If dHabil.Disciplina.ID = 12 Then
            If configC.CalcularCIFRM Then
                ' Only numeric, non-zero years are counted, so grades 12, 0 and 14 give numAnos 2.
                Dim numAnos As Integer = 0
                If IsNumeric(dHabil.Nota10) AndAlso dHabil.Nota10 <> "0" Then numAnos += 1
                If IsNumeric(dHabil.Nota11) AndAlso dHabil.Nota11 <> "0" Then numAnos += 1
                If IsNumeric(dHabil.Nota12) AndAlso dHabil.Nota12 <> "0" Then numAnos += 1

                Dim cifRM As Double = MatrizSecCH.CalculaCIFDaDisciplina(dHabil.Nota10, dHabil.Nota11, dHabil.Nota12, 0, numAnos)

                If cifRM > 9 Then
                    ' CInt rounds half to even, so a CIF of 10.5 is stored as 10 while NotaFinal
                    ' keeps the unrounded text.
                    dHabil.CIF = CInt(cifRM)
                    dHabil.NotaFinal = CStr(cifRM)
                    Return 3
                Else
                    Return 4
                End If
            Else
                If nota > 9 Then
                    dHabil.CIF = nota
                    dHabil.NotaFinal = CStr(nota)
                    Return 3
                Else
                    Return 4
                End If
            End If
        Else
            ' Non-terminal subjects stop here with 1 or 2; only terminal subjects go on to a CIF.
            If Not teminal Then
                Return If(nota >= notasMenoresQue, 1, 2)
            End If

            If nota < notasMenoresQue Then
                Return 4
            End If

            ' A subject the matrix lists in no year gives 4 without any CIF being computed.
            Dim nAnos As Integer = matriz.DaListaAnosDisciplina(dHabil.Disciplina).Count

            If nAnos = 0 Then
                Return 4
            End If

            ' CIF and NotaFinal are overwritten even when the result is 9 or lower and 4 is
            ' returned.
            Dim notaCIF As Double = MatrizSecCH.CalculaCIFDaDisciplina(dHabil.Nota10, dHabil.Nota11, dHabil.Nota12, 0, nAnos)
            dHabil.CIF = CInt(notaCIF)
            dHabil.NotaFinal = CStr(notaCIF)

            If notaCIF > 9 Then
                Return 3
            Else
                Return 4
            End If
        End If
    End Function

    ''' <summary>
    ''' Only the adjacent pairs 10–11 and 11–12 count, so grades 8, 12 and 7 are not two negatives
    ''' in a row.
    ''' </summary>
    Private Shared Function TemDuasNegativasSeguidas(dHabil As DTODisciplinaDaHabilitacao) As Boolean
        Dim nota10Negativa = DisciplinaNegativa(dHabil.Nota10)

        Dim nota11Negativa = DisciplinaNegativa(dHabil.Nota11)

        Dim nota12Negativa = DisciplinaNegativa(dHabil.Nota12)

        Return (nota10Negativa And nota11Negativa) Or (nota11Negativa And nota12Negativa)
    End Function

    ''' <summary>
    ''' Zero and non-numeric grades are not negative, so years the merge filled with "0" never
    ''' count.
    ''' </summary>
    Private Shared Function DisciplinaNegativa(nota As String) As Boolean
        Return (IsNumeric(nota) AndAlso (CDbl(nota) < 10) AndAlso (CDbl(nota) > 0))
    End Function

    ''' <summary>
    ''' Works on the cloned list. Matching subjects receive the current Nota3P and possibly a CIF,
    ''' while enrolment subjects missing from it are appended with only the current year's grade.
    ''' </summary>
    Private Function FundeHabilitacoesComMatricula(disciplinasHabil As List(Of DTODisciplinaDaHabilitacao)) As List(Of DTODisciplinaDaHabilitacao)

        Dim habilFuncionais As List(Of DTODisciplinaDaHabilitacao) = disciplinasHabil.Clone()

        Dim util As New GLOBAL_.UtilService

        For Each dmat As DTODisciplinasDaMatricula In Me.disciplinasDaMatricula

            Dim dHabil = habilFuncionais.Find(Function(x) x.Disciplina = dmat.Disciplina)

            If dHabil IsNot Nothing Then
                ' Only situations 1 and 8 write the grade; other situations leave the record
                ' unchanged.
                If {1, 8}.Contains(dmat.IDSituacao) Then

                    Select Case Me.anoMatricula
                        Case Anos.Dez
                            dHabil.Nota10 = dmat.Nota3P
                        Case Anos.Onze
                            dHabil.Nota11 = dmat.Nota3P
                        Case Anos.Doze
                            dHabil.Nota12 = dmat.Nota3P
                    End Select

                    ' This CIF runs before blanks become "0" at the end, so unset years reach
                    ' CalculaCIFDaDisciplina as empty strings.
                    If util.CInteger(dmat.Nota3P) >= 8 Then
                        Dim nAnos As Integer = matriz.DaListaAnosDisciplina(dmat.Disciplina).Count
                        dHabil.CIF = MatrizSecCH.CalculaCIFDaDisciplina(dHabil.Nota10, dHabil.Nota11, dHabil.Nota12, 0, nAnos)
                        If dHabil.CIF > 9 Then
                            dHabil.NotaFinal = dHabil.CIF
                        End If
                    End If
                End If
            Else
                ' The exam grade goes to the external or the calculated slot according to
                ' NotaExameExterno; the other slot stays 0.
                Dim notaEE As Integer = 0
                Dim notaCalc As Integer = 0
                If dmat.NotaExameExterno Then
                    notaEE = dmat.NotaExame
                Else
                    notaCalc = dmat.NotaExame
                End If
                'Nota disc não tá na habilitação
                habilFuncionais.Add(New DTODisciplinaDaHabilitacao(
                                    dmat.Disciplina,
                                    If(Me.anoMatricula = Anos.Dez, dmat.Nota3P, ""),
                                    If(Me.anoMatricula = Anos.Onze, dmat.Nota3P, ""),
                                    If(Me.anoMatricula = Anos.Doze, dmat.Nota3P, ""),
                                    0, "0", notaCalc, notaEE, False, False, dmat.ID_LMN))
            End If
        Next

        ' Blank year grades become "0" so that later IsNumeric checks and the indexer see a
        ' number.
        habilFuncionais.ForEach(Sub(x) x.Nota10 = If(x.Nota10 = "", "0", x.Nota10))
        habilFuncionais.ForEach(Sub(x) x.Nota11 = If(x.Nota11 = "", "0", x.Nota11))
        habilFuncionais.ForEach(Sub(x) x.Nota12 = If(x.Nota12 = "", "0", x.Nota12))

        Return habilFuncionais
    End Function

    ''' <summary>
    ''' Counts subjects offered this year with NotaFinal 0 in two groups: those with no CIF and a
    ''' numeric current grade below 10, and those with a CIF between 1 and 9. The first group
    ''' requires a CIF of 0, which the second group's range excludes, so no subject is counted
    ''' twice.
    ''' </summary>
    Private Function ContaNumeroNegativas() As Integer
        Dim habCPF = From x In _disciplinas Where matriz.DisciplinaOferecida(x.Disciplina, Me.anoMatricula) _
                                                 AndAlso IsNumeric(x(anoMatricula)) _
                                                 AndAlso x.CIF = 0 _
                                                 AndAlso New GLOBAL_.UtilService().CDouble(x.NotaFinal) = 0 _
                                                 AndAlso CInt(x(anoMatricula)) < 10

        Dim habCPFNaAnaw = From x In _disciplinas Where matriz.DisciplinaOferecida(x.Disciplina, Me.anoMatricula) AndAlso New GLOBAL_.UtilService().CDouble(x.NotaFinal) = 0 AndAlso x.CIF.Between(1, 9)

        Return (habCPF.Count + habCPFNaAnaw.Count)
    End Function

#End Region

End Class
End Namespace
