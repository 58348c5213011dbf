' Reads a student's absences and period grades for one discipline, and reads enrolment-line
' situations for sets of enrolments. DaFaltasENotasAlunoEB015eEB012 first looks for enrolment
' lines with their grade rows; if none match, it falls back to AdicaoCurriculoAluno rows, which
' store per-period absence counts directly. Either way it reduces the result to one row of totals,
' grades and descriptions. The two situation-list methods each run one joined query and collect
' the situation ids it returns. They resolve all abbreviations through a single
' UtilService.HashSituacao lookup built before the loop. MoveMatricula only forwards to
' MatriculaService.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Partial Public Class MatriculasNovoLayoutService

   ''' <summary>
   ''' Returns a table with one row. Values are added by position from a list, so the column order
   ''' here (FT, FI, FJ, then grade and description for each period, then ID_LMN) must match the
   ''' order in which values are appended at the end.
   ''' </summary>
   Public Function DaFaltasENotasAlunoEB015eEB012(ByVal pkMatricula As Integer, ByVal pkTurma As Integer, ByVal pkDisciplina As Integer, ByVal anoLectivo As Integer) As DataTable
      Dim Util As New GLOBAL_.UtilService
      Dim tfaltas As New DataTable
      tfaltas.Columns.Add("FT", GetType(Integer))
      tfaltas.Columns.Add("FI", GetType(Integer))
      tfaltas.Columns.Add("FJ", GetType(Integer))
      ' Interleaves the columns per period as Notas1P, Descricao1P, Notas2P and so on, which is
      ' the order the period loop below appends grade and description.
      For i = 1 To 3
         tfaltas.Columns.Add("Notas" & i & "P", GetType(String))
         tfaltas.Columns.Add("Descricao" & i & "P", GetType(String))
      Next
      tfaltas.Columns.Add("ID_LMN", GetType(Integer))
      tfaltas.AcceptChanges()

      Dim cfgmatBasica As New Configuracao(Configuracao.Columns.Fk_Escola, 1)
      ' The left join on LinhaMatriculaNota keeps enrolment lines that have no grade row,
      ' returning them with null grade columns. The filters restrict the lines to one enrolment,
      ' class, discipline and school year.
      Dim dtDadosAluno = SQL.Q(
         basico,
         DB.Select("DISTINCT " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota,
                   LinhaMatriculaNota.Columns.Nota1P & " Avaliacao1Periodo",
                   LinhaMatriculaNota.Columns.Fk_Alinea1Periodo & " FK_Alinea1Periodo",
                   LinhaMatriculaNota.Columns.Nota1PDescricao & " AvaliacaoDescricao1Periodo",
                   LinhaMatriculaNota.Columns.Nota2P & " Avaliacao2Periodo",
                   LinhaMatriculaNota.Columns.Fk_Alinea2Periodo & " FK_Alinea2Periodo",
                   LinhaMatriculaNota.Columns.Nota2PDescricao & " AvaliacaoDescricao2Periodo",
                   LinhaMatriculaNota.Columns.Nota3P & " Avaliacao3Periodo",
                   LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & " FK_Alinea3Periodo",
                   LinhaMatriculaNota.Columns.Nota3PDescricao & " AvaliacaoDescricao3Periodo",
                   MatrizCurricular.Columns.Fk_Disciplina,
                   Matricula.Columns.Pk_Matricula,
                   OfertaCurricular.Fk_TurmaColumn.QualifiedName,
                   LinhaMatricula.Columns.TransitaAno & " TransitaAno",
                   Matricula.Columns.Fk_Aluno & " Fk_Aluno").From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .BuildSqlStatement() &
           " WHERE " & Matricula.Columns.Pk_Matricula & " = @pkMatricula " &
           " AND " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma " &
           " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina " &
           " AND " & Turma.Columns.AnoLectivo & " = @anoLectivo ",
         SQL.Parameter("pkMatricula", pkMatricula),
         SQL.Parameter("pkTurma", pkTurma),
         SQL.Parameter("pkDisciplina", pkDisciplina),
         SQL.Parameter("anoLectivo", anoLectivo)
      )
      ' For anoLectivo N the absence window runs from 1 September of N to 31 August of N+1. Only
      ' the enrolment-line branch uses it.
      Dim periodoFaltasStart = New Date(anoLectivo, 9, 1)
      Dim periodoFaltasEnd = New Date(anoLectivo + 1, 8, 31)
      Dim dtFaltas = New DataTable
      ' No enrolment line matched, so the data comes from curriculum additions for this enrolment
      ' and discipline. These rows carry their own absence counts per period, and a constant 0
      ' stands in as the grade-line id.
      If dtDadosAluno.Rows.Count = 0 Then
         dtDadosAluno = DB.Select(AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo & " AS FI1P",
                       AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo & " AS FI2P",
                       AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo & " AS FI3P",
                       AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo & " AS FJ1P",
                       AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo & " AS FJ2P",
                       AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo & " AS FJ3P",
                       AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo & " AS FK_Alinea1Periodo",
                       AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo & " AS FK_Alinea2Periodo",
                       AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo & " AS FK_Alinea3Periodo",
                       AdicaoCurriculoAluno.Columns.Nota1P & " AS Avaliacao1Periodo",
                       AdicaoCurriculoAluno.Columns.Nota2P & " AS Avaliacao2Periodo",
                       AdicaoCurriculoAluno.Columns.Nota3P & " AS Avaliacao3Periodo",
                       AdicaoCurriculoAluno.Columns.Nota1PDescricao & " AvaliacaoDescricao1Periodo",
                       AdicaoCurriculoAluno.Columns.Nota2PDescricao & " AvaliacaoDescricao2Periodo",
                       AdicaoCurriculoAluno.Columns.Nota3PDescricao & " AvaliacaoDescricao3Periodo",
                       Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno",
                       "0 " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota).From(AdicaoCurriculoAluno.Schema) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn) _
            .Where(AdicaoCurriculoAluno.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
            .And(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
            .ExecuteDataSet().Tables(0)
         ' Adds TransitaAno so both branches expose the same column. Its value comes from
         ' VerificaAlunoTransitouPelaMatricula and is the same for every row.
         dtDadosAluno.Columns.Add(LinhaMatricula.Columns.TransitaAno, GetType(Boolean))
         ' Gives dtFaltas the same shape (Faltas, Fk_TipoFalta) as the grouped count query in the
         ' other branch, so the sums further down work unchanged for either source.
         dtFaltas.Columns.Add("Faltas", GetType(Integer))
         dtFaltas.Columns.Add("Fk_TipoFalta", GetType(Integer))
         Dim transitouAno As Boolean = New MatriculaService().VerificaAlunoTransitouPelaMatricula(pkMatricula)
         For Each dRow As DataRow In dtDadosAluno.Rows
            Dim totalFI As Integer = 0
            Dim totalFJ As Integer = 0
            For i = 1 To 3
               ' A null period count adds 0. For example, FI1P=2, FI2P null and FI3P=1 give
               ' totalFI 3.
               totalFI += dRow.Try("FI" & i & "P", 0)
               totalFJ += dRow.Try("FJ" & i & "P", 0)
            Next
            ' Unjustified totals are stored as type 1 and justified totals as type 4, the codes
            ' the later Select filters read. Each fallback row adds one pair of rows.
            dtFaltas.Rows.Add(totalFI, 1)
            dtFaltas.Rows.Add(totalFJ, 4)
            dRow("TransitaAno") = transitouAno
            dRow.AcceptChanges()
         Next
      Else
         ' Counts absences per type for the enrolment's lines in this discipline, inside the
         ' school-year window, for types 1, 3 and 4 only. A type with no absences produces no row.
         ' This query does not filter by class.
         dtFaltas = SQL.Q(basico,
                      "SELECT COUNT(" & MatriculaFaltum.Columns.Fk_TipoFalta & ") AS Faltas, " & MatriculaFaltum.Columns.Fk_TipoFalta & " AS Fk_TipoFalta" &
                      " FROM " & Tables.MatriculaFaltum &
                      " JOIN " & Tables.LinhaMatricula & " ON " & MatriculaFaltum.Columns.Fk_LinhaMatricula &
                      " = " & LinhaMatricula.Columns.Pk_LinhaMatricula &
                      " JOIN " & Tables.OfertaTurno &
                      " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
                      " JOIN " & Tables.OfertaCurricular &
                      " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                      " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular &
                      " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " = @pkMatricula " &
                      " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina " &
                      " AND " & Util.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "inicio1P", "fim3P") &
                      " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & " IN (1, 3, 4) " &
                      " GROUP BY " & MatriculaFaltum.Columns.Fk_TipoFalta,
                      SQL.Parameter("pkMatricula", pkMatricula),
                      SQL.Parameter("pkDisciplina", pkDisciplina),
                      SQL.Parameter("inicio1P", periodoFaltasStart.Date),
                      SQL.Parameter("fim3P", periodoFaltasEnd.Date))

      End If
      dtFaltas.AcceptChanges()
      dtDadosAluno.AcceptChanges()

      ' Gathers the alinea ids from all three period columns so their records can be fetched in a
      ' single HashAvaliacaoAlineas call and then looked up by id.
      Dim alinea_ids As List(Of Integer) = New List(Of Integer)
      For periodo As Integer = 1 To 3
         alinea_ids.AddRange(dtDadosAluno.Distinct("FK_Alinea" & periodo & "Periodo"))
      Next
      Dim haModelId_avaliacaoalinea = UtilService.HashAvaliacaoAlineas(alinea_ids)

      Dim row = New List(Of String)
      Dim FI, FJ As Integer
      ' Types 1 and 3 both count as unjustified and type 4 as justified. For example, type 1 = 2,
      ' type 3 = 1 and type 4 = 4 give FI 3, FJ 4 and FT 7. A missing type selects no rows and
      ' adds 0.
      FI +=
         dtFaltas.Select("Fk_TipoFalta = 1").Sum(Function(x) CInt(x("Faltas")))
      FJ +=
         dtFaltas.Select("Fk_TipoFalta = 4").Sum(Function(x) CInt(x("Faltas")))
      FI +=
         dtFaltas.Select("Fk_TipoFalta = 3").Sum(Function(x) CInt(x("Faltas")))
      row.Add((FJ + FI).ToString) 'FT
      row.Add(FI.ToString) 'FI
      row.Add(FJ.ToString) 'FJ
      ' The table can only be empty here when the fallback query also returned nothing. In that
      ' case six "--" placeholders fill the three grade and description pairs, and no ID_LMN value
      ' is added.
      If dtDadosAluno.Rows.Count = 0 Then
         row.Add("--")
         row.Add("--")
         row.Add("--")
         row.Add("--")
         row.Add("--")
         row.Add("--")
      Else
         ' Only the first row is read, even if the query returned more than one.
         Dim dRow = dtDadosAluno.Rows(0)
         For periodo As Integer = 1 To 3
            Dim notaPeriodo = dRow.Try("Avaliacao" & periodo & "Periodo")
            Dim descricaoPeriodo = dRow.Try("AvaliacaoDescricao" & periodo & "Periodo")
            Dim alineaId As Integer = dRow.Try("FK_Alinea" & periodo & "Periodo", 0)
            ' An empty grade with an alinea set takes both grade and description from the alinea
            ' record. The description gets a school-year suffix: AnoLectivoAlinea 1999 gives
            ' Mid("2000", 3, 2) = "00", so the suffix is "(1999/00)".
            If notaPeriodo = "" Then
               If (alineaId <> 0) Then
                  Dim alinea = haModelId_avaliacaoalinea(alineaId)
                  notaPeriodo = alinea.Valor
                  descricaoPeriodo = alinea.Descricao & "({0}/{1})".FormatWith(alinea.AnoLectivoAlinea, Mid((alinea.AnoLectivoAlinea + 1).ToString, 3, 2))
               End If
            End If
            row.Add(notaPeriodo)
            row.Add(descricaoPeriodo)
         Next
         ' This is the grade-line key, which is 0 for fallback rows because that query selects a
         ' constant 0 under this alias.
         row.Add(dRow.Try(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0).ToString)
      End If
      tfaltas.Rows.Add(row.ToArray)
      tfaltas.AcceptChanges()
      Return tfaltas
   End Function

   ''' <summary>
   ''' Passes the student, target class, previous class, user and IP through with two fixed False
   ''' flags, and returns the service's result.
   ''' </summary>
   Public Function MoveMatricula(ByVal aluno As Integer, ByVal turma As Integer, ByVal anoLectivo As Integer, ByVal oldTurma As Integer, ByVal user As String, ByVal ip As String) As Integer
      Dim ms As MatriculaService = New MatriculaService
      Return ms.MoverMatriculaAlunoEntreTurmas(aluno, turma, False, False, oldTurma, user, ip)
   End Function

   ''' <summary>
   ''' Builds a map keyed "matricula#ofertaCurricular" to a list of [situation id, date text,
   ''' abbreviation, shift number]. When several lines share a key, the row read last overwrites the
   ''' earlier ones.
   ''' </summary>
   Public Function DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(idsMatriculas As IEnumerable(Of Integer), idsOfertasCurricular As IEnumerable(Of Integer), Optional defaultSituacao As Integer = 1) As Dictionary(Of String, List(Of String))

      Dim haMoldes As New Dictionary(Of String, List(Of String))

      Dim dtSituacoes As DataTable = DB.Select(Turma.Columns.Fk_Ano,
                Matricula.Columns.Fk_SituacaoDaMatricula,
                Matricula.Columns.DataSituacaoDaMatricula,
                LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoMatricula",
                LinhaMatricula.Columns.DataSituacao & " DataSituacao",
                LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula",
                OfertaTurno.Columns.Fk_OfertaCurricular & " Fk_OfertaCurricular",
                OfertaTurno.Columns.Numero & " AS Numero").From(LinhaMatricula.Schema) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
        .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
        .Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(idsOfertasCurricular) _
        .And(LinhaMatricula.Columns.Fk_Matricula).In(idsMatriculas) _
        .ExecuteDataSet().Tables(0)

      ' Obter formado dos craquinhas.
      ' Para os craques isto representa - evitar reconstuir objectos e evitar ir a BD varias vezes.
      Dim listaModels = dtSituacoes.Distinct("Fk_SituacaoMatricula")
      ' Situation 3 and the default are added because the loop can assign either one. Every id it
      ' can pick is therefore requested before the abbreviation lookup.
      listaModels.Add(3)
      listaModels.Add(defaultSituacao)
      Dim haModelsSituacoes = UtilService.HashSituacao(listaModels)

      Dim Util As TalroZo.GLOBAL_.UtilService = New GLOBAL_.UtilService()

      For Each dRow As DataRow In dtSituacoes.Rows

         Dim key As String = dRow.Try("Fk_Matricula", 0) & "#" & dRow.Try("Fk_OfertaCurricular", 0)
         Dim molde As List(Of String) = New List(Of String)
         ' Assume-se o default
         Dim idSituacao As Integer = Util.TryGetValue(dRow("Fk_SituacaoMatricula"), defaultSituacao)
         ' A null date falls back to a 1900-01-01 placeholder, formatted with ToShortDateString
         ' and therefore dependent on the current culture.
         Dim dataSituacao As String = dRow.Try("DataSituacao", New Date(1900, 1, 1)).ToShortDateString
         Dim anoDaTurmaOriginal As Integer = dRow.Try(Turma.Columns.Fk_Ano, 0)
         Dim idSituacaoMatricula As Integer = dRow.Try(Matricula.Columns.Fk_SituacaoDaMatricula, 0)

         ' For class years 14, 15 and 16 whose enrolment-level situation is 3, the enrolment's
         ' situation replaces the line's. Its date replaces the line date only when Util.EData
         ' accepts it, and it is then formatted with To_ddmmyyyy_ZeroPadded instead of the short
         ' date format.
         If (anoDaTurmaOriginal.IsIn(14, 15, 16) And idSituacaoMatricula = 3) Then
            idSituacao = 3
            If Util.EData(dRow.Try(Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1))) Then
               dataSituacao = dRow.Try(Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded()
            End If
         End If

         molde.Add(idSituacao.ToString)
         molde.Add(dataSituacao)
         molde.Add(haModelsSituacoes(idSituacao).Abreviatura)
         ' The shift number defaults to 1 when it is null.
         molde.Add(dRow.Try("Numero", 1).ToString)

         haMoldes(key) = molde
      Next
      Return haMoldes

   End Function

   ''' <summary>
   ''' Returns one item for each matched enrolment line, with no de-duplication. When
   ''' dadosextracurricular is set, it also adds one item per curriculum addition row of the given
   ''' enrolments.
   ''' </summary>
   Public Function DaListaSituacoesLinhaMatricula(lpksMatriculas As IEnumerable(Of Integer), lpksDisciplinas As IEnumerable(Of Integer), dadosextracurricular As Boolean) As List(Of SituacaoDaLinhaMatricula)
      Dim lista As List(Of SituacaoDaLinhaMatricula) = New List(Of SituacaoDaLinhaMatricula)

      ' The DataTable is disposed at End Using. Every value needed has already been copied into
      ' the items by then.
      Using dtSituacoes As DataTable = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula & " AS Fk_SituacaoMatricula",
                LinhaMatricula.Columns.DataSituacao & " AS DataSituacao",
                LinhaMatricula.Columns.Fk_Matricula & " AS Fk_Matricula",
                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS Fk_GrupoOpcaoDisciplinar",
                MatrizCurricular.Columns.Fk_Disciplina & " AS Fk_Disciplina",
                OfertaTurno.Columns.Numero & " AS Numero").From(LinhaMatricula.Schema) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
        .Where(MatrizCurricular.Columns.Fk_Disciplina).In(lpksDisciplinas) _
        .And(LinhaMatricula.Columns.Fk_Matricula).In(lpksMatriculas) _
        .ExecuteDataSet().Tables(0)

         Dim listaModels = dtSituacoes.Distinct("Fk_SituacaoMatricula")
         ' Situation 1 is requested because null line situations default to 1 and every curriculum
         ' addition item is given situation 1.
         listaModels.Add(1)
         Dim haModelsSituacoes As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula) = UtilService.HashSituacao(listaModels)

         Dim idMatricula As Integer
         Dim idDisciplina As Integer
         Dim idGrupoOpcao As Integer
         Dim numTurno As Integer
         Dim idStatus As Integer
         Dim dataStatus As DateTime
         Dim Status As String

         For Each dRow As DataRow In dtSituacoes.Rows
            idMatricula = dRow.Try("Fk_Matricula", 0)
            idDisciplina = dRow.Try("Fk_Disciplina", 0)
            idGrupoOpcao = dRow.Try("Fk_GrupoOpcaoDisciplinar", 0)
            ' Null columns fall back to defaults: situation 1, date 1900-01-01 and shift 1.
            idStatus = dRow.Try("Fk_SituacaoMatricula", 1)
            dataStatus = dRow.Try("DataSituacao", New Date(1900, 1, 1))
            Status = haModelsSituacoes(idStatus).Abreviatura
            numTurno = dRow.Try("Numero", 1)
            Dim item As SituacaoDaLinhaMatricula = New SituacaoDaLinhaMatricula With {
                  .DataSituacao = dataStatus,
                  .IdDisciplina = idDisciplina,
                  .IdGrupoOpcaoDisciplinar = idGrupoOpcao,
                  .IdMatricula = idMatricula,
                  .IdSituacao = idStatus,
                  .Situacao = Status,
                  .NumeroTurno = numTurno
               }
            lista.Add(item)
         Next
         ' Curriculum additions are filtered by enrolment id only, so lpksDisciplinas does not
         ' restrict these items. They get fixed values: no option group, situation 1, shift 1 and
         ' the 1900-01-01 placeholder date.
         If dadosextracurricular Then
            Dim dtCurr As AdicaoCurriculoAlunoCollection = DB.Select().From(AdicaoCurriculoAluno.Schema) _
               .Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).In(lpksMatriculas) _
               .ExecuteAsCollection(Of AdicaoCurriculoAlunoCollection)()
            For Each dRow In dtCurr
               Dim item As SituacaoDaLinhaMatricula = New SituacaoDaLinhaMatricula With {
                  .DataSituacao = New Date(1900, 1, 1),
                  .IdDisciplina = dRow.Fk_Disciplina,
                  .IdGrupoOpcaoDisciplinar = 0,
                  .IdMatricula = dRow.Fk_Matricula,
                  .IdSituacao = 1,
                  .Situacao = haModelsSituacoes(1).Abreviatura,
                  .NumeroTurno = 1
               }
               lista.Add(item)
            Next
         End If
      End Using
      Return lista

   End Function

End Class
End Namespace
