' Builds a per-student enrolment grid for a class and its list of up to twenty curricular offers,
' plus the lookup lists that feed it. DaListaValoresOfertaCurricular produces the padded offer
' list that GeraPautaDaTurma walks. GeraPautaDaTurma queries each student's enrolment lines
' through SubSonic, encodes every value into one comma-separated string per student, splits it
' again and hands the 65 fields to a DTOPautadaTurma. GeraPautaDaTurmaDataSet copies those DTOs
' into the 65-column table from InicializaPautaTurmaDisciplinas, so that column order, the DTO
' constructor order and the string layout must stay aligned. The remaining methods are
' single-query lookups.
Imports BriteRix.DALDTOs
Imports SubSonic
Imports SubSonic.Utilities
Imports System.Data.SqlClient
Imports System.Data
Imports MilaLia.Core.Ext
Namespace DAL
Partial Public Class MatriculaService
    ''' <summary>
    ''' Shared helper instance; GeraPautaDaTurma uses it to compute each student's age.
    ''' </summary>
    Private ServicoUtil As New UtilService()

    Public Function DaIDAlunoPelaMatricula(ByVal idMatricula As Int32) As Integer
        ' Loads the enrolment record by its primary key through the SubSonic active-record
        ' constructor and returns the student it belongs to.
        Dim Obj As New Matricula(idMatricula)
        Return Obj.Fk_Aluno
    End Function

    Public Function InicializaPautaTurmaDisciplinas() As DataTable
        ' Defines 65 columns in the exact order GeraPautaDaTurmaDataSet passes values to Rows.Add:
        ' five identity columns, twenty T/S integer pairs and twenty OCLM strings. Adding,
        ' removing or reordering a column here shifts every value after it.
        Dim laDTTable As New DataTable
        'cria as colunas da DT de alunos Carteirinhas
        laDTTable.Columns.Add("Processo", GetType(System.Int32))
        laDTTable.Columns.Add("NumeroOrdemTurma", GetType(System.Int32))
        laDTTable.Columns.Add("Nome", GetType(System.String))
        laDTTable.Columns.Add("NomeAbreviado", GetType(System.String))
        laDTTable.Columns.Add("Idade", GetType(System.Int32))
        laDTTable.Columns.Add("T1", GetType(System.Int32))
        laDTTable.Columns.Add("S1", GetType(System.Int32))
        laDTTable.Columns.Add("T2", GetType(System.Int32))
        laDTTable.Columns.Add("S2", GetType(System.Int32))
        laDTTable.Columns.Add("T3", GetType(System.Int32))
        laDTTable.Columns.Add("S3", GetType(System.Int32))
        laDTTable.Columns.Add("T4", GetType(System.Int32))
        laDTTable.Columns.Add("S4", GetType(System.Int32))
        laDTTable.Columns.Add("T5", GetType(System.Int32))
        laDTTable.Columns.Add("S5", GetType(System.Int32))
        laDTTable.Columns.Add("T6", GetType(System.Int32))
        laDTTable.Columns.Add("S6", GetType(System.Int32))
        laDTTable.Columns.Add("T7", GetType(System.Int32))
        laDTTable.Columns.Add("S7", GetType(System.Int32))
        laDTTable.Columns.Add("T8", GetType(System.Int32))
        laDTTable.Columns.Add("S8", GetType(System.Int32))
        laDTTable.Columns.Add("T9", GetType(System.Int32))
        laDTTable.Columns.Add("S9", GetType(System.Int32))
        laDTTable.Columns.Add("T10", GetType(System.Int32))
        laDTTable.Columns.Add("S10", GetType(System.Int32))
        laDTTable.Columns.Add("T11", GetType(System.Int32))
        laDTTable.Columns.Add("S11", GetType(System.Int32))
        laDTTable.Columns.Add("T12", GetType(System.Int32))
        laDTTable.Columns.Add("S12", GetType(System.Int32))
        laDTTable.Columns.Add("T13", GetType(System.Int32))
        laDTTable.Columns.Add("S13", GetType(System.Int32))
        laDTTable.Columns.Add("T14", GetType(System.Int32))
        laDTTable.Columns.Add("S14", GetType(System.Int32))
        laDTTable.Columns.Add("T15", GetType(System.Int32))
        laDTTable.Columns.Add("S15", GetType(System.Int32))
        laDTTable.Columns.Add("T16", GetType(System.Int32))
        laDTTable.Columns.Add("S16", GetType(System.Int32))
        laDTTable.Columns.Add("T17", GetType(System.Int32))
        laDTTable.Columns.Add("S17", GetType(System.Int32))
        laDTTable.Columns.Add("T18", GetType(System.Int32))
        laDTTable.Columns.Add("S18", GetType(System.Int32))
        laDTTable.Columns.Add("T19", GetType(System.Int32))
        laDTTable.Columns.Add("S19", GetType(System.Int32))
        laDTTable.Columns.Add("T20", GetType(System.Int32))
        laDTTable.Columns.Add("S20", GetType(System.Int32))
        laDTTable.Columns.Add("OCLM1", GetType(System.String))
        laDTTable.Columns.Add("OCLM2", GetType(System.String))
        laDTTable.Columns.Add("OCLM3", GetType(System.String))
        laDTTable.Columns.Add("OCLM4", GetType(System.String))
        laDTTable.Columns.Add("OCLM5", GetType(System.String))
        laDTTable.Columns.Add("OCLM6", GetType(System.String))
        laDTTable.Columns.Add("OCLM7", GetType(System.String))
        laDTTable.Columns.Add("OCLM8", GetType(System.String))
        laDTTable.Columns.Add("OCLM9", GetType(System.String))
        laDTTable.Columns.Add("OCLM10", GetType(System.String))
        laDTTable.Columns.Add("OCLM11", GetType(System.String))
        laDTTable.Columns.Add("OCLM12", GetType(System.String))
        laDTTable.Columns.Add("OCLM13", GetType(System.String))
        laDTTable.Columns.Add("OCLM14", GetType(System.String))
        laDTTable.Columns.Add("OCLM15", GetType(System.String))
        laDTTable.Columns.Add("OCLM16", GetType(System.String))
        laDTTable.Columns.Add("OCLM17", GetType(System.String))
        laDTTable.Columns.Add("OCLM18", GetType(System.String))
        laDTTable.Columns.Add("OCLM19", GetType(System.String))
        laDTTable.Columns.Add("OCLM20", GetType(System.String))
        ' Commits the schema so the table starts with no pending row changes.
        laDTTable.AcceptChanges()
        Return laDTTable
    End Function

    ''' <summary>
    ''' Devolve uma lista com os alunos da turma, efectuando o processo para preencher os alunos de cada disciplina
    ''' </summary>
    ''' <param name="IDTurma">ID da turma da pauta</param>
    ''' <param name="ListaOfertaCurrricular">Lista das diciplinas da turma</param>
    ''' <param name="DataParaCalculoIdade">Data para calculo da idade dos alunos</param>
    ''' <returns>Retorna a lista para popular a GRID de Disciplinas da Turma</returns>
    ''' <remarks></remarks>
    Public Function GeraPautaDaTurma(ByVal IDTurma As Int32, ByVal ListaOfertaCurrricular As List(Of String), ByVal DataParaCalculoIdade As Date) As List(Of DTOPautadaTurma)
        Dim ServicoTurma As New TurmaService
        Dim lista As New List(Of DTOPautadaTurma)
        Dim Query_result As DataSet
        Dim Query_resultParaSecreto As DataSet
        Dim linha1 As DataRow
        Dim linha As DataRow
        Dim alunosJaUtilizados As List(Of Integer)
        'Carrega os alunos matriculados na primeira disciplina da turma
        Query_resultParaSecreto = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatricula.Columns.Fk_SituacaoMatricula, Matricula.Columns.Fk_Aluno,
                                              Matricula.Columns.Pk_Matricula, Matricula.Columns.NumeroOrdemTurma).From(Matricula.Schema).
                                              InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                              InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                              Where(OfertaTurno.Columns.Fk_OfertaCurricular).
                                              IsEqualTo(ListaOfertaCurrricular(0)).ExecuteDataSet()
        ' Records every student already placed on the sheet. It is seeded from the first offer's
        ' enrolments, so ListaOfertaCurrricular must hold at least one element; indexing element 0
        ' of an empty list throws.
        alunosJaUtilizados = New List(Of Integer)
        ' The first-offer query also becomes the row source for the whole sheet. Its five columns,
        ' in select order (line, situation, student, enrolment, order number), fix the layout that
        ' rows appended below must follow.
        For Each linha1 In Query_resultParaSecreto.Tables(0).Rows
            alunosJaUtilizados.Add(linha1("FK_Aluno"))
        Next
        'Adiciona um aluno de NA, caso não haja nenhum
        If alunosJaUtilizados.Count = 0 Then
            ' Keeps the list non-empty so the NotIn filter in the next loop always has at least
            ' one value; -1 matches no student.
            alunosJaUtilizados.Add(-1)
        End If

        '***
        ' Acrescenta os alunos das restantes disciplinas que ainda não foram utilizados
        '***
        For i As Integer = 1 To ListaOfertaCurrricular.Count - 1
            ' For each later offer, fetches only students not yet placed. A student enrolled in
            ' several offers therefore appears once, under the first offer in list order that
            ' contains them. Padding entries "0" are queried like any other key.
            Query_result = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatricula.Columns.Fk_SituacaoMatricula, Matricula.Columns.Fk_Aluno,
                                                        Matricula.Columns.Pk_Matricula, Matricula.Columns.NumeroOrdemTurma).From(Matricula.Schema).
                                                    InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                                      InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                                      Where(OfertaTurno.Columns.Fk_OfertaCurricular).
                                                      IsEqualTo(ListaOfertaCurrricular(i)).
                                                      And(Matricula.Columns.Fk_Aluno).NotIn(alunosJaUtilizados).ExecuteDataSet
            For Each linha In Query_result.Tables(0).Rows
                'Adiciona o aluno da disciplina
                alunosJaUtilizados.Add(linha("FK_Aluno"))
                ' Appends the new student to the seed table with the five values in the same
                ' positions as the seed query's columns. The added rows then take part in the
                ' per-student loop below.
                Query_resultParaSecreto.Tables(0).Rows.Add(CInt(linha("Pk_LinhaMatricula")), CInt(linha("Fk_SituacaoMatricula")),
                                              CInt(linha("Fk_Aluno")), CInt(linha("Pk_Matricula")),
                                              CInt(linha("NumeroOrdemTurma")))
            Next

        Next

        ' Marks the appended rows as unchanged; the table is only read from here on.
        Query_resultParaSecreto.AcceptChanges()

        '***
        ' PARA CADA ALUNO FAZ UM LOOP DE DISICIPLINAS PARA VERIFICAR SE ESTA ou não MATRICULADO
        '***
        For Each linha In Query_resultParaSecreto.Tables(0).Rows
            Dim NumeroOrdem As Int32
            Dim NomeAbreviado As String
            Dim Idade As Int32
            Dim entidadeAluno As Entidade
            Dim LinhaNome() As String
            Dim Pauta As String
            Dim posicao As Int32
            Dim Alunos As DataSet
            Dim AlunosAux As List(Of Integer)
            Dim linhaAux As DataRow


            ' Defaults used when data is missing; for example, a student without a usable birth
            ' date keeps age 0.
            Idade = 0
            NomeAbreviado = ""
            Pauta = ""
            NumeroOrdem = 0



            '+++
            ' Carrega os dados do aluno
            '****
            entidadeAluno = New Entidade()
            ' Loads the student entity for this row; its Processo, Nome and DataNascimento feed
            ' the first five fields.
            entidadeAluno.LoadAluno(CInt(linha("Fk_Aluno")))
            ' Age is computed only when the birth date is not DBNull and CDateMinha turns it into
            ' a date; otherwise Idade stays 0.
            If entidadeAluno.DataNascimento IsNot DBNull.Value _
                AndAlso IsDate(UtilService.CDateMinha(entidadeAluno.DataNascimento)) Then
                Idade =
                    ServicoUtil.CalculaIdade(
                        UtilService.CDateMinha(entidadeAluno.DataNascimento),
                        DataParaCalculoIdade)
            End If
            ' Splits the trimmed full name on single spaces. Two consecutive spaces inside the
            ' name produce an empty word, which the rules below treat like any other word.
            LinhaNome = Split(Trim(entidadeAluno.Nome), " ")

            ' Rules by word count: a single word is kept as is, and two words are kept as first
            ' and last. With three or more words, the second word is kept unless it is DE, DA or
            ' DO in any letter case.
            Select Case UBound(LinhaNome)
                Case 0
                    NomeAbreviado = LinhaNome(0)
                Case 1
                    NomeAbreviado = LinhaNome(0) & " " & LinhaNome(UBound(LinhaNome))
                Case Else
                    If UCase(LinhaNome(1)) <> "DE" And
                       UCase(LinhaNome(1)) <> "DA" And
                       UCase(LinhaNome(1)) <> "DO" Then
                        ' Example: "Ana Maria Silva Costa" has UBound 3 and second word MARIA,
                        ' which gives "Ana Maria Costa".
                        NomeAbreviado = LinhaNome(0) & " " & LinhaNome(1) & " " & LinhaNome(UBound(LinhaNome))
                    Else
                        ' Skips the particle and keeps the third word, adding the last word only
                        ' when there are more than three words. "Ana da Silva" gives "Ana Silva",
                        ' and "Joao de Sousa Lima" gives "Joao Sousa Lima".
                        NomeAbreviado = LinhaNome(0) & " " & LinhaNome(2) & If(UBound(LinhaNome) > 2, " " & LinhaNome(UBound(LinhaNome)), "")
                    End If
            End Select

            '#############################################################################################
            '----------------------- MATRICULADO ---------------------------
            'coloca o número de ordem, nome, etc
            '#############################################################################################
            Pauta = entidadeAluno.Processo & "," & linha("NumeroOrdemTurma") & "," & entidadeAluno.Nome & "," & NomeAbreviado & "," & Idade & ""
            ' Pauta already holds fields 0 to 4: processo, order number, full name, abbreviated
            ' name and age. Every value is joined with commas and split again, so a comma inside
            ' the name would shift all later fields and break the CInt conversions. This loop
            ' appends one turno,situation pair per offer, which gives fields 5 to 44 for twenty
            ' offers.
            For posicao = 0 To ListaOfertaCurrricular.Count - 1
                'Verifica se a disciplina é de exclusão de tempos, esta condição é testada directamente porque não pode existir
                'Matricula optativa de exclusão de tempos
                If ListaOfertaCurrricular(posicao) = "0" Then
                    ' A padding slot writes turno 1 and situation 0 without querying.
                    Pauta = Pauta & ",1,0"
                Else
                    'Verifica se existe alguma matricula do aluno na disciplina
                    Alunos =
                        DB.Select(
                            New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy),
                            New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.GroupBy),
                            New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "Fk_SituacaoMatricula", AggregateFunction.GroupBy),
                            New Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", AggregateFunction.GroupBy)).From(Matricula.Schema).
                            InnerJoin(LinhaMatricula.Fk_MatriculaColumn,
                                      Matricula.Pk_MatriculaColumn).
                            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn,
                                      LinhaMatricula.Fk_OfertaTurnoColumn).
                            Where(OfertaTurno.Columns.Fk_OfertaCurricular).
                            IsEqualTo(ListaOfertaCurrricular(posicao)).
                            And(LinhaMatricula.Columns.Fk_Matricula).
                            IsEqualTo(linha("Pk_Matricula")).
                            OrderDesc(LinhaMatricula.Columns.Pk_LinhaMatricula).ExecuteDataSet

                    'Se não existe matricula do aluno na disciplina, então não foi pago ou avaliado
                    If Alunos.Tables(0).Rows.Count = 0 Then
                        ' The query above filters by this offer and this student's enrolment,
                        ' ordered by line key descending, so its first row is the highest
                        ' Pk_LinhaMatricula. When it returns no row, the pair is turno 1 and
                        ' situation 1.
                        Pauta = Pauta & ",1,1"
                    Else
                        'Caso exista, preenche com o turno e a situação da matricula
                        AlunosAux = New List(Of Integer)
                        For Each linhaAux In Alunos.Tables(0).Rows
                            If Not AlunosAux.Contains(CInt(linhaAux("FK_Aluno"))) Then
                                ' Numero comes from the turno offer and the situation from the
                                ' enrolment line.
                                Pauta = Pauta & "," & linhaAux("Numero") & "," & linhaAux("FK_SituacaoMatricula")
                            End If
                            AlunosAux.Add(CInt(linhaAux("FK_Aluno")))
                        Next
                    End If
                End If
            Next


            'SECRETO
            '****************************************************************************************************************
            'preenche os dados das disciplinas
            '------------------------------------------------------
            For posicao = 0 To ListaOfertaCurrricular.Count - 1
                'Verifica se a disciplina é de exclusão de tempos, esta condição é testada directamente porque não pode existir
                'Matricula optativa de exclusão de tempos
                If ListaOfertaCurrricular(posicao) = "0" Then
                    ' A padding slot gets "0#0" as its OCLM value.
                    Pauta = Pauta & ",0#0"
                Else
                    'Verifica se existe alguma matricula do aluno na disciplina
                    Alunos =
                        DB.Select(New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula", AggregateFunction.GroupBy),
                                    New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.GroupBy),
                                    New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "Fk_SituacaoMatricula", AggregateFunction.GroupBy),
                                    New Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", AggregateFunction.GroupBy)
                                   ).From(Matricula.Schema).
                                    InnerJoin(LinhaMatricula.Fk_MatriculaColumn,
                                              Matricula.Pk_MatriculaColumn).
                                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn,
                                              LinhaMatricula.Fk_OfertaTurnoColumn).
                                    Where(OfertaTurno.Columns.Fk_OfertaCurricular).
                                    IsEqualTo(ListaOfertaCurrricular(posicao)).
                                    And(LinhaMatricula.Columns.Fk_Matricula).
                                    IsEqualTo(linha("Pk_Matricula")).
                                    OrderDesc(LinhaMatricula.Columns.Pk_LinhaMatricula).ExecuteDataSet

                    'Se não existe matricula do aluno na disciplina, então não deve ir buscar novos optativos
                    'deve escrever directamente o próprio
                    If Alunos.Tables(0).Rows.Count = 0 Then
                        Pauta = Pauta & "," & ListaOfertaCurrricular(posicao) & "#" & 0
                    Else
                        'Caso exista, preenche com a disciplina e a linha de matricula à qual corresponde
                        AlunosAux = New List(Of Integer)
                        ' Applies the same first-row rule as the first pass, so the OCLM value
                        ' carries the highest enrolment line for the offer, for example "57#812".
                        For Each linhaAux In Alunos.Tables(0).Rows
                            If Not AlunosAux.Contains(CInt(linhaAux("FK_Aluno"))) Then
                                Pauta = Pauta & "," & ListaOfertaCurrricular(posicao) & "#" & linhaAux("Pk_LinhaMatricula")
                            End If
                            AlunosAux.Add(CInt(linhaAux("FK_Aluno")))
                        Next
                    End If
                End If
            Next

            '****************************************************************************************************************
            'Fim do SECRETO

            '#############################################################################################
            '----------------------- FIM MATRICULADO ---------------------------
            '#############################################################################################
            ' Atribui no sitio devido os dados das disciplinas
            Dim rLinha() As String
            ' Splits Pauta back into fields. Indices 0 to 4 are identity fields, 5 to 44 alternate
            ' T and S integers per offer, and 45 to 64 are the offer#line strings. The layout
            ' requires exactly twenty offers: fewer leave indices past the end of the array, and
            ' more push T/S values into the OCLM positions.
            rLinha = Split(Pauta, ",")

            ' Integer fields go through CInt, so each must be numeric text; the OCLM fields stay
            ' strings.
            lista.Add(New DTOPautadaTurma(CInt(rLinha(0)), CInt(rLinha(1)), rLinha(2), rLinha(3), CInt(rLinha(4)),
                                           CInt(rLinha(5)), CInt(rLinha(6)), CInt(rLinha(7)), CInt(rLinha(8)), CInt(rLinha(9)),
                                           CInt(rLinha(10)), CInt(rLinha(11)), CInt(rLinha(12)), CInt(rLinha(13)), CInt(rLinha(14)),
                                           CInt(rLinha(15)), CInt(rLinha(16)), CInt(rLinha(17)), CInt(rLinha(18)), CInt(rLinha(19)),
                                           CInt(rLinha(20)), CInt(rLinha(21)), CInt(rLinha(22)), CInt(rLinha(23)), CInt(rLinha(24)),
                                           CInt(rLinha(25)), CInt(rLinha(26)), CInt(rLinha(27)), CInt(rLinha(28)), CInt(rLinha(29)),
                                           CInt(rLinha(30)), CInt(rLinha(31)), CInt(rLinha(32)), CInt(rLinha(33)), CInt(rLinha(34)),
                                           CInt(rLinha(35)), CInt(rLinha(36)), CInt(rLinha(37)), CInt(rLinha(38)), CInt(rLinha(39)),
                                           CInt(rLinha(40)), CInt(rLinha(41)), CInt(rLinha(42)), CInt(rLinha(43)), CInt(rLinha(44)),
                                           rLinha(45), rLinha(46), rLinha(47), rLinha(48), rLinha(49), rLinha(50),
                                           rLinha(51), rLinha(52), rLinha(53), rLinha(54), rLinha(55), rLinha(56),
                                           rLinha(57), rLinha(58), rLinha(59), rLinha(60), rLinha(61), rLinha(62),
                                           rLinha(63), rLinha(64)))
        Next

        ' Holds one DTO per row of the seed table, in the order students were placed.
        Return lista
    End Function

    Public Function GeraPautaDaTurmaDataSet _
        (ByVal IDTurma As Int32, ByVal ListaOfertaCurrricular As List(Of String),
         ByVal DataParaCalculoIdade As Date) As DataSet

        Dim tabelaPauta As New DataTable
        Dim Ds As New DataSet
        Dim lista As List(Of DTOPautadaTurma)

        ' Takes the 65-column layout whose order matches the Rows.Add argument list below.
        tabelaPauta = InicializaPautaTurmaDisciplinas()

        ' All queries run inside GeraPautaDaTurma; this method only reshapes its DTOs into a
        ' DataSet.
        lista = GeraPautaDaTurma(IDTurma, ListaOfertaCurrricular, DataParaCalculoIdade)

        For Each Item As DTOPautadaTurma In lista
            ' Values are passed by position, so they must follow the column order from
            ' InicializaPautaTurmaDisciplinas exactly.
            tabelaPauta.Rows.Add(Item.Processo, Item.NumeroOrdemTurma, Item.Nome, Item.NomeAbreviado, Item.Idade, Item.T1,
                               Item.S1, Item.T2, Item.S2, Item.T3, Item.S3, Item.T4, Item.S4, Item.T5, Item.S5,
                               Item.T6, Item.S6, Item.T7, Item.S7, Item.T8, Item.S8, Item.T9, Item.S9, Item.T10,
                               Item.S10, Item.T11, Item.S11, Item.T12, Item.S12, Item.T13, Item.S13, Item.T14,
                               Item.S14, Item.T15, Item.S15, Item.T16, Item.S16, Item.T17, Item.S17, Item.T18,
                               Item.S18, Item.T19, Item.S19, Item.T20, Item.S20, Item.OCLM1, Item.OCLM2, Item.OCLM3,
                               Item.OCLM4, Item.OCLM5, Item.OCLM6, Item.OCLM7, Item.OCLM8, Item.OCLM9, Item.OCLM10,
                               Item.OCLM11, Item.OCLM12, Item.OCLM13, Item.OCLM14, Item.OCLM15, Item.OCLM16,
                               Item.OCLM17, Item.OCLM18, Item.OCLM19, Item.OCLM20)
            ' Commits after each row so the returned table has no pending additions.
            tabelaPauta.AcceptChanges()
        Next
        ' The returned DataSet holds just this one table.
        Ds.Tables.Add(tabelaPauta)

        Return Ds
    End Function

    ''' <summary>
    ''' Devolve o número total de disciplinas que a turma tem.
    ''' </summary>
    ''' <param name="IDTurma">ID Turma</param>
    ''' <returns>Numero total disciplinas</returns>
    ''' <remarks></remarks>
    Public Function DaNumeroTotalDisciplinasTurma(ByVal IDTurma As Int32) As Integer
        Dim ServicoTurma As New TurmaService
        Dim DisciplinasTurma As New DataTable
        Dim TotalDisciplinas As Integer
        ' Counts the rows TurmaService returns for this class with the same second argument used
        ' by the other lookups here. The total therefore matches the unpadded length of
        ' DaListaValoresOfertaCurricular's list.
        DisciplinasTurma = ServicoTurma.DaListaDisciplinasTurmaDataTable(IDTurma, 1)
        TotalDisciplinas = DisciplinasTurma.Rows.Count
        Return TotalDisciplinas
    End Function

    ''' <summary>
    ''' Devolve uma lista com os IDs das disciplinas da turma e os respectivos nomes abreviados.
    ''' </summary>
    ''' <param name="IDTurma">ID da turma</param>
    ''' <param name="EntraFCT">Se entra disciplinas da FCT</param>
    ''' <returns>Devolve uma lista com a formatação IDDisciplina#NomeAbreviado</returns>
    ''' <remarks></remarks>
    Public Function DaListaDisciplinasPautaTurma(ByVal IDTurma As Int32, ByVal EntraFCT As Boolean) As List(Of String)
        ' Each entry has the form PK_Disciplina#NomeAbreviado, with an empty abbreviation when the
        ' column is DBNull.
        Dim ListaRetorno As New List(Of String)
        Dim ServicoTurma As New TurmaService
        Dim DisciplinasTurma As New DataTable
        Dim RowDisciplinaTurma As DataRow
        'puxa as disciplinas da turma
        DisciplinasTurma = ServicoTurma.DaListaDisciplinasTurmaDataTable(IDTurma, 1)
        For Each RowDisciplinaTurma In DisciplinasTurma.Rows
            If EntraFCT Then
                ' IIf evaluates both branches, but only the DBNull test decides which value is
                ' used.
                ListaRetorno.Add(RowDisciplinaTurma("PK_Disciplina") & "#" & IIf(RowDisciplinaTurma("NomeAbreviado") Is DBNull.Value, "", RowDisciplinaTurma("NomeAbreviado")))
            Else
                ' When EntraFCT is False, the discipline with key 323 is left out. Every other row
                ' is kept in the order TurmaService returns them.
                If CInt(RowDisciplinaTurma("PK_Disciplina")) <> 323 Then
                    ListaRetorno.Add(RowDisciplinaTurma("PK_Disciplina") & "#" & IIf(RowDisciplinaTurma("NomeAbreviado") Is DBNull.Value, "", RowDisciplinaTurma("NomeAbreviado")))
                End If
            End If
        Next
        Return ListaRetorno
    End Function

    Public Function DaListaValoresOfertaCurricular(ByVal IDTurma As Int32, ByVal NumeroDisciplinas As Integer) As List(Of String)
        Dim ListaRetorno As New List(Of String)
        Dim ServicoTurma As New TurmaService
        Dim DisciplinasTurma As New DataTable
        Dim RowDisciplinaTurma As DataRow
        Dim indexDisciplina As Integer
        ' Ends as the number of offers read, which sets where padding starts.
        indexDisciplina = 0
        'puxa as disciplinas da turma

        DisciplinasTurma = ServicoTurma.DaListaDisciplinasTurmaDataTable(IDTurma, 1)
        For Each RowDisciplinaTurma In DisciplinasTurma.Rows
            indexDisciplina += 1
            ' Keys are stored as strings because GeraPautaDaTurma compares entries with "0" and
            ' passes them to queries as text.
            ListaRetorno.Add(CStr(RowDisciplinaTurma("PK_OfertaCurricular")))
        Next

        'Adiciona as disciplinas que faltam em aberto
        For i As Integer = indexDisciplina To 19
            ListaRetorno.Add("0")
        Next
        Return ListaRetorno
    End Function
    ''' <summary>
    ''' Devolve as situações mátricula para o iníco do processo de avliação
    ''' </summary>
    ''' <param name="NivelEnsino">Nível de ensino para filtro dos valores</param>
    ''' <returns>DTAble com os valores para exibição</returns>
    ''' <remarks></remarks>
    Public Function DaListaValoresSituacaoMatricula(ByVal NivelEnsino As Int32) As DataTable
        Dim resultQuery As DataSet
        Dim resultDatatable As New DataTable
        Dim linha As DataRow
        ' The result table has two columns, ID and Situacao; Situacao is filled from the
        ' Abreviatura column.
        resultDatatable.Columns.Add("ID", GetType(System.Int32))
        resultDatatable.Columns.Add("Situacao", GetType(System.String))
        resultDatatable.AcceptChanges()

        ' Keeps only situations linked to the given teaching level through
        ' SituacaoMatriculaNivelEnsino. Because this is a plain inner join, a situation linked to
        ' the same level twice would appear twice.
        resultQuery = DB.Select(SituacaoMatricula.Columns.Pk_SituacaoMatricula,
                                  SituacaoMatricula.Columns.Abreviatura).From(SituacaoMatricula.Schema).
                                                                       InnerJoin(SituacaoMatriculaNivelEnsino.Fk_SituacaoMatriculaColumn,
                                                                                 SituacaoMatricula.Pk_SituacaoMatriculaColumn).
                                                                       Where(SituacaoMatriculaNivelEnsino.Columns.Fk_NivelEnsino).
                                                                       IsEqualTo(NivelEnsino).ExecuteDataSet

        For Each linha In resultQuery.Tables(0).Rows
            ' Copies each row with explicit conversions; AcceptChanges leaves no rows marked as
            ' added.
            resultDatatable.Rows.Add(CInt(linha("Pk_SituacaoMatricula")), CStr(linha("Abreviatura")))
            resultDatatable.AcceptChanges()
        Next

        Return resultDatatable
    End Function

End Class
End Namespace
