' Builds the lists and lookups used to put a class's students, disciplines and modules into turns,
' all by running SubSonic queries against the DB tables. Most lookups come in pairs, one for
' curricular offers (OfertaTurno) and one for modular offers (OfertaTurnoModulo). Wrappers that
' take an eModulo flag pick which variant runs. DaListaAlunosTurmaParaTurno chains the discipline
' list and the module list into one result. The remaining methods list the school years of a level
' and the active curricular disciplines of a course for a new class.
Imports InovarDal.DALENSINOBASICO
Imports System.Linq
Imports System.Collections.Generic
Imports System.Web
Imports MilaLia.Core
Imports System.IdentityModel.Policy
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports MilaLia.Core.Extensions.Data.DataTables
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports SubSonic
Imports NivelEnsino = TalroZo.EnsinoBasico.NivelEnsino

Namespace InovarProfij
    Partial Public Class TurmasService

#Region "ConsultasSharedProfij"

        ''' <summary>
        ''' Dá a lista de alunos/disciplinas associada a uma turma, faz esta a distinção de alunos repetidos, pois este método retorna todas as disciplinas, mesmo que o aluno tenha mais do que uma.
        ''' mostrando tudo ao utilizador, este deve decidir para que turno quer associar o próprio aluno e a sua disciplina
        ''' </summary>
        ''' <param name="pkTurma"></param>
        ''' <param name="fkOfertaModular"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaAlunosTurmaEModulosParaTurnos(pkTurma As Integer, fkOfertaModular As Integer) As List(Of DALDTOs.DtoAlunoDaTurmaParaTunoProfij)

            ' Gets one DTO per distinct student, even though the query below returns one row per
            ' student per module enrolment line.
            Dim items As New List(Of DALDTOs.DtoAlunoDaTurmaParaTunoProfij)

            ' Grouping by all six columns works as a DISTINCT over them. The joins go from each
            ' enrolment, to its module lines, to the turn offer of each line, filtered by the
            ' class and the modular offer. The descending order on Numero means a student's first
            ' row carries that student's highest turn number.
            Dim alunosTurnoTable As DataTable = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                                                         New Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", AggregateFunction.GroupBy),
                                                         New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma", AggregateFunction.GroupBy),
                                                         New Aggregate(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, "Pk_LinhaMatriculaModulo", AggregateFunction.GroupBy),
                                                         New Aggregate(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, "Pk_OfertaTurnoModulo", AggregateFunction.GroupBy),
                                                         New Aggregate(OfertaTurnoModulo.NumeroColumn, "Numero", AggregateFunction.GroupBy)
                                                         ) _
                                                .From(Matricula.Schema) _
                                                .InnerJoin(LinhaMatriculaModulo.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                                .InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn) _
                                                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                                .And(OfertaTurnoModulo.Columns.Fk_OfertaModular).IsEqualTo(fkOfertaModular) _
                                                .OrderDesc(OfertaTurnoModulo.Columns.Numero) _
                                                .ExecuteDataSet().Tables(0)

            ' Fetches the identity data of every distinct student in one call, keyed by Fk_Aluno.
            ' The lookup further down expects each student in the table to have an entry here; the
            ' Dictionary indexer raises KeyNotFoundException otherwise.
            Dim alunosIdent As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(alunosTurnoTable.Distinct(Of Integer)("Fk_Aluno"))
            ' Holds the students already added, so only the first row seen for each one is kept.
            Dim pksAlunos As New List(Of Integer)

            'Agora que já tenho os dados do aluno, já posso adicionar à lista
            'fazendo a verificação se o aluno já está na lista
            For Each row As DataRow In alunosTurnoTable.Rows
                Dim pkAluno As Integer = CInt(row("Fk_Aluno"))
                ' Read through Try with 0 as the fallback value, before the duplicate check,
                ' because the row is still about to be used.
                Dim pk_LinhaMatriculaModulo As Integer = row.Try("Pk_LinhaMatriculaModulo", 0)

                ' Example: if student 10 has rows with Numero 3 and Numero 1, the Numero 3 row
                ' comes first because of the ordering and is kept. The Numero 1 row is skipped
                ' here.
                If pksAlunos.Contains(pkAluno) Then
                    Continue For
                End If

                Dim dadosAluno As DALIDENT.IdentAluno = alunosIdent(pkAluno)

                ' Name and process number come from the identity data, and the enrolment, turn and
                ' order values come from the kept row. The two literal zeros and the trailing True
                ' are the same for every item this method builds.
                items.Add(New DALDTOs.DtoAlunoDaTurmaParaTunoProfij(dadosAluno.Pk_IdentAluno, dadosAluno.Nome, dadosAluno.NumeroProcesso,
                                                                 CType(row("PK_Matricula"), Integer), CType(0, Integer), CType(0, Integer), CType(row("Numero"), Integer), CType(row("NumeroOrdemTurma"), Integer), pk_LinhaMatriculaModulo,
                                                                 CType(row("Pk_OfertaTurnoModulo"), Integer), True))

                ' Registered only after the Add, so the next rows of the same student hit the
                ' Continue above.
                pksAlunos.Add(pkAluno)
            Next

            ' An empty query result gives an empty list, not Nothing.
            Return items
        End Function

        ''' <summary>
        ''' Dá a lista de alunos/disciplinas associada a uma turma, faz esta a distinção de alunos repetidos, pois este método retorna todas as disciplinas, mesmo que o aluno tenha mais do que 1 disciplina, ou até mesmo 7.
        ''' mostrando tudo ao utilizador, este deve decidir para que turno quer associar o próprio aluno e a sua disciplina
        ''' </summary>
        ''' <param name="pkTurma"></param>
        ''' <param name="fkOfertaModular"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaAlunosTurmaParaTurno(pkTurma As Integer, fkOfertaModular As Integer) As List(Of DALDTOs.DtoAlunoDaTurmaParaTunoProfij)

            ' Discipline rows come first, and the module rows are appended after them. A student
            ' enrolled in both can therefore appear once in each part. The same fkOfertaModular is
            ' passed to both calls.
            Dim items As List(Of DALDTOs.DtoAlunoDaTurmaParaTunoProfij) = DaListaAlunosTurmaEDisciplinaParaTurnos(pkTurma, fkOfertaModular)
            items.AddRange(DaListaAlunosTurmaEModulosParaTurnos(pkTurma, fkOfertaModular))

            Return items
        End Function

        ''' <summary>
        ''' Gives the highest OfertaTurno.Numero for a curricular offer, with 1 as the answer when
        ''' nothing is found.
        ''' </summary>
        Public Function DaNumeroMaximoTurnosPelaOfertaCurricular(pkOfertaCurricular As Integer) As Integer

            Dim SQLTurnos As String = DB.Select(New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max)) _
                                        .From(OfertaCurricular.Schema) _
                                        .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                        .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
                                        .BuildSqlStatement()

            ' MAX over the join of the offer with its turns, so the value is the largest turn
            ' number defined for that offer.
            Dim turnosTable As DataTable = DB.Select(New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max)) _
                                        .From(OfertaCurricular.Schema) _
                                        .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                        .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
                                        .ExecuteDataSet().Tables(0)

            ' Both the no-row case and the value read through TryGetValue use 1 as the fallback. A
            ' caller therefore never gets 0 from this method.
            If turnosTable.Rows.Count = 0 Then
                Return 1
            Else
                Return (New GLOBAL_.UtilService).TryGetValue(Of Integer)(turnosTable.Rows(0)("Numero"), 1)
            End If

        End Function

        ''' <summary>
        ''' Same rule as the curricular version, but over OfertaTurnoModulo. The argument, despite
        ''' its name, is compared with Pk_OfertaModular.
        ''' </summary>
        Public Function DaNumeroMaximoTurnosPelaOfertaModular(pkOfertaCurricular As Integer) As Integer

            Dim turnosTable As DataTable = DB.Select(New Aggregate(OfertaTurnoModulo.NumeroColumn, "Numero", AggregateFunction.Max)) _
                                        .From(OfertaModular.Schema) _
                                        .InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn) _
                                        .Where(OfertaModular.Columns.Pk_OfertaModular).IsEqualTo(pkOfertaCurricular) _
                                        .ExecuteDataSet().Tables(0)

            If turnosTable.Rows.Count = 0 Then
                Return 1
            Else
                Return (New GLOBAL_.UtilService).TryGetValue(Of Integer)(turnosTable.Rows(0)("Numero"), 1)
            End If

        End Function

        ''' <summary>
        ''' eModulo True sends the key to the modular count, and False sends it to the curricular
        ''' count. Both return 1 when there is nothing to read.
        ''' </summary>
        Public Function DaNumeroMaximoTurnosPelaOfertaModularCurricular(pkOfertaCurricular As Integer, eModulo As Boolean) As Integer

            If eModulo = True Then
                Return DaNumeroMaximoTurnosPelaOfertaModular(pkOfertaCurricular)
            Else
                Return DaNumeroMaximoTurnosPelaOfertaCurricular(pkOfertaCurricular)
            End If

        End Function

        ''' <summary>
        ''' verifica se determinada(s) oferta(s) curricular têm mais de um turno disponível para associar uma disciplina/módulo
        ''' </summary>
        ''' <param name="pksOfertaTurno"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function VerificaListaDisciplinasTeemTurno(pksOfertaTurno As List(Of Integer)) As Dictionary(Of Integer, Boolean)

            ' Keyed by Pk_OfertaTurno, with True when that turn's curricular offer has more than
            ' one turn.
            Dim result As New Dictionary(Of Integer, Boolean)

            'Vou buscar os dados da oferta turno, preciso da pk
            Dim ofertaTurnoTable As DataTable = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno + " AS Pk_OfertaTurno",
                                                           OfertaTurno.Columns.Fk_OfertaCurricular + " AS Fk_OfertaCurricular") _
                                          .From(OfertaTurno.Schema) _
                                          .Where(OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno) _
                                          .ExecuteDataSet.Tables(0)

            'Vou buscar os dados, apenas das posições relevantes
            'Um select que retorna todos os turnos de todas as ofertas
            Dim turnosTeemDmasUmaOfertaTable As DataTable = DB.Select(OfertaTurno.Columns.Fk_OfertaCurricular + " AS Fk_OfertaCurricular") _
                                                         .From(OfertaTurno.Schema) _
                                                         .Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(ofertaTurnoTable.Distinct(Of Integer)("Fk_OfertaCurricular")) _
                                                         .ExecuteDataSet().Tables(0)

            ' One entry per turn offer found. The second query already holds one row per turn of
            ' every offer involved, so counting rows per offer gives the number of turns.
            For Each row As DataRow In ofertaTurnoTable.Rows
                'Oitengo todas as ofertas e vejo se têm, ou não mais do que um turno
                Dim fkOC As Integer = CType(row("Fk_OfertaCurricular"), Integer)

                ' DataTable.Select filters in memory. Example: if offer 7 has turns 1 and 2, two
                ' rows match, and every requested turn of offer 7 is marked True. With a single
                ' turn it would be False.
                Dim turnos As DataRow() = turnosTeemDmasUmaOfertaTable.Select("Fk_OfertaCurricular = " & fkOC)
                ' Written with the indexer rather than Add, so a repeated key overwrites the entry
                ' instead of throwing.
                result(row.Try(Of Integer)("Pk_OfertaTurno", 0)) = turnos.Count > 1
            Next

            ' Requested keys that matched no OfertaTurno row get False, so every input key is
            ' present in the result. ContainsKey also keeps keys repeated in the input from being
            ' written twice.
            If Not result.Count = pksOfertaTurno.Count Then
                'Possível -> se a match da query de cima falhou, forçar resultado false
                For Each pkOT As Integer In pksOfertaTurno
                    If result.ContainsKey(pkOT) = False Then
                        result(pkOT) = False
                    End If
                Next
            End If

            Return result
        End Function

        ''' <summary>
        ''' Same logic as VerificaListaDisciplinasTeemTurno, applied to module turns. The result is
        ''' keyed by Pk_OfertaTurnoModulo and grouped by Fk_OfertaModular.
        ''' </summary>
        Public Function VerificaListaModulosTeemTurno(pksOfertaTurnoModulo As List(Of Integer)) As Dictionary(Of Integer, Boolean)

            Dim result As New Dictionary(Of Integer, Boolean)

            'Vou buscar os dados da oferta turno, preciso da pk
            Dim ofertaTurnoTable As DataTable = DB.Select(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo + " AS Pk_OfertaTurnoModulo",
                                                           OfertaTurnoModulo.Columns.Fk_OfertaModular + " AS Fk_OfertaModular") _
                                          .From(OfertaTurnoModulo.Schema) _
                                          .Where(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo).In(pksOfertaTurnoModulo) _
                                          .ExecuteDataSet.Tables(0)

            'Vou buscar os dados, apenas das posições relevantes
            'Um select que retorna todos os turnos de todas as ofertas
            Dim turnosTeemDmasUmaOfertaTable As DataTable = DB.Select(OfertaTurnoModulo.Columns.Fk_OfertaModular + " AS Fk_OfertaModular") _
                                                         .From(OfertaTurnoModulo.Schema) _
                                                         .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).In(ofertaTurnoTable.Distinct(Of Integer)("Fk_OfertaModular")) _
                                                         .ExecuteDataSet().Tables(0)

            ' Each requested module turn is checked against the number of turn rows its modular
            ' offer has.
            For Each row As DataRow In ofertaTurnoTable.Rows
                'Oitengo todas as ofertas e vejo se têm, ou não mais do que um turno
                Dim fkOC As Integer = CType(row("Fk_OfertaModular"), Integer)

                ' Example: if modular offer 5 has only turn 1, one row matches, so the value is
                ' False. Two or more rows make it True.
                Dim turnos As DataRow() = turnosTeemDmasUmaOfertaTable.Select("Fk_OfertaModular = " & fkOC)
                result(row.Try(Of Integer)("Pk_OfertaTurnoModulo", 0)) = turnos.Count > 1
            Next

            ' Module turn keys with no matching row are forced to False, so the caller can index
            ' the dictionary with any key it passed in.
            If Not result.Count = pksOfertaTurnoModulo.Count Then
                'Possível -> se a match da query de cima falhou, forçar resultado false
                For Each pkOT As Integer In pksOfertaTurnoModulo
                    If result.ContainsKey(pkOT) = False Then
                        result(pkOT) = False
                    End If
                Next
            End If

            Return result
        End Function

        ''' <summary>
        ''' Maps each requested turn number to the Pk_OfertaTurno of that number within the
        ''' curricular offer. Numbers with no turn defined are simply absent from the dictionary.
        ''' </summary>
        Private Function DaListaFksOfertaTurno(pkOfertaCurricular As Integer, numerosTurno As List(Of Integer)) As Dictionary(Of Integer, Integer)

            Dim result As New Dictionary(Of Integer, Integer)

            Dim ofertaTurnoTable As DataTable = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno, OfertaTurno.Columns.Numero) _
                                          .From(OfertaTurno.Schema) _
                                          .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
                                          .And(OfertaTurno.Columns.Numero).In(numerosTurno) _
                                          .ExecuteDataSet().Tables(0)

            ' Keyed by Numero. If two rows share a number within the offer, the later row's key is
            ' the one kept.
            For Each row As DataRow In ofertaTurnoTable.Rows
                result(CInt(row(OfertaTurno.Columns.Numero))) = CInt(row(OfertaTurno.Columns.Pk_OfertaTurno))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Module counterpart: it maps turn numbers of a modular offer to Pk_OfertaTurnoModulo.
        ''' Example: numbers {1, 2} with only turn 1 defined give a one-entry dictionary.
        ''' </summary>
        Private Function DaListaFksOfertaTurnoModulo(pkOfertaModular As Integer, numerosTurno As List(Of Integer)) As Dictionary(Of Integer, Integer)

            Dim result As New Dictionary(Of Integer, Integer)

            Dim ofertaTurnoTable As DataTable = DB.Select(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo, OfertaTurnoModulo.Columns.Numero) _
                                          .From(OfertaTurnoModulo.Schema) _
                                          .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).IsEqualTo(pkOfertaModular) _
                                          .And(OfertaTurnoModulo.Columns.Numero).In(numerosTurno) _
                                          .ExecuteDataSet().Tables(0)

            For Each row As DataRow In ofertaTurnoTable.Rows
                result(CInt(row(OfertaTurnoModulo.Columns.Numero))) = CInt(row(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo))
            Next

            Return result
        End Function

        ''' <summary>
        ''' With eModulo False, the pkOfertaModular argument is used as the curricular offer key.
        ''' </summary>
        Public Function DaListaOfertasTurno(pkOfertaModular As Integer, numerosTurno As List(Of Integer), eModulo As Boolean) As Dictionary(Of Integer, Integer)

            If eModulo Then
                Return DaListaFksOfertaTurnoModulo(pkOfertaModular, numerosTurno)
            Else
                Return DaListaFksOfertaTurno(pkOfertaModular, numerosTurno)
            End If

        End Function

        ''' <summary>
        ''' Lists the school years of a teaching level, in OrdemNoNivel order, ready for display.
        ''' </summary>
        Public Function DaListaAnosNivelEnsino(idNivelEnsino As Integer, idEscola As Integer) As List(Of DALDTOs.DTONomeAnoEscolar)

            Dim items As New List(Of DALDTOs.DTONomeAnoEscolar)

            Dim anosCollection As DALIDENT.NomeAnoEscolarCollection = DALIDENT.DB.Select() _
                                          .From(DALIDENT.NomeAnoEscolar.Schema) _
                                          .Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivelEnsino) _
                                          .OrderAsc(DALIDENT.NomeAnoEscolar.Columns.OrdemNoNivel) _
                                          .ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)()

            Dim niveis As Dictionary(Of NivelEnsino, Boolean) = VerificaNivel(idNivelEnsino)

            ' The year whose Pk_NomeAnoEscolar is 4 is always left out of the list.
            For Each ano As DALIDENT.NomeAnoEscolar In anosCollection.Where(Function(x) Not (x.Pk_NomeAnoEscolar = 4))
                Dim designacao As String = ano.Designacao
                designacao = ano.Designacao

                ' Only purely numeric designations get expanded. Example: "10" with abbreviation
                ' "A" becomes "10º ano A", and then "10º ANO A" after ToUpper below.
                If IsNumeric(designacao) Then designacao = designacao & "º ano " & ano.NomeAbreviadoParaTurma

                ' The designation is passed upper-cased. The other fields are copied unchanged
                ' from the year row.
                items.Add(New DALDTOs.DTONomeAnoEscolar(ano.Pk_NomeAnoEscolar, designacao.ToUpper(), ano.OrdemNoNivel, ano.Fk_NivelEnsino, ano.NomeAbreviadoParaTurma))
            Next

            Return items
        End Function

        ''' <summary>
        ''' Dado uma pk de um curso com/sem ano associado, preenche as disciplinas curriculares(NÃO OPCAO) a associar a uma turma, retornando a lista
        ''' </summary>
        ''' <param name="pkCurso"></param>
        ''' <param name="pkAno"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaListaDisciplinasNovaTurma(pkCurso As Integer, pkAno As Integer) As List(Of DALDTOs.DTODisciplinasTurmaProfij)

            ' Reads the course's active curricular disciplines, with their distribution rows and
            ' hourly load, and keeps one entry per discipline and option group.
            Dim items As New List(Of DALDTOs.DTODisciplinasTurmaProfij)
            ' The query starts from the course matrix and joins each discipline and its curricular
            ' distributions. Only rows with DisciplinaActiva = 1 are returned.
            Dim SQLListaDisciplinas As SqlQuery = DB.Select(Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, Disciplina.Columns.NomeReduzido,
                                                                Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Ordem, MatrizCurricular.Columns.Pk_MatrizCurricular,
                                                                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                                DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular,
                                                                DistribuicaoCurricular.Columns.CargaHoraria) _
                                                  .From(MatrizCurricular.Schema) _
                                                  .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                                  .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                  .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso) _
                                                  .And(MatrizCurricular.Columns.DisciplinaActiva).IsEqualTo(1)

            'Se tem ano
            If pkAno > 0 Then SQLListaDisciplinas.And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(pkAno)

            ' Ordem is qualified with the MatrizCurricular table name, the same way as in the
            ' select list, so the sort names the same column.
            SQLListaDisciplinas.OrderAsc(Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Ordem)

            ' With pkAno 0 or below, no year filter is applied, so a discipline spread over
            ' several years returns several rows.
            Dim disciplinasTable As DataTable = SQLListaDisciplinas.ExecuteDataSet.Tables(0)

            'Enviar uma com o nome extenso + a distinção de grupo_opcao 
            'NomeDisciplinae(1)
            'NomeDisciplina(2)
            Dim idsDisciplinasAdicionadas As New List(Of String)

            ' Rows arrive in matrix order, so the first row for each discipline and group decides
            ' which distribution and hourly load the entry gets.
            For Each row As DataRow In disciplinasTable.Rows
                Dim pk_disciplina As Integer = CType(row(Disciplina.Columns.Pk_Disciplina), Integer)
                Dim fk_gruopOption As Integer = CType(row(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar), Integer)
                ' Example: discipline 12 in group 0 gives "12#0" and in group 3 gives "12#3".
                ' These are two separate entries, while a second "12#0" row is skipped.
                Dim id As String = pk_disciplina & "#" & fk_gruopOption
                If idsDisciplinasAdicionadas.Contains(id) Then
                    Continue For
                End If

                ' The display name joins the long name with the text that
                ' ConstroiGrupoOpcaoDisciplinar builds for the group. This lets the same
                ' discipline in different groups be told apart.
                Dim nomeDisciplinas As String = row.Try(Disciplina.Columns.NomeExtenso) & EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(fk_gruopOption, False)

                ' Besides the values read from the row, every item gets the same fixed arguments:
                ' 0, empty strings, 1, 1 and False twice.
                items.Add(New DALDTOs.DTODisciplinasTurmaProfij(pk_disciplina, 0, row.Try(MatrizCurricular.Columns.Pk_MatrizCurricular, 0),
                                                             row.Try(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular, 0), fk_gruopOption, nomeDisciplinas,
                                                             row.Try(Disciplina.Columns.NomeReduzido),
                                                             row.Try(MatrizCurricular.Columns.Ordem, 0), "", 1, 1, row.Try(Of Double)(DistribuicaoCurricular.Columns.CargaHoraria, 0.0), False, "", False))

                ' The key is recorded after the Add, so later distribution rows for the same
                ' discipline and group are skipped.
                idsDisciplinasAdicionadas.Add(id)
            Next

            ' Returned in Ordem order. When the course has no active disciplines, the list is
            ' empty.
            Return items
        End Function

#End Region

    End Class

End Namespace
