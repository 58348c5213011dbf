' Reads and prepares teacher data for the new-layout screens. It builds the joint-lesson
' discipline list for a teacher's shift offers, resolves teacher-offer keys, maps users to
' teachers, lists students in individual support, and reads or deletes individual-support
' summaries. Every read is a SubSonic query or plain SQL run straight against the database, and
' rows come back as DTOs, keys or flags. Deleting joint-lesson groups and saving absences are
' passed on to ProfessorService and FaltasServiceNovoLayout. No state is shared between the
' methods, so they can be called in any order.
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL

Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout

    ''' <summary>
    ''' Returns one header entry for the requested group, followed by one entry per distinct turma,
    ''' all built from the teacher's shift offers in lPKOfertaTurno. A grupo of 0 or less returns
    ''' rows from every joint-lesson group.
    ''' </summary>
    Public Function DaListaDisciplinasAulasConjuntasProfessor( _
             ByVal pkProfessor As Integer, _
  ByVal lPKOfertaTurno As List(Of Integer), _
             ByVal grupo As Integer _
             ) As List(Of DALDTOs.DTODisciplinasConjuntas)

        ' Stays empty and is returned as is when the query finds no rows.
        Dim lRes As New List(Of DALDTOs.DTODisciplinasConjuntas)

        ' The DISTINCT prefix sits on the first column string, so it applies to the whole select
        ' list. The same turma can still appear on several rows when other columns differ, such as
        ' the shift offer or the group.
        Dim query As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select("DISTINCT " + DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina + " Pk_Disciplina",
  DALENSINOBASICO.Disciplina.Columns.NomeExtenso + " NomeExtenso",
  DALENSINOBASICO.Disciplina.Columns.NomeReduzido,
  DALENSINOBASICO.OfertaTurno.Columns.Numero + " Numero",
  DALENSINOBASICO.GrupoAulasConjunta.Columns.Grupo + " Grupo",
  DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno + " Pk_OfertaTurno",
  DALENSINOBASICO.Turma.Columns.Pk_Turma + " Pk_Turma",
  DALENSINOBASICO.Turma.Columns.Designacao + " Designacao",
  DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " Fk_GrupoOpcaoDisciplinar",
  DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular + " Pk_MatrizCurricular",
  DALENSINOBASICO.MatrizCurricular.Columns.Ordem) _
  .From(DALENSINOBASICO.GrupoAulasConjunta.Schema) _
  .InnerJoin(DALENSINOBASICO.OfertaProfessor.Pk_OfertaProfessorColumn, DALENSINOBASICO.GrupoAulasConjunta.Fk_OfertaProfessorColumn) _
  .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn) _
  .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
  .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
  .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
  .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
   .Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_OfertaTurno).In(lPKOfertaTurno) _
.And(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
.And(DALENSINOBASICO.OfertaCurricular.Columns.CargaHorariaSemanal).IsNotEqualTo(0)

        ' Only a positive grupo adds the group filter; otherwise the result mixes all groups of
        ' these offers.
        If grupo > 0 Then query.And(DALENSINOBASICO.GrupoAulasConjunta.Columns.Grupo).IsEqualTo(grupo)

        ' Ordering by curriculum Ordem and then turma name decides which row is first. That first
        ' row supplies the header's discipline, and the same order sets the order of the per-turma
        ' entries.
        query.OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem) _
             .OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao)

        Dim dt = query.ExecuteDataSet().Tables(0)
        ' Returning here avoids reading Rows(0) from an empty table.
        If dt.Rows.Count = 0 Then Return lRes

        'primeira linha
        Dim r = dt.Rows(0)

        Dim pkDisc = CType(r("Pk_Disciplina"), Integer)
        Dim nome = CType(r("NomeExtenso"), String)
        Dim nomeReduzido = CType(r("NomeReduzido"), String)

        Dim numero = CType(r("Numero"), Integer)
        ' The header text is built from the grupo argument, not from the row. For example,
        ' "Matemática", shift number 2, grupo 3 gives "Matemática (T2) (G3)". A shift number of 1
        ' leaves out the "(T..)" part, and grupo 0 gives "(G0)".
        Dim designacao = nome & If(numero > 1, " (T" & numero & ")", "") & " (G" & grupo & ")"

        Dim pkMatrizCurricular = CType(r(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular), Integer)

        ' The header entry has turma 0, an empty turma name and True as its flag. The per-turma
        ' entries pass False in that position, which tells the two kinds apart.
        Dim dc As New DALDTOs.DTODisciplinasConjuntas(pkDisc, nome, grupo, numero, 0, "", True, CType(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar), Integer), pkMatrizCurricular, nomeReduzido)
        dc.AtribuiTexto(designacao)
        ' The header collects the turma and shift-offer pair of every row, so repeated turmas are
        ' added once per row. A missing value is added as 0.
        For Each row As DataRow In dt.Rows
            dc.Add(DataRows.Try(row, "Pk_Turma", 0), DataRows.Try(row, "Pk_OfertaTurno", 0))
        Next
        lRes.Add(dc)


        'linhas individuais das turmas
        Dim lPKsTurma As New List(Of Integer)
        ' lPKsTurma keeps the first row seen for each Pk_Turma. Later rows for the same turma,
        ' such as another shift offer, are skipped, and their pair is found only in the header.
        For Each r2 As DataRow In dt.Rows
            Dim pkTurma = CType(r2("Pk_Turma"), Integer)
            If lPKsTurma.Contains(pkTurma) Then
            Else
                lPKsTurma.Add(pkTurma)

                ' Unlike the header, each turma entry takes its group from its own row, so without
                ' a group filter each entry can carry a different group.
                Dim dc2 = New DALDTOs.DTODisciplinasConjuntas(CType(r2("Pk_Disciplina"), Integer), CType(r2("NomeExtenso"), String), CType(r2("Grupo"), Integer), CType(r2("Numero"), Integer), pkTurma, CType(r2("Designacao"), String), False, CType(r2("Fk_GrupoOpcaoDisciplinar"), Integer), CType(r2("Pk_MatrizCurricular"), Integer), DataRows.Try(r2, "NomeReduzido"))

                dc2.AtribuiTexto("Turma - " & DataRows.Try(r2, "Designacao"))
                dc2.Add(DataRows.Try(r2, "Pk_Turma", 0), DataRows.Try(r2, "Pk_OfertaTurno", 0))
                lRes.Add(dc2)
            End If
        Next

        Return lRes
    End Function

    ''' <summary>
    ''' Gives the OfertaProfessor key that links the teacher to the shift offer, or 0 when no such
    ''' row exists.
    ''' </summary>
    Public Function DaIDOfertaProfessor(ByVal IDProfessor As Integer, _
                                      ByVal IDOferaTurno As Integer) As Integer
        Dim reg = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Pk_OfertaProfessor) _
           .From(DALENSINOBASICO.OfertaProfessor.Schema) _
           .Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
           .And(DALENSINOBASICO.OfertaProfessor.Columns.Fk_OfertaTurno).IsEqualTo(IDOferaTurno) _
           .ExecuteSingle(Of DALENSINOBASICO.OfertaProfessor)()

        If reg Is Nothing Then Return 0
        Return reg.Pk_OfertaProfessor
    End Function

    ''' <summary>
    ''' Returns the active OfertaProfessor keys for the teacher, discipline and turma, one per shift
    ''' number and ordered by shift number.
    ''' </summary>
    Public Function DaIDsOfertaProfessor(pkProfessor As Integer, pkDisciplina As Integer, pkTurma As Integer) As IEnumerable(Of Integer)

        'eliminar duplicados
        ' USAR dicionário para eliminar duplicados
        ' tem que ter a mesma ordem de numeração das oferta turno 
        '  (1 a N)

        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Pk_OfertaProfessor + " PK", DALENSINOBASICO.OfertaTurno.Columns.Numero + " Turno") _
         .From(DALENSINOBASICO.OfertaProfessor.Schema) _
         .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn) _
         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
         .Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
         .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
         .And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
         .And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
         .OrderAsc(DALENSINOBASICO.OfertaProfessor.Columns.Pk_OfertaProfessor) _
         .ExecuteDataSet().Tables(0)

        ' The table is disposed when the block ends; the list it returns is built before that
        ' happens.
        Using dt

            Dim dic As New Dictionary(Of Integer, Integer)
            For Each r As DataRow In dt.Rows
                ' Rows come in ascending key order, so a later key for the same shift number
                ' overwrites an earlier one. For example, rows (PK 10, turno 1), (PK 12, turno 2),
                ' (PK 15, turno 1) give {1:15, 2:12}, and the method returns [15, 12].
                dic(DataRows.Try(r, "Turno", 0)) = DataRows.Try(r, "PK", 0)
            Next

            Return dic.OrderBy(Function(kv) kv.Key).Select(Function(kv) kv.Value).ToList()
        End Using

    End Function

    ''' <summary>
    ''' Deletes each joint-lesson group one by one, in list order, and passes user and ip to every
    ''' call.
    ''' </summary>
    Public Sub ApagaAulasConjuntas(pksGrupoAulasConjuntas As List(Of Integer), user As String, ip As String)

        Dim s = New ProfessorService
        For Each pk In pksGrupoAulasConjuntas
            s.ApagaGrupoAulaConjuntaESeparaSumarios(pk, user, ip)
        Next
    End Sub

    ''' <summary>
    ''' Reads the teacher key linked to the user from the identity database.
    ''' </summary>
    Public Function DaPKProfessorPeloPKUtilizador(ByVal IDUtilizador As Integer) As Integer
        Dim select1 As SubSonic.SqlQuery = DALIDENT.DB.Select(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor) _
          .From(DALIDENT.LigacaoUtilizadorProfessor.Schema) _
          .Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).IsEqualTo(IDUtilizador)
        Return select1.ExecuteScalar(Of Integer)()
    End Function

    Public Function VerificaLigacaoUtilizadorProfessor(ByVal IDUtilizador As Integer) As Boolean
        Dim select1 As SubSonic.SqlQuery = DALIDENT.DB.Select( _
          "COUNT(" + DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor + ")") _
          .From(DALIDENT.LigacaoUtilizadorProfessor.Schema) _
          .Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador).IsEqualTo(IDUtilizador)
        ' The COUNT result is converted to Boolean, so any linked row gives True and no row gives
        ' False.
        Return select1.ExecuteScalar(Of Boolean)()
    End Function

    Public Function DaPKProfessorPeloLogin(login As String) As Integer
        ' First finds the user key for the login with a parameterised query. It then loads the
        ' user-teacher link whose Fk_Utilizador matches that key.
        Dim user = Q(MilaLia.Core.Shared.BdItem.Ident, "select Pk_Utilizador from Utilizador where Login = @login", [Parameter]("login", login)).FirstCell(Of Integer)(0)
        Dim reg As New DALIDENT.LigacaoUtilizadorProfessor(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador, user)
        Return reg.Fk_Professor
    End Function

    Public Function DaPKUtilizadorPeloPKProfessor(ByVal IDProfessor As Integer) As Integer
        Dim reg As New DALIDENT.LigacaoUtilizadorProfessor(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor, IDProfessor)
        ' IsNew means no link row was found for this teacher, so the method returns 0.
        If reg.IsNew Then Return 0

        Return reg.Fk_Utilizador
    End Function

    ''' <summary>
    ''' Lists each student once who has a support record with this teacher, discipline, group and
    ''' school year. Only enrolments whose turma belongs to the same year are joined.
    ''' </summary>
    Public Function DaListaAlunosApoioIndividual(ByVal pkProfessor As Integer, ByVal pkDisciplina As Integer, ByVal grupo As String, ByVal anoLectivo As Integer) As List(Of BriteRix.DALDTOs.DTOAlunoEmApoio)
        Dim lRes As New List(Of BriteRix.DALDTOs.DTOAlunoEmApoio)

        'estou a utilizar um dicionário auxiliar para eliminar duplicados
        Dim dic As New Dictionary(Of Integer, BriteRix.DALDTOs.DTOAlunoEmApoio)
        ' Used for each new student to find the enrolment line for the support record's
        ' discipline.
        Dim msi = New MatriculaService
        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, _
                            DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio, DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno,
                DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio, DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina,
                        DALENSINOBASICO.FichaApoio.Columns.Fk_TipoApoio,
                DALENSINOBASICO.FichaApoio.Columns.Grupo, DALENSINOBASICO.FichaApoio.Columns.IniciadoEm, DALENSINOBASICO.FichaApoio.Columns.TerminadoEm, DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, DALENSINOBASICO.FichaApoio.Columns.AprovadoExecutivo) _
          .From(DALENSINOBASICO.FichaApoio.Schema) _
         .InnerJoin(DALENSINOBASICO.Matricula.Fk_AlunoColumn, DALENSINOBASICO.FichaApoio.Fk_AlunoColumn) _
          .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
          .Where(DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkProfessor) _
          .And(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
          .And(DALENSINOBASICO.FichaApoio.Columns.Grupo).IsEqualTo(grupo) _
          .And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
          .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
  .ExecuteDataSet.Tables(0)


        ' Loads identity data for every distinct student in one call before the loop, instead of
        ' one lookup per row.
        Dim dicAlunos = UtilService.DaIdentAlunos(dt.Distinct(DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno))


        For Each r As DataRow In dt.Rows
            Dim pkAluno = DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno, 0)

            Dim ia As DALIDENT.IdentAluno = dicAlunos(pkAluno)

            ' Only the first row for each student is used. Any further rows, such as a second
            ' matching enrolment or support record, are skipped.
            If dic.ContainsKey(DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno, 0)) Then Continue For
            ' Columns the query does not read, such as names and descriptions, are passed as "" or
            ' 0. IniciadoEm and TerminadoEm stay nullable when empty.
            dic(DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno, 0)) =
                New BriteRix.DALDTOs.DTOAlunoEmApoio(DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio, 0), ia.NumeroProcesso, DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Fk_Aluno, 0), ia.Nome, DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio, 0), DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina, 0), "", DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Grupo), DataRows.Try(Of Boolean)(r, DALENSINOBASICO.FichaApoio.Columns.AprovadoExecutivo, False), "", 0, "", DataRows.Try(r, DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0), msi.DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(DataRows.Try(r, DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0), DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina, 0), 0), DataRows.Try(Of DateTime?)(r, DALENSINOBASICO.FichaApoio.Columns.IniciadoEm), DataRows.Try(r, DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0), DataRows.Try(r, DALENSINOBASICO.FichaApoio.Columns.Fk_TipoApoio, 0), DataRows.Try(Of DateTime?)(r, DALENSINOBASICO.FichaApoio.Columns.TerminadoEm))
        Next

        Return dic.Values.ToList
    End Function

    ''' <summary>
    ''' Sets the given start and end times on every absence in the list, then saves the list through
    ''' FaltasServiceNovoLayout.
    ''' </summary>
    Public Sub GravaFaltaAluno(ByVal faltas As List(Of DALDTOs.DTOFaltasAlunoAula), _
                               user As String, _
                               horainicio As String, _
                               horatermo As String, _
                               ip As String, _
                               VeSeAlunoJaTemSumario As Boolean)

        Dim srv = New FaltasServiceNovoLayout

        ' Every absence gets the same horainicio and horatermo, set on the given items before saving.
        For Each f In faltas
            f.HoraInicio = horainicio
            f.HoraTermo = horatermo
        Next

        srv.GravaFaltaAluno(faltas, user, ip, VeSeAlunoJaTemSumario)

    End Sub

#Region "Sumários de ApoioIndividual"

    ''' <summary>
    ''' Returns the highest summary number for the teacher, discipline and group, or 0 when there is
    ''' none. For example, summaries numbered 1, 2 and 5 give 5.
    ''' </summary>
    Private Function DaNumeroMaiorSumarioApoioIndividual(ByVal IDProfessor As Integer, _
                                     ByVal IDDisciplina As Integer, _
                                     ByVal Grupo As String) As Integer
        Dim result As DataSet

        Dim sel As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select( _
          "MAX (" + DALENSINOBASICO.SumarioApoioIndividual.Columns.NumeroSumario + ")") _
          .From(DALENSINOBASICO.SumarioApoioIndividual.Schema) _
          .Where(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
          .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
          .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo).IsEqualTo(Grupo)

        result = sel.ExecuteDataSet()
        ' MAX always returns one row. With no matching summaries its value is DBNull, which
        ' IsNumeric rejects, so the method returns 0.
        Dim num As Object = result.Tables(0).Rows(0).Item(0)
        If Not IsNumeric(num) Then Return 0

        Return CInt(num)
    End Function

    Public Sub ApagaSumarioApoioIndividual(ByVal IDSumarioApoio As Integer, user As String, ip As String)
        Dim l = New LogService(user, ip)
        ' The record is loaded by its key and logged under a fixed identifier before it is
        ' deleted. Swapping these two steps would leave nothing to load for the log.
        l.SetLog(Of DALENSINOBASICO.SumarioApoioIndividual)("2A5BFA52-94B6-4D85-BCC7-BB5E9B05A88B", New DALENSINOBASICO.SumarioApoioIndividual(IDSumarioApoio))
        SubSonic.ActiveRecord(Of DALENSINOBASICO.SumarioApoioIndividual).Delete(IDSumarioApoio)
    End Sub

    Public Function VerificaTemSumarios(ByVal IDProfessor As Integer, _
                                        ByVal IDDisciplina As Integer, _
                                        ByVal Grupo As String, _
                                        ByVal dataInicio As Date, _
                                        ByVal dataFim As Date) As Boolean
        Dim result As DataSet

        ' The date part of each bound is passed to BETWEEN, so both the start day and the end day
        ' are included.
        Dim sel As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select() _
          .From(DALENSINOBASICO.SumarioApoioIndividual.Schema) _
          .Where(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
          .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
          .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo).IsEqualTo(Grupo) _
          .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(dataInicio.Date, dataFim.Date)

        result = sel.ExecuteDataSet()
        ' One matching summary is enough to return True.
        Return result.Tables(0).Rows.Count > 0
    End Function


#End Region

End Class
End Namespace
