' Builds three report lists for one class and one school year: hours and days attended per
' student, hours taught per teacher, and hours taught per subject against the planned load. Every
' hours figure is a count of lesson summaries times a per-class lesson value, rounded to two
' decimals. The year is split into September–December and January–August, and each public function
' works out each half separately and then adds them up. CalculaHorasDiasFormandos does the
' per-student day counting from tables loaded once. DaRelacaoHorasLeccionadas builds the
' per-teacher, per-subject, per-shift table that both the teacher report and the subject report
' sum over.
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports InovarDal
Imports System.Data.SqlClient
Imports SubSonic
Imports InovarDal.subsonichelper
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports System.ServiceModel
Imports Microsoft.VisualBasic.FileIO.TextFieldParser
Imports Newtonsoft.Json
Imports MilaLia.Core
Imports Schema = InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    ''' <summary>
    ''' Keeps no fields, so each public function loads its own data and creates its own service
    ''' objects; the functions can be called in any order.
    ''' </summary>
    Public Class FSEService

        ''' <summary>
        ''' Returns the weekday dates of one month as strings, padded with "0" entries up to at
        ''' least 23 items. Weekend days and days the month does not have are left out.
        ''' </summary>
        Private Function ConstroiListaDias(ByVal Mes As Integer, ByVal Ano As Integer) As List(Of String)
            Dim ListaDias As New List(Of String)
            Dim Dia As String = ""
            ' Tries every day number from 1 to 31, zero-padded so the text reads dd-MM-yyyy, and
            ' lets the date check drop days that do not exist in the month.
            For i As Integer = 1 To 31
                If i < 10 Then
                    Dia = "0" & i
                Else
                    Dia = i
                End If
                ' Building the text date and testing it with IsDate removes impossible days: for
                ' month 2 of a non-leap year, "29-02", "30-02" and "31-02" fail and are skipped
                ' instead of making CDate throw.
                If IsDate(Dia & "-" & If(Mes < 10, "0", "") & Mes & "-" & Ano) = True Then
                    Dim DiaControlo As Date = CDate(Dia & "-" & If(Mes < 10, "0", "") & Mes & "-" & Ano)
                    ' Keeps Monday to Friday only; the Date is turned into a string when it is
                    ' added to the string list.
                    If Not DiaControlo.DayOfWeek = DayOfWeek.Saturday And Not DiaControlo.DayOfWeek = DayOfWeek.Sunday Then
                        ListaDias.Add(DiaControlo)
                    End If
                End If
            Next

            ' Pads the list with "0" from the current count up to index 22. A month with 21
            ' weekdays gets 2 fillers, giving 23 entries. A month with 23 weekdays gets none,
            ' because the loop runs from 23 To 22.
            For x As Integer = ListaDias.Count To 22
                ListaDias.Add("0")
            Next

            Return ListaDias
        End Function

        'Calcula as horas e dias lectivos pelo CONTROLO DE FRENQUENCIA TABELAS SUMÁRIOS/FALTAS
        Private Function CalculaHorasDiasFormandos(ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal IDMatricula As Integer, ByVal DataAnulouMatricula As String, ByVal AnulouMatricula As Boolean, ByVal DSSumarios As DataTable, ByVal DSFaltas As DataTable, ListaIDM_IDOfertaT As Dictionary(Of Integer, String), ListaSit As List(Of Integer), ListaDias As List(Of String), ValorFormulaParaMinutosTempoLectivo As Double, MinimoHoras As Double, ByVal DataInicio As String, ByVal DataFim As String) As List(Of Double)
            ' Adds up one student's attended hours and the number of days with more than
            ' MinimoHoras, over summaries dated from DataInicio to DataFim. Returns a two-item
            ' list: hours first, then the day count as a Double.
            Dim Horas As Double = 0
            Dim NumDias As Integer = 0
            Dim HorasMaisDias As New List(Of Double)
            Dim NumAulas As Integer = 0
            Dim NumFaltas As Integer = 0
            Dim HorasDia As Double = 0.0
            Dim DiasLect As Integer = 0
            ' A cancelled, concluded or transferred enrolment stops being counted at its status
            ' date when that date falls before the period end. For example, a status date of 15-11
            ' against a period end of 31-12 cuts the count off at 15-11.
            Dim DataFinal As String = DataFim
            If AnulouMatricula = True AndAlso UtilService.CDateMinha(DataAnulouMatricula) < UtilService.CDateMinha(DataFim) Then
                DataFinal = DataAnulouMatricula
            End If
            Dim ListaDiasAulas As New List(Of String)
            ' The dictionary value is a ready-made SQL-style list such as "(0, 7, 9)", so the
            ' filter picks the summaries of this enrolment's shifts plus those with no shift (0).
            ' The key must exist, or Item throws.
            For Each RowS As DataRow In DSSumarios.Select("FK_OfertaTurno IN " & ListaIDM_IDOfertaT.Item(IDMatricula) & "")
                ' Each lesson date is handled once. ListaDiasAulas remembers the dates already
                ' counted, because the same date appears once per summary given that day.
                If Not ListaDiasAulas.Contains(CStr(RowS.Item("DataSumario"))) And
                    UtilService.CDateMinha(CStr(RowS.Item("DataSumario"))) >= UtilService.CDateMinha(DataInicio) And
                    UtilService.CDateMinha(CStr(RowS.Item("DataSumario"))) <= UtilService.CDateMinha(DataFinal) Then
                    ' Counts every summary on this date for the enrolment's shifts, which is the
                    ' number of lessons the student could attend that day.
                    NumAulas = DSSumarios.Select("DataSumario = '" & RowS.Item("DataSumario") & "' AND FK_OfertaTurno IN " & ListaIDM_IDOfertaT.Item(IDMatricula) & "").Length
                    ' Each absence row for this enrolment on this date counts as one missed
                    ' lesson. Dates are matched as text, in the format the query returned.
                    NumFaltas = DSFaltas.Select("DataFalta = '" & RowS.Item("DataSumario") & "' AND FK_Matricula = " & IDMatricula & "").Length
                    ' Lessons attended that day: lessons held minus absences. For example, 4
                    ' summaries and 1 absence give 3.
                    DiasLect = NumAulas - NumFaltas
                    ' Hours for the day = attended lessons × the lesson value, rounded to two
                    ' decimals. For example, with a value of 0.83, 3 × 0.83 = 2.49.
                    HorasDia = Math.Round(DiasLect * ValorFormulaParaMinutosTempoLectivo, 2)
                    ' The day counts only when its hours are strictly above the minimum. With a
                    ' minimum of 2, a day of 2.49 counts. A day of 2 × 0.83 = 1.66 does not count,
                    ' but its hours are still added to the total.
                    If HorasDia > MinimoHoras Then
                        NumDias += 1
                    End If
                    Horas = Horas + HorasDia
                    ListaDiasAulas.Add(CStr(RowS.Item("DataSumario")))
                End If
            Next
            ' The position in the list matters: callers read item 0 as hours and item 1 as days.
            HorasMaisDias.Add(Horas)
            HorasMaisDias.Add(NumDias)
            Return HorasMaisDias
        End Function

        ''' <summary>
        ''' Returns one row per teacher/subject/shift assignment of the class, holding the number of
        ''' summaries dated within DataInicio..DataFim (column Tempo) and their hours. A teacher can
        ''' also get an extra row with Turno 0 for summaries that have no shift.
        ''' </summary>
        Private Function DaRelacaoHorasLeccionadas(ByVal IDTurma As Integer,
                                                   ByVal DataInicio As Date,
                                                   ByVal DataFim As Date,
                                                   ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable

            Dim DT As New DataTable
            Dim NumAulas As Integer = 0
            Dim Horas As Double = 0.0
            Dim DSSumarios As New DataSet
            Dim Service As New TurmaService

            Dim DisciplinaAnt As String = ""
            Dim IDProfsAnt As Integer = 0

            ' The column order must match the Rows.Add calls below: subject name, teacher name,
            ' teacher id, shift number, lesson count, hours.
            DT.Columns.Add("Disciplina", GetType(String))
            DT.Columns.Add("Professor", GetType(String))
            DT.Columns.Add("IDProfessor", GetType(Integer))
            DT.Columns.Add("Turno", GetType(Integer))
            DT.Columns.Add("Tempo", GetType(Integer))
            DT.Columns.Add("Horas", GetType(Double))
            DT.AcceptChanges()

            'Obtem a relaçao de todos os professores e disciplinas (caracter DIRECTOR DE TURMA incluido) 
            'que leccionaram nesta turma ordenados pela ordem das disciplinas desta turma
            Dim DSProfs = Schema.DB.Select(New Aggregate(Schema.Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy),
                                           New Aggregate(Schema.OfertaTurno.NumeroColumn, "Turno", AggregateFunction.GroupBy),
                                           New Aggregate(Schema.OfertaProfessor.Fk_ProfessorColumn, "IDProfessor", AggregateFunction.GroupBy),
                                           New Aggregate(Schema.Disciplina.Pk_DisciplinaColumn, "PKDisciplina", AggregateFunction.GroupBy),
                                           New Aggregate(Schema.OfertaTurno.Pk_OfertaTurnoColumn, "PKOfertaTurno", AggregateFunction.GroupBy),
                                           New Aggregate(Schema.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                                           New Aggregate(Schema.OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                           New Aggregate(Schema.MatrizCurricular.OrdemColumn, AggregateFunction.GroupBy)
                                          ) _
                                    .From(Schema.OfertaProfessor.Schema) _
                                    .InnerJoin(Schema.OfertaTurno.Pk_OfertaTurnoColumn, Schema.OfertaProfessor.Fk_OfertaTurnoColumn) _
                                    .InnerJoin(Schema.OfertaCurricular.Pk_OfertaCurricularColumn, Schema.OfertaTurno.Fk_OfertaCurricularColumn) _
                                    .InnerJoin(Schema.MatrizCurricular.Pk_MatrizCurricularColumn, Schema.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(Schema.Disciplina.Pk_DisciplinaColumn, Schema.MatrizCurricular.Fk_DisciplinaColumn) _
                                    .Where(Schema.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                    .OrderAsc(Schema.Tables.MatrizCurricular & "." & Schema.MatrizCurricular.Columns.Ordem) _
                                    .ExecuteDataSet()

            ' These hold the subject and teacher of the previous row, so the loop can tell when
            ' either changes and run the no-shift query.
            DisciplinaAnt = ""
            IDProfsAnt = 0

            ' Rows arrive grouped and in curriculum order (MatrizCurricular.Ordem), so the same
            ' teacher and subject tend to follow one another.
            For Each Rw As DataRow In DSProfs.Tables(0).Rows
                ' Loads the teacher record to get the name and the id used in the summary queries.
                Dim oProfessor As New DALIDENT.Professor(CInt(Rw.Item("IDProfessor")))

                'Consulta os sumários
                DSSumarios = Schema.DB.Select() _
                             .From(Schema.ProfessorSumario.Schema) _
                             .Where(Schema.ProfessorSumario.Columns.Fk_Turma) _
                             .IsEqualTo(IDTurma) _
                             .And(Schema.ProfessorSumario.Columns.Fk_Disciplina) _
                             .IsEqualTo(Rw.Item("PKDisciplina")) _
                             .And(Schema.ProfessorSumario.Columns.Fk_Professor) _
                             .IsEqualTo(oProfessor.Pk_Professor) _
                             .And(Schema.ProfessorSumario.Columns.Fk_OfertaTurno) _
                             .IsEqualTo(Rw.Item("PKOfertaTurno")) _
                             .OrderAsc(Schema.ProfessorSumario.Columns.DataSumario) _
                             .ExecuteDataSet()

                ' Resets the counters for each assignment row, so counts from the previous row
                ' never carry over.
                NumAulas = 0
                Horas = 0.0

                ' The query returns every summary of this teacher, subject and shift. The date
                ' window is applied here in code, so only summaries inside DataInicio..DataFim are
                ' counted.
                For Each RwS As DataRow In DSSumarios.Tables(0).Rows
                    If UtilService.CDateMinha(CStr(RwS.Item("DataSumario"))) >= DataInicio And
                        UtilService.CDateMinha(CStr(RwS.Item("DataSumario"))) <= DataFim Then
                        NumAulas += 1
                    End If
                Next

                ' Hours = summaries in range × the lesson value. For example, 30 summaries at 0.83
                ' give 24.9.
                Horas = Math.Round(NumAulas * ValorFormulaParaMinutosTempoLectivo, 2)
                'Encontra uma nova disciplina OU um novo professor
                Dim Disc As String = Rw.Item("Disciplina")
                ' This row is added even when no summary falls in range, so every assignment of
                ' the class appears in the result with 0 lessons and 0 hours if need be. The
                ' teacher report relies on this.
                DT.Rows.Add(Disc, oProfessor.Nome, oProfessor.Pk_Professor, Rw.Item("Turno"), NumAulas, Horas)
                DT.AcceptChanges()

                'Se algures no ciclo muda o professor 
                'OU muda a disciplina e tem o mesmo professor então escreve como diretor de turma
                '<!> Foi retirada a parte da condição que restringia apenas 1 disciplina de caracterização 
                'se existir o mesmo professor (IDProfsAnt = oProfessor.Pk_Professor) 
                'Dessa forma, no caso do mesmo professor ministrar + do que 1 disciplina de caracterização , 
                'também é acedido e apresentado no Relatorio da Funcionária
                If (DisciplinaAnt <> CStr(Rw.Item("Disciplina")) Or IDProfsAnt <> oProfessor.Pk_Professor) Then

                    ' This runs when the subject or the teacher differs from the row
                    ' just before. It then looks for the same teacher's summaries for this subject
                    ' with no shift (Fk_OfertaTurno = 0). Because the starting values are "" and
                    ' 0, the first row takes this branch unless its subject name is empty and its
                    ' teacher id is 0.
                    DSSumarios = Schema.DB.Select() _
                                .From(Schema.ProfessorSumario.Schema) _
                                .Where(Schema.ProfessorSumario.Columns.Fk_Turma) _
                                .IsEqualTo(IDTurma) _
                                .And(Schema.ProfessorSumario.Columns.Fk_Disciplina) _
                                .IsEqualTo(Rw.Item("PKDisciplina")) _
                                .And(Schema.ProfessorSumario.Columns.Fk_Professor) _
                                .IsEqualTo(oProfessor.Pk_Professor) _
                                .And(Schema.ProfessorSumario.Columns.Fk_OfertaTurno) _
                                .IsEqualTo(0) _
                                .OrderAsc(Schema.ProfessorSumario.Columns.DataSumario) _
                                .ExecuteDataSet()

                    ' Recounts from zero for the no-shift summaries, so the shift row's count
                    ' above is not added again.
                    NumAulas = 0
                    Horas = 0.0

                    For Each RwS As DataRow In DSSumarios.Tables(0).Rows
                        If UtilService.CDateMinha(CStr(RwS.Item("DataSumario"))) >= DataInicio And
                            UtilService.CDateMinha(CStr(RwS.Item("DataSumario"))) <= DataFim Then
                            NumAulas += 1
                        End If
                    Next

                    ' The Integer is used as a condition, so the extra Turno 0 row is written only
                    ' when at least one no-shift summary falls in range.
                    If NumAulas Then
                        Horas = Math.Round(NumAulas * ValorFormulaParaMinutosTempoLectivo, 2)
                        Dim DT_Tabela As String = Rw.Item("Disciplina")
                        ' Shift 0 marks these hours as belonging to the whole class. The subject
                        ' report sums Turno -1, 0 and 1 as hours taught to the class.
                        DT.Rows.Add(DT_Tabela, oProfessor.Nome, oProfessor.Pk_Professor, 0, NumAulas, Horas)

                        DT.AcceptChanges()
                    End If

                End If

                ' Stores this row's subject and teacher for the change test on the next row.
                DisciplinaAnt = Rw.Item("Disciplina")
                IDProfsAnt = oProfessor.Pk_Professor
            Next

            Return DT
        End Function

        ''' <summary>
        ''' Será gerada uma linha (um aluno) para cada matricula activa ou transferida
        ''' </summary>
        ''' <param name="IDTurma"></param>
        Public Function FSE_Accoes_Formandos(ByVal IDTurma As Integer) As List(Of DTOFSEAccoesFormandos)
            ' Builds one row per student in the class, with attended hours and counted days for
            ' September–December, January–August and both halves together.
            Dim ListaFSE As New List(Of DTOFSEAccoesFormandos)
            Dim ListaDiasSetDez As New List(Of String)
            Dim ListaDiasJanJul As New List(Of String)
            Dim UtilServ As New TalroZo.GLOBAL_.UtilService
            Dim TurmaServ As New TalroZo.EnsinoBasico.TurmaService
            Dim ListaIDMatricula As New List(Of Integer)
            ' Starts the enrolment id list with -1 so the SQL IN list is never empty. With
            ' enrolments 12 and 15 it becomes "(-1, 12, 15)" after the closing parenthesis is
            ' added.
            Dim ListaIDM_IDOfertaT As String = "(-1"
            Dim DataSitMat As New Dictionary(Of Integer, Date)
            Dim DicIDM_OfertaTurnos As New Dictionary(Of Integer, String)

            'Endereço da Escola para cada Aluno
            Dim Turma As New GalmelioDal.DALENSINOBASICO.Turma(IDTurma)
            ' Goes by the class's Fk_Escola; the value is kept in a local.
            Dim IDEscola As Integer = Turma.Fk_Escola

            'Busca o valor da formula para minutos de TempoLectivo, caso esteja definido, p.ex., 30' 
            'de tempo previsto calcula-se assim «50 min. * 0.60 (Resumo do Valor para Ens. Basico) = 30 min.)
            Dim ValorFormulaParaMinutosTempoLectivo As Double = UtilServ.DaValorFormulaParaMinutosTempoLectivo(IDTurma)

            'Ano lectivo da Turma
            Dim DTurma = New Schema.Turma(IDTurma)
            ' The school year is named by its starting year: AnoLectivo 2020 covers September 2020
            ' to August 2021.
            Dim AnoLectivo As Integer = DTurma.AnoLectivo

            'SET - DEZ.
            For i As Integer = 9 To 12
                ' Builds the weekday lists for months 9 to 12 of the starting year. Each month
                ' gives at least 23 entries because of the padding.
                ListaDiasSetDez.AddRange(ConstroiListaDias(i, AnoLectivo))
            Next

            'JAN - JUL
            For i As Integer = 1 To 8
                ' Months 1 to 8 belong to the following calendar year, hence AnoLectivo + 1.
                ListaDiasJanJul.AddRange(ConstroiListaDias(i, AnoLectivo + 1))
            Next

            'Obtém todos os alunos da turma
            Dim DTOAlunosTur As List(Of DALDTOs.DTOAlunosTurma) = TurmaServ.DaListaAlunosTurma(IDTurma)
            'Lista de Matriculas activas, anuladas, conluidas e transferidas 
            '1  - Matricula
            '2  - Concluido
            '3  - Anulado
            '4  - Transferido
            Dim ListaSit As New List(Of Integer)
            ' Situations 2, 3 and 4 are the ones whose status date ends the student's counted
            ' period. Situation 1 is left out, so active enrolments are counted to the end of each
            ' period.
            ListaSit.Add(2)
            ListaSit.Add(3)
            ListaSit.Add(4)
            ' Collects every enrolment id of the class; both enrolment queries below use this
            ' list.
            For Each Dt As DTOAlunosTurma In DTOAlunosTur
                ListaIDMatricula.Add(Dt.FK_Matricula)
            Next

            Dim DSSumarios As DataSet
            Dim DSFaltas As DataTable
            ' Despite its name, this dataset holds the distinct (shift, enrolment) pairs from the
            ' enrolment lines, not summaries. It is used only to build each enrolment's shift
            ' list.
            DSSumarios = Schema.DB.Select(New Aggregate(Schema.LinhaMatricula.Fk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy),
                                          New Aggregate(Schema.LinhaMatricula.Fk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy)) _
                                       .From(Schema.LinhaMatricula.Schema) _
                                       .Where(Schema.LinhaMatricula.Columns.Fk_Matricula) _
                                       .In(ListaIDMatricula) _
                                       .ExecuteDataSet

            ' Enrolments are added to the id list and the dictionary in the same pass. An
            ' enrolment listed twice among the students would make Dictionary.Add throw.
            For Each Dt As DTOAlunosTurma In DTOAlunosTur
                ListaIDM_IDOfertaT = ListaIDM_IDOfertaT & ", " & Dt.FK_Matricula
                ' Starts each shift list with 0 so summaries with no shift also count for every
                ' student. For shifts 7 and 9 the result is "(0, 7, 9)".
                Dim ListaIDOT As String = "(0"
                ' Picks this enrolment's shift rows from the grouped enrolment-line data.
                Dim DS() As DataRow = DSSumarios.Tables(0).Select("IDMatricula = " & Dt.FK_Matricula & "")
                For Each D As DataRow In DS
                    ListaIDOT = ListaIDOT & ", " & D.Item("IDOfertaTurno")
                Next
                ListaIDOT = ListaIDOT & ")"
                ' The key is the enrolment id; CalculaHorasDiasFormandos reads the shift list back
                ' with this key.
                DicIDM_OfertaTurnos.Add(Dt.FK_Matricula, ListaIDOT)
            Next
            ' Closes the IN list; the two raw SQL strings below use it.
            ListaIDM_IDOfertaT = ListaIDM_IDOfertaT & ")"

            Dim DSSit As DataSet
            ' Loads the status date of enrolments in situation 2, 3 or 4. Grouping by date, id and
            ' situation can still give more than one row per enrolment.
            DSSit = Schema.DB.Select(New Aggregate(Schema.Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.GroupBy),
                                     New Aggregate(Schema.Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy),
                                     New Aggregate(Schema.Matricula.Fk_SituacaoDaMatriculaColumn, AggregateFunction.GroupBy)) _
                               .From(Schema.Matricula.Schema) _
                               .Where(Schema.Matricula.Columns.Pk_Matricula) _
                               .In(ListaIDMatricula) _
                               .And(Schema.Matricula.Columns.Fk_SituacaoDaMatricula) _
                               .In(ListaSit) _
                               .ExecuteDataSet

            ' Rows with no status date are skipped, so such enrolments are counted as if still
            ' active.
            For Each Rw As DataRow In DSSit.Tables(0).Rows
                If IsDBNull(Rw.Item("DataSituacao")) = False Then
                    ' Keeps only the first date found for each enrolment, so a second row for the
                    ' same id does not make Add throw.
                    If Not DataSitMat.ContainsKey(Rw.Item("IDMatricula")) Then
                        DataSitMat.Add(Rw.Item("IDMatricula"), UtilServ.CDateMinha(Rw.Item("DataSituacao")))
                    End If
                End If
            Next

            'Relaçao completa para todas as Matriculas actuais, anuladas, concluidas e transferidas
            Dim DataInicioTransacto As String = "01-09-" & CStr(AnoLectivo)
            ' The year window is written as dd-mm-yyyy strings to match SQL Server CONVERT style
            ' 105 used in the queries. For AnoLectivo 2020 it runs from 01-09-2020 to 31-08-2021.
            Dim DataFimTransacto As String = "31-08-" & CStr(AnoLectivo + 1)
            ' Only the SELECT … FROM part is generated here; the WHERE and GROUP BY clauses are
            ' added to the text by hand below.
            Dim StrDSSumarios As String = Schema.DB.Select(Schema.ProfessorSumario.Columns.Pk_ProfessorSumario, _
                                                           Schema.ProfessorSumario.Columns.DataSumario, _
                                                           Schema.ProfessorSumario.Columns.Fk_OfertaTurno).From(Schema.ProfessorSumario.Schema).BuildSqlStatement()


            ' Filters by class and by the whole school year. Dates are passed as text parameters
            ' and converted on the server with style 105.
            StrDSSumarios = StrDSSumarios & "WHERE(" & Schema.ProfessorSumario.Columns.Fk_Turma & " = @IDTurma) AND (" & Schema.ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,@DataInicio,105) AND CONVERT(DATETIME,@DataFim,105)) "
            ' Keeps no-shift summaries plus those whose shift belongs to any enrolment of the
            ' class. The enrolment id list is put into the SQL text, not passed as a parameter.
            StrDSSumarios = StrDSSumarios & " AND ((" & Schema.ProfessorSumario.Columns.Fk_OfertaTurno & " = 0) OR (" & Schema.ProfessorSumario.Columns.Fk_OfertaTurno & " IN (SELECT " & Schema.LinhaMatricula.Columns.Fk_OfertaTurno & " FROM " & Schema.Tables.LinhaMatricula & " WHERE (" & Schema.LinhaMatricula.Columns.Fk_Matricula & " IN " & ListaIDM_IDOfertaT & ") GROUP BY " & Schema.LinhaMatricula.Columns.Fk_OfertaTurno & "))) "
            ' Grouping by every selected column removes duplicate rows, so each summary appears
            ' once.
            StrDSSumarios = StrDSSumarios & "GROUP BY " & Schema.ProfessorSumario.Columns.Pk_ProfessorSumario & ", " & Schema.ProfessorSumario.Columns.DataSumario & ", " & Schema.ProfessorSumario.Columns.Fk_OfertaTurno

            ' Loads every relevant summary of the year once. Each student's two calls then filter
            ' this table in memory, not in the database.
            Dim DTSumarios As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, StrDSSumarios, _
                                                SQL.Parameter(Of Integer)("IDTurma", IDTurma), New SqlParameter() {SQL.Parameter(Of String)("DataInicio", DataInicioTransacto), SQL.Parameter(Of String)("DataFim", DataFimTransacto)})

            'Obtem todas as faltas lançadas para CADA ALUNO em toda a turma
            Dim StrFaltasAlunos As String = Schema.DB.Select(Schema.MatriculaFaltum.Columns.Pk_MatriculaFalta, _
                                                             Schema.MatriculaFaltum.Columns.DataFalta, _
                                                             Schema.LinhaMatricula.Columns.Fk_Matricula).From(Schema.MatriculaFaltum.Schema).InnerJoin(Schema.LinhaMatricula.Pk_LinhaMatriculaColumn, Schema.MatriculaFaltum.Fk_LinhaMatriculaColumn).BuildSqlStatement()

            ' Limits absences to the class's enrolments and to the school year. The join to
            ' enrolment lines supplies Fk_Matricula for the per-student filter.
            StrFaltasAlunos = StrFaltasAlunos & "WHERE (" & Schema.LinhaMatricula.Columns.Fk_Matricula & " IN " & ListaIDM_IDOfertaT & ") AND (" & Schema.MatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,@DataInicio,105) AND CONVERT(DATETIME,@DataFim,105)) "
            ' The absence primary key is in the GROUP BY, so each absence stays its own row and
            ' counts as one missed lesson per date.
            StrFaltasAlunos = StrFaltasAlunos & "GROUP BY " & Schema.MatriculaFaltum.Columns.Pk_MatriculaFalta & ", " & Schema.MatriculaFaltum.Columns.HoraInicio & ", " & Schema.MatriculaFaltum.Columns.DataFalta & ", " & Schema.LinhaMatricula.Columns.Fk_Matricula

            ' Only the two date parameters are passed here; the enrolment list is already inside
            ' the SQL text.
            DSFaltas = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, StrFaltasAlunos, _
                             SQL.Parameter(Of String)("DataInicio", DataInicioTransacto), New SqlParameter() {SQL.Parameter(Of String)("DataFim", DataFimTransacto)})
            ' Students are processed in the order TurmaService returned them, and one result row
            ' is added per student.
            For Each Dto As DTOAlunosTurma In DTOAlunosTur

                ' Any enrolment with a status date is treated as ended. When there is none, the
                ' flag stays False and the date passed below is ignored.
                Dim AnulouMatricula = False
                Dim DataAnulouMatricula As Date
                If DataSitMat.ContainsKey(Dto.FK_Matricula) Then
                    AnulouMatricula = True
                    DataAnulouMatricula = DataSitMat(Dto.FK_Matricula)
                End If

                ' Period Sept–Dec with a 2-hour minimum per counted day. DTSumarios and DSFaltas
                ' are shared read-only across all students.
                Dim HorasMaisDiasSetDez As List(Of Double) = CalculaHorasDiasFormandos(Dto.FK_Aluno, _
                                                                                       IDTurma, _
                                                                                       Dto.FK_Matricula, _
                                                                                       MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(DataAnulouMatricula), _
                                                                                       AnulouMatricula, _
                                                                                       DTSumarios, _
                                                                                       DSFaltas, _
                                                                                       DicIDM_OfertaTurnos, _
                                                                                       ListaSit, _
                                                                                       ListaDiasSetDez, _
                                                                                       ValorFormulaParaMinutosTempoLectivo, _
                                                                                       2, _
                                                                                       "01-09-" & AnoLectivo, _
                                                                                       "31-12-" & AnoLectivo)

                ' Item 0 is hours and item 1 is days, as returned by CalculaHorasDiasFormandos.
                Dim HorasSetDez = HorasMaisDiasSetDez(0)
                Dim DiasSetDez = HorasMaisDiasSetDez(1)

                ' Same calculation for January to August of the following calendar year, using the
                ' same 2-hour minimum.
                Dim HorasMaisDiasJanJul As List(Of Double) = CalculaHorasDiasFormandos(Dto.FK_Aluno, _
                                                                                       IDTurma, _
                                                                                       Dto.FK_Matricula, _
                                                                                       MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(DataAnulouMatricula), _
                                                                                       AnulouMatricula, _
                                                                                       DTSumarios, _
                                                                                       DSFaltas, _
                                                                                       DicIDM_OfertaTurnos, _
                                                                                       ListaSit, _
                                                                                       ListaDiasJanJul, _
                                                                                       ValorFormulaParaMinutosTempoLectivo, _
                                                                                       2, _
                                                                                       "01-01-" & AnoLectivo + 1, _
                                                                                       "31-08-" & AnoLectivo + 1)

                Dim HorasJanJul = HorasMaisDiasJanJul(0)
                Dim DiasJanJul = HorasMaisDiasJanJul(1)

                ' Year totals are plain sums of the two halves. For example, 120.5 + 98.0 hours
                ' and 50 + 41 days give 218.5 hours and 91 days.
                Dim TotalHoras = HorasSetDez + HorasJanJul
                Dim TotalDias = DiasSetDez + DiasJanJul

                ' The argument order must match the DTO constructor. The 0.0 and empty-string
                ' places are passed as fixed values, not calculated here.
                ListaFSE.Add(New DTOFSEAccoesFormandos(Dto.FK_Aluno,
                                                       Dto.NomeAluno,
                                                       "",
                                                       HorasSetDez,
                                                       0.0,
                                                       DiasSetDez,
                                                       0.0,
                                                       HorasJanJul,
                                                       0.0,
                                                       DiasJanJul,
                                                       0.0,
                                                       TotalHoras,
                                                       TotalDias))
            Next

            ' Holds one entry per student of the class, including ended enrolments, whose counts
            ' stop at their status date.
            Return ListaFSE
        End Function

        ''' <summary>
        ''' Returns one row per teacher of the class with hours taught in each half of the year and
        ''' the total. A teacher's hours are summed over every subject and shift row that teacher
        ''' has.
        ''' </summary>
        Public Function FSE_Accoes_Formadores(ByVal IDTurma As Integer,
                                              ByVal DataDe_SetDez As Date,
                                              ByVal DataAte_SetDez As Date,
                                              ByVal DataDe_JanJul As Date,
                                              ByVal DataAte_JanJul As Date) As List(Of DTOFSEAccoesFormadores)

            'CÓPIA DO COMPORTAMENTO COMO NA BACKOFFICE ACCESSO AOS SUMÁRIOS DE CADA PROF.
            Dim ListaFSE As New List(Of DTOFSEAccoesFormadores)
            Dim UtilServ As New TalroZo.GLOBAL_.UtilService

            'ENDEREÇO DA ESCOLA PARA CADA ALUNO
            Dim Turma As New GalmelioDal.DALENSINOBASICO.Turma(IDTurma)
            Dim IDEscola As Integer = Turma.Fk_Escola

            'BUSCAR O VALOR DA FORMULA PARA MINUTOS DE TEMPOLECTIVO, caso esteja definido, p.ex., 30' de tempo previsto calcula.se assim 50 min. * 0.60 (Resumo do Valor para Ens. Basico) = 30 min.)
            Dim ValorFormulaParaMinutosTempoLectivo As Double = UtilServ.DaValorFormulaParaMinutosTempoLectivo(IDTurma)

            '*** SET - DEZ ***
            'COM AREL(AÇÃO) DE HORAS LECCIONADAS
            Dim RelacaoHorasDiasSetDez As DataTable = Me.DaRelacaoHorasLeccionadas(IDTurma,
                                                                                   DataDe_SetDez,
                                                                                   DataAte_SetDez,
                                                                                   ValorFormulaParaMinutosTempoLectivo)
            '*** JAN - JUL ***
            'COM AREL(AÇÃO) DE HORAS LECCIONADAS
            Dim RelacaoHorasDiasJanJul As DataTable = Me.DaRelacaoHorasLeccionadas(IDTurma,
                                                                                   DataDe_JanJul,
                                                                                   DataAte_JanJul,
                                                                                   ValorFormulaParaMinutosTempoLectivo)

            ' Teacher ids already written out, so a teacher with several subject or shift rows
            ' gets one result row.
            Dim ListaIDFormadoresPorturma As New List(Of Integer)
            'AGORA CRIA UMA NOVA LINHA PARA CADA PROFESSOR QUE TEM SÓ UMA REGISTO NA LISTA DE PROFESSORES QUE LECCIONOU NA TURMA
            For Each RwP As DataRow In RelacaoHorasDiasSetDez.Rows
                'ENCONTRA UM NOVO PROFESSOR
                If Not ListaIDFormadoresPorturma.Contains(RwP.Item("IDProfessor")) Then
                    Dim SetDez_ProfessorHoras As Double = 0.0
                    Dim JanJul_ProfessorHoras As Double = 0.0
                    Dim Total_ProfessorHoras As Double = 0.0
                    'ACRESCENTA ESTE NOVO PROFESSOR À LISTA A ANALISAR NAS FMT(INCLUINDO TAMBÉM O CASO EM QUE SEJA O MESMO PROFESSOR mas COM OUTRA DISCIPLINA)
                    '*** SET-DEZ ***
                    'Somar as HORAS desse professor em cada elemento da ARELAÇÃO
                    Dim RsProfessores As DataRow() = RelacaoHorasDiasSetDez.Select("IDProfessor = " & CInt(RwP.Item("IDProfessor")) & "")
                    For Each RwSPRO As DataRow In RsProfessores
                        SetDez_ProfessorHoras += CDbl(RwSPRO.Item("Horas"))
                    Next

                    '*** JAN-JUL ***
                    'Somar as HORAS desse professor em cada elemento da ARELAÇÃO
                    Dim RsProfessores_A As DataRow() = RelacaoHorasDiasJanJul.Select("IDProfessor = " & CInt(RwP.Item("IDProfessor")) & "")
                    ' The assignment query depends only on the class, so both tables list the same
                    ' teachers, and going through the Sept–Dec table reaches every teacher.
                    For Each RwSPRO_A As DataRow In RsProfessores_A
                        JanJul_ProfessorHoras += CDbl(RwSPRO_A.Item("Horas"))
                    Next
                    'TOTAL
                    Total_ProfessorHoras = SetDez_ProfessorHoras + JanJul_ProfessorHoras

                    'f11 - DIAS previstos nao vem com valor por enquanto
                    ListaFSE.Add(New DTOFSEAccoesFormadores(IDTurma, _
                                                            RwP.Item("IDProfessor"), _
                                                            RwP.Item("Professor"), _
                                                            SetDez_ProfessorHoras, _
                                                            0.0, _
                                                            JanJul_ProfessorHoras, _
                                                            0.0, _
                                                            Total_ProfessorHoras, _
                                                            0.0))

                    ' Marks the teacher as done; later rows with the same id are skipped.
                    ListaIDFormadoresPorturma.Add(RwP.Item("IDProfessor"))
                End If
            Next

            Return ListaFSE
        End Function

        ''' <summary>
        ''' Returns one row per subject of the class's course, with the planned load, the load
        ''' planned for extra shifts, and the hours taught to the class and to other shifts. Hours
        ''' come from DaRelacaoHorasLeccionadas and are matched by subject name.
        ''' </summary>
        Public Function FSE_Accoes_Caracterizacao(ByVal IDTurma As Integer,
                                                  ByVal DataDe_SetDez As Date,
                                                  ByVal DataAte_SetDez As Date,
                                                  ByVal DataDe_JanJul As Date,
                                                  ByVal DataAte_JanJul As Date) As List(Of DTOFSEAccoesCaracterizacao)
            Dim Service As New TalroZo.EnsinoBasico.CurriculosServiceNovoLayout
            Dim CurriculosServ As New TalroZo.EnsinoBasico.CurriculosService
            Dim MatServ As New TalroZo.EnsinoBasico.MatriculaService
            Dim UtilServ As New TalroZo.GLOBAL_.UtilService
            Dim ListaFSE As New List(Of DTOFSEAccoesCaracterizacao)
            Dim ListaDTODisciplinasTurmasCEF As New List(Of DTODisciplinasTurmasCEF)

            'ENDEREÇO DA ESCOLA PARA CADA ALUNO
            Dim Turma As New GalmelioDal.DALENSINOBASICO.Turma(IDTurma)
            Dim IDEscola As Integer = Turma.Fk_Escola

            'BUSCAR O VALOR DA FORMULA PARA MINUTOS DE TEMPOLECTIVO, caso esteja definido, p.ex., 30' de tempo previsto calcula.se assim 50 min. * 0.60 (Resumo do Valor para Ens. Basico) = 30 min.)
            Dim ValorFormulaParaMinutosTempoLectivo As Double = UtilServ.DaValorFormulaParaMinutosTempoLectivo(IDTurma)

            'Buscar as disciplinas do Curso para cada Turma(s)(Lista de IDs)
            Dim ListaTurmas As New List(Of Integer)
            ListaTurmas.Add(IDTurma)

            ' The course is looked up from a one-class list.
            Dim ListaCurso As Dictionary(Of Integer, List(Of String)) = CurriculosServ.DaIDNomeCursoPelasTurmas(ListaTurmas)
            ' The first string stored for the class is read as the course id and converted to
            ' Integer.
            Dim IDCurso As Integer = ListaCurso(IDTurma)(0)

            ' Gets the course subjects with their total planned hours (CargaHorariaTotal), which
            ' go into the report unchanged.
            ListaDTODisciplinasTurmasCEF = Service.DaListaDisciplinasECargaHorariaCEF(IDCurso, False)

            '*** SET - DEZ ***
            Dim HoraLeccionada_SetDez = DaRelacaoHorasLeccionadas(IDTurma, _
                                                         DataDe_SetDez, _
                                                         DataAte_SetDez, _
                                                         ValorFormulaParaMinutosTempoLectivo)

            '*** JAN - JUL ***
            Dim HoraLeccionada_JanJul = DaRelacaoHorasLeccionadas(IDTurma, _
                                                         DataDe_JanJul, _
                                                         DataAte_JanJul, _
                                                         ValorFormulaParaMinutosTempoLectivo)

            ' The loop runs once per course subject, and each subject adds one result row.
            For Each DTODisc As DTODisciplinasTurmasCEF In ListaDTODisciplinasTurmasCEF
                ' Links the subject's curriculum entry to this class's curriculum offer; the offer
                ' id is used to load the shifts and identifies the row.
                Dim IDOfertaCurricular As Integer = MatServ.DaIDOfertaCurricularPelaTurmaMatrizCurricular(IDTurma, DTODisc.Pk_MatrizCurricular)
                Dim DiasPrevistos As Double = 0.0
                Dim HorasPrevistas As Double = 0.0
                Dim DiasRealizados_SetDez As Double = 0.0
                Dim HorasRealizadas_SetDez As Double = 0.0
                Dim DiasRealizados_JanJul As Double = 0.0
                Dim HorasRealizadas_JanJul As Double = 0.0
                Dim DiasTotalRealizados As Double = 0.0
                Dim HorasTotalRealizadas As Double = 0.0
                Dim NumTurnos As Integer = 0
                Dim HorasLeccionadasDoutrosTurnos As Double = 0.0

                'Calcula as HORASCEF previstas para cada Disciplina...
                'Tabela OfertaCurricular
                Dim OTList As New OfertaTurnoCollection
                ' Loads every shift of this offer; their number sets how many extra copies of the
                ' planned load are reported.
                OTList = (New OfertaTurnoCollection).Where(OfertaTurno.Columns.Fk_OfertaCurricular, IDOfertaCurricular).Load()
                'Conta os Ofertaturnos com DesdobramentoTurno.....
                If OTList.Count > 1 Then
                    ' Counts the shifts beyond the first. With 3 shifts, NumTurnos is 2, so the
                    ' planned extra load is CargaHorariaTotal × 2. With 0 or 1 shift it stays 0.
                    NumTurnos = OTList.Count - 1
                End If

                '*** SET - DEZ ***
                'Horas dos alunos da turma mais as horas deles noutro TURNOS diferentes
                'Horas leccionadas PARA A TURMA (-1 - Disciplina de Caracterizaçao - 0 - Turma Viva; 1 - Turmas de Desdobramento
                Dim RelacaoHorasTurmaDiaSetDez As DataRow() = HoraLeccionada_SetDez.Select("Disciplina = '" & DTODisc.NomeExtenso & "' and Turno in (-1, 0, 1)")
                For Each RelacaoHorasTurmaAnoSetDez As DataRow In RelacaoHorasTurmaDiaSetDez
                    HorasRealizadas_SetDez += RelacaoHorasTurmaAnoSetDez.Item("Horas")
                Next

                'Horas dos alunos da turma mais as horas deles noutro TURNOS diferentes
                'Horas leccionadas PARA OUTRAS TURMAS do curso
                Dim RelacaoHorasOutrosTurnosDiaSetDez As DataRow() = HoraLeccionada_SetDez.Select("Disciplina = '" & DTODisc.NomeExtenso & "' and Turno >= 2")
                For Each RelacaoHorasOutrosTurnosAnoSetDez As DataRow In RelacaoHorasOutrosTurnosDiaSetDez
                    HorasLeccionadasDoutrosTurnos += RelacaoHorasOutrosTurnosAnoSetDez.Item("Horas")
                Next

                '*** JAN-JUL ***
                'Horas dos alunos da turma mais as horas deles noutro TURNOS diferentes
                'Horas leccionadas PARA A TURMA
                Dim RelacaoHorasTurmaDiaJanJul As DataRow() = HoraLeccionada_JanJul.Select("Disciplina = '" & DTODisc.NomeExtenso & "' and Turno in (-1, 0, 1)")
                For Each RelacaoHorasTurmaAnoJanJuL As DataRow In RelacaoHorasTurmaDiaJanJul
                    HorasRealizadas_JanJul += RelacaoHorasTurmaAnoJanJuL.Item("Horas")
                Next

                'Horas dos alunos da turma mais as horas deles noutro TURNOS diferentes
                'Horas leccionadas PARA OUTRAS TURMAS do curso
                Dim RelacaoHorasOutrosTurnosDiaJanJul As DataRow() = HoraLeccionada_JanJul.Select("Disciplina = '" & DTODisc.NomeExtenso & "' and Turno >= 2")
                For Each RelacaoHorasOutrosTurnosAnoJanJuL As DataRow In RelacaoHorasOutrosTurnosDiaJanJul
                    HorasLeccionadasDoutrosTurnos += RelacaoHorasOutrosTurnosAnoJanJuL.Item("Horas")
                Next

                'TOTAIS
                DiasTotalRealizados = DiasRealizados_SetDez + DiasRealizados_JanJul
                ' The hours total covers the class shifts (-1, 0, 1) of both halves only;
                ' other-shift hours are reported separately.
                HorasTotalRealizadas = HorasRealizadas_SetDez + HorasRealizadas_JanJul
                'f11 - DIAS previstos nao vem com valor por enquanto
                ListaFSE.Add(New DTOFSEAccoesCaracterizacao(IDOfertaCurricular, _
                                                            DTODisc.NomeExtenso, _
                                                            "", _
                                                            0.0, _
                                                            0.0, _
                                                            DTODisc.CargaHorariaTotal, _
                                                            DTODisc.CargaHorariaTotal * NumTurnos, _
                                                            HorasRealizadas_SetDez, _
                                                            HorasLeccionadasDoutrosTurnos, _
                                                            HorasRealizadas_JanJul, _
                                                            0.0, _
                                                            HorasTotalRealizadas, _
                                                            0.0))
            Next

            ' Holds one entry per course subject, including subjects with no summaries in either
            ' window, which get 0 hours.
            Return ListaFSE
        End Function

    End Class
End Namespace
