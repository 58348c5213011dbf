' Reads and writes enrolment situations, class numbering and per-discipline enrolment lines,
' through the SubSonic query builder and raw SQL on the Basico connection. Enrolment lines reach a
' class and a discipline by joining LinhaMatricula to OfertaTurno, OfertaCurricular (Fk_Turma) and
' MatrizCurricular (Fk_Disciplina). The FCT and RMC pairs work together: the list readers say
' which class students hold a line for discipline 502 or 12, and the save methods take that list
' back to add or delete lines. In those lists a Pk_LinhaMatricula of 0 marks a student with no
' line. Numbering in a class other than the enrolment's own is kept in MatriculaSecundarioExtra
' rows instead of on Matricula.
Imports System.Linq
Imports InovarDal
Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoSecundario
Partial Public Class MatriculasService

  ''' <summary>
  ''' Returns one DTO per enrolment line of the given enrolment, with the discipline's full name
  ''' from the join down to Disciplina. An enrolment with no lines yields an empty list.
  ''' </summary>
  Public Function DaListaDisciplinascomSituacoes(ByVal idMatricula As Integer) As List(Of DALDTOs.DTOSituacoesMatricula)
    Dim util As New GLOBAL_.UtilService
    Dim situacoes As New List(Of DALDTOs.DTOSituacoesMatricula)
    Dim lista As DataTable = DALENSINOBASICO.DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula, _
                                                     Disciplina.Columns.NomeExtenso, _
                                                     LinhaMatricula.Columns.Fk_SituacaoMatricula, _
                                                     LinhaMatricula.Columns.DataSituacao) _
                    .From(LinhaMatricula.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                    .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                    .ExecuteDataSet.Tables(0)

    For Each row As DataRow In lista.Rows
      ' Null or unreadable values fall back to defaults: line id 0, empty name, situation 5 and
      ' the marker date 1900-01-01.
      Dim pklm As Integer = util.TryGetValue(Of Integer)(row(LinhaMatricula.Columns.Pk_LinhaMatricula), 0)
      Dim nome As String = util.TryGetValue(Of String)(row(Disciplina.Columns.NomeExtenso), "")
      Dim idsitu As Integer = util.TryGetValue(Of Integer)(row(LinhaMatricula.Columns.Fk_SituacaoMatricula), 5)
      Dim datasitu As Date = util.TryGetValue(Of Date)(row(LinhaMatricula.Columns.DataSituacao), New Date(1900, 1, 1))
      Dim datastr As String = datasitu.To_ddmmyyyy_ZeroPadded()
      ' A null date becomes 1900-01-01 above and is then shown as an empty string, so a stored
      ' date of exactly that day also shows as empty.
      If datasitu = New Date(1900, 1, 1) Then datastr = ""
      situacoes.Add(New DTOSituacoesMatricula(pklm, nome, idsitu, datastr))
    Next

    Return situacoes
  End Function

  ''' <summary>
  ''' The SituacaoMatricula constructor loads the record by primary key, and its description is
  ''' returned as is.
  ''' </summary>
  Public Function DaTextoSituacaoMatricula(ByVal idSituacao As Integer) As String
    Dim sitm As New DALMISI.SituacaoMatricula(idSituacao)
    Return sitm.Descricao
  End Function

  Public Function DaListaSituacoesMatricula(Optional ByVal nomeextenso As Boolean = False) As DataTable
    'Modificador de Acesso: Public
    'Assinatura: DaListaSituacoesMatricula() As DataTable
    'Retorno: DataTable
    'Descrição: Retorna a lista de Situações de Matrícula que ainda podem ser usadas em Galmelio 3.0
    '************************************************************************************************************************************************

    Dim lista As List(Of Integer) = {3, 5, 6, 10}.ToList
    ' Situations 3, 5, 6 and 10 are filtered out with NOT IN. In both modes the text column gets
    ' the alias Abreviatura, so callers bind one column name whether nomeextenso picks Descricao
    ' or Abreviatura.
    Return GalmelioDal.DALMISI.DB.Select(GalmelioDal.DALMISI.SituacaoMatricula.Columns.Pk_SituacaoMatricula, If(nomeextenso, GalmelioDal.DALMISI.SituacaoMatricula.Columns.Descricao, GalmelioDal.DALMISI.SituacaoMatricula.Columns.Abreviatura) & " Abreviatura").From(GalmelioDal.DALMISI.SituacaoMatricula.Schema).Where(GalmelioDal.DALMISI.SituacaoMatricula.Columns.Pk_SituacaoMatricula).NotIn(lista).ExecuteDataSet.Tables(0)
  End Function

  ''' <summary>
  ''' The situation is always overwritten. The date is stored only when IsDate accepts the string;
  ''' any other text, empty included, clears DataSituacao rather than keeping the old date.
  ''' </summary>
  Public Sub GuardaSituacaoLinhaMatricula(ByVal idSituacao As Integer, ByVal idLinhaMatricula As Integer, ByVal data As String)
    Dim linha As New GalmelioDal.DALENSINOBASICO.LinhaMatricula(idLinhaMatricula)
    linha.Fk_SituacaoMatricula = idSituacao
    If IsDate(data) Then
      linha.DataSituacao = data
    Else
      linha.DataSituacaoHasValue = False
    End If
    linha.Save()
  End Sub

  Public Sub GravaDataMatricula(ByVal idMatricula As Integer, ByVal data As String, Optional ByVal idSituacao As Integer = Nothing, Optional ByVal dataSituacao As String = "")
    Dim mtr As New GalmelioDal.DALENSINOBASICO.Matricula(idMatricula)
    mtr.DataMatricula = data
    ' idSituacao is an Integer, so Nothing here means 0: when it is omitted or 0, the enrolment
    ' keeps its current situation.
    If idSituacao <> Nothing Then
      mtr.Fk_SituacaoDaMatricula = idSituacao
    End If
    ' The situation date is cleared first and set again only when dataSituacao is non-empty and
    ' idSituacao is not 1. For example, idSituacao 1 with "01/09/2020" still saves no date, while
    ' an omitted idSituacao (0) with that date saves it.
    mtr.DataSituacaoDaMatriculaHasValue = False
    If dataSituacao <> "" And idSituacao <> 1 Then
      mtr.DataSituacaoDaMatricula = dataSituacao
    End If
    mtr.Save()
  End Sub


  ''' <summary>
  ''' When idTurma is the enrolment's own class, the number goes on Matricula.NumeroOrdemTurma. For
  ''' any other class it is stored in the MatriculaSecundarioExtra row for that enrolment and class,
  ''' which is created if absent and updated otherwise.
  ''' </summary>
  Public Sub GravaNumeracaoMatricula(ByVal idMatricula As Integer, ByVal numeracao As Integer, ByVal idTurma As Integer)
    Dim matricula As New GalmelioDal.DALENSINOBASICO.Matricula(idMatricula)
    If matricula.Fk_Turma = idTurma Then
      matricula.NumeroOrdemTurma = numeracao
      matricula.Save()
    Else
      Dim extra As GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra = DALENSINOBASICO.DB.Select() _
        .From(MatriculaSecundarioExtra.Schema) _
        .Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(idTurma) _
        .And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(matricula.Pk_Matricula) _
        .ExecuteSingle(Of GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra)()

      If extra Is Nothing Then
        Dim novo As New GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra
        novo.Fk_Turma = idTurma
        novo.Numeracao = numeracao
        novo.Fk_Matricula = matricula.Pk_Matricula
        novo.Save()
      Else
        ' The found row is loaded again by its primary key, and only Numeracao is changed before
        ' saving.
        Dim ext As New GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra(extra.Pk_MatriculaSecundarioExtra)
        ext.Numeracao = numeracao
        ext.Save()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Lists every student of the class, marking whether each holds an enrolment line for discipline
  ''' 502 on an offer of that class. Students without one get line id 0 and False, which is the
  ''' shape GravaAlunosFCT expects back.
  ''' </summary>
  Public Function DaListaAlunosComLigacaoFCT(ByVal idTurma As Integer) As List(Of DALDTOs.DTOLinhaMatriculaRMC)
    Dim util As New GLOBAL_.UtilService
    Dim lstAlunos As List(Of DALDTOs.DTOAlunosTurma) = (New EnsinoBasico.TurmaService).DaListaAlunosTurma(idTurma)

    ' The distinct FK_Aluno values of the class list feed the IN clause built by BuildIN; the
    ' class id goes in separately as the @idTurma parameter.
    Dim strIdsAlunos As IEnumerable(Of Integer) = lstAlunos.Distinct(Of Integer)("FK_Aluno")

    Dim select_ As String = "SELECT FK_Aluno, PK_LinhaMatricula "
    select_ += "FROM M_Matricula "
    select_ += "JOIN M_LinhaMatricula ON PK_Matricula = FK_Matricula "
    select_ += "JOIN M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno "
    select_ += "JOIN M_OfertaCurricular oc on FK_OfertaCurricular = PK_OfertaCurricular "
    select_ += "JOIN C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular "
    ' The oc alias is needed because the last condition names OfertaCurricular's Fk_Turma
    ' explicitly.
    select_ += "WHERE FK_Aluno IN " & GLOBAL_.UtilService.BuildIN(strIdsAlunos, "") & " AND FK_Disciplina = 502 "
    select_ += " AND oc.Fk_Turma = @idTurma"

    Dim lstLinhas As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, select_, MilaLia.Core.SQL.Parameter(Of Integer)("idTurma", idTurma))

    Dim lista As New List(Of DTOLinhaMatriculaRMC)

    For Each a As DTOAlunosTurma In lstAlunos
      ' Rows are matched in memory per student. If a student has several lines for the discipline,
      ' only the first row's PK_LinhaMatricula (column 1) is used.
      Dim row As List(Of DataRow) = lstLinhas.Select("Fk_Aluno = " & a.FK_Aluno).ToList
      If row.Count = 0 Then
        lista.Add(New DTOLinhaMatriculaRMC(a.FK_Aluno, a.NomeAluno, 0, False, a.FK_Matricula))
      Else
        Dim drw As DataRow = row(0)
        lista.Add(New DTOLinhaMatriculaRMC(a.FK_Aluno, a.NomeAluno, drw(1), True, a.FK_Matricula))
      End If

    Next

    Return lista
  End Function

  ''' <summary>
  ''' Same steps as DaListaAlunosComLigacaoFCT but for discipline 12; its result is the list
  ''' GravaAlunosRMC takes back.
  ''' </summary>
  Public Function DaListaAlunosComLigacaoRMC(ByVal idTurma As Integer) As List(Of DALDTOs.DTOLinhaMatriculaRMC)
    Dim util As New GLOBAL_.UtilService
    Dim lstAlunos As List(Of DALDTOs.DTOAlunosTurma) = (New EnsinoBasico.TurmaService).DaListaAlunosTurma(idTurma)

    Dim strIdsAlunos As IEnumerable(Of Integer) = lstAlunos.Distinct(Of Integer)("FK_Aluno")

    Dim select_ As String = "SELECT FK_Aluno, PK_LinhaMatricula "
    select_ += "FROM M_Matricula "
    select_ += "JOIN M_LinhaMatricula ON PK_Matricula = FK_Matricula "
    select_ += "JOIN M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno "
    select_ += "JOIN M_OfertaCurricular oc on FK_OfertaCurricular = PK_OfertaCurricular "
    select_ += "JOIN C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular "
    select_ += "WHERE FK_Aluno IN " & GLOBAL_.UtilService.BuildIN(strIdsAlunos, "") & " AND FK_Disciplina = 12 "
    select_ += " AND oc.Fk_Turma = @idTurma"

    Dim lstLinhas As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, select_, MilaLia.Core.SQL.Parameter(Of Integer)("idTurma", idTurma))

    Dim lista As New List(Of DTOLinhaMatriculaRMC)

    For Each a As DTOAlunosTurma In lstAlunos
      Dim row As List(Of DataRow) = lstLinhas.Select("Fk_Aluno = " & a.FK_Aluno).ToList
      If row.Count = 0 Then
        lista.Add(New DTOLinhaMatriculaRMC(a.FK_Aluno, a.NomeAluno, 0, False, a.FK_Matricula))
      Else
        Dim drw As DataRow = row(0)
        lista.Add(New DTOLinhaMatriculaRMC(a.FK_Aluno, a.NomeAluno, drw(1), True, a.FK_Matricula))
      End If

    Next

    Return lista
  End Function

  ''' <summary>
  ''' Applies the edited list. A ticked student with line id 0 gets a new line in situation 1 on the
  ''' class's offer for discipline 12. An unticked student with a line has it deleted. Ticked
  ''' students with a line and unticked ones without are left unchanged, so calling this twice with
  ''' the same list adds nothing.
  ''' </summary>
  Public Sub GravaAlunosRMC(ByVal idTurma As Integer, ByVal lista As List(Of DTOLinhaMatriculaRMC))
    Dim util As New GLOBAL_.UtilService
    Dim idOT As Integer = 0

    Dim ot As String = "select pk_ofertaturno "
    ot += "from M_OfertaCurricular "
    ot += "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular "
    ot += "join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular "
    ot += "where FK_Turma = @idTurma And fk_disciplina = 12 "

    Dim dt As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, ot, MilaLia.Core.SQL.Parameter(Of Integer)("idTurma", idTurma))

    ' Only the first matching OfertaTurno is used. If the class has no offer for the discipline,
    ' idOT stays 0 and any new line gets Fk_OfertaTurno 0.
    If dt.Rows.Count > 0 Then idOT = dt.Rows(0)(0)

    For Each a In lista
      If a.TemRMC Then
        If a.Pk_LinhaMatricula = 0 Then
          Dim l As New DALENSINOBASICO.LinhaMatricula
          l.Fk_Matricula = a.Fk_Matricula
          l.Fk_OfertaTurno = idOT
          l.Fk_SituacaoMatricula = 1
          l.TransitaAno = False
          l.Save()
        End If
      Else
        If a.Pk_LinhaMatricula <> 0 Then
          ' Deletes the row by primary key through SubSonic's ActiveRecord helper, with no further
          ' check of which discipline the line belongs to.
          SubSonic.ActiveRecord(Of DALENSINOBASICO.LinhaMatricula).Delete(a.Pk_LinhaMatricula)
        End If
      End If
    Next
  End Sub
  ''' <summary>
  ''' Same flow as GravaAlunosRMC, using the class's offer for discipline 502, and pairs with
  ''' DaListaAlunosComLigacaoFCT.
  ''' </summary>
  Public Sub GravaAlunosFCT(ByVal idTurma As Integer, ByVal lista As List(Of DTOLinhaMatriculaRMC))
    Dim util As New GLOBAL_.UtilService
    Dim idOT As Integer = 0

    Dim ot As String = "select pk_ofertaturno "
    ot += "from M_OfertaCurricular "
    ot += "join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular "
    ot += "join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular "
    ot += "where FK_Turma = @idTurma And fk_disciplina = 502 "

    Dim dt As DataTable = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, ot, MilaLia.Core.SQL.Parameter(Of Integer)("idTurma", idTurma))

    If dt.Rows.Count > 0 Then idOT = dt.Rows(0)(0)

    For Each a In lista
      If a.TemRMC Then
        If a.Pk_LinhaMatricula = 0 Then
          Dim l As New DALENSINOBASICO.LinhaMatricula
          l.Fk_Matricula = a.Fk_Matricula
          l.Fk_OfertaTurno = idOT
          l.Fk_SituacaoMatricula = 1
          l.TransitaAno = False
          l.Save()
        End If
      Else
        If a.Pk_LinhaMatricula <> 0 Then
          SubSonic.ActiveRecord(Of DALENSINOBASICO.LinhaMatricula).Delete(a.Pk_LinhaMatricula)
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' True when the class has at least one OfertaTurno whose curricular matrix entry points at
  ''' discipline 12; the row count is all that is checked.
  ''' </summary>
  Public Function VerificaSeTurmaTemMoral(ByVal idTurma As Integer) As Boolean
    Dim util As New GLOBAL_.UtilService

    Dim dt As DataTable = DALENSINOBASICO.DB _
      .Select(OfertaTurno.Columns.Pk_OfertaTurno) _
      .From(OfertaCurricular.Schema) _
      .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
      .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
      .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
      .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(12) _
      .ExecuteDataSet.Tables(0)

    If dt.Rows.Count > 0 Then Return True

    Return False
  End Function

  ''' <summary>
  ''' True when the class has at least one OfertaTurno whose curricular matrix entry points at
  ''' discipline 502, by the same join as VerificaSeTurmaTemMoral.
  ''' </summary>
  Public Function VerificaSeTurmaTemFCT(ByVal idTurma As Integer) As Boolean
    Dim util As New GLOBAL_.UtilService

    Dim dt As DataTable = DALENSINOBASICO.DB _
      .Select(OfertaTurno.Columns.Pk_OfertaTurno) _
      .From(OfertaCurricular.Schema) _
      .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
      .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
      .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
      .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(502) _
      .ExecuteDataSet.Tables(0)

    If dt.Rows.Count > 0 Then Return True

    Return False
  End Function

  ''' <summary>
  ''' For each student whose enrolment belongs to a class other than fkTurma, NumeroOrdemTurma is
  ''' replaced by the number kept in MatriculaSecundarioExtra for fkTurma. Students of their own
  ''' class keep the value they came with. The list is changed in place and also returned, and one
  ''' Matricula is loaded per student.
  ''' </summary>
  Public Function AcertaNumeracaoDaTurma(ByVal lista As List(Of DALDTOs.DTOAlunosTurma), ByVal fkTurma As Integer) As List(Of DALDTOs.DTOAlunosTurma)
    For Each m As DALDTOs.DTOAlunosTurma In lista
      Dim mtr As New GalmelioDal.DALENSINOBASICO.Matricula(m.FK_Matricula)
      If mtr.Fk_Turma <> fkTurma Then
        Dim extra As GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra = DALENSINOBASICO.DB.Select() _
          .From(MatriculaSecundarioExtra.Schema) _
          .Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(m.FK_Matricula) _
          .And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(fkTurma) _
          .ExecuteSingle(Of GalmelioDal.DALENSINOBASICO.MatriculaSecundarioExtra)()
        ' Reset first, so a student with no extra row for this class shows 0 rather than the
        ' number from their own class.
        m.NumeroOrdemTurma = 0
        If Not extra Is Nothing Then m.NumeroOrdemTurma = extra.Numeracao
      End If
    Next
    Return lista
  End Function

  Public Function DaMatriculaAlunoPelaTurma(ByVal fkAluno As Integer, ByVal fkTurma As Integer) As GalmelioDal.DALENSINOBASICO.Matricula
    Dim linhas As DataTable
    ' The builder supplies only the SELECT and joins; the WHERE is appended as text. This finds an
    ' enrolment of the student that has at least one line on an offer of the class.
    Dim sql As String = DALENSINOBASICO.DB.Select().From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
      InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
      InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement
    sql += " WHERE " & Matricula.Columns.Fk_Aluno & " = " & fkAluno
    ' The table prefix is needed because both Matricula and OfertaCurricular have a Fk_Turma
    ' column.
    sql += " AND " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " = @fkTurma"
    linhas = MilaLia.Core.SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql, MilaLia.Core.SQL.Parameter(Of Integer)("fkTurma", fkTurma))

    If linhas.Rows.Count = 0 Then Return Nothing
    ' Only the first row is used; its column 0 is taken as the Matricula key and the record is
    ' loaded from it.
    Return New Matricula(linhas.Rows(0)(0))
  End Function

  ''' <summary>
  ''' For each listed discipline that has an offer in the class, adds a line on the first such
  ''' OfertaTurno, in situation 8 with no date. Disciplines without an offer are skipped. The
  ''' student must have an enrolment in the class, since a Nothing result from the lookup makes the
  ''' Pk_Matricula access throw.
  ''' </summary>
  Public Sub AdicionarDisciplinasDeMelhoriaAMatricula(ByVal fkAluno As Integer, ByVal fkTurma As Integer, ByVal listaDisciplinas As List(Of DTODisciplinasTurmaSecundario))
    Dim fkMtr As Integer = DaMatriculaAlunoPelaTurma(fkAluno, fkTurma).Pk_Matricula
    For Each dSec As DTODisciplinasTurmaSecundario In listaDisciplinas
      Dim dt As DataTable = DALENSINOBASICO.DB _
        .Select(OfertaTurno.Columns.Pk_OfertaTurno) _
        .From(MatrizCurricular.Schema) _
        .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
        .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
        .Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(dSec.PK_Disciplina) _
        .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(fkTurma) _
        .ExecuteDataSet.Tables(0)

      If dt.Rows.Count = 0 Then Continue For

      Dim idOT As Integer = dt.Rows(0)(0)
      Dim lm As New DALENSINOBASICO.LinhaMatricula
      lm.Fk_Matricula = fkMtr
      lm.Fk_OfertaTurno = idOT
      lm.Fk_SituacaoMatricula = 8
      lm.DataSituacaoHasValue = False
      lm.TransitaAno = False
      lm.Save()

    Next
  End Sub

  ''' <summary>
  ''' Same steps as AdicionarDisciplinasDeMelhoriaAMatricula, except that new lines start in
  ''' situation 1 and each one also gets a LinhaCompCurricular row tying it to the class.
  ''' </summary>
  Public Sub AdicionarDisciplinasDeComplementoCurricular(ByVal fkAluno As Integer, ByVal fkTurma As Integer, ByVal listaDisciplinas As List(Of DTODisciplinasTurmaSecundario))
    Dim fkMtr As Integer = DaMatriculaAlunoPelaTurma(fkAluno, fkTurma).Pk_Matricula
    For Each dSec As DTODisciplinasTurmaSecundario In listaDisciplinas
      Dim dt As DataTable = DALENSINOBASICO.DB _
        .Select(OfertaTurno.Columns.Pk_OfertaTurno) _
        .From(MatrizCurricular.Schema) _
        .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
        .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
        .Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(dSec.PK_Disciplina) _
        .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(fkTurma) _
        .ExecuteDataSet.Tables(0)

      If dt.Rows.Count = 0 Then Continue For

      Dim idOT As Integer = dt.Rows(0)(0)
      Dim lm As New DALENSINOBASICO.LinhaMatricula
      lm.Fk_Matricula = fkMtr
      lm.Fk_OfertaTurno = idOT
      lm.Fk_SituacaoMatricula = 1
      lm.DataSituacaoHasValue = False
      lm.TransitaAno = False
      lm.Save()

      ' Runs after lm.Save(), so lm.Pk_LinhaMatricula already holds the new line's key when it is
      ' linked here.
      Dim lcc As New LinhaCompCurricular
      lcc.Fk_Turma = fkTurma
      lcc.Fk_LinhaMatricula = lm.Pk_LinhaMatricula
      lcc.Save()
    Next
  End Sub


End Class

End Namespace
