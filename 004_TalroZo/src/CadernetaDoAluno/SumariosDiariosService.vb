' Reads and writes a teacher's daily lesson summaries and the daily absences of the students in
' their classes against the basic-education database. Queries are built as SubSonic SELECT text
' with hand-appended WHERE clauses and run through SQL.Q with named parameters. Dates are either
' passed as dd-mm-yyyy strings and converted with SQL Server style 105, or matched by day, month
' and year. DaListaAlunosProfessor gathers the enrolled students for a professor, discipline and
' day, and attaches any absence already recorded that day through DaListaFaltasDia.
' GravaFaltaAluno takes such rows back and uses daIdFaltaPeloDiaEPelaLinhaMatricula to decide
' whether each absence is saved or deleted.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.UtilService
Imports TalroZo.GLOBAL_.UtilService
Imports SubSonic

Namespace CadernetaDoAluno
  Public Class SumariosDiariosService

    ''' <summary>
    ''' Returns every summary for one discipline and class dated between dataInicio and dataTermo
    ''' inclusive, newest first. A zero fkProfessor drops the professor filter, so summaries of all
    ''' teachers come back. Both date strings must be dd-mm-yyyy, which is what style 105 in CONVERT
    ''' expects.
    ''' </summary>
    Public Shared Function GetSumariosDiariosByDataAndDisciplinaAndTurma(
      ByVal idDisciplina As Integer, ByVal dataInicio As String, ByVal dataTermo As String, ByVal fkProfessor As Integer, ByVal fk_turma As Integer) As List(Of DtoSumarioDiario)

      Dim res As New List(Of DtoSumarioDiario)
      Dim query As String
      query = DB.Select().From(ProfessorSumarioDiario.Schema).BuildSqlStatement()
      query &= " WHERE " & ProfessorSumarioDiario.Columns.Fk_Disciplina & " = @idDisciplina" &
        " AND " & ProfessorSumarioDiario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105)" &
        " AND " & ProfessorSumarioDiario.Columns.Fk_Turma & " = @fk_turma"

      ' The @fkProfessor parameter is handed to SQL.Q in every case; only this clause makes it
      ' count.
      If fkProfessor <> 0 Then
        query &= " AND " & ProfessorSumarioDiario.Columns.Fk_Professor & " = @fkProfessor"
      End If

      ' Sorting on the converted date keeps the order chronological, newest first.
      query &= " ORDER BY CONVERT(DATETIME, " & ProfessorSumarioDiario.Columns.DataSumario & ", 105) DESC"

      Dim util As New GLOBAL_.UtilService
      Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("idDisciplina", idDisciplina), SQL.Parameter("dataInicio", dataInicio), SQL.Parameter("dataTermo", dataTermo), SQL.Parameter("fk_turma", fk_turma), SQL.Parameter("fkProfessor", fkProfessor))

      ' Each row becomes one DTO. Missing or null key columns fall back to 0 through dr.Try, and
      ' both dates are turned back into zero-padded day-month-year strings.
      For Each dr As DataRow In dt.Rows()
        res.Add(
          New DtoSumarioDiario(
            dr.Try(ProfessorSumarioDiario.Columns.Pk_ProfessorSumarioDiario, 0),
            dr.Try(Of Date)(ProfessorSumarioDiario.Columns.DataSumario).To_ddmmyyyy_ZeroPadded(),
            dr.Try(Of Date)(ProfessorSumarioDiario.Columns.DataGravacao).To_ddmmyyyy_ZeroPadded(),
            dr.Try(ProfessorSumarioDiario.Columns.Fk_Disciplina, 0),
            dr.Try(ProfessorSumarioDiario.Columns.Fk_Professor, 0),
            dr.Try(ProfessorSumarioDiario.Columns.Fk_Turma, 0),
            dr.Try(ProfessorSumarioDiario.Columns.Fk_OfertaTurno, 0),
            dr.Try(ProfessorSumarioDiario.Columns.SumarioAulasConjuntas),
            dr.Try(ProfessorSumarioDiario.Columns.DescricaoSumario)
          )
        )
      Next
      Return res

    End Function

    ''' <summary>
    ''' Finds the summary key for a class, discipline and shift offer on the day named by dataS, or
    ''' 0 when there is none. The stored date is compared by its DAY, MONTH and YEAR parts, so a
    ''' time of day kept in DataSumario does not stop a match.
    ''' </summary>
    Public Function GetPKSumarioByDisciplinaDataSumariosDiarios(ByVal idDisciplina As Integer, ByVal idTurma As Integer, dataS As String, ByVal IDOfertaTurno As Integer) As Integer

      Dim dataSumario As Date = CDateMinha(dataS)
      Dim query As String
      query = DB.Select(ProfessorSumarioDiario.Columns.Pk_ProfessorSumarioDiario).From(ProfessorSumarioDiario.Schema).BuildSqlStatement()
      query += " WHERE " &
        " DAY(" & ProfessorSumarioDiario.Columns.DataSumario & ") = @Day" &
        " AND " &
        " MONTH(" & ProfessorSumarioDiario.Columns.DataSumario & ") = @Month" &
        " AND " &
        " YEAR(" & ProfessorSumarioDiario.Columns.DataSumario & ") = @Year" &
        " AND " & ProfessorSumarioDiario.Columns.Fk_Turma & " = @idTurma" &
        " AND " & ProfessorSumarioDiario.Columns.Fk_Disciplina & " = @idDisciplina" &
        " AND " & ProfessorSumarioDiario.Columns.Fk_OfertaTurno & " = @IDOfertaTurno"

      Dim util As New GLOBAL_.UtilService
      Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("Day", dataSumario.Day), SQL.Parameter("Month", dataSumario.Month), SQL.Parameter("Year", dataSumario.Year), SQL.Parameter("idTurma", idTurma), SQL.Parameter("idDisciplina", idDisciplina), SQL.Parameter("IDOfertaTurno", IDOfertaTurno))

      ' With several matching rows only the first one returned is used; a null key also comes back
      ' as 0 through TryGetValue.
      If dt.Rows.Count = 0 Then Return 0 Else Return util.TryGetValue(Of Integer)(dt.Rows(0)(ProfessorSumarioDiario.Columns.Pk_ProfessorSumarioDiario), 0)

    End Function

    ''' <summary>
    ''' Same lookup as the overload above, but without the shift offer filter, so it matches a
    ''' summary of any shift of the class on that day.
    ''' </summary>
    Public Function GetPKSumarioByDisciplinaDataSumariosDiarios(ByVal idDisciplina As Integer, ByVal idTurma As Integer, dataS As String) As Integer

      Dim dataSumario As Date = CDateMinha(dataS)
      Dim query As String
      query = DB.Select(ProfessorSumarioDiario.Columns.Pk_ProfessorSumarioDiario).From(ProfessorSumarioDiario.Schema).BuildSqlStatement()
      query += " WHERE " &
        " DAY(" & ProfessorSumarioDiario.Columns.DataSumario & ") = @Day" &
        " AND " &
        " MONTH(" & ProfessorSumarioDiario.Columns.DataSumario & ") = @Month" &
        " AND " &
        " YEAR(" & ProfessorSumarioDiario.Columns.DataSumario & ") = @Year" &
        " AND " & ProfessorSumarioDiario.Columns.Fk_Turma & " = @idTurma" &
        " AND " & ProfessorSumarioDiario.Columns.Fk_Disciplina & " = @idDisciplina"

      Dim util As New GLOBAL_.UtilService
      Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("Day", dataSumario.Day), SQL.Parameter("Month", dataSumario.Month), SQL.Parameter("Year", dataSumario.Year), SQL.Parameter("idTurma", idTurma), SQL.Parameter("idDisciplina", idDisciplina))

      If dt.Rows.Count = 0 Then Return 0 Else Return Util.TryGetValue(Of Integer)(dt.Rows(0)(ProfessorSumarioDiario.Columns.Pk_ProfessorSumarioDiario), 0)

    End Function

    ''' <summary>
    ''' Builds one absence row per student enrolled with the professor in the given classes and
    ''' discipline, ready to be shown or edited for DiaFalta. Each tuple pairs a class id (Item1)
    ''' with a shift offer id (Item2). Only the class ids limit the query, unless the joint-lesson
    ''' branch below uses the shift ids too.
    ''' </summary>
    Function DaListaAlunosProfessor(ByVal IDProfessor As Integer, DicsIDsTurmaEIdsOfertaTurno As List(Of Tuple(Of Integer, Integer)), ByVal IDDisciplina As Integer, ByVal DiaFalta As Date, ByVal idsOfertaTurnoProfessor As List(Of Integer), ByVal aulasConjunta As Boolean, idOfertaTurno As Integer) As List(Of DTOFaltasAlunoAulaDiaria)

      Dim res As New List(Of DTOFaltasAlunoAulaDiaria)

      Dim Alsrv As New EnsinoBasico.FaltasService
      Dim utl As New GLOBAL_.UtilService

      Dim query As String

      ' The joins run from the professor's shift offer to its curricular offer, then to the
      ' enrolment lines on that shift, the class, the enrolment and the curriculum entry that
      ' carries the discipline.
      query = DB.Select(Matricula.Columns.NumeroOrdemTurma & " AS NumeroOrdem",
                      Matricula.Columns.Fk_Aluno & " AS IDAluno",
                      LinhaMatricula.Columns.Fk_SituacaoMatricula & " AS IDSituacao",
                      Matricula.Columns.Fk_SituacaoDaMatricula & " AS IDSituacaoDaMatricula",
                      Matricula.Columns.Pk_Matricula & " AS IDMatricula",
                      LinhaMatricula.Columns.Pk_LinhaMatricula & " AS IDLinhaMatricula",
                      OfertaProfessor.Columns.Fk_Professor,
                      Turma.Columns.Pk_Turma & " AS Pk_Turma",
                      Turma.Columns.AnoLectivo & " AS AnoLectivo",
                      MatrizCurricular.Columns.Fk_Disciplina,
                      OfertaTurno.Columns.Pk_OfertaTurno).From(OfertaProfessor.Schema).
                      InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                   InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                      InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                      InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement()

      query &= " WHERE " & OfertaProfessor.Columns.Fk_Professor & " = @IDProfessor"

      query &= " AND " & Turma.Columns.Pk_Turma & " IN " & utl.BuildIN(DicsIDsTurmaEIdsOfertaTurno.Select(Function(x) x.Item1))

      query &= " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @IDDisciplina"

      query &= " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5"

      ' For a normal lesson only the given shift offer counts. For a joint lesson with no pair
      ' mapped to offer 0, a shift offer is kept if it appears in the pairs or in
      ' idsOfertaTurnoProfessor.
      If idOfertaTurno <> 0 Then
        ' When idOfertaTurno is 0, or in a joint lesson where a pair maps to shift offer 0 or no
        ' pairs are given, no shift filter is added and every shift of the listed classes is kept.
        If aulasConjunta = False Then
          query &= " AND " & OfertaTurno.Columns.Pk_OfertaTurno & " = @idOfertaTurno"
        ElseIf Not DicsIDsTurmaEIdsOfertaTurno.Exists(Function(x) x.Item2 = 0) AndAlso DicsIDsTurmaEIdsOfertaTurno.Count <> 0 Then
          query &= " AND (" & OfertaTurno.Columns.Pk_OfertaTurno & " IN " & utl.BuildIN(DicsIDsTurmaEIdsOfertaTurno.Select(Function(x) x.Item2))
          query &= " OR " & OfertaTurno.Columns.Pk_OfertaTurno & " IN " & utl.BuildIN(idsOfertaTurnoProfessor) & ")"
        End If

      End If

      ' Grouping on every selected column returns each distinct combination of these values once.
      query &= " GROUP BY " & Matricula.Columns.NumeroOrdemTurma & ", "
      query &= Matricula.Columns.Fk_Aluno & ", "
      query &= Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_SituacaoMatricula & ", "
      query &= Matricula.Columns.Fk_SituacaoDaMatricula & ", "
      query &= Matricula.Columns.Pk_Matricula & ", "
      query &= LinhaMatricula.Columns.Pk_LinhaMatricula & ", "
      query &= OfertaProfessor.Columns.Fk_Professor & ", "
      query &= Turma.Columns.Pk_Turma & ", "
      query &= Turma.Columns.AnoLectivo & ", "
      query &= MatrizCurricular.Columns.Fk_Disciplina & ", "
      query &= OfertaTurno.Columns.Pk_OfertaTurno

      ' Ordering by student puts all rows of a student next to each other, which the loop below
      ' relies on to keep only the first.
      query &= " ORDER BY " & Matricula.Columns.Fk_Aluno

      Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("IDProfessor", IDProfessor), SQL.Parameter("IDDisciplina", IDDisciplina), SQL.Parameter("idOfertaTurno", idOfertaTurno))


      Dim lastIdAluno As Integer = 0

      ' Student details, situation names and that day's absences are loaded once for all students
      ' in the result, so the loop does dictionary lookups instead of one query per row. Both
      ' kinds of situation id go into one lookup, since the loop reads both from hashSituacoes.
      Dim HashAluno = DaIdentAlunos(dt.Distinct("IDAluno"))
      Dim idsSituacao = dt.Distinct("IDSituacao").Concat(dt.Distinct("IDSituacaoDaMatricula"))
      Dim hashSituacoes = HashSituacao(idsSituacao.ToList())

      Dim hashLinhasMatriculasFaltas = DaListaFaltasDia(dt.Distinct("IDMatricula").ToList(), DiaFalta, IDDisciplina)


      For Each dr As DataRow In dt.Rows

        ' Rows for the same student are adjacent, so a repeat is skipped; for example, students 7,
        ' 7, 9 give rows for 7 and 9 only. A student with rows in two classes or shifts therefore
        ' appears once, with the first row's data.
        If lastIdAluno = CInt(dr("IDAluno")) Then
          Continue For
        End If

        Dim aluno = HashAluno(dr("IDAluno"))
        Dim situacao = hashSituacoes(dr("IDSituacao"))
        Dim situacaoMatricula = hashSituacoes(dr("IDSituacaoDaMatricula"))
        Dim idade As Integer = 0

        ' Age is taken at the first of September of the class's AnoLectivo, built as a dd-mm-yyyy
        ' string for CDateMinha; without a valid birth date it stays 0.
        If IsDate(aluno.Nascimento) Then
          idade = utl.CalculaIdade(aluno.Nascimento.Date, CDateMinha("01-09-" & CInt(dr("AnoLectivo"))))
        End If

        ' DaListaFaltasDia seeds every enrolment id from this result, so this lookup finds an
        ' entry even when no absence exists. Index 0 is the absence record key and index 1 its
        ' absence type, both 0 when nothing was recorded.
        Dim infoFalta = hashLinhasMatriculasFaltas(dr("IDMatricula"))

        Dim idTipoFalta = infoFalta(1)
        Dim idFalta = infoFalta(0)

        res.Add(
          New DTOFaltasAlunoAulaDiaria(
              idFalta,
              dr("IDMatricula"),
              idTipoFalta,
              DiaFalta,
              IDDisciplina,
              dr("IDLinhaMatricula"),
              dr.Try("NumeroOrdem", 0),
              dr("IDAluno"),
              aluno.Nome,
              idade,
              situacao.Abreviatura,
              aluno.NumeroProcesso,
              dr("Pk_Turma"),
              dr("IDSituacaoDaMatricula"),
              situacaoMatricula.Abreviatura
            ))

        lastIdAluno = dr("IDAluno")
      Next

      Return res

    End Function
    ''' <summary>
    ''' Maps each enrolment id to a two-item list [absence record key, absence type] for that
    ''' discipline on dia. The lists are filled with zeros first, so each given enrolment has an
    ''' entry. When an enrolment has several absences that day, the last row read overwrites the
    ''' earlier ones.
    ''' </summary>
    Function DaListaFaltasDia(pksMatriculas As List(Of Integer), dia As Date, pkDisciplina As Integer) As Dictionary(Of Integer, List(Of Integer))

      Dim query As String

      query = DB.Select(MatriculaFaltaDiarium.Columns.Fk_TipoFalta & " AS Fk_TipoFalta",
                       LinhaMatricula.Columns.Fk_Matricula & " AS Fk_Matricula",
                       MatriculaFaltaDiarium.Columns.Pk_MatriculaFaltaDiaria & " AS Pk_MatriculaFalta").From(MatriculaFaltaDiarium.Schema).
                       InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltaDiarium.Fk_LinhaMatriculaColumn).
                       InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.FK_OfertaTurnoColumn).
                       InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                       InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement()
      query &= " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " IN " & BuildIN(pksMatriculas)
      query &= " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina"
      ' The date is compared for equality, so a record matches only when its stored DataFalta
      ' carries no time part.
      query &= " AND " & MatriculaFaltum.Columns.DataFalta & " = CONVERT(DATETIME, @dia, 105)"

      Dim util As New GLOBAL_.UtilService

      Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("pkDisciplina", pkDisciplina), SQL.Parameter("dia", dia.Date))
      Dim hashFaltas = New Dictionary(Of Integer, List(Of Integer))

      'populamos o hash
      For Each pk In pksMatriculas

        ' Each key gets its own list, since the loop below changes the lists in place.
        hashFaltas(pk) = {0, 0}.ToList()

      Next

      For Each dr As DataRow In dt.Rows

        Dim infoFalta = hashFaltas(dr.Try("Fk_Matricula", 0))
        infoFalta(0) = dr.Try("Pk_MatriculaFalta", 0)
        infoFalta(1) = util.TryGetValue(Of Integer)(dr("Fk_TipoFalta"), 0)
        hashFaltas(dr.Try("Fk_Matricula", 0)) = infoFalta

      Next

      Return hashFaltas

    End Function

    ''' <summary>
    ''' Returns the key of the absence recorded for one enrolment line on dia, or 0 when none
    ''' exists. GravaFaltaAluno uses it to choose between overwriting, adding and deleting.
    ''' </summary>
    Function daIdFaltaPeloDiaEPelaLinhaMatricula(idLinhaMatricula As Integer, dia As Date) As Integer

      Dim query As String

      query = DB.Select(MatriculaFaltaDiarium.Columns.Fk_TipoFalta & " AS Fk_TipoFalta",
                        MatriculaFaltaDiarium.Columns.Fk_LinhaMatricula & " AS Fk_LinhaMatricula",
                        MatriculaFaltaDiarium.Columns.Pk_MatriculaFaltaDiaria & " AS Pk_MatriculaFalta").From(MatriculaFaltaDiarium.Schema).BuildSqlStatement()

      query &= " WHERE " & MatriculaFaltaDiarium.Columns.Fk_LinhaMatricula & " = @idLinhaMatricula"
      query &= " AND " & MatriculaFaltum.Columns.DataFalta & " = CONVERT(DATETIME, @dia, 105)"

      Dim util As New GLOBAL_.UtilService

      Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("idLinhaMatricula", idLinhaMatricula), SQL.Parameter("dia", dia.Date))

      If dt.Rows.Count = 0 Then
        Return 0
      Else
        Dim dr As DataRow
        dr = dt.Rows(0)
        Return dr.Try("Pk_MatriculaFalta", 0)
      End If

    End Function


    ''' <summary>
    ''' Saves a batch of absence rows: a type of 0 means the absence is cleared, and any other type
    ''' is written for the row's enrolment line and date.
    ''' </summary>
    Sub GravaFaltaAluno(faltas As List(Of DTOFaltasAlunoAulaDiaria))

      Dim Msrv As New MatriculasService
      Dim mfDC As New MatriculaFaltaDiariumCollection
      Dim lstFaltasNull As New List(Of Integer)

      For Each fa In faltas

        Dim idMF = daIdFaltaPeloDiaEPelaLinhaMatricula(fa.ID_LinhaMatricula, fa.Data)

        ' Clearing an absence that was never stored needs no work; stored ones are collected here
        ' and deleted together after the loop.
        If fa.ID_TipoFalta = 0 Then

          If idMF = 0 Then Continue For
          lstFaltasNull.Add(idMF)

        Else
          ' Loading by the found key means a line and day that already have an absence get it
          ' overwritten instead of gaining a second record. With idMF 0 nothing is loaded, and
          ' Save adds a new one.
          Dim mf As New MatriculaFaltaDiarium(idMF)
          Dim idMatricula As Integer = Msrv.DaIDMatriculaAluno(fa.FK_Aluno, fa.FK_Turma)
          Dim idLMDisc As Integer = Msrv.DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(idMatricula, fa.ID_Disciplina)

          mf.Fk_TipoFalta = fa.ID_TipoFalta
          mf.DataFalta = fa.Data
          mf.Fk_LinhaMatricula = fa.ID_LinhaMatricula
          mf.Save()

        End If

      Next

      ' One DELETE removes all cleared absences after the saves have run.
      DB.Delete().From(MatriculaFaltaDiarium.Schema).Where(MatriculaFaltaDiarium.Columns.Pk_MatriculaFaltaDiaria).In(lstFaltasNull).Execute()

    End Sub

  End Class
End Namespace
