' Builds the data behind the grade evolution and yearly analysis charts for basic education.
' DaDadosEvolucao is the main path: for each school year key it resolves enrolments through
' DaFk_MatriculaDeAnoAnterior, loads their grade lines with DaDataTableComDadosAlunos and merges
' them into one table. It then derives the grade set with DaListaNotasDos3Periodos and fills one
' chart row per year with the percentage of each grade and of positive and negative grades. The
' other public functions read already-loaded grades or stored per-year values into DTOs, or list
' the distinct grade values allowed for a class or a student.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico
    Partial Public Class AnaliseService

        ''' <summary>
        ''' Obtém dados para gerar o gráfico de evolução. 
        ''' </summary>
        ''' <param name="PeriodoActivo">1, 2 ou 3</param>
        Public Function DaDadosEvolucao(ListaAluno As List(Of Integer),
                                        ListaDeFk_Anos As List(Of Integer),
                                        PeriodoActivo As Integer) As DataTable

            Dim _UtilsService As New UtilService()
            ' The chart table starts with the year key, its label and the student count. One
            ' Double column per grade, plus the Posi and Nega columns, is appended only after the
            ' grade set is known.
            Dim dtGrafico = New DataTable()
            dtGrafico.Columns.Add("idAno", GetType(Integer))
            dtGrafico.Columns.Add("Ano", GetType(String))
            dtGrafico.Columns.Add("NºAlunos", GetType(String))

            ' dtAux accumulates the grade rows of every year in ListaDeFk_Anos. Both the grade set
            ' and the per-year counts are read from it.
            Dim dtAux = New DataTable()

            ' Chooses which period's columns are read for the first year only. A PeriodoActivo
            ' other than 1, 2 or 3 leaves the name empty.
            Dim nomeColunaPeriodo = ""
            Select Case PeriodoActivo
                Case 1 : nomeColunaPeriodo = "Nota1P"
                Case 2 : nomeColunaPeriodo = "Nota2P"
                Case 3 : nomeColunaPeriodo = "Nota3P"
            End Select

            ' Nothing adds to this list before the check after the loop, so that check always
            ' fills it from the merged rows.
            Dim listaNotasPossiveis = New List(Of String)

            'Pesquisa dos Anos Letivos até à Activo
            Dim i As Integer = 0
            ' Order matters here. The first key is treated as the current year and uses the given
            ' enrolment keys directly; every later key is treated as an earlier year.
            For Each FkAno In ListaDeFk_Anos

                ' Only keys 9 to 13 get a chart row, labelled 5º to 9º. Any other key still adds
                ' rows to dtAux but has no row to fill later.
                Select Case FkAno
                    Case 9 : dtGrafico.Rows.Add(FkAno, "5º")
                    Case 10 : dtGrafico.Rows.Add(FkAno, "6º")
                    Case 11 : dtGrafico.Rows.Add(FkAno, "7º")
                    Case 12 : dtGrafico.Rows.Add(FkAno, "8º")
                    Case 13 : dtGrafico.Rows.Add(FkAno, "9º")
                End Select

                'Para os anos anterior ao 1º temos que obter as matriculas anteriores
                Dim ListaMatriculas = ListaAluno
                ' For earlier years, the current enrolment keys are replaced by the same students'
                ' enrolments in that year, after DaFk_MatriculaDeAnoAnterior filters some out.
                If i <> 0 Then ListaMatriculas = DaFk_MatriculaDeAnoAnterior(ListaAluno, FkAno)

                Dim dtNovo As DataTable = DaDataTableComDadosAlunos(FkAno, ListaMatriculas)
                ' Each year's rows are appended to dtAux. The first merge also gives dtAux its
                ' columns.
                dtAux.Merge(dtNovo)

                i += 1
            Next

            ' The grade set is the union of every non-empty Nota1P, Nota2P and Nota3P value across
            ' all years. As a result, each year's row has the same columns even when a grade never
            ' occurs in that year.
            If listaNotasPossiveis.Count <= 0 Then listaNotasPossiveis = DaListaNotasDos3Periodos(dtAux)
            ' Grades sort as strings, not numbers, so the columns follow text order; for example
            ' "10" comes before "9".
            listaNotasPossiveis.Sort()

            Dim dicNotasPossiveis As New Dictionary(Of String, Integer)
            'Agora que já sabemos as notas possiveis
            For Each nota In listaNotasPossiveis
                dtGrafico.Columns.Add(nota, GetType(Double))
                ' Holds one counter per grade. It is reset for each year and then written back
                ' into that year's grade columns.
                dicNotasPossiveis(nota) = 0
            Next

            'Cria colunas que irão contabilizar Positivas e Negativas
            dtGrafico.Columns.Add("Posi", GetType(Double))
            dtGrafico.Columns.Add("Nega", GetType(Double))

            dtGrafico.AcceptChanges()

            dtAux.UnNullify(False)

            '--------------------------------------------------------------
            'PRENCHER A DATATABLE COM OS DADOS

            'Preciso de ir guardando para os anos o Número de Alunos
            Dim cont As Integer = 0
            For Each FkAno In ListaDeFk_Anos

                ' Filters the merged rows by Fk_Ano, so each year counts only its own rows even
                ' though dtAux holds all years.
                Dim dataTableDoAno As DataTable = UtilService.SelectToDT(dtAux, "Fk_Ano = " & FkAno)

                ' _contDeNotas counts every row of the year, including rows whose grade is empty
                ' and skipped. It is the denominator of every percentage, so a year's percentages
                ' can total less than 100.
                Dim _contDeNotas As Integer = 0
                Dim contPositivas As Integer = 0
                Dim contNegativas As Integer = 0

                'Obtem a contagem total de matrículas
                Dim ListaMatriculas = New List(Of Integer)
                'Limpa o Dicionario para contabilizar os dados de cada ano, com base no dicionário do ciclo (Onde está as notas todas possiveis)
                dicNotasPossiveis = LimpaDicionarioValues(dicNotasPossiveis, 0)

                ' Each row is one grade line of one enrolment. An enrolment with several lines is
                ' counted once in ListaMatriculas but several times in _contDeNotas.
                For Each dataRowDoAno As DataRow In dataTableDoAno.Rows
                    _contDeNotas += 1

                    'Obtém a nota!
                    If Not ListaMatriculas.Contains(dataRowDoAno.Try("Fk_Matricula", 0)) Then ListaMatriculas.Add(dataRowDoAno.Try("Fk_Matricula", 0))

                    Dim notaDoAluno = ""
                    Dim positiva = False
                    ' cont is 0 only for the first key, which uses the chosen period. Earlier
                    ' years always read the third-period grade and its positive flag.
                    If (cont = 0) Then
                        notaDoAluno = dataRowDoAno(nomeColunaPeriodo)
                        positiva = dataRowDoAno(nomeColunaPeriodo & "Positiva")
                    Else
                        'Anos Anteriores
                        'Trata como sendo o Terceiro Periodo visto que é o que vai ter a média.
                        notaDoAluno = dataRowDoAno("Nota3P")
                        positiva = dataRowDoAno("Nota3PPositiva")
                    End If

                    ' An empty grade is skipped only after it has been counted in _contDeNotas and
                    ' its enrolment recorded.
                    If notaDoAluno = "" Then Continue For
                    ' Positive or negative comes from the NotaPositiva column of the grade table,
                    ' not from the grade text.
                    If positiva Then contPositivas += 1 Else contNegativas += 1
                    ' Each non-empty grade read here was collected into the dictionary from the
                    ' same rows, so the indexer always finds its key.
                    dicNotasPossiveis(notaDoAluno) += 1
                Next

                ' Finds the chart row added in the first loop. Keys outside 9 to 13 return no row,
                ' so that year's counts are discarded.
                Dim dataRows As DataRow() = dtGrafico.Select("idAno = " & FkAno)
                If dataRows.Length > 0 Then
                    'A LinhaAno é uma referência ao que está na DataTable
                    Dim LinhaAno As DataRow = dataRows(0)
                    'Codigo para o numero de alunos
                    LinhaAno(2) = ListaMatriculas.Count

                    'Temos aqui a contagem total para todas as notas
                    'Colocamos isso na dataTable
                    '..Fazemos isto usando a referencia da LinhaAno que está na DataTable
                    For Each par As KeyValuePair(Of String, Integer) In dicNotasPossiveis

                        'Se o valor do dicionario atual for 0, limpa-o na linha
                        If par.Value = 0 Then
                            ' When a year has no rows, every counter is 0 and this branch writes
                            ' 0. The division below, which would use a zero _contDeNotas, is
                            ' therefore never reached for grades.
                            LinhaAno(par.Key) = 0
                            Continue For
                        End If

                        'Se não, coloca o valor calculado
                        LinhaAno(par.Key) = Math.Round(par.Value * 100 / _contDeNotas, 1)
                    Next

                    'Coloca Positivas e Negativas na datatable
                    LinhaAno("Posi") = IIf(contPositivas = 0, 0, Math.Round(contPositivas * 100 / _contDeNotas, 1))
                    ' For example, 8 rows with 3 positive, 4 negative and 1 empty grade give Posi
                    ' 3*100/8 = 37.5 and Nega 4*100/8 = 50. A grade seen 3 times in 7 rows gives
                    ' 300/7, rounded to 42.9.
                    LinhaAno("Nega") = IIf(contNegativas = 0, 0, Math.Round(contNegativas * 100 / _contDeNotas, 1))

                    LinhaAno.AcceptChanges()
                End If

                ' cont advances once per key, so it lines up with i from the first loop and
                ' identifies the first key as the current year.
                cont += 1
            Next

            ' idAno is only needed to locate rows while filling, so it is dropped. The returned
            ' table starts with Ano.
            dtGrafico.Columns.Remove("idAno")
            Return dtGrafico
        End Function

        ''' <summary>
        ''' Obtém alunos pertencentes a uma determina lista de matrículas, sendo neste caso por uma determina FKAnoAnterior, 
        ''' pois alunos de anos distintos podem ter os mesmos numeros de matricula.
        ''' Exclui desta lista os repetentes que se encontram nos mesmos anos, para evitar duplicação na contagem.
        ''' </summary>
        Private Function DaFk_MatriculaDeAnoAnterior(ListaMatriculasAntigas As List(Of Integer), Fk_Ano As Integer) As List(Of Integer)

            'Aqui nesta Lista tem Todos os alunos Matriculas de Outros Anos (sendo que se encotnram os repetentes destes anos na lista)
            Dim TodasAsMatriculasDeOutrosAnos = _
                  DB.Select().From(Matricula.Schema) _
                  .Where(Matricula.Columns.Pk_Matricula).In(ListaMatriculasAntigas) _
                  .ExecuteAsCollection(Of MatriculaCollection)().ToList()

            'Obtemos as matricula distintas obtemos sem repetentes de outros anos
            Dim matriculasNovamenteNaLinhaActual = TodasAsMatriculasDeOutrosAnos.Distinct(Of Integer)(Matricula.Columns.Fk_Aluno)

            'Agora vamos verificar que destes componentes da LinhaActual estão no Ano Anterior
            'Depois verificamos se não são repetentes DESTE ANO ANTERIOR

            Dim ListaMatriculasDesteAnoAnterior = DB.Select().From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_AnoNaTurma).IsEqualTo(Fk_Ano) _
                .And(Matricula.Columns.Fk_Aluno).In(matriculasNovamenteNaLinhaActual) _
                 .ExecuteAsCollection(Of MatriculaCollection)().ToList()

            ' Will hold Pk_Matricula values of the students' enrolments in Fk_Ano that pass the
            ' filters below.
            Dim ListaMatriculasFiltradasSemRepetentes = New List(Of Integer)
            ' Class keys are deduplicated so the class query loads each class once.
            Dim ListaIdTurmas = ListaMatriculasDesteAnoAnterior.Distinct(Of Integer)(Matricula.Columns.Fk_Turma) 'Obtemos Id de Turmas sem repetições


            ' All needed classes are loaded in one query, so the loop can resolve each enrolment's
            ' academic year with an in-memory Find instead of querying once per enrolment.
            Dim ListaTurmas = _
                  DB.Select().From(DALENSINOBASICO.Turma.Schema) _
                  .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).In(ListaIdTurmas) _
                  .ExecuteAsCollection(Of TurmaCollection)().ToList()

            ' Each item is an enrolment of one of the input students whose class year is Fk_Ano. A
            ' student with two such enrolments appears twice.
            For Each matriculaAtual In ListaMatriculasDesteAnoAnterior

                'Para cada Matricula Descobrir o FkTurma, para obter depois entao o AnoLectivo da turma com esta informações
                'detectar o repetente.

                Dim fkTurma As Integer = matriculaAtual.Fk_Turma

                'Obtem Ano Anterior
                Dim AnoDaFkTurma As Integer = ListaTurmas.Find(Function(x) x.Pk_Turma = fkTurma).AnoLectivo

                ' MatriculaService decides whether the student is repeating in that class and
                ' academic year. A new service instance is created for each enrolment.
                Dim VerificacaoDeRepetencia As Boolean = New MatriculaService().VerificaAlunoRepetente(matriculaAtual.Fk_Aluno, matriculaAtual.Fk_Turma, AnoDaFkTurma)

                ' An enrolment is kept only when its Fk_SituacaoDaMatricula is not 3 and it is not
                ' flagged as repeating. Or evaluates both operands, so the repetition check has
                ' already run for every row.
                If matriculaAtual.Fk_SituacaoDaMatricula = 3 Or VerificacaoDeRepetencia Then
                Else
                    ' The enrolment key, not the student key, is returned because
                    ' DaDataTableComDadosAlunos filters grade lines by Fk_Matricula.
                    ListaMatriculasFiltradasSemRepetentes.Add(matriculaAtual.Pk_Matricula)
                End If
            Next

            ' The list can be empty, for example when no input student has an enrolment in Fk_Ano.
            Return ListaMatriculasFiltradasSemRepetentes
        End Function

        ''' <summary>
        ''' Returns one row per grade line of the given enrolments in classes of year Ano, with each
        ''' period's grade value and positive flag. DaDadosEvolucao merges these tables across
        ''' years.
        ''' </summary>
        Private Function DaDataTableComDadosAlunos(Ano As Integer, _
                                                   ListaFk_Matricula As IEnumerable(Of Integer)) As DataTable

            ' Fk_Matricula and Fk_Ano are selected so the caller can count distinct enrolments and
            ' split merged rows by year.
            Dim Sql As String = "Select " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_Matricula & ", "
            Sql &= Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Fk_Ano & ", "
            ' The same grade table is joined three times under different aliases, one per period,
            ' so each period's value and NotaPositiva come out as separate columns.
            Sql &= "tblQuantitativaQualitativa1Periodo.Valor AS Nota1P, "
            Sql &= "tblQuantitativaQualitativa2Periodo.Valor AS Nota2P, "
            Sql &= "tblQuantitativaQualitativa3Periodo.Valor AS Nota3P, "
            Sql &= "tblQuantitativaQualitativa1Periodo.NotaPositiva AS Nota1PPositiva, "
            Sql &= "tblQuantitativaQualitativa2Periodo.NotaPositiva AS Nota2PPositiva, "
            Sql &= "tblQuantitativaQualitativa3Periodo.NotaPositiva AS Nota3PPositiva "


            Sql &= "From " & Tables.OfertaCurricular & " "
            Sql &= "INNER JOIN " & Tables.Turma & " ON " & Tables.OfertaCurricular & "." & DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " = " & Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Pk_Turma & " INNER JOIN "
            ' LinhaMatricula's ON clause comes after the two inner joins that follow it. The grade
            ' lines and the shift offer are joined to it first, and the group is then tied to
            ' OfertaCurricular through OfertaTurno.
            Sql &= Tables.LinhaMatricula & " INNER JOIN "

            Sql &= Tables.LinhaMatriculaNota & " ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & Tables.LinhaMatriculaNota & "." & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " INNER JOIN "
            Sql &= Tables.OfertaTurno & " ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " ON "
            Sql &= OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & OfertaTurno.Columns.Fk_OfertaCurricular & " "

            ' Left outer joins keep a grade line even when a period has no grade; that period's
            ' columns then come back null.
            Sql &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa1Periodo "
            ' These ON clauses name M_LinhaMatriculaNotas literally rather than through Tables, so
            ' they depend on that exact table name.
            Sql &= "ON tblQuantitativaQualitativa1Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa1Periodo "

            Sql &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa2Periodo "
            Sql &= "ON tblQuantitativaQualitativa2Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa2Periodo "

            Sql &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa3Periodo "
            Sql &= "ON tblQuantitativaQualitativa3Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa3Periodo "

            ' The enrolment keys are inlined as an IN list built by BuildIN, while the year is
            ' passed as a parameter.
            Sql &= " Where " & LinhaMatricula.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(ListaFk_Matricula, "")
            Sql &= " AND " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " = @Ano"

            ' The fixed range 9 to 13 matches the keys for which DaDadosEvolucao creates chart
            ' rows.
            Sql &= " AND " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN (9, 10, 11, 12, 13)"

            ' Lines with no first-period grade are dropped, even when the caller later reads only
            ' the third-period value.
            Sql &= " AND " & "tblQuantitativaQualitativa1Periodo.Valor" & " IS NOT NULL "

            ' Runs on the Basico connection with @Ano bound to Ano.
            Return MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, Sql,
                                         MilaLia.Core.SQL.Parameter(Of Integer)("Ano", Ano))
        End Function

        ''' <summary>
        ''' Aggregates each period's grades for one school year from a table with Fk_Ano and Nota1P
        ''' to Nota3P columns, such as the one DaDataTableComDadosAlunos returns.
        ''' </summary>
        Public Function DaDadosAnaliseDoAno(PkAno As Integer, _DadosAvaliacoes As DataTable) As List(Of DTOAnalise)
            Dim _UtilsService As New UtilService()
            ' The array has bounds 0 to 3 in both dimensions. Only the diagonal cells (1,1), (2,2)
            ' and (3,3) are used, one accumulator per period.
            Dim MatrizVazia(3, 3) As DTOAnalise

            MatrizVazia(1, 1) = New DTOAnalise("1º P")
            MatrizVazia(2, 2) = New DTOAnalise("2º P")
            MatrizVazia(3, 3) = New DTOAnalise("3º P")

            For Each row As DataRow In _DadosAvaliacoes.Rows
                ' Rows of other years are skipped. CInt raises an exception if Fk_Ano is null or
                ' not numeric.
                If CInt(row(DALENSINOBASICO.Turma.Columns.Fk_Ano)) <> PkAno Then Continue For

                Dim _Nota1P As DTOAnalise = MatrizVazia(1, 1)
                Dim _Nota2P As DTOAnalise = MatrizVazia(2, 2)
                Dim _Nota3P As DTOAnalise = MatrizVazia(3, 3)

                ' Every row adds one grade to each period. How an empty or text grade converts is
                ' decided by UtilService.CInteger.
                _Nota1P.AddNota(_UtilsService.CInteger(row.Try("Nota1P")))
                _Nota2P.AddNota(_UtilsService.CInteger(row.Try("Nota2P")))
                _Nota3P.AddNota(_UtilsService.CInteger(row.Try("Nota3P")))
            Next

            ' The list is ordered period 1, 2, 3. With no matching rows, the three DTOs are
            ' returned as constructed.
            Dim listadto As New List(Of DTOAnalise)
            listadto.Add(MatrizVazia(1, 1))
            listadto.Add(MatrizVazia(2, 2))
            listadto.Add(MatrizVazia(3, 3))
            Return listadto
        End Function

        ''' <summary>
        ''' Returns one entry per academic year that has a stored record for Pk_Ano, holding that
        ''' record's value for the chosen period.
        ''' </summary>
        Public Function DaMediasPorAnoEscolar(Pk_Ano As Integer,
                                              Ano As Integer,
                                              PeriodoActivo As Integer,
                                              Fk_EscolaSelecionaParaGraficos As Integer) As List(Of DTOAnaliseDosAnos)

            Dim Sql As String = ""
            Dim ListaTemp As New List(Of DTOAnaliseDosAnos)
            ' All academic years are loaded and sorted on the Ano column before the loop, so the
            ' result follows that order.
            Dim Anos = (New DALIDENT.AnoLectivoCollection()).Load()
            Dim _UtilService As New UtilService()
            Anos.Sort(DALIDENT.AnoLectivo.Columns.Ano, True)

            For Each anoLectivoAtual As DALIDENT.AnoLectivo In Anos

                'Nas médias Anuais não existem 
                Dim Valor As Integer = 0
                ' One query per academic year looks up the stored record for this school year key
                ' and academic year. Years without a record are skipped by the check below.
                Dim Res As DALIMAGENS.ArmazenamentoDadosAnalogoAno = _
                    DALIMAGENS.DB.Select().From(DALIMAGENS.ArmazenamentoDadosAnalogoAno.Schema) _
                    .Where(DALIMAGENS.ArmazenamentoDadosAnalogoAno.Columns.Fk_Ano).IsEqualTo(Pk_Ano) _
                    .And(DALIMAGENS.ArmazenamentoDadosAnalogoAno.Columns.AnoLectivo).IsEqualTo(anoLectivoAtual.Ano) _
                                                      .ExecuteSingle(Of DALIMAGENS.ArmazenamentoDadosAnalogoAno)()
                If Res Is Nothing Then Continue For

                ' A PeriodoActivo outside 1 to 3 leaves Valor at 0, and the year is still added.
                Select Case PeriodoActivo
                    Case 1 : Valor = Res.Valor1P
                    Case 2 : Valor = Res.Valor2P
                    Case 3 : Valor = Res.Valor3P
                End Select

                ' Each entry is labelled with the academic year's AnoLectivoX.
                ListaTemp.Add(New DTOAnaliseDosAnos(anoLectivoAtual.AnoLectivoX, Valor))
            Next

            Return ListaTemp
        End Function

        ''' <summary>
        ''' Returns a new dictionary with the same keys, each set to defaultValue. The input is not
        ''' modified, so callers must use the returned instance.
        ''' </summary>
        Private Function LimpaDicionarioValues(Of TKey, TValue)(dicionario As Dictionary(Of TKey, TValue),
                                                                defaultValue As TValue) As Dictionary(Of TKey, TValue)

            Dim NovoDic As New Dictionary(Of TKey, TValue)

            For Each par As KeyValuePair(Of TKey, TValue) In dicionario
                NovoDic(par.Key) = defaultValue
            Next

            Return NovoDic
        End Function

        '------------------------------------------------------------------------------------------------
        '---------------------------------------NOTAS----------------------------------------------------
        '------------------------------------------------------------------------------------------------

        Private Function DaNotasPossiveisDaTurma(idTurma As Integer,
                                                 adicionaNotasQuantitativas As Boolean) As List(Of String)

            ' Lists the distinct grade values of the evaluation tables linked to one class's
            ' curricular offers, through the curriculum matrix, course and education level.
            Dim _Sql As String = "select distinct " & TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor & " "
            _Sql &= "from " & Tables.OfertaCurricular & " "
            _Sql &= "inner join " & Tables.MatrizCurricular &
                    " on " & OfertaCurricular.Columns.Fk_MatrizCurricular &
                    " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " "

            _Sql &= "inner join " & Tables.DistribuicaoCurricular &
                    " on " & MatrizCurricular.Columns.Pk_MatrizCurricular &
                    " =" & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " "

            _Sql &= "inner join " & Tables.Curso &
                    " on " & MatrizCurricular.Columns.Fk_Curso &
                    " = " & Curso.Columns.Pk_Curso & " "

            _Sql &= "inner join " & Tables.AvaliacaoQualitativaNivelEnsino &
                    " on " & Tables.Curso & "." & Curso.Columns.Fk_NivelEnsino &
                    " = " & Tables.AvaliacaoQualitativaNivelEnsino & "." & AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino & " "

            _Sql &= "inner join " & Tables.TabelaAvaliacaoQuantitativaQualitativa &
                    " on " & AvaliacaoQualitativaNivelEnsino.Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa &
                    " = " & TabelaAvaliacaoQuantitativaQualitativa.Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa & " "

            _Sql &= "where " & OfertaCurricular.Columns.Fk_Turma & " = @idTurma "

            ' Only curricular distributions with a non-zero evaluation type contribute grade
            ' tables.
            _Sql &= "and " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " <> 0"

            ' When quantitative grades are not wanted, the text values '1' to '5' are excluded,
            ' leaving only the other grade values.
            If Not adicionaNotasQuantitativas Then _Sql &= " and not " & TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor & " in ('1', '2', '3', '4', '5')"

            Dim dtNotas As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _Sql,
                                                             MilaLia.Core.SQL.Parameter(Of Integer)("idTurma", idTurma))

            ' Takes the distinct strings of the Valor column from the result.
            Return dtNotas.Distinct(Of String)(TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor)

        End Function

        ''' <summary>
        ''' Uses the same joins as the class version, extended through Turma and Matricula. It
        ''' therefore covers every class of the enrolment's student in school years 9 to 13, not
        ''' just the enrolment's own class.
        ''' </summary>
        Public Function DaNotasPossiveisDoAluno(fkMatricula As Integer,
                                                adicionaNotasQuantitativas As Boolean) As List(Of String)

            ' The enrolment is loaded only for its Fk_Aluno; the query filters by student.
            Dim matriculaAluno As New Matricula(fkMatricula)

            Dim _Sql As String = "select distinct " & TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor & " "
            _Sql &= "from " & Tables.OfertaCurricular & " "
            _Sql &= "inner join " & Tables.MatrizCurricular &
                " on " & OfertaCurricular.Columns.Fk_MatrizCurricular &
                " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " "

            _Sql &= "inner join " & Tables.DistribuicaoCurricular &
                 " on " & MatrizCurricular.Columns.Pk_MatrizCurricular &
                 " =" & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " "

            _Sql &= "inner join " & Tables.Curso &
                 " on " & MatrizCurricular.Columns.Fk_Curso &
                 " = " & Curso.Columns.Pk_Curso & " "

            _Sql &= "inner join " & Tables.AvaliacaoQualitativaNivelEnsino &
                 " on " & Tables.Curso & "." & Curso.Columns.Fk_NivelEnsino &
                 " = " & Tables.AvaliacaoQualitativaNivelEnsino & "." & AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino & " "

            _Sql &= "inner join " & Tables.TabelaAvaliacaoQuantitativaQualitativa &
                 " on " & AvaliacaoQualitativaNivelEnsino.Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa &
                 " = " & TabelaAvaliacaoQuantitativaQualitativa.Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa & " "

            _Sql &= "inner join " & Tables.Turma &
                  " on " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma &
                  " = " & Turma.Columns.Pk_Turma & " "

            _Sql &= "inner join " & Tables.Matricula &
                    " on " & Turma.Columns.Pk_Turma &
                    " = " & Tables.Matricula & "." & Matricula.Columns.Fk_Turma & " "

            _Sql &= "where " & Matricula.Columns.Fk_Aluno & " = @Fk_Aluno "
            ' Restricted to school year keys 9 to 13, the same range used for chart rows.
            _Sql &= "and " & Tables.Turma & "." & Turma.Columns.Fk_Ano & " IN (9, 10, 11, 12, 13) "

            _Sql &= "and " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " <> 0"

            If Not adicionaNotasQuantitativas Then _Sql &= " and not " & TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor & " in ('1', '2', '3', '4', '5')"

            Dim dtNotas As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _Sql,
                                                             MilaLia.Core.SQL.Parameter(Of Integer)("Fk_Aluno", matriculaAluno.Fk_Aluno))

            Return dtNotas.Distinct(Of String)(TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor)
        End Function

        ''' <summary>
        ''' Collects unique non-empty grade values from the three period columns, in first-seen
        ''' order. DaDadosEvolucao sorts them afterwards.
        ''' </summary>
        Private Function DaListaNotasDos3Periodos(dt As DataTable) As List(Of String)

            Dim listaNotas As New List(Of String)
            dt.UnNullify(False)

            For Each linha As DataRow In dt.Rows

                Dim _notaP1 As String = linha("Nota1P")
                Dim _notaP2 As String = linha("Nota2P")
                Dim _notaP3 As String = linha("Nota3P")

                ' Contains keeps each value once. For example, rows ("3","4","4") and ("4","5","")
                ' give "3", "4", "5".
                If _notaP1 <> "" Then If Not listaNotas.Contains(_notaP1) Then listaNotas.Add(_notaP1)
                If _notaP2 <> "" Then If Not listaNotas.Contains(_notaP2) Then listaNotas.Add(_notaP2)
                If _notaP3 <> "" Then If Not listaNotas.Contains(_notaP3) Then listaNotas.Add(_notaP3)
            Next

            Return listaNotas
        End Function

    End Class
End Namespace
