' Builds three report DataTables with SubSonic queries. The first is a per-class map of planned
' versus taught lesson units for each subject. The second is a student-card sheet with two
' students per row. The third is a per-teacher map of units and hours taught within a date range.
' ImprimirMapa098 joins ServicoTurma's planned hours and units with the taught units from
' ImprimirRelacaoHorasLeccionadas, then uses a teacher-assignment query to move units taught by
' teachers who have finished onto the other rows of the same subject. Each method works only on
' its own local tables and keeps nothing between calls.
Imports ActaDAL
Imports SubSonic
Imports SubSonic.Sugar
Imports BriteRix.DAL
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' funcao que vai buscar o conteudo do mapa 098
        ''' </summary>
        ''' <param name="IDTurma"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ImprimirMapa098(ByVal IDTurma As Int32, ByVal ValorFormulaParaMinutosTempoLectivo As Double, ByVal DataInicio As Date, ByVal DataFim As Date) As DataTable
            'tabela que tera as infos do relatorio
            Dim servProfessor As New ProfessorWebServise
            ' Filled from the teacher IDs found in dsAulasLeccionadas and passed to GetInfoDocente
            ' to resolve each row's teacher name.
            Dim dtProfessores As List(Of DTOProfessores)

            Dim dtRelatorio As New DataTable
            'dicionario que vai guardar, para cada CC, o total listado de tempos dadas para essa CC
            Dim dicInfoAulasLeccionadas As Dictionary(Of String, Int32)
            Dim dsAulasLeccionadas As DataSet

            ' The columns are added in the same order as the values in the Rows.Add call at the
            ' end of the main loop, which fills them by position.
            dtRelatorio.Columns.Add("Disciplina", GetType(String))
            dtRelatorio.Columns.Add("Professor", GetType(String))
            dtRelatorio.Columns.Add("NumHorasAnoLectivo", GetType(Double))
            dtRelatorio.Columns.Add("TemposAnoLectivo", GetType(Double))
            dtRelatorio.Columns.Add("TemposLeccionados", GetType(Double))
            dtRelatorio.Columns.Add("TemposEmFalta", GetType(Double))
            dtRelatorio.Columns.Add("DataPrevistaConclusao", GetType(String))
            dtRelatorio.Columns.Add("IDOfertaCurr", GetType(Int32))

            dtRelatorio.AcceptChanges()

            Dim ListaDisciplinas As List(Of DTODisciplinasTurma) = ServicoTurma.DaListaDisciplinasTurma(IDTurma, ValorFormulaParaMinutosTempoLectivo)
            ' Must expose IDOfertaCurricular, Turno, Professor, Tempo, Disciplina and IDProfessor
            ' columns, because the merge and the main loop below read them by name.
            Dim dtRelacaoLeccionadas As DataTable = ImprimirRelacaoHorasLeccionadas(IDTurma, DataInicio, DataFim, ValorFormulaParaMinutosTempoLectivo)

            'dicionario que guardas por cada oferta curricular, as horas e tempos previstos e anuais
            Dim dicListaTempos As New Dictionary(Of Int32, List(Of Double))
            Dim tmp As List(Of Double)
            ' Keeps only the first Horas and Tempos pair seen for each curricular offer, and skips
            ' discipline 323 entirely. An offer missing from this dictionary produces no report
            ' row later.
            For Each item As DTODisciplinasTurma In ListaDisciplinas
                If item.Pk_Disciplina <> 323 Then
                    tmp = New List(Of Double)
                    If Not dicListaTempos.ContainsKey(item.Pk_OfertaCurricular) Then
                        tmp.Add(item.Horas)
                        tmp.Add(item.Tempos)
                        dicListaTempos.Add(item.Pk_OfertaCurricular, tmp)
                    End If
                End If
            Next
            ' Collects the shift-0 rows whose units have been considered for merging, so they can
            ' be removed after the loops instead of while Select results are being enumerated.
            Dim ListaFalsosTempos As New List(Of DataRow)

            For Each idOferta As Int32 In dicListaTempos.Keys
                ' For each offer split into shifts, every shift row absorbs the units of the
                ' shift-0 rows of the same offer whose Professor value matches. For example, a T1
                ' row with 20 units and a matching shift-0 row with 4 units becomes 24.
                For Each RowPrincipal As DataRow In dtRelacaoLeccionadas.Select("IDOfertaCurricular = " & idOferta & " AND Turno > 0")
                    If dtRelacaoLeccionadas.Select("IDOfertaCurricular = " & idOferta & " AND Turno = 0").Length <> 0 Then
                        For Each Rowsecundario As DataRow In dtRelacaoLeccionadas.Select("IDOfertaCurricular = " & idOferta & " AND Turno = 0")
                            ' A shift-0 row is listed for removal even when no shift row has the
                            ' same Professor value, so its units then appear on no row. Shift-0
                            ' rows of offers without shift rows are kept.
                            If Not ListaFalsosTempos.Contains(Rowsecundario) Then ListaFalsosTempos.Add(Rowsecundario)
                            If DataRows.Try(Of String)(RowPrincipal, "Professor", "") = DataRows.Try(Of String)(Rowsecundario, "Professor", "") Then
                                RowPrincipal("Tempo") = DataRows.Try(Of Int32)(RowPrincipal, "Tempo", 0) + DataRows.Try(Of Int32)(Rowsecundario, "Tempo", 0)
                                RowPrincipal.AcceptChanges()
                            End If

                        Next
                    End If
                Next
            Next
            ' Removing the rows after both loops keeps the Select arrays above valid while they
            ' are being iterated.
            For x As Int32 = 0 To ListaFalsosTempos.Count - 1
                dtRelacaoLeccionadas.Rows.Remove(ListaFalsosTempos(x))
            Next
            dtRelacaoLeccionadas.AcceptChanges()

            'dicionario que tem os tempos já descontados para a oferta curricular
            dicInfoAulasLeccionadas = New Dictionary(Of String, Int32)

            ' One grouped row for each subject, teacher, offer, active flag and end date among the
            ' class's teacher-shift assignments. It is used to decide whether a teacher's
            ' assignment has finished.
            dsAulasLeccionadas = (DB.Select(
                                    New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy),
                                    New Aggregate(ProfessorTurno.Fk_ProfessorColumn, "PKProfessor", AggregateFunction.GroupBy),
                                    New Aggregate(Disciplina.Pk_DisciplinaColumn, "PKDisciplina", AggregateFunction.GroupBy),
                                    New Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy),
                                    New Aggregate(ProfessorTurno.ActivoColumn, "Ativo", AggregateFunction.GroupBy),
                                    New Aggregate(ProfessorTurno.FimColumn, "DataFim", AggregateFunction.GroupBy)
                                    ) _
                                    .From(ProfessorTurno.Schema) _
                                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                    .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                    .ExecuteDataSet())
            ' Asks for the teacher data once, with the distinct teacher IDs, rather than once per
            ' report row.
            dtProfessores = servProfessor.GetDadosDocentes(DataTables.Distinct(dsAulasLeccionadas.Tables(0), "PKProfessor").ToList)

            'o prof tambem n vai mais vir aqui pois já não vai aparecer na folha de rosto
            For Each row As Data.DataRow In dtRelacaoLeccionadas.Rows
                Dim horas, tempos, tempos2 As Double
                Dim aulas As Int32 = 0
                horas = 0
                tempos = 0
                tempos2 = 0
                aulas = 0
                ' Printed as an empty date template in the DataPrevistaConclusao column.
                Dim data As String = "___ /___ /_____"

                Dim oferta As Int32 = DataRows.Try(Of Int32)(row, "IDOfertaCurricular", 0)

                If dicListaTempos.ContainsKey(oferta) Then
                    horas = dicListaTempos(oferta)(0)
                    tempos = dicListaTempos(oferta)(1)
                    ' Remaining units equal the planned units minus the units taught on this row,
                    ' rounded by CInt. With 66 planned and 40 taught this gives 26. It can be
                    ' negative and is clamped when the row is added.
                    tempos2 = CInt(tempos - DataRows.Try(Of Double)(row, "Tempo", 0))
                    ' nome da disciplina
                    Dim nomeDisciplina As String = DataRows.Try(Of String)(row, "Disciplina", "")
                    'adiciono o turno caso exista
                    If DataRows.Try(Of Int32)(row, "Turno", 0) >= 1 Then
                        nomeDisciplina &= " (T" & DataRows.Try(Of Int32)(row, "Turno", 0) & ")"
                    End If

                    Dim nomeProfessor As String = servProfessor.GetInfoDocente(dtProfessores, DataRows.Try(Of Int32)(row, "IDProfessor", 0)).Nome
                    Dim flagDataFimOk As Boolean


                    ' The finished-teacher check runs only when exactly one grouped assignment row
                    ' exists for this offer and teacher. With zero rows or several rows, the row
                    ' keeps its computed remaining units.
                    If dsAulasLeccionadas.Tables(0).Select("IDOfertaCurricular = " & oferta & " AND PKProfessor = " & DataRows.Try(Of Int32)(row, "IDProfessor", 0) & "").Count = 1 Then

                        flagDataFimOk = False

                        For Each rowProf As DataRow In dsAulasLeccionadas.Tables(0).Select("IDOfertaCurricular = " & oferta & " AND PKProfessor = " & DataRows.Try(Of Int32)(row, "IDProfessor", 0) & "")
                            ' True and 1900-01-01 are the fallbacks passed to DataRows.Try. With
                            ' the date fallback, an active assignment counts as ended before
                            ' DataFim.
                            Dim flagAtivo As Boolean = DataRows.Try(Of Boolean)(rowProf, "Ativo", True)
                            Dim dataFimProf As Date = DataRows.Try(Of Date)(rowProf, "DataFim", New Date(1900, 1, 1))

                            ' An inactive assignment counts as finished. An active one counts as
                            ' finished only if its end date falls before the report's end date.
                            If flagAtivo = True Then
                                If dataFimProf.Date < DataFim.Date Then
                                    flagDataFimOk = True

                                End If

                            Else
                                flagDataFimOk = True
                            End If
                        Next

                        ' A finished teacher's row shows zero remaining units. Its taught units
                        ' are summed under "name#offer" so they can be subtracted from the other
                        ' teachers' rows of the same subject below.
                        If flagDataFimOk = True Then
                            Dim auxKey As String = nomeDisciplina & "#" & oferta

                            'esta na lista 
                            tempos2 = 0
                            If dicInfoAulasLeccionadas.ContainsKey(auxKey) Then
                                dicInfoAulasLeccionadas(auxKey) += DataRows.Try(Of Int32)(row, "Tempo", 0)
                            Else
                                dicInfoAulasLeccionadas(auxKey) = DataRows.Try(Of Int32)(row, "Tempo", 0)
                            End If


                        End If
                    End If

                    ' TemposEmFalta is clamped at zero. TemposLeccionados repeats the row's Tempo
                    ' as a Double.
                    dtRelatorio.Rows.Add((nomeDisciplina), nomeProfessor, (horas), (tempos), (DataRows.Try(Of Double)(row, "Tempo", 0)), (IIf(tempos2 < 0, 0, tempos2)), data, oferta)
                End If
            Next

            ' Runs after all rows exist, so a finished teacher's units reach every row of the same
            ' subject and offer, whichever order the rows were added in.
            Dim ListaKeysOk As Dictionary(Of String, Int32).KeyCollection = dicInfoAulasLeccionadas.Keys
            For Each auxKey As String In ListaKeysOk
                Dim list() As String = Split(auxKey, "#")
                Dim nomeDisciplina As String = list(0)
                Dim idOfertaCurr As Int32 = CInt(list(1))
                ' The TemposEmFalta > 0 filter excludes the finished teachers' own rows, which
                ' were set to zero above.
                For Each RowDel As DataRow In dtRelatorio.Select("IDOfertaCurr = " & idOfertaCurr & " AND Disciplina = '" & nomeDisciplina & "' AND TemposEmFalta > 0")
                    ' For example, 26 units still missing minus 10 taught by a finished teacher
                    ' leaves 16. A result below zero is stored as 0.
                    Dim aux As Double = DataRows.Try(Of Double)(RowDel, "TemposEmFalta", 0) - dicInfoAulasLeccionadas(auxKey)
                    If aux < 0 Then
                        aux = 0
                    End If
                    RowDel("TemposEmFalta") = aux
                    RowDel.AcceptChanges()
                Next
            Next


            Return dtRelatorio
        End Function

        ''' <summary>
        '''  função para imprimir cartões de estudante
        ''' </summary>
        ''' <param name="IDTurma"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ImprimirCartaoEstudante(ByVal IDTurma As Int32) As DataTable
            Dim head As Int32
            'tabela que tera as infos do relatorio
            Dim resultado As New DataTable

            head = 0

            ' adiciono os cabeçalhos
            For x As Int32 = 1 To 2
                ' Each row holds two cards. The columns are NumAluno_1, NumAluno_2, Foto_1,
                ' Foto_2, NomeAluno_1, NomeAluno_2, in the order the Rows.Add call below fills
                ' them by position.
                resultado.Columns.Add("NumAluno_" & x, GetType(Int32))
                resultado.AcceptChanges()
            Next
            For x As Int32 = 1 To 2
                resultado.Columns.Add("Foto_" & x, GetType(Byte()))
                resultado.AcceptChanges()
            Next
            For x As Int32 = 1 To 2
                resultado.Columns.Add("NomeAluno_" & x, GetType(String))
                resultado.AcceptChanges()
            Next

            Dim ListaAlunos As List(Of DTOListaAlunosDirectorTurma) = ServicoTurma.DaListaAlunosTurma(IDTurma)
            ' The comparer fixes the order of the students across the card pairs.
            ListaAlunos.Sort(New ComparadorDTOAlunosTurma)


            ' Students are taken in pairs, so 5 students give 3 rows (z = 0, 2 and 4), and the
            ' last row has only its first card filled.
            For z As Int32 = 0 To ListaAlunos.Count - 1 Step 2
                Dim numAluno As New List(Of Int32)
                Dim byteImagem As New List(Of Byte())
                Dim nomeAluno As New List(Of String)

                For x As Int32 = z To z + 1 Step 1
                    If x <= ListaAlunos.Count - 1 Then
                        numAluno.Add(ListaAlunos(x).Processo)
                        ' Loads the photo bytes for each student one at a time, using the
                        ' student's Fk_Aluno.
                        Dim ImagemAluno As New BriteRix.DALIMAGENS.Imagem(BriteRix.DALIMAGENS.Imagem.Columns.Fk_Aluno, ListaAlunos(x).FK_Aluno)
                        byteImagem.Add(ImagemAluno.ImagemX)
                        nomeAluno.Add(ListaAlunos(x).NomeAluno)
                    Else
                        ' An odd count pads the last pair with number 0, no photo and an empty
                        ' name, so each row always has six values.
                        numAluno.Add(0)
                        byteImagem.Add(Nothing)
                        nomeAluno.Add("")
                    End If

                Next

                ' The lists always hold exactly two entries each, because the inner loop runs
                ' twice for every z.
                resultado.Rows.Add(numAluno(0), numAluno(1), byteImagem(0), byteImagem(1), nomeAluno(0), nomeAluno(1))
                resultado.AcceptChanges()
            Next

            Return resultado
        End Function

        ''' <summary>
        '''  Função que devolve os tempos e horas leccionados pelo professor em cada turma e disciplina
        ''' </summary>
        ''' <param name="IDProfessor">
        ''' Pk do Professor
        ''' </param>
        ''' <param name="AnoLectivo">
        ''' Ano Letivo 
        ''' </param>
        ''' <param name="DataInicio">
        ''' Data de Inicio da seleção
        ''' </param>
        ''' <param name="DataFim">
        ''' Data de Fim da seleção
        ''' </param>
        ''' <returns>
        ''' Uma Datatable com os tempos e horas leccionados pelo professor
        ''' </returns>
        ''' <remarks></remarks>
        Public Function ImprimirMapa101(ByVal IDProfessor As Int32, ByVal AnoLectivo As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable
            Dim tabelaFinal As New DataTable
            Dim numeroTempos As Int32 = 0
            Dim numeroHoras As Double = 0
            Dim DsSumarios As New DataSet
            ' Joint-lesson keys already counted for shift rows, shared across all rows of the
            ' report, so a joint summary is counted once per teacher report.
            Dim listaSumarios As New List(Of String)
            ' Distinct class IDs met in the main loop. They are used at the end to fetch each
            ' class's discipline table.
            Dim listadrepete As New List(Of Int32)

            'CRIAÇÂO DAS COLUNAS       
            tabelaFinal.Columns.Add("Disciplina", GetType(String))
            tabelaFinal.Columns.Add("Professor", GetType(String))
            tabelaFinal.Columns.Add("IDProfessor", GetType(Int32))
            tabelaFinal.Columns.Add("Turno", GetType(Int32))
            tabelaFinal.Columns.Add("Tempo", GetType(Int32))
            tabelaFinal.Columns.Add("Horas", GetType(Double))
            tabelaFinal.Columns.Add("IDOfertaCurricular", GetType(Int32))
            tabelaFinal.AcceptChanges()

            Dim auxDisciplina As String
            Dim idOfertaCurricular As Int32
            Dim designacaoTurma As String
            Dim nomeDisciplina As String
            Dim disciplinaTurma As String
            Dim tabelaGrandeTurno As DataTable
            Dim aux As Int32

            'Selecionar professor, professorsumarios, turmas, ofertaCurricular group by Disciplina  
            DsSumarios =
             DB.Select(
             New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy),
             New Aggregate(OfertaTurno.NumeroColumn, "Turno", AggregateFunction.GroupBy),
             New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
             New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
             New Aggregate(Disciplina.Pk_DisciplinaColumn, "PKDisciplina", AggregateFunction.GroupBy),
             New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "PKOfertaTurno", AggregateFunction.GroupBy),
             New Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy),
             New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
             New Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy),
             New Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
             New Aggregate(OfertaCurricular.OrdemColumn, AggregateFunction.GroupBy)
             ) _
                .From(ProfessorTurno.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                .And(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                .OrderAsc({Turma.Columns.Fk_Ano}) _
                .OrderAsc({Tables.OfertaCurricular + "." + OfertaCurricular.Columns.Ordem}) _
                    .ExecuteDataSet()

            auxDisciplina = ""
            'Lista de strings com as disciplinas que vão aparecer no relatorio
            Dim listaDisciplinas As New List(Of String)
            Dim listaDisciplinas102 As New List(Of String)
            ' The loop keeps enumerating the first query's rows even though DsSumarios is
            ' reassigned inside it, because For Each took this Rows collection once at the start.
            For Each rowSumario As DataRow In DsSumarios.Tables(0).Rows
                'obter a designação da turma
                designacaoTurma = ""
                ' Only Fk_Ano values 14, 15 and 16 map to a labelled class name. Any other year
                ' leaves the label empty.
                Select Case CInt(rowSumario("IDAno"))
                    Case Is = 14
                        designacaoTurma = "1(10) " & CStr(rowSumario("NomeTurma"))
                    Case Is = 15
                        designacaoTurma = "2(11) " & CStr(rowSumario("NomeTurma"))
                    Case Is = 16
                        designacaoTurma = "3(12) " & CStr(rowSumario("NomeTurma"))
                End Select

                'obter o ano
                idOfertaCurricular = CInt(rowSumario("IDOfertaCurricular"))

                If Not listadrepete.Contains(CInt(rowSumario("IDTurma"))) Then
                    listadrepete.Add(CInt(rowSumario("IDTurma")))

                End If

                'adiciona o disciplina 
                auxDisciplina = CStr(rowSumario("PKDisciplina")) & "#" & IDProfessor & "#" & idOfertaCurricular


                ' Summaries of this teacher for this class, subject and offer shift, ordered by
                ' date.
                DsSumarios = (DB.Select() _
                      .From(ProfessorSumario.Schema) _
                      .Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(CInt(rowSumario("IDTurma"))) _
                      .And(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(rowSumario("PKDisciplina")) _
                      .And(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                      .And(ProfessorSumario.Columns.Fk_OfertaTurno).IsEqualTo(rowSumario("PKOfertaTurno")) _
                      .OrderAsc({ProfessorSumario.Columns.DataSumario}) _
                      .ExecuteDataSet())
                aux = 0
                numeroHoras = 0
                numeroTempos = 0

                For Each rowDs As DataRow In DsSumarios.Tables(0).Rows
                    Dim dataSumario As Date = UtilService.CDateMinha(rowDs.Item("DataSumario"))
                    ' Counts the summaries dated inside the range. A summary with a non-empty
                    ' SumarioAulasConjuntas key is counted only the first time that key appears.
                    If (dataSumario.Date >= DataInicio) And (UtilService.CDateMinha(rowDs.Item("DataSumario")).Date <= DataFim) Then
                        Dim valueKey As String = DataRows.Try(Of String)(rowDs, "SumarioAulasConjuntas", "")
                        If valueKey <> "" Then
                            If (listaSumarios.Contains(valueKey)) Then
                                Continue For
                            Else
                                listaSumarios.Add(valueKey)
                            End If
                        End If
                        aux = aux + 1
                    End If
                Next
                ' Hours are the counted units times the formula value, rounded to two decimals.
                ' For example, 12 units at 0.75 give 9.
                numeroHoras = Math.Round(aux * ValorFormulaParaMinutosTempoLectivo, 2)
                nomeDisciplina = rowSumario("Disciplina")
                ' The " - F. Técnica" suffix is added only when the training component is 14 and
                ' an optional discipline group is set. The outer check stops CInt from running on
                ' DBNull.
                If rowSumario("IDComponenteFormacao") IsNot DBNull.Value Then
                    If CInt(rowSumario("IDComponenteFormacao")) = 14 And rowSumario("IDGrupoOpcaoDisciplinar") IsNot DBNull.Value Then
                        nomeDisciplina = nomeDisciplina & " - F. Técnica"
                    End If
                End If
                'coloca as linhas
                tabelaFinal.Rows.Add(designacaoTurma, nomeDisciplina, IDProfessor, rowSumario("Turno"), aux, numeroHoras, idOfertaCurricular)
                tabelaFinal.AcceptChanges()


                ' This is true only for the first row with the same discipline, teacher and
                ' oferta, because the key is added after this check. That row also adds the
                ' summaries recorded without a shift.
                If Not listaDisciplinas.Contains(auxDisciplina) Then
                    'obter o Numnero de aulas Leccionadas
                    DsSumarios = (DB.Select() _
                        .From(ProfessorSumario.Schema) _
                         .Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(CInt(rowSumario("IDTurma"))) _
                         .And(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(rowSumario("PKDisciplina")) _
                        .And(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                        .And(ProfessorSumario.Columns.Fk_OfertaTurno).IsEqualTo(0) _
                        .OrderAsc({ProfessorSumario.Columns.DataSumario}) _
                        .ExecuteDataSet())

                    ' Shift-0 summaries are counted once per subject, teacher and offer, with
                    ' their own joint-key list, separate from the one used for shift rows.
                    aux = 0
                    numeroHoras = 0
                    numeroTempos = 0
                    'Contabilizar as aulas e ver se alguma esta fora entre as duas datas


                    For Each rowDs As Data.DataRow In DsSumarios.Tables(0).Rows
                        If (UtilService.CDateMinha(rowDs.Item("DataSumario"))) >= DataInicio And UtilService.CDateMinha(rowDs.Item("DataSumario")) <= DataFim Then
                            Dim valueKey As String = DataRows.Try(Of String)(rowDs, "SumarioAulasConjuntas", "")
                            If valueKey <> "" Then
                                If (listaDisciplinas102.Contains(valueKey)) Then
                                    Continue For
                                Else
                                    listaDisciplinas102.Add(valueKey)
                                End If
                            End If

                            aux = aux + 1
                        End If
                    Next

                    ' A shift-0 row is added only when at least one unit was counted, unlike the
                    ' shift rows, which are added even when empty.
                    If aux <> 0 Then
                        numeroHoras = Math.Round(aux * ValorFormulaParaMinutosTempoLectivo, 2)
                        disciplinaTurma = rowSumario("Disciplina")
                        If rowSumario("IDComponenteFormacao") IsNot DBNull.Value Then
                            If CInt(rowSumario("IDComponenteFormacao")) = 14 And rowSumario("IDGrupoOpcaoDisciplinar") IsNot DBNull.Value Then
                                disciplinaTurma = disciplinaTurma & " - F. Técnica"
                            End If
                        End If
                        'coloca as linhas
                        tabelaFinal.Rows.Add(designacaoTurma, disciplinaTurma, IDProfessor, 0, aux, numeroHoras, idOfertaCurricular)
                        tabelaFinal.AcceptChanges()

                    End If
                End If

                ' The key is added after the check above, so the following rows with the same
                ' subject, teacher and offer skip the shift-0 query.
                listaDisciplinas.Add(auxDisciplina)


            Next

            'UPDATE tabela grande para por no turno = -1 as todas as disciplinas que o professor da as turmas em dois turnos e que existe prof so
            'no segundo turno
            For i As Integer = 0 To listadrepete.Count - 1
                tabelaGrandeTurno = New DataTable
                ' Each class's discipline table is fetched with the same formula value. It must
                ' expose Turno, NomeExtenso and Pk_OfertaCurricular, which are read below.
                tabelaGrandeTurno = ServicoTurma.DaListaDisciplinasTurmaDataTable(listadrepete(i), ValorFormulaParaMinutosTempoLectivo)

                Dim rowDisci101 As System.Data.DataRow
                ' Matching is by the discipline name, held in the Professor column, and the oferta
                ' ID, and every match is set to Turno -1.
                For Each rowDisci101 In tabelaGrandeTurno.Select("Turno = '1'")
                    For Each rowDisc102 As Data.DataRow In tabelaFinal.Select("Professor = '" & CStr(rowDisci101("NomeExtenso")) & "' and IDOfertaCurricular = " & CInt(rowDisci101("Pk_OfertaCurricular")) & "")
                        rowDisc102("Turno") = -1
                        rowDisc102.AcceptChanges()
                    Next
                Next
            Next

            ' Rows keep their query order: by class year, then by the offer's Ordem, each shift
            ' row possibly followed by its shift-0 row. Some Turno values may be -1 after the
            ' update above.
            Return tabelaFinal

        End Function


    End Class
End Namespace
