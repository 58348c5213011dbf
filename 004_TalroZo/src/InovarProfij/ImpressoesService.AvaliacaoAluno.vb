' Builds the report table for one student's enrolment in a period: rows for each curricular
' subject and then for each module, with the qualitative grade, parameter scores, synthesis text
' and lesson and absence totals. First a date window and a list of periods are derived from the
' arguments, and the window must exist before the absence and lesson queries use it. Grades,
' parameter scales, absence counts and lesson counts are then fetched once for subjects and once
' for modules. The same per-item computation runs in two loops: subjects are matched by subject
' and option group, modules by subject alone. Alinea texts gathered across both loops are written
' afterwards into an extra column on the first row.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace InovarProfij
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Retorna dados para mapa 056
    ''' </summary>
    Function ImprimirMapa056(pkTurma As Integer, pkMatricula As Integer, periodo As Integer, totalAulasFaltasPorPeriodo As Boolean, listaDatasPeriodo As List(Of Date), usaSumarios As Boolean, acores As Boolean) As DataTable

        ' The twelve columns added below are filled positionally by every DT.Rows.Add call, so
        ' their order must match the argument order of those calls.
        Dim DT As New DataTable
        ' Periods passed to the lesson query: only the requested period when totals are per
        ' period, otherwise every period from 1 up to it, e.g. periodo 3 gives {1, 2, 3}.
        Dim listaPeriodosOrdemCronologica As New List(Of Integer)
        ' Alinea keys already written, kept as strings, so an alinea shared by several subjects or
        ' modules is listed once.
        Dim listFkAlinea As New List(Of String)
        Dim stringFkAlinea As String = ""
        Dim listAlineas As New List(Of String)
        ' Accumulates "; valor » descricao" for each new alinea; the leading separator is removed
        ' when the text is stored at the end.
        Dim alineas As String = ""

        ' These services feed the subject pass, and the ones created below feed the module pass.
        Dim faltasService As New EnsinoBasico.FaltasServiceNovoLayout
        Dim matriculasService As New EnsinoBasico.MatriculasNovoLayoutService
        Dim turmaService As New EnsinoBasico.TurmaServiceNovoLayout

        Dim moduloTurmaService As New TurmasService

        Dim matriculasServiceModulos As New MatriculasService
        Dim faltasServiceModulos As New FaltasService
        Dim util As TalroZo.GLOBAL_.UtilService = New TalroZo.GLOBAL_.UtilService

        DT.Columns.Add("Disciplina", GetType(System.String))
        DT.Columns.Add("Avaliacao_Qualitativa", GetType(System.String))
        DT.Columns.Add("Dominio", GetType(System.String))
        DT.Columns.Add("Parametro", GetType(System.String))
        DT.Columns.Add("Classificacao", GetType(System.String))
        DT.Columns.Add("SinteseDescritiva", GetType(System.String))
        DT.Columns.Add("A_Previstas", GetType(System.Double))
        DT.Columns.Add("A_Dadas", GetType(System.Double))
        DT.Columns.Add("A_Assistidas", GetType(System.Double))
        DT.Columns.Add("F_Justificadas", GetType(System.Double))
        DT.Columns.Add("F_InJustificadas", GetType(System.Double))
        DT.Columns.Add("F_Total", GetType(System.Double))
        DT.AcceptChanges()


        ' Per-period mode uses only the chosen period; cumulative mode uses every period up to it.
        If (totalAulasFaltasPorPeriodo) Then
            listaPeriodosOrdemCronologica.Add(periodo)
        Else
            For i = 1 To periodo
                listaPeriodosOrdemCronologica.Add(i)
            Next
        End If

        '------------------------------ INICIO DAS DATAS

        Dim dataInicio As DateTime = listaDatasPeriodo(0)
        Dim dataFim As DateTime

        ' listaDatasPeriodo is read as start/end pairs: indices 0/1 for period 1, 2/3 for period
        ' 2, 4/5 for period 3, so it needs at least two entries per period up to periodo.
        ' Per-period mode takes that period's pair, and cumulative mode keeps index 0 as the start
        ' and takes that period's end, e.g. cumulative periodo 2 spans index 0 to index 3.
        If (totalAulasFaltasPorPeriodo) Then
            Select Case periodo
                Case 1
                    dataFim = listaDatasPeriodo(1)
                Case 2
                    dataInicio = listaDatasPeriodo(2)
                    dataFim = listaDatasPeriodo(3)
                Case 3
                    dataInicio = listaDatasPeriodo(4)
                    dataFim = listaDatasPeriodo(5)
            End Select
        Else
            Select Case periodo
                Case 1
                    dataFim = listaDatasPeriodo(1)
                Case 2
                    dataFim = listaDatasPeriodo(3)
                Case 3
                    dataFim = listaDatasPeriodo(5)
            End Select
        End If

        '------------------------------ FIM DAS DATAS

        Dim listaDisciplinas As List(Of DTODisciplinaAluno) = turmaService.DaListaDisciplinasAluno(pkTurma, pkMatricula, True, False)

        ' Deferred LINQ query of (subject, option group) keys; it is enumerated again at each
        ' place it is passed or iterated.
        Dim chaveDisciplina = (From x In listaDisciplinas
                               Select Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))

        Dim notas As List(Of DTONotaAlineaSinteseAlunoDisciplina) = matriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, chaveDisciplina, periodo, True)

        ' Grade-line keys used to fetch the parameter scale entries that become the
        ' Dominio/Parametro/Classificacao columns.
        Dim pkLinhaMatriculaNota As List(Of Integer) = (From x In notas
                                                        Select x.PK_LinhaMatriculaNota).ToList()

        Dim listaEscalas = matriculasService.DaListaParametrosParaRelatorios(pkLinhaMatriculaNota, periodo)

        ''penso que os valores já venham certos
        Dim numeroFaltas As DataTable = faltasService.DaListaNumeroFaltas(MatriculasList:=New List(Of Integer) From {pkMatricula},
                                                                          dataInicio:=dataInicio,
                                                                          dataFim:=dataFim,
                                                                          idsDisciplinas:=(From x In chaveDisciplina
                                                                                           Select x.Item1),
                                                                          dadosTotal:=False)

        ' Lesson counts for the subjects, limited by both the period list and the date window,
        ' later summed per subject with the same filter as the absences.
        Dim dadosAulasPrevistasEDadas As DataTable
        dadosAulasPrevistasEDadas = matriculasService.DaAulasPrevistasEDadasAlunoDisciplinas(pkMatricula, (From x In chaveDisciplina
                                                                                                           Select x.Item1), listaPeriodosOrdemCronologica, usaSumarios, pkTurma, dataInicio, dataFim)

        '-----------------------------------------------------------------------
        '---------------------------MODULOS-------------------------------------
        '-----------------------------------------------------------------------


        Dim listaModulos = moduloTurmaService.DaListaModulosAluno(pkMatricula, True, False)

        ' Module keys; although built as pairs, only Item1 (subject id) is used to filter the
        ' module queries and to match grades below.
        Dim chaveModulos = (From x In listaModulos
                            Select Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))

        Dim notasModulo As List(Of DTONotaAlineaSinteseAlunoDisciplina) = matriculasServiceModulos.DaNotasAlineasSinteseDoAlunoEModulos(pkMatricula, chaveModulos, periodo, True)

        Dim pkLinhaMatriculaNotaModulo As List(Of Integer) = (From x In notasModulo
                                                              Select x.PK_LinhaMatriculaNota).ToList()

        Dim listaEscalasModulo = matriculasServiceModulos.DaListaParametrosParaRelatoriosModulos(pkLinhaMatriculaNotaModulo, periodo)

        ''penso que os valores já venham certos
        Dim numeroFaltasModulo As DataTable = faltasServiceModulos.DaListaNumeroFaltasModulos(MatriculasList:=New List(Of Integer) From {pkMatricula},
                                                                                              dataInicio:=dataInicio,
                                                                                              dataFim:=dataFim,
                                                                                              idsDisciplinas:=(From x In chaveModulos
                                                                                                               Select x.Item1),
                                                                                              dadosTotal:=False)

        Dim dadosAulasPrevistasEDadasModulos As DataTable
        dadosAulasPrevistasEDadasModulos = matriculasServiceModulos.DaAulasPrevistasEDadasAlunoModulos(pkMatricula, (From x In chaveModulos
                                                                                                           Select x.Item1), listaPeriodosOrdemCronologica, usaSumarios, pkTurma, dataInicio, dataFim)

        ' The enrolment's class is loaded so its Fk_Ano can select the exam branch in both loops.
        Dim mat As InovarDal.DALENSINOBASICO.Matricula = New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        Dim turm As InovarDal.DALENSINOBASICO.Turma = New InovarDal.DALENSINOBASICO.Turma(mat.Fk_Turma)

        For Each x In listaDisciplinas

            ' Each subject is expected to have a grade line; Find returns Nothing when none
            ' matches, and the member reads that follow depend on a line being found.
            Dim ln = notas.Find(Function(y) y.Fk_Disciplina = x.Pk_Disciplina And y.Fk_GrupoOpcaoDisciplinar = x.Fk_GrupoOpcaoDisciplinar)
            ' A value of "--" shows the description in place of the value.
            Dim avaliacaoQualitativa As String = If(ln.Valor = "--", ln.Descricao, ln.Valor)

            Dim existeParametroDiscCurric As Boolean = False

            ' For this year value the displayed grade is replaced by the element at index 1 of the
            ' list returned by the exam and final classification call.
            If turm.Fk_Ano = 13 Then
                Dim listNotaEclass = matriculasService.DaNotaExameEClassificacaoFinalParaImpressoes(x.Pk_Disciplina, mat.Pk_Matricula, avaliacaoQualitativa, acores)
                avaliacaoQualitativa = listNotaEclass(1)
            End If

            '  Alinea
            If (ln.IsNota = False And ln.FK_Alinea <> 0 And listFkAlinea.Contains(ln.FK_Alinea.ToString()) = False) Then
                listFkAlinea.Add(ln.FK_Alinea.ToString())
                alineas = alineas + "; " & ln.Valor & " » " & ln.Descricao
            End If

            '-------faltas
            Dim dicFaltas As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

            ' DataTable.Select filter built by concatenating the subject and option-group ids; it
            ' is reused, extended with the absence type, for each absence sum.
            Dim filter As String = "Fk_Disciplina = " & x.Pk_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & x.Fk_GrupoOpcaoDisciplinar

            ' Absence types 1 and 3 are summed as unjustified and type 4 as justified, reading
            ' Faltas with 0 given as the default. Example: type 1 = 2, type 3 = 1, type 4 = 4
            ' gives unjustified 3, justified 4, total 7.
            dicFaltas.Item(1) = numeroFaltas.Select(filter & " AND Fk_TipoFalta = 1").Sum(Function(y) y.Try("Faltas", 0))
            dicFaltas.Item(3) = numeroFaltas.Select(filter & " AND Fk_TipoFalta = 3").Sum(Function(y) y.Try("Faltas", 0))
            dicFaltas.Item(4) = numeroFaltas.Select(filter & " AND Fk_TipoFalta = 4").Sum(Function(y) y.Try("Faltas", 0))
            'SOMATÓRIO
            dicFaltas.Item(1) += dicFaltas.Item(3)
            ' Read after type 3 has been folded into key 1, so the unjustified figure includes
            ' both types.
            Dim totalFaltasJustificadas = dicFaltas.Item(4)
            Dim totalFaltasInjustificadas = dicFaltas.Item(1)
            Dim totalFaltas As Integer = totalFaltasJustificadas + totalFaltasInjustificadas
            '-------fim faltas

            '-------Aulas
            Dim totalAulidades As Integer
            Dim totalAulasPrevistas As Integer

            ' Both sums apply the same subject filter to the lesson table, adding up every
            ' matching row across the selected periods.
            totalAulasPrevistas = dadosAulasPrevistasEDadas.Select(filter).Sum(Function(y) y.Try("AulasPrevistas", 0))
            totalAulidades = dadosAulasPrevistasEDadas.Select(filter).Sum(Function(y) y.Try("AulasDadas", 0))

            ' Attended lessons are lessons given minus all absences, floored at 0: 30 given with 7
            ' absences gives 23, 5 given with 7 absences gives 0.
            Dim totalAulasAssistidas As Integer = totalAulidades - totalFaltas
            If totalAulasAssistidas < 0 Then
                totalAulasAssistidas = 0
            End If

            ' One row per parameter scale entry of this subject, each repeating the subject's
            ' grade, synthesis and totals.
            For Each conditionItem In listaEscalas.FindAll(Function(y) y.Fk_Disciplina = ln.Fk_Disciplina And y.Fk_GrupoOpcaoDisciplinar = ln.Fk_GrupoOpcaoDisciplinar)
                DT.Rows.Add(x.NomeExtenso, avaliacaoQualitativa, conditionItem.Area, conditionItem.Parametro, conditionItem.Nota, ln.Sintese, totalAulasPrevistas, totalAulidades, totalAulasAssistidas, totalFaltasJustificadas, totalFaltasInjustificadas, totalFaltas)
                existeParametroDiscCurric = True
            Next

            ' With no parameter entries the subject still gets one row, with empty Dominio,
            ' Parametro and Classificacao.
            If existeParametroDiscCurric Then
            Else
                DT.Rows.Add(x.NomeExtenso, avaliacaoQualitativa, "", "", "", ln.Sintese, totalAulasPrevistas, totalAulidades, totalAulasAssistidas, totalFaltasJustificadas, totalFaltasInjustificadas, totalFaltas)
            End If
        Next

        '----------------------------------------------------------------------------------------------------
        '--------------------------------INSERIR MODULOS------------------------------------------------------
        '----------------------------------------------------------------------------------------------------

        For Each x In listaModulos

            ' Modules match their grade line by subject id only, without the option group.
            Dim ln = notasModulo.Find(Function(y) y.Fk_Disciplina = x.Pk_Disciplina)
            Dim avaliacaoQualitativa As String = If(ln.Valor = "--", ln.Descricao, ln.Valor)

            Dim existeParametroDiscCurric As Boolean = False

            If turm.Fk_Ano = 13 Then
                ' Same year-based replacement of the displayed grade as in the subject loop.
                Dim listNotaEclass = matriculasService.DaNotaExameEClassificacaoFinalParaImpressoes(x.Pk_Disciplina, pkMatricula, avaliacaoQualitativa, acores)
                avaliacaoQualitativa = listNotaEclass(1)
            End If

            '  Alinea
            If (ln.IsNota = False And ln.FK_Alinea <> 0 And listFkAlinea.Contains(ln.FK_Alinea.ToString()) = False) Then
                listFkAlinea.Add(ln.FK_Alinea.ToString())
                alineas = alineas + "; " & ln.Valor & " » " & ln.Descricao
            End If

            '-------faltas
            Dim dicFaltas As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

            ' Module filter uses only the subject id, consistent with how module grades are
            ' matched.
            Dim filter As String = "Fk_Disciplina = " & x.Pk_Disciplina

            ' Same absence split as for subjects: types 1 and 3 unjustified, type 4 justified.
            dicFaltas.Item(1) = numeroFaltasModulo.Select(filter & " AND Fk_TipoFalta = 1").Sum(Function(y) y.Try("Faltas", 0))
            dicFaltas.Item(3) = numeroFaltasModulo.Select(filter & " AND Fk_TipoFalta = 3").Sum(Function(y) y.Try("Faltas", 0))
            dicFaltas.Item(4) = numeroFaltasModulo.Select(filter & " AND Fk_TipoFalta = 4").Sum(Function(y) y.Try("Faltas", 0))
            'SOMATÓRIO
            dicFaltas.Item(1) += dicFaltas.Item(3)
            Dim totalFaltasJustificadas = dicFaltas.Item(4)
            Dim totalFaltasInjustificadas = dicFaltas.Item(1)
            Dim totalFaltas As Integer = totalFaltasJustificadas + totalFaltasInjustificadas
            '-------fim faltas

            '-------Aulas
            Dim totalAulidades As Integer
            Dim totalAulasPrevistas As Integer

            totalAulasPrevistas = dadosAulasPrevistasEDadasModulos.Select(filter).Sum(Function(y) y.Try("AulasPrevistas", 0))
            totalAulidades = dadosAulasPrevistasEDadasModulos.Select(filter).Sum(Function(y) y.Try("AulasDadas", 0))

            ' Same floor at 0 as for subjects when absences exceed lessons given.
            Dim totalAulasAssistidas As Integer = totalAulidades - totalFaltas
            If totalAulasAssistidas < 0 Then
                totalAulasAssistidas = 0
            End If

            ' Parameter entries for modules are matched by subject id only.
            For Each conditionItem In listaEscalasModulo.FindAll(Function(y) y.Fk_Disciplina = ln.Fk_Disciplina)
                DT.Rows.Add(x.NomeExtenso, avaliacaoQualitativa, conditionItem.Area, conditionItem.Parametro, conditionItem.Nota, ln.Sintese, totalAulasPrevistas, totalAulidades, totalAulasAssistidas, totalFaltasJustificadas, totalFaltasInjustificadas, totalFaltas)
                existeParametroDiscCurric = True
            Next

            ' Guarantees at least one row per module even without parameter entries.
            If existeParametroDiscCurric Then
            Else
                DT.Rows.Add(x.NomeExtenso, avaliacaoQualitativa, "", "", "", ln.Sintese, totalAulasPrevistas, totalAulidades, totalAulasAssistidas, totalFaltasJustificadas, totalFaltasInjustificadas, totalFaltas)
            End If

        Next
        '----------------------------------------------------------------------------------------------------
        '-----------------------FIM INSERIR MODULOS------------------------------------------------------
        '----------------------------------------------------------------------------------------------------

        DT.AcceptChanges()

        ' An empty table is returned without the Alinea column, so callers see it only when there
        ' is at least one row.
        If DT.Rows.Count = 0 Then
            Return DT
        Else
            ' Existing rows get the column's default value for the new column; only the first row
            ' is then set.
            DT.Columns.Add("Alinea", GetType(System.String))
            DT.AcceptChanges()

            Dim dr As DataRow = DT.Rows(0)

            dr.Item("Alinea") = ""

            ' Length above 2 means at least one alinea was added; Substring(2) drops the leading
            ' "; ", e.g. "; A » X; B » Y" becomes "A » X; B » Y".
            If alineas.Length > 2 Then
                dr.Item("Alinea") = Trim(alineas.Substring(2))
            End If

            DT.AcceptChanges()

            Return DT
        End If

    End Function

End Class
End Namespace
