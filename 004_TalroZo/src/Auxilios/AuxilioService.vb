' Maintenance routines that repair school data with direct SQL or SubSonic queries. They move
' summaries between class shifts, delete enrolment lines that have no enrolment, and re-save
' planned and given lessons per class, discipline and period. They also blank zero grades, and
' detach deleted or duplicate records by negating their foreign keys. The Verifica functions run
' the same joins as their matching Remove or Corrige routines, so calling a check after its
' correction shows whether anything is left. Several queries are fixed to one school year.
Imports System.Data.SqlClient
Imports InovarDal.SubSonicHelper
Imports System.ServiceModel
Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports i9.relatorios.consulta
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace Auxilios
Partial Public Class AuxilioService

#Region "NOVO LAYOUT"
    ''' <summary>
    ''' Shared by all instances, so calls to MudaSumariosDeDisciplina within this process run one at
    ''' a time.
    ''' </summary>
    Private Shared _semaforo As New Object
    ''' <summary>
    ''' Moves every summary of the old class shift to the new shift and sets its subject to
    ''' idDisciplina, whatever subject it had before. Each row is stamped 'GALMELIO+AZ' with the
    ''' server time. If no summary uses idOfertaTurnoAntigo, nothing changes.
    ''' </summary>
    Public Sub MudaSumariosDeDisciplina(ByVal idOfertaTurnoAntigo As Integer, ByVal idOfertaTurnoNovo As Integer, ByVal idDisciplina As Integer)
        Dim ug As New TalroZo.GLOBAL_.UtilService

        SyncLock _semaforo
            ' A single UPDATE changes both subject and shift, and rows are matched only by the old
            ' shift, not by the subject they had before.
            SQL.x(ConnString.SubsonicProviderHelpers.Basico,
                  "UPDATE " & DALENSINOBASICO.Tables.ProfessorSumario &
                  " SET " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " = @idDisciplina, " &
                  DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno & " = @idOfertaTurnoNovo, " &
                  DALENSINOBASICO.ProfessorSumario.Columns.ModifiedBy & " = 'GALMELIO+AZ', " &
                  DALENSINOBASICO.ProfessorSumario.Columns.ModifiedOn & " = GETDATE() " &
                  "WHERE " & DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno & " = @idOfertaTurnoAntigo",
                  SQL.Parameter("idDisciplina", idDisciplina),
                  {
                      SQL.Parameter("idOfertaTurnoNovo", idOfertaTurnoNovo),
                      SQL.Parameter("idOfertaTurnoAntigo", idOfertaTurnoAntigo)
                  })
        End SyncLock

    End Sub

    ''' <summary>
    ''' Finds enrolment lines whose enrolment row no longer exists (a left join that gives a null
    ''' key), logs them and then deletes them.
    ''' </summary>
    Public Sub ApagaLMsSemMatricula()
        Dim dt As DataTable = DB.Select(DALENSINOBASICO.Tables.LinhaMatricula & ".*").From(DALENSINOBASICO.LinhaMatricula.Schema) _
                               .LeftOuterJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                               .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsNull() _
                               .ExecuteDataSet.Tables(0)
        ' With no orphan lines there is nothing to log or delete, so no log entry is written.
        If dt.Rows.Count = 0 Then Exit Sub
        Using dt
            ' The named, serialized rows keep in the log a copy of what the DELETE below removes.
            dt.TableName = "LinhaMatriculaSemMatricula"
            Dim log As New EnsinoBasico.LogService("Auxilios", "")
            log.SetLog("f9df8438-22e9-4d65-85e1-08e3209da81c", dt.Serialize, Nothing, "")
        End Using

        Dim ug As New TalroZo.GLOBAL_.UtilService

        ' The DELETE repeats the left-join condition instead of using the rows read above, so
        ' lines orphaned between the read and the delete are also removed but are not in the log.
        SQL.x(ConnString.SubsonicProviderHelpers.Basico,
              "DELETE M_LinhaMatricula FROM M_LinhaMatricula " &
              "LEFT JOIN M_Matricula ON FK_Matricula = PK_Matricula " &
              "WHERE PK_Matricula IS NULL",
              SQL.EmptyParam
              )
    End Sub

    ''' <summary>
    ''' Re-saves planned and given lessons for every class, every discipline with active teacher
    ''' shifts and every period; for example, 2 classes with 3 such disciplines each and periods {1,
    ''' 2, 3} make 18 read/write pairs.
    ''' </summary>
    Public Sub CopyPDAs(anoLetivo As Integer, lTurmas As IEnumerable(Of Integer), lPeriodos As IEnumerable(Of Integer), user As String, ip As String)
        Dim ServPDAs As New EnsinoBasico.PDAsService
        Dim servLMPer As New EnsinoBasico.TurmaServiceNovoLayout
        Dim servTurmas As New EnsinoBasico.TurmaService

        For Each idTurma In lTurmas
            For Each orD As DataRow In servTurmas.DaListaDisciplinasTurmaComTurnosProfActivos(idTurma).Rows

                ' Missing or null columns become 0 and are passed on as 0; such rows are not
                ' skipped.
                Dim idDisciplina As Integer = DataRows.Try(Of Integer)(orD, "IDDisciplina", 0)
                Dim OfertaTurno As Integer = DataRows.Try(Of Integer)(orD, "IDOfertaTurno", 0)
                Dim idGod As Integer = DataRows.Try(Of Integer)(orD, "Fk_GrupoOpcaoDisciplinar", 0)

                For Each p In lPeriodos
                    ' Only the row's own shift is passed, so each call covers one discipline
                    ' shift.
                    Dim aP = ServPDAs.DaListaAulasPDAeFaltas(anoLetivo, idTurma, idDisciplina, {OfertaTurno}, p, idGod)

                    servLMPer.GravaAulasPrevistasEDadas(aP, p, user, ip)
                Next

            Next
        Next

    End Sub

    ''' <summary>
    ''' Blanks exam and final grades stored as the text '0', in one batch of two UPDATEs; other
    ''' texts such as '0.0' stay as they are.
    ''' </summary>
    Sub ApagaZeros()

        Dim sSql As String = "UPDATE " & DALIDENT.Tables.HabilitacoesSecundarioNota & " SET " & _
        DALIDENT.HabilitacoesSecundarioNota.Columns.NotaExame & " = '' " & _
        "WHERE " & DALIDENT.HabilitacoesSecundarioNota.Columns.NotaExame & " = '0'; " & _
        "UPDATE " & DALIDENT.Tables.HabilitacoesSecundarioNota & " SET " & _
        DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal & " = '' " & _
         "WHERE " & DALIDENT.HabilitacoesSecundarioNota.Columns.NotaFinal & " = '0'; "

        SQL.x(ConnString.SubsonicProviderHelpers.Ident, sSql, SQL.EmptyParam)


    End Sub

    ''' <summary>
    ''' pw must equal the maintenance password of the day (BriteRix's UtilService.GeraPasswordDiaria).
    ''' Any other value makes the call do nothing.
    ''' </summary>
    Public Sub Apaga0sMatricula(anoLectivo As Integer, periodo As Integer, importado As Boolean, pw As String)
        If pw <> BriteRix.DAL.UtilService.GeraPasswordDiaria() Then Exit Sub
        ' periodo is concatenated into the column name, so only 1, 2 and 3 are accepted; 2, for
        ' example, builds FK_AvaliacaoQuantitativaQualitativa2Periodo.
        If Not periodo.IsIn({1, 2, 3}) Then Exit Sub

        ' Sets that period's grade reference to 0 where the referenced evaluation has the value
        ' '0', for the given year and the listed FK_Ano values.
        Dim sSql As String = "update M_LinhaMatriculaNotas set FK_AvaliacaoQuantitativaQualitativa" & periodo & "Periodo = 0 " & _
            "from M_Turma " & _
            "join M_Matricula on PK_Turma = FK_Turma " & _
            "join M_LinhaMatricula on PK_Matricula = FK_Matricula " & _
            "join M_LinhaMatriculaNotas lmn on PK_LinhaMatricula = FK_LinhaMatricula " & _
            "join D_TabelaAvaliacaoQuantitativaQualitativa on FK_AvaliacaoQuantitativaQualitativa" & periodo & _
            "Periodo = PK_TabelaAvaliacaoQuantitativaQualitativa " & _
            "where Valor = '0' " & _
            "and AnoLectivo = @anoLectivo " & _
            "and FK_Ano in (14, 15, 16) "

        Dim fImportada As String = ""
        ' Limits the update to grade rows whose creator contains 'Impor'.
        If importado Then
            fImportada = " and lmn.CreatedBy like '%Impor%' "
        End If

        SQL.x(MilaLia.Core.Shared.BdItem.Basico, sSql & fImportada,
            SQL.Parameter("anoLectivo", anoLectivo))

        Dim log As New EnsinoBasico.LogService("Galmelio", "")
        ' The log stores the exact SQL text that was run, including the optional filter; the year
        ' is a parameter, so its value is not in the text.
        log.SetLog("ff64e92b-9722-478e-96bc-b1a287dbb4cb", sSql & fImportada, Nothing, "")


    End Sub

    ''' <summary>
    ''' The row is not deleted: the student key is negated, so 1234 becomes -1234 and joins on the
    ''' student no longer match, and a second call turns it back into 1234.
    ''' </summary>
    Public Sub ApagaMatriculaPercurso(idMatricula As Integer, nome As String, ip As String)

        Dim mat As New DALENSINOBASICO.Matricula(idMatricula)

        mat.Fk_Aluno = mat.Fk_Aluno * -1
        mat.Save()

        Dim log As New EnsinoBasico.LogService(nome, ip)

        log.SetLog("Matricula apagada utilizador galmelio", "Matricula com ID:" & mat.Pk_Matricula, Nothing, "")

    End Sub

    ''' <summary>
    ''' True when any class and enrolment pair in the fixed year has more than one evaluation row;
    ''' the query is the same as in RemoveAverbamentosDuplicados.
    ''' </summary>
    Public Function VerificaAverbamentosDuplicados() As Boolean
        Dim drAverb As DataTable = SQL.Q(MilaLia.Core.Shared.BdItem.Basico, "select a.FK_Turma, FK_Matricula, count(PK_AvaliacaoMatriculaTurma) from M_Turma " & _
            "join M_Matricula on PK_Turma = FK_Turma " & _
            "join M_AvaliacaoMatriculaTurma a on PK_Turma = a.FK_Turma and PK_Matricula = FK_Matricula " & _
            "where AnoLectivo = 2014 " & _
            "group by a.FK_Turma, FK_Matricula having count(PK_AvaliacaoMatriculaTurma) > 1", SQL.EmptyParam)


        Return drAverb.Rows.Count > 0

    End Function

    Public Sub RemoveAverbamentosDuplicados()
        Dim drAverb As DataTable = SQL.Q(MilaLia.Core.Shared.BdItem.Basico, "select a.FK_Turma, FK_Matricula, count(PK_AvaliacaoMatriculaTurma) from M_Turma " & _
            "join M_Matricula on PK_Turma = FK_Turma " & _
            "join M_AvaliacaoMatriculaTurma a on PK_Turma = a.FK_Turma and PK_Matricula = FK_Matricula " & _
            "where AnoLectivo = 2014 " & _
            "group by a.FK_Turma, FK_Matricula having count(PK_AvaliacaoMatriculaTurma) > 1", SQL.EmptyParam)

        For Each dr As DataRow In drAverb.Rows
            Dim idTurma As Integer = DataRows.Try(Of Integer)(dr, DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma, 0)
            Dim idMatricula As Integer = DataRows.Try(Of Integer)(dr, DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula, 0)

            Dim coll As DALENSINOBASICO.AvaliacaoMatriculaTurmaCollection = DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema) _
                .Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                .And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection)()

            ' The row the query returns first is kept, and the query sets no order, so which
            ' duplicate survives is not fixed.
            Dim avMt As DALENSINOBASICO.AvaliacaoMatriculaTurma = coll.FirstOrDefault()

            For Each a As DALENSINOBASICO.AvaliacaoMatriculaTurma In coll
                If a.Pk_AvaliacaoMatriculaTurma = avMt.Pk_AvaliacaoMatriculaTurma Then
                Else
                    ' Negating both keys detaches the extra rows instead of deleting them: rows
                    ' 10, 11 and 12 for one pair leave 10 in place and two rows with negative
                    ' keys, which the join in VerificaAverbamentosDuplicados no longer counts.
                    a.Fk_Matricula = a.Fk_Matricula * -1
                    a.Fk_Turma = a.Fk_Turma * -1
                    a.Save()

                End If
            Next

        Next

    End Sub

#End Region

#Region "CorrecoesTurmasDepois20_06Ord"

    ''' <summary>
    ''' True when a summary's subject differs from the subject of the curriculum matrix reached
    ''' through its shift and its offering, in the fixed year.
    ''' </summary>
    Public Function VerificaSumarioEmDisciplinaErrada() As Boolean
        Dim drAverb As DataTable = SQL.Q(MilaLia.Core.Shared.BdItem.Basico, "select p.* from P_ProfessorSumario p " & _
            "join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno " & _
            "join M_OfertaCurricular o on FK_OfertaCurricular = PK_OfertaCurricular " & _
            "join C_MatrizCurricular c on FK_MatrizCurricular = PK_MatrizCurricular " & _
            "join M_Turma on o.FK_Turma = PK_Turma " & _
            "where c.FK_Disciplina <> p.FK_Disciplina " & _
            "and AnoLectivo = 2014", SQL.EmptyParam)
        Return (drAverb.Rows.Count > 0)
    End Function

    Public Sub CorrigeSumarioEmDisciplinaErrada()
        ' Sets those summaries to the matrix subject using the same joins and filter, so the check
        ' above then finds none of them.
        SQL.x(MilaLia.Core.Shared.BdItem.Basico, "update P_ProfessorSumario set FK_Disciplina = c.FK_Disciplina from P_ProfessorSumario p " & _
            "join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno " & _
            "join M_OfertaCurricular o on FK_OfertaCurricular = PK_OfertaCurricular " & _
            "join C_MatrizCurricular c on FK_MatrizCurricular = PK_MatrizCurricular " & _
            "join M_Turma on o.FK_Turma = PK_Turma " & _
            "where c.FK_Disciplina <> p.FK_Disciplina " & _
            "and AnoLectivo = 2014", SQL.EmptyParam)
    End Sub


#End Region



End Class
End Namespace
