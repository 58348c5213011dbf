Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.GLOBAL_

Namespace CalculoAverbSecundario
''' <summary>
''' A course's subject plan, created only through CarregaMatrizDoCurso because the constructor is
''' private. The class also holds shared rules for the year-end outcome and for internal and final
''' grades.
''' </summary>
Public Class MatrizSecArtistico
#Region " Auxiliares "
    ''' <summary>
    ''' Builds one instance so the shared grids hold their outcomes before any shared member is used.
    ''' </summary>
    Shared Sub New()
        Dim inicial As New MatrizSecArtistico()
    End Sub

    ''' <summary>
    ''' The grids are shared but filled by this instance constructor. The shared constructor builds
    ''' one instance, so they hold their outcomes before any shared member is used. Each new
    ''' instance writes the same values again.
    ''' </summary>
    Private Sub New()
        ListaMatrizes = New List(Of Matriz)()

        '' passagem maximo uma segunda oportunidade com Exame
        GrelhaAverb12(0, 0) = AverbFinalMatricula.Concluiu
        GrelhaAverb12(0, 1) = AverbFinalMatricula.SituacaoPendente
        GrelhaAverb12(0, 2) = AverbFinalMatricula.SituacaoPendente

        ' Any negative in year 12 means NaoConcluiu, whatever the exam count.
        GrelhaAverb12(1, 0) = AverbFinalMatricula.NaoConcluiu
        GrelhaAverb12(1, 1) = AverbFinalMatricula.NaoConcluiu
        GrelhaAverb12(1, 2) = AverbFinalMatricula.NaoConcluiu

        GrelhaAverb12(2, 0) = AverbFinalMatricula.NaoConcluiu
        GrelhaAverb12(2, 1) = AverbFinalMatricula.NaoConcluiu
        GrelhaAverb12(2, 2) = AverbFinalMatricula.NaoConcluiu


        '' passagem maximo 2 oportunidades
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

        ' Row 3 covers three or more negatives, and all of them give NaoTransita.
        GrelhaAverb1011(3, 0) = AverbFinalMatricula.NaoTransita
        GrelhaAverb1011(3, 1) = AverbFinalMatricula.NaoTransita
        GrelhaAverb1011(3, 2) = AverbFinalMatricula.NaoTransita
        GrelhaAverb1011(3, 3) = AverbFinalMatricula.NaoTransita
    End Sub

    ''' <summary>
    ''' Outcome grid for year 12, indexed (negatives, exams), with both counts capped at 2. The
    ''' declared upper bound of 3 leaves row and column 3 unused. Only zero negatives can finish:
    ''' with no exams the course is Concluiu, with one or more exams it is SituacaoPendente, and any
    ''' negative gives NaoConcluiu whatever the exam count.
    ''' </summary>
    Private Shared GrelhaAverb12(3, 3) As AverbFinalMatricula
    ''' <summary>
    ''' Outcome grid for years 10 and 11, indexed (negatives, exams), with both counts capped at 3.
    ''' The declared upper bound of 4 leaves row and column 4 unused. Three or more negatives never
    ''' pass. Otherwise the student passes while negatives plus exams is at most 2, and is pending
    ''' above that. Example: 1 negative and 2 exams sum to 3, so (1, 2) is SituacaoPendente.
    ''' </summary>
    Private Shared GrelhaAverb1011(4, 4) As AverbFinalMatricula
#End Region

    ''' <summary>
    ''' The row is the count of negative grades and the column is the count of exams. Counts beyond
    ''' the grid fold into the last row or column, so 5 exams in year 11 reads column 3. Counts are
    ''' capped only from above: a negative count gives an index below zero and throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Shared Function CalculaAverbamentoMatricula(ByVal ano As Anos, ByVal nExames As Integer, ByVal nNegativas As Integer) As AverbFinalMatricula
        ' Min over the two-element array does the capping. For example, nNegativas = 4 reads row
        ' 2, the same row as exactly 2 negatives.
        If ano = Anos.Doze Then Return GrelhaAverb12({nNegativas, 2}.Min(), {nExames, 2}.Min())
        ' Every ano other than Doze falls through to this grid, not just Dez and Onze. Example:
        ' Onze with 0 negatives and 3 exams reads (0, 3), which is SituacaoPendente.
        Return GrelhaAverb1011({nNegativas, 3}.Min(), {nExames, 3}.Min())
    End Function


#Region " Matrizes "
    Public Property CodigoCurso As Integer
    ''' <summary>
    ''' The order of entries matters only for First-based lookups, and only when a subject is listed
    ''' twice.
    ''' </summary>
    Public Property ListaMatrizes As List(Of Matriz)

    ''' <summary>
    ''' One subject of a course plan, with the school years it is offered in. It is a value type, so
    ''' First and Exists work on copies, but ListaAnosOferecido inside a copy still refers to the
    ''' same list.
    ''' </summary>
    Structure Matriz
        Public Property Disciplina As DTODisciplina
        Public Property ListaAnosOferecido As List(Of Anos)


        ''' <summary>
        ''' The years are copied into a new list, so later changes to the caller's array do not
        ''' reach the plan. A Nothing argument makes the List constructor throw.
        ''' </summary>
        Sub New(ByVal ID As Integer, ByVal IDGrupo As Integer, ByVal IDTipo As Integer, ByVal ListaAnosOferecido As IEnumerable(Of Anos))
            Me.Disciplina = New DTODisciplina(ID, IDGrupo, IDTipo)
            Me.ListaAnosOferecido = New List(Of Anos)(ListaAnosOferecido)
        End Sub
    End Structure

    ''' <summary>
    ''' Maps an internal course code to its plan and returns Nothing for any other code, so callers
    ''' must check the result before use. Each call builds a new instance with fresh lists, so
    ''' changes to one plan do not reach another.
    ''' </summary>
    Public Shared Function CarregaMatrizDoCurso(ByVal codigoInterno As Integer) As MatrizSecArtistico
        Select Case codigoInterno
            Case 340 : Return DesignDeComunicacao()
            Case 341 : Return DesignProduto()
            Case 342 : Return ProducaoArtistica()
            Case 343 : Return ComunicacaoAudio_Visual()
            Case 344 : Return SecundarioDanca()
            Case 345 : Return SecundarioMusica()
            Case 346 : Return SecundarioCanto()
            Case 347 : Return SecundarioCantoGregoriano()

            ' Codes 639 to 642 have their own builders, which add subjects 460 and 1006 that the
            ' builders for 340 to 343 do not include.
            Case 639 : Return DesignDeComunicacao2022()
            Case 640 : Return DesignProduto2022()
            Case 641 : Return ProducaoArtistica2022()
            Case 642 : Return ComunicacaoAudio_Visual2022()
            ' Codes 643 to 646 reuse the builders for 344 to 347, so the returned plan carries
            ' CodigoCurso 344 to 347 rather than the code that was asked for.
            Case 643 : Return SecundarioDanca()
            Case 644 : Return SecundarioMusica()
            Case 645 : Return SecundarioCanto()
            Case 646 : Return SecundarioCantoGregoriano()


            ' Unknown codes, including 0 and negative values, end here.
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Subjects 13 to 16 appear once for each of the groups 25, 26 and 43. Entries with the same ID
    ''' and a different IDGrupo are separate list items, and which one a lookup finds depends on how
    ''' DTODisciplina compares. All of them run only in years 10 and 11, so DisciplinaTerminal
    ''' treats year 11 as their last year.
    ''' </summary>
    Private Shared Function DesignDeComunicacao() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 340

        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Português
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '3. Inglês
        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '5. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze})) '6. Oficina de Projecto

        ' The sign-language subject is added only when subject 20001 has that exact name. This
        ' constructs a Disciplina for 20001 on every plan build.
        If VerificaLGPArroio() Then
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio()) '7-Língua Gestual Portuguesa
        End If

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze})) '4. Espanhol

        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '1.B - Literatura Portuguesa

        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(189, 0, 23, {Anos.Onze, Anos.Doze})) '9. Geografia
        matrizCurso.ListaMatrizes.Add(New Matriz(495, 0, 25, {Anos.Onze, Anos.Doze})) '9. Geografia

        matrizCurso.ListaMatrizes.Add(New Matriz(5, 0, 24, {Anos.Onze, Anos.Doze})) '10. Biologia

        matrizCurso.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia A
        matrizCurso.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia

        matrizCurso.ListaMatrizes.Add(New Matriz(497, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Existência
        matrizCurso.ListaMatrizes.Add(New Matriz(498, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Livre Escolha

        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC

        ' Entries offered only in Doze are terminal in year 12 and are never offered in years 10
        ' or 11.
        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze})) '13. Projecto de Tecnologias

        Return matrizCurso
    End Function

    Private Shared Function DesignDeComunicacao2022() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 639

        matrizCurso.ListaMatrizes.Add(New Matriz(5, 0, 24, {Anos.Onze, Anos.Doze})) '10. Biologia

        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação


        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '1.B - Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Português
        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze})) '4. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(189, 0, 23, {Anos.Onze, Anos.Doze})) '9. Geografia


        matrizCurso.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '3. Inglês


        matrizCurso.ListaMatrizes.Add(New Matriz(460, 0, 26, {Anos.Onze, Anos.Doze})) '17. Prod.Oral de Inglês

        matrizCurso.ListaMatrizes.Add(New Matriz(495, 0, 24, {Anos.Onze, Anos.Doze})) '9. Geografia
        matrizCurso.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(497, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Existência
        matrizCurso.ListaMatrizes.Add(New Matriz(498, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Livre Escolha


        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze})) '13. Projecto de Tecnologias


        matrizCurso.ListaMatrizes.Add(New Matriz(1006, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '16. Ent.Mundo Trab.

        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze})) '6. Oficina de Projecto

        If VerificaLGPArroio() Then
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio()) '7-Língua Gestual Portuguesa
        End If

        Return matrizCurso
    End Function

    Private Shared Function DesignProduto() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 341

        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Português
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '3. Inglês
        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '5. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze})) '6. Oficina de Projecto

        If VerificaLGPArroio() Then
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio()) '7-Língua Gestual Portuguesa
        End If


        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze})) '4. Espanhol

        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '1.B - Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(189, 0, 23, {Anos.Onze, Anos.Doze})) '9. Geografia
        matrizCurso.ListaMatrizes.Add(New Matriz(495, 0, 24, {Anos.Onze, Anos.Doze})) '9. Geografia
        matrizCurso.ListaMatrizes.Add(New Matriz(5, 0, 24, {Anos.Onze, Anos.Doze})) '10. Biologia
        matrizCurso.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia A
        matrizCurso.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11.Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(497, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Existência
        matrizCurso.ListaMatrizes.Add(New Matriz(498, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Livre Escolha
        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC
        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze})) '13. Projecto de Tecnologias
        Return matrizCurso
    End Function
    Private Shared Function DesignProduto2022() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 640

        matrizCurso.ListaMatrizes.Add(New Matriz(5, 0, 24, {Anos.Onze, Anos.Doze})) '10. Biologia

        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação


        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '1.B - Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Português
        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze})) '4. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(189, 0, 23, {Anos.Onze, Anos.Doze})) '9. Geografia


        matrizCurso.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '3. Inglês


        matrizCurso.ListaMatrizes.Add(New Matriz(460, 0, 26, {Anos.Onze, Anos.Doze})) '17. Prod.Oral de Inglês

        matrizCurso.ListaMatrizes.Add(New Matriz(495, 0, 24, {Anos.Onze, Anos.Doze})) '9. Geografia
        matrizCurso.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(497, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Existência
        matrizCurso.ListaMatrizes.Add(New Matriz(498, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Livre Escolha


        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze})) '13. Projecto de Tecnologias


        matrizCurso.ListaMatrizes.Add(New Matriz(1006, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '16. Ent.Mundo Trab.

        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze})) '6. Oficina de Projecto

        If VerificaLGPArroio() Then
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio()) '7-Língua Gestual Portuguesa
        End If


        Return matrizCurso
    End Function

    Private Shared Function ProducaoArtistica() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 342

        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Português
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '3. Inglês
        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '5. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze})) 'Oficina de Projecto Interdisciplinar

        If VerificaLGPArroio() Then
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio()) '7-Língua Gestual Portuguesa
        End If

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze})) '4. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '1.B - Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(189, 0, 23, {Anos.Onze, Anos.Doze})) '9. Geografia
        matrizCurso.ListaMatrizes.Add(New Matriz(495, 0, 24, {Anos.Onze, Anos.Doze})) '9. Geografia
        matrizCurso.ListaMatrizes.Add(New Matriz(5, 0, 24, {Anos.Onze, Anos.Doze})) '10. Biologia
        matrizCurso.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia A
        matrizCurso.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(497, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Existência
        matrizCurso.ListaMatrizes.Add(New Matriz(498, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Livre Escolha

        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC
        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze})) '13. Projecto de Tecnologias

        Return matrizCurso
    End Function

    Private Shared Function ProducaoArtistica2022() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 641

        matrizCurso.ListaMatrizes.Add(New Matriz(5, 0, 24, {Anos.Onze, Anos.Doze})) '10. Biologia

        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação


        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '1.B - Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Português
        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze})) '4. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(189, 0, 23, {Anos.Onze, Anos.Doze})) '9. Geografia


        matrizCurso.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '3. Inglês


        matrizCurso.ListaMatrizes.Add(New Matriz(460, 0, 26, {Anos.Onze, Anos.Doze})) '17. Prod.Oral de Inglês

        matrizCurso.ListaMatrizes.Add(New Matriz(495, 0, 24, {Anos.Onze, Anos.Doze})) '9. Geografia
        matrizCurso.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(497, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Existência
        matrizCurso.ListaMatrizes.Add(New Matriz(498, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Livre Escolha


        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze})) '13. Projecto de Tecnologias


        matrizCurso.ListaMatrizes.Add(New Matriz(1006, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '16. Ent.Mundo Trab.

        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze})) '6. Oficina de Projecto


        If VerificaLGPArroio() Then
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio()) '7-Língua Gestual Portuguesa
        End If

        Return matrizCurso
    End Function

    Private Shared Function ComunicacaoAudio_Visual() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 343

        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Português
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '3. Inglês
        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '5. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze})) '6. Oficina de Projecto

        If VerificaLGPArroio() Then
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio()) '7-Língua Gestual Portuguesa
        End If

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação


        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze})) '4. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '1.B - Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(499, 0, 23, {Anos.Onze, Anos.Doze})) '9. Geografia B 
        matrizCurso.ListaMatrizes.Add(New Matriz(260, 0, 24, {Anos.Onze, Anos.Doze})) '10. Física e Química 
        matrizCurso.ListaMatrizes.Add(New Matriz(5, 0, 24, {Anos.Onze, Anos.Doze})) '10. Biologia
        matrizCurso.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia A
        matrizCurso.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11.Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(497, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Existência
        matrizCurso.ListaMatrizes.Add(New Matriz(498, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Livre Escolha
        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC
        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze})) '13. Projecto de Tecnologias


        Return matrizCurso
    End Function

    Private Shared Function ComunicacaoAudio_Visual2022() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 642

        matrizCurso.ListaMatrizes.Add(New Matriz(5, 0, 24, {Anos.Onze, Anos.Doze})) '10. Biologia

        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC

        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação


        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze})) '6.b. Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze})) '6.c. Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze})) '6.d. Tecnologia da Comunicação

        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '1.B - Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Português
        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze})) '4. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(214, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(260, 0, 24, {Anos.Onze, Anos.Doze})) '10. Física e Química 
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '3. Inglês


        matrizCurso.ListaMatrizes.Add(New Matriz(460, 0, 26, {Anos.Onze, Anos.Doze})) '17. Prod.Oral de Inglês


        matrizCurso.ListaMatrizes.Add(New Matriz(496, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) '11. Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(497, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Existência
        matrizCurso.ListaMatrizes.Add(New Matriz(498, 0, 26, {Anos.Onze, Anos.Doze})) '12. Fil. Livre Escolha
        matrizCurso.ListaMatrizes.Add(New Matriz(499, 0, 23, {Anos.Onze, Anos.Doze})) '9. Geografia B


        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze})) '13. Projecto de Tecnologias


        matrizCurso.ListaMatrizes.Add(New Matriz(1006, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '16. Ent.Mundo Trab.

        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})) '2. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze})) '6. Oficina de Projecto


        If VerificaLGPArroio() Then
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio()) '7-Língua Gestual Portuguesa
        End If

        Return matrizCurso
    End Function


#End Region


#Region "Cursos - Vocacionais de Música..."
    Private Shared Function SecundarioDanca() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 344

        '1.A - Português
        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '2. Inglês
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '4. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))

        'Oficina de Projecto Interdisciplinar
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze}))

        If VerificaLGPArroio() Then
            'Língua Gestual Portuguesa
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze}))

        '5. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze}))

        '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze}))

        '10 Ou 11
        matrizCurso.ListaMatrizes.Add(New Matriz(53, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) ' 53	10	Biologia

        matrizCurso.ListaMatrizes.Add(New Matriz(57, 0, 26, {Anos.Dez, Anos.Onze, Anos.Doze})) '17 Ou 18 Fil. Mat. Trigonometria
        '11	Economia
        matrizCurso.ListaMatrizes.Add(New Matriz(503, 0, 26, {Anos.Dez, Anos.Onze, Anos.Doze}))

        matrizCurso.ListaMatrizes.Add(New Matriz(408, 0, 26, {Anos.Onze, Anos.Doze})) 'Fil Existência
        matrizCurso.ListaMatrizes.Add(New Matriz(409, 0, 26, {Anos.Onze, Anos.Doze})) 'Fil. Livre Escolha
        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC


        'Projecto de Tecnologias
        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze}))

        Return matrizCurso
    End Function

    Private Shared Function SecundarioMusica() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 345

        '1.A - Português
        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '2. Inglês
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '4. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))


        'Oficina de Projecto Interdisciplinar
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze}))

        If VerificaLGPArroio() Then
            'Língua Gestual Portuguesa
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze}))

        '5. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze}))

        '1.B - Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))

        '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze}))


        matrizCurso.ListaMatrizes.Add(New Matriz(47, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) ' 55 11	Geografia C  
        matrizCurso.ListaMatrizes.Add(New Matriz(1101, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) ' Física E Química Aplicada = 1101
        matrizCurso.ListaMatrizes.Add(New Matriz(312, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze})) ' 312 - Psicologia B          
        matrizCurso.ListaMatrizes.Add(New Matriz(56, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) ' 11; Economia C

        matrizCurso.ListaMatrizes.Add(New Matriz(317, 0, 24, {Anos.Dez, Anos.Onze, Anos.Doze})) ' Formação Musical 
        matrizCurso.ListaMatrizes.Add(New Matriz(317, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) ' Formação Musical 
        matrizCurso.ListaMatrizes.Add(New Matriz(408, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze}))
        matrizCurso.ListaMatrizes.Add(New Matriz(49, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze})) ' Sequências Matemáticas
        matrizCurso.ListaMatrizes.Add(New Matriz(1101, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze}))

        matrizCurso.ListaMatrizes.Add(New Matriz(410, 0, 26, {Anos.Onze, Anos.Doze})) ' Disciplina de Filosofia Impro
        matrizCurso.ListaMatrizes.Add(New Matriz(309, 0, 26, {Anos.Onze, Anos.Doze}))
        matrizCurso.ListaMatrizes.Add(New Matriz(319, 0, 26, {Anos.Onze, Anos.Doze})) 'Música Moderna         
        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC

        'Projecto de Tecnologias
        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze}))
        Return matrizCurso
    End Function
    Private Shared Function SecundarioCanto() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 346

        '1.A - Português
        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '2. Inglês
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '4. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))


        'Oficina de Projecto Interdisciplinar
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze}))

        If VerificaLGPArroio() Then
            'Língua Gestual Portuguesa
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze}))

        '5. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze}))

        '1. Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))

        '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze}))

        '10 Ou 11
        matrizCurso.ListaMatrizes.Add(New Matriz(47, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze}))
        ' 312 - Psicologia B          
        matrizCurso.ListaMatrizes.Add(New Matriz(312, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze}))

        matrizCurso.ListaMatrizes.Add(New Matriz(313, 0, 26, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '11.	Sequências matemáticas 
        matrizCurso.ListaMatrizes.Add(New Matriz(49, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze}))
        matrizCurso.ListaMatrizes.Add(New Matriz(1101, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze}))


        ' 15	Ou 19 House Ensemble
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 0, 26, {Anos.Dez, Anos.Onze, Anos.Doze}))

        matrizCurso.ListaMatrizes.Add(New Matriz(504, 0, 26, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '15	Contraponto 11	Latim 
        matrizCurso.ListaMatrizes.Add(New Matriz(505, 0, 26, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '15	Harmonia 11	Russo
        matrizCurso.ListaMatrizes.Add(New Matriz(506, 0, 26, {Anos.Onze, Anos.Doze}))

        '15 Musica Moderna 11	Música Moderna
        matrizCurso.ListaMatrizes.Add(New Matriz(319, 0, 26, {Anos.Onze, Anos.Doze}))
        ' 17	Literatura Musical	12	Literatura Musical	0
        matrizCurso.ListaMatrizes.Add(New Matriz(507, 0, 26, {Anos.Dez, Anos.Onze, Anos.Doze}))
        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC


        'Projecto de Tecnologias
        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze}))

        Return matrizCurso
    End Function

    Private Shared Function SecundarioCantoGregoriano() As MatrizSecArtistico
        Dim matrizCurso As New MatrizSecArtistico()
        matrizCurso.CodigoCurso = 347

        '1.A - Português
        matrizCurso.ListaMatrizes.Add(New Matriz(168, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '2. Inglês
        matrizCurso.ListaMatrizes.Add(New Matriz(379, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '4. Matemática
        matrizCurso.ListaMatrizes.Add(New Matriz(1019, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))


        'Oficina de Projecto Interdisciplinar
        matrizCurso.ListaMatrizes.Add(New Matriz(1022, 0, 1, {Anos.Dez, Anos.Onze, Anos.Doze}))

        If VerificaLGPArroio() Then
            'Língua Gestual Portuguesa
            matrizCurso.ListaMatrizes.Add(GetMatrizLGPArroio())
        End If

        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.b) Design
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 25, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.c) Imagem Multimédia e Multiplataforma
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 26, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(13, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(14, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(15, 43, 22, {Anos.Dez, Anos.Onze}))
        '(6.d) Tecnologia da Comunicação
        matrizCurso.ListaMatrizes.Add(New Matriz(16, 43, 22, {Anos.Dez, Anos.Onze}))

        '5. Espanhol
        matrizCurso.ListaMatrizes.Add(New Matriz(185, 0, 21, {Anos.Dez, Anos.Onze}))

        '1. Literatura Portuguesa
        matrizCurso.ListaMatrizes.Add(New Matriz(20, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze}))

        '9. Geografia A
        matrizCurso.ListaMatrizes.Add(New Matriz(216, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze}))

        '10 Ou 11
        matrizCurso.ListaMatrizes.Add(New Matriz(47, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze}))
        ' 312 - Psicologia B          
        matrizCurso.ListaMatrizes.Add(New Matriz(312, 0, 23, {Anos.Dez, Anos.Onze, Anos.Doze}))


        matrizCurso.ListaMatrizes.Add(New Matriz(314, 0, 24, {Anos.Dez, Anos.Onze, Anos.Doze}))
        '11.	Sequências matemáticas 
        matrizCurso.ListaMatrizes.Add(New Matriz(49, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze}))
        matrizCurso.ListaMatrizes.Add(New Matriz(1101, 0, 25, {Anos.Dez, Anos.Onze, Anos.Doze}))

        matrizCurso.ListaMatrizes.Add(New Matriz(501, 0, 24, {Anos.Dez, Anos.Onze, Anos.Doze}))

        matrizCurso.ListaMatrizes.Add(New Matriz(319, 0, 26, {Anos.Onze, Anos.Doze}))
        matrizCurso.ListaMatrizes.Add(New Matriz(508, 0, 26, {Anos.Onze, Anos.Doze}))
        matrizCurso.ListaMatrizes.Add(New Matriz(12, 0, 27, {Anos.Dez, Anos.Onze, Anos.Doze})) '14. EMRC


        'Projecto de Tecnologias
        matrizCurso.ListaMatrizes.Add(New Matriz(502, 0, 28, {Anos.Doze}))

        Return matrizCurso
    End Function
#End Region


    ''' <summary>
    ''' True only when subject 20001's NomeExtenso equals this text. Any other name leaves the
    ''' subject out of every course plan.
    ''' </summary>
    Private Shared Function VerificaLGPArroio() As Boolean
        Dim disciplina As New Disciplina(20001)
        If disciplina.NomeExtenso <> "Língua Gestual Portuguesa" Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Sign language is offered in all three years, with group 0 and IDTipo 21, so it becomes
    ''' terminal only in year 12.
    ''' </summary>
    Private Shared Function GetMatrizLGPArroio() As Matriz
        Return New Matriz(20001, 0, 21, {Anos.Dez, Anos.Onze, Anos.Doze})
    End Function

    ''' <summary>
    ''' Adiciona as disciplinas com ofertas na Escola como disciplinas vocacionais
    ''' </summary>
    ''' <remarks>Adaptação da função original daluno </remarks>
    Public Sub AdicionaOfertaEscolaCurso(ByVal disciplinasMatricula As List(Of DTODisciplinasDaMatricula))

        ' Adds every enrolment subject not yet in the plan, of any type. Subjects already present
        ' keep their own years. Exists checks the list as it grows, so a subject repeated in the
        ' input is added only once. A Nothing list throws when enumerated.
        For Each disciplinaOferta As DTODisciplinasDaMatricula In disciplinasMatricula
            If Not Me.ListaMatrizes.Exists(Function(x) x.Disciplina = disciplinaOferta.Disciplina) Then
                ' Years are fixed to Onze and Doze, so for these entries DisciplinaTerminal gives
                ' year 12 and DisciplinaOferecida is False for year 10.
                Me.ListaMatrizes.Add(New MatrizSecArtistico.Matriz(disciplinaOferta.Disciplina.ID, disciplinaOferta.Disciplina.IDGrupo, disciplinaOferta.Disciplina.IDTipo, {Anos.Onze, Anos.Doze}))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adiciona as disciplinas com ofertas na Escola como disciplinas vocacionais
    ''' </summary>
    ''' <remarks>Adaptação da função original daluno </remarks>
    Public Sub AdicionaOfertaEscolaCurso(ByVal disciplinasHabilitacoes As List(Of DTODisciplinaDaHabilitacao), idAluno As Integer)
        ' Unlike the other overload, only types 24 and 26 are taken, and their years come from the
        ' per-student offer config. Subjects already in the plan are left unchanged and load no
        ' config.
        For Each disciplinaHab As DTODisciplinaDaHabilitacao In disciplinasHabilitacoes
            ' Other IDTipo values are skipped even when they are missing from the plan.
            If MilaLia.Core.Extensions.Collections.Lists.IsIn(disciplinaHab.Disciplina.IDTipo, {24, 26}) Then
                If Not Me.ListaMatrizes.Exists(Function(x) x.Disciplina = disciplinaHab.Disciplina) Then
                    ' One config load per subject added, keyed by the student and by the subject's
                    ' ID and IDTipo.
                    Dim config As ConfigOfertasArticulado.Config = ConfigOfertasArticulado.LoadConfig(idAluno, disciplinaHab.Disciplina.ID, disciplinaHab.Disciplina.IDTipo)
                    ' Years are appended in the order 10, 11, 12. If no offer flag is set the
                    ' entry gets an empty list, and both DisciplinaOferecida and
                    ' DisciplinaTerminal return False for it.
                    Dim lstAnos As New List(Of Anos)
                    If config.Oferta10 Then
                        lstAnos.Add(Anos.Dez)
                    End If
                    If config.Oferta11 Then
                        lstAnos.Add(Anos.Onze)
                    End If
                    If config.Oferta12 Then
                        lstAnos.Add(Anos.Doze)
                    End If
                    Me.ListaMatrizes.Add(New MatrizSecArtistico.Matriz(disciplinaHab.Disciplina.ID, disciplinaHab.Disciplina.IDGrupo, disciplinaHab.Disciplina.IDTipo, lstAnos.ToArray()))
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Throws InvalidOperationException when the subject is not in the plan. The returned list is
    ''' the plan's own list, not a copy, so adding to it changes the plan. If a subject is listed
    ''' twice, only the first entry's years are seen.
    ''' </summary>
    Public Function DaListaAnosDisciplina(ByVal disciplina As DTODisciplina) As List(Of Anos)
        Return Me.ListaMatrizes.First(Function(x) x.Disciplina = disciplina).ListaAnosOferecido
    End Function
    ''' <summary>
    ''' Throws in the same way as DaListaAnosDisciplina for a subject that is not in the plan.
    ''' </summary>
    Public Function DisciplinaOferecida(ByVal disciplina As DTODisciplina, ByVal ano As Anos) As Boolean
        Return Me.DaListaAnosDisciplina(disciplina).Contains(ano)
    End Function
    ''' <summary>
    ''' True when ano is the latest year the subject is offered. Max compares the underlying values
    ''' of Anos, so this relies on Dez, Onze and Doze rising in that order. Example: {Dez, Onze} is
    ''' terminal at Onze.
    ''' </summary>
    Public Function DisciplinaTerminal(ByVal disciplina As DTODisciplina, ByVal ano As Anos) As Boolean
        Dim listaAnos = Me.DaListaAnosDisciplina(disciplina)
        ' An empty year list, which config-driven entries can have, returns False here instead of
        ' letting Max throw on an empty sequence. A subject absent from the plan still throws
        ' inside DaListaAnosDisciplina.
        If listaAnos Is Nothing OrElse listaAnos.Count = 0 Then Return False
        Return listaAnos.Max() = ano
    End Function
    ''' <summary>
    ''' Calcula a CIF da Disciplina 
    ''' </summary>
    Public Shared Function CalculaCIFDaDisciplina(nota10 As String, nota11 As String, nota12 As String, nArredondamento As Integer, nAnosDisciplina As Integer) As Double
        ' Averages the yearly internal grades that are numeric and above zero. It returns 0 to
        ' mean "cannot compute" when no grade qualifies or when the number of qualifying grades
        ' differs from the expected number of years. Example: "12", "13", "15" over 3 years gives
        ' 40 / 3 = 13.33..., which is then passed to Arredonda with nArredondamento.
        Dim servicoUtil As New UtilService

        Dim nNotasValidas As Integer = 0
        ' A grade counts only when IsNumeric accepts it and it is above zero; "0", a negative
        ' value or a text grade leaves the count unchanged. IsNumeric and CDbl read the text with
        ' the current culture, so the accepted decimal separator follows that culture.
        If IsNumeric(nota10) AndAlso CDbl(nota10) > 0 Then nNotasValidas += 1
        If IsNumeric(nota11) AndAlso CDbl(nota11) > 0 Then nNotasValidas += 1
        If IsNumeric(nota12) AndAlso CDbl(nota12) > 0 Then nNotasValidas += 1

        ' "E" and "E)" each lower the expected number of years by one, so a year marked this way
        ' is not required to have a grade. Example: nAnosDisciplina 3 with nota10 = "E" needs
        ' exactly two numeric grades, in years 11 and 12. These adjustments must run before the
        ' comparison below.
        If {"E", "E)"}.Contains(nota10) Then nAnosDisciplina -= 1
        If {"E", "E)"}.Contains(nota11) Then nAnosDisciplina -= 1
        If {"E", "E)"}.Contains(nota12) Then nAnosDisciplina -= 1

        ' Returning here also keeps the division below from dividing by zero, including when the
        ' "E" marks bring the expected years down to 0.
        If nNotasValidas = 0 Then Return 0
        ' A year that should have a grade but lacks one, or a grade beyond the expected years,
        ' makes the result 0 rather than an average of the others. Example: nAnosDisciplina 3 with
        ' only two numeric grades returns 0.
        If nNotasValidas <> nAnosDisciplina Then Return 0

        'Calcula CIF da Disciplina/AA 
        Dim CIF As Double = (servicoUtil.CDouble(nota10) + servicoUtil.CDouble(nota11) + servicoUtil.CDouble(nota12)) / nNotasValidas

        Return UtilService.Arredonda(CIF, nArredondamento)
    End Function

    ''' <summary>
    ''' Calcula classificação final de disciplina com base nas notas do bienio avaliação interna e exame
    ''' </summary>
    Public Shared Function CalculaCFDComExame(cif As Decimal, notaExame As Decimal) As Integer
        ' The CIF is rounded to a whole grade before weighting, and the weighted sum is rounded
        ' again, so the order of steps changes results. Example: cif 13.4 with exam 14 gives 13 *
        ' 0.7 + 4.2 = 13.3, so 13. Weighting the unrounded 13.4 would give 13.58, so 14.
        Dim dPartePercentualCIF As Decimal = Math.Round(cif, MidpointRounding.AwayFromZero) * 0.7D
        ' notaExame is weighted exactly as given, so it must be on the same scale as cif. The two
        ' weights add up to 1 and the parts are summed directly.
        Dim dPartePercentualExame As Decimal = notaExame * 0.3D
        ' AwayFromZero sends positive halves up, so 12.5 becomes 13, where the default banker's
        ' rounding would give 12. The rounded Decimal is already whole, so narrowing it to Integer
        ' loses nothing.
        Dim calcCFD As Integer = Math.Round(dPartePercentualCIF + dPartePercentualExame, MidpointRounding.AwayFromZero)

        Return calcCFD
    End Function

End Class
End Namespace
