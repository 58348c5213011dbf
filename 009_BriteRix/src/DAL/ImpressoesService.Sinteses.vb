' Builds the DataTables that feed two student printouts: an absence register that lists each
' absence with its module and term, and an evaluation synthesis with one row per subject holding
' module codes, grades, teachers' difficulties and strategies, and absence totals. Each method
' loads the student, runs SubSonic queries filtered by enrolment or class, and then reshapes the
' results in memory with DataTable.Select and DataView filters. Module, grade and absence details
' come from ServicoFaltas, ServicoMatricula, ServicoHabilitacao and ServicoProfessor. A third
' method turns qualitative evaluation DTOs into a grid of "X" marks.
Imports System.Collections.Generic
Imports System.Web
Imports SubSonic
Imports System.Data
Imports MilaLia.Core.Extensions.Data
Imports System.Runtime.CompilerServices

Namespace DAL
    Partial Public Class ImpressoesService

#Region "Campos"

#End Region

#Region "Impressões"

#Region "Impressões / Mapa Unificado"

#Region "Mapa de Faltas"

        ''' <summary>
        ''' Returns one row per grouped absence for the enrolment IDMatricula, sorted by subject.
        ''' Every row repeats the student's name, process number and overall absence summary, and
        ''' carries the term number worked out from the school-year dates of class IDTurma.
        ''' OrdemModulosANQ picks whether the module cell shows the module code or its order within
        ''' the subject.
        ''' </summary>
        Public Function ImprimirRegistoFaltasAluno(ByVal IDMatricula As Integer, ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal OrdemModulosANQ As Boolean) As Data.DataTable

            'DataTable de Retorno
            Dim DataTRet As New DataTable

            'Colunas
            DataTRet.Columns.Add("Nome", GetType(String))
            DataTRet.Columns.Add("NumProcesso", GetType(Integer))
            DataTRet.Columns.Add("Data", GetType(Date))
            DataTRet.Columns.Add("Disciplina", GetType(String))
            DataTRet.Columns.Add("Modulo", GetType(String))
            DataTRet.Columns.Add("Faltas", GetType(String))
            DataTRet.Columns.Add("Tempos", GetType(Integer))
            DataTRet.Columns.Add("Periodo", GetType(Integer))
            DataTRet.Columns.Add("TotalFaltas", GetType(String))

            ' Column order matters, because rows are later added by position in exactly this
            ' sequence.
            DataTRet.AcceptChanges()

            'Aluno
            Dim Aluno As New Entidade

            ' Nome and Processo are read once and copied onto every output row.
            Aluno.LoadAluno(IDAluno)

            Dim Nome As String = Aluno.Nome
            Dim Processo As Integer = Aluno.Processo

            'Faltas
            Dim DSFaltas As DataSet
            Dim DSModulos As DataSet
            Dim Faltas As String

            ' Groups on date, absence letter, subject, time-slot id, time slot, subject id,
            ' training component and enrolment, so each distinct time slot with an absence comes
            ' back as its own row, ordered by date.
            DSFaltas = DB.Select(New [Aggregate](LinhaMatriculaFaltum.DataFaltaColumn, "Data", AggregateFunction.GroupBy),
                                 New [Aggregate](TipoFaltum.LetraColumn, "Falta", AggregateFunction.GroupBy),
                                 New [Aggregate](Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy),
                                 New [Aggregate](TempoTipoFaltum.Pk_TempoTipoFaltaColumn, "IDTempo", AggregateFunction.GroupBy),
                                 New [Aggregate](TempoTipoFaltum.TempoColumn, "Tempo", AggregateFunction.GroupBy),
                                 New [Aggregate](MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
                                 New [Aggregate](MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy),
                                 New [Aggregate](LinhaMatricula.Fk_MatriculaColumn, AggregateFunction.GroupBy)) _
                       .From(LinhaMatriculaFaltum.Schema) _
                       .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                       .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                       .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                       .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                       .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                       .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                       .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                       .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                       .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula).OrderAsc(LinhaMatriculaFaltum.Columns.DataFalta).ExecuteDataSet()

            ' Gathers the distinct module, order and subject triples linked to this enrolment's
            ' lines. It is used only to look up a module's order when OrdemModulosANQ is False.
            DSModulos = DB.Select("DISTINCT " & DistribuicaoModulo.Columns.Fk_ModuloCurricular,
                                  DistribuicaoModulo.Columns.Ordem,
                                  MatrizCurricular.Columns.Fk_Disciplina) _
                          .From(DistribuicaoModulo.Schema) _
                          .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                          .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                          .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                          .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                          .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                          .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                          .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                          .ExecuteDataSet()

            'Totais
            Dim TotalI As Integer
            Dim TotalJ As Integer
            Dim TotalM As Integer
            Dim TotalD As Integer
            Dim TotalP As Integer
            Dim TotalFaltas As String
            Faltas = ""
            ' Each count is the number of grouped rows with that letter, so it counts absent time
            ' slots, not days.
            TotalI = DSFaltas.Tables(0).Select("Falta = 'I'").Length
            TotalJ = DSFaltas.Tables(0).Select("Falta = 'J'").Length
            TotalM = DSFaltas.Tables(0).Select("Falta = 'M'").Length
            TotalD = DSFaltas.Tables(0).Select("Falta = 'D'").Length
            TotalP = DSFaltas.Tables(0).Select("Falta = 'P'").Length

            TotalFaltas = ""
            ' Joins the non-zero counts in the fixed order I, J, M, D, P with ";" between them.
            ' For example, I=3, J=0, M=1 gives "3(I);1(M)", and no absences give "".
            If TotalI <> 0 Then
                TotalFaltas = TotalI & "(I)"
            End If
            If TotalJ <> 0 Then
                TotalFaltas = TotalFaltas & IIf(Trim(TotalFaltas) = "", "", ";") & TotalJ & "(J)"
            End If
            If TotalM <> 0 Then
                TotalFaltas = TotalFaltas & IIf(Trim(TotalFaltas) = "", "", ";") & TotalM & "(M)"
            End If
            If TotalD <> 0 Then
                TotalFaltas = TotalFaltas & IIf(Trim(TotalFaltas) = "", "", ";") & TotalD & "(D)"
            End If

            If TotalP <> 0 Then
                TotalFaltas = TotalFaltas & IIf(Trim(TotalFaltas) = "", "", ";") & TotalP & "(P)"
            End If

            'Relação Modulos / Ordem
            Dim ListaMdulos As New List(Of Integer)
            ' These module types are passed to ServicoFaltas so that it only returns modules of
            ' these kinds.
            ListaMdulos.Add(TipoModuloEnum.Modulo)
            ListaMdulos.Add(TipoModuloEnum.FCO)
            ListaMdulos.Add(TipoModuloEnum.FCT)
            ListaMdulos.Add(TipoModuloEnum.PAP)
            ListaMdulos.Add(TipoModuloEnum.Estagio)

            'Ordenação por Disciplinas
            Dim DT As DataTable

            Dim DV As DataView
            Dim ListaLetras As New List(Of String)

            ' The DataView sorts the output by subject name, but each row keeps its own date.
            DT = DSFaltas.Tables(0)
            DV = DT.DefaultView
            DV.Sort = "Disciplina"
            For Each DR As DataRowView In DV

                Dim Modulo As String = ""

                ' Start and end date are both the day of the absence, so the result is the list of
                ' modules the student had in that subject on that single day.
                Dim ListaIDModulos As List(Of Integer) = ServicoFaltas.DaListaModulosFaltasAlunoDisciplina(IDTurma, IDMatricula, CInt(DR("IDDisciplina")), UtilService.CDateMinha(DR("Data")).Date, UtilService.CDateMinha(DR("Data")).Date, ListaMdulos, CInt(DR("IDComponenteFormacao")))

                ' If no module matches, the module cell stays "". When several match, only the
                ' first id is used.
                If ListaIDModulos.Count <> 0 Then

                    Dim mc As ModuloCurricular

                    ' A module id that loads as a new (unsaved) record leaves the cell empty.
                    If OrdemModulosANQ Then

                        mc = New ModuloCurricular(ListaIDModulos.Item(0))

                        If Not mc.IsNew Then

                            Modulo = mc.Codigo

                        End If

                    Else

                        'Buscar a ordem do modulo
                        Dim rowsOrdem() As DataRow = DSModulos.Tables(0).Select("FK_ModuloCurricular = " & ListaIDModulos.Item(0) & " AND FK_Disciplina = " & CInt(DR("IDDisciplina")) & "")
                        ' The order is matched on both module and subject, and the first matching
                        ' row's Ordem is taken, or "" when the value can't be read.
                        If Not rowsOrdem Is Nothing AndAlso rowsOrdem.Count > 0 Then

                            Modulo = rowsOrdem(0).Try("Ordem", "")

                        End If

                    End If

                End If

                ' The letter is wrapped in brackets, for example "(I)". Periodo starts at 0 and is
                ' filled in by the pass below.
                DataTRet.Rows.Add(Nome,
                                  Processo,
                                  DR("Data"),
                                  DR("Disciplina"),
                                  Modulo,
                                  "(" & DR("Falta") & ")",
                                  DR("Tempo"),
                                  0,
                                  TotalFaltas)

            Next

            Dim DSDatas As DataSet

            ' Reads the start and end dates of the three terms from the school year of class
            ' IDTurma, joined through Turma.AnoLectivo.
            DSDatas = DB.Select(AnoLectivo.Columns.P1DataInicio,
                                AnoLectivo.Columns.P1DataFim,
                                AnoLectivo.Columns.P2DataInicio,
                                AnoLectivo.Columns.P2DataFim,
                                AnoLectivo.Columns.P3DataInicio,
                                AnoLectivo.Columns.P3DataFim) _
                       .From(AnoLectivo.Schema) _
                       .InnerJoin(Turma.AnoLectivoColumn, AnoLectivo.AnoColumn) _
                       .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
                       .ExecuteDataSet()

            ' If the class has no school-year row, every Periodo stays 0.
            If DSDatas.Tables(0).Rows.Count <> 0 Then

                Dim P1DataInicio As Date = UtilService.CDateMinha(DSDatas.Tables(0).Rows(0)(0)).Date
                Dim P1DataFim As Date = UtilService.CDateMinha(DSDatas.Tables(0).Rows(0)(1)).Date
                Dim P2DataInicio As Date = UtilService.CDateMinha(DSDatas.Tables(0).Rows(0)(2)).Date
                Dim P2DataFim As Date = UtilService.CDateMinha(DSDatas.Tables(0).Rows(0)(3)).Date
                Dim P3DataInicio As Date = UtilService.CDateMinha(DSDatas.Tables(0).Rows(0)(4)).Date
                Dim P3DataFim As Date = UtilService.CDateMinha(DSDatas.Tables(0).Rows(0)(5)).Date

                For Each DR As DataRow In DataTRet.Rows

                    ' The checks run in order, so a date inside overlapping ranges ends with the
                    ' last matching term. A date outside all three keeps 0. For example, with term
                    ' 2 from 6 Jan to 4 Apr, an absence on 10 Feb gets Periodo 2.
                    If (UtilService.CDateMinha(DR("Data")) >= P1DataInicio And UtilService.CDateMinha(DR("Data")) <= P1DataFim) Then DR("Periodo") = 1
                    If (UtilService.CDateMinha(DR("Data")) >= P2DataInicio And UtilService.CDateMinha(DR("Data")) <= P2DataFim) Then DR("Periodo") = 2
                    If (UtilService.CDateMinha(DR("Data")) >= P3DataInicio And UtilService.CDateMinha(DR("Data")) <= P3DataFim) Then DR("Periodo") = 3

                    DR.AcceptChanges()

                Next

            End If

            ' The table is returned with its changes accepted, so no row is marked as added or
            ' modified.
            Return DataTRet

        End Function

#End Region

#Region "Síntese de Avaliação"

#Region "Síntese de Avaliação Pedagógica"

        ''' <summary>
        ''' Builds one row per subject the student takes in class IDTurma, keeping only subjects
        ''' listed in ListaDisc. Each row holds up to 26 module codes (Campo1-26) and their grades
        ''' (Campo27-52), the teachers' difficulties and strategies for the chosen term (1 to 3),
        ''' and justified and unjustified absence totals.
        ''' </summary>
        Public Function ImprimirSintesesAluno(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal IDAluno As Integer, ByVal IDMatricula As Integer, ByVal Periodo As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal OrdemNaturalModulos As Boolean, ByVal NotasDoAnoLectivo As Boolean, ByVal ListaDisc As List(Of DALDTOs.DTODisciplinasTurma), ByVal ValorFormulaParaMinutosTempoLectivo As Double, ByVal MostrarModulosSoComNotas As Boolean) As DataTable

            Dim DataTRet As New DataTable
            DataTRet.Columns.Add("Nome", GetType(String))
            DataTRet.Columns.Add("NumProcesso", GetType(String))
            DataTRet.Columns.Add("Disciplina", GetType(String))
            Dim i As Integer
            ' There are 26 slots for module codes followed by 26 slots for grades. Slot n of the
            ' codes lines up with slot n of the grades.
            For i = 1 To 26 'Modulos
                DataTRet.Columns.Add("Campo" & i, GetType(String))
            Next
            'Notas
            For i = 27 To 52
                DataTRet.Columns.Add("Campo" & i, GetType(String))
            Next

            DataTRet.Columns.Add("Dificuldades", GetType(String))
            DataTRet.Columns.Add("Estratégias", GetType(String))
            DataTRet.Columns.Add("Campo69", GetType(String))
            DataTRet.Columns.Add("Campo70", GetType(String))
            ' There are 61 columns in all, and ListaSinteses below must supply exactly this many
            ' values in this order.
            DataTRet.Columns.Add("FaltasInjustificadas", GetType(Integer))
            DataTRet.Columns.Add("FaltasJustificadas", GetType(Integer))
            DataTRet.AcceptChanges()

            'Aluno 
            Dim Aluno As New Entidade

            Aluno.LoadAluno(IDAluno)

            Dim Nome As String = Aluno.Nome
            Dim Processo As Integer = Aluno.Processo

            Dim DSSinteses As DataSet
            Dim DSFaltas As DataSet
            Dim DSPeriodos As DataSet
            Dim ds As New DataSet

            Dim IDOfertaCurricular As Integer = 0
            Dim IDLinhaMatricula As Integer = 0

            ' Each subject row carries PK_Disciplina, PK_OfertaCurricular, PK_LinhaMatricula and
            ' NomeExtenso, which the loop below reads.
            ds.Tables.Add(ServicoHabilitacao.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola))

            'Remover Fora do ramo
            Dim drFora() As DataRow = ds.Tables(0).Select("PK_Disciplina = 323")
            ' Rows are only marked deleted here. AcceptChanges then removes them for good, so the
            ' later loops never meet deleted rows.
            For Each drf As DataRow In drFora
                drf.Delete()
            Next
            ds.AcceptChanges()

            'Verificar se a disciplina esta na lista das disciplinas e modulos a mostrar
            For Each dr As DataRow In ds.Tables(0).Rows
                ' A row is kept only if its PK_Disciplina matches some entry in ListaDisc. An
                ' empty ListaDisc removes every subject and returns an empty table.
                Dim estaSelecionada As Boolean = True
                For Each disc As DALDTOs.DTODisciplinasTurma In ListaDisc
                    If disc.Pk_Disciplina = CInt(dr("PK_Disciplina")) Then
                        estaSelecionada = False
                        Exit For
                    End If
                Next
                If estaSelecionada Then
                    dr.Delete()
                End If
            Next
            ds.AcceptChanges()

            ' Loads every teacher synthesis of the class, with the three terms' text aliased D1-D3
            ' and E1-E3 and the key aliased P. Rows are filtered per subject and enrolment later.
            DSSinteses = DB.Select(ProfessorSintese.Columns.Fk_Disciplina,
                                   ProfessorSintese.Columns.Fk_Matricula,
                                   ProfessorSintese.Columns.Dificuldade1Periodo & " AS D1",
                                   ProfessorSintese.Columns.Dificuldade2Periodo & " AS D2",
                                   ProfessorSintese.Columns.Dificuldade3Periodo & " AS D3",
                                   ProfessorSintese.Columns.Estrategia1Periodo & " AS E1",
                                   ProfessorSintese.Columns.Estrategia2Periodo & " AS E2",
                                   ProfessorSintese.Columns.Estrategia3Periodo & " AS E3",
                                   ProfessorSintese.Columns.Pk_ProfessorSintese & " AS P") _
                             .From(ProfessorSintese.Schema) _
                             .Where(ProfessorSintese.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                             .ExecuteDataSet()

            ' Loads the absence totals for the requested term for all syntheses of the class. The
            ' subquery keeps this set the same as the one loaded above.
            DSFaltas = DB.Select(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese,
                                 TipoFaltum.Columns.TipoFalta,
                                 ProfessorSintesesFalta.Columns.TotalDias) _
                          .From(ProfessorSintesesFalta.Schema) _
                          .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, ProfessorSintesesFalta.Fk_TipoFaltaColumn) _
                          .Where(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese).In(DB.Select(ProfessorSintese.Columns.Pk_ProfessorSintese).From(ProfessorSintese.Schema).Where(ProfessorSintese.Columns.Fk_Turma).IsEqualTo(IDTurma)) _
                          .And(ProfessorSintesesFalta.Columns.Periodo).IsEqualTo(Periodo) _
                          .ExecuteDataSet()

            For Each DR As DataRow In ds.Tables(0).Rows

                ' These values are read without conversion, so they depend on the subject table
                ' always filling both keys.
                IDOfertaCurricular = DR("PK_OfertaCurricular")
                IDLinhaMatricula = DR("PK_LinhaMatricula")

                'Notas
                Dim NotasSupranumerarios As New List(Of String)
                Dim CodModulosSupranumerarios As New List(Of String)

                ' Returns the modules of this enrolment line and subject, with columns ordem,
                ' DataNota, Nota and Codigo.
                DSPeriodos = ServicoMatricula.DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(IDLinhaMatricula, IDOfertaCurricular, IDAluno, CInt(DR("PK_Disciplina")), OrdemNaturalModulos)

                'RowFilter	String
                'Define o critério para filtragem de registos. 
                'Definição da máscara de critério de selecção. Será devolvido um DataView que contém apenas as linhas correspondentes aos critérios definidos. 

                'Varrer todos os módulos da matricula/disciplina 

                Dim ViewPeriodos As New DataView(DSPeriodos.Tables(0))
                ' The filter keeps only modules that have a grade date, so the empty-date branches
                ' below add nothing when MostrarModulosSoComNotas is True.
                If MostrarModulosSoComNotas Then
                    ViewPeriodos.RowFilter = "DataNota <> ''"
                End If

                ViewPeriodos.Sort = "ordem"
                For Each DRNota As DataRowView In ViewPeriodos

                    ' With NotasDoAnoLectivo, a grade counts only if its date lies within
                    ' DataInicio..DataFim, and a module with no date shows "--". Otherwise any
                    ' non-zero grade counts, and a zero grade shows "--" unless only graded
                    ' modules are wanted. A graded module outside the date range is left out
                    ' entirely.
                    If NotasDoAnoLectivo Then

                        If CStr(DRNota("DataNota")) = "" AndAlso Not MostrarModulosSoComNotas Then
                            NotasSupranumerarios.Add("--")
                            CodModulosSupranumerarios.Add(DRNota("Codigo"))
                        ElseIf CDate(DRNota("DataNota")) >= DataInicio And CDate(DRNota("DataNota")) <= DataFim Then
                            NotasSupranumerarios.Add(DRNota("Nota"))
                            CodModulosSupranumerarios.Add((DRNota("Codigo")))
                        End If

                    Else
                        'Se "apanharmos" alguma nota dos 3 perídos entramos para o bolo das sinteses
                        If CDbl(DRNota("Nota")) <> 0 Then
                            NotasSupranumerarios.Add(DRNota("Nota"))
                            CodModulosSupranumerarios.Add((DRNota("Codigo")))
                        ElseIf Not MostrarModulosSoComNotas Then
                            NotasSupranumerarios.Add("--")
                            CodModulosSupranumerarios.Add((DRNota("Codigo")))
                        End If
                    End If

                Next

                ' Values are collected as strings in column order. The DataTable converts the
                ' number values back for the Integer absence columns.
                Dim ListaSinteses As New List(Of String)

                ListaSinteses.Add(Nome)                     'Aluno
                ListaSinteses.Add(Processo)                 'Processo do Aluno 
                ListaSinteses.Add(DR("NomeExtenso"))        'Disciplina

                ' Modules after the 26th are dropped, and unused slots are filled with "".
                For i = 1 To 26
                    If CodModulosSupranumerarios.Count >= i Then
                        ListaSinteses.Add(CodModulosSupranumerarios(i - 1))
                    Else
                        ListaSinteses.Add("")
                    End If
                Next

                For i = 1 To 26
                    If NotasSupranumerarios.Count >= i Then
                        ListaSinteses.Add(NotasSupranumerarios(i - 1))
                    Else
                        ListaSinteses.Add("")
                    End If
                Next

                Dim Dificuldades As String = ""
                Dim ListaPeriodo As New List(Of Integer)
                ' This list collects synthesis keys (column P), not term numbers. The seed 0 and
                ' the -1 below keep the IN list valid when no synthesis matches.
                ListaPeriodo.Add(0)
                Dim Strategias As String = ""

                ' Every synthesis for this subject and enrolment is included, so a subject with
                ' several teachers gets several entries.
                Dim Sinteses() As DataRow = DSSinteses.Tables(0).Select("FK_Disciplina = " & CInt(DR("PK_Disciplina")) & " AND FK_Matricula = " & IDMatricula & "")
                For Each drSintese As DataRow In Sinteses

                    Dim Dificuldade As String = ""
                    Dim Estrategia As String = ""

                    ListaPeriodo.Add(drSintese("P"))

                    ' Any other Periodo value leaves both texts empty for every synthesis.
                    Select Case Periodo

                        Case 1

                            Dificuldade = drSintese("D1")
                            Estrategia = drSintese("E1")

                        Case 2

                            Dificuldade = drSintese("D2")
                            Estrategia = drSintese("E2")

                        Case 3

                            Dificuldade = drSintese("D3")
                            Estrategia = drSintese("E3")

                    End Select

                    ' Texts from several syntheses are joined with CRLF. While the text so far is
                    ' blank, the next text replaces it instead of being appended.
                    If Trim(Dificuldades) = "" Then
                        Dificuldades = Dificuldade
                    Else
                        Dificuldades = Dificuldades & vbCrLf & Dificuldade
                    End If

                    If Trim(Strategias) = "" Then
                        Strategias = Estrategia
                    Else
                        Strategias = Strategias & vbCrLf & Estrategia
                    End If

                Next

                'Dificuldades
                ListaSinteses.Add(Dificuldades)
                'Estrategias
                ListaSinteses.Add(Strategias)
                'Futuro campo
                ListaSinteses.Add(Dificuldades)
                'Futuro Campo 
                ListaSinteses.Add(Strategias)

                'Faltas
                Dim ValorFaltasInjustificadas As Integer = 0
                Dim ValorFaltasJustificadas As Integer = 0

                ' For keys 14 and 17 this builds "(-1, 0, 14, 17)".
                Dim strPeriodos As String = "(-1"

                For i = 0 To ListaPeriodo.Count - 1
                    strPeriodos = strPeriodos & ", " & ListaPeriodo(i)
                Next

                strPeriodos = strPeriodos & ")"

                ' This matches only the absence rows of this subject's syntheses, already narrowed
                ' to the chosen term by the query above.
                Dim DataRowFaltas() As DataRow = DSFaltas.Tables(0).Select("FK_ProfessorSintese IN " & strPeriodos & "")
                For Each drf As DataRow In DataRowFaltas

                    ' TotalDias values of the two unjustified types are summed together. Justified
                    ' absences count only the justified-by-day type, and all other types are
                    ' ignored.
                    Select Case CInt(drf("TipoFalta"))

                        Case TipoFaltasEnum.FaltaNaoJustificadaAoDia, TipoFaltasEnum.FaltaNaoJustificadaAoTempoLectivo
                            ValorFaltasInjustificadas = ValorFaltasInjustificadas + CInt(drf("TotalDias"))

                        Case TipoFaltasEnum.FaltajUSTIFICADAaoDia
                            ValorFaltasJustificadas = ValorFaltasJustificadas + CInt(drf("TotalDias"))

                    End Select

                Next

                ListaSinteses.Add(ValorFaltasInjustificadas)
                ListaSinteses.Add(ValorFaltasJustificadas)

                ' The array is added by position and fills the 61 columns in order.
                DataTRet.Rows.Add(ListaSinteses.ToArray)

                DataTRet.AcceptChanges()

            Next

            Return DataTRet

        End Function

        ''' <summary>
        ''' Turns each qualitative evaluation item of the teaching team into a row with its
        ''' description and an "X" in each rating column whose flag is set.
        ''' </summary>
        Public Function ImprimirSintesesAlunoAvaliacaoPedagogica(ByVal IDEquipaPedagogica As Integer, ByVal IDEscola As Integer) As DataTable

            Dim DataRet As New DataTable
            DataRet.Columns.Add("Parametros", GetType(String))
            DataRet.Columns.Add("NaoRevela", GetType(String))
            DataRet.Columns.Add("RevelaPorVezes", GetType(String))
            DataRet.Columns.Add("Revela", GetType(String))
            DataRet.Columns.Add("NaoObservado", GetType(String))
            DataRet.AcceptChanges()

            ' The output rows keep the order of this list.
            Dim safs As List(Of BriteRix.DALDTOs.DTOAvaliacaoQualitativa) = ServicoProfessor.DaDadosAvaliacaoEquipaPedagogica(IDEquipaPedagogica, IDEscola)

            Dim NaoRevela As String
            Dim RevelaPorVezes As String
            Dim Revela As String
            Dim NaoObservado As String

            For Each saf As BriteRix.DALDTOs.DTOAvaliacaoQualitativa In safs

                NaoRevela = ""
                RevelaPorVezes = ""
                Revela = ""
                NaoObservado = ""

                ' Each flag is checked on its own, so several columns can be marked or none at
                ' all. An unset flag leaves the cell "".
                If saf.NaoRevela Then NaoRevela = "X"
                If saf.RevelaPorVezes Then RevelaPorVezes = "X"
                If saf.Revela Then Revela = "X"
                If saf.NaoObservado Then NaoObservado = "X"

                DataRet.Rows.Add(saf.Descricao, NaoRevela, RevelaPorVezes, Revela, NaoObservado)
                DataRet.AcceptChanges()

            Next

            Return DataRet

        End Function

#End Region

#End Region

#End Region

#End Region

    End Class
End Namespace
