' Builds a per-student monthly attendance table for one class and school year. For each student in
' the class list, it reads the enrolment situation, the enrolled shifts and the attended subjects.
' Then, for each month key, it counts absence records in two groups split by a training-component
' filter, next to class-wide summarised days and lesson periods. The class-wide monthly figures
' are fetched during the first student's pass and reused by position for every later student.
' Counts are turned into minutes with the supplied factor, and presences minus absences give a
' remaining total that is also expressed in days.
Imports System.Collections.Generic
Imports System.Data
Imports MilaLia.Core
Imports BriteRix.DALDTOs
Imports SubSonic

Namespace DAL


Partial Public Class ImpressoesService


  ''' <summary>
  ''' LMeses keys drive the month loop in their enumeration order and should number at most 11,
  ''' since the table has 11 month slots and the class-wide lists stop growing at 11 entries; with
  ''' fewer keys the trailing month columns stay empty.
  ''' </summary>
  Public Function ImprimirMapa104(ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal LMeses As Dictionary(Of Integer, String), ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable


    Dim ds11 As DataTable = New DataTable
    Dim DataFim As String = ""
    Dim ServicoWeb As New TurmaWebService
    Dim ServicoUtil As New UtilService

    Dim Servico As New MISIService

    Dim ContadorTemposLectivos As Integer = 0
    Dim MinutosTL As Double = 0
    Dim MinutosTT As Double = 0

    ' DataFim stays empty when the year record is new or has no P1DataInicio; otherwise it holds
    ' that start date as a short date string.
    Dim ano3 As New AnoLectivo(BriteRix.DAL.AnoLectivo.Columns.Ano, AnoLectivo)
    If Not ano3.IsNew AndAlso ano3.P1DataInicioHasValue() Then
      DataFim = ano3.P1DataInicio.ToShortDateString
    End If


    Dim ano As Integer = 0

    ds11.Columns.Add("Aluno", GetType(String))
    ds11.Columns.Add("NumeroProcesso", GetType(Integer))
    ds11.Columns.Add("Observacoes", GetType(String))


    ' Each month slot has four columns, in the same order the values are appended per student
    ' further down.
    For i = 1 To 11
      ds11.Columns.Add("TDias" & i, GetType(Double))
      ds11.Columns.Add("TTempos" & i, GetType(Double))
      ds11.Columns.Add("CT" & i, GetType(Double))
      ds11.Columns.Add("PS" & i, GetType(Double))

    Next

    ds11.Columns.Add("TotalFaltas_CT", GetType(Double))
    ds11.Columns.Add("TotalFaltas_PS", GetType(Double))
    ds11.Columns.Add("TTDias", GetType(Double))
    ds11.Columns.Add("TTHoras", GetType(Double))

    ds11.Columns.Add("TotalPresencas_Horas", GetType(Double))
    ds11.Columns.Add("TotalPresencas_Dias", GetType(Double))

    ds11.AcceptChanges()

    ' These totals grow only while the class-wide lists are being filled, so they describe the
    ' class, not any one student.
    Dim TotalDiasSum As Integer = 0
    Dim TotalTemposSum As Integer = 0

    Dim ListaAEXAluno As List(Of DTOListaAlunosDirectorTurma) = ServicoTurma.DaListaAlunosTurma(IDTurma)

    ' Filled by month position and read back with the index i for every student, so each row shows
    ' the same class-wide days and periods.
    Dim lTemposPrevistos As New List(Of Integer)
    Dim lTemposSumariados As New List(Of Integer)


    For Each rs In ListaAEXAluno
      Dim lNomeAluno As New List(Of String)
      Dim i As Integer = 0

      Dim TotalFaltasCT As Integer = 0
      Dim TotalFaltasPS As Integer = 0

      Dim TotalPresencas As Double = 0

      ' The situation is looked up as of 31-08 of the following year. The result is split on '#':
      ' element 0 is a code and element 1 a date string for the codes handled below. Codes not
      ' listed leave both the label and the cut-off date empty.
      Dim ValoresSituacao() As String = Split(Servico.DaValoresSituacaoMatriculaAluno(rs.IDMatricula, "31-08-" & AnoLectivo + 1), "#")

      Dim ValorSituacao As String = ""
      Dim DataValorSituacao As String = ""

      Select Case ValoresSituacao(0)
        Case "7" 'aem
          ValorSituacao = "AM " & ValoresSituacao(1)
          DataValorSituacao = ValoresSituacao(1)
        Case "8" 'ret
          ValorSituacao = "TR " & ValoresSituacao(1)
          DataValorSituacao = ValoresSituacao(1)
        ' This case sets only the label and shows the later of DataFim and the situation date.
        ' Because DataValorSituacao stays empty, absences and presences are not cut off by a date.
        Case "1" 'ee
          If UtilService.CDateMinha(DataFim) > UtilService.CDateMinha(ValoresSituacao(1)) Then
            ValorSituacao = "EE " & DataFim
          Else
            ValorSituacao = "EE " & ValoresSituacao(1)

          End If

        Case "9" 'aef
          ValorSituacao = "EF " & ValoresSituacao(1)
          DataValorSituacao = ValoresSituacao(1)

      End Select

      ' The first three values fill Aluno, NumeroProcesso and Observacoes.
      lNomeAluno.Add(rs.NomeAluno)
      lNomeAluno.Add(rs.Processo)
      lNomeAluno.Add(ValorSituacao)

      Dim DataMatricula As String = ""
      ' The enrolment date, if any, limits the presence count below so it starts from when the
      ' student enrolled.
      Dim Matric As New Matricula(rs.IDMatricula)
      If Matric.DataMatriculaHasValue Then
        DataMatricula = Matric.DataMatricula.ToShortDateString
      End If

      Dim idTurnos As New List(Of Integer)
      Dim dsturnos As DataSet
      ' Distinct shift ids come from this enrolment's lines, grouped so that each appears once.
      ' Lines with situation 5 are excluded, matching the absence queries.
      dsturnos = DB.Select(New Aggregate(LinhaMatricula.Fk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy)).From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(rs.IDMatricula).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).ExecuteDataSet()
      For Each jrs As DataRow In dsturnos.Tables(0).Rows
        idTurnos.Add(jrs("IDOfertaTurno"))
      Next

      Dim ListaDisciplinas As New List(Of Integer)

      ' Subjects can repeat across rows of this list, so only the first occurrence of each is
      ' kept.
      For Each rs2 As DTODisciplinaTurmaAluno In ServicoWeb.DaListaDisciplinasAlunoTurmaFrequenta(IDTurma, rs.FK_Aluno)

        Dim desc As Boolean = ListaDisciplinas.Contains(rs2.Pk_Disciplina)

        If desc = False Then
          ListaDisciplinas.Add(rs2.Pk_Disciplina)
        End If
      Next

      For Each k In LMeses.Keys


        ' Months 9 to 12 belong to calendar year AnoLectivo and the rest to the next one. With
        ' AnoLectivo N, key 2 is queried as year N+1.
        Select Case k
          Case 9, 10, 11, 12
            ano = AnoLectivo

          Case Else
            ano = AnoLectivo + 1

        End Select


        Dim Faltas As Integer = 0
        Dim FaltasComponentes As Integer = 0

        Dim TemposSum As Integer = 0
        Dim DiasSum As Integer = 0

        ' Once 11 entries exist, no more fetching is done. With 11 months, that happens after the
        ' first student. Either way, the reads by index i return the entries from the first pass.
        If lTemposPrevistos.Count < 11 Then

          DiasSum = ServicoWeb.DaTotalDiasSumariosNoMes(IDTurma, ano, k)
          TemposSum = ServicoWeb.DaTotalTemposLectivosSumariosNoMes(IDTurma, ano, k)

          lTemposPrevistos.Add(DiasSum)
          lTemposSumariados.Add(TemposSum)

          TotalDiasSum += DiasSum
          TotalTemposSum += TemposSum

        End If


        ' Presences are summed per student, restricted to the subjects and shifts gathered above,
        ' the enrolment date and the situation cut-off date.
        TotalPresencas += ServicoWeb.DaTotalTemposLectivosSumariosNoMes(IDTurma, ano, k, ListaDisciplinas, idTurnos, DataMatricula, DataValorSituacao)

        ' Each returned row is one absent period, so the row count becomes the month's absence
        ' count. The WHERE clause is appended as text to the generated join.
        Dim qDiasFalta As String = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta).From(TempoTipoFaltum.Schema).InnerJoin(LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn, TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement

        ' Filters by component not equal to 14, absence types 1, 3 and 4, this enrolment, non-5
        ' line situation, this class, and the year and month of the absence date.
        qDiasFalta &= "WHERE (" & MatrizCurricular.Columns.Fk_ComponenteFormacao & " <> 14) AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN (1, 3, 4)) AND (" & LinhaMatricula.Columns.Fk_Matricula & " = " & rs.IDMatricula & ") AND (" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5) AND (" & OfertaCurricular.Columns.Fk_Turma & " = " & IDTurma & ") AND (YEAR(" & LinhaMatriculaFaltum.Columns.DataFalta & ") = " & ano & ") AND (MONTH(" & LinhaMatriculaFaltum.Columns.DataFalta & ") = " & k & ") "

        ' SQL Server style 105 reads the date as dd-mm-yyyy. Single quotes are doubled so the
        ' literal stays intact.
        If DataValorSituacao <> "" Then
          qDiasFalta &= "AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " < CONVERT(DATETIME,'" & DataValorSituacao.Replace("'", "''") & "',105)) "
        End If

        Dim ds2 As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, qDiasFalta)

        Faltas = ds2.Tables(0).Rows.Count

        TotalFaltasCT += Faltas


        ' Same query but for component 14, giving the second absence count for the month.
        Dim qDiasFaltaComp As String = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta).From(TempoTipoFaltum.Schema).InnerJoin(LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn, TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement

        qDiasFaltaComp &= "WHERE (" & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = 14) AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN (1, 3, 4)) AND (" & LinhaMatricula.Columns.Fk_Matricula & " = " & rs.IDMatricula & ") AND (" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5) AND (" & OfertaCurricular.Columns.Fk_Turma & " = " & IDTurma & ") AND (YEAR(" & LinhaMatriculaFaltum.Columns.DataFalta & ") = " & ano & ") AND (MONTH(" & LinhaMatriculaFaltum.Columns.DataFalta & ") = " & k & ") "

        If DataValorSituacao <> "" Then
          qDiasFaltaComp &= "AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " < CONVERT(DATETIME,'" & DataValorSituacao.Replace("'", "''") & "',105)) "
        End If

        Dim ds3 As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, qDiasFaltaComp)

        FaltasComponentes = ds3.Tables(0).Rows.Count

        TotalFaltasPS += FaltasComponentes

        lNomeAluno.Add(lTemposPrevistos(i))
        lNomeAluno.Add(lTemposSumariados(i))
        lNomeAluno.Add(Faltas)
        lNomeAluno.Add(FaltasComponentes)

        i += 1

      Next

      ' Runs after the first student's month loop, once the class totals are set. MinutosTT is
      ' minutes per summarised day: 100 periods at factor 50 give 5000 minutes, and over 40 days
      ' that is 125 per day. If the day total is 0, this block runs again for the next student.
      If ContadorTemposLectivos = 0 Then
        ContadorTemposLectivos = TotalDiasSum
        MinutosTL = Math.Round(TotalTemposSum * ValorFormulaParaMinutosTempoLectivo, 2)

        If ContadorTemposLectivos <> 0 Then
          MinutosTT = Math.Round(MinutosTL / ContadorTemposLectivos, 2)

        End If
      End If

      Dim FaltasCT As Double = Math.Round(TotalFaltasCT * ValorFormulaParaMinutosTempoLectivo, 2)
      Dim FaltasPS As Double = Math.Round(TotalFaltasPS * ValorFormulaParaMinutosTempoLectivo, 2)
      Dim Presencas_Minutos As Double = Math.Round(TotalPresencas * ValorFormulaParaMinutosTempoLectivo, 2)

      ' Example: 80 presence periods give 4000 minutes; 10 plus 2 absent periods give 600; the
      ' result is 3400, and 3400 / 125 = 27.2, which rounds to 27 days. Math.Round uses banker's
      ' rounding by default, so a .5 goes to the even number.
      Dim TTPresencas As Double = Math.Round(Presencas_Minutos - (FaltasCT + FaltasPS), 2)

      Dim TTDias As Double = 0
      If MinutosTT <> 0 Then TTDias = Math.Round((TTPresencas / MinutosTT), 0)

      ' The last six values map in order to TotalFaltas_CT, TotalFaltas_PS, TTDias, TTHoras,
      ' TotalPresencas_Horas and TotalPresencas_Dias. TTDias receives the class day total and
      ' TTHoras the class minutes.
      lNomeAluno.Add(FaltasCT)
      lNomeAluno.Add(FaltasPS)
      lNomeAluno.Add(ContadorTemposLectivos)
      lNomeAluno.Add(MinutosTL)
      lNomeAluno.Add(TTPresencas)
      lNomeAluno.Add(TTDias)

      ds11.Rows.Add(lNomeAluno.ToArray)

    Next

    Return ds11

  End Function

End Class

End Namespace
