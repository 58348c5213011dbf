' Builds two report tables for a turma. The first is an absence map with one row per student and a
' pair of absence-count cells for each chosen subject and module. The second lists a module's
' lesson summaries, each with the process numbers of students absent at that lesson. Each method
' fetches its data from several services and fixes the DataTable columns before adding rows. Each
' row's values must follow the column order, and the table is sorted before it is returned.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports System.Linq
Imports InovarDal.DALPROFISSIONAL
Imports Relatorios.Alunos
Imports NivelEnsino = TalroZo.EnsinoBasico.NivelEnsino

Namespace InovarProfij

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Each row holds a number (process or order), the name, a status cell, then two cells per
        ''' subject followed by two per module. The pairs are positional: the Nth FJ/FI pair belongs
        ''' to the Nth entry of totalCabecalhos, subjects first. The result is a one-entry
        ''' dictionary mapping the sorted table to that heading list, so the caller can label the
        ''' pairs.
        ''' </summary>
        Public Function ImprimirMapaPJ01FaltasProfij(lDiscp As List(Of DTODisciplina), lModulos As List(Of DTODisciplina), pkTurma As Integer, ordemAlfabetica As Boolean, dataInicio As Date, datatermo As Date, periodo As Integer, ordemProcesso As Boolean) As Dictionary(Of DataTable, List(Of String))
            'CALCULAR NUMERO DE ´DISCIPLINAS E MODULOS
            'CABEÇALHO DA DT
            'OBJETO COM TODAS AS DISCIPLINAS E MODULOS E OS SEUS RESPETIVOS PKs
            Dim t = New Turma(pkTurma)
            Dim ano = t.Fk_Ano
            ' For the years 32, 34, 35 and 38, the status cell uses the "Aprovado"/"Não Aprovado"
            ' wording instead of "Transita"/"Não Transita".
            Dim anoSecundarioRVCC = {32, 34, 35, 38}.Contains(ano)
            Dim fService = New FaltasServiceNovoLayout
            Dim matService = New MatriculasNovoLayoutService
            Dim matServiceAntigo = New MatriculasService
            Dim tService = New TurmaServiceNovoLayout
            Dim fServiceAntigo = New FaltasService

            Dim table = New DataTable
            Dim totalCabecalhos As New List(Of String)
            For Each disciplina In lDiscp
                totalCabecalhos.Add(disciplina.Sigla)
            Next
            For Each modulo In lModulos
                totalCabecalhos.Add(modulo.Sigla)
            Next
            ' Each subject and module gets one FJ/FI pair. For example, 3 subjects and 2 modules
            ' give FJ1..FJ5 and FI1..FI5, which is 13 columns with the first three.
            Dim tamanho = lDiscp.Count + lModulos.Count

            With table.Columns
                .Add("Num_Matricula", GetType(Integer))
                .Add("Nome", GetType(String))
                .Add("Averbamentos", GetType(String))
                For i = 1 To tamanho
                    .Add("FJ" + CStr(i), GetType(String))
                    .Add("FI" + CStr(i), GetType(String))
                Next
            End With
            table.AcceptChanges()

            Dim totalAlunos As List(Of DTOAlunoDaTurmaEDisciplina)
            totalAlunos = New TurmaServiceNovoLayout().DaListaAlunosTurma(pkTurma, False)

            'Listas Auxiliauares
            Dim lPksDisciplinas = lDiscp.Select(Function(x) x.Pk_Disciplina).ToList
            Dim lPksModulo = lModulos.Select(Function(x) x.Pk_Disciplina).ToList
            ' Matrícula keys let the situations below be fetched once in bulk for the whole class,
            ' not once per student.
            Dim lPksMatriculas = totalAlunos.Select(Function(x) x.FK_Matricula).ToList

            'Vai buscar situacoes da disciplinas e dos modulos
            Dim matServiceNovo As New MatriculasNovoLayoutService
            Dim situacoesDaMatricula = matServiceNovo.DaListaSituacaoDaMatricula(lPksMatriculas)
            Dim situacoesDaLinhaMatriculasDisciplinas = matServiceNovo.DaListaSituacoesLinhaMatricula(lPksMatriculas, lPksDisciplinas, False)
            ' Module situations come back as a dictionary keyed "matrícula#module". Each value is
            ' read by index: 0 is the situation id, 1 the date and 2 the description.
            Dim situacoesDaLinhaMatriculasModulos = New MatriculasService().DaListaSituacoesLinhaMatriculaMoludo(lPksMatriculas, lPksModulo)

            Dim servicoUtil As New GLOBAL_.UtilService

            'CICLO PARA DEFINIR SE O ALUNO TRANSITA OU NÃO
            'VERIFICAR SE É TECNOLOGICO OU CTESP
            For Each aluno As DTOAlunoDaTurmaEDisciplina In totalAlunos

                'Carrega valores parciais, que não são alterados
                Dim values = New List(Of String)

                ' The first column is typed Integer, so the process or order text must convert to
                ' a number when the row is added.
                If ordemProcesso Then
                    values.Add(aluno.Processo.ToString)
                Else
                    values.Add(aluno.Ordem.ToString)
                End If

                values.Add(aluno.NomeAluno)

                ' The status cell is filled only for periodo 3; in other periods it stays empty
                ' but is still added, keeping the positions aligned.
                If periodo = 3 Then
                    If anoSecundarioRVCC Then
                        values.Add(If(aluno.TransitaDeAno, "Aprovado", "Não Aprovado"))
                    Else
                        values.Add(If(aluno.TransitaDeAno, "Transita", "Não Transita"))
                    End If
                Else
                    values.Add("")
                End If

                For Each disciplina In lDiscp

                    'Percorre as disciplina para ver se o aluno farltaou ni existe algum racio
                    Dim dataFJ = fService.DaListaNumeroFaltas({aluno.FK_Matricula}.ToList, dataInicio, datatermo, lPksDisciplinas, False)

                    Dim sitM = situacoesDaMatricula.Find(Function(y) y.IdMatricula = aluno.FK_Matricula)
                    Dim sitLM = situacoesDaLinhaMatriculasDisciplinas.Find(Function(y) y.IdMatricula = aluno.FK_Matricula AndAlso y.IdDisciplina = disciplina.Pk_Disciplina)

                    ' With no matrícula situation, no cells are added for this subject.
                    If sitM Is Nothing Then
                    Else
                        If sitLM Is Nothing Then
                            ' Without a line situation, both cells show the matrícula abbreviation
                            ' when its situation is not 1, otherwise "--".
                            values.Add(If(Not sitM.IdSituacao = 1, sitM.AbreviaturaSituacao, "--"))
                            values.Add(If(Not sitM.IdSituacao = 1, sitM.AbreviaturaSituacao, "--"))
                            Continue For
                        End If
                        'Determina nos Slots horários ou não se o aluno está ativo ou não para aquela disciplinar ou dia.
                        Dim pkDisc = disciplina.Pk_Disciplina
                        ' Counts are computed only when the matrícula situation is 1 and the
                        ' subject line situation is not 5. In the other cases the cells show the
                        ' abbreviation, or "--" when the matrícula situation is 1.
                        If Not sitLM.IdSituacao = 5 AndAlso sitM.IdSituacao = 1 Then
                            'Se for Aluno Ativo no Processo calcula as faltas
                            Dim dic_FJ_Injust = New Dictionary(Of Integer, Integer)
                            ' The filter also requires the option group to match, so absences for
                            ' this subject recorded under another group are not counted.
                            Dim filtro = "Fk_Disciplina = " & disciplina.Pk_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & disciplina.Fk_GrupoOpcaoDisciplinar

                            ' DataRows.Try treats a missing Faltas value as 0. Example: type 1
                            ' rows summing to 2, type 3 to 1 and type 4 to 4 give FJ "4" and FI
                            ' "3".
                            dic_FJ_Injust(1) = (dataFJ.Select(filtro & " AND Fk_TipoFalta = 1").Sum(Function(row) DataRows.Try(row, "Faltas", 0)))
                            dic_FJ_Injust(3) = (dataFJ.Select(filtro & " AND Fk_TipoFalta = 3").Sum(Function(row) DataRows.Try(row, "Faltas", 0)))
                            dic_FJ_Injust(4) = (dataFJ.Select(filtro & " AND Fk_TipoFalta = 4").Sum(Function(row) DataRows.Try(row, "Faltas", 0)))

                            ' Type 3 absences are folded into the type 1 total, which feeds the FI
                            ' cell; the FJ cell comes from type 4 alone.
                            dic_FJ_Injust(1) += dic_FJ_Injust(3)

                            Dim faltasJ, faltasI As Integer

                            faltasJ = dic_FJ_Injust(4)
                            faltasI = dic_FJ_Injust(1)

                            ' A zero count is printed as "--", which looks the same as an inactive
                            ' student whose matrícula situation is 1.
                            values.Add(If(faltasJ = 0, "--", faltasJ.ToString))
                            values.Add(If(faltasI = 0, "--", faltasI.ToString))

                        Else 'Se for não for ativo escreve no não ativo no slot horário
                            values.Add(If(Not sitM.IdSituacao = 1, sitM.AbreviaturaSituacao, "--"))
                            values.Add(If(Not sitM.IdSituacao = 1, sitM.AbreviaturaSituacao, "--"))
                        End If

                    End If

                Next
                ' Module absences are loaded once per student, for all listed modules, through the
                ' older service.
                Dim faltasMod = fServiceAntigo.DaListaNumeroFaltasModulos({aluno.FK_Matricula}.ToList, dataInicio, datatermo, lPksModulo, False)

                'Vai buscar as faltas

                For Each modulo In lModulos
                    ' The same matrícula situation is looked up for each module, and when it is
                    ' missing no module cells are added.
                    Dim sitM = situacoesDaMatricula.Find(Function(y) y.IdMatricula = aluno.FK_Matricula)

                    'Não imprime as faltas dos que não estão ativos
                    If sitM Is Nothing Then
                        Continue For
                    End If

                    ' The placeholder starts with situation 5, so a module with no stored line
                    ' situation is treated as inactive and shows "--" or the abbreviation.
                    Dim sitFicticiaLM As New MatriculasNovoLayoutService.SituacaoDaLinhaMatricula With {.IdDisciplina = modulo.Pk_Disciplina, .IdMatricula = aluno.FK_Matricula, .IdSituacao = 5}
                    Dim key = aluno.FK_Matricula & "#" & modulo.Pk_Disciplina
                    If situacoesDaLinhaMatriculasModulos.ContainsKey(key) Then
                        Dim value = situacoesDaLinhaMatriculasModulos.Item(key)
                        sitFicticiaLM.IdSituacao = CInt(value(0))
                        ' A date field that does not parse falls back to 1900-01-01.
                        sitFicticiaLM.DataSituacao = If(IsDate(value(1)), CDate(value(1)), New Date(1900, 1, 1))
                        sitFicticiaLM.Situacao = value(2)
                    End If
                    'Determina nos Slots horários ou não se o aluno está ativo ou não para aquela disciplinar ou dia.
                    Dim pkDisc = modulo.Pk_Disciplina
                    If Not sitFicticiaLM.IdSituacao = 5 AndAlso sitM.IdSituacao = 1 Then
                        'Se for Aluno Ativo no Processo calcula as faltas
                        Dim dic_FJ_Injust = New Dictionary(Of Integer, Integer)
                        ' Unlike the subject filter, module absences are filtered by module only,
                        ' with no option-group condition.
                        Dim filtro = "Fk_Disciplina = " & pkDisc

                        dic_FJ_Injust(1) = (faltasMod.Select(filtro & " AND Fk_TipoFalta = 1").Sum(Function(row) DataRows.Try(row, "Faltas", 0)))
                        dic_FJ_Injust(3) = (faltasMod.Select(filtro & " AND Fk_TipoFalta = 3").Sum(Function(row) DataRows.Try(row, "Faltas", 0)))
                        dic_FJ_Injust(4) = (faltasMod.Select(filtro & " AND Fk_TipoFalta = 4").Sum(Function(row) DataRows.Try(row, "Faltas", 0)))

                        ' As with subjects, type 3 is added into the type 1 total before the
                        ' counts are written.
                        dic_FJ_Injust(1) += dic_FJ_Injust(3)

                        Dim faltasJ, faltasI As Integer

                        faltasJ = dic_FJ_Injust(4)
                        faltasI = dic_FJ_Injust(1)

                        values.Add(If(faltasJ = 0, "--", faltasJ.ToString))
                        values.Add(If(faltasI = 0, "--", faltasI.ToString))
                    Else 'Se for não for ativo escreve no não ativo no slot horário
                        values.Add(If(Not sitM.IdSituacao = 1, sitM.AbreviaturaSituacao, "--"))
                        values.Add(If(Not sitM.IdSituacao = 1, sitM.AbreviaturaSituacao, "--"))
                    End If

                Next

                ' The values go into the columns purely by position, so their count and order must
                ' match the columns defined above.
                table.Rows.Add(values.ToArray)
            Next

            table.AcceptChanges()

            ' Rows are ordered by the first column unless alphabetical order is requested, in
            ' which case they are ordered by Nome.
            Dim orderBy As String = "Num_Matricula"
            If ordemAlfabetica Then orderBy = "Nome"

            Dim dic = New Dictionary(Of DataTable, List(Of String))

            ' The sorted table returned by SortDT becomes the dictionary key; the heading list is
            ' passed through unchanged.
            dic.Add(GLOBAL_.UtilService.SortDT(Of Integer)(table, orderBy, True), totalCabecalhos)

            Return dic
        End Function

        ''' <summary>
        ''' Produces one row per summary of a single module in the given turma and date range.
        ''' Summaries are numbered in sequence from the turno's starting number plus the count of
        ''' earlier summaries. Each row lists the process numbers of students absent at that
        ''' lesson's start time, and the table is returned sorted by NumSumario.
        ''' </summary>
        Public Function ImprimirMapa032(pkTurma As Integer, dataInicio As Date, dataFim As Date, pkDisciplina As Integer, pkOfertaTurno As Integer) As DataTable
            Dim pService As New ProfessorService
            ' Each summary's Fk_Modulo must be a key of this dictionary, because the module
            ' designation is read through its indexer further down.
            Dim modulosDoCurso As Dictionary(Of Integer, Cursos_Ufcd) = pService.DaHashModulosDoCursoPelaTurma(pkTurma)
            ''Define DataTable
            Dim table As New DataTable

            With table.Columns
                .Add("Docente", GetType(String))
                .Add("Disciplina", GetType(String))
                .Add("Turma", GetType(String))
                .Add("Data", GetType(Date))
                .Add("NumSumario", GetType(Integer))
                .Add("NumTempo", GetType(String))
                .Add("NumModulo", GetType(String))
                .Add("TextoSumario", GetType(String))
                .Add("FaltasAlunos", GetType(String))
            End With
            table.AcceptChanges()

            ' SubSonic builds the SELECT with the join to Turma, and the WHERE and ORDER BY
            ' clauses are appended as parameterised text.
            Dim sqlProfSumario As String = DALENSINOBASICO.DB.Select(
                                 ProfessorSumarioModulo.Columns.Pk_ProfessorSumario & " AS Pk_ProfessorSumario",
                                 ProfessorSumarioModulo.Columns.DataSumario & " AS DataSumario",
                                 ProfessorSumarioModulo.Columns.DescricaoSumario & " AS DescricaoSumario",
                                 ProfessorSumarioModulo.Columns.DataGravacao & " AS DataGravacao",
                                 ProfessorSumarioModulo.Columns.Fk_Professor & " AS Fk_Professor",
                                 ProfessorSumarioModulo.Columns.HoraInicio & " AS HoraInicio",
                                 ProfessorSumarioModulo.Columns.HoraTermo & " AS HoraTermo",
                                 ProfessorSumarioModulo.Columns.Fk_Modulo & " AS Fk_Modulo",
                                 Turma.Columns.Designacao & " AS Designacao").From(ProfessorSumarioModulo.Schema).InnerJoin(Turma.Pk_TurmaColumn, ProfessorSumarioModulo.Fk_TurmaColumn).BuildSqlStatement

            ' Summaries with turno 0 are always included, along with the requested turno. Ordering
            ' by date and start time sets the numbering sequence.
            sqlProfSumario += " WHERE " &
                              ProfessorSumarioModulo.Columns.DataSumario & " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataFim, 105)" & " AND " &
                              ProfessorSumarioModulo.Columns.Fk_Turma & " = @pkTurma " &
                              " AND " & ProfessorSumarioModulo.Columns.Fk_OfertaTurnoModulo & " IN (0, @pkOfertaTurno)" &
                              " AND " & ProfessorSumarioModulo.Columns.Fk_Modulo & " = @pkDisciplina " &
                             " ORDER BY " & ProfessorSumarioModulo.Columns.DataSumario & ", " &
                                            ProfessorSumarioModulo.Columns.HoraInicio

            Dim uService As New GLOBAL_.UtilService
            Dim tService As New TurmaServiceNovoLayout
            Dim dtProfSumario = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sqlProfSumario, SQL.Parameter(Of Integer)("pkTurma", pkTurma),
                                      SQL.Parameter(Of Integer)("pkOfertaTurno", pkOfertaTurno),
                                      SQL.Parameter(Of DateTime)("dataInicio", dataInicio),
                                      SQL.Parameter(Of DateTime)("dataFim", dataFim),
                                      SQL.Parameter(Of Integer)("pkDisciplina", pkDisciplina))

            ' The turma's pre-school years are passed to the absence query.
            Dim anosPre = tService.VerificaAnoTurmaPelaTurma(pkTurma)(NivelEnsino.Pre)

            'FK_PROFESSOR
            Dim identProfs As Dictionary(Of Integer, Professor) = EnsinoBasico.UtilService.DaIdentProfs(dtProfSumario.Distinct("Fk_Professor"))

            'Faltas
            Dim dtFaltas = New FaltasService().DaListaPksAlunosFaltaramDiaTemposLectivosModulo(dataInicio, dataFim, pkTurma, pkDisciplina, anosPre)

            ' Student identities are loaded only for students who appear in the absence data.
            Dim identAlunos = EnsinoBasico.UtilService.DaIdentAlunos(dtFaltas.Distinct("Fk_Aluno"))

            Dim sService As New EnsinoBasico.SumariosService

            Dim dicNumS = sService.DaNumeroInicialSumariosModulos({pkOfertaTurno}.ToList)
            Dim numIncial = dicNumS(pkOfertaTurno)
            ' Example: a starting number of 1 with 12 summaries before dataInicio makes the first
            ' row number 13.
            Dim numSumario = numIncial + sService.DaNumeroSumariosAte(dataInicio, pkTurma, pkOfertaTurno, pkDisciplina)

            Dim tSevice As New TurmasService
            ' Each value is "flag#number"; when the flag is true, the label gets " (T number)"
            ' appended for a specific turno.
            Dim dic = tSevice.VerificaSeTemTurnosModulos(pkTurma, {pkDisciplina}.ToList)
            Dim tempoDesignacao = ""
            If dic.ContainsKey(pkOfertaTurno) Then
                Dim values = dic(pkOfertaTurno).Split("#"c)
                If CBool(values(0)) Then tempoDesignacao = tempoDesignacao & " (T" & CInt(values(1)) & ")"
            End If

            For Each row As DataRow In dtProfSumario.Rows
                ' The date is turned into a zero-padded dd-mm-yyyy string, which is used both in
                ' the absence filter and in the Data column.
                Dim dataSumario As String = GLOBAL_.UtilService.CDateMinha(CStr(row("DataSumario"))).To_ddmmyyyy_ZeroPadded

                'Busca uma data row com as faltas

                ' A module absence is stored with the start time of its lesson, not a lesson slot.
                Dim tempo As String = DataRows.Try(Of String)(row, "HoraInicio", "")
                ' An absence is matched by its date string and by start-time text equal to the
                ' summary's HoraInicio.
                Dim filtroFaltas = "DataFalta = '" & dataSumario & "'" & " AND " &
                                   "HoraInicio = '" & tempo & "'"

                Dim listaLinhaFaltas As DataRow()
                Dim designacao = modulosDoCurso(DataRows.Try(row, "Fk_Modulo", 0)).Ufcd
                If pkOfertaTurno = 0 Then
                    listaLinhaFaltas = dtFaltas.Select(filtroFaltas)
                    designacao += " (Todos os Turnos)"
                Else
                    listaLinhaFaltas = dtFaltas.Select(filtroFaltas & " AND Fk_OfertaTurno = " & pkOfertaTurno)
                    designacao += tempoDesignacao
                End If
                Dim expression = ""
                For Each liha In listaLinhaFaltas
                    expression += ", " & identAlunos(DataRows.Try(liha, "Fk_Aluno", 0)).NumeroProcesso
                Next
                ' The joined text starts with ", ", for example ", 101, 205", and Substring(2)
                ' removes it to leave "101, 205".
                If Not expression = "" Then expression = Trim(expression).Substring(2)

                'Existem faltas com a data do sumario no tempo lectivo exacto.

                'Logo - Construi-se uma row para cada tempo lectivo que possa ter faltas associadas
                Dim pkSumario = CInt(row("Pk_ProfessorSumario"))
                ' Each summary's professor must be among the identities loaded from the distinct
                ' Fk_Professor values.
                Dim prof As String = identProfs(DataRows.Try(row, "Fk_Professor", 0)).Nome

                Dim horaInicio = DataRows.Try(Of String)(row, "HoraInicio", "n/a")
                Dim horaTermo = DataRows.Try(Of String)(row, "HoraTermo", "n/a")

                ' NumTempo holds "start - end", with "n/a" for a missing time. NumModulo is left
                ' empty.
                table.Rows.Add(prof, designacao, CStr(row("Designacao")), dataSumario, numSumario, horaInicio & " - " & horaTermo, "", CStr(row("DescricaoSumario")), expression)
                ' The counter goes up once per summary, so the numbers follow the query's date and
                ' start-time order.
                numSumario += 1
            Next
            table.AcceptChanges()

            ' The rows are sorted on NumSumario.
            Return GLOBAL_.UtilService.SortDT(Of Integer)(table, "NumSumario", False)
        End Function

    End Class

End Namespace
