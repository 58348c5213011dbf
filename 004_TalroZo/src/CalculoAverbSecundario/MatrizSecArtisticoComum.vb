' Holds the discipline plan for a small set of course codes, along with rules that derive a
' year-transition result and final grades from counts and marks. CarregaMatrizDoCurso picks a
' builder that fills a fresh instance with year-ten disciplines. AdicionaOfertaEscolaCurso then
' appends the school's other disciplines as offered in years eleven and twelve, and the lookup
' methods answer per discipline and year from that combined list. The transition grid is shared
' and filled once by the shared constructor, and the grade calculations are shared and need no
' plan instance.
Imports TalroZo.GLOBAL_

Namespace CalculoAverbSecundario
    Public Class MatrizSecArtisticoComum

        ''' <summary>
        ''' Set by the builder functions; a plan built for code 647 still carries 486 here.
        ''' </summary>
        Public Property CodigoCurso As Integer
        ''' <summary>
        ''' Created empty by the private constructor, so builders and AdicionaOfertaEscolaCurso can
        ''' add to it straight away.
        ''' </summary>
        Public Property ListaMatrizes As List(Of Matriz)
        ''' <summary>
        ''' This grid is shared and is filled by the shared constructor before its first use. Row and
        ''' column 4 are never set or read.
        ''' </summary>
        Private Shared GrelhaAverb1011(4, 4) As AverbFinalMatricula

        ''' <summary>
        ''' The constructor is private, so plans are built only by the course functions.
        ''' </summary>
        Private Sub New()
            ListaMatrizes = New List(Of Matriz)
        End Sub

        ''' <summary>
        ''' Rows are the number of negative marks and columns the number of exams, each from 0 to 3.
        ''' The result moves from Transita towards SituacaoPendente as either count grows, and row 3
        ''' is NaoTransita in every column.
        ''' </summary>
        Shared Sub New()

            GrelhaAverb1011(0, 0) = AverbFinalMatricula.Transita
            GrelhaAverb1011(0, 1) = AverbFinalMatricula.Transita
            GrelhaAverb1011(0, 2) = AverbFinalMatricula.Transita
            GrelhaAverb1011(0, 3) = AverbFinalMatricula.SituacaoPendente
            GrelhaAverb1011(1, 0) = AverbFinalMatricula.Transita
            GrelhaAverb1011(1, 1) = AverbFinalMatricula.Transita
            GrelhaAverb1011(1, 2) = AverbFinalMatricula.SituacaoPendente
            GrelhaAverb1011(1, 3) = AverbFinalMatricula.SituacaoPendente
            GrelhaAverb1011(2, 0) = AverbFinalMatricula.Transita
            GrelhaAverb1011(2, 1) = AverbFinalMatricula.SituacaoPendente
            GrelhaAverb1011(2, 2) = AverbFinalMatricula.SituacaoPendente
            GrelhaAverb1011(2, 3) = AverbFinalMatricula.SituacaoPendente
            GrelhaAverb1011(3, 0) = AverbFinalMatricula.NaoTransita
            GrelhaAverb1011(3, 1) = AverbFinalMatricula.NaoTransita
            GrelhaAverb1011(3, 2) = AverbFinalMatricula.NaoTransita
            GrelhaAverb1011(3, 3) = AverbFinalMatricula.NaoTransita
        End Sub

        Public Shared Function CalculaAverbamentoMatricula(ByVal ano As Anos, ByVal nExames As Integer, ByVal nNegativas As Integer) As AverbFinalMatricula
            ' Counts above 3 are capped to 3 before indexing. For example, 2 negatives and 1 exam
            ' read cell (2,1), which is SituacaoPendente, while 5 negatives read row 3 and give
            ' NaoTransita whatever the exam count.
            Return (GrelhaAverb1011(Math.Min(nNegativas, 3), Math.Min(nExames, 3)))
        End Function

        ''' <summary>
        ''' Pairs one discipline with the school years in which the plan offers it.
        ''' </summary>
        Public Structure Matriz
            Property Disciplina As DTODisciplina
            Property ListaAnosOferecido As List(Of Anos)

            Public Sub New(ID As Integer, IDGrupo As Integer, IDTipo As Integer, ListaAnosOferecido As IEnumerable(Of Anos))
                Dim a As New DTODisciplina(ID, IDGrupo, IDTipo)
                Me.Disciplina = a
                ' The years are copied into a new list, so later changes to the caller's sequence
                ' do not reach the plan.
                Me.ListaAnosOferecido = New List(Of Anos)(ListaAnosOferecido)
            End Sub
        End Structure

        Public Shared Function CarregaMatrizDoCurso(ByVal codigoInterno As Integer) As MatrizSecArtisticoComum
            ' Codes 486 and 647 share the same builder. Any other code returns Nothing, so callers
            ' must check the result before using it.
            Select Case codigoInterno
                Case 486
                    Return Comum139()
                Case 487
                    Return Comum74()
                Case 647
                    Return Comum139()
            End Select
            Return Nothing
        End Function


        ''' <summary>
        ''' Each entry is offered only in year ten. Disciplines for later years come from
        ''' AdicionaOfertaEscolaCurso.
        ''' </summary>
        Private Shared Function Comum139() As MatrizSecArtisticoComum
            Dim matriz As New MatrizSecArtisticoComum With {.CodigoCurso = 486}
            matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez}))
            Return matriz
        End Function

        ''' <summary>
        ''' Matches Comum139 except for one extra discipline (ID 71, type 21).
        ''' </summary>
        Private Shared Function Comum74() As MatrizSecArtisticoComum
            Dim matriz As New MatrizSecArtisticoComum With {.CodigoCurso = 487}

            matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(71, 0, 21, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez}))
            matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez}))

            Return matriz
        End Function

        Public Sub AdicionaOfertaEscolaCurso(ByVal disciplinasMatricula As List(Of DTODisciplinasDaMatricula))
            For Each dm In disciplinasMatricula
                ' A discipline that is already present keeps its existing years. Only unmatched
                ' ones are added, so calling this twice with the same input adds nothing new.
                If ListaMatrizes.Exists(Function(x) x.Disciplina = dm.Disciplina) Then
                Else
                    ' New entries are rebuilt from the ID, group and type of the enrolment
                    ' discipline and get years eleven and twelve.
                    Me.ListaMatrizes.Add(New Matriz(dm.Disciplina.ID, dm.Disciplina.IDGrupo, dm.Disciplina.IDTipo, {Anos.Onze, Anos.Doze}))
                End If
            Next
        End Sub

        Public Sub AdicionaOfertaEscolaCurso(ByVal disciplinasHabilitacoes As List(Of DTODisciplinaDaHabilitacao))
            For Each dh In disciplinasHabilitacoes
                ' Same rule as the enrolment overload, applied to the disciplines of the
                ' qualification.
                If ListaMatrizes.Exists(Function(x) x.Disciplina = dh.Disciplina) Then
                Else
                    Me.ListaMatrizes.Add(New Matriz(dh.Disciplina.ID, dh.Disciplina.IDGrupo, dh.Disciplina.IDTipo, {Anos.Onze, Anos.Doze}))
                End If
            Next
        End Sub

        Public Function DaListaAnosDisciplina(ByVal disciplina As DTODisciplina) As List(Of Anos)
            ' First throws InvalidOperationException when no entry matches, so the discipline must
            ' already be in the plan. The returned list is the one held by the entry.
            Return (From x In ListaMatrizes Where x.Disciplina = disciplina).First.ListaAnosOferecido
        End Function

        Public Function DisciplinaOferecida(ByVal disciplina As DTODisciplina, ByVal ano As Anos) As Boolean
            ' Inherits the exception from DaListaAnosDisciplina for disciplines not in the plan.
            Return DaListaAnosDisciplina(disciplina).Contains(ano)
        End Function

        Public Function DisciplinaTerminal(ByVal disciplina As DTODisciplina, ByVal ano As Anos) As Boolean
            ' True only for the highest Anos value in the discipline's list. For example, with
            ' {Onze, Doze}, Doze is terminal and Onze is not.
            Return DaListaAnosDisciplina(disciplina).Max = ano
        End Function

        Public Shared Function CalculaCIFDaDisciplina(ByVal nota10 As String, ByVal nota11 As String, ByVal nota12 As String, ByVal nArredondamento As Integer, ByVal nAnosDisciplina As Integer) As Double
            Dim servicoUteis As New UtilService

            Dim nLenght As Integer = 0
            ' Counts the years with a numeric mark above zero. A mark of "0", an empty mark or a
            ' non-numeric mark is not counted.
            If IsNumeric(nota10) AndAlso nota10 > 0 Then nLenght += 1
            If IsNumeric(nota11) AndAlso nota11 > 0 Then nLenght += 1
            If IsNumeric(nota12) AndAlso nota12 > 0 Then nLenght += 1

            ' Verifica se existem notas de disciplinas isentas, para excluir do arrendondo
            If {"E", "E)"}.Contains(nota10) Then nAnosDisciplina -= 1
            ' Each exempt mark ("E" or "E)") lowers the number of years expected, so an exempt
            ' year is not demanded as a graded one.
            If {"E", "E)"}.Contains(nota11) Then nAnosDisciplina -= 1
            If {"E", "E)"}.Contains(nota12) Then nAnosDisciplina -= 1

            If nLenght = 0 Then Return (0.0)
            ' The average is produced only when the graded years match the expected years. For
            ' example, marks "12", "15" and "" with nAnosDisciplina 3 give a count of 2 against 3
            ' expected, so the result is 0.0.
            If nLenght <> nAnosDisciplina Then
                Return (0.0)
            Else
                ' All three marks are summed but divided only by the count of graded years. The
                ' result is then rounded by UtilService.Arredonda to nArredondamento places.
                Dim result As Double = (servicoUteis.CDouble(nota10) + servicoUteis.CDouble(nota11) + servicoUteis.CDouble(nota12)) / nLenght
                Return UtilService.Arredonda(result, nArredondamento)
            End If
        End Function


        ''' <summary>
        ''' Este método calcula o CFD de uma disciplina com exame nacional - CFD = (CIF X 0.7) + (NotaExame x 0.3)
        ''' </summary>
        ''' <param name="cif"> Média de classificações internas </param>
        ''' <param name="notaExame"> Exame nacional </param>
        Public Shared Function CalculaCFDComExame(ByVal cif As Decimal, ByVal notaExame As Decimal) As Integer
            ' The CIF is rounded to a whole number before weighting, and the weighted sum is
            ' rounded again with ties away from zero. For example, cif 13.5 becomes 14 and then
            ' 9.8; an exam of 12 adds 3.6; the total of 13.4 gives 13.
            Dim parte1 As Decimal = Math.Round(cif, MidpointRounding.AwayFromZero) * 0.7D
            Dim parte2 As Decimal = notaExame * 0.3D
            Return Convert.ToInt32(Math.Round(parte1 + parte2, MidpointRounding.AwayFromZero))
        End Function
    End Class
End Namespace
