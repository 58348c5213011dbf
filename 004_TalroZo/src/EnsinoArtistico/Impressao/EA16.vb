' Builds the data tables for one student's report for a given term. For each discipline there is a
' row with attendance counts, the grade and, where they exist, curricular parameter rows. PrintF
' uses the intercalar grade, parameter and attendance services. PrintEx uses the regular services
' and also reads the student's secondary-school grade record to fill CIF, CFD, exam and situation
' columns. Both methods follow the same path. They define the columns, fetch the disciplines, then
' the grades matched by discipline and option group, then the parameters keyed by grade line. Only
' after the rows are written do they add an Alinea column that holds the legend of non-numeric
' grades.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Data
Imports InovarDal
Imports TalroZo.DALDTOs
Imports SubSonic
Imports TalroZo.EnsinoBasico

Namespace EnsinoArtistico.Impressao

    ''' <summary>
    ''' Holds no state of its own: each call creates its own services and table, so both methods can
    ''' be called independently and in any order.
    ''' </summary>
    Public Class EA16


        ''' <summary>
        ''' Returns one row per parameter with a grade or area grade for each discipline, or one
        ''' bare row when there is none; idAno is used only to select the intercalar parameters.
        ''' </summary>
        Public Function PrintF(ByVal pkMatricula As Integer, ByVal periodo As Integer, ByVal totalAulasFaltasPorPeriodo As Boolean, ByVal lDatasPeriodo As List(Of Date), ByVal pkTurma As Integer, utilizasumarios As Boolean, mostraTodasDisciplinas As Boolean, ByVal idAno As Integer) As DataTable
            Dim tb As New DataTable
            Dim lPeriodos As New List(Of Integer)
            Dim lAlineas As New List(Of Integer)
            Dim obs As String = ""
            Dim serv As New TalroZo.EnsinoBasico.FaltasServiceNovoLayout
            Dim servM As New TalroZo.EnsinoBasico.MatriculasNovoLayoutService
            Dim servT As New TalroZo.EnsinoBasico.TurmaServiceNovoLayout
            Dim servU As New TalroZo.GLOBAL_.UtilService
            tb.Columns.Add("APrevistas", GetType(Integer))
            tb.Columns.Add("ADadas", GetType(Integer))
            tb.Columns.Add("AAssistidas", GetType(Integer))
            tb.Columns.Add("FJustificadas", GetType(Integer))
            tb.Columns.Add("FInJustificadas", GetType(Integer))
            tb.Columns.Add("Total", GetType(Integer))
            tb.Columns.Add("Disc1", GetType(String))
            tb.Columns.Add("SD1", GetType(String))
            tb.Columns.Add("Dominio", GetType(String))
            tb.Columns.Add("Parametro", GetType(String))
            tb.Columns.Add("Classif_Disc", GetType(String))
            tb.Columns.Add("Classificacao", GetType(String))
            tb.Columns.Add("Nota3P", GetType(String))
            tb.Columns.Add("CIF", GetType(Integer))
            tb.Columns.Add("SIT", GetType(String))
            tb.Columns.Add("Classif_Dominio", GetType(String))
            tb.Columns.Add("Grau", GetType(String))
            tb.AcceptChanges()

            Dim dataInicial As Date
            Dim dataFinal As Date

            ' Lists the terms being counted: only the requested term when totals are per term,
            ' otherwise every term up to it, so periodo 3 gives 1, 2, 3.
            If totalAulasFaltasPorPeriodo Then
                lPeriodos.Add(periodo)
            Else
                For i As Integer = 1 To periodo
                    lPeriodos.Add(i)
                Next
            End If

            ' lDatasPeriodo holds start/end pairs in order (items 0–1 for term 1, 2–3 for term 2,
            ' 4–5 for term 3), so term 3 needs at least six entries.
            dataInicial = lDatasPeriodo.Item(0)

            ' Per-term totals take that term's own pair, so periodo 2 gives items 2 and 3.
            ' Cumulative totals keep item 0 as the start and take the term's end, so periodo 2
            ' gives items 0 and 3. A periodo outside 1–3 leaves dataFinal at its default.
            If totalAulasFaltasPorPeriodo Then
                Select Case periodo
                    Case 1
                        dataFinal = lDatasPeriodo.Item(1)
                    Case 2
                        dataInicial = lDatasPeriodo.Item(2)
                        dataFinal = lDatasPeriodo.Item(3)
                    Case 3
                        dataInicial = lDatasPeriodo.Item(4)
                        dataFinal = lDatasPeriodo.Item(5)
                End Select
            Else
                Select Case periodo
                    Case 1
                        dataFinal = lDatasPeriodo.Item(1)
                    Case 2
                        dataFinal = lDatasPeriodo.Item(3)
                    Case 3
                        dataFinal = lDatasPeriodo.Item(5)
                End Select
            End If

            Dim mat As New DALENSINOBASICO.Matricula(pkMatricula)
            ' The discipline list drives the main loop, and its discipline/option-group pairs are
            ' the keys used to fetch grades in one call.
            Dim lDisciplina As List(Of DTODisciplinaAluno) = servT.DaListaDisciplinasAluno(pkTurma, pkMatricula, True, True, False)
            Dim idDisc = lDisciplina.Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))
            ' Grades are fetched once for all disciplines and then matched in the loop; the
            ' parameters below are keyed by each grade's PK_LinhaMatriculaNota.
            Dim lnotas = servM.DaNotasAlineasSinteseDoAlunoEDisciplinasIntercalar(pkTurma, pkMatricula, idDisc, periodo, True)
            Dim servProf As New TalroZo.EnsinoSecundario.ProfessorService
            Dim lparametrosSec = servProf.DaListaParametrosIntercalaresParaRelatoriosSecundario(lnotas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList(), periodo, idAno)
            Dim turma As New DALENSINOBASICO.Turma(mat.Fk_Turma)
            Dim avMatriculaTurma As DALENSINOBASICO.AvaliacaoMatriculaTurma = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)()
            Dim AS_ As DALIDENT.HabilitacoesSecundario = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(mat.Fk_Aluno).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()
            Dim serv_ As New TalroZo.EnsinoBasico.PDAsService

            For Each a As DTODisciplinaAluno In lDisciplina
                Dim pdas As DTOPDAFaltasAluno = serv_.DaPDAsEFaltasIntercalarAluno(pkMatricula, a.Pk_Disciplina, periodo, True, a.Fk_GrupoOpcaoDisciplinar)
                ' Each discipline is expected to have a matching grade line: the next line
                ' dereferences the result of Find, which is Nothing when no entry matches.
                Dim nota = lnotas.Find(Function(x) (x.PK_Disciplina = a.Pk_Disciplina) AndAlso (x.PK_GrupoOpcaoDisciplinar = a.Fk_GrupoOpcaoDisciplinar))
                ' A grade value of "-" is replaced by its description, and this text fills both
                ' Classif_Disc and Nota3P.
                Dim SD = If(nota.Valor = "-", nota.Descricao, nota.Valor)
                Dim addParamSemAvaliacao As Boolean = False
                ' Builds the alinea legend: each non-numeric grade with an alinea adds "; value »
                ' description" once per alinea id, however many disciplines share it.
                If nota.IsNota = False AndAlso nota.FK_Alinea <> 0 AndAlso lAlineas.Contains(nota.FK_Alinea) = False Then
                    lAlineas.Add(nota.FK_Alinea)
                    obs = obs & "; " & nota.Valor & " » " & nota.Descricao
                End If
                ' Disciplinary absences are folded into the unjustified count before the row is
                ' written; the Total column takes FaltasTotais exactly as returned.
                pdas.FaltasInjustificadas += pdas.FaltasDisciplinares
                Dim SIT As String = "-"
                Dim CIF As String = "-"
                ' Parameters are matched by grade line rather than by discipline, so a discipline
                ' with no grade line gets no parameter rows.
                For Each p As DTOParametroCurriculoDisciplinaAvaliacao In lparametrosSec.FindAll(Function(x) x.PK_LinhaMatriculaNota = nota.PK_LinhaMatriculaNota)
                    ' A parameter with neither its own grade nor an area grade is skipped; such
                    ' parameters do not count as rows added.
                    If p.Nota = "" AndAlso p.NotaArea = "" Then
                    Else
                        ' Values are positional and must follow the column order defined above:
                        ' Dominio gets the area, Parametro the parameter and Classif_Dominio the
                        ' area grade.
                        tb.Rows.Add(pdas.AulasPrevistas, pdas.AulasDadas, pdas.AulasAssistidas, pdas.FaltasJustificadas, pdas.FaltasInjustificadas, pdas.FaltasTotais, a.NomeExtenso, nota.Sintese, p.Area, p.Parametro, SD, "", SD, servU.CDouble(SIT), CIF, p.NotaArea)
                        addParamSemAvaliacao = True
                    End If
                Next
                ' Ensures every discipline appears at least once: with no qualifying parameter, a
                ' single row with empty domain and parameter fields is added.
                If addParamSemAvaliacao Then
                Else
                    tb.Rows.Add(pdas.AulasPrevistas, pdas.AulasDadas, pdas.AulasAssistidas, pdas.FaltasJustificadas, pdas.FaltasInjustificadas, pdas.FaltasTotais, a.NomeExtenso, nota.Sintese, "", "", SD, "", SD, servU.CDouble(SIT), CIF, "")
                End If
            Next

            tb.AcceptChanges()
            ' An empty table is returned without the Alinea column, so callers see two possible
            ' schemas.
            If tb.Rows.Count = 0 Then
                Return tb
            Else
                ' Alinea is added only after all rows exist and is set on the first row only; the
                ' rest stay DBNull.
                tb.Columns.Add("Alinea", GetType(String))
                tb.AcceptChanges()
                Dim dr_ As DataRow = tb.Rows(0)
                dr_.Item("Alinea") = ""
                If obs.Length > 2 Then
                    ' Substring(2) drops the leading "; ", so "; X » Y; Z » W" becomes "X » Y; Z »
                    ' W". The Length > 2 check leaves an empty legend as "".
                    dr_.Item("Alinea") = Trim(obs.Substring(2))
                End If
                tb.AcceptChanges()
                Return tb

            End If

        End Function

        ''' <summary>
        ''' Works like PrintF but adds CFD and EX columns. It computes SIT and CIF from the
        ''' secondary grade record, lets the enrolment situation override the grade text, and adds a
        ''' row for every matching parameter without checking whether it has a grade.
        ''' </summary>
        Public Function PrintEx(ByVal pkMatricula As Integer, ByVal periodo As Integer, ByVal totalAulasFaltasPorPeriodo As Boolean, ByVal lDatasPeriodo As List(Of Date), ByVal pkTurma As Integer, usaSumarios As Boolean, comAnulacoes As Boolean, mostraTodasDisciplinas As Boolean) As DataTable
            Dim tb As New DataTable
            Dim lPeriodos As New List(Of Integer)
            Dim lAlineas As New List(Of Integer)
            Dim obs As String = ""
            Dim serv As New TalroZo.EnsinoBasico.FaltasServiceNovoLayout
            Dim servM As New TalroZo.EnsinoBasico.MatriculasNovoLayoutService
            Dim servT As New TalroZo.EnsinoBasico.TurmaServiceNovoLayout
            Dim servU As New TalroZo.GLOBAL_.UtilService
            tb.Columns.Add("APrevistas", GetType(Integer))
            tb.Columns.Add("ADadas", GetType(Integer))
            tb.Columns.Add("AAssistidas", GetType(Integer))
            tb.Columns.Add("FJustificadas", GetType(Integer))
            tb.Columns.Add("FInJustificadas", GetType(Integer))
            tb.Columns.Add("Total", GetType(Integer))
            tb.Columns.Add("Disc1", GetType(String))
            tb.Columns.Add("SD1", GetType(String))
            tb.Columns.Add("Dominio", GetType(String))
            tb.Columns.Add("Parametro", GetType(String))
            tb.Columns.Add("Classif_Disc", GetType(String))
            tb.Columns.Add("Classificacao", GetType(String))
            tb.Columns.Add("Nota3P", GetType(String))
            tb.Columns.Add("CIF", GetType(Integer))
            tb.Columns.Add("SIT", GetType(String))
            tb.Columns.Add("CFD", GetType(String))
            tb.Columns.Add("EX", GetType(String))
            tb.Columns.Add("Grau", GetType(String))
            tb.AcceptChanges()

            Dim dataInicial As Date
            Dim dataFinal As Date

            If totalAulasFaltasPorPeriodo Then
                lPeriodos.Add(periodo)
            Else
                For i As Integer = 1 To periodo
                    lPeriodos.Add(i)
                Next
            End If

            dataInicial = lDatasPeriodo.Item(0)

            If totalAulasFaltasPorPeriodo Then
                Select Case periodo
                    Case 1
                        dataFinal = lDatasPeriodo.Item(1)
                    Case 2
                        dataInicial = lDatasPeriodo.Item(2)
                        dataFinal = lDatasPeriodo.Item(3)
                    Case 3
                        dataInicial = lDatasPeriodo.Item(4)
                        dataFinal = lDatasPeriodo.Item(5)
                End Select
            Else
                Select Case periodo
                    Case 1
                        dataFinal = lDatasPeriodo.Item(1)
                    Case 2
                        dataFinal = lDatasPeriodo.Item(3)
                    Case 3
                        dataFinal = lDatasPeriodo.Item(5)
                End Select
            End If

            ' comAnulacoes is negated into the third flag, so asking for annulments passes False
            ' here.
            Dim lDisciplina As List(Of DTODisciplinaAluno) = servT.DaListaDisciplinasAluno(pkTurma, pkMatricula, Not comAnulacoes, True, False)
            Dim idDisc = lDisciplina.Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar))
            Dim lnotas = servM.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, idDisc, periodo, True)
            Dim lparam As List(Of DTOParametroCurriculoDisciplinaAvaliacao) = servM.DaListaParametrosParaRelatorios(lnotas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList(), periodo)
            Dim servProf As New TalroZo.EnsinoSecundario.ProfessorService
            Dim lparametrosSec = servProf.DaListaParametrosParaRelatoriosSecundario(lnotas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList(), periodo)
            Dim mat As New DALENSINOBASICO.Matricula(pkMatricula)
            Dim turma As New DALENSINOBASICO.Turma(mat.Fk_Turma)
            Dim avMatriculaT As DALENSINOBASICO.AvaliacaoMatriculaTurma = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)()
            Dim _As As DALIDENT.HabilitacoesSecundario = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(mat.Fk_Aluno).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()
            Dim serv_ As New TalroZo.EnsinoBasico.PDAsService

            For Each a As DTODisciplinaAluno In lDisciplina
                ' Attendance is read for the turma's school year and this turma, not the
                ' intercalar figures used in PrintF.
                Dim pdas As DTOPDAFaltasAluno = serv_.DaPDAsEFaltasAluno(turma.AnoLectivo, pkMatricula, a.Pk_Disciplina, periodo, True, False, a.Fk_GrupoOpcaoDisciplinar, pkTurma, False)
                Dim nota = lnotas.Find(Function(x) (x.PK_Disciplina = a.Pk_Disciplina) AndAlso (x.PK_GrupoOpcaoDisciplinar = a.Fk_GrupoOpcaoDisciplinar))
                Dim SD = If(nota.Valor = "-", nota.Descricao, nota.Valor)
                Dim addParamSemAvaliacao As Boolean = False
                If nota.IsNota = False AndAlso nota.FK_Alinea <> 0 AndAlso lAlineas.Contains(nota.FK_Alinea) = False Then
                    lAlineas.Add(nota.FK_Alinea)
                    obs = obs & "; " & nota.Valor & " » " & nota.Descricao
                End If
                pdas.FaltasInjustificadas += pdas.FaltasDisciplinares
                Dim SIT As String = "-"
                Dim CIF As String = "-"
                Dim CFD As String = "-"
                Dim EX As String = "-"
                ' These three lookups run once per discipline; the secondary grade row is found by
                ' its grade-line foreign key rather than by primary key.
                Dim linha As New DALENSINOBASICO.LinhaMatriculaNota(nota.PK_LinhaMatriculaNota)
                Dim linhaM As New DALENSINOBASICO.LinhaMatricula(linha.Fk_LinhaMatricula)
                Dim notasSec As New DALENSINOBASICO.LinhaMatriculaNotasSecundario(DALENSINOBASICO.LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, nota.PK_LinhaMatriculaNota)
                Dim grau As String = a.Grau
                ' When no secondary grade row is loaded, SIT, CIF, CFD and EX all stay "-".
                If notasSec IsNot Nothing AndAlso notasSec.IsLoaded() Then
                    CIF = notasSec.Nota_Cif.ToString
                    CFD = If(notasSec.Nota_Cfd Is Nothing, "", notasSec.Nota_Cfd.ToString)
                    ' EX takes the higher of the two exam grades: Ce_1_1 12 and Ce_2 14 give "14",
                    ' while equal grades keep Ce_1_1.
                    EX = notasSec.Nota_Ce_1_1.ToString
                    If notasSec.Nota_Ce_2 > notasSec.Nota_Ce_1_1 Then
                        EX = notasSec.Nota_Ce_2.ToString
                    End If
                    ' Fk_Avaliacao maps to the situation code: 1 P, 2 SP/NP, 3 A, 4 NA and 5 AE.
                    ' Other values leave SIT as "-". Cases 1 and 2 blank CIF.
                    Select Case notasSec.Fk_Avaliacao
                        Case 1
                            SIT = "P"
                            CIF = "-"
                        Case 2
                            Dim NOTAFCD As Double = 0
                            ' A non-numeric grade counts as 0. SP needs a loaded
                            ' AvaliacaoMatriculaTurma with Fk_AvaliacaoMatricula 5 and a grade
                            ' above 7, so SD "8" gives SP and "7" gives NP.
                            NOTAFCD = If(IsNumeric(SD), servU.CDouble(SD), 0)
                            SIT = If(avMatriculaT IsNot Nothing AndAlso avMatriculaT.Fk_AvaliacaoMatricula = 5 AndAlso NOTAFCD > 7, "SP", "NP")
                            ' SP can still become NP from the student's active secondary
                            ' qualification record, but only when that record has a grade line for
                            ' this discipline and option group.
                            If _As IsNot Nothing Then
                                Dim hsn As DALIDENT.HabilitacoesSecundarioNota = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundarioNota.Schema).Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(_As.Pk_HabilitacoesSecundario).And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(a.Pk_Disciplina).And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(a.Fk_GrupoOpcaoDisciplinar).ExecuteSingle(Of DALIDENT.HabilitacoesSecundarioNota)()
                                If hsn IsNot Nothing Then
                                    Dim listaANOS As List(Of Integer) = (New TalroZo.EnsinoSecundario.SecundarioService).DaListaAnosQueDisciplinaNaoTem(_As.Fk_Curriculo, hsn.Fk_Disciplina, hsn.Fk_TipoDisciplina)
                                    ' The override applies only when the curriculum lists no years
                                    ' missing for the discipline. In year 15 it compares Nota10Ano
                                    ' and in year 16 Nota11Ano, and both that grade and the
                                    ' current one must be below 10. Other years keep SIT.
                                    If listaANOS.Count = 0 Then
                                        If turma.Fk_Ano = 15 Then
                                            If servU.CDouble(hsn.Nota10Ano) < 10 And NOTAFCD < 10 Then
                                                SIT = "NP"
                                            End If
                                        ElseIf turma.Fk_Ano = 16 Then
                                            If servU.CDouble(hsn.Nota11Ano) < 10 And NOTAFCD < 10 Then
                                                SIT = "NP"
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            CIF = "-"
                        Case 3
                            SIT = "A"
                        Case 4
                            SIT = "NA"
                            ' For NA, a numeric CIF above 9 is blanked: "12" becomes "-" while "8"
                            ' is kept.
                            If IsNumeric(CIF) AndAlso servU.CDouble(CIF) > 9 Then
                                CIF = "-"
                            End If
                        Case 5
                            SIT = "AE"
                    End Select
                End If
                ' The enrolment situation replaces the grade text after SIT is computed, so the
                ' SP/NP test above still used the original grade.
                Select Case linhaM.Fk_SituacaoMatricula
                    Case DALENSINOBASICO.SituacoesMatricula.Anulada
                        SD = "AM"
                    Case DALENSINOBASICO.SituacoesMatricula.Transferido
                        SD = "TR"
                    Case DALENSINOBASICO.SituacoesMatricula.EncarregadoEducao
                        SD = "EF"
                End Select
                ' Unlike PrintF, every parameter on the grade line adds a row, even when both of
                ' its grades are empty.
                For Each p As DTOParametroCurriculoDisciplinaAvaliacao In lparametrosSec.FindAll(Function(x) x.PK_LinhaMatriculaNota = nota.PK_LinhaMatriculaNota)
                    tb.Rows.Add(pdas.AulasPrevistas, pdas.AulasDadas, pdas.AulasAssistidas, pdas.FaltasJustificadas, pdas.FaltasInjustificadas, pdas.FaltasTotais, a.NomeExtenso, nota.Sintese, p.Area, p.Parametro, SD, "", SD, servU.CDouble(CIF), SIT, CFD, EX, grau)
                    addParamSemAvaliacao = True
                Next
                If addParamSemAvaliacao Then
                Else
                    ' This fallback row keeps a discipline with no parameters in the table, with
                    ' empty domain and parameter fields.
                    tb.Rows.Add(pdas.AulasPrevistas, pdas.AulasDadas, pdas.AulasAssistidas, pdas.FaltasJustificadas, pdas.FaltasInjustificadas, pdas.FaltasTotais, a.NomeExtenso, nota.Sintese, "", "", SD, "", SD, servU.CDouble(CIF), SIT, CFD, EX, grau)
                End If
            Next

            tb.AcceptChanges()
            If tb.Rows.Count = 0 Then
                Return tb
            Else
                tb.Columns.Add("Alinea", GetType(String))
                tb.AcceptChanges()

                Dim dr_ As DataRow = tb.Rows(0)
                dr_.Item("Alinea") = ""
                ' The alinea legend is written to the first row only, with its leading "; "
                ' removed exactly as in PrintF.
                If obs.Length > 2 Then
                    dr_.Item("Alinea") = Trim(obs.Substring(2))
                End If
                tb.AcceptChanges()
                Return tb

            End If

        End Function

    End Class

End Namespace
