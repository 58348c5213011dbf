' Builds, for a course code, the list of subjects with the school years each is offered in, and
' answers questions over that list: which years apply, whether a subject is offered in a year, and
' whether a year is its last. The constructor is private, so CarregaMatrizDoCurso is the only way
' to get an instance. It dispatches to one builder per course, and callers may then widen the list
' with AdicionaOfertaEscolaCurso before querying it. Shared helpers, independent of any loaded
' course, average a subject's yearly grades, weigh that average against an exam grade, and read a
' year-end outcome from two fixed grids filled once by the shared constructor.
Imports InovarDal.DALENSINOBASICO
Namespace CalculoAverbSecundario
Public Class MatrizSecArticulado
    ''' <summary>
    ''' Builders set this to a code in the 340–347 range, even when CarregaMatrizDoCurso was called
    ''' with the matching code in the 639–646 range.
    ''' </summary>
    Public Property CodigoCurso As Integer
    ''' <summary>
    ''' Each instance gets its own list. Entry order matters, because DaListaAnosDisciplina returns
    ''' the first entry whose Disciplina compares equal.
    ''' </summary>
    Public Property ListaMatrizes As New List(Of Matriz)

#Region "Gregas com as Avaliações"

    ''' <summary>
    ''' Fills the shared grids that CalculaAverbamentoMatricula reads, once, before the class is
    ''' first used, also when MatrizSecCH or MatrizSecCT asks for an outcome first.
    ''' </summary>
    Shared Sub New()
        ' The twelfth-year grid: the row is the capped count of failed subjects (0–2) and the
        ' column is the capped nExames (0–2). Concluiu appears only at (0,0). With no failures,
        ' one or more exams give SituacaoPendente. Any failure gives NaoConcluiu whatever the exam
        ' count.
        GrelhaAverb12(0, 0) = AverbFinalMatricula.Concluiu
        GrelhaAverb12(0, 1) = AverbFinalMatricula.SituacaoPendente
        GrelhaAverb12(0, 2) = AverbFinalMatricula.SituacaoPendente

        GrelhaAverb12(1, 0) = AverbFinalMatricula.NaoConcluiu
        GrelhaAverb12(1, 1) = AverbFinalMatricula.NaoConcluiu
        GrelhaAverb12(1, 2) = AverbFinalMatricula.NaoConcluiu

        GrelhaAverb12(2, 0) = AverbFinalMatricula.NaoConcluiu
        GrelhaAverb12(2, 1) = AverbFinalMatricula.NaoConcluiu
        GrelhaAverb12(2, 2) = AverbFinalMatricula.NaoConcluiu

        ' The other-years grid follows one pattern. With failures plus exams at most 2 the result
        ' is Transita. With a sum of 3 or more and at most 2 failures it is SituacaoPendente. Row
        ' 3 (three or more failures) is NaoTransita in every column. For example, (2,0) is
        ' Transita and (2,1) is pendente.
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

    ''' <summary>
    ''' Being private, this constructor means every instance comes from one of the course builders
    ''' below, which fill ListaMatrizes.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Reads the outcome grids filled by the shared constructor. Rows are the count of failed
    ''' subjects and columns are nExames; both are capped at the last row and column. Counts below
    ''' zero are not raised to zero and would index outside the array.
    ''' </summary>
    Public Shared Function CalculaAverbamentoMatricula(ano As Anos, nExames As Integer, nNegativas As Integer) As AverbFinalMatricula
        ' Distinguir os dois Anos
        If ano = Anos.Doze Then
            ' Example: nNegativas 0 and nExames 4 give Min(0,2)=0 and Min(4,2)=2, so cell (0,2)
            ' returns SituacaoPendente.
            Return GrelhaAverb12(Math.Min(nNegativas, 2), Math.Min(nExames, 2))
        Else
            ' Every year other than Doze uses this grid. Example: Onze with nNegativas 1 and
            ' nExames 5 gives Min(1,3)=1 and Min(5,3)=3, so cell (1,3) returns SituacaoPendente.
            Return GrelhaAverb1011(Math.Min(nNegativas, 3), Math.Min(nExames, 3))
        End If
    End Function

    ''' <summary>
    ''' VB array bounds are upper bounds, so these are 4x4 and 5x5 arrays. Only the cells reachable
    ''' after the Math.Min capping are assigned. In VB, shared field initializers run before the
    ''' body of the shared constructor, so both arrays exist when it fills them, even though they
    ''' are declared after it.
    ''' </summary>
    Private Shared GrelhaAverb12 As AverbFinalMatricula(,) = New AverbFinalMatricula(3, 3) {}
    Private Shared GrelhaAverb1011 As AverbFinalMatricula(,) = New AverbFinalMatricula(4, 4) {}
#End Region

    ''' <summary>
    ''' Instancia a Matriz consoante o Curso alvo
    ''' </summary>
    ''' <param name="codigoInterno"></param>
    ''' <returns></returns>
    Public Shared Function CarregaMatrizDoCurso(codigoInterno As Integer) As MatrizSecArticulado

        ' If codigoInterno matches no Case, m is never assigned and the function returns Nothing.
        ' Callers then get a null reference rather than an exception here.
        Dim m As MatrizSecArticulado

        ' Two code ranges lead to the same eight builders: 340–347 and 639–646. Each builder
        ' returns a new, independent instance, so changes a caller makes to one result do not
        ' affect later loads.
        Select Case codigoInterno
            Case 340
                m = DesignDeComunicacao()
            Case 341
                m = DesignProduto()
            Case 342
                m = ProducaoArtistica()
            Case 343
                m = ComunicacaoAudio_Visual()

            Case 344
                m = SecundarioDanca()
            Case 345
                m = SecundarioMusica()
            Case 346
                m = SecundarioCanto()
            Case 347
                m = SecundarioCantoGregoriano()


                ' ----- As vezes isto duplica --------
            Case 639
                ' These codes call the same builders in the same order as 340–347. The returned
                ' instance therefore carries the first range's CodigoCurso and cannot be told
                ' apart from a load by that code.
                m = DesignDeComunicacao()
            Case 640
                m = DesignProduto()
            Case 641
                m = ProducaoArtistica()
            Case 642
                m = ComunicacaoAudio_Visual()

            Case 643
                m = SecundarioDanca()
            Case 644
                m = SecundarioMusica()
            Case 645
                m = SecundarioCanto()
            Case 646
                m = SecundarioCantoGregoriano()
        End Select

        Return m
    End Function

    ''' <summary>
    ''' Appends entries in a fixed order: a common block, the optional sign-language entry, the
    ''' group-tagged block, then entries particular to this course. The second and third constructor
    ''' arguments become IDGrupo and IDTipo of the DTODisciplina.
    ''' </summary>
    Private Shared Function DesignDeComunicacao() As MatrizSecArticulado

        Dim matriz As MatrizSecArticulado = New MatrizSecArticulado()
        matriz.CodigoCurso = 340
        ' These four entries, offered in all three years, open every builder in this class.
        matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(379, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1019, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1022, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))

        'LGP
        If VerificaLGPArroio() Then
            ' The entry goes in right after the common four only when VerificaLGPArroio succeeds
            ' at the moment of loading. The same course code can therefore yield lists that differ
            ' by this one entry.
            matriz.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        ' IDs 13–16 each appear three times, with group 25, 26 and 43, all offered only in Dez and
        ' Onze. Whether a lookup tells these apart depends on how DTODisciplina defines equality.
        matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(20, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(189, 0, 23, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(495, 0, 24, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(5, 0, 24, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(214, 0, 25, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(496, 0, 25, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(497, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(498, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        ' This is the only entry in the list offered in Doze alone, so DisciplinaTerminal is true
        ' for it only at Doze.
        matriz.ListaMatrizes.Add(New Matriz(502, 0, 28, New Anos() {Anos.Doze}))

        Return matriz
    End Function

    ''' <summary>
    ''' Produces the same entries in the same order as DesignDeComunicacao; only CodigoCurso
    ''' differs.
    ''' </summary>
    Private Shared Function DesignProduto() As MatrizSecArticulado
        Dim matriz As MatrizSecArticulado = New MatrizSecArticulado()
        matriz.CodigoCurso = 341

        matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(379, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1019, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1022, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))

        'LGP
        If VerificaLGPArroio() Then
            matriz.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(20, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(189, 0, 23, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(495, 0, 24, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(5, 0, 24, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(214, 0, 25, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(496, 0, 25, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(497, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(498, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(502, 0, 28, New Anos() {Anos.Doze}))

        Return matriz
    End Function

    ''' <summary>
    ''' Produces the same entries in the same order as DesignDeComunicacao; only CodigoCurso
    ''' differs.
    ''' </summary>
    Private Shared Function ProducaoArtistica() As MatrizSecArticulado
        Dim matriz As MatrizSecArticulado = New MatrizSecArticulado()
        matriz.CodigoCurso = 342

        matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(379, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1019, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1022, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))

        'LGP
        If VerificaLGPArroio() Then
            matriz.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(20, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(189, 0, 23, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(495, 0, 24, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(5, 0, 24, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(214, 0, 25, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(496, 0, 25, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(497, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(498, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(502, 0, 28, New Anos() {Anos.Doze}))

        Return matriz
    End Function

    ''' <summary>
    ''' Matches DesignDeComunicacao except for the two entries at IDTipo 23 and 24 for the Onze–Doze
    ''' years. Those use IDs 499 and 260 instead of 189 and 495.
    ''' </summary>
    Private Shared Function ComunicacaoAudio_Visual() As MatrizSecArticulado
        Dim matriz As MatrizSecArticulado = New MatrizSecArticulado()
        matriz.CodigoCurso = 343

        matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(379, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1019, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1022, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))

        'LGP
        If VerificaLGPArroio() Then
            matriz.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If
        ' The group-tagged block follows directly here, with no blank line, but its place in the
        ' order is the same as in the other builders.
        matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(20, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(499, 0, 23, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(260, 0, 24, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(5, 0, 24, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(214, 0, 25, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(496, 0, 25, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(497, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(498, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(502, 0, 28, New Anos() {Anos.Doze}))

        Return matriz
    End Function

    ''' <summary>
    ''' Unlike the other builders, this one has no entry for ID 20. After the group-tagged block its
    ''' tail is specific to this course, with several entries at IDTipo 26.
    ''' </summary>
    Private Shared Function SecundarioDanca() As MatrizSecArticulado
        Dim matriz As MatrizSecArticulado = New MatrizSecArticulado()
        matriz.CodigoCurso = 344

        matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(379, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1019, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1022, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))

        'LGP
        If VerificaLGPArroio() Then
            matriz.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(53, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(57, 0, 26, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(503, 0, 26, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(408, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(409, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(502, 0, 28, New Anos() {Anos.Doze}))

        Return matriz
    End Function

    ''' <summary>
    ''' Shares the common and group-tagged blocks. Its tail adds a run of entries at IDTipo 23, 24
    ''' and 26, mostly offered in all three years.
    ''' </summary>
    Private Shared Function SecundarioMusica() As MatrizSecArticulado
        Dim matriz As MatrizSecArticulado = New MatrizSecArticulado()
        matriz.CodigoCurso = 345

        matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(379, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1019, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1022, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))

        'LGP
        If VerificaLGPArroio() Then
            matriz.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(20, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(47, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(312, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(56, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(317, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(408, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(49, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1101, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(410, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(309, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(319, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(502, 0, 28, New Anos() {Anos.Doze}))

        Return matriz
    End Function

    ''' <summary>
    ''' Shares its first entries with SecundarioMusica. It differs from the IDTipo 24 entries onward
    ''' and has a larger set at IDTipo 26, all offered in all three years.
    ''' </summary>
    Private Shared Function SecundarioCanto() As MatrizSecArticulado
        Dim matriz As MatrizSecArticulado = New MatrizSecArticulado()
        matriz.CodigoCurso = 346

        matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(379, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1019, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1022, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))

        'LGP
        If VerificaLGPArroio() Then
            matriz.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(20, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(47, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(312, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(313, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(49, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1101, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        ' ID 15 appears here a fourth time, with group 0 and all three years, beside the three
        ' group-tagged entries above. Which of them DaListaAnosDisciplina returns depends on
        ' DTODisciplina equality and on list order.
        matriz.ListaMatrizes.Add(New Matriz(15, 0, 26, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(504, 0, 26, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(505, 0, 26, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(506, 0, 26, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(319, 0, 26, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(507, 0, 26, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(502, 0, 28, New Anos() {Anos.Doze}))

        Return matriz
    End Function

    ''' <summary>
    ''' Matches SecundarioCanto up to the IDTipo 23 entries. It then has its own IDTipo 24 set and
    ''' only two IDTipo 26 entries, offered in Onze and Doze.
    ''' </summary>
    Private Shared Function SecundarioCantoGregoriano() As MatrizSecArticulado
        Dim matriz As MatrizSecArticulado = New MatrizSecArticulado()
        matriz.CodigoCurso = 347

        matriz.ListaMatrizes.Add(New Matriz(168, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(379, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1019, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1022, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))

        'LGP
        If VerificaLGPArroio() Then
            matriz.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        matriz.ListaMatrizes.Add(New Matriz(13, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 25, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 26, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(13, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(14, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(15, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(16, 43, 22, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(185, 0, 21, New Anos() {Anos.Dez, Anos.Onze}))
        matriz.ListaMatrizes.Add(New Matriz(20, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(216, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(47, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(312, 0, 23, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(314, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(49, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(1101, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(501, 0, 24, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(319, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(508, 0, 26, New Anos() {Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(12, 0, 27, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}))
        matriz.ListaMatrizes.Add(New Matriz(502, 0, 28, New Anos() {Anos.Doze}))

        Return matriz
    End Function

    ''' <summary>
    ''' Runs once per builder call, so a new Disciplina for ID 20001 is constructed on every
    ''' CarregaMatrizDoCurso. It returns True only when NomeExtenso equals the literal below
    ''' exactly, character for character.
    ''' </summary>
    Private Shared Function VerificaLGPArroio() As Boolean
        ' Verificação para a Língua gestual portuguesa
        Dim lgp = New Disciplina(20001)
        If lgp.NomeExtenso <> "Língua Gestual Portuguesa" Then Return False
        Return True
    End Function
    Private Shared Function GetMatrizLGPArroio() As Matriz
        ' The ID here must match the one VerificaLGPArroio checks, so the entry is added only when
        ' that ID resolves to the expected name.
        Dim matriz = New Matriz(20001, 0, 21, New Anos() {Anos.Dez, Anos.Onze, Anos.Doze}) 'Língua GEstual 
        Return matriz
    End Function

    ''' <summary>
    ''' Coloca a Disciplina seocndarioca de Estudos (Oferta de Escola para Sel.) 
    ''' Que for Oferta de Escola
    ''' </summary>
    ''' <param name="disciplinasMatricula"></param>
    Public Sub AdicionaOfertaEscolaCurso(disciplinasMatricula As List(Of DTODisciplinasDaMatricula))

        ' Appends any subject from the enrolment that the course list lacks, so later queries
        ' about it do not fail in DaListaAnosDisciplina.
        For Each disciplinasDaMatricula As DTODisciplinasDaMatricula In disciplinasMatricula
            ' Exists sees the list as it grows during this loop. A subject repeated in the input
            ' is therefore added once, and subjects already placed by a builder keep their
            ' original years.
            If ListaMatrizes.Exists(Function(x) x.Disciplina = disciplinasDaMatricula.Disciplina) Then Continue For
            ' Added subjects are always offered in Onze and Doze only. Afterwards
            ' DisciplinaOferecida is false for them at Dez, and DisciplinaTerminal is true at
            ' Doze.
            Me.ListaMatrizes.Add(New Matriz(disciplinasDaMatricula.Disciplina.ID, disciplinasDaMatricula.Disciplina.IDGrupo, disciplinasDaMatricula.Disciplina.IDTipo, New Anos() {Anos.Onze, Anos.Doze}))
        Next
    End Sub
    ''' <summary>
    ''' Same merge as the overload above, fed from habilitation records instead of enrolment
    ''' records. The same duplicate skipping and the same fixed Onze–Doze years apply.
    ''' </summary>
    Public Sub AdicionaOfertaEscolaCurso(disciplinasHabilitacoes As List(Of DTODisciplinaDaHabilitacao))

        For Each disciplinasDaMatricula As DTODisciplinaDaHabilitacao In disciplinasHabilitacoes
            If ListaMatrizes.Exists(Function(x) x.Disciplina = disciplinasDaMatricula.Disciplina) Then Continue For
            Me.ListaMatrizes.Add(New Matriz(disciplinasDaMatricula.Disciplina.ID, disciplinasDaMatricula.Disciplina.IDGrupo, disciplinasDaMatricula.Disciplina.IDTipo, New Anos() {Anos.Onze, Anos.Doze}))
        Next
    End Sub
    Public Function DaListaAnosDisciplina(disciplina As DTODisciplina) As List(Of Anos)

        ' First throws InvalidOperationException when no entry compares equal. Callers must load
        ' the course and merge extra subjects before asking. The list returned is the one stored
        ' in the entry, not a copy.
        Return ListaMatrizes.First(Function(x) x.Disciplina = disciplina).ListaAnosOferecido

    End Function
    Public Function DisciplinaOferecida(disciplina As DTODisciplina, ano As Anos) As Boolean
        ' Inherits the exception from DaListaAnosDisciplina for an unknown subject rather than
        ' returning False.
        Return DaListaAnosDisciplina(disciplina).Contains(ano)
    End Function
    Public Function DisciplinaTerminal(disciplina As DTODisciplina, ano As Anos) As Boolean
        ' Compares against the Anos value with the largest underlying number in the subject's
        ' list. For an entry offered in Dez and Onze, only the higher-valued of those two is
        ' terminal.
        Return DaListaAnosDisciplina(disciplina).Max() = ano
    End Function

    ''' <summary>
    ''' Averages the positive numeric grades of up to three years. It returns 0 unless the number of
    ''' such grades equals the expected year count, after one year is removed for each grade marked
    ''' "E" or "E)".
    ''' </summary>
    Public Shared Function CalculaCIFDaDisciplina(nota10 As String, nota11 As String, nota12 As String, nArredondamento As Integer, nAnosDisciplina As Integer) As Double

        ' The instance is needed only for CDouble below; rounding uses the shared Arredonda.
        Dim AS_AdUtil As TalroZo.GLOBAL_.UtilService = New TalroZo.GLOBAL_.UtilService()
        Dim nCountNotas As Integer = 0

        ' A grade counts only when IsNumeric accepts it and it is above zero. "0", blank and text
        ' grades are left out of nCountNotas.
        If IsNumeric(nota10) AndAlso CDbl(nota10) > 0 Then nCountNotas += 1
        If IsNumeric(nota11) AndAlso CDbl(nota11) > 0 Then nCountNotas += 1
        If IsNumeric(nota12) AndAlso CDbl(nota12) > 0 Then nCountNotas += 1
        ' Each exemption mark lowers the number of years the subject must have grades for. With
        ' "14","E","16" and nAnosDisciplina 3, the count is 2 and the expected years become 2, so
        ' the check below passes.
        If {"E", "E)"}.Contains(nota10) Then nAnosDisciplina -= 1
        If {"E", "E)"}.Contains(nota11) Then nAnosDisciplina -= 1
        If {"E", "E)"}.Contains(nota12) Then nAnosDisciplina -= 1
        ' No usable grade at all gives 0 before any conversion or division, which also avoids
        ' dividing by zero.
        If nCountNotas = 0 Then Return 0
        ' A missing year makes the counts differ. With "12","14","" and nAnosDisciplina 3, the
        ' count 2 differs from 3, so the result is 0 rather than a partial average.
        If nCountNotas <> nAnosDisciplina Then Return 0
        ' All three values are summed through CDouble, but the divisor is only the count of
        ' positive numeric grades. With "12","14","16" the result is 42/3 = 14.
        Dim cif = (AS_AdUtil.CDouble(nota10) + AS_AdUtil.CDouble(nota11) + AS_AdUtil.CDouble(nota12)) / nCountNotas

        ' The precision of the final rounding is whatever the caller passes as nArredondamento.
        Return TalroZo.GLOBAL_.UtilService.Arredonda(cif, nArredondamento)
    End Function

    ''' <summary>
    ''' Combines a rounded internal grade (70%) with an exam grade (30%) into a whole number. Both
    ''' values are used on the same scale as given.
    ''' </summary>
    Public Shared Function CalculaCFDComExame(cif As Decimal, notaExame As Decimal) As Integer
        ' The cif is first rounded to a whole number with halves going up. Example: cif 13.5
        ' becomes 14, and 14 × 0.7 = 9.8.
        Dim cifDecimal As Decimal = Decimal.Multiply(Math.Round(cif, MidpointRounding.AwayFromZero), CDec(0.7))
        ' Continuing the example: notaExame 12 gives 12 × 0.3 = 3.6.
        Dim j As Decimal = Decimal.Multiply(notaExame, CDec(0.3))

        ' 9.8 + 3.6 = 13.4, which rounds to 13. Halves round away from zero here too, so a sum of
        ' 14.5 would give 15.
        Return Convert.ToInt32(Math.Round(Decimal.Add(cifDecimal, j), MidpointRounding.AwayFromZero))
    End Function

#Region "Estrutura de Matriz"

    ''' <summary>
    ''' One line of the course list: a subject and the years it is offered. As a Structure it is
    ''' copied by value, but both properties are references, so copies share the same DTODisciplina
    ''' and year list.
    ''' </summary>
    Public Structure Matriz
        Public Property Disciplina As DTODisciplina
        Public Property ListaAnosOferecido As List(Of Anos)


        ''' <summary>
        ''' The DTODisciplina is built from the three IDs. Code that compares entries relies on its
        ''' equality, not on this structure's.
        ''' </summary>
        Public Sub New(ID As Integer, IDGrupo As Integer, IDTipo As Integer, ListaAnosOferecido As IEnumerable(Of Anos))

            Dim disciplina = New DTODisciplina(ID, IDGrupo, IDTipo)

            Me.Disciplina = disciplina
            ' The years are copied into a new list, so arrays passed by the builders are not
            ' shared with the entry.
            Me.ListaAnosOferecido = New List(Of Anos)(ListaAnosOferecido)

        End Sub

    End Structure

#End Region

End Class
End Namespace
