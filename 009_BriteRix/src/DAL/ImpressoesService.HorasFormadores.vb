' Builds the data for a printed map of trainer activity in one class over a school year, as a
' DataTable with rows per trainer, subject and shift, followed by rows for workplace-training
' (FCT) supervisors. ImprimirMapa103 first sets eleven monthly date windows from September of
' AnoLectivo to July of the next year, optionally narrowed by the caller's date limits. It then
' reads the class's curricular offers and the professor-to-shift assignments. For each offer it
' counts lesson summaries per professor, date and shift, sorts the counts into the month windows
' and turns them into hours with the caller's factor. FCT sessions go the other way: their
' durations in hours are sorted into the same windows and divided by the factor, so both sections
' fill the same columns.
Imports SubSonic
Imports BriteRix.DALIDENT
Imports BriteRix.DALDTOs
Imports System.Math
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace DAL

  Partial Public Class ImpressoesService


    ''' <summary>
    ''' Returns a new table whose columns are Componente, Disciplina, HorasPrevistas, NIF, Formador,
    ''' eleven T_Mes/H_Mes pairs and T_Total/H_Total. In every row the T columns hold lesson units
    ''' and the H columns hold hours. ValorFormulaParaMinutosTempoLectivo is used as hours per
    ''' lesson unit: units are multiplied by it in the first section and hours are divided by it in
    ''' the FCT section. DataInicio and DataFim only take effect when both are non-empty.
    ''' </summary>
    Function ImprimirMapa103(IDEscola As Integer, IDTurma As Integer, DataInicio As String, DataFim As String, _
                            AnoLectivo As Integer, ValorFormulaParaMinutosTempoLectivo As Double) As DataTable

      '############################################################################
      '####### VARIÁVEIS
      '############################################################################
      Dim dt As New DataTable
      ' Distinct professor ids used to build the IN filters that load Professor records, one list
      ' for teaching and one for FCT supervision.
      Dim codProfsOfertas, codProfsOrientadores As List(Of Integer)
      ' ds holds the class's offers; dsProfsOfertas holds professor and shift pairs; dsProfs is
      ' rebuilt for each offer; dsHorasSumarioOrientador holds the FCT sessions.
      Dim ds, dsProfs, dsHorasSumarioOrientador, dsProfsOfertas As DataSet
      Dim util As New UtilService
      Dim disciplinasCursoPorAnoLectivo As List(Of DTODisciplinasCurso)
      ' Eleven inclusive date windows, one per month, from September as slot 1 to July as slot 11.
      ' Both sections test them in this order.
      Dim dataInicioPeriodoSet, dataFimPeriodoSet As DateTime
      Dim dataInicioPeriodoOut, dataFimPeriodoOut As DateTime
      Dim dataInicioPeriodoNov, dataFimPeriodoNov As DateTime
      Dim dataInicioPeriodoDez, dataFimPeriodoDez As DateTime
      Dim dataInicioPeriodoJan, dataFimPeriodoJan As DateTime
      Dim dataInicioPeriodoFev, dataFimPeriodoFev As DateTime
      Dim dataInicioPeriodoMar, dataFimPeriodoMar As DateTime
      Dim dataInicioPeriodoAbr, dataFimPeriodoAbr As DateTime
      Dim dataInicioPeriodoMai, dataFimPeriodoMai As DateTime
      Dim dataInicioPeriodoJun, dataFimPeriodoJun As DateTime
      Dim dataInicioPeriodoJul, dataFimPeriodoJul As DateTime

      '############################################################################
      '####### COLUNAS DA TABELA
      '############################################################################
      dt.Columns.Add("Componente", GetType(String))
      dt.Columns.Add("Disciplina", GetType(String))
      dt.Columns.Add("HorasPrevistas", GetType(Double))
      dt.Columns.Add("NIF", GetType(String))
      dt.Columns.Add("Formador", GetType(String))
      ' Columns are added in pairs, T_Mes1 then H_Mes1 and so on. Both dt.Rows.Add calls pass
      ' their values positionally in this same order, so adding, removing or reordering a column
      ' means changing both calls.
      For c As Integer = 1 To 11
        dt.Columns.Add("T_Mes" & c, GetType(Double))
        dt.Columns.Add("H_Mes" & c, GetType(Double))
      Next
      ' T_Total sums the eleven unit columns and H_Total sums the eleven hour columns.
      dt.Columns.Add("T_Total", GetType(Double))
      dt.Columns.Add("H_Total", GetType(Double))

      '############################################################################
      '####### DEFINIÇÃO PERÍODOS PARA APURAMENTO TEMPOS/HORAS
      '############################################################################
      dataInicioPeriodoSet = UtilService.CDateMinha("01-09-" & AnoLectivo)
      ' CDateMinha is given day-month-year strings. September to December fall in AnoLectivo
      ' itself.
      dataFimPeriodoSet = UtilService.CDateMinha("30-09-" & AnoLectivo)
      dataInicioPeriodoOut = UtilService.CDateMinha("01-10-" & AnoLectivo)
      dataFimPeriodoOut = UtilService.CDateMinha("31-10-" & AnoLectivo)
      dataInicioPeriodoNov = UtilService.CDateMinha("01-11-" & AnoLectivo)
      dataFimPeriodoNov = UtilService.CDateMinha("30-11-" & AnoLectivo)
      dataInicioPeriodoDez = UtilService.CDateMinha("01-12-" & AnoLectivo)
      dataFimPeriodoDez = UtilService.CDateMinha("31-12-" & AnoLectivo)
      ' In VB + binds tighter than &, so AnoLectivo + 1 is added before concatenation. For
      ' AnoLectivo 2023 this gives "01-01-2024", not "01-01-20231".
      dataInicioPeriodoJan = UtilService.CDateMinha("01-01-" & AnoLectivo + 1)
      dataFimPeriodoJan = UtilService.CDateMinha("31-01-" & AnoLectivo + 1)
      dataInicioPeriodoFev = UtilService.CDateMinha("01-02-" & AnoLectivo + 1)
      ' The end of February is taken as the day before 1 March, so leap years work without a fixed
      ' day. For AnoLectivo 2023 this gives 29-02-2024, and for 2024 it gives 28-02-2025.
      dataFimPeriodoFev = DateAdd(DateInterval.Day, -1, New DateTime(AnoLectivo + 1, 3, 1))
      dataInicioPeriodoMar = UtilService.CDateMinha("01-03-" & AnoLectivo + 1)
      dataFimPeriodoMar = UtilService.CDateMinha("31-03-" & AnoLectivo + 1)
      dataInicioPeriodoAbr = UtilService.CDateMinha("01-04-" & AnoLectivo + 1)
      dataFimPeriodoAbr = UtilService.CDateMinha("30-04-" & AnoLectivo + 1)
      dataInicioPeriodoMai = UtilService.CDateMinha("01-05-" & AnoLectivo + 1)
      dataFimPeriodoMai = UtilService.CDateMinha("31-05-" & AnoLectivo + 1)
      dataInicioPeriodoJun = UtilService.CDateMinha("01-06-" & AnoLectivo + 1)
      dataFimPeriodoJun = UtilService.CDateMinha("30-06-" & AnoLectivo + 1)
      dataInicioPeriodoJul = UtilService.CDateMinha("01-07-" & AnoLectivo + 1)
      dataFimPeriodoJul = UtilService.CDateMinha("31-07-" & AnoLectivo + 1)

      '## Ajusta as datas de acordo com os limites indicados (opcional)
      If DataInicio <> "" And DataFim <> "" Then
        ' This block is entered only when both limits are given; a single limit on its own is
        ' ignored and the full months are used.
        Dim dataInicioLimite, dataFimLimite, dataLimite As Date
        dataInicioLimite = UtilService.CDateMinha(DataInicio).Date
        dataFimLimite = UtilService.CDateMinha(DataFim).Date
        ' Passed unchanged to every GetDataEntreLimites call as its last argument. For AnoLectivo
        ' 2023 it is 31-07-2028.
        dataLimite = UtilService.CDateMinha("31-07-" & AnoLectivo + 5).Date

        ' Each start and end is passed through the limits separately. The month tests further down
        ' still walk the windows in order and take the first match.
        dataInicioPeriodoSet = UtilService.GetDataEntreLimites(dataInicioPeriodoSet, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoSet = UtilService.GetDataEntreLimites(dataFimPeriodoSet, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoOut = UtilService.GetDataEntreLimites(dataInicioPeriodoOut, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoOut = UtilService.GetDataEntreLimites(dataFimPeriodoOut, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoNov = UtilService.GetDataEntreLimites(dataInicioPeriodoNov, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoNov = UtilService.GetDataEntreLimites(dataFimPeriodoNov, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoDez = UtilService.GetDataEntreLimites(dataInicioPeriodoDez, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoDez = UtilService.GetDataEntreLimites(dataFimPeriodoDez, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoJan = UtilService.GetDataEntreLimites(dataInicioPeriodoJan, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoJan = UtilService.GetDataEntreLimites(dataFimPeriodoJan, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoFev = UtilService.GetDataEntreLimites(dataInicioPeriodoFev, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoFev = UtilService.GetDataEntreLimites(dataFimPeriodoFev, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoMar = UtilService.GetDataEntreLimites(dataInicioPeriodoMar, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoMar = UtilService.GetDataEntreLimites(dataFimPeriodoMar, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoAbr = UtilService.GetDataEntreLimites(dataInicioPeriodoAbr, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoAbr = UtilService.GetDataEntreLimites(dataFimPeriodoAbr, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoMai = UtilService.GetDataEntreLimites(dataInicioPeriodoMai, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoMai = UtilService.GetDataEntreLimites(dataFimPeriodoMai, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoJun = UtilService.GetDataEntreLimites(dataInicioPeriodoJun, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoJun = UtilService.GetDataEntreLimites(dataFimPeriodoJun, dataInicioLimite, dataFimLimite, dataLimite)
        dataInicioPeriodoJul = UtilService.GetDataEntreLimites(dataInicioPeriodoJul, dataInicioLimite, dataFimLimite, dataLimite)
        dataFimPeriodoJul = UtilService.GetDataEntreLimites(dataFimPeriodoJul, dataInicioLimite, dataFimLimite, dataLimite)
      End If

      '############################################################################
      '####### DEFINIÇÃO DISCIPLINAS TURMA
      '############################################################################
      Dim query As SqlQuery = DB.Select(ComponenteFormacao.Columns.Designacao, _
                         Disciplina.Columns.NomeExtenso, _
                         OfertaCurricular.Columns.CargaHoraria, _
                         OfertaCurricular.Columns.Pk_OfertaCurricular _
              ).From(Disciplina.Schema) _
               .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
               .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
               .InnerJoin(OfertaCurricular.Fk_DistribuicaoCurricularColumn, DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn) _
               .InnerJoin(ComponenteFormacao.Pk_ComponenteFormacaoColumn, MatrizCurricular.Fk_ComponenteFormacaoColumn) _
               .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
               .And(MatrizCurricular.Columns.Fk_Disciplina).IsNotEqualTo(323) _
               .And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0)
      ' One row per curricular offer of the class with a positive CargaHoraria, excluding
      ' discipline 323. The rows are ordered by MatrizCurricular.Ordem, which sets the order of
      ' the subject blocks in the output.
      ds = query.OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet()

      '############################################################################
      '####### DEFINIÇÃO PROFESSORES (1ª QUERY)
      '############################################################################
      query = DB.Select(ProfessorTurno.Columns.Fk_Professor, OfertaTurno.Columns.Pk_OfertaTurno) _
              .From(ProfessorTurno.Schema) _
              .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
              .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
              .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
              .And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0)
      ' Every professor-to-shift assignment across the class's offers. It is used twice: for the
      ' distinct professor ids, and later to check whether a professor belongs to a given shift.
      dsProfsOfertas = query.ExecuteDataSet()
      ' Distinct professor ids taken from the assignment rows.
      codProfsOfertas = dsProfsOfertas.Tables(0).Distinct(ProfessorTurno.Columns.Fk_Professor).ToList()

      '############################################################################
      '####### DEFINIÇÃO Lista Professores (1ª QUERY)
      '############################################################################
      Dim p1 As ProfessorCollection = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(codProfsOfertas.Count = 0, (New Integer() {0}).ToList(), codProfsOfertas))
      ' Loaded once and then searched in memory for each summary row, so there is no query per
      ' professor.
      Dim lst1 As List(Of Professor) = p1.Load().GetList()

      '############################################################################
      '####### PREENCHIMENTO DA TABELA
      '############################################################################
      For Each row As DataRow In ds.Tables(0).Rows
        ' Declared inside the offer loop, so duplicate suppression applies within one subject
        ' only. A professor who teaches two subjects gets rows in both.
        Dim lID As New List(Of String)

        '**** Identificação dos professores por registo de Sumário (Tempos Lectivos) ****'
        Dim query2 = "SELECT COUNT(" & ProfessorSumario.Columns.Pk_ProfessorSumario & ") AS Tempos, " & ProfessorSumario.Columns.Fk_Professor & ", " & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.DataSumario & ", " & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_OfertaTurno & _
                     " FROM " & Tables.ProfessorSumario & " INNER JOIN " & Tables.DistribuicaoModulo & " ON " & ProfessorSumario.Columns.Fk_DistribuicaoModulo & " = " & DistribuicaoModulo.Columns.Pk_DistribuicaoModulo & _
                     " WHERE (" & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & _
                     ") AND (" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Fk_OfertaCurricular & " = " & CInt(row("PK_OfertaCurricular")) & ") " & _
                     " GROUP BY " & ProfessorSumario.Columns.Fk_Professor & ", " & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.DataSumario & ", " & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_OfertaTurno & " " & _
                     "ORDER BY " & ProfessorSumario.Columns.Fk_Professor & ", " & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_OfertaTurno
        ' query2 returns, for this offer only, the number of summaries (Tempos) per professor,
        ' date and shift. A shift can be null. The SQL is built from column names and integer ids.
        dsProfs = util.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, query2)

        '**** Identificação das ofertas-turno x professor ****'
        Dim dicPK_OfertaTurno As New Dictionary(Of Integer, String)
        ' Maps each shift id found in this offer's summaries to its number. A null shift is stored
        ' under key 0 with an empty number, so summaries without a shift still get a key.
        For Each row2 As DataRow In dsProfs.Tables(0).Rows
          Dim cod As Integer = 0
          If row2("FK_OfertaTurno") IsNot DBNull.Value Then
            cod = CInt(row2("FK_OfertaTurno"))
          End If
          If Not dicPK_OfertaTurno.ContainsKey(cod) Then
            If cod = 0 Then
              dicPK_OfertaTurno.Add(0, "") '## Não existe OT ##'
            Else
              ' One OfertaTurno object is built per distinct shift id, not per summary row,
              ' because ContainsKey is checked first.
              Dim ot As New OfertaTurno(cod)
              dicPK_OfertaTurno.Add(cod, ot.Numero)
            End If
          End If
        Next

        '**** Preenchimento das linhas da tabela ****'
        For Each row2 As DataRow In dsProfs.Tables(0).Rows
          Dim nome As String
          Dim numContrib As String = "0"
          Dim nomeReduzido As String = ""
          ' Uses 0 as the fallback when the professor column cannot be read.
          Dim codProfessor As Integer = row2.Try(ProfessorSumario.Columns.Fk_Professor, 0)
          Dim p As Professor = lst1.Find(Function(elemProf) elemProf.Pk_Professor = codProfessor)
          ' A professor with summaries but no shift assignment is not in lst1. The row is still
          ' emitted, with NIF "0" and an empty name.
          If p IsNot Nothing Then
            numContrib = p.NumeroContribuinte
            ' A blank stored short name is replaced by one derived from the full name, so the
            ' Formador column is filled whenever the professor was found.
            If Trim(p.NomeReduzido) = "" Then
              nomeReduzido = ServicoUtil.DaNomeReduzido(p.Nome)
            Else
              nomeReduzido = p.NomeReduzido
            End If
          End If
          nome = codProfessor & "#" & nomeReduzido & "#" & row("NomeExtenso") & "#" & row("Designacao")
          ' dsProfs has one row per professor, date and shift. This key stops a professor's rows
          ' being emitted again for each later date. The key is trainer id, short name, subject and component.
          If Not lID.Contains(nome) Then  '## Garantia que não inclui a mesma linha duas vezes
            ' Goes through every shift key seen in this offer, not only this professor's own
            ' shifts. A row is emitted for key 0, or when the professor is assigned to that shift.
            ' A professor can therefore get a row whose counts are all zero, for example a key-0
            ' row when only other professors recorded summaries without a shift.
            For Each key As Integer In dicPK_OfertaTurno.Keys
              If key = 0 OrElse dsProfsOfertas.Tables(0).Select("FK_Professor = " & codProfessor & " AND PK_OfertaTurno = " & key & "").Length > 0 Then
                ' Declared and reset to zero for each emitted row, so the counts of one shift
                ' never carry into the next.
                Dim totalHoras1, totalHoras2, totalHoras3, totalHoras4, totalHoras5, totalHoras6, totalHoras7, totalHoras8, totalHoras9, totalHoras10, totalHoras11 As Double
                Dim totalTempos1, totalTempos2, totalTempos3, totalTempos4, totalTempos5, totalTempos6, totalTempos7, totalTempos8, totalTempos9, totalTempos10, totalTempos11, TOTALGERAL, TOTALGERALHORAS As Double
                totalHoras1 = 0 : totalHoras2 = 0 : totalHoras3 = 0 : totalHoras4 = 0 : totalHoras5 = 0 : totalHoras6 = 0 : totalHoras7 = 0 : totalHoras8 = 0 : totalHoras9 = 0 : totalHoras10 = 0 : totalHoras11 = 0
                totalTempos1 = 0 : totalTempos2 = 0 : totalTempos3 = 0 : totalTempos4 = 0 : totalTempos5 = 0 : totalTempos6 = 0 : totalTempos7 = 0 : totalTempos8 = 0 : totalTempos9 = 0 : totalTempos10 = 0 : totalTempos11 = 0 : TOTALGERAL = 0 : TOTALGERALHORAS = 0
                '#####
                Dim data As DateTime
                ' The DataColumn expression ISNULL(FK_OfertaTurno, 0) makes null-shift rows match
                ' key 0, the same mapping the dictionary uses.
                For Each rowSumario As DataRow In dsProfs.Tables(0).Select("Fk_Professor = " & codProfessor & " AND ISNULL(FK_OfertaTurno, 0) = " & key & "")
                  data = UtilService.CDateMinha(rowSumario("DataSumario"))
                  ' The first window containing the date wins, and dates outside all eleven
                  ' windows are dropped. Example: a summary dated 15-03 of AnoLectivo+1 with
                  ' Tempos 2 adds 2 to totalTempos7.
                  If data >= dataInicioPeriodoSet And data <= dataFimPeriodoSet Then
                    totalTempos1 = totalTempos1 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoOut And data <= dataFimPeriodoOut Then
                    totalTempos2 = totalTempos2 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoNov And data <= dataFimPeriodoNov Then
                    totalTempos3 = totalTempos3 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoDez And data <= dataFimPeriodoDez Then
                    totalTempos4 = totalTempos4 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoJan And data <= dataFimPeriodoJan Then
                    totalTempos5 = totalTempos5 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoFev And data <= dataFimPeriodoFev Then
                    totalTempos6 = totalTempos6 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoMar And data <= dataFimPeriodoMar Then
                    totalTempos7 = totalTempos7 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoAbr And data <= dataFimPeriodoAbr Then
                    totalTempos8 = totalTempos8 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoMai And data <= dataFimPeriodoMai Then
                    totalTempos9 = totalTempos9 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoJun And data <= dataFimPeriodoJun Then
                    totalTempos10 = totalTempos10 + CInt(rowSumario("Tempos"))
                  ElseIf data >= dataInicioPeriodoJul And data <= dataFimPeriodoJul Then
                    totalTempos11 = totalTempos11 + CInt(rowSumario("Tempos"))
                  End If
                Next
                ' Hours are units times the factor, rounded to two decimals. Example: 13 units
                ' with a factor of 0.75 give 9.75 hours.
                totalHoras1 = Round(totalTempos1 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras2 = Round(totalTempos2 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras3 = Round(totalTempos3 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras4 = Round(totalTempos4 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras5 = Round(totalTempos5 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras6 = Round(totalTempos6 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras7 = Round(totalTempos7 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras8 = Round(totalTempos8 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras9 = Round(totalTempos9 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras10 = Round(totalTempos10 * ValorFormulaParaMinutosTempoLectivo, 2)
                totalHoras11 = Round(totalTempos11 * ValorFormulaParaMinutosTempoLectivo, 2)
                ' Despite its name, this is the sum of lesson units and goes into T_Total.
                TOTALGERALHORAS = Round(totalTempos1 + totalTempos2 + totalTempos3 + totalTempos4 + totalTempos5 + totalTempos6 + totalTempos7 + totalTempos8 + totalTempos9 + totalTempos10 + totalTempos11, 2)
                ' This sums the already rounded monthly hours and goes into H_Total. It can differ
                ' slightly from the total units times the factor.
                TOTALGERAL = Round(totalHoras1 + totalHoras2 + totalHoras3 + totalHoras4 + totalHoras5 + totalHoras6 + totalHoras7 + totalHoras8 + totalHoras9 + totalHoras10 + totalHoras11, 2)

                '##### && INFO Oferta Turno && #####'
                Dim infoOfertaTurno As String = ""
                ' The shift suffix is shown only when the offer has more than one shift key.
                ' Example: keys {0:"", 5:"2"} give "Matemática (T2)" on the key-5 row and no
                ' suffix on the key-0 row.
                If dicPK_OfertaTurno.Count > 1 AndAlso dicPK_OfertaTurno(key) <> "" Then
                  infoOfertaTurno = " (T" & dicPK_OfertaTurno(key) & ")"
                End If
                ' Values are passed in column order: component, subject with suffix, planned load,
                ' NIF, short name, then each month's units and hours, and finally the unit and
                ' hour totals.
                dt.Rows.Add("Componente de Formação " & row("Designacao"), _
                            row("NomeExtenso") & infoOfertaTurno, _
                            CDbl(row("CargaHoraria")), _
                            numContrib, _
                            nomeReduzido, _
                            totalTempos1, totalHoras1, _
                            totalTempos2, totalHoras2, _
                            totalTempos3, totalHoras3, _
                            totalTempos4, totalHoras4, _
                            totalTempos5, totalHoras5, _
                            totalTempos6, totalHoras6, _
                            totalTempos7, totalHoras7, _
                            totalTempos8, totalHoras8, _
                            totalTempos9, totalHoras9, _
                            totalTempos10, totalHoras10, _
                            totalTempos11, totalHoras11, _
                            TOTALGERALHORAS, TOTALGERAL)
              End If
            Next
            ' The key is recorded only after all shifts of this professor are emitted, so later
            ' summary dates for the same professor add no rows.
            lID.Add(nome)
          End If
        Next
      Next

      '############################################################################
      '####### DETERMINAÇÃO DAS HORAS DE FORMAÇÃO EM CONTEXTO DE TRABALHO
      '############################################################################
      Dim qtdHorasFCT As Double = 0
      ' Indexes 0, 1 and 2 are read directly, so the list must hold at least three class ids.
      Dim listaTurmasFCT As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(IDTurma, IDEscola)
      Dim id1Ano = listaTurmasFCT(0)
      Dim id2Ano = listaTurmasFCT(1)
      Dim id3Ano = listaTurmasFCT(2)
      '########### Busca a carga horária de FCT dos anos do curso
      disciplinasCursoPorAnoLectivo = ServicoCurso.DaCargaHorariaDisciplinaFCT(id1Ano, id2Ano, id3Ano)
      ' Each DTO overwrites qtdHorasFCT rather than adding to it, so the value from the last DTO
      ' is kept. If IDTurma matches none of the three ids, it stays 0.
      For Each dtoDisc As DTODisciplinasCurso In disciplinasCursoPorAnoLectivo
        If IDTurma = id1Ano Then
          qtdHorasFCT = dtoDisc.Horas1Ano
        ElseIf IDTurma = id2Ano Then
          qtdHorasFCT = dtoDisc.Horas2Ano
        ElseIf IDTurma = id3Ano Then
          qtdHorasFCT = dtoDisc.Horas3Ano
        End If
      Next

      '############################################################################
      '####### DEFINIÇÃO PROFESSORES DE FORMAÇÃO EM CONTEXTO DE TRABALHO (2ª QUERY)
      '############################################################################

      Dim queryFCT As String
      ' The query has no aggregate, so GROUP BY acts as a distinct over start, end, date and
      ' supervisor. A session recorded for several students with the same times therefore counts
      ' once.
      queryFCT = "SELECT " & SumarioOrientadorAluno.Columns.HoraInicioSumario & ", " & Tables.SumarioOrientadorAluno & "." & SumarioOrientadorAluno.Columns.HoraFimSumario & ", " & Tables.SumarioOrientadorAluno & "." & SumarioOrientadorAluno.Columns.DataSumario & ", " & MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador & _
                  " FROM " & Tables.SumarioOrientadorAluno & " INNER JOIN " & Tables.MatriculaAlunoFCT & " ON " & SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoFCT & " = " & MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & _
                  " WHERE (" & MatriculaAlunoFCT.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & SumarioOrientadorAluno.Columns.TipoSumario & " = 'FCT')" & _
                  " GROUP BY " & SumarioOrientadorAluno.Columns.HoraInicioSumario & ", " & SumarioOrientadorAluno.Columns.HoraFimSumario & ", " & SumarioOrientadorAluno.Columns.DataSumario & ", " & MatriculaAlunoFCT.Fk_ProfessorOrientadorColumn.QualifiedName
      dsHorasSumarioOrientador = util.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, queryFCT)
      ' Distinct supervisor ids found in this class's FCT sessions.
      codProfsOrientadores = dsHorasSumarioOrientador.Tables(0).Distinct(MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador).ToList()

      '############################################################################
      '####### DEFINIÇÃO Lista Professores (2ª QUERY)
      '############################################################################
      Dim p2 As ProfessorCollection = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(codProfsOrientadores.Count = 0, (New Integer() {0}).ToList(), codProfsOrientadores))
      Dim lst2 As List(Of Professor) = p2.Load().GetList()
      ' Sorted by the stored NomeReduzido, so a professor whose stored short name is blank is
      ' placed by that blank value, not by the derived name shown in the row.
      Dim lst2Sort = lst2.OrderBy(Function(elem) elem.NomeReduzido) '## Ordena por Nome

      '############################################################################
      '####### TRATAMENTO INFORMAÇÃO REFERENTE À FORMAÇÃO EM CONTEXTO DE TRABALHO (FCT)
      '############################################################################
      For Each prof As Professor In lst2Sort
        ' In this section total1 to total11 hold hours and totalHoras1 to totalHoras11 hold lesson
        ' units, the reverse of the naming used for teaching rows.
        Dim total1, total2, total3, total4, total5, total6, total7, total8, total9, total10, total11 As Double
        Dim totalHoras1, totalHoras2, totalHoras3, totalHoras4, totalHoras5, totalHoras6, totalHoras7, totalHoras8, totalHoras9, totalHoras10, totalHoras11 As Double
        total1 = 0 : total2 = 0 : total3 = 0 : total4 = 0 : total5 = 0 : total6 = 0 : total7 = 0 : total8 = 0 : total9 = 0 : total10 = 0 : total11 = 0
        totalHoras1 = 0 : totalHoras2 = 0 : totalHoras3 = 0 : totalHoras4 = 0 : totalHoras5 = 0 : totalHoras6 = 0 : totalHoras7 = 0 : totalHoras8 = 0 : totalHoras9 = 0 : totalHoras10 = 0 : totalHoras11 = 0
        Dim numContrib As String = "0"
        Dim nomeReduzido As String = ""
        ' This supervisor's sessions. There is one row per professor in lst2Sort, with no split by
        ' shift or subject.
        Dim rowFCTs As DataRow() = dsHorasSumarioOrientador.Tables(0).Select(MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador & " = " & prof.Pk_Professor)
        For Each rowFCT As DataRow In rowFCTs
          ' NIF and name are set inside the session loop. A supervisor with no matching session
          ' rows keeps "0" and an empty name.
          numContrib = prof.NumeroContribuinte
          If Trim(prof.NomeReduzido) = "" Then
            nomeReduzido = ServicoUtil.DaNomeReduzido(prof.Nome)
          Else
            nomeReduzido = prof.NomeReduzido
          End If
          ' TryGetValue falls back to "" so a missing time can be detected as an empty string.
          Dim horaInicioStr As String = util.TryGetValue(rowFCT("HoraInicioSumario"), "")
          Dim horaFimStr As String = util.TryGetValue(rowFCT("HoraFimSumario"), "")
          ' A session with no start is skipped by falling through this If. A session with a start
          ' but no end is skipped by Continue For.
          If horaInicioStr <> "" Then
            If horaFimStr = "" Then
              Continue For
            End If
            ' Example: a start of "14:00" and an end of "17:30" give 3.5 hours. The times are
            ' parsed with CDate, so they must be in a form CDate accepts.
            Dim duracaoHoras As TimeSpan = CDate(horaFimStr) - CDate(horaInicioStr)
            Dim dataRegistoFCT As DateTime
            dataRegistoFCT = UtilService.CDateMinha(rowFCT("DataSumario"))
            ' Uses the same first-match window chain as the teaching section; sessions outside
            ' every window add nothing.
            If dataRegistoFCT >= dataInicioPeriodoSet And dataRegistoFCT <= dataFimPeriodoSet Then
              total1 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoOut And dataRegistoFCT <= dataFimPeriodoOut Then
              total2 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoNov And dataRegistoFCT <= dataFimPeriodoNov Then
              total3 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoDez And dataRegistoFCT <= dataFimPeriodoDez Then
              total4 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoJan And dataRegistoFCT <= dataFimPeriodoJan Then
              total5 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoFev And dataRegistoFCT <= dataFimPeriodoFev Then
              total6 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoMar And dataRegistoFCT <= dataFimPeriodoMar Then
              total7 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoAbr And dataRegistoFCT <= dataFimPeriodoAbr Then
              total8 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoMai And dataRegistoFCT <= dataFimPeriodoMai Then
              total9 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoJun And dataRegistoFCT <= dataFimPeriodoJun Then
              total10 += duracaoHoras.TotalHours
            ElseIf dataRegistoFCT >= dataInicioPeriodoJul And dataRegistoFCT <= dataFimPeriodoJul Then
              total11 += duracaoHoras.TotalHours
            End If
            ''###TEMPOS###''
            totalHoras1 = Round(total1 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            ' Hours are divided by the factor and rounded to whole units, with halves rounded away
            ' from zero. Example: 3.5 hours at 0.75 gives 4.67, which becomes 5. All eleven months
            ' are recomputed after each session, so only the values after the last session count.
            totalHoras2 = Round(total2 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            totalHoras3 = Round(total3 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            totalHoras4 = Round(total4 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            totalHoras5 = Round(total5 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            totalHoras6 = Round(total6 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            totalHoras7 = Round(total7 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            totalHoras8 = Round(total8 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            totalHoras9 = Round(total9 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            totalHoras10 = Round(total10 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
            totalHoras11 = Round(total11 / ValorFormulaParaMinutosTempoLectivo, 0, MidpointRounding.AwayFromZero)
          End If
        Next
        Dim TOTALGERALHORAS, TOTALGERAL As Double
        ' TOTALGERAL sums the whole-unit months and goes into T_Total. TOTALGERALHORAS sums the
        ' hours and goes into H_Total.
        TOTALGERAL = Round(totalHoras1 + totalHoras2 + totalHoras3 + totalHoras4 + totalHoras5 + totalHoras6 + totalHoras7 + totalHoras8 + totalHoras9 + totalHoras10 + totalHoras11, 2)
        TOTALGERALHORAS = Round(total1 + total2 + total3 + total4 + total5 + total6 + total7 + total8 + total9 + total10 + total11, 2)
        ' FCT rows have an empty subject, and every supervisor row repeats the same qtdHorasFCT as
        ' planned load. The month pairs keep the units-then-hours order.
        dt.Rows.Add("Formação em Contexto de Trabalho ", _
                    "", _
                    qtdHorasFCT, _
                    numContrib, _
                    nomeReduzido, _
                    totalHoras1, total1, totalHoras2, total2, _
                    totalHoras3, total3, totalHoras4, total4, _
                    totalHoras5, total5, totalHoras6, total6, _
                    totalHoras7, total7, totalHoras8, total8, _
                    totalHoras9, total9, totalHoras10, total10, _
                    totalHoras11, total11, TOTALGERAL, TOTALGERALHORAS)
      Next


      ' Rows come out as teaching rows, in discipline order, followed by FCT rows in short-name
      ' order.
      Return dt

    End Function

  End Class

End Namespace
